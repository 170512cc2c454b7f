<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutcomeIcdRevForm
    Inherits Ltas.Utility.InteriorWizardPage

    'OutcomeIcdRevForm overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cbIncludeUnderlying = New System.Windows.Forms.CheckBox
        Me.cbIncludeTerminal = New System.Windows.Forms.CheckBox
        Me.mRevisionLabel = New System.Windows.Forms.Label
        Me.cbGlobalICD = New System.Windows.Forms.ComboBox
        Me.rbOutcomeFileICD = New System.Windows.Forms.RadioButton
        Me.rbGlobalICD = New System.Windows.Forms.RadioButton
        Me.rbComtempICD = New System.Windows.Forms.RadioButton
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Outcome File Options"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(404, 36)
        Me.m_subtitleLabel.Text = "Use these options to control what fields are included in the import file and selec" & _
            "t how ICD revisions should be determined."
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
        'cbIncludeUnderlying
        '
        Me.cbIncludeUnderlying.Location = New System.Drawing.Point(44, 101)
        Me.cbIncludeUnderlying.Name = "cbIncludeUnderlying"
        Me.cbIncludeUnderlying.Size = New System.Drawing.Size(288, 24)
        Me.cbIncludeUnderlying.TabIndex = 5
        Me.cbIncludeUnderlying.Text = "Include Underlying Flag"
        '
        'cbIncludeTerminal
        '
        Me.cbIncludeTerminal.Location = New System.Drawing.Point(44, 77)
        Me.cbIncludeTerminal.Name = "cbIncludeTerminal"
        Me.cbIncludeTerminal.Size = New System.Drawing.Size(296, 24)
        Me.cbIncludeTerminal.TabIndex = 4
        Me.cbIncludeTerminal.Text = "Include Terminal Flag"
        '
        'mRevisionLabel
        '
        Me.mRevisionLabel.Location = New System.Drawing.Point(44, 141)
        Me.mRevisionLabel.Name = "mRevisionLabel"
        Me.mRevisionLabel.Size = New System.Drawing.Size(208, 16)
        Me.mRevisionLabel.TabIndex = 6
        Me.mRevisionLabel.Text = "Use ICD Revision:"
        Me.mRevisionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbGlobalICD
        '
        Me.cbGlobalICD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGlobalICD.Enabled = False
        Me.cbGlobalICD.Location = New System.Drawing.Point(76, 237)
        Me.cbGlobalICD.Name = "cbGlobalICD"
        Me.cbGlobalICD.Size = New System.Drawing.Size(240, 21)
        Me.cbGlobalICD.TabIndex = 10
        '
        'rbOutcomeFileICD
        '
        Me.rbOutcomeFileICD.Location = New System.Drawing.Point(60, 187)
        Me.rbOutcomeFileICD.Name = "rbOutcomeFileICD"
        Me.rbOutcomeFileICD.Size = New System.Drawing.Size(248, 18)
        Me.rbOutcomeFileICD.TabIndex = 8
        Me.rbOutcomeFileICD.Text = "From Outcome File"
        '
        'rbGlobalICD
        '
        Me.rbGlobalICD.Location = New System.Drawing.Point(60, 211)
        Me.rbGlobalICD.Name = "rbGlobalICD"
        Me.rbGlobalICD.Size = New System.Drawing.Size(192, 18)
        Me.rbGlobalICD.TabIndex = 9
        Me.rbGlobalICD.Text = "Global:"
        '
        'rbComtempICD
        '
        Me.rbComtempICD.Location = New System.Drawing.Point(60, 160)
        Me.rbComtempICD.Name = "rbComtempICD"
        Me.rbComtempICD.Size = New System.Drawing.Size(256, 21)
        Me.rbComtempICD.TabIndex = 7
        Me.rbComtempICD.Text = "In Effect at Time of Death"
        '
        'OutcomeIcdRevForm
        '
        Me.Controls.Add(Me.cbIncludeUnderlying)
        Me.Controls.Add(Me.cbIncludeTerminal)
        Me.Controls.Add(Me.mRevisionLabel)
        Me.Controls.Add(Me.cbGlobalICD)
        Me.Controls.Add(Me.rbOutcomeFileICD)
        Me.Controls.Add(Me.rbGlobalICD)
        Me.Controls.Add(Me.rbComtempICD)
        Me.Name = "OutcomeIcdRevForm"
        Me.Size = New System.Drawing.Size(497, 354)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.rbComtempICD, 0)
        Me.Controls.SetChildIndex(Me.rbGlobalICD, 0)
        Me.Controls.SetChildIndex(Me.rbOutcomeFileICD, 0)
        Me.Controls.SetChildIndex(Me.cbGlobalICD, 0)
        Me.Controls.SetChildIndex(Me.mRevisionLabel, 0)
        Me.Controls.SetChildIndex(Me.cbIncludeTerminal, 0)
        Me.Controls.SetChildIndex(Me.cbIncludeUnderlying, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbIncludeUnderlying As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncludeTerminal As System.Windows.Forms.CheckBox
    Friend WithEvents mRevisionLabel As System.Windows.Forms.Label
    Friend WithEvents cbGlobalICD As System.Windows.Forms.ComboBox
    Friend WithEvents rbOutcomeFileICD As System.Windows.Forms.RadioButton
    Friend WithEvents rbGlobalICD As System.Windows.Forms.RadioButton
    Friend WithEvents rbComtempICD As System.Windows.Forms.RadioButton

End Class
