<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategoryForm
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
        Me.txtThreshUnits = New System.Windows.Forms.TextBox
        Me.lblMin = New System.Windows.Forms.Label
        Me.btnExample = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblAgentDelete = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmboThreshUnits = New System.Windows.Forms.ComboBox
        Me.gridCategories = New System.Windows.Forms.DataGridView
        Me.Label = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Threshold = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridCategories, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Edit Categories"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(407, 36)
        Me.m_subtitleLabel.Text = "Define the categories for this stratifier. The first category in the list specifi" & _
            "es the required minimum."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(579, 63)
        '
        'm_headerPicture
        '
        Me.m_headerPicture.Location = New System.Drawing.Point(525, 5)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(579, 2)
        '
        'txtThreshUnits
        '
        Me.txtThreshUnits.Location = New System.Drawing.Point(44, 93)
        Me.txtThreshUnits.Name = "txtThreshUnits"
        Me.txtThreshUnits.Size = New System.Drawing.Size(128, 20)
        Me.txtThreshUnits.TabIndex = 5
        '
        'lblMin
        '
        Me.lblMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMin.Location = New System.Drawing.Point(416, 178)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(158, 16)
        Me.lblMin.TabIndex = 11
        Me.lblMin.Text = "<- Minimum"
        '
        'btnExample
        '
        Me.btnExample.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExample.Location = New System.Drawing.Point(292, 125)
        Me.btnExample.Name = "btnExample"
        Me.btnExample.Size = New System.Drawing.Size(128, 24)
        Me.btnExample.TabIndex = 9
        Me.btnExample.Text = "Load Example"
        '
        'btnClear
        '
        Me.btnClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.Location = New System.Drawing.Point(204, 125)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(80, 24)
        Me.btnClear.TabIndex = 8
        Me.btnClear.Text = "Clear All"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(28, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(320, 21)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Threshold Values Represent"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAgentDelete
        '
        Me.lblAgentDelete.Location = New System.Drawing.Point(44, 330)
        Me.lblAgentDelete.Name = "lblAgentDelete"
        Me.lblAgentDelete.Size = New System.Drawing.Size(448, 24)
        Me.lblAgentDelete.TabIndex = 12
        Me.lblAgentDelete.Text = "* To delete a category, select the row and press the 'Delete' key."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(28, 125)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 24)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Categories"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmboThreshUnits
        '
        Me.cmboThreshUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboThreshUnits.Items.AddRange(New Object() {"Years", "Days"})
        Me.cmboThreshUnits.Location = New System.Drawing.Point(44, 93)
        Me.cmboThreshUnits.Name = "cmboThreshUnits"
        Me.cmboThreshUnits.Size = New System.Drawing.Size(80, 21)
        Me.cmboThreshUnits.TabIndex = 6
        Me.cmboThreshUnits.Visible = False
        '
        'gridCategories
        '
        Me.gridCategories.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.gridCategories.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridCategories.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Label, Me.Threshold})
        Me.gridCategories.EnableHeadersVisualStyles = False
        Me.gridCategories.Location = New System.Drawing.Point(44, 155)
        Me.gridCategories.Name = "gridCategories"
        Me.gridCategories.Size = New System.Drawing.Size(375, 172)
        Me.gridCategories.TabIndex = 10
        '
        'Label
        '
        Me.Label.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Label.DataPropertyName = "Description"
        Me.Label.HeaderText = "Label"
        Me.Label.Name = "Label"
        Me.Label.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Threshold
        '
        Me.Threshold.DataPropertyName = "Category"
        Me.Threshold.HeaderText = "Threshold"
        Me.Threshold.Name = "Threshold"
        Me.Threshold.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CategoryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gridCategories)
        Me.Controls.Add(Me.txtThreshUnits)
        Me.Controls.Add(Me.lblMin)
        Me.Controls.Add(Me.btnExample)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblAgentDelete)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmboThreshUnits)
        Me.Name = "CategoryForm"
        Me.Size = New System.Drawing.Size(579, 354)
        Me.Controls.SetChildIndex(Me.cmboThreshUnits, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.lblAgentDelete, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.btnClear, 0)
        Me.Controls.SetChildIndex(Me.btnExample, 0)
        Me.Controls.SetChildIndex(Me.lblMin, 0)
        Me.Controls.SetChildIndex(Me.txtThreshUnits, 0)
        Me.Controls.SetChildIndex(Me.gridCategories, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridCategories, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtThreshUnits As System.Windows.Forms.TextBox
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents btnExample As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblAgentDelete As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmboThreshUnits As System.Windows.Forms.ComboBox
    Friend WithEvents gridCategories As System.Windows.Forms.DataGridView
    Friend WithEvents Label As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Threshold As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
