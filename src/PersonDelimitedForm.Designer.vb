<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PersonDelimitedForm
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
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.cmboFieldsPD = New System.Windows.Forms.ComboBox
        Me.txtColumnPD = New System.Windows.Forms.TextBox
        Me.btnRedefinePD = New System.Windows.Forms.Button
        Me.gridMapPD = New System.Windows.Forms.DataGrid
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridMapPD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Mapping of Delimited Person Fields"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(504, 36)
        Me.m_subtitleLabel.Text = "This preview displays how Import sees your data.  If this is not correct, you can" & _
            " select a field from the list, change the associated column and press ""APPLY""."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(577, 63)
        '
        'm_headerPicture
        '
        Me.m_headerPicture.Location = New System.Drawing.Point(523, 5)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(577, 2)
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(276, 82)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "to column"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(28, 82)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(80, 16)
        Me.Label38.TabIndex = 4
        Me.Label38.Text = "Map Field"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(28, 109)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(392, 24)
        Me.Label16.TabIndex = 9
        Me.Label16.Text = "LTAS Field Mappings (of first 500 records)"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmboFieldsPD
        '
        Me.cmboFieldsPD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboFieldsPD.Location = New System.Drawing.Point(108, 77)
        Me.cmboFieldsPD.Name = "cmboFieldsPD"
        Me.cmboFieldsPD.Size = New System.Drawing.Size(160, 21)
        Me.cmboFieldsPD.TabIndex = 5
        '
        'txtColumnPD
        '
        Me.txtColumnPD.Location = New System.Drawing.Point(370, 78)
        Me.txtColumnPD.Name = "txtColumnPD"
        Me.txtColumnPD.Size = New System.Drawing.Size(24, 20)
        Me.txtColumnPD.TabIndex = 7
        '
        'btnRedefinePD
        '
        Me.btnRedefinePD.Location = New System.Drawing.Point(420, 77)
        Me.btnRedefinePD.Name = "btnRedefinePD"
        Me.btnRedefinePD.Size = New System.Drawing.Size(72, 24)
        Me.btnRedefinePD.TabIndex = 8
        Me.btnRedefinePD.Text = "Apply"
        '
        'gridMapPD
        '
        Me.gridMapPD.AllowSorting = False
        Me.gridMapPD.CaptionVisible = False
        Me.gridMapPD.DataMember = ""
        Me.gridMapPD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapPD.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMapPD.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridMapPD.Location = New System.Drawing.Point(44, 133)
        Me.gridMapPD.Name = "gridMapPD"
        Me.gridMapPD.ReadOnly = True
        Me.gridMapPD.Size = New System.Drawing.Size(528, 128)
        Me.gridMapPD.TabIndex = 10
        '
        'PersonDelimitedForm
        '
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.cmboFieldsPD)
        Me.Controls.Add(Me.txtColumnPD)
        Me.Controls.Add(Me.btnRedefinePD)
        Me.Controls.Add(Me.gridMapPD)
        Me.Name = "PersonDelimitedForm"
        Me.Size = New System.Drawing.Size(577, 354)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.gridMapPD, 0)
        Me.Controls.SetChildIndex(Me.btnRedefinePD, 0)
        Me.Controls.SetChildIndex(Me.txtColumnPD, 0)
        Me.Controls.SetChildIndex(Me.cmboFieldsPD, 0)
        Me.Controls.SetChildIndex(Me.Label16, 0)
        Me.Controls.SetChildIndex(Me.Label38, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridMapPD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmboFieldsPD As System.Windows.Forms.ComboBox
    Friend WithEvents txtColumnPD As System.Windows.Forms.TextBox
    Friend WithEvents btnRedefinePD As System.Windows.Forms.Button
    Friend WithEvents gridMapPD As System.Windows.Forms.DataGrid
End Class
