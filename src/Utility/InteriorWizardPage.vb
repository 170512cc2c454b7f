Namespace Utility

    ''' <summary>
    ''' A wizard page with a header: title, subtitle, picture and a line below them. The pages'
    ''' designers place and fill these.
    ''' </summary>
    Public Class InteriorWizardPage

    End Class

End Namespace
