<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class ExportPCForm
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
	Friend WithEvents txtDatabaseDir As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnSelectAll As System.Windows.Forms.Button
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents lbTable As System.Windows.Forms.CheckedListBox
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.txtDatabaseDir = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Button1 = New System.Windows.Forms.Button
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnSelectAll = New System.Windows.Forms.Button
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.lbTable = New System.Windows.Forms.CheckedListBox
		Me.SuspendLayout()
		'
		'txtDatabaseDir
		'
		Me.txtDatabaseDir.Location = New System.Drawing.Point(24, 32)
		Me.txtDatabaseDir.Name = "txtDatabaseDir"
		Me.txtDatabaseDir.Size = New System.Drawing.Size(352, 20)
		Me.txtDatabaseDir.TabIndex = 0
		Me.txtDatabaseDir.Text = "C:\LTAS.PC\released\test09.ltp"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(144, 16)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "PC LTAS project file:"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(16, 64)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(152, 16)
		Me.Label2.TabIndex = 3
		Me.Label2.Text = "Tables to export:"
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(384, 32)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(24, 24)
		Me.Button1.TabIndex = 4
		Me.Button1.Text = "..."
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(320, 232)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(96, 24)
		Me.btnOK.TabIndex = 5
		Me.btnOK.Text = "OK"
		'
		'btnCancel
		'
		Me.btnCancel.Location = New System.Drawing.Point(216, 232)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(96, 24)
		Me.btnCancel.TabIndex = 6
		Me.btnCancel.Text = "Cancel"
		'
		'btnSelectAll
		'
		Me.btnSelectAll.Location = New System.Drawing.Point(24, 232)
		Me.btnSelectAll.Name = "btnSelectAll"
		Me.btnSelectAll.Size = New System.Drawing.Size(96, 24)
		Me.btnSelectAll.TabIndex = 8
		Me.btnSelectAll.Text = "Select All"
		'
		'lbTable
		'
		Me.lbTable.Items.AddRange(New Object() {"Observed Deaths", "Person Years"})
		Me.lbTable.Location = New System.Drawing.Point(24, 80)
		Me.lbTable.MultiColumn = True
		Me.lbTable.Name = "lbTable"
		Me.lbTable.Size = New System.Drawing.Size(392, 139)
		Me.lbTable.TabIndex = 7
		'
		'ExportPCForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(432, 262)
		Me.Controls.Add(Me.btnSelectAll)
		Me.Controls.Add(Me.lbTable)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.txtDatabaseDir)
		Me.Name = "ExportPCForm"
		Me.Text = "Compare PC LTAS Table"
		Me.ResumeLayout(False)

	End Sub

End Class
