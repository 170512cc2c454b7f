<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StratifyWizard
    Inherits Ltas.Utility.WizardForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'm_backButton
        '
        Me.m_backButton.Location = New System.Drawing.Point(260, 10)
        '
        'm_nextButton
        '
        Me.m_nextButton.Location = New System.Drawing.Point(335, 10)
        '
        'm_cancelButton
        '
        Me.m_cancelButton.Location = New System.Drawing.Point(420, 10)
        '
        'm_finishButton
        '
        Me.m_finishButton.Location = New System.Drawing.Point(335, 10)
        '
        'm_separator
        '
        Me.m_separator.Size = New System.Drawing.Size(503, 2)
        '
        'StratifyWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(497, 360)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "StratifyWizard"
        Me.Text = "Stratify Wizard"
        Me.ResumeLayout(False)

    End Sub
End Class
