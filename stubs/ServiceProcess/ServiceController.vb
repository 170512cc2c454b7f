' Stand-in for System.ServiceProcess.ServiceController and ServiceControllerStatus (System.ServiceProcess.dll),
' which Mono does not implement. The database server runs inside the program (stubs/SqlServer), so a
' service's state is only kept in this process: every service is Stopped until Start is called.
Imports System.Threading

Namespace Global.System.ServiceProcess

    ''' <summary>
    ''' The states of a service that the program tests, with the values of the real enumeration.
    ''' </summary>
    Public Enum ServiceControllerStatus
        Stopped = 1
        Running = 4
    End Enum

    ''' <summary>
    ''' Controls a service by name. The state lives in the process and is shared by every controller
    ''' of the same name.
    ''' </summary>
    Public Class ServiceController

        Private Shared ReadOnly mStates As New Collections.Generic.Dictionary(Of String, ServiceControllerStatus)(StringComparer.OrdinalIgnoreCase)
        Private mServiceName As String = ""

        ''' <summary>
        ''' The name of the service this controller acts on.
        ''' </summary>
        Public Property ServiceName() As String
            Get
                Return mServiceName
            End Get
            Set(ByVal value As String)
                mServiceName = value
            End Set
        End Property

        ''' <summary>
        ''' The current state of the service; Stopped until it is started.
        ''' </summary>
        Public ReadOnly Property Status() As ServiceControllerStatus
            Get
                SyncLock mStates
                    If mStates.ContainsKey(mServiceName) Then Return mStates(mServiceName)
                End SyncLock
                Return ServiceControllerStatus.Stopped
            End Get
        End Property

        ''' <summary>
        ''' Starts the service.
        ''' </summary>
        Public Sub Start()
            SetStatus(ServiceControllerStatus.Running)
        End Sub

        ''' <summary>
        ''' Stops the service.
        ''' </summary>
        Public Sub [Stop]()
            SetStatus(ServiceControllerStatus.Stopped)
        End Sub

        ''' <summary>
        ''' Waits until the service reaches the given state.
        ''' </summary>
        Public Sub WaitForStatus(ByVal desiredStatus As ServiceControllerStatus)
            While Status <> desiredStatus
                Thread.Sleep(250)
            End While
        End Sub

        ''' <summary>
        ''' Records the new state of the service.
        ''' </summary>
        Private Sub SetStatus(ByVal status As ServiceControllerStatus)
            SyncLock mStates
                mStates(mServiceName) = status
            End SyncLock
        End Sub

    End Class

End Namespace
