' Compares binary record files against rows queried from a SQL Server study connection, one table
' at a time. The user picks a study file and checks table names; OK runs CompareTable for each
' checked name. CompareTable opens the matching .dat file past its header and builds a query whose
' column order matches that file's record reader. CompareTables then reads one file record and one
' SQL row in lockstep, comparing field by field and stopping at the first difference. Queries need
' the connection passed to the one-argument constructor.
Imports Ltas.Database
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.IO

Public Class ComparePCForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by the one-argument constructor; with the parameterless constructor it stays
    ''' Nothing, so CreateCommand throws and CompareTable shows that error.
    ''' </summary>
    Dim mStudyConnection As SqlConnection

    Public Sub New(ByVal studyConnection As SqlConnection)
        ' Runs the designer setup first, so the controls exist before the connection is stored.
        MyClass.New()
        mStudyConnection = studyConnection
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Seeds the dialog with the current path; the text box changes only when the user confirms
        ' with OK.
        OpenFileDialog1.FileName = txtDatabaseDir.Text
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtDatabaseDir.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim tableName As String
        ' Names other than "Observed Deaths" and "Person Years" do nothing. CompareTable catches
        ' its own errors, so one failed table does not stop the rest, and "Compare complete"
        ' appears even after mismatches.
        For Each tableName In lbTable.CheckedItems
            CompareTable(tableName)
        Next
        MsgBox("Compare complete")
    End Sub

    Public Sub CompareTable(ByVal table As String)

        Dim pcCon As OdbcConnection = Nothing

        Try
            Dim command2 As SqlCommand = mStudyConnection.CreateCommand
            Dim reader1 As BinaryReader

            If table = "Observed Deaths" Then
                reader1 = OpenObservedDeaths(txtDatabaseDir.Text)
                ' Columns must follow ReadObservedDeaths order, since values are matched by index.
                ' A person's rows are ordered by the file's own fields, so several outcomes pair up.
                ' The Convert(int) calls exist because Int16 file values are checked with
                ' GetInt32.
                command2.CommandText = "SELECT Convert(int,P.GenCatId), Convert(int,P.RaceCatId), C.AgeCatId, C.CalPdId,  SUM(CASE TC.StratifierId WHEN 1 THEN TC.CategoryId ELSE 0 END) AS Exposure,  SUM(CASE TC.StratifierId WHEN 2 THEN TC.CategoryId ELSE 0 END) AS TSFE, P.PersonId, P.Name FROM Outcome O LEFT OUTER JOIN Person P ON O.PersonId = P.PersonId  INNER JOIN HistoryCell C ON O.CellId = C.CellId AND O.PersonId = C.PersonId  LEFT OUTER JOIN TemporalGroup G ON C.GroupId = G.GroupId  LEFT OUTER JOIN TemporalCategory TC ON G.CategoryId = TC.CategoryId AND G.StratifierId = TC.StratifierId  WHERE (O.CellId Is Not NULL) GROUP BY P.GenCatId, P.RaceCatId, C.AgeCatId, C.CalPdId, C.GroupId, P.PersonId, P.Name, O.MinorCauseId ORDER BY P.PersonId, C.AgeCatId, C.CalPdId, Exposure, TSFE"
                CompareTables(table, reader1, command2)
            ElseIf table = "Person Years" Then
                reader1 = OpenPersonYears(txtDatabaseDir.Text)
                ' Rows are sorted by the same six keys as the file's records, so the two line up
                ' by position. Each SUM collapses a group to one exposure and one TSFE category
                ' id, or 0 when the group has no category for that stratifier.
                command2.CommandText = "SELECT Convert(int,D.GenCatId), Convert(int,D.RaceCatId), D.AgeCatId, D.CalPdId,  SUM(CASE TC.StratifierId WHEN 1 THEN TC.CategoryId ELSE 0 END) AS Exposure,  SUM(CASE TC.StratifierId WHEN 2 THEN TC.CategoryId ELSE 0 END) AS TSFE, D.Denom  FROM CohortDenominator D LEFT JOIN TemporalGroup G ON D .TemporalGroupId = G.GroupId  LEFT OUTER JOIN TemporalCategory TC ON G.CategoryId = TC.CategoryId AND G.StratifierId = TC.StratifierId  GROUP BY D.GenCatId, D.RaceCatId, D.AgeCatId, D.CalPdId, D.TemporalGroupId, D.Denom  ORDER BY gencatid, racecatid, agecatid, calpdid, exposure, tsfe"
                CompareTables(table, reader1, command2)
            End If
        Catch ex As Exception
            ' Covers a missing file, a failed query or a cast error from a column getter; the
            ' method then returns normally.
            MsgBox(ex.Message)
        Finally
            If Not pcCon Is Nothing Then
                pcCon.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Stops at the first mismatch, or when the SQL rows run out before the file does. If the file
    ''' ends first, only the first extra SQL row is reported.
    ''' </summary>
    Private Shared Sub CompareTables(ByVal table As String, ByVal reader1 As BinaryReader, ByVal command2 As SqlCommand)

        Dim reader2 As SqlDataReader = Nothing

        Dim DataTolDiff As Integer = 0

        Try
            reader2 = command2.ExecuteReader()
            While reader1.PeekChar <> -1
                Dim pcArray As ArrayList
                If table = "Observed Deaths" Then
                    pcArray = ReadObservedDeaths(reader1)
                Else
                    pcArray = ReadPersonYears(reader1)
                End If

                If reader2.Read() Then
                    Dim i As Integer
                    ' Fields are matched by index up to the SQL column count, so each record list
                    ' must have at least that many values. Observed deaths have 8 on both sides
                    ' and person years have 7.
                    For i = 0 To reader2.FieldCount - 1
                        Dim mismatch As Boolean
                        ' The runtime type of the file value picks which typed getter reads the
                        ' SQL column. GetInt32 throws if that column is not an int.
                        If pcArray(i).GetType Is GetType(Date) Then
                            mismatch = Date.Compare(CDate(pcArray(i)), reader2.GetDateTime(i)) <> 0
                        ElseIf pcArray(i).GetType Is GetType(Boolean) Then
                            mismatch = CBool(pcArray(i)) <> reader2.GetBoolean(i)
                        ElseIf pcArray(i).GetType Is GetType(Int32) Then
                            mismatch = CInt(pcArray(i)) <> reader2.GetInt32(i)
                            'treat a relative difference below 0.5% in the Denom as within tolerance
                            If mismatch And reader2.GetName(i) = "Denom" Then
                                ' Relative difference against the database value. For example, a
                                ' file value of 996 against 1000 gives 0.004, which is tolerated.
                                ' A value of 995 gives exactly 0.005, which still counts as a
                                ' mismatch. A database value of 0 gives Infinity, so the mismatch
                                ' stands.
                                Dim DataTol As Double = Math.Abs((CInt(pcArray(i)) - reader2.GetInt32(i))) / reader2.GetInt32(i)
                                ' Data Tolerance Check
                                If DataTol < 0.005 Then
                                    DataTolDiff += 1
                                    mismatch = False
                                End If
                            End If
                        ElseIf pcArray(i).GetType Is GetType(Int16) Then
                            mismatch = (CShort(pcArray(i)) <> reader2.GetInt32(i))
                        ElseIf pcArray(i).GetType Is GetType(Double) Then
                            mismatch = (CDbl(pcArray(i)) <> reader2.GetDouble(i))
                        Else
                            ' Both sides are trimmed, so padding in fixed-width text fields is
                            ' ignored.
                            mismatch = (CStr(pcArray(i)).Trim() <> reader2.GetString(i).Trim())
                        End If
                        If mismatch Then
                            ' The record is identified only by its first value, the gender
                            ' category, plus the SQL column name.
                            MsgBox("Data mismatch on " & table & " " & pcArray(0) & " at field " & reader2.GetName(i))
                            reader1.Close()
                            reader2.Close()
                            Exit Sub
                        End If
                    Next
                Else
                    MsgBox("End of table reached at " & table & " " & pcArray(0))
                    reader1.Close()
                    reader2.Close()
                    Exit Sub
                End If
            End While
            ' One extra read after the file ends detects surplus SQL rows.
            If reader2.Read Then
                MsgBox("Found extra records starting with " & table & " " & reader2.GetValue(0))
            End If
            ' Never reached after an early exit, so tolerated differences are reported only for a
            ' complete pass.
            If DataTolDiff > 0 Then
                MsgBox(DataTolDiff & " differences found within tolerance levels.")
            End If
        Finally
            ' Runs on every path. reader2 is still Nothing if ExecuteReader threw.
            reader1.Close()
            If Not reader2 Is Nothing Then
                reader2.Close()
            End If
        End Try

    End Sub

    Public Shared Function OpenObservedDeaths(ByVal studyFile As String) As BinaryReader
        ' A path like "study.ltp" becomes "studyob.dat", matched without regard to case. A path
        ' without ".ltp" is opened unchanged, and FileMode.Open throws if the file is missing.
        Dim reader1 As New BinaryReader(New FileStream(Replace(studyFile, ".ltp", "ob.dat", Compare:=CompareMethod.Text), FileMode.Open))
        ' Skips the first 132 bytes so that reads start at the records.
        reader1.BaseStream.Seek(128 + 4, SeekOrigin.Begin)
        Return reader1
    End Function

    ''' <summary>
    ''' Each record holds a skipped byte, six Int16 values, a 9-char and a 20-char field, and a
    ''' trailing Int16 that is skipped. The result is empty when the stream is already at its end.
    ''' </summary>
    Public Shared Function ReadObservedDeaths(ByVal reader As BinaryReader) As ArrayList
        Dim result As New ArrayList

        If reader.PeekChar <> -1 Then
            reader.ReadByte() ' phase

            result.Add(reader.ReadInt16) 'gen
            result.Add(reader.ReadInt16) 'race
            result.Add(reader.ReadInt16) 'age
            result.Add(reader.ReadInt16) 'cal

            result.Add(reader.ReadInt16)
            result.Add(reader.ReadInt16)

            ' ReadChars counts characters in the reader's encoding, UTF-8 by default, so these
            ' widths equal byte counts only for single-byte text.
            result.Add(New String(reader.ReadChars(9)))
            result.Add(New String(reader.ReadChars(20)).Trim)
            reader.ReadInt16()
        End If
        Return result
    End Function

    Public Shared Function OpenPersonYears(ByVal studyFile As String) As BinaryReader
        Dim reader2 As New BinaryReader(New FileStream(Replace(studyFile, ".ltp", "py.dat", Compare:=CompareMethod.Text), FileMode.Open))
        ' Skips the first 136 bytes before the records.
        reader2.BaseStream.Seek(128 + 8, SeekOrigin.Begin)
        Return reader2
    End Function

    ''' <summary>
    ''' Each record is 17 bytes: a skipped byte, six Int16 values and an Int32. Only the Int32 goes
    ''' through the Denom tolerance check.
    ''' </summary>
    Public Shared Function ReadPersonYears(ByVal reader As BinaryReader) As ArrayList
        Dim result As New ArrayList

        If reader.PeekChar <> -1 Then
            reader.ReadByte() 'phase

            result.Add(reader.ReadInt16) 'gen
            result.Add(reader.ReadInt16) 'race
            result.Add(reader.ReadInt16) 'age
            result.Add(reader.ReadInt16) 'cal
            result.Add(reader.ReadInt16) 'exp
            result.Add(reader.ReadInt16) 'tsfe

            result.Add(reader.ReadInt32) 'denom
        End If
        Return result

    End Function

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        'check all
        Dim i As Integer
        For i = 0 To lbTable.Items.Count - 1
            lbTable.SetItemChecked(i, True)
        Next
    End Sub
End Class
