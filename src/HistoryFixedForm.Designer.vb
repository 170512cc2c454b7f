<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HistoryFixedForm
    Inherits Ltas.Utility.InteriorWizardPage

    'Component overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: This procedure is required by the Component Designer 
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtWidthHF = New System.Windows.Forms.TextBox
        Me.txtRawHF = New System.Windows.Forms.RichTextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.cmboFieldsHF = New System.Windows.Forms.ComboBox
        Me.btnRedefineHF = New System.Windows.Forms.Button
        Me.gridMapHF = New System.Windows.Forms.DataGrid
        Me.Label25 = New System.Windows.Forms.Label
        Me.txtColumnHF = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridMapHF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Mapping of Fixed History Fields"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(542, 36)
        Me.m_subtitleLabel.Text = "This preview displays how Import sees your data.  If this is not correct, you ca" & _
            "n select a field from the list, change the associated column and width, and press" & _
            " ""APPLY""."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(588, 63)
        '
        'm_headerPicture
        '
        Me.m_headerPicture.Location = New System.Drawing.Point(534, 5)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(588, 2)
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(41, 78)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(74, 26)
        Me.Label22.TabIndex = 4
        Me.Label22.Text = "Map Field"
        '
        'txtWidthHF
        '
        Me.txtWidthHF.Location = New System.Drawing.Point(401, 72)
        Me.txtWidthHF.Name = "txtWidthHF"
        Me.txtWidthHF.Size = New System.Drawing.Size(32, 20)
        Me.txtWidthHF.TabIndex = 9
        '
        'txtRawHF
        '
        Me.txtRawHF.Font = New System.Drawing.Font("Courier New", 8.0!)
        Me.txtRawHF.Location = New System.Drawing.Point(57, 128)
        Me.txtRawHF.Multiline = True
        Me.txtRawHF.Name = "txtRawHF"
        Me.txtRawHF.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Horizontal
        Me.txtRawHF.Size = New System.Drawing.Size(508, 56)
        Me.txtRawHF.TabIndex = 12
        Me.txtRawHF.WordWrap = False
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(41, 192)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(384, 24)
        Me.Label23.TabIndex = 13
        Me.Label23.Text = "LTAS Field Mappings (of first 500 records)"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(41, 104)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(280, 24)
        Me.Label24.TabIndex = 11
        Me.Label24.Text = "Raw Input Data"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmboFieldsHF
        '
        Me.cmboFieldsHF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboFieldsHF.Location = New System.Drawing.Point(115, 72)
        Me.cmboFieldsHF.Name = "cmboFieldsHF"
        Me.cmboFieldsHF.Size = New System.Drawing.Size(128, 21)
        Me.cmboFieldsHF.TabIndex = 5
        '
        'btnRedefineHF
        '
        Me.btnRedefineHF.Location = New System.Drawing.Point(441, 70)
        Me.btnRedefineHF.Name = "btnRedefineHF"
        Me.btnRedefineHF.Size = New System.Drawing.Size(64, 24)
        Me.btnRedefineHF.TabIndex = 10
        Me.btnRedefineHF.Text = "Apply"
        '
        'gridMapHF
        '
        Me.gridMapHF.AllowSorting = False
        Me.gridMapHF.CaptionVisible = False
        Me.gridMapHF.DataMember = ""
        Me.gridMapHF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapHF.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapHF.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridMapHF.Location = New System.Drawing.Point(57, 216)
        Me.gridMapHF.Name = "gridMapHF"
        Me.gridMapHF.ReadOnly = True
        Me.gridMapHF.Size = New System.Drawing.Size(508, 116)
        Me.gridMapHF.TabIndex = 14
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(241, 76)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(71, 16)
        Me.Label25.TabIndex = 6
        Me.Label25.Text = "to column"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtColumnHF
        '
        Me.txtColumnHF.Location = New System.Drawing.Point(314, 72)
        Me.txtColumnHF.Name = "txtColumnHF"
        Me.txtColumnHF.Size = New System.Drawing.Size(32, 20)
        Me.txtColumnHF.TabIndex = 7
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(347, 76)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(53, 16)
        Me.Label26.TabIndex = 8
        Me.Label26.Text = "width"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'HistoryFixedForm
        '
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.txtWidthHF)
        Me.Controls.Add(Me.txtRawHF)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.cmboFieldsHF)
        Me.Controls.Add(Me.btnRedefineHF)
        Me.Controls.Add(Me.gridMapHF)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.txtColumnHF)
        Me.Controls.Add(Me.Label26)
        Me.Name = "HistoryFixedForm"
        Me.Size = New System.Drawing.Size(588, 354)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.Label26, 0)
        Me.Controls.SetChildIndex(Me.txtColumnHF, 0)
        Me.Controls.SetChildIndex(Me.Label25, 0)
        Me.Controls.SetChildIndex(Me.gridMapHF, 0)
        Me.Controls.SetChildIndex(Me.btnRedefineHF, 0)
        Me.Controls.SetChildIndex(Me.cmboFieldsHF, 0)
        Me.Controls.SetChildIndex(Me.Label24, 0)
        Me.Controls.SetChildIndex(Me.Label23, 0)
        Me.Controls.SetChildIndex(Me.txtRawHF, 0)
        Me.Controls.SetChildIndex(Me.txtWidthHF, 0)
        Me.Controls.SetChildIndex(Me.Label22, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridMapHF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtWidthHF As System.Windows.Forms.TextBox
    Friend WithEvents txtRawHF As System.Windows.Forms.RichTextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents cmboFieldsHF As System.Windows.Forms.ComboBox
    Friend WithEvents btnRedefineHF As System.Windows.Forms.Button
    Friend WithEvents gridMapHF As System.Windows.Forms.DataGrid
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtColumnHF As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
End Class
