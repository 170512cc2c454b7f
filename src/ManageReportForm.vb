Imports System.Data.SqlClient
Imports Ltas.Objects

''' <summary>
''' Analyze > Manage Reports: lists the saved analysis reports of the open project and lets the
''' user rename or delete one, or pick one to customise in the Analyze wizard.
''' </summary>
Public Class ManageReportForm

    Private mStudyConnection As SqlConnection
    Private mReports As ReportList
    Private mCustomizeReport As String = ""

    ''' <summary>
    ''' Shows the reports saved in the study database behind studyConnection.
    ''' </summary>
    Public Sub New(ByVal studyConnection As SqlConnection)
        InitializeComponent()
        mStudyConnection = studyConnection
        LoadReports()
    End Sub

    ''' <summary>
    ''' The name of the report the user chose to customise, or "" when none was chosen.
    ''' </summary>
    Public ReadOnly Property CustomizeReport() As String
        Get
            Return mCustomizeReport
        End Get
    End Property

    Private Sub LoadReports()
        mReports = New ReportList
        mReports.Load(mStudyConnection)
        lstReports.Items.Clear()
        lstReports.Items.AddRange(mReports.ToArray())
        If lstReports.Items.Count > 0 Then lstReports.SelectedIndex = 0
    End Sub

    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim index As Integer = lstReports.SelectedIndex
        If index < 0 Then Return
        Dim dlg As New RenameReportForm(mReports, index)
        If dlg.ShowDialog() = DialogResult.OK Then
            Report.Rename(mStudyConnection, CStr(mReports(index)), dlg.NewReportName)
            LoadReports()
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If lstReports.SelectedIndex < 0 Then Return
        Dim name As String = CStr(lstReports.SelectedItem)
        If MessageBox.Show("Delete the report """ & name & """?", "LTAS.NET", _
            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Only the name is needed: the stored definition may still carry a former name.
            Dim deleted As New Report
            deleted.Name = name
            deleted.Delete(mStudyConnection)
            LoadReports()
        End If
    End Sub

    Private Sub btnCustomize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomize.Click
        If lstReports.SelectedIndex < 0 Then Return
        mCustomizeReport = CStr(lstReports.SelectedItem)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
