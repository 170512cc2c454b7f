<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HistoryDelimitedForm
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
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.cmboFieldsHD = New System.Windows.Forms.ComboBox
        Me.txtColumnHD = New System.Windows.Forms.TextBox
        Me.btnRedefineHD = New System.Windows.Forms.Button
        Me.gridMapHD = New System.Windows.Forms.DataGrid
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridMapHD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Mapping of Delimited History Fields"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(507, 36)
        Me.m_subtitleLabel.Text = "This preview displays how Import sees your data.  If this is not correct, you can" & _
            " select a field from the list, change the associated column and press ""APPLY""."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(608, 63)
        '
        'm_headerPicture
        '
        Me.m_headerPicture.Location = New System.Drawing.Point(554, 5)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(608, 2)
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(43, 79)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(80, 16)
        Me.Label40.TabIndex = 4
        Me.Label40.Text = "Map Field"
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(291, 80)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(80, 16)
        Me.Label35.TabIndex = 6
        Me.Label35.Text = "to column"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(43, 114)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(392, 24)
        Me.Label27.TabIndex = 9
        Me.Label27.Text = "LTAS Field Mappings (of first 500 records)"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmboFieldsHD
        '
        Me.cmboFieldsHD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboFieldsHD.Location = New System.Drawing.Point(123, 74)
        Me.cmboFieldsHD.Name = "cmboFieldsHD"
        Me.cmboFieldsHD.Size = New System.Drawing.Size(160, 21)
        Me.cmboFieldsHD.TabIndex = 5
        '
        'txtColumnHD
        '
        Me.txtColumnHD.Location = New System.Drawing.Point(377, 75)
        Me.txtColumnHD.Name = "txtColumnHD"
        Me.txtColumnHD.Size = New System.Drawing.Size(24, 20)
        Me.txtColumnHD.TabIndex = 7
        '
        'btnRedefineHD
        '
        Me.btnRedefineHD.Location = New System.Drawing.Point(421, 73)
        Me.btnRedefineHD.Name = "btnRedefineHD"
        Me.btnRedefineHD.Size = New System.Drawing.Size(64, 24)
        Me.btnRedefineHD.TabIndex = 8
        Me.btnRedefineHD.Text = "Apply"
        '
        'gridMapHD
        '
        Me.gridMapHD.AllowSorting = False
        Me.gridMapHD.CaptionVisible = False
        Me.gridMapHD.DataMember = ""
        Me.gridMapHD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapHD.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapHD.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridMapHD.Location = New System.Drawing.Point(59, 138)
        Me.gridMapHD.Name = "gridMapHD"
        Me.gridMapHD.ReadOnly = True
        Me.gridMapHD.Size = New System.Drawing.Size(528, 128)
        Me.gridMapHD.TabIndex = 10
        '
        'HistoryDelimitedForm
        '
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.cmboFieldsHD)
        Me.Controls.Add(Me.txtColumnHD)
        Me.Controls.Add(Me.btnRedefineHD)
        Me.Controls.Add(Me.gridMapHD)
        Me.Name = "HistoryDelimitedForm"
        Me.Size = New System.Drawing.Size(608, 354)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.gridMapHD, 0)
        Me.Controls.SetChildIndex(Me.btnRedefineHD, 0)
        Me.Controls.SetChildIndex(Me.txtColumnHD, 0)
        Me.Controls.SetChildIndex(Me.cmboFieldsHD, 0)
        Me.Controls.SetChildIndex(Me.Label27, 0)
        Me.Controls.SetChildIndex(Me.Label35, 0)
        Me.Controls.SetChildIndex(Me.Label40, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridMapHD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents cmboFieldsHD As System.Windows.Forms.ComboBox
    Friend WithEvents txtColumnHD As System.Windows.Forms.TextBox
    Friend WithEvents btnRedefineHD As System.Windows.Forms.Button
    Friend WithEvents gridMapHD As System.Windows.Forms.DataGrid
End Class
