Namespace Utility

    ''' <summary>
    ''' A wizard page with a watermark picture down its left side and a title and subtitle beside
    ''' it, for the opening or closing page.
    ''' </summary>
    Public Class ExteriorWizardPage

    End Class

End Namespace
