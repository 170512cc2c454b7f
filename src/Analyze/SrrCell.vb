' Carries one table cell's figures for a ratio: observed count, person-years, stratum totals, the
' SumD and SumW sums and the StandardRatio result, with category labels.
Namespace Analyze

Public Structure SrrCell

    Public Observed As Integer
    Public PersonYears As Double
    Public StratumObserved As Integer
    Public StratumYears As Double
    Public SumD As Double
    Public SumW As Double
    Public StandardRatio As Double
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
