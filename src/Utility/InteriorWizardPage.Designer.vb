Namespace Utility

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class InteriorWizardPage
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
            Me.m_headerPanel = New System.Windows.Forms.Panel
            Me.m_titleLabel = New System.Windows.Forms.Label
            Me.m_subtitleLabel = New System.Windows.Forms.Label
            Me.m_headerPicture = New System.Windows.Forms.PictureBox
            Me.m_headerSeparator = New System.Windows.Forms.Label
            CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'm_headerPanel
            '
            Me.m_headerPanel.BackColor = System.Drawing.Color.White
            Me.m_headerPanel.Location = New System.Drawing.Point(0, 0)
            Me.m_headerPanel.Name = "m_headerPanel"
            Me.m_headerPanel.Size = New System.Drawing.Size(497, 63)
            Me.m_headerPanel.TabIndex = 0
            '
            'm_titleLabel
            '
            Me.m_titleLabel.BackColor = System.Drawing.Color.White
            Me.m_titleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
            Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
            Me.m_titleLabel.Name = "m_titleLabel"
            Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
            Me.m_titleLabel.TabIndex = 1
            '
            'm_subtitleLabel
            '
            Me.m_subtitleLabel.BackColor = System.Drawing.Color.White
            Me.m_subtitleLabel.Location = New System.Drawing.Point(40, 24)
            Me.m_subtitleLabel.Name = "m_subtitleLabel"
            Me.m_subtitleLabel.Size = New System.Drawing.Size(390, 36)
            Me.m_subtitleLabel.TabIndex = 2
            '
            'm_headerPicture
            '
            Me.m_headerPicture.BackColor = System.Drawing.Color.White
            Me.m_headerPicture.Location = New System.Drawing.Point(441, 5)
            Me.m_headerPicture.Name = "m_headerPicture"
            Me.m_headerPicture.Size = New System.Drawing.Size(49, 49)
            Me.m_headerPicture.TabIndex = 3
            Me.m_headerPicture.TabStop = False
            '
            'm_headerSeparator
            '
            Me.m_headerSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.m_headerSeparator.Location = New System.Drawing.Point(0, 63)
            Me.m_headerSeparator.Name = "m_headerSeparator"
            Me.m_headerSeparator.Size = New System.Drawing.Size(497, 2)
            Me.m_headerSeparator.TabIndex = 4
            '
            'InteriorWizardPage
            '
            Me.Controls.Add(Me.m_titleLabel)
            Me.Controls.Add(Me.m_subtitleLabel)
            Me.Controls.Add(Me.m_headerPicture)
            Me.Controls.Add(Me.m_headerSeparator)
            Me.Controls.Add(Me.m_headerPanel)
            Me.Name = "InteriorWizardPage"
            CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents m_headerPanel As System.Windows.Forms.Panel
        Friend WithEvents m_titleLabel As System.Windows.Forms.Label
        Friend WithEvents m_subtitleLabel As System.Windows.Forms.Label
        Friend WithEvents m_headerPicture As System.Windows.Forms.PictureBox
        Friend WithEvents m_headerSeparator As System.Windows.Forms.Label

    End Class

End Namespace
