Partial Class ImportIcdMappingForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents txtImportFile As System.Windows.Forms.TextBox
	Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.txtImportFile = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.SuspendLayout()
		'
		'txtImportFile
		'
		Me.txtImportFile.Location = New System.Drawing.Point(24, 32)
		Me.txtImportFile.Name = "txtImportFile"
		Me.txtImportFile.Size = New System.Drawing.Size(352, 20)
		Me.txtImportFile.TabIndex = 0
		Me.txtImportFile.Text = ""
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(176, 16)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Cause Map Description File:"
		'
		'Button1
		'
		Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Button1.Location = New System.Drawing.Point(384, 32)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(24, 24)
		Me.Button1.TabIndex = 4
		Me.Button1.Text = "..."
		'
		'btnOK
		'
		Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnOK.Location = New System.Drawing.Point(320, 72)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(96, 24)
		Me.btnOK.TabIndex = 5
		Me.btnOK.Text = "OK"
		'
		'btnCancel
		'
		Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnCancel.Location = New System.Drawing.Point(216, 72)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(96, 24)
		Me.btnCancel.TabIndex = 6
		Me.btnCancel.Text = "Cancel"
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(8, 32)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(416, 24)
		Me.ProgressBar1.TabIndex = 7
		Me.ProgressBar1.Visible = False
		'
		'ImportIcdMappingForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(432, 110)
		Me.Controls.Add(ProgressBar1)
		Me.Controls.Add(txtImportFile)
		Me.Controls.Add(btnCancel)
		Me.Controls.Add(btnOK)
		Me.Controls.Add(Button1)
		Me.Controls.Add(Label1)
		Me.Name = "ImportIcdMappingForm"
		Me.Text = "Import Cause Map"
		Me.ResumeLayout(False)

	End Sub

End Class
