' Loads every GenderCategory row into a list sorted by category ID, building each Gender from the
' current reader row, which takes the ID from column 0 and the description from column 1.
Namespace Objects

#Region "GenderCollection.vb"
    Public Class GenderCollection
        Inherits SortedList

        ''' <remarks>
        ''' Load the existing gender categories for the given study from the 
        ''' specified database connection.
        ''' </remarks>
        Public Sub Load( _
                ByVal connection As SqlClient.SqlConnection _
                )
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            Dim command As SqlClient.SqlCommand = connection.CreateCommand
            command.CommandText = "SELECT GenCatID, Description " _
                & "FROM GenderCategory ORDER BY GenCatID"
            command.CommandType = CommandType.Text
            Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
            Try
                While reader.Read
                    Dim gc As Gender = New Gender(reader)
                    Me.Add(gc.Id, gc)
                End While
            Finally
                ' Closing in Finally frees the connection for later commands even if a Gender
                ' fails to load or a duplicate ID makes Add throw.
                reader.Close()
            End Try
            reader = Nothing : command = Nothing
        End Sub


    End Class

#End Region

End Namespace
