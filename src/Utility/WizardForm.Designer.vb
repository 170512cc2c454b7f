Namespace Utility

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class WizardForm
        Inherits System.Windows.Forms.Form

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
            Me.m_buttonPanel = New System.Windows.Forms.Panel
            Me.m_separator = New System.Windows.Forms.Label
            Me.m_helpButton = New System.Windows.Forms.Button
            Me.m_backButton = New System.Windows.Forms.Button
            Me.m_nextButton = New System.Windows.Forms.Button
            Me.m_finishButton = New System.Windows.Forms.Button
            Me.m_cancelButton = New System.Windows.Forms.Button
            Me.m_buttonPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'm_buttonPanel
            '
            Me.m_buttonPanel.Controls.Add(Me.m_separator)
            Me.m_buttonPanel.Controls.Add(Me.m_helpButton)
            Me.m_buttonPanel.Controls.Add(Me.m_backButton)
            Me.m_buttonPanel.Controls.Add(Me.m_nextButton)
            Me.m_buttonPanel.Controls.Add(Me.m_finishButton)
            Me.m_buttonPanel.Controls.Add(Me.m_cancelButton)
            Me.m_buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.m_buttonPanel.Location = New System.Drawing.Point(0, 317)
            Me.m_buttonPanel.Name = "m_buttonPanel"
            Me.m_buttonPanel.Size = New System.Drawing.Size(497, 43)
            Me.m_buttonPanel.TabIndex = 0
            '
            'm_separator
            '
            Me.m_separator.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.m_separator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.m_separator.Location = New System.Drawing.Point(0, 0)
            Me.m_separator.Name = "m_separator"
            Me.m_separator.Size = New System.Drawing.Size(497, 2)
            Me.m_separator.TabIndex = 0
            '
            'm_helpButton
            '
            Me.m_helpButton.Location = New System.Drawing.Point(8, 10)
            Me.m_helpButton.Name = "m_helpButton"
            Me.m_helpButton.Size = New System.Drawing.Size(75, 23)
            Me.m_helpButton.TabIndex = 1
            Me.m_helpButton.Text = "&Help"
            '
            'm_backButton
            '
            Me.m_backButton.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.m_backButton.Location = New System.Drawing.Point(260, 10)
            Me.m_backButton.Name = "m_backButton"
            Me.m_backButton.Size = New System.Drawing.Size(75, 23)
            Me.m_backButton.TabIndex = 2
            Me.m_backButton.Text = "< &Back"
            '
            'm_nextButton
            '
            Me.m_nextButton.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.m_nextButton.Location = New System.Drawing.Point(335, 10)
            Me.m_nextButton.Name = "m_nextButton"
            Me.m_nextButton.Size = New System.Drawing.Size(75, 23)
            Me.m_nextButton.TabIndex = 3
            Me.m_nextButton.Text = "&Next >"
            '
            'm_finishButton
            '
            Me.m_finishButton.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.m_finishButton.Location = New System.Drawing.Point(335, 10)
            Me.m_finishButton.Name = "m_finishButton"
            Me.m_finishButton.Size = New System.Drawing.Size(75, 23)
            Me.m_finishButton.TabIndex = 4
            Me.m_finishButton.Text = "&Finish"
            Me.m_finishButton.Visible = False
            '
            'm_cancelButton
            '
            Me.m_cancelButton.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.m_cancelButton.Location = New System.Drawing.Point(420, 10)
            Me.m_cancelButton.Name = "m_cancelButton"
            Me.m_cancelButton.Size = New System.Drawing.Size(75, 23)
            Me.m_cancelButton.TabIndex = 5
            Me.m_cancelButton.Text = "Cancel"
            '
            'WizardForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(497, 360)
            Me.Controls.Add(Me.m_buttonPanel)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "WizardForm"
            Me.Text = "Wizard"
            Me.m_buttonPanel.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents m_buttonPanel As System.Windows.Forms.Panel
        Friend WithEvents m_separator As System.Windows.Forms.Label
        Friend WithEvents m_helpButton As System.Windows.Forms.Button
        Friend WithEvents m_backButton As System.Windows.Forms.Button
        Friend WithEvents m_nextButton As System.Windows.Forms.Button
        Friend WithEvents m_finishButton As System.Windows.Forms.Button
        Friend WithEvents m_cancelButton As System.Windows.Forms.Button

    End Class

End Namespace
