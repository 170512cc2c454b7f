' Holds every TemporalStratifier row keyed by Id in ascending order. The rows are loaded through
' one query whose column order matches TemporalStratifier.Load, and a stratifier's Id can be found
' by its name.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Namespace Objects

  Public Class TemporalStratifierCollection
    Inherits SortedList

    ''' <summary>
    ''' Rows are added to whatever is already held. A repeated Id makes SortedList.Add throw, and
    ''' the reader is closed even then.
    ''' </summary>
    Public Sub Load(ByVal connection As SqlConnection)
      If connection Is Nothing Then Throw New ArgumentNullException("connection")
      Dim command As SqlCommand = connection.CreateCommand()
      command.CommandText = "SELECT StratifierID, AgentID, Name, StratifierType, Description, Stratify, Units FROM TemporalStratifier ORDER BY StratifierID"
      command.CommandType = CommandType.Text
      Dim reader As SqlDataReader = command.ExecuteReader()
      Try
        Do While reader.Read
          Dim stratifier As New TemporalStratifier(reader)
          Me.Add(stratifier.Id, stratifier)
        Loop
      Finally
        reader.Close()
        reader = Nothing
        command = Nothing
      End Try
    End Sub

    ''' <summary>
    ''' Returns the Id of the first exact name match in Id order, or -1 when no name matches.
    ''' </summary>
    Public Function Lookup(ByVal name As String) As Integer
      Dim stratifier As TemporalStratifier
      For Each stratifier In Me.Values
        If stratifier.Name = name Then Return stratifier.Id
      Next
      Return -1
    End Function
  End Class

End Namespace
