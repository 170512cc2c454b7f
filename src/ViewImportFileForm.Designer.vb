Partial Public Class ViewImportFileForm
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

    Friend WithEvents txtImportFile As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Required by the Windows Form Designer
    'Do not modify the following procedure using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtImportFile = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txtImportFile
        '
        Me.txtImportFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtImportFile.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImportFile.Location = New System.Drawing.Point(0, 0)
        Me.txtImportFile.Multiline = True
        Me.txtImportFile.Name = "txtImportFile"
        Me.txtImportFile.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtImportFile.Size = New System.Drawing.Size(384, 286)
        Me.txtImportFile.TabIndex = 0
        Me.txtImportFile.Text = ""
        Me.txtImportFile.WordWrap = False
        '
        'ViewImportFileForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 286)
        Me.Controls.Add(Me.txtImportFile)
        Me.Name = "ViewImportFileForm"
        Me.Text = "Import File"
        Me.ResumeLayout(False)

    End Sub

End Class
