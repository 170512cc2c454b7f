<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HistoryOptionalsForm
    Inherits Ltas.Utility.InteriorWizardPage

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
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
        Me.lblPersCatDelete = New System.Windows.Forms.Label
        Me.lblAgentDelete = New System.Windows.Forms.Label
        Me.cbIncludeAgents = New System.Windows.Forms.CheckBox
        Me.gridAgents = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.DataGridTextBoxColumn1 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DataGridBoolColumn1 = New System.Windows.Forms.DataGridBoolColumn
        Me.DataGridBoolColumn2 = New System.Windows.Forms.DataGridBoolColumn
        Me.DataGridBoolColumn3 = New System.Windows.Forms.DataGridBoolColumn
        Me.DataGridBoolColumn4 = New System.Windows.Forms.DataGridBoolColumn
        Me.DataGridBoolColumn5 = New System.Windows.Forms.DataGridBoolColumn
        Me.cbIncludePersCats = New System.Windows.Forms.CheckBox
        Me.gridPersCats = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle2 = New System.Windows.Forms.DataGridTableStyle
        Me.DataGridTextBoxColumn2 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DataGridTextBoxColumn3 = New System.Windows.Forms.DataGridTextBoxColumn
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridAgents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridPersCats, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "History File Fields"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(513, 36)
        Me.m_subtitleLabel.Text = "LTAS can stratify on any of the variables selected here.  Each selection demands " & _
            "more computer resources (memory, disk space, time).  Choose wisely."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(559, 63)
        '
        'm_headerPicture
        '
        Me.m_headerPicture.Location = New System.Drawing.Point(505, 5)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(559, 2)
        '
        'lblPersCatDelete
        '
        Me.lblPersCatDelete.Location = New System.Drawing.Point(59, 325)
        Me.lblPersCatDelete.Name = "lblPersCatDelete"
        Me.lblPersCatDelete.Size = New System.Drawing.Size(424, 24)
        Me.lblPersCatDelete.TabIndex = 9
        Me.lblPersCatDelete.Text = "* To delete a categorical, select the row and press the 'Delete' key."
        '
        'lblAgentDelete
        '
        Me.lblAgentDelete.Location = New System.Drawing.Point(59, 213)
        Me.lblAgentDelete.Name = "lblAgentDelete"
        Me.lblAgentDelete.Size = New System.Drawing.Size(424, 24)
        Me.lblAgentDelete.TabIndex = 6
        Me.lblAgentDelete.Text = "* To delete an agent, select the row and press the 'Delete' key."
        '
        'cbIncludeAgents
        '
        Me.cbIncludeAgents.Location = New System.Drawing.Point(43, 77)
        Me.cbIncludeAgents.Name = "cbIncludeAgents"
        Me.cbIncludeAgents.Size = New System.Drawing.Size(312, 24)
        Me.cbIncludeAgents.TabIndex = 4
        Me.cbIncludeAgents.Text = "Include Exposure Agents"
        '
        'gridAgents
        '
        Me.gridAgents.AllowSorting = False
        Me.gridAgents.CaptionVisible = False
        Me.gridAgents.DataMember = ""
        Me.gridAgents.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridAgents.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridAgents.Location = New System.Drawing.Point(59, 101)
        Me.gridAgents.Name = "gridAgents"
        Me.gridAgents.Size = New System.Drawing.Size(492, 112)
        Me.gridAgents.TabIndex = 5
        Me.gridAgents.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AllowSorting = False
        Me.DataGridTableStyle1.DataGrid = Me.gridAgents
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DataGridTextBoxColumn1, Me.DataGridBoolColumn1, Me.DataGridBoolColumn2, Me.DataGridBoolColumn3, Me.DataGridBoolColumn4, Me.DataGridBoolColumn5})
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
        'DataGridBoolColumn1
        '
        Me.DataGridBoolColumn1.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataGridBoolColumn1.AllowNull = False
        Me.DataGridBoolColumn1.HeaderText = "Level"
        Me.DataGridBoolColumn1.MappingName = "Level"
        Me.DataGridBoolColumn1.Width = 70
        '
        'DataGridBoolColumn2
        '
        Me.DataGridBoolColumn2.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataGridBoolColumn2.AllowNull = False
        Me.DataGridBoolColumn2.HeaderText = "Duration"
        Me.DataGridBoolColumn2.MappingName = "Duration"
        Me.DataGridBoolColumn2.Width = 70
        '
        'DataGridBoolColumn3
        '
        Me.DataGridBoolColumn3.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataGridBoolColumn3.AllowNull = False
        Me.DataGridBoolColumn3.HeaderText = "TSLE"
        Me.DataGridBoolColumn3.MappingName = "TSLE"
        Me.DataGridBoolColumn3.Width = 70
        '
        'DataGridBoolColumn4
        '
        Me.DataGridBoolColumn4.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataGridBoolColumn4.AllowNull = False
        Me.DataGridBoolColumn4.HeaderText = "TSFE"
        Me.DataGridBoolColumn4.MappingName = "TSFE"
        Me.DataGridBoolColumn4.Width = 70
        '
        'DataGridBoolColumn5
        '
        Me.DataGridBoolColumn5.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataGridBoolColumn5.AllowNull = False
        Me.DataGridBoolColumn5.HeaderText = "Employment Status"
        Me.DataGridBoolColumn5.MappingName = "Status"
        Me.DataGridBoolColumn5.Width = 95
        '
        'cbIncludePersCats
        '
        Me.cbIncludePersCats.Location = New System.Drawing.Point(43, 237)
        Me.cbIncludePersCats.Name = "cbIncludePersCats"
        Me.cbIncludePersCats.Size = New System.Drawing.Size(336, 24)
        Me.cbIncludePersCats.TabIndex = 7
        Me.cbIncludePersCats.Text = "Include Temporal Categoricals"
        '
        'gridPersCats
        '
        Me.gridPersCats.AllowSorting = False
        Me.gridPersCats.CaptionVisible = False
        Me.gridPersCats.DataMember = ""
        Me.gridPersCats.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridPersCats.Location = New System.Drawing.Point(59, 261)
        Me.gridPersCats.Name = "gridPersCats"
        Me.gridPersCats.PreferredColumnWidth = 100
        Me.gridPersCats.Size = New System.Drawing.Size(492, 64)
        Me.gridPersCats.TabIndex = 8
        Me.gridPersCats.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle2})
        '
        'DataGridTableStyle2
        '
        Me.DataGridTableStyle2.AllowSorting = False
        Me.DataGridTableStyle2.DataGrid = Me.gridPersCats
        Me.DataGridTableStyle2.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DataGridTextBoxColumn2, Me.DataGridTextBoxColumn3})
        Me.DataGridTableStyle2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        '
        'DataGridTextBoxColumn2
        '
        Me.DataGridTextBoxColumn2.Format = ""
        Me.DataGridTextBoxColumn2.FormatInfo = Nothing
        Me.DataGridTextBoxColumn2.HeaderText = "Name"
        Me.DataGridTextBoxColumn2.MappingName = "Name"
        Me.DataGridTextBoxColumn2.NullText = ""
        Me.DataGridTextBoxColumn2.Width = 75
        '
        'DataGridTextBoxColumn3
        '
        Me.DataGridTextBoxColumn3.Format = ""
        Me.DataGridTextBoxColumn3.FormatInfo = Nothing
        Me.DataGridTextBoxColumn3.HeaderText = "Description"
        Me.DataGridTextBoxColumn3.MappingName = "Description"
        Me.DataGridTextBoxColumn3.NullText = ""
        Me.DataGridTextBoxColumn3.Width = 373
        '
        'HistoryOptionalsForm
        '
        Me.Controls.Add(Me.lblPersCatDelete)
        Me.Controls.Add(Me.lblAgentDelete)
        Me.Controls.Add(Me.cbIncludeAgents)
        Me.Controls.Add(Me.gridAgents)
        Me.Controls.Add(Me.cbIncludePersCats)
        Me.Controls.Add(Me.gridPersCats)
        Me.Name = "HistoryOptionalsForm"
        Me.Size = New System.Drawing.Size(559, 354)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.gridPersCats, 0)
        Me.Controls.SetChildIndex(Me.cbIncludePersCats, 0)
        Me.Controls.SetChildIndex(Me.gridAgents, 0)
        Me.Controls.SetChildIndex(Me.cbIncludeAgents, 0)
        Me.Controls.SetChildIndex(Me.lblAgentDelete, 0)
        Me.Controls.SetChildIndex(Me.lblPersCatDelete, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridAgents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridPersCats, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPersCatDelete As System.Windows.Forms.Label
    Friend WithEvents lblAgentDelete As System.Windows.Forms.Label
    Friend WithEvents cbIncludeAgents As System.Windows.Forms.CheckBox
    Friend WithEvents gridAgents As System.Windows.Forms.DataGrid
    Friend WithEvents cbIncludePersCats As System.Windows.Forms.CheckBox
    Friend WithEvents gridPersCats As System.Windows.Forms.DataGrid
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DataGridTextBoxColumn1 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridBoolColumn1 As System.Windows.Forms.DataGridBoolColumn
    Friend WithEvents DataGridBoolColumn2 As System.Windows.Forms.DataGridBoolColumn
    Friend WithEvents DataGridBoolColumn3 As System.Windows.Forms.DataGridBoolColumn
    Friend WithEvents DataGridBoolColumn4 As System.Windows.Forms.DataGridBoolColumn
    Friend WithEvents DataGridBoolColumn5 As System.Windows.Forms.DataGridBoolColumn
    Friend WithEvents DataGridTableStyle2 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DataGridTextBoxColumn2 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn3 As System.Windows.Forms.DataGridTextBoxColumn
End Class
