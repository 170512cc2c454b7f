<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StratifyFinalPageForm
    Inherits Ltas.Utility.ExteriorWizardPage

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
        Me.lblDescription = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.m_watermarkPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Size = New System.Drawing.Size(385, 28)
        Me.m_titleLabel.Text = "Completing the LTAS Stratify Wizard"
        '
        'm_watermarkPicture
        '
        Me.m_watermarkPicture.Size = New System.Drawing.Size(164, 351)
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(175, 48)
        Me.lblDescription.MaximumSize = New System.Drawing.Size(300, 0)
        Me.lblDescription.MinimumSize = New System.Drawing.Size(300, 45)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(300, 45)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "You have successfully specified the information required to stratify data in LTAS" & _
            ".  Click on FINISH to save your selections and start the stratify process."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(170, 320)
        Me.Label1.MaximumSize = New System.Drawing.Size(300, 0)
        Me.Label1.MinimumSize = New System.Drawing.Size(300, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(300, 31)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "To close this Wizard, click Finish."
        '
        'StratifyFinalPageForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblDescription)
        Me.Name = "StratifyFinalPageForm"
        Me.Size = New System.Drawing.Size(583, 354)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.m_watermarkPicture, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        CType(Me.m_watermarkPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
