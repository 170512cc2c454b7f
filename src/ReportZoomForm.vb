''' <summary>
''' Asks for a zoom factor for the report viewer.
''' </summary>
Public Class ReportZoomForm

    ''' <summary>
    ''' The zoom chosen, as a percentage.
    ''' </summary>
    Public ReadOnly Property ZoomFactor() As Integer
        Get
            Return CInt(nudZoom.Value)
        End Get
    End Property
End Class
