' Carries one cell of a two-way table: an observed integer count and an expected double, labelled
' by horizontal and vertical categories.
Namespace Analyze

Public Structure ObservedExpectedCell

    Public Observed As Integer
    Public Expected As Double
    Public HorizontalCategory As String
    Public HorizontalCatId As Integer
    Public VerticalCategory As String
    Public VerticalCatId As Integer
    ''' <summary>
    ''' Calling Equals on this structure type always throws.
    ''' </summary>
    Public Overloads Function Equals(ByVal obj As Object) As Boolean
        Throw New NotImplementedException("Equals method not supported.")
    End Function
End Structure

End Namespace
