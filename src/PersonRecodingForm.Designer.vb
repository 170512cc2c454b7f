<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PersonRecodingForm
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
        Me.lblGenders = New System.Windows.Forms.Label
        Me.gridGenders = New System.Windows.Forms.DataGrid
        Me.lblRaces = New System.Windows.Forms.Label
        Me.gridRaces = New System.Windows.Forms.DataGrid
        Me.lblAliveCode = New System.Windows.Forms.Label
        Me.txtAliveCode = New System.Windows.Forms.TextBox
        Me.lblDeceasedCode = New System.Windows.Forms.Label
        Me.txtDeceasedCode = New System.Windows.Forms.TextBox
        Me.cbIncludeAlive = New System.Windows.Forms.CheckBox
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridGenders, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridRaces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Recoding of Person File Fields"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(389, 36)
        Me.m_subtitleLabel.Text = "Enter the codes the person file uses for each gender, race and vital status, and" & _
            " choose the genders and races to include."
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
        'lblGenders
        '
        Me.lblGenders.Location = New System.Drawing.Point(16, 72)
        Me.lblGenders.Name = "lblGenders"
        Me.lblGenders.Size = New System.Drawing.Size(224, 16)
        Me.lblGenders.TabIndex = 1
        Me.lblGenders.Text = "Gender:"
        '
        'gridGenders
        '
        Me.gridGenders.CaptionVisible = False
        Me.gridGenders.DataMember = ""
        Me.gridGenders.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridGenders.Location = New System.Drawing.Point(16, 90)
        Me.gridGenders.Name = "gridGenders"
        Me.gridGenders.RowHeadersVisible = False
        Me.gridGenders.Size = New System.Drawing.Size(224, 150)
        Me.gridGenders.TabIndex = 2
        '
        'lblRaces
        '
        Me.lblRaces.Location = New System.Drawing.Point(256, 72)
        Me.lblRaces.Name = "lblRaces"
        Me.lblRaces.Size = New System.Drawing.Size(224, 16)
        Me.lblRaces.TabIndex = 3
        Me.lblRaces.Text = "Race:"
        '
        'gridRaces
        '
        Me.gridRaces.CaptionVisible = False
        Me.gridRaces.DataMember = ""
        Me.gridRaces.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridRaces.Location = New System.Drawing.Point(256, 90)
        Me.gridRaces.Name = "gridRaces"
        Me.gridRaces.RowHeadersVisible = False
        Me.gridRaces.Size = New System.Drawing.Size(224, 150)
        Me.gridRaces.TabIndex = 4
        '
        'lblAliveCode
        '
        Me.lblAliveCode.Location = New System.Drawing.Point(16, 254)
        Me.lblAliveCode.Name = "lblAliveCode"
        Me.lblAliveCode.Size = New System.Drawing.Size(120, 16)
        Me.lblAliveCode.TabIndex = 5
        Me.lblAliveCode.Text = "Alive code:"
        '
        'txtAliveCode
        '
        Me.txtAliveCode.Location = New System.Drawing.Point(140, 252)
        Me.txtAliveCode.Name = "txtAliveCode"
        Me.txtAliveCode.Size = New System.Drawing.Size(40, 20)
        Me.txtAliveCode.TabIndex = 6
        '
        'lblDeceasedCode
        '
        Me.lblDeceasedCode.Location = New System.Drawing.Point(256, 254)
        Me.lblDeceasedCode.Name = "lblDeceasedCode"
        Me.lblDeceasedCode.Size = New System.Drawing.Size(120, 16)
        Me.lblDeceasedCode.TabIndex = 7
        Me.lblDeceasedCode.Text = "Deceased code:"
        '
        'txtDeceasedCode
        '
        Me.txtDeceasedCode.Location = New System.Drawing.Point(380, 252)
        Me.txtDeceasedCode.Name = "txtDeceasedCode"
        Me.txtDeceasedCode.Size = New System.Drawing.Size(40, 20)
        Me.txtDeceasedCode.TabIndex = 8
        '
        'cbIncludeAlive
        '
        Me.cbIncludeAlive.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.cbIncludeAlive.Location = New System.Drawing.Point(16, 284)
        Me.cbIncludeAlive.Name = "cbIncludeAlive"
        Me.cbIncludeAlive.Size = New System.Drawing.Size(464, 24)
        Me.cbIncludeAlive.TabIndex = 9
        Me.cbIncludeAlive.Text = "Includes people who die on study start"
        Me.cbIncludeAlive.ThreeState = True
        '
        'PersonRecodingForm
        '
        Me.Controls.Add(Me.lblGenders)
        Me.Controls.Add(Me.gridGenders)
        Me.Controls.Add(Me.lblRaces)
        Me.Controls.Add(Me.gridRaces)
        Me.Controls.Add(Me.lblAliveCode)
        Me.Controls.Add(Me.txtAliveCode)
        Me.Controls.Add(Me.lblDeceasedCode)
        Me.Controls.Add(Me.txtDeceasedCode)
        Me.Controls.Add(Me.cbIncludeAlive)
        Me.Name = "PersonRecodingForm"
        Me.Size = New System.Drawing.Size(497, 354)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridGenders, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridRaces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblGenders As System.Windows.Forms.Label
    Friend WithEvents gridGenders As System.Windows.Forms.DataGrid
    Friend WithEvents lblRaces As System.Windows.Forms.Label
    Friend WithEvents gridRaces As System.Windows.Forms.DataGrid
    Friend WithEvents lblAliveCode As System.Windows.Forms.Label
    Friend WithEvents txtAliveCode As System.Windows.Forms.TextBox
    Friend WithEvents lblDeceasedCode As System.Windows.Forms.Label
    Friend WithEvents txtDeceasedCode As System.Windows.Forms.TextBox
    Friend WithEvents cbIncludeAlive As System.Windows.Forms.CheckBox

End Class
