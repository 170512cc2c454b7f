' Carries one cell of a two-way table holding a person-years total, labelled by horizontal and
' vertical category names and ids.
Namespace Analyze

Public Structure PersonYearsCell

    Public PersonYears As Double
    Public HorizontalCategory As String
    Public HorizontalCatId As Integer
    Public VerticalCategory As String
    Public VerticalCatId As Integer
    ''' <summary>
    ''' Calling Equals on this type always throws.
    ''' </summary>
    Public Overloads Function Equals(ByVal obj As Object) As Boolean
        Throw New NotImplementedException("Equals method not supported.")
    End Function
End Structure

End Namespace
