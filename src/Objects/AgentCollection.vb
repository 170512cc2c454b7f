' Loads every Agent row into a Hashtable keyed by AgentID and maps an agent name back to its id.
Imports System.Data.SqlClient

Namespace Objects

Public Class AgentCollection

    Inherits Hashtable

    Public Sub Load(ByVal connection As SqlConnection)

        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If

        Dim command As SqlCommand = connection.CreateCommand

        command.CommandText = "SELECT AgentID, Name, Description, LagValue, LagUnits " & _
                              "FROM Agent " & _
                              "ORDER BY AgentID"
        command.CommandType = CommandType.Text

        Dim reader As SqlDataReader = command.ExecuteReader
        Dim agent As Agent

        ' Finally closes the reader even when a row fails, for example when Add throws on a
        ' duplicate id or a NULL column throws in Agent.Load.
        Try
        While reader.Read

            agent = New Agent(reader)

            Add(agent.Id, agent)

        End While
        Finally
            reader.Close()
        End Try
        reader = Nothing
        command = Nothing

    End Sub

    ''' <summary>
    ''' This is a linear scan over the values, returning -1 when no name matches. Hashtable order is
    ''' not fixed, so if two agents share a name, either id may come back.
    ''' </summary>
    Public Function Lookup(ByVal name As String) As Integer

        Dim currentAgent As Agent

        For Each currentAgent In Values

            If currentAgent.Name = name Then

                Return currentAgent.Id

            End If

        Next

        Return -1

    End Function

End Class

End Namespace
