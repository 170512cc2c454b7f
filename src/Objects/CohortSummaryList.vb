' Joins a rate table in a separately named database to the cohort denominator and numerator
' tables, then writes one CohortSummary per result row, as XML or as CSV. Both exporters first
' load the temporal and fixed stratifiers and their category tables. They then build the query
' from SelectCommand, with the database name bracketed by QuoteName and the minor cause list
' rebuilt by ValidateMinors, and stream the rows through the CohortSummary constructor. The reader
' is closed in a Finally block, so the connection is released even when a write fails.
Imports System
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Collections
Imports Ltas.Stratify

Namespace Objects

  Public Class CohortSummaryList

    Inherits ArrayList

    ''' <summary>
    ''' Rate rows drive the result. The WHERE on D.Denom drops rate rows with no matching
    ''' denominator, while a missing numerator only leaves N NULL, and a numerator whose group id is
    ''' NULL matches any denominator group. Expected converts an annual rate to a daily one: 36525
    ''' person days at rate 0.002 give 36525 * 0.002 / 365.25 = 0.2. CohortSummary.Load reads the
    ''' columns by their index in this order.
    ''' </summary>
    Const SelectCommand As String = _
       "SELECT R.GenCatID, R.RaceCatID, R.AgeCatID, R.CalPdID, R.MinorCauseID, D.TemporalGroupID, D.FixedGroupID, N.N, D.Denom, " _
        & "D.Denom * R.Rate / 365.25 AS Expected, R.Rate " _
        & "FROM {0}.dbo.Rate R " _
        & "LEFT OUTER JOIN CohortDenominator D ON D.GenCatID = R.GenCatID AND D.RaceCatID = R.RaceCatID AND D.AgeCatID = R.AgeCatID AND D.CalPdID = R.CalPdID " _
        & "LEFT OUTER JOIN CohortNumerator N ON N.GenCatID = R.GenCatID AND N.RaceCatID = R.RaceCatID AND N.AgeCatID = R.AgeCatID AND N.CalPdID = R.CalPdID " _
        & "AND N.MinorCauseID = R.MinorCauseID AND (N.TemporalGroupID IS NULL OR N.TemporalGroupID = D.TemporalGroupID) AND (N.FixedGroupID IS NULL OR N.FixedGroupID = D.FixedGroupID) " _
        & "WHERE D.Denom IS NOT NULL " _
        & "AND R.MinorCauseID IN ({1}) " _
        & "ORDER BY R.MinorCauseID, R.GenCatID, R.RaceCatID, R.AgeCatID, R.CalPdID, D.TemporalGroupID, D.FixedGroupID"

    Public Shared Sub ExportXml(study As Study, connection As SqlConnection, Minors As String, writer As TextWriter)

      ' validate arguments
      If study Is Nothing Then
        Throw New ArgumentNullException("study")
      End If
      If connection Is Nothing Then
        Throw New ArgumentNullException("connection")
      End If
      If Minors Is Nothing Then
        Throw New ArgumentNullException("minors")
      End If
      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      ' load stratifiers
      Dim temporalStratifiers As New TemporalStratifierCollection()
      temporalStratifiers.Load(connection)
      Dim temporalCategories As Hashtable = Stratify.StratifyEngine.GetTemporalCategories(connection, temporalStratifiers)

      Dim fixedStratifiers As New FixedStratifierCollection()
      fixedStratifiers.Load(connection)
      Dim fixedCategories As Hashtable = Stratify.StratifyEngine.GetFixedCategories(connection, fixedStratifiers)

      ' create command
      Dim command As New SqlCommand(String.Format(SelectCommand, QuoteName(study.RateSet.DatabaseName), ValidateMinors(Minors)), connection)

      ' execute reader
      Dim reader As SqlDataReader = command.ExecuteReader()
      Try

        ' process datareader
        writer.Write("<CohortSummaryList>")
        While reader.Read
          Dim cohortSummary As New CohortSummary(reader, temporalStratifiers, temporalCategories, fixedStratifiers, fixedCategories)
          Dim s As String = cohortSummary.ExportXml()
          ' The declaration is stripped as in the numerator export: only the text after the first
          ' "?>" is kept, so the elements share one root.
          writer.Write(s.Substring(s.IndexOf("?>") + 2))
        End While
        writer.WriteLine("")
        writer.WriteLine("</CohortSummaryList>")

      Finally
        reader.Close()
        reader = Nothing
        command = Nothing
      End Try
    End Sub

    Public Shared Sub ExportCsv(study As Study, connection As SqlConnection, minors As String, writer As TextWriter)

      ' validate arguments
      If study Is Nothing Then
        Throw New ArgumentNullException("study")
      End If
      If connection Is Nothing Then
        Throw New ArgumentNullException("connection")
      End If
      If minors Is Nothing Then
        Throw New ArgumentNullException("minors")
      End If
      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      ' load stratifiers
      Dim temporalStratifiers As New TemporalStratifierCollection()
      temporalStratifiers.Load(connection)
      Dim temporalCategories As Hashtable = Stratify.StratifyEngine.GetTemporalCategories(connection, temporalStratifiers)

      Dim fixedStratifiers As New FixedStratifierCollection()
      fixedStratifiers.Load(connection)
      Dim fixedCategories As Hashtable = Stratify.StratifyEngine.GetFixedCategories(connection, fixedStratifiers)

      ' create command
      Dim command As New SqlCommand(String.Format(SelectCommand, QuoteName(study.RateSet.DatabaseName), ValidateMinors(minors)), connection)

      ' execute reader
      Dim reader As SqlDataReader = command.ExecuteReader()
      Try

        ' create header row
        writer.Write("Gender,Race,Age,Calendar Period")

        Dim ts As TemporalStratifier
        For Each ts In temporalStratifiers.Values
          If ts.Stratify Then
            writer.Write(",")
            writer.Write(ts.Name)
          End If
        Next

        Dim fs As FixedStratifier
        For Each fs In fixedStratifiers.Values
          If fs.Stratify Then
            writer.Write(",")
            writer.Write(fs.Name)
          End If
        Next

        writer.Write(",Minor,Expected,Observed,Person Days,Rate")

        writer.Write(ControlChars.CrLf)

        ' process datareader
        While reader.Read
          Dim cohortSummary As New CohortSummary(reader, temporalStratifiers, temporalCategories, fixedStratifiers, fixedCategories)

          writer.Write(cohortSummary.GenderCategory)
          writer.Write(",")
          writer.Write(cohortSummary.RaceCategory)
          writer.Write(",")
          writer.Write(cohortSummary.AgeCategory)
          writer.Write(",")
          writer.Write(cohortSummary.CalendarPeriod)

          Dim tc As ICategory
          For Each tc In cohortSummary.TemporalCategories
            writer.Write(",")
            writer.Write(tc.Id)
          Next

          Dim fc As ICategory
          For Each fc In cohortSummary.FixedCategories
            writer.Write(",")
            writer.Write(fc.Id)
          Next

          writer.Write(",")
          writer.Write(cohortSummary.MinorCause)
          writer.Write(",")
          ' Doubles are formatted with the invariant culture, so the decimal separator is a period
          ' and cannot clash with the comma delimiter.
          writer.Write(Convert.ToString(cohortSummary.Expected, CultureInfo.InvariantCulture))
          writer.Write(",")
          writer.Write(Convert.ToString(cohortSummary.Observations, CultureInfo.InvariantCulture))
          writer.Write(",")
          writer.Write(Convert.ToString(cohortSummary.PersonDays, CultureInfo.InvariantCulture))
          writer.Write(",")
          writer.Write(Convert.ToString(cohortSummary.Rate, CultureInfo.InvariantCulture))

          writer.Write(ControlChars.CrLf)

        End While

      Finally
        reader.Close()
        reader = Nothing
        command = Nothing
      End Try
    End Sub

    ' brackets a database name so it is read as a single identifier
    Private Shared Function QuoteName(name As String) As String
      ' Null and empty names are returned unchanged, without brackets.
      If String.IsNullOrEmpty(name) Then Return name
      ' A name already in brackets, with any inner closing bracket doubled, is kept as given, e.g. "[Rates]".
      If name.StartsWith("[") AndAlso name.EndsWith("]") AndAlso Not name.Substring(1, name.Length - 2).Replace("]]", "").Contains("]") Then Return name
      ' Each closing bracket is doubled inside the new brackets, so Rate]X becomes [Rate]]X].
      Return "[" & name.Replace("]", "]]") & "]"
    End Function

    ' rebuilds a comma separated list of minor cause ids from whole numbers only
    Private Shared Function ValidateMinors(minors As String) As String
      Dim ids As New List(Of String)
      For Each part As String In minors.Split(","c)
        ' Blank parts are skipped, so " 3, 12,,7 " becomes "3,12,7".
        If part.Trim.Length = 0 Then Continue For
        Dim id As Integer
        ' NumberStyles.Integer accepts surrounding whitespace and a leading sign, so -4 passes.
        ' Any other entry, such as 3.5 or x, rejects the whole list.
        If Not Integer.TryParse(part.Trim, NumberStyles.Integer, CultureInfo.InvariantCulture, id) Then
          Throw New ArgumentException("Invalid minor cause list.", "minors")
        End If
        ids.Add(id.ToString(CultureInfo.InvariantCulture))
      Next
      Return String.Join(",", ids)
    End Function

  End Class

End Namespace
