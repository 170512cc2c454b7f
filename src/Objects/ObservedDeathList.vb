' Exports the terminal, underlying outcomes of deceased people as an XML or CSV listing, one
' record per joined Person/Outcome row in PersonID order. Both exports run the same query on an
' already open connection. They map gender and race IDs and the birth and outcome dates through
' the study's category collections to get descriptions, an age and a calendar period. The writer
' is neither flushed nor closed here. QuoteCsv is also used by ObservedDiagnosisList.
Imports System.Data.SqlClient
Imports System.Text

Namespace Objects
    Public Class ObservedDeathList
        Public Shared Sub ExportXml(ByVal connection As SqlConnection, ByVal systemConnection As SqlConnection, ByVal study As Study, ByVal writer As System.IO.TextWriter)
            If connection Is Nothing Then Throw New ArgumentNullException("connection")
            If systemConnection Is Nothing Then Throw New ArgumentNullException("systemConnection")
            If study Is Nothing Then Throw New ArgumentNullException("study")
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Column order fixes the ordinals read below: 0 PersonID, 1 Name, 2 GenCatID, 3
            ' RaceCatID, 4 MinorCauseID, 5 DOB, 6 OccurrenceDate, so reordering the SELECT means
            ' renumbering every Get call. The inner join gives one row per qualifying outcome, so
            ' a person with two such outcomes is exported twice.
            Const sql As String = _
                "SELECT P.PersonID,P.Name,P.GenCatID,P.RaceCatID,O.MinorCauseID,P.DOB,O.OccurrenceDate" & _
                " FROM Person P INNER JOIN Outcome O ON P.PersonID = O.PersonID" & _
                " WHERE P.Deceased = 1 And O.Terminal = 1 And O.Underlying = 1" & _
                " ORDER BY P.PersonID"
            Dim command As New SqlCommand(sql, connection)
            Dim reader As SqlDataReader = command.ExecuteReader()
            ' The Try opens only after ExecuteReader succeeds, so Finally always has a reader to
            ' close, even when a lookup or write throws midway.
            Try
            writer.WriteLine("<ObservedDeath>")
            While reader.Read()
                ' Unlike ExportCsv, an exception from this calendar-period lookup is not caught
                ' and ends the export, with earlier rows already written.
                Dim calendarPeriod As CalendarPeriod = CType(study.CalendarPeriods(study.CalendarPeriods.Lookup(reader.GetDateTime(6))), CalendarPeriod)
                Dim age As Age = CType(study.AgeCategories(study.AgeCategories.Lookup(reader.GetDateTime(5), reader.GetDateTime(6))), Age)
                writer.WriteLine("<Person>")
                writer.WriteLine("<Id>" & reader.GetString(0) & "</Id>")
                ' SecurityElement.Escape turns &, <, >, quote and apostrophe into entities, so A&B
                ' is written as A&amp;B.
                writer.WriteLine("<Name>" & System.Security.SecurityElement.Escape(reader.GetString(1)) & "</Name>")
                writer.WriteLine("<Cause>" & reader.GetInt32(4).ToString() & "</Cause>")
                writer.WriteLine("<Gender>" & CType(study.GenderCategories(reader.GetInt32(2)), Gender).Description & "</Gender>")
                writer.WriteLine("<Race>" & CType(study.RaceCategories(reader.GetInt32(3)), Race).Description & "</Race>")
                writer.WriteLine("<Age>" & CStr(age.EntryPointYears) & "</Age>")
                ' ToShortDateString follows the current thread culture, so this text depends on
                ' regional settings.
                writer.WriteLine("<CalendarPeriod>" & calendarPeriod.BeginDate.ToShortDateString() & "</CalendarPeriod>")
                writer.WriteLine("</Person>")
            End While
            writer.WriteLine("</ObservedDeath>")
            Finally
                reader.Close()
            End Try
            reader = Nothing
            command = Nothing
        End Sub

        Public Shared Sub ExportCsv(ByVal connection As SqlConnection, ByVal systemConnection As SqlConnection, ByVal study As Study, ByVal writer As System.IO.TextWriter)
            If connection Is Nothing Then Throw New ArgumentNullException("connection")
            If systemConnection Is Nothing Then Throw New ArgumentNullException("systemConnection")
            If study Is Nothing Then Throw New ArgumentNullException("study")
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            Const sql As String = _
                "SELECT P.PersonID,P.Name,P.GenCatID,P.RaceCatID,O.MinorCauseID,P.DOB,O.OccurrenceDate" & _
                " FROM Person P INNER JOIN Outcome O ON P.PersonID = O.PersonID" & _
                " WHERE P.Deceased = 1 And O.Terminal = 1 And O.Underlying = 1" & _
                " ORDER BY P.PersonID"
            Dim command As New SqlCommand(sql, connection)
            Dim reader As SqlDataReader = command.ExecuteReader()
            Try
            writer.WriteLine("PersonId,Name,Cause,Gender,Race,Age,Calendar Period")
            While reader.Read()
                Dim calendarPeriod As CalendarPeriod = Nothing
                ' An ArgumentException here leaves calendarPeriod Nothing and the row is still
                ' written, with NA in the last column. Other exceptions propagate.
                Try
                    calendarPeriod = CType(study.CalendarPeriods(study.CalendarPeriods.Lookup(reader.GetDateTime(6))), CalendarPeriod)
                Catch ex As ArgumentException
                End Try
                ' The age lookup runs before any field of the row is written.
                Dim age As Age = CType(study.AgeCategories(study.AgeCategories.Lookup(reader.GetDateTime(5), reader.GetDateTime(6))), Age)
                writer.Write(reader.GetString(0))
                writer.Write(",")
                writer.Write(QuoteCsv(reader.GetString(1)))
                writer.Write(",")
                writer.Write(reader.GetInt32(4).ToString())
                writer.Write(",")
                writer.Write(CType(study.GenderCategories(reader.GetInt32(2)), Gender).Description)
                writer.Write(",")
                writer.Write(CType(study.RaceCategories(reader.GetInt32(3)), Race).Description)
                writer.Write(",")
                writer.Write(age.EntryPointYears)
                writer.Write(",")
                If Not calendarPeriod Is Nothing Then
                    writer.Write(calendarPeriod.BeginDate.ToShortDateString())
                Else
                    writer.Write("NA")
                End If
                writer.Write(ControlChars.CrLf)
            End While
            Finally
                reader.Close()
            End Try
            reader = Nothing
            command = Nothing
        End Sub

        ''' <summary>
        ''' Quotes a field only when it holds a comma, double quote, CR or LF, and doubles any
        ''' embedded quotes. For example, Smith, Jo "J" becomes "Smith, Jo ""J""", while Smith
        ''' passes through unchanged.
        ''' </summary>
        Friend Shared Function QuoteCsv(ByVal value As String) As String
            If value.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return value
            Return """" & value.Replace("""", """""") & """"
        End Function
    End Class
End Namespace
