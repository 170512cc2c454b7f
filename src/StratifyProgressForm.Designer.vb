Partial Public Class StratifyProgressForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblTimer As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblPersonAvail As System.Windows.Forms.Label
    Friend WithEvents lblPersonElim As System.Windows.Forms.Label
    Friend WithEvents lblPersonTotal As System.Windows.Forms.Label
    Friend WithEvents lblHistoryTotal As System.Windows.Forms.Label
    Friend WithEvents lblHistoryElim As System.Windows.Forms.Label
    Friend WithEvents lblHistoryAvail As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblNumerator As System.Windows.Forms.Label
    Friend WithEvents lblDenominator As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblTimer = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblPersonAvail = New System.Windows.Forms.Label
        Me.lblPersonElim = New System.Windows.Forms.Label
        Me.lblPersonTotal = New System.Windows.Forms.Label
        Me.lblHistoryTotal = New System.Windows.Forms.Label
        Me.lblHistoryElim = New System.Windows.Forms.Label
        Me.lblHistoryAvail = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblDenominator = New System.Windows.Forms.Label
        Me.lblNumerator = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(288, 187)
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
        Me.Label2.Text = "Rejected"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Location = New System.Drawing.Point(4, 62)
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
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Location = New System.Drawing.Point(162, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 15)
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
        Me.lblPersonTotal.Location = New System.Drawing.Point(92, 62)
        Me.lblPersonTotal.Name = "lblPersonTotal"
        Me.lblPersonTotal.Size = New System.Drawing.Size(72, 16)
        Me.lblPersonTotal.TabIndex = 24
        '
        'lblHistoryTotal
        '
        Me.lblHistoryTotal.BackColor = System.Drawing.SystemColors.Control
        Me.lblHistoryTotal.Location = New System.Drawing.Point(170, 62)
        Me.lblHistoryTotal.Name = "lblHistoryTotal"
        Me.lblHistoryTotal.Size = New System.Drawing.Size(63, 15)
        Me.lblHistoryTotal.TabIndex = 30
        '
        'lblHistoryElim
        '
        Me.lblHistoryElim.BackColor = System.Drawing.SystemColors.Control
        Me.lblHistoryElim.Location = New System.Drawing.Point(170, 46)
        Me.lblHistoryElim.Name = "lblHistoryElim"
        Me.lblHistoryElim.Size = New System.Drawing.Size(63, 15)
        Me.lblHistoryElim.TabIndex = 29
        '
        'lblHistoryAvail
        '
        Me.lblHistoryAvail.BackColor = System.Drawing.SystemColors.Control
        Me.lblHistoryAvail.Location = New System.Drawing.Point(170, 30)
        Me.lblHistoryAvail.Name = "lblHistoryAvail"
        Me.lblHistoryAvail.Size = New System.Drawing.Size(63, 15)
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
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lblPersonAvail)
        Me.GroupBox1.Controls.Add(Me.lblPersonElim)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(248, 88)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Records Processed"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Location = New System.Drawing.Point(170, 62)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 15)
        Me.Label5.TabIndex = 30
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Location = New System.Drawing.Point(162, 14)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 15)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Histories"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Location = New System.Drawing.Point(170, 30)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 15)
        Me.Label11.TabIndex = 28
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 214)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(385, 16)
        Me.StatusBar1.TabIndex = 32
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 16)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "Time Elapsed"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 144)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(136, 16)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "Progress"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(240, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.TabIndex = 38
        Me.Label8.Text = "Stratify Rate"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(248, 24)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(128, 16)
        Me.lblStatus.TabIndex = 37
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblDenominator)
        Me.GroupBox2.Controls.Add(Me.lblNumerator)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Location = New System.Drawing.Point(264, 48)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(112, 88)
        Me.GroupBox2.TabIndex = 39
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Cohort Summary"
        '
        'lblDenominator
        '
        Me.lblDenominator.Location = New System.Drawing.Point(8, 64)
        Me.lblDenominator.Name = "lblDenominator"
        Me.lblDenominator.Size = New System.Drawing.Size(88, 16)
        Me.lblDenominator.TabIndex = 3
        Me.lblDenominator.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblNumerator
        '
        Me.lblNumerator.Location = New System.Drawing.Point(8, 32)
        Me.lblNumerator.Name = "lblNumerator"
        Me.lblNumerator.Size = New System.Drawing.Size(88, 16)
        Me.lblNumerator.TabIndex = 2
        Me.lblNumerator.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 16)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Denominator"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Numerator"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 160)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(368, 22)
        Me.ProgressBar1.TabIndex = 40
        '
        'StratifyProgressForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(385, 230)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblTimer)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "StratifyProgressForm"
        Me.Text = "LTAS.NET - Stratifying data ..."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
