Option Strict On
Option Explicit On 

Partial Public Class WelcomeForm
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cbNoWelcome As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cbNoWelcome = New System.Windows.Forms.CheckBox
        Label1 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label
        Label3 = New System.Windows.Forms.Label
        Label4 = New System.Windows.Forms.Label
        Label5 = New System.Windows.Forms.Label
        Label6 = New System.Windows.Forms.Label
        Label7 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cbNoWelcome
        '
        Me.cbNoWelcome.Location = New System.Drawing.Point(8, 288)
        Me.cbNoWelcome.Name = "cbNoWelcome"
        Me.cbNoWelcome.Size = New System.Drawing.Size(424, 24)
        Me.cbNoWelcome.TabIndex = 0
        Me.cbNoWelcome.Text = "Do not show the welcome message the next time I start LTAS.NET"
        '
        'Label1
        '
        Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.Location = New System.Drawing.Point(16, 8)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(656, 32)
        Label1.TabIndex = 1
        Label1.Text = "Welcome to LTAS.NET"
        '
        'Label2
        '
        Label2.Location = New System.Drawing.Point(32, 88)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(512, 40)
        Label2.TabIndex = 2
        Label2.Text = "To begin using LTAS.NET you must first create a new LTAS project or open an exist" & _
        "ing LTAS project by using one of the options on the File menu.  Once you have ope" & _
        "ned your project, running LTAS is basically a 3-step process that includes:"
        '
        'Label3
        '
        Label3.Location = New System.Drawing.Point(64, 136)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(112, 16)
        Label3.TabIndex = 3
        Label3.Text = "1. Importing Data"
        '
        'Label4
        '
        Label4.Location = New System.Drawing.Point(64, 160)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(112, 16)
        Label4.TabIndex = 4
        Label4.Text = "2. Stratifying Data"
        '
        'Label5
        '
        Label5.Location = New System.Drawing.Point(64, 184)
        Label5.Name = "Label5"
        Label5.Size = New System.Drawing.Size(112, 16)
        Label5.TabIndex = 5
        Label5.Text = "3. Analyzing Data"
        '
        'Label6
        '
        Label6.Location = New System.Drawing.Point(32, 224)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(512, 32)
        Label6.TabIndex = 6
        Label6.Text = "The Import Data menu remains grayed out until you have opened a project. Once this" & _
        " is done, you can use the Import Data menu to begin importing data. "
        '
        'Label7
        '
        Label7.Location = New System.Drawing.Point(32, 48)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(512, 40)
        Label7.TabIndex = 7
        Label7.Text = "The Life Table Analysis System (LTAS.NET) is an analytical software system for use" & _
        " in occupational cohort mortality studies."
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(448, 288)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(96, 24)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "Close"
        '
        'WelcomeForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(552, 318)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Label7)
        Me.Controls.Add(Label6)
        Me.Controls.Add(Label5)
        Me.Controls.Add(Label4)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.cbNoWelcome)
        Me.Name = "WelcomeForm"
        Me.Text = "Welcome to LTAS.NET"
        Me.ResumeLayout(False)

    End Sub

End Class
