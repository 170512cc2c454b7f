' Exports the non-terminal, underlying outcomes as an XML or CSV listing in PersonID order, with
' no filter on whether the person has died. Both exports follow ObservedDeathList. Each runs one
' query on an already open connection, maps IDs and dates through the study's category
' collections, and quotes CSV names with ObservedDeathList.QuoteCsv. The writer is neither flushed
' nor closed here.
Imports System.Data.SqlClient
Imports System.Text

Namespace Objects
    Public Class ObservedDiagnosisList
        Public Shared Sub ExportXml(ByVal connection As SqlConnection, ByVal systemConnection As SqlConnection, ByVal study As Study, ByVal writer As System.IO.TextWriter)
            If connection Is Nothing Then Throw New ArgumentNullException("connection")
            If systemConnection Is Nothing Then Throw New ArgumentNullException("systemConnection")
            If study Is Nothing Then Throw New ArgumentNullException("study")
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Ordinals 0 to 6 below follow this column order. Every matching outcome is its own
            ' row, so a person with several non-terminal underlying outcomes appears once per
            ' outcome, in consecutive rows because of the ORDER BY.
            Const sql As String = _
                "SELECT P.PersonID,P.Name,P.GenCatID,P.RaceCatID,O.MinorCauseID,P.DOB,O.OccurrenceDate" & _
                " FROM Person P INNER JOIN Outcome O ON P.PersonID = O.PersonID" & _
                " WHERE O.Terminal = 0 And O.Underlying = 1" & _
                " ORDER BY P.PersonID"
            Dim command As New SqlCommand(sql, connection)
            Dim reader As SqlDataReader = command.ExecuteReader()
            ' Finally closes the reader whether the loop ends normally or a lookup or write
            ' throws.
            Try
            ' The root and row element names are the same ones ObservedDeathList.ExportXml writes,
            ' including ObservedDeath, so the two outputs differ only in which rows they hold.
            writer.WriteLine("<ObservedDeath>")
            While reader.Read()
                ' Neither lookup is guarded here, so any exception stops the export after the
                ' earlier rows are written. Both lookups run before the Person element opens.
                Dim calendarPeriod As CalendarPeriod = CType(study.CalendarPeriods(study.CalendarPeriods.Lookup(reader.GetDateTime(6))), CalendarPeriod)
                Dim age As Age = CType(study.AgeCategories(study.AgeCategories.Lookup(reader.GetDateTime(5), reader.GetDateTime(6))), Age)
                writer.WriteLine("<Person>")
                writer.WriteLine("<Id>" & reader.GetString(0) & "</Id>")
                writer.WriteLine("<Name>" & System.Security.SecurityElement.Escape(reader.GetString(1)) & "</Name>")
                writer.WriteLine("<Cause>" & reader.GetInt32(4).ToString() & "</Cause>")
                writer.WriteLine("<Gender>" & CType(study.GenderCategories(reader.GetInt32(2)), Gender).Description & "</Gender>")
                writer.WriteLine("<Race>" & CType(study.RaceCategories(reader.GetInt32(3)), Race).Description & "</Race>")
                writer.WriteLine("<Age>" & CStr(age.EntryPointYears) & "</Age>")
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
                " WHERE O.Terminal = 0 And O.Underlying = 1" & _
                " ORDER BY P.PersonID"
            Dim command As New SqlCommand(sql, connection)
            Dim reader As SqlDataReader = command.ExecuteReader()
            Try
            ' The seven header columns match the seven comma-separated fields written for each
            ' row.
            writer.WriteLine("PersonId,Name,Cause,Gender,Race,Age,Calendar Period")
            While reader.Read()
                Dim calendarPeriod As CalendarPeriod = Nothing
                ' An ArgumentException from the calendar-period lookup is written as NA. A failing
                ' age, gender or race lookup still aborts the export, and a gender or race failure
                ' does so after part of the row is written.
                Try
                    calendarPeriod = CType(study.CalendarPeriods(study.CalendarPeriods.Lookup(reader.GetDateTime(6))), CalendarPeriod)
                Catch ex As ArgumentException
                End Try
                Dim age As Age = CType(study.AgeCategories(study.AgeCategories.Lookup(reader.GetDateTime(5), reader.GetDateTime(6))), Age)
                writer.Write(reader.GetString(0))
                writer.Write(",")
                ' Only the name passes through QuoteCsv. The other fields are written as they are.
                writer.Write(ObservedDeathList.QuoteCsv(reader.GetString(1)))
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
                ' Rows end with CrLf whatever the writer's NewLine is, while the header above used
                ' WriteLine.
                writer.Write(ControlChars.CrLf)
            End While
            Finally
                reader.Close()
            End Try
            reader = Nothing
            command = Nothing
        End Sub
    End Class
End Namespace
