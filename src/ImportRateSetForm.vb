' Lets the user pick an XML file and imports it as a rate set through RatesEngine, using the
' connection given to the constructor. The import runs synchronously on the UI thread. Disabling
' OK when it starts switches Cancel from closing the form to asking the running engine to stop.
' Progress events drive the bar and label, and pump messages so that a Cancel click can be handled
' mid-import.
Imports System.Data.SqlClient
Imports Ltas.Objects
Imports System.IO

Partial Public Class ImportRateSetForm
    Inherits System.Windows.Forms.Form

    Private mSystemConnection As SqlConnection
    Private mCancel As Boolean

    ''' <summary>
    ''' Chains to the parameterless constructor first so InitializeComponent runs before the
    ''' connection is stored.
    ''' </summary>
    Public Sub New(ByVal systemConnection As SqlConnection)
        Me.New()
        mSystemConnection = systemConnection
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' WithEvents lets the OnProgress handler below attach to whichever engine is assigned here.
    ''' </summary>
    Private WithEvents mRatesEngine As RatesEngine

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.OpenFileDialog1.FileName = Me.txtImportFile.Text
        Me.OpenFileDialog1.DefaultExt = ".xml"
        Me.OpenFileDialog1.Filter = "XML file (*.xml)|*.xml"
        ' A dismissed dialog leaves the current path text unchanged.
        If Me.OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Me.txtImportFile.Text = Me.OpenFileDialog1.FileName
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' OK still enabled means no import has started, so Cancel just closes the form.
        If Me.btnOK.Enabled Then
            Me.Close()
        Else
            If Not mRatesEngine Is Nothing Then _
                mRatesEngine.Cancel()
        End If
    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Me.txtImportFile.Text.Length = 0 Then
            MsgBox("Please select your import file.")
            Me.txtImportFile.Focus()
            Exit Sub
        End If
        If Not System.IO.File.Exists(Me.txtImportFile.Text) Then
            MsgBox("Import file does not exist. Please select a valid import file.")
            Me.txtImportFile.Focus()
            Exit Sub
        End If

        ' A disabled OK marks an import as running, which btnCancel_Click relies on.
        Me.btnOK.Enabled = False
        Try
            mRatesEngine = New RatesEngine

            Me.ProgressBar1.Visible = True
            mRatesEngine.ImportRateSet(Me.txtImportFile.Text, mSystemConnection, False)
            MsgBox("Import complete")

        Catch excp As Exception
            MsgBox(excp.Message)

        Finally
            ' Runs after both success and failure, so each form performs at most one import.
            Me.Close()
        End Try
    End Sub

    Private Sub RatesEngine_OnProgress(ByVal progressDescription As System.String, ByVal progressValue As System.Int32) Handles mRatesEngine.OnProgress
        ' A Nothing description starts a new phase, and progressValue becomes the bar's maximum:
        ' (Nothing, 200) resets the bar to 0 of 200, then ("Rates", 50) moves it to 50.
        If (progressDescription Is Nothing) Then
            Me.ProgressBar1.Minimum = 0
            Me.ProgressBar1.Value = 0
            Me.ProgressBar1.Maximum = progressValue
            Me.ProgressBar1.Visible = True
        Else
            Me.ProgressBar1.Value = progressValue
            Me.Label1.Text = progressDescription
        End If
        ' Lets the blocked UI thread repaint and process the Cancel click while the import is
        ' still running.
        Application.DoEvents()
    End Sub
End Class
