Namespace Data
Partial Public Class ObservedExpectedGridDataSet
End Class

Partial Class ObservedExpectedGridDataSet
    Partial Class GridDataTable

    End Class

End Class
End Namespace
