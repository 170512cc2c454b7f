<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutcomeDelimitedForm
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
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.cmboFieldsOD = New System.Windows.Forms.ComboBox
        Me.txtColumnOD = New System.Windows.Forms.TextBox
        Me.btnRedefineOD = New System.Windows.Forms.Button
        Me.gridMapOD = New System.Windows.Forms.DataGrid
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridMapOD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 7)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 15)
        Me.m_titleLabel.Text = "Mapping of Delimited Outcome Fields"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Location = New System.Drawing.Point(41, 23)
        Me.m_subtitleLabel.Size = New System.Drawing.Size(497, 28)
        Me.m_subtitleLabel.Text = "This preview displays how Import sees your data.  If this is not correct, you can" & _
            " select a field from the list, change the associated column and press " & Global.Microsoft.VisualBasic.ChrW(34) & "APPLY" & Global.Microsoft.VisualBasic.ChrW(34) & "."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(584, 51)
        '
        'm_headerPicture
        '
        Me.m_headerPicture.Location = New System.Drawing.Point(530, 5)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 52)
        Me.m_headerSeparator.Size = New System.Drawing.Size(584, 2)
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(41, 82)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(56, 16)
        Me.Label39.TabIndex = 4
        Me.Label39.Text = "Map Field"
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(263, 80)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(61, 16)
        Me.Label34.TabIndex = 6
        Me.Label34.Text = "to column"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(41, 109)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(392, 24)
        Me.Label21.TabIndex = 9
        Me.Label21.Text = "LTAS Field Mappings (of first 500 records)"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmboFieldsOD
        '
        Me.cmboFieldsOD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboFieldsOD.Location = New System.Drawing.Point(98, 78)
        Me.cmboFieldsOD.Name = "cmboFieldsOD"
        Me.cmboFieldsOD.Size = New System.Drawing.Size(160, 21)
        Me.cmboFieldsOD.TabIndex = 5
        '
        'txtColumnOD
        '
        Me.txtColumnOD.Location = New System.Drawing.Point(330, 78)
        Me.txtColumnOD.Name = "txtColumnOD"
        Me.txtColumnOD.Size = New System.Drawing.Size(24, 20)
        Me.txtColumnOD.TabIndex = 7
        '
        'btnRedefineOD
        '
        Me.btnRedefineOD.Location = New System.Drawing.Point(359, 76)
        Me.btnRedefineOD.Name = "btnRedefineOD"
        Me.btnRedefineOD.Size = New System.Drawing.Size(58, 20)
        Me.btnRedefineOD.TabIndex = 8
        Me.btnRedefineOD.Text = "Apply"
        '
        'gridMapOD
        '
        Me.gridMapOD.AllowSorting = False
        Me.gridMapOD.CaptionVisible = False
        Me.gridMapOD.DataMember = ""
        Me.gridMapOD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapOD.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapOD.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridMapOD.Location = New System.Drawing.Point(57, 133)
        Me.gridMapOD.Name = "gridMapOD"
        Me.gridMapOD.ReadOnly = True
        Me.gridMapOD.Size = New System.Drawing.Size(481, 128)
        Me.gridMapOD.TabIndex = 10
        '
        'OutcomeDelimitedForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.cmboFieldsOD)
        Me.Controls.Add(Me.txtColumnOD)
        Me.Controls.Add(Me.btnRedefineOD)
        Me.Controls.Add(Me.gridMapOD)
        Me.Name = "OutcomeDelimitedForm"
        Me.Size = New System.Drawing.Size(584, 296)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.gridMapOD, 0)
        Me.Controls.SetChildIndex(Me.btnRedefineOD, 0)
        Me.Controls.SetChildIndex(Me.txtColumnOD, 0)
        Me.Controls.SetChildIndex(Me.cmboFieldsOD, 0)
        Me.Controls.SetChildIndex(Me.Label21, 0)
        Me.Controls.SetChildIndex(Me.Label34, 0)
        Me.Controls.SetChildIndex(Me.Label39, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridMapOD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cmboFieldsOD As System.Windows.Forms.ComboBox
    Friend WithEvents txtColumnOD As System.Windows.Forms.TextBox
    Friend WithEvents btnRedefineOD As System.Windows.Forms.Button
    Friend WithEvents gridMapOD As System.Windows.Forms.DataGrid

End Class
