<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimeAtRiskForm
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
        Me.dtGlobal = New System.Windows.Forms.DateTimePicker
        Me.rbDateLastObserved = New System.Windows.Forms.RadioButton
        Me.rbEndOfStudy = New System.Windows.Forms.RadioButton
        Me.mEndRiskLabel = New System.Windows.Forms.Label
        Me.cbGlobalDate = New System.Windows.Forms.CheckBox
        Me.cbFromPersonData = New System.Windows.Forms.CheckBox
        Me.cbStudyBeginDate = New System.Windows.Forms.CheckBox
        Me.cbFirstExpDate = New System.Windows.Forms.CheckBox
        Me.cbQualifyingBirthday = New System.Windows.Forms.CheckBox
        Me.cbRiskBeginDate = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Time At Risk Options"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(482, 36)
        Me.m_subtitleLabel.Text = "Earliest exposure to any agent.  If no exposure variables are included, a Risk B" & _
            "egin date must be included in the Person File and selected here."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(540, 63)
        '
        'm_headerPicture
        '
        Me.m_headerPicture.Location = New System.Drawing.Point(486, 5)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(540, 2)
        '
        'dtGlobal
        '
        Me.dtGlobal.Enabled = False
        Me.dtGlobal.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtGlobal.Location = New System.Drawing.Point(175, 218)
        Me.dtGlobal.Name = "dtGlobal"
        Me.dtGlobal.Size = New System.Drawing.Size(136, 20)
        Me.dtGlobal.TabIndex = 11
        '
        'rbDateLastObserved
        '
        Me.rbDateLastObserved.Location = New System.Drawing.Point(57, 298)
        Me.rbDateLastObserved.Name = "rbDateLastObserved"
        Me.rbDateLastObserved.Size = New System.Drawing.Size(440, 24)
        Me.rbDateLastObserved.TabIndex = 14
        Me.rbDateLastObserved.Text = "Earlier of Date Last Observed or End of Study"
        '
        'rbEndOfStudy
        '
        Me.rbEndOfStudy.Location = New System.Drawing.Point(57, 274)
        Me.rbEndOfStudy.Name = "rbEndOfStudy"
        Me.rbEndOfStudy.Size = New System.Drawing.Size(440, 24)
        Me.rbEndOfStudy.TabIndex = 13
        Me.rbEndOfStudy.Text = "End of Study"
        '
        'mEndRiskLabel
        '
        Me.mEndRiskLabel.Location = New System.Drawing.Point(41, 258)
        Me.mEndRiskLabel.Name = "mEndRiskLabel"
        Me.mEndRiskLabel.Size = New System.Drawing.Size(448, 16)
        Me.mEndRiskLabel.TabIndex = 12
        Me.mEndRiskLabel.Text = "End risk accumulation for Lost-To-Followup at:"
        Me.mEndRiskLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbGlobalDate
        '
        Me.cbGlobalDate.Location = New System.Drawing.Point(57, 221)
        Me.cbGlobalDate.Name = "cbGlobalDate"
        Me.cbGlobalDate.Size = New System.Drawing.Size(112, 16)
        Me.cbGlobalDate.TabIndex = 10
        Me.cbGlobalDate.Text = "Global Date:"
        '
        'cbFromPersonData
        '
        Me.cbFromPersonData.Location = New System.Drawing.Point(57, 194)
        Me.cbFromPersonData.Name = "cbFromPersonData"
        Me.cbFromPersonData.Size = New System.Drawing.Size(272, 24)
        Me.cbFromPersonData.TabIndex = 9
        Me.cbFromPersonData.Text = "From Person Data"
        '
        'cbStudyBeginDate
        '
        Me.cbStudyBeginDate.Location = New System.Drawing.Point(57, 170)
        Me.cbStudyBeginDate.Name = "cbStudyBeginDate"
        Me.cbStudyBeginDate.Size = New System.Drawing.Size(200, 24)
        Me.cbStudyBeginDate.TabIndex = 8
        Me.cbStudyBeginDate.Text = "Study Begin Date"
        '
        'cbFirstExpDate
        '
        Me.cbFirstExpDate.Location = New System.Drawing.Point(57, 146)
        Me.cbFirstExpDate.Name = "cbFirstExpDate"
        Me.cbFirstExpDate.Size = New System.Drawing.Size(192, 24)
        Me.cbFirstExpDate.TabIndex = 7
        Me.cbFirstExpDate.Text = "1st Exposed Date"
        '
        'cbQualifyingBirthday
        '
        Me.cbQualifyingBirthday.Checked = True
        Me.cbQualifyingBirthday.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.cbQualifyingBirthday.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cbQualifyingBirthday.Location = New System.Drawing.Point(57, 122)
        Me.cbQualifyingBirthday.Name = "cbQualifyingBirthday"
        Me.cbQualifyingBirthday.Size = New System.Drawing.Size(192, 24)
        Me.cbQualifyingBirthday.TabIndex = 6
        Me.cbQualifyingBirthday.Text = "Qualifying Birthday"
        '
        'cbRiskBeginDate
        '
        Me.cbRiskBeginDate.Checked = True
        Me.cbRiskBeginDate.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.cbRiskBeginDate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cbRiskBeginDate.Location = New System.Drawing.Point(57, 98)
        Me.cbRiskBeginDate.Name = "cbRiskBeginDate"
        Me.cbRiskBeginDate.Size = New System.Drawing.Size(192, 24)
        Me.cbRiskBeginDate.TabIndex = 5
        Me.cbRiskBeginDate.Text = "Rate Begin Date"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(41, 74)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(456, 24)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Begin risk accumulation at latest of selected candidate dates:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TimeAtRiskForm
        '
        Me.Controls.Add(Me.dtGlobal)
        Me.Controls.Add(Me.rbDateLastObserved)
        Me.Controls.Add(Me.rbEndOfStudy)
        Me.Controls.Add(Me.mEndRiskLabel)
        Me.Controls.Add(Me.cbGlobalDate)
        Me.Controls.Add(Me.cbFromPersonData)
        Me.Controls.Add(Me.cbStudyBeginDate)
        Me.Controls.Add(Me.cbFirstExpDate)
        Me.Controls.Add(Me.cbQualifyingBirthday)
        Me.Controls.Add(Me.cbRiskBeginDate)
        Me.Controls.Add(Me.Label9)
        Me.Name = "TimeAtRiskForm"
        Me.Size = New System.Drawing.Size(540, 354)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.Label9, 0)
        Me.Controls.SetChildIndex(Me.cbRiskBeginDate, 0)
        Me.Controls.SetChildIndex(Me.cbQualifyingBirthday, 0)
        Me.Controls.SetChildIndex(Me.cbFirstExpDate, 0)
        Me.Controls.SetChildIndex(Me.cbStudyBeginDate, 0)
        Me.Controls.SetChildIndex(Me.cbFromPersonData, 0)
        Me.Controls.SetChildIndex(Me.cbGlobalDate, 0)
        Me.Controls.SetChildIndex(Me.mEndRiskLabel, 0)
        Me.Controls.SetChildIndex(Me.rbEndOfStudy, 0)
        Me.Controls.SetChildIndex(Me.rbDateLastObserved, 0)
        Me.Controls.SetChildIndex(Me.dtGlobal, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dtGlobal As System.Windows.Forms.DateTimePicker
    Friend WithEvents rbDateLastObserved As System.Windows.Forms.RadioButton
    Friend WithEvents rbEndOfStudy As System.Windows.Forms.RadioButton
    Friend WithEvents mEndRiskLabel As System.Windows.Forms.Label
    Friend WithEvents cbGlobalDate As System.Windows.Forms.CheckBox
    Friend WithEvents cbFromPersonData As System.Windows.Forms.CheckBox
    Friend WithEvents cbStudyBeginDate As System.Windows.Forms.CheckBox
    Friend WithEvents cbFirstExpDate As System.Windows.Forms.CheckBox
    Friend WithEvents cbQualifyingBirthday As System.Windows.Forms.CheckBox
    Friend WithEvents cbRiskBeginDate As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label

End Class
