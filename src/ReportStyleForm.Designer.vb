<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportStyleForm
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
        Me.rbDirectStandardization = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.rbGrid = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbList = New System.Windows.Forms.RadioButton()
        Me.rbObservedExpected = New System.Windows.Forms.RadioButton()
        Me.rbPersonYears = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Text = "Choose Report Style"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Text = "Choose the style of Analysis Report that you would like to generate."
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Size = New System.Drawing.Size(497, 2)
        '
        'rbDirectStandardization
        '
        Me.rbDirectStandardization.Location = New System.Drawing.Point(49, 161)
        Me.rbDirectStandardization.Name = "rbDirectStandardization"
        Me.rbDirectStandardization.Size = New System.Drawing.Size(340, 16)
        Me.rbDirectStandardization.TabIndex = 7
        Me.rbDirectStandardization.Text = "Standardized Rate Ratio"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(33, 193)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 16)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Report Layout"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbGrid
        '
        Me.rbGrid.Checked = True
        Me.rbGrid.Location = New System.Drawing.Point(0, 8)
        Me.rbGrid.Name = "rbGrid"
        Me.rbGrid.Size = New System.Drawing.Size(272, 16)
        Me.rbGrid.TabIndex = 0
        Me.rbGrid.TabStop = True
        Me.rbGrid.Tag = "layout"
        Me.rbGrid.Text = "Grid "
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbGrid)
        Me.Panel1.Controls.Add(Me.rbList)
        Me.Panel1.Location = New System.Drawing.Point(49, 209)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(384, 56)
        Me.Panel1.TabIndex = 9
        '
        'rbList
        '
        Me.rbList.Location = New System.Drawing.Point(0, 32)
        Me.rbList.Name = "rbList"
        Me.rbList.Size = New System.Drawing.Size(272, 16)
        Me.rbList.TabIndex = 1
        Me.rbList.Tag = "layout"
        Me.rbList.Text = "List"
        '
        'rbObservedExpected
        '
        Me.rbObservedExpected.Location = New System.Drawing.Point(49, 137)
        Me.rbObservedExpected.Name = "rbObservedExpected"
        Me.rbObservedExpected.Size = New System.Drawing.Size(313, 16)
        Me.rbObservedExpected.TabIndex = 6
        Me.rbObservedExpected.Text = "Standardized Mortality Ratio"
        '
        'rbPersonYears
        '
        Me.rbPersonYears.Checked = True
        Me.rbPersonYears.Location = New System.Drawing.Point(49, 113)
        Me.rbPersonYears.Name = "rbPersonYears"
        Me.rbPersonYears.Size = New System.Drawing.Size(288, 16)
        Me.rbPersonYears.TabIndex = 5
        Me.rbPersonYears.TabStop = True
        Me.rbPersonYears.Text = "Distribution of Person Years"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(33, 89)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Report Style"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ReportStyleForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.rbDirectStandardization)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.rbObservedExpected)
        Me.Controls.Add(Me.rbPersonYears)
        Me.Controls.Add(Me.Label2)
        Me.Name = "ReportStyleForm"
        Me.Size = New System.Drawing.Size(497, 354)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.rbPersonYears, 0)
        Me.Controls.SetChildIndex(Me.rbObservedExpected, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.Label6, 0)
        Me.Controls.SetChildIndex(Me.rbDirectStandardization, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rbDirectStandardization As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents rbGrid As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbList As System.Windows.Forms.RadioButton
    Friend WithEvents rbObservedExpected As System.Windows.Forms.RadioButton
    Friend WithEvents rbPersonYears As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
