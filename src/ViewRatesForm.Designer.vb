<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewRatesForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.ctlRates = New System.Windows.Forms.DataGridView
		Me.Minor = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.Gender = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.Race = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.Age = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.CalPd = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.Rate = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.ctlMinor = New System.Windows.Forms.ComboBox
		Me.ctlGender = New System.Windows.Forms.ComboBox
		Me.ctlRace = New System.Windows.Forms.ComboBox
		Me.ctlAge = New System.Windows.Forms.ComboBox
		Me.ctlCalPd = New System.Windows.Forms.ComboBox
		Me.ctlRateFile = New System.Windows.Forms.ComboBox
		Me.lblRate = New System.Windows.Forms.Label
		Me.lblRateFile = New System.Windows.Forms.Label
		Me.lblFilters = New System.Windows.Forms.Label
		Me.btnExport = New System.Windows.Forms.Button
		Me.ctlSaveFileDialog = New System.Windows.Forms.SaveFileDialog
		CType(Me.ctlRates, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ctlRates
		'
		Me.ctlRates.AllowUserToAddRows = False
		Me.ctlRates.AllowUserToDeleteRows = False
		Me.ctlRates.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.ctlRates.ColumnHeadersVisible = False
		Me.ctlRates.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Minor, Me.Gender, Me.Race, Me.Age, Me.CalPd, Me.Rate})
		Me.ctlRates.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.ctlRates.Location = New System.Drawing.Point(0, 80)
		Me.ctlRates.Name = "ctlRates"
		Me.ctlRates.RowHeadersVisible = False
		Me.ctlRates.Size = New System.Drawing.Size(621, 260)
		Me.ctlRates.TabIndex = 0
		'
		'Minor
		'
		Me.Minor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.Minor.DataPropertyName = "MinorCauseID"
		Me.Minor.HeaderText = "Minor"
		Me.Minor.Name = "Minor"
		'
		'Gender
		'
		Me.Gender.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.Gender.DataPropertyName = "GenCatID"
		Me.Gender.HeaderText = "Gender"
		Me.Gender.Name = "Gender"
		'
		'Race
		'
		Me.Race.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.Race.DataPropertyName = "RaceCatID"
		Me.Race.HeaderText = "Race"
		Me.Race.Name = "Race"
		'
		'Age
		'
		Me.Age.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.Age.DataPropertyName = "AgeCatID"
		Me.Age.HeaderText = "Age"
		Me.Age.Name = "Age"
		'
		'CalPd
		'
		Me.CalPd.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.CalPd.DataPropertyName = "CalPdID"
		Me.CalPd.HeaderText = "Calendar Period"
		Me.CalPd.Name = "CalPd"
		'
		'Rate
		'
		Me.Rate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.Rate.DataPropertyName = "Rate"
		Me.Rate.HeaderText = "Rate"
		Me.Rate.Name = "Rate"
		'
		'ctlMinor
		'
		Me.ctlMinor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ctlMinor.Enabled = False
		Me.ctlMinor.FormattingEnabled = True
		Me.ctlMinor.Location = New System.Drawing.Point(0, 59)
		Me.ctlMinor.Name = "ctlMinor"
		Me.ctlMinor.Size = New System.Drawing.Size(100, 21)
		Me.ctlMinor.TabIndex = 1
		'
		'ctlGender
		'
		Me.ctlGender.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ctlGender.Enabled = False
		Me.ctlGender.FormattingEnabled = True
		Me.ctlGender.Location = New System.Drawing.Point(101, 59)
		Me.ctlGender.Name = "ctlGender"
		Me.ctlGender.Size = New System.Drawing.Size(100, 21)
		Me.ctlGender.TabIndex = 2
		'
		'ctlRace
		'
		Me.ctlRace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ctlRace.Enabled = False
		Me.ctlRace.FormattingEnabled = True
		Me.ctlRace.Location = New System.Drawing.Point(202, 59)
		Me.ctlRace.Name = "ctlRace"
		Me.ctlRace.Size = New System.Drawing.Size(100, 21)
		Me.ctlRace.TabIndex = 3
		'
		'ctlAge
		'
		Me.ctlAge.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ctlAge.Enabled = False
		Me.ctlAge.FormattingEnabled = True
		Me.ctlAge.Location = New System.Drawing.Point(303, 59)
		Me.ctlAge.Name = "ctlAge"
		Me.ctlAge.Size = New System.Drawing.Size(100, 21)
		Me.ctlAge.TabIndex = 4
		'
		'ctlCalPd
		'
		Me.ctlCalPd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ctlCalPd.Enabled = False
		Me.ctlCalPd.FormattingEnabled = True
		Me.ctlCalPd.Location = New System.Drawing.Point(404, 59)
		Me.ctlCalPd.Name = "ctlCalPd"
		Me.ctlCalPd.Size = New System.Drawing.Size(100, 21)
		Me.ctlCalPd.TabIndex = 5
		'
		'ctlRateFile
		'
		Me.ctlRateFile.FormattingEnabled = True
		Me.ctlRateFile.Location = New System.Drawing.Point(202, 6)
		Me.ctlRateFile.Name = "ctlRateFile"
		Me.ctlRateFile.Size = New System.Drawing.Size(407, 21)
		Me.ctlRateFile.TabIndex = 6
		'
		'lblRate
		'
		Me.lblRate.AutoSize = True
		Me.lblRate.Location = New System.Drawing.Point(506, 63)
		Me.lblRate.Name = "lblRate"
		Me.lblRate.Size = New System.Drawing.Size(35, 13)
		Me.lblRate.TabIndex = 7
		Me.lblRate.Text = "Rates"
		'
		'lblRateFile
		'
		Me.lblRateFile.AutoSize = True
		Me.lblRateFile.Location = New System.Drawing.Point(12, 9)
		Me.lblRateFile.Name = "lblRateFile"
		Me.lblRateFile.Size = New System.Drawing.Size(138, 13)
		Me.lblRateFile.TabIndex = 8
		Me.lblRateFile.Text = "Choose the rate file to view:"
		'
		'lblFilters
		'
		Me.lblFilters.AutoSize = True
		Me.lblFilters.Location = New System.Drawing.Point(12, 38)
		Me.lblFilters.Name = "lblFilters"
		Me.lblFilters.Size = New System.Drawing.Size(189, 13)
		Me.lblFilters.TabIndex = 9
		Me.lblFilters.Text = "And one or more of the following filters:"
		'
		'btnExport
		'
		Me.btnExport.Location = New System.Drawing.Point(466, 33)
		Me.btnExport.Name = "btnExport"
		Me.btnExport.Size = New System.Drawing.Size(143, 23)
		Me.btnExport.TabIndex = 10
		Me.btnExport.Text = "Export Filtered Rates"
		Me.btnExport.UseVisualStyleBackColor = True
		'
		'ctlSaveFileDialog
		'
		Me.ctlSaveFileDialog.Filter = "Comma-Delimited Text (*.csv)|*.csv"
		'
		'ViewRatesForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(621, 340)
		Me.Controls.Add(Me.btnExport)
		Me.Controls.Add(Me.lblFilters)
		Me.Controls.Add(Me.lblRateFile)
		Me.Controls.Add(Me.lblRate)
		Me.Controls.Add(Me.ctlRateFile)
		Me.Controls.Add(Me.ctlCalPd)
		Me.Controls.Add(Me.ctlAge)
		Me.Controls.Add(Me.ctlRace)
		Me.Controls.Add(Me.ctlGender)
		Me.Controls.Add(Me.ctlMinor)
		Me.Controls.Add(Me.ctlRates)
		Me.Name = "ViewRatesForm"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.Text = "View Rates"
		CType(Me.ctlRates, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents ctlRates As System.Windows.Forms.DataGridView
    Friend WithEvents ctlMinor As System.Windows.Forms.ComboBox
    Friend WithEvents ctlGender As System.Windows.Forms.ComboBox
    Friend WithEvents ctlRace As System.Windows.Forms.ComboBox
    Friend WithEvents ctlAge As System.Windows.Forms.ComboBox
    Friend WithEvents ctlCalPd As System.Windows.Forms.ComboBox
    Friend WithEvents ctlRateFile As System.Windows.Forms.ComboBox
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents Minor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Gender As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Race As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Age As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CalPd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Rate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblRateFile As System.Windows.Forms.Label
    Friend WithEvents lblFilters As System.Windows.Forms.Label
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents ctlSaveFileDialog As System.Windows.Forms.SaveFileDialog
End Class
