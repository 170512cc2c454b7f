<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportOptionsForm
    Inherits Utility.InteriorWizardPage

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
        Me.cmboFontSize = New System.Windows.Forms.ComboBox
        Me.lblFontSize = New System.Windows.Forms.Label
        Me.cmboColumnWidth = New System.Windows.Forms.ComboBox
        Me.lblColumnWidth = New System.Windows.Forms.Label
        Me.rbLandscape = New System.Windows.Forms.RadioButton
        Me.rbPortrait = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblReferenceGroup = New System.Windows.Forms.Label
        Me.cmboReferenceGroup = New System.Windows.Forms.ComboBox
        Me.txtReportName = New System.Windows.Forms.TextBox
        Me.cbSaveReport = New System.Windows.Forms.CheckBox
        Me.cmboCI = New System.Windows.Forms.ComboBox
        Me.lblCI = New System.Windows.Forms.Label
        Me.cmboVertical = New System.Windows.Forms.ComboBox
        Me.lblVertical = New System.Windows.Forms.Label
        Me.cmboHorizontal = New System.Windows.Forms.ComboBox
        Me.lblHorizontal = New System.Windows.Forms.Label
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Text = "Report Options"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Text = "Customize your report with the options below. "
        '
        'm_HeaderSeparator
        '
        Me.m_headerSeparator.Size = New System.Drawing.Size(497, 2)
        '
        'cmboFontSize
        '
        Me.cmboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboFontSize.Items.AddRange(New Object() {"7", "8", "9", "10"})
        Me.cmboFontSize.Location = New System.Drawing.Point(279, 212)
        Me.cmboFontSize.Name = "cmboFontSize"
        Me.cmboFontSize.Size = New System.Drawing.Size(152, 21)
        Me.cmboFontSize.TabIndex = 15
        '
        'lblFontSize
        '
        Me.lblFontSize.Location = New System.Drawing.Point(263, 188)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.Size = New System.Drawing.Size(160, 24)
        Me.lblFontSize.TabIndex = 14
        Me.lblFontSize.Text = "Font Size"
        Me.lblFontSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmboColumnWidth
        '
        Me.cmboColumnWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboColumnWidth.Items.AddRange(New Object() {"Narrow", "Medium", "Wide"})
        Me.cmboColumnWidth.Location = New System.Drawing.Point(47, 212)
        Me.cmboColumnWidth.Name = "cmboColumnWidth"
        Me.cmboColumnWidth.Size = New System.Drawing.Size(152, 21)
        Me.cmboColumnWidth.TabIndex = 13
        '
        'lblColumnWidth
        '
        Me.lblColumnWidth.Location = New System.Drawing.Point(31, 188)
        Me.lblColumnWidth.Name = "lblColumnWidth"
        Me.lblColumnWidth.Size = New System.Drawing.Size(160, 24)
        Me.lblColumnWidth.TabIndex = 12
        Me.lblColumnWidth.Text = "Column Width"
        Me.lblColumnWidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbLandscape
        '
        Me.rbLandscape.Location = New System.Drawing.Point(47, 300)
        Me.rbLandscape.Name = "rbLandscape"
        Me.rbLandscape.Size = New System.Drawing.Size(160, 24)
        Me.rbLandscape.TabIndex = 18
        Me.rbLandscape.Text = "Landscape"
        '
        'rbPortrait
        '
        Me.rbPortrait.Location = New System.Drawing.Point(47, 276)
        Me.rbPortrait.Name = "rbPortrait"
        Me.rbPortrait.Size = New System.Drawing.Size(184, 16)
        Me.rbPortrait.TabIndex = 17
        Me.rbPortrait.Text = "Portrait"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(31, 252)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 24)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Page Orientation"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReferenceGroup
        '
        Me.lblReferenceGroup.Location = New System.Drawing.Point(263, 132)
        Me.lblReferenceGroup.Name = "lblReferenceGroup"
        Me.lblReferenceGroup.Size = New System.Drawing.Size(200, 24)
        Me.lblReferenceGroup.TabIndex = 10
        Me.lblReferenceGroup.Text = "Reference Group"
        Me.lblReferenceGroup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmboReferenceGroup
        '
        Me.cmboReferenceGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboReferenceGroup.ItemHeight = 13
        Me.cmboReferenceGroup.Location = New System.Drawing.Point(279, 156)
        Me.cmboReferenceGroup.Name = "cmboReferenceGroup"
        Me.cmboReferenceGroup.Size = New System.Drawing.Size(184, 21)
        Me.cmboReferenceGroup.TabIndex = 11
        '
        'txtReportName
        '
        Me.txtReportName.Enabled = False
        Me.txtReportName.Location = New System.Drawing.Point(287, 276)
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.Size = New System.Drawing.Size(184, 20)
        Me.txtReportName.TabIndex = 20
        '
        'cbSaveReport
        '
        Me.cbSaveReport.Location = New System.Drawing.Point(271, 252)
        Me.cbSaveReport.Name = "cbSaveReport"
        Me.cbSaveReport.Size = New System.Drawing.Size(200, 24)
        Me.cbSaveReport.TabIndex = 19
        Me.cbSaveReport.Text = "Save Report As"
        '
        'cmboCI
        '
        Me.cmboCI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboCI.Items.AddRange(New Object() {"90% Two-Sided", "95% Two-Sided", "99% Two-Sided"})
        Me.cmboCI.Location = New System.Drawing.Point(47, 156)
        Me.cmboCI.Name = "cmboCI"
        Me.cmboCI.Size = New System.Drawing.Size(184, 21)
        Me.cmboCI.TabIndex = 9
        '
        'lblCI
        '
        Me.lblCI.Location = New System.Drawing.Point(31, 132)
        Me.lblCI.Name = "lblCI"
        Me.lblCI.Size = New System.Drawing.Size(192, 24)
        Me.lblCI.TabIndex = 8
        Me.lblCI.Text = "Confidence Interval"
        Me.lblCI.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmboVertical
        '
        Me.cmboVertical.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboVertical.Location = New System.Drawing.Point(47, 100)
        Me.cmboVertical.Name = "cmboVertical"
        Me.cmboVertical.Size = New System.Drawing.Size(184, 21)
        Me.cmboVertical.TabIndex = 5
        '
        'lblVertical
        '
        Me.lblVertical.Location = New System.Drawing.Point(31, 76)
        Me.lblVertical.Name = "lblVertical"
        Me.lblVertical.Size = New System.Drawing.Size(224, 24)
        Me.lblVertical.TabIndex = 4
        Me.lblVertical.Text = "Variable for Vertical Axis "
        Me.lblVertical.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmboHorizontal
        '
        Me.cmboHorizontal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboHorizontal.Items.AddRange(New Object() {"Arsenic level"})
        Me.cmboHorizontal.Location = New System.Drawing.Point(279, 100)
        Me.cmboHorizontal.Name = "cmboHorizontal"
        Me.cmboHorizontal.Size = New System.Drawing.Size(184, 21)
        Me.cmboHorizontal.TabIndex = 7
        '
        'lblHorizontal
        '
        Me.lblHorizontal.Location = New System.Drawing.Point(263, 76)
        Me.lblHorizontal.Name = "lblHorizontal"
        Me.lblHorizontal.Size = New System.Drawing.Size(222, 24)
        Me.lblHorizontal.TabIndex = 6
        Me.lblHorizontal.Text = "Variable for Horizontal Axis"
        Me.lblHorizontal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ReportOptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmboFontSize)
        Me.Controls.Add(Me.lblFontSize)
        Me.Controls.Add(Me.cmboColumnWidth)
        Me.Controls.Add(Me.lblColumnWidth)
        Me.Controls.Add(Me.rbLandscape)
        Me.Controls.Add(Me.rbPortrait)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblReferenceGroup)
        Me.Controls.Add(Me.cmboReferenceGroup)
        Me.Controls.Add(Me.txtReportName)
        Me.Controls.Add(Me.cbSaveReport)
        Me.Controls.Add(Me.cmboCI)
        Me.Controls.Add(Me.lblCI)
        Me.Controls.Add(Me.cmboVertical)
        Me.Controls.Add(Me.lblVertical)
        Me.Controls.Add(Me.cmboHorizontal)
        Me.Controls.Add(Me.lblHorizontal)
        Me.Name = "ReportOptionsForm"
        Me.Size = New System.Drawing.Size(497, 354)
        Me.Controls.SetChildIndex(Me.lblHorizontal, 0)
        Me.Controls.SetChildIndex(Me.cmboHorizontal, 0)
        Me.Controls.SetChildIndex(Me.lblVertical, 0)
        Me.Controls.SetChildIndex(Me.cmboVertical, 0)
        Me.Controls.SetChildIndex(Me.lblCI, 0)
        Me.Controls.SetChildIndex(Me.cmboCI, 0)
        Me.Controls.SetChildIndex(Me.cbSaveReport, 0)
        Me.Controls.SetChildIndex(Me.txtReportName, 0)
        Me.Controls.SetChildIndex(Me.cmboReferenceGroup, 0)
        Me.Controls.SetChildIndex(Me.lblReferenceGroup, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.rbPortrait, 0)
        Me.Controls.SetChildIndex(Me.rbLandscape, 0)
        Me.Controls.SetChildIndex(Me.lblColumnWidth, 0)
        Me.Controls.SetChildIndex(Me.cmboColumnWidth, 0)
        Me.Controls.SetChildIndex(Me.lblFontSize, 0)
        Me.Controls.SetChildIndex(Me.cmboFontSize, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmboFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents cmboColumnWidth As System.Windows.Forms.ComboBox
    Friend WithEvents lblColumnWidth As System.Windows.Forms.Label
    Friend WithEvents rbLandscape As System.Windows.Forms.RadioButton
    Friend WithEvents rbPortrait As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblReferenceGroup As System.Windows.Forms.Label
    Friend WithEvents cmboReferenceGroup As System.Windows.Forms.ComboBox
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents cbSaveReport As System.Windows.Forms.CheckBox
    Friend WithEvents cmboCI As System.Windows.Forms.ComboBox
    Friend WithEvents lblCI As System.Windows.Forms.Label
    Friend WithEvents cmboVertical As System.Windows.Forms.ComboBox
    Friend WithEvents lblVertical As System.Windows.Forms.Label
    Friend WithEvents cmboHorizontal As System.Windows.Forms.ComboBox
    Friend WithEvents lblHorizontal As System.Windows.Forms.Label

End Class
