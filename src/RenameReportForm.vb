Imports Ltas.Objects
Public Class RenameReportForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The parameterless constructor only builds the controls and tooltips. Use the overload that
    ''' takes the report list so the rename check has names to compare against.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ToolTip1.SetToolTip(btnCancel, "Click to close without renaming the report.")
        ToolTip1.SetToolTip(btnOK, "Click to rename the selected report.")
    End Sub

#End Region

    Private mNewReportName As String
    Private mReportList As ReportList
    Private mReportIndex As Integer

    '''<summary>
    ''' Initiailize a RenameReport form
    '''</summary>
    '''<param name="reports">The list of existing reports. Used for name validation.</param>
    '''<param name="index">The index of the report that we are renaming.</param>
    Public Sub New(ByVal reports As ReportList, ByVal index As Integer)
        Me.New()

        mReportList = reports
        mReportIndex = index
        ' The box starts with the current name, so index must be a valid position in reports.
        txtReportName.Text = CStr(reports(index))
    End Sub

    '''<summary>
    ''' Return the name of the new report. This property will be nothing
    ''' if the operation was cancelled.
    ''' </summary>
    Public ReadOnly Property NewReportName() As String
        Get
            Return mNewReportName
        End Get
    End Property

    '''<summary>
    ''' The OK button was clicked
    ''' </summary>
    '''<remarks>Validate the new name (make sure it does not already exist) and then
    ''' close the form with a DialogResult.OK return value.</remarks>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim reportName As String
        Dim i As Integer

        ' The entered name is stored before the duplicate check. A rejected name leaves the dialog
        ' open so the user can edit it.
        mNewReportName = txtReportName.Text

        For i = 0 To mReportList.Count - 1
            reportName = CStr(mReportList(i))
            ' The report being renamed is skipped, so confirming its current name unchanged is
            ' accepted.
            If ((i <> mReportIndex) And reportName = mNewReportName) Then
                MessageBox.Show("Another report already exists with the same name. Please choose a different name.", _
                    "LTAS.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                mNewReportName = Nothing
                Return
            End If
        Next

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    '''<summary>
    '''The Cancel button was clicked. Set return value to DialogResult.Cancel
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Cleared so callers can test NewReportName for Nothing to detect a cancel.
        mNewReportName = Nothing
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
