<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class PersonFixedForm
    Inherits Ltas.Utility.InteriorWizardPage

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
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtRawPF = New System.Windows.Forms.RichTextBox
        Me.txtWidthPF = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtColumnPF = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.gridMapPF = New System.Windows.Forms.DataGrid
        Me.btnRedefinePF = New System.Windows.Forms.Button
        Me.cmboFieldsPF = New System.Windows.Forms.ComboBox
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridMapPF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Mapping of Fixed Person Fields"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(548, 36)
        Me.m_subtitleLabel.Text = "This preview displays how Import sees your data.  If this is not correct, you can" & _
            " select a field from the list, change the associated column and width, and press" & _
            " ""APPLY""."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(594, 63)
        '
        'm_headerPicture
        '
        Me.m_headerPicture.Location = New System.Drawing.Point(540, 5)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(594, 2)
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(28, 83)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(74, 24)
        Me.Label37.TabIndex = 4
        Me.Label37.Text = "Map Field"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(28, 198)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(392, 24)
        Me.Label15.TabIndex = 13
        Me.Label15.Text = "LTAS Field Mappings (of first 500 records)"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(28, 110)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(216, 24)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "Raw Input Data"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtRawPF
        '
        Me.txtRawPF.Font = New System.Drawing.Font("Courier New", 8.0!)
        Me.txtRawPF.Location = New System.Drawing.Point(44, 134)
        Me.txtRawPF.Name = "txtRawPF"
        Me.txtRawPF.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Horizontal
        Me.txtRawPF.Size = New System.Drawing.Size(523, 56)
        Me.txtRawPF.TabIndex = 12
        Me.txtRawPF.Text = ""
        Me.txtRawPF.WordWrap = False
        '
        'txtWidthPF
        '
        Me.txtWidthPF.Location = New System.Drawing.Point(387, 78)
        Me.txtWidthPF.Name = "txtWidthPF"
        Me.txtWidthPF.Size = New System.Drawing.Size(32, 20)
        Me.txtWidthPF.TabIndex = 9
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(335, 83)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(50, 15)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "width"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtColumnPF
        '
        Me.txtColumnPF.Location = New System.Drawing.Point(302, 78)
        Me.txtColumnPF.Name = "txtColumnPF"
        Me.txtColumnPF.Size = New System.Drawing.Size(32, 20)
        Me.txtColumnPF.TabIndex = 7
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(229, 82)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(71, 16)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "to column"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'gridMapPF
        '
        Me.gridMapPF.AllowSorting = False
        Me.gridMapPF.CaptionVisible = False
        Me.gridMapPF.DataMember = ""
        Me.gridMapPF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapPF.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapPF.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridMapPF.Location = New System.Drawing.Point(44, 222)
        Me.gridMapPF.Name = "gridMapPF"
        Me.gridMapPF.ReadOnly = True
        Me.gridMapPF.Size = New System.Drawing.Size(523, 120)
        Me.gridMapPF.TabIndex = 14
        '
        'btnRedefinePF
        '
        Me.btnRedefinePF.Location = New System.Drawing.Point(426, 76)
        Me.btnRedefinePF.Name = "btnRedefinePF"
        Me.btnRedefinePF.Size = New System.Drawing.Size(70, 24)
        Me.btnRedefinePF.TabIndex = 10
        Me.btnRedefinePF.Text = "Apply"
        '
        'cmboFieldsPF
        '
        Me.cmboFieldsPF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboFieldsPF.Location = New System.Drawing.Point(102, 78)
        Me.cmboFieldsPF.Name = "cmboFieldsPF"
        Me.cmboFieldsPF.Size = New System.Drawing.Size(126, 21)
        Me.cmboFieldsPF.TabIndex = 5
        '
        'PersonFixedForm
        '
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtRawPF)
        Me.Controls.Add(Me.txtWidthPF)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtColumnPF)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.gridMapPF)
        Me.Controls.Add(Me.btnRedefinePF)
        Me.Controls.Add(Me.cmboFieldsPF)
        Me.Name = "PersonFixedForm"
        Me.Size = New System.Drawing.Size(594, 354)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.cmboFieldsPF, 0)
        Me.Controls.SetChildIndex(Me.btnRedefinePF, 0)
        Me.Controls.SetChildIndex(Me.gridMapPF, 0)
        Me.Controls.SetChildIndex(Me.Label12, 0)
        Me.Controls.SetChildIndex(Me.txtColumnPF, 0)
        Me.Controls.SetChildIndex(Me.Label13, 0)
        Me.Controls.SetChildIndex(Me.txtWidthPF, 0)
        Me.Controls.SetChildIndex(Me.txtRawPF, 0)
        Me.Controls.SetChildIndex(Me.Label14, 0)
        Me.Controls.SetChildIndex(Me.Label15, 0)
        Me.Controls.SetChildIndex(Me.Label37, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridMapPF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtRawPF As System.Windows.Forms.RichTextBox
    Friend WithEvents txtWidthPF As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtColumnPF As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents gridMapPF As System.Windows.Forms.DataGrid
    Friend WithEvents btnRedefinePF As System.Windows.Forms.Button
    Friend WithEvents cmboFieldsPF As System.Windows.Forms.ComboBox

End Class
