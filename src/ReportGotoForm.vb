''' <summary>
''' Asks for the number of the report page to show.
''' </summary>
Public Class ReportGotoForm

    ''' <summary>
    ''' The page chosen, counting from 1.
    ''' </summary>
    Public ReadOnly Property GotoPage() As Integer
        Get
            Return CInt(nudPage.Value)
        End Get
    End Property
End Class
