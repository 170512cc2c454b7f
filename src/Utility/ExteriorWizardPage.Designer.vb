Namespace Utility

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class ExteriorWizardPage
        Inherits WizardPage

        'UserControl overrides dispose to clean up the component list.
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
            Me.m_watermarkPicture = New System.Windows.Forms.PictureBox
            Me.m_titleLabel = New System.Windows.Forms.Label
            Me.m_subtitleLabel = New System.Windows.Forms.Label
            CType(Me.m_watermarkPicture, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'm_watermarkPicture
            '
            Me.m_watermarkPicture.BackColor = System.Drawing.Color.White
            Me.m_watermarkPicture.Location = New System.Drawing.Point(0, 0)
            Me.m_watermarkPicture.Name = "m_watermarkPicture"
            Me.m_watermarkPicture.Size = New System.Drawing.Size(164, 354)
            Me.m_watermarkPicture.TabIndex = 0
            Me.m_watermarkPicture.TabStop = False
            '
            'm_titleLabel
            '
            Me.m_titleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
            Me.m_titleLabel.Location = New System.Drawing.Point(175, 12)
            Me.m_titleLabel.Name = "m_titleLabel"
            Me.m_titleLabel.Size = New System.Drawing.Size(310, 28)
            Me.m_titleLabel.TabIndex = 1
            '
            'm_subtitleLabel
            '
            Me.m_subtitleLabel.Location = New System.Drawing.Point(175, 100)
            Me.m_subtitleLabel.Name = "m_subtitleLabel"
            Me.m_subtitleLabel.Size = New System.Drawing.Size(310, 20)
            Me.m_subtitleLabel.TabIndex = 2
            '
            'ExteriorWizardPage
            '
            Me.Controls.Add(Me.m_titleLabel)
            Me.Controls.Add(Me.m_subtitleLabel)
            Me.Controls.Add(Me.m_watermarkPicture)
            Me.Name = "ExteriorWizardPage"
            CType(Me.m_watermarkPicture, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents m_watermarkPicture As System.Windows.Forms.PictureBox
        Friend WithEvents m_titleLabel As System.Windows.Forms.Label
        Friend WithEvents m_subtitleLabel As System.Windows.Forms.Label

    End Class

End Namespace
