Partial Class ImportProgressForm
  Inherits System.Windows.Forms.Form

#Region " Dispose "

  'overrides dispose to clean up the component list
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

#End Region

#Region " Windows Form Designer generated code "

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
  Friend WithEvents Timer1 As System.Windows.Forms.Timer
  Friend WithEvents lblTimer As System.Windows.Forms.Label
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents lblPersonAvail As System.Windows.Forms.Label
  Friend WithEvents lblPersonElim As System.Windows.Forms.Label
  Friend WithEvents lblPersonTotal As System.Windows.Forms.Label
  Friend WithEvents lblOutcomeTotal As System.Windows.Forms.Label
  Friend WithEvents lblOutcomeElim As System.Windows.Forms.Label
  Friend WithEvents lblOutcomeAvail As System.Windows.Forms.Label
  Friend WithEvents lblHistoryTotal As System.Windows.Forms.Label
  Friend WithEvents lblHistoryElim As System.Windows.Forms.Label
  Friend WithEvents lblHistoryAvail As System.Windows.Forms.Label
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
  Friend WithEvents lblStatus As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents Label10 As System.Windows.Forms.Label
  Friend WithEvents lblGapFills As System.Windows.Forms.Label
  Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Me.btnCancel = New System.Windows.Forms.Button
    Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
    Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
    Me.lblTimer = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label3 = New System.Windows.Forms.Label
    Me.Label4 = New System.Windows.Forms.Label
    Me.Label5 = New System.Windows.Forms.Label
    Me.Label6 = New System.Windows.Forms.Label
    Me.lblPersonAvail = New System.Windows.Forms.Label
    Me.lblPersonElim = New System.Windows.Forms.Label
    Me.lblPersonTotal = New System.Windows.Forms.Label
    Me.lblOutcomeTotal = New System.Windows.Forms.Label
    Me.lblOutcomeElim = New System.Windows.Forms.Label
    Me.lblOutcomeAvail = New System.Windows.Forms.Label
    Me.lblHistoryTotal = New System.Windows.Forms.Label
    Me.lblHistoryElim = New System.Windows.Forms.Label
    Me.lblHistoryAvail = New System.Windows.Forms.Label
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.StatusBar1 = New System.Windows.Forms.StatusBar
    Me.lblStatus = New System.Windows.Forms.Label
    Me.Label7 = New System.Windows.Forms.Label
    Me.Label8 = New System.Windows.Forms.Label
    Me.Label9 = New System.Windows.Forms.Label
    Me.Label10 = New System.Windows.Forms.Label
    Me.lblGapFills = New System.Windows.Forms.Label
    Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
    Me.GroupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'btnCancel
    '
    Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnCancel.Location = New System.Drawing.Point(256, 208)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(88, 24)
    Me.btnCancel.TabIndex = 0
    Me.btnCancel.Text = "Cancel"
    '
    'Timer1
    '
    Me.Timer1.Enabled = True
    '
    'lblTimer
    '
    Me.lblTimer.Location = New System.Drawing.Point(16, 24)
    Me.lblTimer.Name = "lblTimer"
    Me.lblTimer.Size = New System.Drawing.Size(128, 16)
    Me.lblTimer.TabIndex = 14
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.SystemColors.Control
    Me.Label1.Location = New System.Drawing.Point(4, 30)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(88, 16)
    Me.Label1.TabIndex = 16
    Me.Label1.Text = "Available"
    '
    'Label2
    '
    Me.Label2.BackColor = System.Drawing.SystemColors.Control
    Me.Label2.Location = New System.Drawing.Point(4, 46)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(88, 16)
    Me.Label2.TabIndex = 17
    Me.Label2.Text = "Eliminated"
    '
    'Label3
    '
    Me.Label3.BackColor = System.Drawing.SystemColors.Control
    Me.Label3.Location = New System.Drawing.Point(4, 84)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(88, 16)
    Me.Label3.TabIndex = 18
    Me.Label3.Text = "Total"
    '
    'Label4
    '
    Me.Label4.BackColor = System.Drawing.SystemColors.Control
    Me.Label4.Location = New System.Drawing.Point(92, 14)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(72, 16)
    Me.Label4.TabIndex = 19
    Me.Label4.Text = "Persons"
    '
    'Label5
    '
    Me.Label5.BackColor = System.Drawing.SystemColors.Control
    Me.Label5.Location = New System.Drawing.Point(164, 14)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(72, 16)
    Me.Label5.TabIndex = 20
    Me.Label5.Text = "Outcomes"
    '
    'Label6
    '
    Me.Label6.BackColor = System.Drawing.SystemColors.Control
    Me.Label6.Location = New System.Drawing.Point(236, 14)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(72, 16)
    Me.Label6.TabIndex = 21
    Me.Label6.Text = "Histories"
    '
    'lblPersonAvail
    '
    Me.lblPersonAvail.BackColor = System.Drawing.SystemColors.Control
    Me.lblPersonAvail.Location = New System.Drawing.Point(92, 30)
    Me.lblPersonAvail.Name = "lblPersonAvail"
    Me.lblPersonAvail.Size = New System.Drawing.Size(72, 16)
    Me.lblPersonAvail.TabIndex = 22
    '
    'lblPersonElim
    '
    Me.lblPersonElim.BackColor = System.Drawing.SystemColors.Control
    Me.lblPersonElim.Location = New System.Drawing.Point(92, 46)
    Me.lblPersonElim.Name = "lblPersonElim"
    Me.lblPersonElim.Size = New System.Drawing.Size(72, 16)
    Me.lblPersonElim.TabIndex = 23
    '
    'lblPersonTotal
    '
    Me.lblPersonTotal.BackColor = System.Drawing.SystemColors.Control
    Me.lblPersonTotal.Location = New System.Drawing.Point(92, 84)
    Me.lblPersonTotal.Name = "lblPersonTotal"
    Me.lblPersonTotal.Size = New System.Drawing.Size(72, 16)
    Me.lblPersonTotal.TabIndex = 24
    '
    'lblOutcomeTotal
    '
    Me.lblOutcomeTotal.BackColor = System.Drawing.SystemColors.Control
    Me.lblOutcomeTotal.Location = New System.Drawing.Point(164, 84)
    Me.lblOutcomeTotal.Name = "lblOutcomeTotal"
    Me.lblOutcomeTotal.Size = New System.Drawing.Size(72, 16)
    Me.lblOutcomeTotal.TabIndex = 27
    '
    'lblOutcomeElim
    '
    Me.lblOutcomeElim.BackColor = System.Drawing.SystemColors.Control
    Me.lblOutcomeElim.Location = New System.Drawing.Point(164, 46)
    Me.lblOutcomeElim.Name = "lblOutcomeElim"
    Me.lblOutcomeElim.Size = New System.Drawing.Size(72, 16)
    Me.lblOutcomeElim.TabIndex = 26
    '
    'lblOutcomeAvail
    '
    Me.lblOutcomeAvail.BackColor = System.Drawing.SystemColors.Control
    Me.lblOutcomeAvail.Location = New System.Drawing.Point(164, 30)
    Me.lblOutcomeAvail.Name = "lblOutcomeAvail"
    Me.lblOutcomeAvail.Size = New System.Drawing.Size(72, 16)
    Me.lblOutcomeAvail.TabIndex = 25
    '
    'lblHistoryTotal
    '
    Me.lblHistoryTotal.BackColor = System.Drawing.SystemColors.Control
    Me.lblHistoryTotal.Location = New System.Drawing.Point(244, 84)
    Me.lblHistoryTotal.Name = "lblHistoryTotal"
    Me.lblHistoryTotal.Size = New System.Drawing.Size(63, 16)
    Me.lblHistoryTotal.TabIndex = 30
    '
    'lblHistoryElim
    '
    Me.lblHistoryElim.BackColor = System.Drawing.SystemColors.Control
    Me.lblHistoryElim.Location = New System.Drawing.Point(244, 46)
    Me.lblHistoryElim.Name = "lblHistoryElim"
    Me.lblHistoryElim.Size = New System.Drawing.Size(63, 16)
    Me.lblHistoryElim.TabIndex = 29
    '
    'lblHistoryAvail
    '
    Me.lblHistoryAvail.BackColor = System.Drawing.SystemColors.Control
    Me.lblHistoryAvail.Location = New System.Drawing.Point(244, 30)
    Me.lblHistoryAvail.Name = "lblHistoryAvail"
    Me.lblHistoryAvail.Size = New System.Drawing.Size(63, 16)
    Me.lblHistoryAvail.TabIndex = 28
    '
    'GroupBox1
    '
    Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
    Me.GroupBox1.Controls.Add(Me.lblHistoryTotal)
    Me.GroupBox1.Controls.Add(Me.Label2)
    Me.GroupBox1.Controls.Add(Me.Label6)
    Me.GroupBox1.Controls.Add(Me.Label4)
    Me.GroupBox1.Controls.Add(Me.lblPersonTotal)
    Me.GroupBox1.Controls.Add(Me.lblHistoryElim)
    Me.GroupBox1.Controls.Add(Me.lblHistoryAvail)
    Me.GroupBox1.Controls.Add(Me.Label1)
    Me.GroupBox1.Controls.Add(Me.Label5)
    Me.GroupBox1.Controls.Add(Me.Label3)
    Me.GroupBox1.Controls.Add(Me.lblOutcomeTotal)
    Me.GroupBox1.Controls.Add(Me.lblOutcomeElim)
    Me.GroupBox1.Controls.Add(Me.lblOutcomeAvail)
    Me.GroupBox1.Controls.Add(Me.lblPersonAvail)
    Me.GroupBox1.Controls.Add(Me.lblPersonElim)
    Me.GroupBox1.Location = New System.Drawing.Point(8, 48)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(336, 104)
    Me.GroupBox1.TabIndex = 31
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Records Processed"
    '
    'StatusBar1
    '
    Me.StatusBar1.Location = New System.Drawing.Point(0, 240)
    Me.StatusBar1.Name = "StatusBar1"
    Me.StatusBar1.Size = New System.Drawing.Size(351, 16)
    Me.StatusBar1.TabIndex = 32
    '
    'lblStatus
    '
    Me.lblStatus.Location = New System.Drawing.Point(208, 24)
    Me.lblStatus.Name = "lblStatus"
    Me.lblStatus.Size = New System.Drawing.Size(128, 16)
    Me.lblStatus.TabIndex = 15
    '
    'Label7
    '
    Me.Label7.Location = New System.Drawing.Point(8, 8)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(80, 16)
    Me.Label7.TabIndex = 33
    Me.Label7.Text = "Time Elapsed"
    '
    'Label8
    '
    Me.Label8.Location = New System.Drawing.Point(200, 8)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(80, 16)
    Me.Label8.TabIndex = 34
    Me.Label8.Text = "Import Rate"
    '
    'Label9
    '
    Me.Label9.Location = New System.Drawing.Point(8, 160)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(136, 16)
    Me.Label9.TabIndex = 35
    Me.Label9.Text = "Progress"
    '
    'Label10
    '
    Me.Label10.BackColor = System.Drawing.SystemColors.Control
    Me.Label10.Location = New System.Drawing.Point(12, 111)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(88, 16)
    Me.Label10.TabIndex = 37
    Me.Label10.Text = "Gap Fills"
    '
    'lblGapFills
    '
    Me.lblGapFills.BackColor = System.Drawing.SystemColors.Control
    Me.lblGapFills.Location = New System.Drawing.Point(252, 111)
    Me.lblGapFills.Name = "lblGapFills"
    Me.lblGapFills.Size = New System.Drawing.Size(63, 16)
    Me.lblGapFills.TabIndex = 38
    '
    'ProgressBar1
    '
    Me.ProgressBar1.Location = New System.Drawing.Point(8, 179)
    Me.ProgressBar1.Name = "ProgressBar1"
    Me.ProgressBar1.Size = New System.Drawing.Size(338, 23)
    Me.ProgressBar1.TabIndex = 39
    '
    'ImportProgressForm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(351, 256)
    Me.Controls.Add(Me.ProgressBar1)
    Me.Controls.Add(Me.Label10)
    Me.Controls.Add(Me.lblGapFills)
    Me.Controls.Add(Me.Label9)
    Me.Controls.Add(Me.Label8)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.StatusBar1)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.lblStatus)
    Me.Controls.Add(Me.lblTimer)
    Me.Controls.Add(Me.btnCancel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Name = "ImportProgressForm"
    Me.Text = "LTAS.NET - Importing data ..."
    Me.GroupBox1.ResumeLayout(False)
    Me.ResumeLayout(False)
  End Sub

#End Region

End Class
