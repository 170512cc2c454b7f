<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportOptionsForm
    Inherits Ltas.Utility.InteriorWizardPage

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportOptionsForm))
        Me.radioPCLTAS = New System.Windows.Forms.RadioButton()
        Me.radioSystemDefault = New System.Windows.Forms.RadioButton()
        Me.radioCurrent = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnBrowsePerson = New System.Windows.Forms.Button()
        Me.txtImportFile = New System.Windows.Forms.TextBox()
        Me.radioFromImportFile = New System.Windows.Forms.RadioButton()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Retrieve Import Options"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(389, 36)
        Me.m_subtitleLabel.Text = "This step will allow you to retrieve options saved from a previous run of the Impo" & _
            "rt Wizard."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(497, 63)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(497, 2)
        '
        'radioPCLTAS
        '
        Me.radioPCLTAS.Location = New System.Drawing.Point(57, 122)
        Me.radioPCLTAS.Name = "radioPCLTAS"
        Me.radioPCLTAS.Size = New System.Drawing.Size(200, 18)
        Me.radioPCLTAS.TabIndex = 6
        Me.radioPCLTAS.Text = "Use PC-LTAS defaults"
        '
        'radioSystemDefault
        '
        Me.radioSystemDefault.Location = New System.Drawing.Point(57, 98)
        Me.radioSystemDefault.Name = "radioSystemDefault"
        Me.radioSystemDefault.Size = New System.Drawing.Size(200, 18)
        Me.radioSystemDefault.TabIndex = 5
        Me.radioSystemDefault.Text = "Use system defaults"
        '
        'radioCurrent
        '
        Me.radioCurrent.Checked = True
        Me.radioCurrent.Location = New System.Drawing.Point(57, 195)
        Me.radioCurrent.Name = "radioCurrent"
        Me.radioCurrent.Size = New System.Drawing.Size(348, 21)
        Me.radioCurrent.TabIndex = 10
        Me.radioCurrent.TabStop = True
        Me.radioCurrent.Text = "Keep current option settings"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(41, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(280, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "What options do you want to start with?"
        '
        'btnBrowsePerson
        '
        Me.btnBrowsePerson.Image = CType(resources.GetObject("btnBrowsePerson.Image"), System.Drawing.Image)
        Me.btnBrowsePerson.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBrowsePerson.Location = New System.Drawing.Point(417, 170)
        Me.btnBrowsePerson.Name = "btnBrowsePerson"
        Me.btnBrowsePerson.Size = New System.Drawing.Size(24, 21)
        Me.btnBrowsePerson.TabIndex = 9
        '
        'txtImportFile
        '
        Me.txtImportFile.Location = New System.Drawing.Point(73, 170)
        Me.txtImportFile.Name = "txtImportFile"
        Me.txtImportFile.Size = New System.Drawing.Size(336, 20)
        Me.txtImportFile.TabIndex = 8
        '
        'radioFromImportFile
        '
        Me.radioFromImportFile.Location = New System.Drawing.Point(57, 146)
        Me.radioFromImportFile.Name = "radioFromImportFile"
        Me.radioFromImportFile.Size = New System.Drawing.Size(216, 18)
        Me.radioFromImportFile.TabIndex = 7
        Me.radioFromImportFile.Text = "Use options from an exported project"
        '
        'ImportOptionsForm
        '
        Me.Controls.Add(Me.btnBrowsePerson)
        Me.Controls.Add(Me.txtImportFile)
        Me.Controls.Add(Me.radioFromImportFile)
        Me.Controls.Add(Me.radioPCLTAS)
        Me.Controls.Add(Me.radioSystemDefault)
        Me.Controls.Add(Me.radioCurrent)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ImportOptionsForm"
        Me.Size = New System.Drawing.Size(497, 354)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.radioCurrent, 0)
        Me.Controls.SetChildIndex(Me.radioSystemDefault, 0)
        Me.Controls.SetChildIndex(Me.radioPCLTAS, 0)
        Me.Controls.SetChildIndex(Me.radioFromImportFile, 0)
        Me.Controls.SetChildIndex(Me.txtImportFile, 0)
        Me.Controls.SetChildIndex(Me.btnBrowsePerson, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents radioPCLTAS As System.Windows.Forms.RadioButton
    Friend WithEvents radioSystemDefault As System.Windows.Forms.RadioButton
    Friend WithEvents radioCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBrowsePerson As System.Windows.Forms.Button
    Friend WithEvents txtImportFile As System.Windows.Forms.TextBox
    Friend WithEvents radioFromImportFile As System.Windows.Forms.RadioButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
