<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExceptionDialogForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.lblMessage = New System.Windows.Forms.Label()
		Me.txtStackTrace = New System.Windows.Forms.TextBox()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.btnCopy = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'lblMessage
		'
		Me.lblMessage.Location = New System.Drawing.Point(15, 9)
		Me.lblMessage.Name = "lblMessage"
		Me.lblMessage.Size = New System.Drawing.Size(378, 61)
		Me.lblMessage.TabIndex = 0
		Me.lblMessage.Text = "Label1"
		'
		'txtStackTrace
		'
		Me.txtStackTrace.Location = New System.Drawing.Point(15, 73)
		Me.txtStackTrace.Multiline = True
		Me.txtStackTrace.Name = "txtStackTrace"
		Me.txtStackTrace.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtStackTrace.Size = New System.Drawing.Size(378, 157)
		Me.txtStackTrace.TabIndex = 1
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(318, 236)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(75, 23)
		Me.btnOK.TabIndex = 2
		Me.btnOK.Text = "OK"
		Me.btnOK.UseVisualStyleBackColor = True
		'
		'btnCopy
		'
		Me.btnCopy.Location = New System.Drawing.Point(190, 236)
		Me.btnCopy.Name = "btnCopy"
		Me.btnCopy.Size = New System.Drawing.Size(122, 23)
		Me.btnCopy.TabIndex = 3
		Me.btnCopy.Text = "Copy to Clipboard"
		Me.btnCopy.UseVisualStyleBackColor = True
		'
		'ExceptionDialogForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(405, 270)
		Me.Controls.Add(Me.btnCopy)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.txtStackTrace)
		Me.Controls.Add(Me.lblMessage)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ExceptionDialogForm"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "ExceptionDialogForm"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents lblMessage As System.Windows.Forms.Label
	Friend WithEvents txtStackTrace As System.Windows.Forms.TextBox
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnCopy As System.Windows.Forms.Button
End Class
