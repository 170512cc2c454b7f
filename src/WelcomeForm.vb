Option Strict On
Option Explicit On 

Imports System.ComponentModel

Imports Ltas.Objects

Partial Public Class WelcomeForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private mSystemConnection As System.Data.SqlClient.SqlConnection

    ''' <summary>
    ''' Use this constructor when the choice must be saved; the parameterless one leaves the
    ''' connection Nothing.
    ''' </summary>
    Public Sub New(ByVal SystemConnection As System.Data.SqlClient.SqlConnection)
        Me.New()

        mSystemConnection = SystemConnection

        ' Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, including the window frame's close box, not only cmdOK.
    ''' </summary>
    Private Sub WelcomeForm_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        If cbNoWelcome.Checked Then
            Dim options As Ltas.Objects.SystemOptions = _
               Ltas.Objects.SystemOptions.Load(mSystemConnection)

            ' Other loaded options are written back as read.
            options.ShowWelcome = False
            options.Update(mSystemConnection)
        End If
    End Sub


End Class
