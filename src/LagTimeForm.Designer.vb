<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LagTimeForm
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gridLagTimes = New System.Windows.Forms.DataGridView()
        Me.Agent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Lag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Units = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.cbSeparateLag = New System.Windows.Forms.CheckBox()
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridLagTimes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_titleLabel
        '
        Me.m_titleLabel.Location = New System.Drawing.Point(20, 5)
        Me.m_titleLabel.Size = New System.Drawing.Size(410, 18)
        Me.m_titleLabel.Text = "Define Lag Time"
        '
        'm_subtitleLabel
        '
        Me.m_subtitleLabel.Size = New System.Drawing.Size(389, 36)
        Me.m_subtitleLabel.Text = "Define the lag time for each stratifier."
        '
        'm_headerPanel
        '
        Me.m_headerPanel.Size = New System.Drawing.Size(493, 63)
        '
        'm_headerSeparator
        '
        Me.m_headerSeparator.Location = New System.Drawing.Point(0, 64)
        Me.m_headerSeparator.Size = New System.Drawing.Size(497, 2)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(28, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(272, 24)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Lag Time"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gridLagTimes
        '
        Me.gridLagTimes.AllowUserToAddRows = False
        Me.gridLagTimes.AllowUserToDeleteRows = False
        Me.gridLagTimes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridLagTimes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridLagTimes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Agent, Me.Lag, Me.Units})
        Me.gridLagTimes.EnableHeadersVisualStyles = False
        Me.gridLagTimes.Location = New System.Drawing.Point(31, 94)
        Me.gridLagTimes.Name = "gridLagTimes"
        Me.gridLagTimes.RowHeadersVisible = False
        Me.gridLagTimes.Size = New System.Drawing.Size(391, 101)
        Me.gridLagTimes.TabIndex = 5
        '
        'Agent
        '
        Me.Agent.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Agent.DataPropertyName = "Agent"
        Me.Agent.HeaderText = "Type"
        Me.Agent.Name = "Agent"
        Me.Agent.ReadOnly = True
        Me.Agent.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Lag
        '
        Me.Lag.DataPropertyName = "Lag"
        Me.Lag.HeaderText = "Lag"
        Me.Lag.Name = "Lag"
        Me.Lag.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Units
        '
        Me.Units.DataPropertyName = "Units"
        Me.Units.HeaderText = "Units"
        Me.Units.Items.AddRange(New Object() {"Days", "Years"})
        Me.Units.Name = "Units"
        '
        'cbSeparateLag
        '
        Me.cbSeparateLag.AutoSize = True
        Me.cbSeparateLag.Location = New System.Drawing.Point(31, 213)
        Me.cbSeparateLag.Name = "cbSeparateLag"
        Me.cbSeparateLag.Size = New System.Drawing.Size(245, 17)
        Me.cbSeparateLag.TabIndex = 6
        Me.cbSeparateLag.Text = "Use a separate category for exposure lag time."
        Me.cbSeparateLag.UseVisualStyleBackColor = True
        '
        'LagTimeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.cbSeparateLag)
        Me.Controls.Add(Me.gridLagTimes)
        Me.Controls.Add(Me.Label2)
        Me.Name = "LagTimeForm"
        Me.Size = New System.Drawing.Size(493, 350)
        Me.Controls.SetChildIndex(Me.m_headerPanel, 0)
        Me.Controls.SetChildIndex(Me.m_headerSeparator, 0)
        Me.Controls.SetChildIndex(Me.m_titleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_subtitleLabel, 0)
        Me.Controls.SetChildIndex(Me.m_headerPicture, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.gridLagTimes, 0)
        Me.Controls.SetChildIndex(Me.cbSeparateLag, 0)
        CType(Me.m_headerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridLagTimes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gridLagTimes As System.Windows.Forms.DataGridView
    Friend WithEvents Agent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Lag As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Units As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents cbSeparateLag As System.Windows.Forms.CheckBox

End Class
