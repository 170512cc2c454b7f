<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileFormatForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileFormatForm))
        Me.btnViewHistory = New System.Windows.Forms.Button
        Me.btnViewOutcome = New System.Windows.Forms.Button
        Me.btnViewPerson = New System.Windows.Forms.Button
        Me.lblFiletype = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnBrowseOutcome = New System.Windows.Forms.Button
        Me.txtOutcomeFile = New System.Windows.Forms.TextBox
        Me.txtHistoryFile = New System.Windows.Forms.TextBox
        Me.txtPersonFile = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnBrowseHistory = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnBrowsePerson = New System.Windows.Forms.Button
        Me.rbFixedASCII = New System.Windows.Forms.RadioButton
        Me.rbDelimitedASCII = New System.Windows.Forms.RadioButton
        Me.cmboDelimiter = New System.Windows.Forms.ComboBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Import File Locations and Format"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(526, 36)
        Me.m_subtitleLabel.Text = "You can import data in either Fixed or Delimited formats. Use Fixed if your data " & _
            "lines up in columns. Use Delimited if your data is separated by a unique charact" & _
            "er."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(585, 63)
        '
        'm_headerPicture
        '
        Me.m_headerPicture.Location = New System.Drawing.Point(531, 5)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(585, 2)
        '
        'btnViewHistory
        '
        Me.btnViewHistory.Image = CType(resources.GetObject("btnViewHistory.Image"), System.Drawing.Image)
        Me.btnViewHistory.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnViewHistory.Location = New System.Drawing.Point(449, 207)
        Me.btnViewHistory.Name = "btnViewHistory"
        Me.btnViewHistory.Size = New System.Drawing.Size(24, 24)
        Me.btnViewHistory.TabIndex = 15
        '
        'btnViewOutcome
        '
        Me.btnViewOutcome.Image = CType(resources.GetObject("btnViewOutcome.Image"), System.Drawing.Image)
        Me.btnViewOutcome.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnViewOutcome.Location = New System.Drawing.Point(449, 151)
        Me.btnViewOutcome.Name = "btnViewOutcome"
        Me.btnViewOutcome.Size = New System.Drawing.Size(24, 24)
        Me.btnViewOutcome.TabIndex = 11
        '
        'btnViewPerson
        '
        Me.btnViewPerson.Image = CType(resources.GetObject("btnViewPerson.Image"), System.Drawing.Image)
        Me.btnViewPerson.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnViewPerson.Location = New System.Drawing.Point(449, 95)
        Me.btnViewPerson.Name = "btnViewPerson"
        Me.btnViewPerson.Size = New System.Drawing.Size(24, 24)
        Me.btnViewPerson.TabIndex = 7
        '
        'lblFiletype
        '
        Me.lblFiletype.Location = New System.Drawing.Point(41, 250)
        Me.lblFiletype.Name = "lblFiletype"
        Me.lblFiletype.Size = New System.Drawing.Size(360, 16)
        Me.lblFiletype.TabIndex = 16
        Me.lblFiletype.Text = "File Type"
        Me.lblFiletype.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(41, 130)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(368, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Outcome File"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowseOutcome
        '
        Me.btnBrowseOutcome.Image = CType(resources.GetObject("btnBrowseOutcome.Image"), System.Drawing.Image)
        Me.btnBrowseOutcome.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBrowseOutcome.Location = New System.Drawing.Point(425, 151)
        Me.btnBrowseOutcome.Name = "btnBrowseOutcome"
        Me.btnBrowseOutcome.Size = New System.Drawing.Size(24, 24)
        Me.btnBrowseOutcome.TabIndex = 10
        '
        'txtOutcomeFile
        '
        Me.txtOutcomeFile.Location = New System.Drawing.Point(57, 154)
        Me.txtOutcomeFile.Name = "txtOutcomeFile"
        Me.txtOutcomeFile.Size = New System.Drawing.Size(368, 20)
        Me.txtOutcomeFile.TabIndex = 9
        '
        'txtHistoryFile
        '
        Me.txtHistoryFile.Location = New System.Drawing.Point(57, 210)
        Me.txtHistoryFile.Name = "txtHistoryFile"
        Me.txtHistoryFile.Size = New System.Drawing.Size(368, 20)
        Me.txtHistoryFile.TabIndex = 13
        '
        'txtPersonFile
        '
        Me.txtPersonFile.Location = New System.Drawing.Point(57, 98)
        Me.txtPersonFile.Name = "txtPersonFile"
        Me.txtPersonFile.Size = New System.Drawing.Size(368, 20)
        Me.txtPersonFile.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(41, 186)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(368, 24)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "History File"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowseHistory
        '
        Me.btnBrowseHistory.Image = CType(resources.GetObject("btnBrowseHistory.Image"), System.Drawing.Image)
        Me.btnBrowseHistory.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBrowseHistory.Location = New System.Drawing.Point(425, 207)
        Me.btnBrowseHistory.Name = "btnBrowseHistory"
        Me.btnBrowseHistory.Size = New System.Drawing.Size(24, 24)
        Me.btnBrowseHistory.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(41, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(376, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Person File"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowsePerson
        '
        Me.btnBrowsePerson.Image = CType(resources.GetObject("btnBrowsePerson.Image"), System.Drawing.Image)
        Me.btnBrowsePerson.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBrowsePerson.Location = New System.Drawing.Point(425, 95)
        Me.btnBrowsePerson.Name = "btnBrowsePerson"
        Me.btnBrowsePerson.Size = New System.Drawing.Size(24, 24)
        Me.btnBrowsePerson.TabIndex = 6
        '
        'rbFixedASCII
        '
        Me.rbFixedASCII.Checked = True
        Me.rbFixedASCII.Location = New System.Drawing.Point(57, 266)
        Me.rbFixedASCII.Name = "rbFixedASCII"
        Me.rbFixedASCII.Size = New System.Drawing.Size(264, 24)
        Me.rbFixedASCII.TabIndex = 17
        Me.rbFixedASCII.TabStop = True
        Me.rbFixedASCII.Text = "Fixed ASCII (*.TXT)"
        '
        'rbDelimitedASCII
        '
        Me.rbDelimitedASCII.Location = New System.Drawing.Point(57, 290)
        Me.rbDelimitedASCII.Name = "rbDelimitedASCII"
        Me.rbDelimitedASCII.Size = New System.Drawing.Size(218, 24)
        Me.rbDelimitedASCII.TabIndex = 18
        Me.rbDelimitedASCII.Text = "Delimited ASCII (*.CSV) using"
        '
        'cmboDelimiter
        '
        Me.cmboDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboDelimiter.Enabled = False
        Me.cmboDelimiter.Items.AddRange(New Object() {"Comma", "Semicolon", "Tab"})
        Me.cmboDelimiter.Location = New System.Drawing.Point(281, 293)
        Me.cmboDelimiter.Name = "cmboDelimiter"
        Me.cmboDelimiter.Size = New System.Drawing.Size(144, 21)
        Me.cmboDelimiter.TabIndex = 19
        '
        'FileFormatForm
        '
        Me.Controls.Add(Me.btnViewHistory)
        Me.Controls.Add(Me.btnViewOutcome)
        Me.Controls.Add(Me.btnViewPerson)
        Me.Controls.Add(Me.lblFiletype)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnBrowseOutcome)
        Me.Controls.Add(Me.txtOutcomeFile)
        Me.Controls.Add(Me.txtHistoryFile)
        Me.Controls.Add(Me.txtPersonFile)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnBrowseHistory)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnBrowsePerson)
        Me.Controls.Add(Me.rbFixedASCII)
        Me.Controls.Add(Me.rbDelimitedASCII)
        Me.Controls.Add(Me.cmboDelimiter)
        Me.Name = "FileFormatForm"
        Me.Size = New System.Drawing.Size(585, 354)
        Me.Controls.SetChildIndex(Me.cmboDelimiter, 0)
        Me.Controls.SetChildIndex(Me.rbDelimitedASCII, 0)
        Me.Controls.SetChildIndex(Me.rbFixedASCII, 0)
        Me.Controls.SetChildIndex(Me.btnBrowsePerson, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.btnBrowseHistory, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.txtPersonFile, 0)
        Me.Controls.SetChildIndex(Me.txtHistoryFile, 0)
        Me.Controls.SetChildIndex(Me.txtOutcomeFile, 0)
        Me.Controls.SetChildIndex(Me.btnBrowseOutcome, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.lblFiletype, 0)
        Me.Controls.SetChildIndex(Me.btnViewPerson, 0)
        Me.Controls.SetChildIndex(Me.btnViewOutcome, 0)
        Me.Controls.SetChildIndex(Me.btnViewHistory, 0)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnViewHistory As System.Windows.Forms.Button
    Friend WithEvents btnViewOutcome As System.Windows.Forms.Button
    Friend WithEvents btnViewPerson As System.Windows.Forms.Button
    Friend WithEvents lblFiletype As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseOutcome As System.Windows.Forms.Button
    Friend WithEvents txtOutcomeFile As System.Windows.Forms.TextBox
    Friend WithEvents txtHistoryFile As System.Windows.Forms.TextBox
    Friend WithEvents txtPersonFile As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseHistory As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnBrowsePerson As System.Windows.Forms.Button
    Friend WithEvents rbFixedASCII As System.Windows.Forms.RadioButton
    Friend WithEvents rbDelimitedASCII As System.Windows.Forms.RadioButton
    Friend WithEvents cmboDelimiter As System.Windows.Forms.ComboBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
