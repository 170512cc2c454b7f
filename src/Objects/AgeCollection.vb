' Holds every age category in a SortedList keyed by AgeCatID and finds the latest category a
' person has reached by a given reference date.
Namespace Objects

Public Class AgeCollection
    Inherits SortedList
    Public Sub Load(ByVal connection As SqlClient.SqlConnection)

        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If

        Dim command As SqlClient.SqlCommand = connection.CreateCommand

        command.CommandText = "SELECT AgeCatID, Description, EntryPointYears " & _
                              "FROM AgeCategory " & _
                              "ORDER BY EntryPointYears"
        command.CommandType = CommandType.Text

        Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
        Dim ageCategory As Age

        ' Add throws ArgumentException if two rows share an AgeCatID.
        While reader.Read

            ageCategory = New Age(reader)

            Add(ageCategory.Id, ageCategory)

        End While

        reader.Close()
        reader = Nothing
        command = Nothing

    End Sub

    ''' <summary>
    ''' The scan runs from the highest key down and returns the first category whose start date has
    ''' passed. It therefore finds the latest category reached only when ids rise with
    ''' EntryPointYears. Example: with ids 1, 2 and 3 starting at 0, 18 and 65 years, a person who
    ''' turned 20 before the reference date fails the 65 test, passes 18, and gets id 2.
    ''' </summary>
    Public Function Lookup(ByVal birthDate As DateTime, ByVal referenceDate As DateTime) As Integer
        Dim ageCategory As Age
        Dim birthDayPlusEntryPoint As DateTime
        For ind As Integer = Count - 1 To 0 Step -1
            ageCategory = DirectCast(GetByIndex(ind), Age)
            birthDayPlusEntryPoint = DateAdd(DateInterval.Year, ageCategory.EntryPointYears, birthDate)
            If referenceDate >= birthDayPlusEntryPoint Then
                Return ageCategory.Id
            End If
        Next
        ' This is reached when the reference date is earlier than every category's start, or when
        ' the collection is empty.
        Throw New ArgumentException
    End Function
End Class

End Namespace
