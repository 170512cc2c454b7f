<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProjectOptionsForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents lblGlobalCatDelete As System.Windows.Forms.Label
    Friend WithEvents cbIncludeGlobalCats As System.Windows.Forms.CheckBox
    Friend WithEvents gridGlobalCats As System.Windows.Forms.DataGrid
    Friend WithEvents cmboRates As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents dtStudyEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtStudyStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DataGridTextBoxColumn1 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn2 As System.Windows.Forms.DataGridTextBoxColumn
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblGlobalCatDelete = New System.Windows.Forms.Label
        Me.cbIncludeGlobalCats = New System.Windows.Forms.CheckBox
        Me.gridGlobalCats = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.DataGridTextBoxColumn1 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DataGridTextBoxColumn2 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.cmboRates = New System.Windows.Forms.ComboBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.dtStudyEnd = New System.Windows.Forms.DateTimePicker
        Me.dtStudyStart = New System.Windows.Forms.DateTimePicker
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridGlobalCats, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Project options"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(389, 37)
        Me.m_subtitleLabel.Text = "Specify reference rates, the study period and other project options."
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
        'lblGlobalCatDelete
        '
        Me.lblGlobalCatDelete.Location = New System.Drawing.Point(57, 344)
        Me.lblGlobalCatDelete.Name = "lblGlobalCatDelete"
        Me.lblGlobalCatDelete.Size = New System.Drawing.Size(424, 24)
        Me.lblGlobalCatDelete.TabIndex = 12
        Me.lblGlobalCatDelete.Text = "* To delete a categorical, select the row and press the 'Delete' key."
        '
        'cbIncludeGlobalCats
        '
        Me.cbIncludeGlobalCats.Location = New System.Drawing.Point(47, 178)
        Me.cbIncludeGlobalCats.Name = "cbIncludeGlobalCats"
        Me.cbIncludeGlobalCats.Size = New System.Drawing.Size(199, 29)
        Me.cbIncludeGlobalCats.TabIndex = 10
        Me.cbIncludeGlobalCats.Text = "Include Global Categoricals"
        '
        'gridGlobalCats
        '
        Me.gridGlobalCats.AllowSorting = False
        Me.gridGlobalCats.CaptionVisible = False
        Me.gridGlobalCats.DataMember = ""
        Me.gridGlobalCats.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridGlobalCats.Location = New System.Drawing.Point(60, 203)
        Me.gridGlobalCats.Name = "gridGlobalCats"
        Me.gridGlobalCats.Size = New System.Drawing.Size(424, 138)
        Me.gridGlobalCats.TabIndex = 11
        Me.gridGlobalCats.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.DataGrid = Me.gridGlobalCats
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DataGridTextBoxColumn1, Me.DataGridTextBoxColumn2})
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        '
        'DataGridTextBoxColumn1
        '
        Me.DataGridTextBoxColumn1.Format = ""
        Me.DataGridTextBoxColumn1.FormatInfo = Nothing
        Me.DataGridTextBoxColumn1.HeaderText = "Name"
        Me.DataGridTextBoxColumn1.MappingName = "Name"
        Me.DataGridTextBoxColumn1.NullText = ""
        Me.DataGridTextBoxColumn1.Width = 75
        '
        'DataGridTextBoxColumn2
        '
        Me.DataGridTextBoxColumn2.Format = ""
        Me.DataGridTextBoxColumn2.FormatInfo = Nothing
        Me.DataGridTextBoxColumn2.HeaderText = "Description"
        Me.DataGridTextBoxColumn2.MappingName = "Description"
        Me.DataGridTextBoxColumn2.NullText = ""
        Me.DataGridTextBoxColumn2.Width = 310
        '
        'cmboRates
        '
        Me.cmboRates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboRates.Location = New System.Drawing.Point(60, 96)
        Me.cmboRates.Name = "cmboRates"
        Me.cmboRates.Size = New System.Drawing.Size(336, 21)
        Me.cmboRates.TabIndex = 5
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(44, 72)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(216, 24)
        Me.Label31.TabIndex = 4
        Me.Label31.Text = "Reference Rates"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtStudyEnd
        '
        Me.dtStudyEnd.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtStudyEnd.Location = New System.Drawing.Point(220, 152)
        Me.dtStudyEnd.Name = "dtStudyEnd"
        Me.dtStudyEnd.Size = New System.Drawing.Size(112, 20)
        Me.dtStudyEnd.TabIndex = 9
        '
        'dtStudyStart
        '
        Me.dtStudyStart.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtStudyStart.Location = New System.Drawing.Point(60, 152)
        Me.dtStudyStart.Name = "dtStudyStart"
        Me.dtStudyStart.Size = New System.Drawing.Size(112, 20)
        Me.dtStudyStart.TabIndex = 7
        Me.dtStudyStart.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(204, 128)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(128, 24)
        Me.Label30.TabIndex = 8
        Me.Label30.Text = "Study End Date"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(44, 128)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(136, 24)
        Me.Label29.TabIndex = 6
        Me.Label29.Text = "Study Begin Date"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProjectOptionsForm
        '
        Me.Controls.Add(Me.lblGlobalCatDelete)
        Me.Controls.Add(Me.cmboRates)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.gridGlobalCats)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.dtStudyStart)
        Me.Controls.Add(Me.cbIncludeGlobalCats)
        Me.Controls.Add(Me.dtStudyEnd)
        Me.Name = "ProjectOptionsForm"
        Me.Size = New System.Drawing.Size(497, 378)
        Me.Controls.SetChildIndex(Me.dtStudyEnd, 0)
        Me.Controls.SetChildIndex(Me.cbIncludeGlobalCats, 0)
        Me.Controls.SetChildIndex(Me.dtStudyStart, 0)
        Me.Controls.SetChildIndex(Me.Label31, 0)
        Me.Controls.SetChildIndex(Me.Label30, 0)
        Me.Controls.SetChildIndex(Me.gridGlobalCats, 0)
        Me.Controls.SetChildIndex(Me.Label29, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.cmboRates, 0)
        Me.Controls.SetChildIndex(Me.lblGlobalCatDelete, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridGlobalCats, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
