' Imports the XML file the user picks through RatesEngine.ImportCauseMap on the connection given
' to the constructor, and shows the engine's OnProgress events in a progress bar. btnOK stays
' disabled while an import runs, and btnCancel_Click uses that to choose between closing the form
' and cancelling the engine. The form closes once the import ends, whether it succeeded or failed.
Imports System.Data.SqlClient

Public Class ImportIcdMappingForm

	Private mSystemConnection As SqlConnection
	Private WithEvents mRatesEngine As RatesEngine

	Public Sub New(ByVal systemConnection As SqlConnection)
		Me.New()
		mSystemConnection = systemConnection
	End Sub

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		' The dialog opens at the path already typed, and only a confirmed choice replaces that
		' path.
		OpenFileDialog1.FileName = txtImportFile.Text
		OpenFileDialog1.DefaultExt = ".xml"
		OpenFileDialog1.Filter = "XML file (*.xml)|*.xml"

		If (OpenFileDialog1.ShowDialog() = DialogResult.OK) Then
			txtImportFile.Text = OpenFileDialog1.FileName
		End If
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		If btnOK.Enabled Then
			Me.Close()
		Else
			If Not mRatesEngine Is Nothing Then
				mRatesEngine.Cancel()
			End If
		End If
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		If txtImportFile.Text.Length = 0 Then
			MsgBox("Please select your import file.")
			txtImportFile.Focus()
			Exit Sub
		ElseIf Not System.IO.File.Exists(txtImportFile.Text) Then
			MsgBox("Import file does not exist. Please select a valid import file.")
			txtImportFile.Focus()
			Exit Sub
		End If

		btnOK.Enabled = False
		Try
			mRatesEngine = New RatesEngine
			' The call blocks until the import returns, and the Finally closes the form after
			' either outcome, so btnOK is never enabled again.
			mRatesEngine.ImportCauseMap(txtImportFile.Text, mSystemConnection, False)
			MsgBox("Import complete")
		Catch ex As Exception
			MsgBox(ex.Message)
		Finally
			Me.Close()
		End Try
	End Sub

	Private Sub RatesEngine_OnProgress(ByVal progressDescription As String, ByVal progressValue As Integer) Handles mRatesEngine.OnProgress
		' A Nothing description starts the run, and progressValue then sets the bar's Maximum;
		' later calls move the bar and change the caption.
		If progressDescription Is Nothing Then
			ProgressBar1.Minimum = 0
			ProgressBar1.Value = 0
			ProgressBar1.Maximum = progressValue
			ProgressBar1.Visible = True
		Else
			ProgressBar1.Value = progressValue
			Label1.Text = progressDescription
		End If
		' Handles pending window messages so the bar repaints and a Cancel click can run before
		' ImportCauseMap returns.
		Application.DoEvents()
	End Sub

End Class
