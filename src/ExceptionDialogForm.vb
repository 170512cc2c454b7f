Public Class ExceptionDialogForm

    ''' <summary>
    ''' Message fills the label and StackTrace the scrollable box. Copy to Clipboard joins both
    ''' under "Message=" and "Stack Trace=" lines.
    ''' </summary>
    Public Sub New(ByVal Message As String, ByVal StackTrace As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblMessage.Text = Message
		txtStackTrace.Text = StackTrace
	End Sub

	Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
		Clipboard.Clear()
		Clipboard.SetText("Message=" + lblMessage.Text + vbCrLf + "Stack Trace=" + txtStackTrace.Text)
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Me.Close()
	End Sub
End Class
