<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategorySelectionForm
    Inherits Ltas.Utility.InteriorWizardPage

    'Control overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CategorySelectionForm))
        Me.lblOutcomes = New System.Windows.Forms.Label
        Me.tvOutcomes = New System.Windows.Forms.TreeView
        Me.CheckBoxImages = New System.Windows.Forms.ImageList(Me.components)
        Me.tvCategories = New System.Windows.Forms.TreeView
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Text = "Category Selection"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Text = "Select the categories that you would like to include in the analysis.  A separate" & _
            " report table will be generated for each unique combination."
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Size = New System.Drawing.Size(497, 2)
        '
        'lblOutcomes
        '
        Me.lblOutcomes.Location = New System.Drawing.Point(260, 84)
        Me.lblOutcomes.Name = "lblOutcomes"
        Me.lblOutcomes.Size = New System.Drawing.Size(200, 24)
        Me.lblOutcomes.TabIndex = 6
        Me.lblOutcomes.Text = "Outcome Causes"
        Me.lblOutcomes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tvOutcomes
        '
        Me.tvOutcomes.ImageIndex = 0
        Me.tvOutcomes.ImageList = Me.CheckBoxImages
        Me.tvOutcomes.Location = New System.Drawing.Point(260, 108)
        Me.tvOutcomes.Name = "tvOutcomes"
        Me.tvOutcomes.SelectedImageIndex = 0
        Me.tvOutcomes.Size = New System.Drawing.Size(208, 189)
        Me.tvOutcomes.TabIndex = 7
        '
        'CheckBoxImages
        '
        Me.CheckBoxImages.ImageStream = CType(resources.GetObject("CheckBoxImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.CheckBoxImages.TransparentColor = System.Drawing.Color.Transparent
        Me.CheckBoxImages.Images.SetKeyName(0, "")
        Me.CheckBoxImages.Images.SetKeyName(1, "")
        Me.CheckBoxImages.Images.SetKeyName(2, "")
        Me.CheckBoxImages.Images.SetKeyName(3, "")
        '
        'tvCategories
        '
        Me.tvCategories.ImageIndex = 0
        Me.tvCategories.ImageList = Me.CheckBoxImages
        Me.tvCategories.Location = New System.Drawing.Point(28, 108)
        Me.tvCategories.Name = "tvCategories"
        Me.tvCategories.SelectedImageIndex = 0
        Me.tvCategories.Size = New System.Drawing.Size(208, 189)
        Me.tvCategories.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(28, 84)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 24)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Stratifier Categories"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CategorySelectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblOutcomes)
        Me.Controls.Add(Me.tvOutcomes)
        Me.Controls.Add(Me.tvCategories)
        Me.Controls.Add(Me.Label1)
        Me.Name = "CategorySelectionForm"
        Me.Size = New System.Drawing.Size(497, 354)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.tvCategories, 0)
        Me.Controls.SetChildIndex(Me.tvOutcomes, 0)
        Me.Controls.SetChildIndex(Me.lblOutcomes, 0)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblOutcomes As System.Windows.Forms.Label
    Friend WithEvents tvOutcomes As System.Windows.Forms.TreeView
    Friend WithEvents tvCategories As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxImages As System.Windows.Forms.ImageList

End Class
