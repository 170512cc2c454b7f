' Fills a SortedList keyed by race id with one Race per row of RaceCategory, each built by Race's
' reader constructor.
Imports System.Data.SqlClient

Namespace Objects
Public Class RaceCollection
    Inherits SortedList

    Public Sub Load(ByVal connection As SqlConnection)
        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If

        Dim command As SqlCommand

        command = connection.CreateCommand

        command.CommandText = "SELECT RaceCatID, Description FROM RaceCategory ORDER BY RaceCatID"
        command.CommandType = CommandType.Text

        Dim reader As SqlDataReader = command.ExecuteReader

        Do While reader.Read
            Dim cat As New Race(reader)

            ' SortedList.Add throws on a repeated id, and entries added before it stay in the
            ' list.
            Me.Add(cat.Id, cat)
        Loop

        reader.Close()
        reader = Nothing
        command = Nothing
    End Sub
End Class
End Namespace
