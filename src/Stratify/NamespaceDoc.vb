Namespace Stratify

    ''' <summary>
    ''' Namespace: Ltas.Stratify
    ''' Description: 
    ''' </summary>
    Public Class NamespaceDoc
        ' This class is for the namespace documentation only
    End Class

End Namespace
