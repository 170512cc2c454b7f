<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PersonOptionalsForm
    Inherits Ltas.Utility.InteriorWizardPage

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
    Friend WithEvents lblFixedDelete As System.Windows.Forms.Label
    Friend WithEvents cbIncludeFixed As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncludeRiskBegin As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncludeName As System.Windows.Forms.CheckBox
    Friend WithEvents gridFixed As System.Windows.Forms.DataGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblFixedDelete = New System.Windows.Forms.Label()
        Me.cbIncludeFixed = New System.Windows.Forms.CheckBox()
        Me.cbIncludeRiskBegin = New System.Windows.Forms.CheckBox()
        Me.cbIncludeName = New System.Windows.Forms.CheckBox()
        Me.gridFixed = New System.Windows.Forms.DataGrid()
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle()
        Me.DataGridTextBoxColumn1 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.DataGridTextBoxColumn2 = New System.Windows.Forms.DataGridTextBoxColumn()
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridFixed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Optional Person File Fields"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(389, 36)
        Me.m_subtitleLabel.Text = "In addition to the standard required fields, you can use the options below to incl" & _
        "ude additional Person information."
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
        'lblFixedDelete
        '
        Me.lblFixedDelete.Location = New System.Drawing.Point(60, 269)
        Me.lblFixedDelete.Name = "lblFixedDelete"
        Me.lblFixedDelete.Size = New System.Drawing.Size(410, 24)
        Me.lblFixedDelete.TabIndex = 8
        Me.lblFixedDelete.Text = "* To delete a stratifier, select the row and press the 'Delete' key."
        '
        'cbIncludeFixed
        '
        Me.cbIncludeFixed.Location = New System.Drawing.Point(44, 129)
        Me.cbIncludeFixed.Name = "cbIncludeFixed"
        Me.cbIncludeFixed.Size = New System.Drawing.Size(344, 19)
        Me.cbIncludeFixed.TabIndex = 6
        Me.cbIncludeFixed.Text = "Include Fixed Stratifiers"
        '
        'cbIncludeRiskBegin
        '
        Me.cbIncludeRiskBegin.Location = New System.Drawing.Point(44, 100)
        Me.cbIncludeRiskBegin.Name = "cbIncludeRiskBegin"
        Me.cbIncludeRiskBegin.Size = New System.Drawing.Size(328, 27)
        Me.cbIncludeRiskBegin.TabIndex = 5
        Me.cbIncludeRiskBegin.Text = "Include Risk Begin Date"
        '
        'cbIncludeName
        '
        Me.cbIncludeName.Location = New System.Drawing.Point(44, 77)
        Me.cbIncludeName.Name = "cbIncludeName"
        Me.cbIncludeName.Size = New System.Drawing.Size(360, 26)
        Me.cbIncludeName.TabIndex = 4
        Me.cbIncludeName.Text = "Include Name"
        '
        'gridFixed
        '
        Me.gridFixed.AllowSorting = False
        Me.gridFixed.CaptionVisible = False
        Me.gridFixed.DataMember = ""
        Me.gridFixed.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridFixed.Location = New System.Drawing.Point(60, 154)
        Me.gridFixed.Name = "gridFixed"
        Me.gridFixed.Size = New System.Drawing.Size(410, 115)
        Me.gridFixed.TabIndex = 7
        Me.gridFixed.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AllowSorting = False
        Me.DataGridTableStyle1.DataGrid = Me.gridFixed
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
        Me.DataGridTextBoxColumn2.Width = 295
        '
        'PersonOptionalsForm
        '
        Me.Controls.Add(Me.lblFixedDelete)
        Me.Controls.Add(Me.cbIncludeFixed)
        Me.Controls.Add(Me.cbIncludeRiskBegin)
        Me.Controls.Add(Me.cbIncludeName)
        Me.Controls.Add(Me.gridFixed)
        Me.Name = "PersonOptionalsForm"
        Me.Size = New System.Drawing.Size(497, 354)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.gridFixed, 0)
        Me.Controls.SetChildIndex(Me.cbIncludeName, 0)
        Me.Controls.SetChildIndex(Me.cbIncludeRiskBegin, 0)
        Me.Controls.SetChildIndex(Me.cbIncludeFixed, 0)
        Me.Controls.SetChildIndex(Me.lblFixedDelete, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridFixed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DataGridTextBoxColumn1 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn2 As System.Windows.Forms.DataGridTextBoxColumn

End Class
