' Reports each person's cumulative exposure per temporal stratifier of type XL, XD, TSFE or TSLE,
' as XML, CSV or a DataSet. All three exports run one of two shared queries, chosen by the
' diagnosis flag, whose second variant stops counting days at the person's DLO. Both queries sort
' by person then stratifier, and ExportXml and ExportCsv rely on that order to start a new person
' whenever the ID changes. Readers use ordinals, so the SELECT lists must keep DoubleValue,
' PersonID, PersonName, AgentID, Name, StratifierType, StratifierID at positions 0 to 6.
Namespace Objects

    Public Class PersonalCumulativeList

        ''' <summary>
        ''' For XL and XD each history row adds its inclusive day count times the row's DoubleValue;
        ''' for TSLE and TSFE the dose is the inclusive span from the group's earliest begin to its
        ''' latest end. For example, a 10-day row weighted 2.5 plus a 4-day row weighted 1 gives 29
        ''' for XL, while rows covering days 1 to 10 and 20 to 24 give a span of 24 for TSFE.
        ''' </summary>
        Private Shared mPersonalCumulativeSelect As String = "SELECT CASE WHEN t.StratifierType = 'XL' OR t.StratifierType = 'XD' " & _
                                                                 "THEN SUM((DATEDIFF([day], h.BeginDate, h.EndDate) + 1) * s.DoubleValue) " & _
                                                                 "WHEN t.StratifierType = 'TSLE' or t.StratifierType = 'TSFE' " & _
                                                                 "THEN (DATEDIFF([day], MIN(h.BeginDate), MAX(h.EndDate)) + 1) " & _
                                                                 "ELSE (DATEDIFF([day], MIN(h.BeginDate), MAX(h.EndDate))) END AS DoubleValue, " & _
                                                            "h.PersonID, " & _
                                                                "p.Name AS PersonName, " & _
                                                                "t.AgentID, " & _
                                                                "t.Name, " & _
                                                                "t.StratifierType, " & _
                                                                "s.StratifierID " & _
                                                             "FROM         History h LEFT OUTER JOIN " & _
                                                                  "Person p ON h.PersonID = p.PersonID LEFT OUTER JOIN " & _
                                                                  "HistoryStratifier s ON h.HistoryID = s.HistoryID LEFT OUTER JOIN " & _
                                                                  "TemporalStratifier t ON s.StratifierID = t.StratifierID " & _
                                                             "WHERE     DoubleValue > 0 AND " & _
                                                                "((t.StratifierType = 'XL') OR " & _
                                                                "(t.StratifierType = 'XD') OR " & _
                                                                "(t.StratifierType = 'TSFE') OR " & _
                                                                "(t.StratifierType = 'TSLE')) " & _
                                                            "GROUP BY t.Name, t.StratifierType, t.AgentID, s.StratifierID, " & _
                                                            "h.PersonID, p.Name " & _
                                                            "Order By h.PersonId, s.StratifierId"


        ''' <summary>
        ''' Same shape as the plain query, but each end date is cut off at the person's DLO and rows
        ''' beginning on or after DLO are dropped. A row running days 1 to 10 for a person whose DLO
        ''' is day 6 contributes 6 days instead of 10. DLO is wrapped in MAX so it can sit beside
        ''' the aggregated dates in the span branches.
        ''' </summary>
        Private Shared mPersonalCumulativeDiagnosis As String = "SELECT CASE WHEN t.StratifierType = 'XL' OR t.StratifierType = 'XD' " & _
                                                                 "THEN SUM((DATEDIFF([day], h.BeginDate, CASE WHEN h.EndDate > p.DLO " & _
                                                                                                         "THEN p.DLO " & _
                                                                                                         "ELSE h.EndDate END) + 1) * s.DoubleValue) " & _
                                                                 "WHEN t.StratifierType = 'TSLE' OR t.StratifierType = 'TSFE' " & _
                                                                 "THEN (DATEDIFF([day], MIN(h.BeginDate), CASE WHEN MAX(h.EndDate) > MAX(p.DLO) " & _
                                                                                                         "THEN MAX(p.DLO) " & _
                                                                                                         "ELSE MAX(h.EndDate) END) + 1) " & _
                                                                 "ELSE (DATEDIFF([day], MIN(h.BeginDate), CASE WHEN MAX(h.EndDate) > MAX(p.DLO) " & _
                                                                                                     "THEN MAX(p.DLO) " & _
                                                                                                     "ELSE MAX(h.EndDate) END)) END AS DoubleValue, " & _
                                                            "h.PersonID, " & _
                                                                "p.Name AS PersonName, " & _
                                                                "t.AgentID, " & _
                                                                "t.Name, " & _
                                                                "t.StratifierType, " & _
                                                                "s.StratifierID " & _
                                                            "FROM         History AS h LEFT OUTER JOIN " & _
                                                                "Person AS p ON h.PersonID = p.PersonID LEFT OUTER JOIN " & _
                                                                "HistoryStratifier AS s ON h.HistoryID = s.HistoryID LEFT OUTER JOIN " & _
                                                                "TemporalStratifier AS t ON s.StratifierID = t.StratifierID " & _
                                                            "WHERE     (s.DoubleValue > 0) AND (t.StratifierType = 'XL' OR " & _
                                                                "t.StratifierType = 'XD' OR " & _
                                                                "t.StratifierType = 'TSFE' OR " & _
                                                                "t.StratifierType = 'TSLE') AND " & _
                                                                "(h.BeginDate < p.DLO) " & _
                                                            "GROUP BY t.Name, t.StratifierType, t.AgentID, s.StratifierID, " & _
                                                            "h.PersonID, p.Name " & _
                                                            "ORDER BY h.PersonID, s.StratifierID"

        Public Shared Sub ExportXml(ByVal connection As SqlClient.SqlConnection, ByVal writer As IO.TextWriter, ByVal diagnosis As Boolean)
            If connection Is Nothing Then Throw New ArgumentNullException("connection")
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            Dim command As SqlClient.SqlCommand
            If diagnosis Then
                command = New SqlClient.SqlCommand(mPersonalCumulativeDiagnosis, connection)
            Else
                command = New SqlClient.SqlCommand(mPersonalCumulativeSelect, connection)
            End If
            ' Allows 120 seconds for the grouped query rather than the library default of 30.
            command.CommandTimeout = 120

            Dim reader As SqlClient.SqlDataReader = command.ExecuteReader()
            Try
            writer.WriteLine("<PersonalCumulative>")
            ' Empty means no Person element is open yet; it decides whether a closing tag is
            ' needed before the next person and after the loop.
            Dim previousId As String = ""

            While reader.Read()

                Dim personId As String = reader.GetString(1)
                Dim personName As String = reader.GetString(2)

                ' Rows arrive ordered by PersonID, so a change of ID ends one person's
                ' stratifiers; without that ordering a person would be split across several Person
                ' elements.
                If personId <> previousId Then
                    If previousId <> "" Then
                        writer.WriteLine("</Person>")
                    End If

                    writer.WriteLine("<Person>")
                    ' The ID is written as is, while names pass through SecurityElement.Escape so
                    ' characters such as & and < stay valid XML.
                    writer.WriteLine("<ID>" & personId & "</ID>")
                    writer.WriteLine("<Name>" & System.Security.SecurityElement.Escape(personName) & "</Name>")

                End If
                previousId = personId

                ' Column 0 is turned into a Double by implicit conversion from Object, and the
                ' concatenation below formats it with the current culture.
                Dim dose As Double = reader.GetValue(0)
                Dim stratifierName As String = reader.GetString(4)

                writer.WriteLine("<Stratifier>")
                writer.WriteLine("<Name>" & System.Security.SecurityElement.Escape(stratifierName) & "</Name>")
                writer.WriteLine("<Dose>" & dose & "</Dose>")
                writer.WriteLine("</Stratifier>")

            End While

            ' Closes the last person only if at least one row was read, so an empty result yields
            ' just the outer element.
            If previousId <> "" Then
                writer.WriteLine("</Person>")
            End If
            writer.WriteLine("</PersonalCumulative>")

            Finally
                reader.Close()
            End Try
            reader = Nothing
            command = Nothing
        End Sub

        Public Shared Sub ExportCsv(ByVal connection As SqlClient.SqlConnection, ByVal writer As IO.TextWriter, ByVal diagnosis As Boolean)
            If connection Is Nothing Then Throw New ArgumentNullException("connection")
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            'Fill the temporal stratifier collection.  Will need this later.
            Dim tsc As New TemporalStratifierCollection
            ' The stratifier collection supplies the CSV header names and the set of stratifier
            ' IDs that every row reports.
            tsc.Load(connection)

            Dim command As SqlClient.SqlCommand

            If diagnosis Then
                command = New SqlClient.SqlCommand(mPersonalCumulativeDiagnosis, connection)
            Else
                command = New SqlClient.SqlCommand(mPersonalCumulativeSelect, connection)
            End If

            command.CommandTimeout = 120

            Dim reader As SqlClient.SqlDataReader = command.ExecuteReader()
            Try

            'Write out the headers
            writer.Write("PersonId,Name")

            'set up the StratifierList, it will have the values of the stratifier doses.
            Dim StratifierList As New SortedList
            Dim ts As TemporalStratifier
            For Each ts In tsc.Values
                If ts.StratifierType = "XD" Or ts.StratifierType = "XL" Or ts.StratifierType = "TSFE" Or ts.StratifierType = "TSLE" Then
                    writer.Write(",")
                    writer.Write(ts.Name)
                    ' Keyed by stratifier ID with a running dose for the current person; as a
                    ' SortedList it yields values in ascending ID order, and Add throws if the
                    ' same ID appears twice.
                    StratifierList.Add(ts.Id, 0.0)
                End If
            Next
            writer.Write(vbNewLine)

            Dim previousId As String = ""

            While reader.Read()

                Dim personId As String = reader.GetString(1)
                Dim personName As String = reader.GetString(2)

                ' A new person ID first flushes the previous person's row: each dose in key order,
                ' then reset to zero so the next person starts clean. With stratifiers 3 and 7 and
                ' a person whose only dose is 12 for 7, the row ends ",0,12".
                If personId <> previousId Then
                    If previousId <> "" Then
                        For i As Integer = 0 To StratifierList.Count - 1
                            writer.Write(",")
                            ' Invariant culture keeps the decimal point a period so it cannot be
                            ' confused with the comma separator.
                            writer.Write(Convert.ToString(StratifierList.GetByIndex(i), Globalization.CultureInfo.InvariantCulture))
                            StratifierList.SetByIndex(i, 0.0)
                        Next
                        writer.Write(vbNewLine)
                    End If
                    ' Both fields are quoted and quotes inside the name are doubled, the usual CSV
                    ' escape; the ID is quoted without escaping.
                    writer.Write("""" & personId & """,")
                    writer.Write("""" & personName.Replace("""", """""") & """")
                End If
                previousId = personId

                Dim dose As Double = reader.GetValue(0)
                ' Column 6 is the stratifier ID; the dose replaces that stratifier's entry for the
                ' current person.
                StratifierList(reader.GetInt32(6)) = dose
            End While

            ' Writes the final person's row, which no later ID change would flush; skipped when no
            ' rows came back, leaving only the header line.
            If previousId <> "" Then
                For i As Integer = 0 To StratifierList.Count - 1
                    writer.Write(",")
                    writer.Write(Convert.ToString(StratifierList.GetByIndex(i), Globalization.CultureInfo.InvariantCulture))
                    StratifierList.SetByIndex(i, 0.0)
                Next
                writer.Write(vbNewLine)
            End If
            Finally
                reader.Close()
            End Try
            reader = Nothing
            command = Nothing
        End Sub

        Public Shared Function GenerateReportDataSet(ByVal connection As SqlClient.SqlConnection, ByVal diagnosis As Boolean) As DataSet
            If connection Is Nothing Then Throw New ArgumentNullException("connection")

            Dim command As SqlClient.SqlCommand

            If diagnosis Then
                command = New SqlClient.SqlCommand(mPersonalCumulativeDiagnosis, connection)
            Else
                command = New SqlClient.SqlCommand(mPersonalCumulativeSelect, connection)
            End If

            command.CommandTimeout = 120

            Dim reader As SqlClient.SqlDataReader = command.ExecuteReader()

            Try
                ' Returning inside Try still runs Finally, so the reader is closed only after the
                ' DataSet is fully filled.
                Return ConvertDataReaderToDataSet(reader)
            Finally
                reader.Close()
            End Try
        End Function


        ''' <summary>
        ''' Copies a reader's whole result into a single table named ResultTable: columns come from
        ''' the schema table's ColumnName and DataType, one per result column, then each row's
        ''' values are copied by ordinal. The columns must exist before rows are read, and NULLs
        ''' arrive as DBNull.Value.
        ''' </summary>
        Private Shared Function ConvertDataReaderToDataSet(ByVal reader As SqlClient.SqlDataReader) As DataSet
            Dim dataSet As DataSet = New DataSet()
            Dim schemaTable As DataTable = reader.GetSchemaTable()
            Dim dataTable As DataTable = New DataTable()
            Dim i As Integer

            For i = 0 To schemaTable.Rows.Count - 1
                Dim dataRow As DataRow = schemaTable.Rows(i)
                Dim columnName As String = CStr(dataRow("ColumnName"))
                ' Adding a column whose name already exists throws, so result column names must be
                ' distinct; the PersonName alias keeps the person's name apart from the
                ' stratifier's Name.
                Dim column As DataColumn = New DataColumn(columnName, CType(dataRow("DataType"), System.Type))
                dataTable.Columns.Add(column)
            Next

            dataTable.TableName = "ResultTable"
            dataSet.Tables.Add(dataTable)

            ' Populate the DataTable
            While reader.Read()
                Dim dataRow As DataRow = dataTable.NewRow()
                For i = 0 To reader.FieldCount - 1
                    dataRow(i) = reader.GetValue(i)
                Next
                dataTable.Rows.Add(dataRow)
            End While

            Return dataSet
        End Function

    End Class

End Namespace
