' Loads every row of the FixedStratifier table into a list sorted by stratifier ID and finds
' stratifiers by name. Each row becomes a FixedStratifier through its reader constructor, so the
' select must keep the column order ID, Name, Description, Stratify.
Namespace Objects

#Region "FixedStratifierCollection.vb"
    Public Class FixedStratifierCollection
        Inherits SortedList

        ''' <remarks>
        ''' Load the existing fixed stratifiers for the given study from the 
        ''' specified database connection.
        ''' </remarks>
        Public Sub Load( _
                ByVal connection As SqlClient.SqlConnection _
                )
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            Dim command As SqlClient.SqlCommand = connection.CreateCommand
            command.CommandText = "SELECT StratifierID, Name, Description, " _
                & "Stratify FROM FixedStratifier ORDER BY StratifierID"
            command.CommandType = CommandType.Text
            Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
            Try
            While reader.Read
                Dim fs As FixedStratifier = New FixedStratifier(reader)
                ' SortedList.Add throws ArgumentException on a key already present, so a repeated
                ' StratifierID stops the load; the Finally block still closes the reader.
                Me.Add(fs.Id, fs)
            End While
            Finally
            reader.Close()
            End Try
            reader = Nothing : command = Nothing
        End Sub

        ''' <remarks>Looks up the ID of a fixed stratifier based on its name</remarks>
        Public Function Lookup(ByVal name As String) As Integer
            For Each stratifier As FixedStratifier In Me.Values
                If stratifier.Name = name Then
                    Return stratifier.Id
                End If
            Next
            ' -1 means no stratifier has exactly this name; with duplicate names the lowest ID
            ' wins, because Values come in key order.
            Return -1
        End Function

    End Class

#End Region

End Namespace
