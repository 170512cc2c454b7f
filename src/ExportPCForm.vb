' Form that exports chosen tables of a binary study database to CSV files placed beside it. The
' user picks the .ltp file and checks tables in lbTable. OK then derives each .dat input and .csv
' output path from the chosen path and passes the opened reader and writer to one of two shared
' converters. Each converter skips a fixed-size header and reads fixed-layout records until the
' stream ends. It writes one comma-separated line for each record whose leading status byte is 0.
Imports System.IO
Imports System.Data.SqlClient
Public Class ExportPCForm
	Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub
#End Region

    Public Sub New(ByVal studyConnection As SqlClient.SqlConnection)
        MyClass.New()
    End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		' Opens the dialog at the current path; the text box changes only when the user confirms a
		' file.
		OpenFileDialog1.FileName = txtDatabaseDir.Text
		If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
			txtDatabaseDir.Text = OpenFileDialog1.FileName
		End If
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.Close()
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Dim lbTableItem As String
        Dim binreader As BinaryReader = Nothing
        Dim writer As StreamWriter = Nothing

		For Each lbTableItem In lbTable.CheckedItems
			Try
			' Only "Observed Deaths" selects the observed-deaths converter; any other checked item
			' is exported as person-years.
			Select Case lbTableItem
				Case "Observed Deaths"
					' For C:\data\study.ltp this reads C:\data\studyob.dat and writes
					' C:\data\studyob.csv; the case-insensitive Replace changes every ".ltp" in
					' the path, and FileMode.Open needs the .dat file to exist.
					binreader = New BinaryReader(New FileStream(Replace(txtDatabaseDir.Text, ".ltp", "ob.dat", Compare:=CompareMethod.Text), FileMode.Open))
                    writer = New StreamWriter(Replace(txtDatabaseDir.Text, ".ltp", "ob.csv", Compare:=CompareMethod.Text))
                    ConvertObservedDeaths(binreader, writer)
                Case Else
					binreader = New BinaryReader(New FileStream(Replace(txtDatabaseDir.Text, ".ltp", "py.dat", Compare:=CompareMethod.Text), FileMode.Open))
                    writer = New StreamWriter(Replace(txtDatabaseDir.Text, ".ltp", "py.csv", Compare:=CompareMethod.Text))
                    ConvertPersonYears(binreader, writer)
            End Select
            Finally
            ' Closes both streams even when a conversion throws, so each table's files are
            ' released before the next one is opened.
            If Not binreader Is Nothing Then binreader.Close()
            If Not writer Is Nothing Then writer.Close()
            End Try
		Next
		' Reached only if no table's export threw, since an exception leaves the handler after the
		' Finally runs.
		MsgBox("Exporting complete!")
	End Sub
    ''' <summary>
    ''' After a 132-byte header, each record is a status byte, six Int16 fields, a 9-character
    ''' field, a 20-character county field that is trimmed, and a final Int16 race; the CSV keeps
    ''' that order.
    ''' </summary>
    Public Shared Sub ConvertObservedDeaths(ByVal reader As BinaryReader, ByVal writer As StreamWriter)
        Dim BinFormatDC As Byte
        reader.BaseStream.Seek(132, SeekOrigin.Begin)
        ' PeekChar gives -1 at end of stream and ends the loop; a trailing partial record would
        ' make the following reads throw.
        Do While reader.PeekChar <> -1
            BinFormatDC = reader.ReadByte
            Dim txtline As String
            Dim ClassID As Short
            Dim GroupId As Short
            Dim SubGroup1 As Short
            Dim SubGroup2 As Short
            Dim SexID As Short
            Dim Race As Short
            Dim strDeleted As String
            Dim PYRID As Short
            Dim County As String

            ClassID = reader.ReadInt16
            GroupId = reader.ReadInt16
            SubGroup1 = reader.ReadInt16
            SubGroup2 = reader.ReadInt16
            SexID = reader.ReadInt16
            PYRID = reader.ReadInt16
            strDeleted = New String(reader.ReadChars(9))
            County = New String(reader.ReadChars(5 * 4)).Trim()
            Race = reader.ReadInt16
            ' Records with a nonzero status byte are still read in full so the next record starts
            ' at the right offset, but they are not written.
            If BinFormatDC = 0 Then
                txtline = CStr(ClassId) & "," & _
                  CStr(GroupId) & "," & _
                  CStr(SubGroup1) & "," & _
                  CStr(SubGroup2) & "," & _
                  CStr(SexID) & "," & _
                  CStr(PYRID) & "," & _
                  strDeleted & "," & _
                  County & "," & _
                  CStr(Race)
                writer.WriteLine(txtline)

            End If
        Loop
    End Sub
    ''' <summary>
    ''' Same scheme with a 136-byte header; each record is a status byte, six Int16 fields and an
    ''' Int32 population count, written as seven CSV columns.
    ''' </summary>
    Public Shared Sub ConvertPersonYears(ByVal reader As BinaryReader, ByVal writer As StreamWriter)
        Dim BinFormatDC As Byte
        reader.BaseStream.Seek(136, SeekOrigin.Begin)
        Do While reader.PeekChar <> -1
            BinFormatDC = reader.ReadByte

            Dim txtline As String
            Dim ClassID As Short
            Dim PopCount As Integer
            Dim GroupId As Short
            Dim SubGroup1 As Short
            Dim SubGroup2 As Short
            Dim SexID As Short
            Dim PYRID As Short

            ClassID = reader.ReadInt16
            GroupId = reader.ReadInt16
            SubGroup1 = reader.ReadInt16
            SubGroup2 = reader.ReadInt16
            SexID = reader.ReadInt16
            PYRID = reader.ReadInt16
            PopCount = reader.ReadInt32

            If BinFormatDC = 0 Then
                txtline = CStr(ClassId) & "," & _
                  CStr(GroupId) & "," & _
                  CStr(SubGroup1) & "," & _
                  CStr(SubGroup2) & "," & _
                  CStr(SexID) & "," & _
                  CStr(PYRID) & "," & _
                  CStr(PopCount)

                writer.WriteLine(txtline)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Checks every table in the list so OK exports all of them.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim i As Integer
        For i = 0 To lbTable.Items.Count - 1
            lbTable.SetItemChecked(i, True)
        Next
    End Sub
End Class
