Imports Ltas.Utility
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutcomeFixedForm
    Inherits InteriorWizardPage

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
        Me.Label33 = New System.Windows.Forms.Label
        Me.txtWidthOF = New System.Windows.Forms.TextBox
        Me.txtRawOF = New System.Windows.Forms.RichTextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.cmboFieldsOF = New System.Windows.Forms.ComboBox
        Me.btnRedefineOF = New System.Windows.Forms.Button
        Me.gridMapOF = New System.Windows.Forms.DataGrid
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtColumnOF = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridMapOF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Mapping of Fixed Outcome Fields"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(543, 36)
        Me.m_subtitleLabel.Text = "This preview displays how Import sees your data.  If this is not correct, you can" & _
            " select a field from the list, change the associated column and width, and press " & _
            """APPLY""."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(621, 63)
        '
        'm_headerPicture
        '
        Me.m_headerPicture.Location = New System.Drawing.Point(567, 5)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(621, 2)
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(41, 74)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(74, 19)
        Me.Label33.TabIndex = 4
        Me.Label33.Text = "Map Field"
        '
        'txtWidthOF
        '
        Me.txtWidthOF.Location = New System.Drawing.Point(401, 69)
        Me.txtWidthOF.Name = "txtWidthOF"
        Me.txtWidthOF.Size = New System.Drawing.Size(32, 20)
        Me.txtWidthOF.TabIndex = 9
        '
        'txtRawOF
        '
        Me.txtRawOF.Font = New System.Drawing.Font("Courier New", 8.0!)
        Me.txtRawOF.Location = New System.Drawing.Point(57, 125)
        Me.txtRawOF.Multiline = True
        Me.txtRawOF.Name = "txtRawOF"
        Me.txtRawOF.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Horizontal
        Me.txtRawOF.Size = New System.Drawing.Size(527, 56)
        Me.txtRawOF.TabIndex = 12
        Me.txtRawOF.WordWrap = False
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(41, 191)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(368, 24)
        Me.Label17.TabIndex = 13
        Me.Label17.Text = "LTAS Field Mappings (of first 500 records)"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(41, 101)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(288, 24)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "Raw Input Data"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmboFieldsOF
        '
        Me.cmboFieldsOF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboFieldsOF.Location = New System.Drawing.Point(115, 69)
        Me.cmboFieldsOF.Name = "cmboFieldsOF"
        Me.cmboFieldsOF.Size = New System.Drawing.Size(124, 21)
        Me.cmboFieldsOF.TabIndex = 5
        '
        'btnRedefineOF
        '
        Me.btnRedefineOF.Location = New System.Drawing.Point(439, 66)
        Me.btnRedefineOF.Name = "btnRedefineOF"
        Me.btnRedefineOF.Size = New System.Drawing.Size(66, 24)
        Me.btnRedefineOF.TabIndex = 10
        Me.btnRedefineOF.Text = "Apply"
        '
        'gridMapOF
        '
        Me.gridMapOF.AllowSorting = False
        Me.gridMapOF.CaptionVisible = False
        Me.gridMapOF.DataMember = ""
        Me.gridMapOF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapOF.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapOF.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridMapOF.Location = New System.Drawing.Point(57, 215)
        Me.gridMapOF.Name = "gridMapOF"
        Me.gridMapOF.ReadOnly = True
        Me.gridMapOF.Size = New System.Drawing.Size(527, 126)
        Me.gridMapOF.TabIndex = 14
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(240, 73)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(70, 21)
        Me.Label20.TabIndex = 6
        Me.Label20.Text = "to column"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtColumnOF
        '
        Me.txtColumnOF.Location = New System.Drawing.Point(312, 69)
        Me.txtColumnOF.Name = "txtColumnOF"
        Me.txtColumnOF.Size = New System.Drawing.Size(32, 20)
        Me.txtColumnOF.TabIndex = 7
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(345, 73)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(54, 22)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "width"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'OutcomeFixedForm
        '
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.txtWidthOF)
        Me.Controls.Add(Me.txtRawOF)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.cmboFieldsOF)
        Me.Controls.Add(Me.btnRedefineOF)
        Me.Controls.Add(Me.gridMapOF)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.txtColumnOF)
        Me.Controls.Add(Me.Label19)
        Me.Name = "OutcomeFixedForm"
        Me.Size = New System.Drawing.Size(621, 354)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.Label19, 0)
        Me.Controls.SetChildIndex(Me.txtColumnOF, 0)
        Me.Controls.SetChildIndex(Me.Label20, 0)
        Me.Controls.SetChildIndex(Me.gridMapOF, 0)
        Me.Controls.SetChildIndex(Me.btnRedefineOF, 0)
        Me.Controls.SetChildIndex(Me.cmboFieldsOF, 0)
        Me.Controls.SetChildIndex(Me.Label18, 0)
        Me.Controls.SetChildIndex(Me.Label17, 0)
        Me.Controls.SetChildIndex(Me.txtRawOF, 0)
        Me.Controls.SetChildIndex(Me.txtWidthOF, 0)
        Me.Controls.SetChildIndex(Me.Label33, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridMapOF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txtWidthOF As System.Windows.Forms.TextBox
    Friend WithEvents txtRawOF As System.Windows.Forms.RichTextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmboFieldsOF As System.Windows.Forms.ComboBox
    Friend WithEvents btnRedefineOF As System.Windows.Forms.Button
    Friend WithEvents gridMapOF As System.Windows.Forms.DataGrid
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtColumnOF As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
End Class
