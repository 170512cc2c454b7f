Namespace Analyze

    ''' <summary>
    ''' The namespace for classes related to the analysis of records to determine doses, ages,etc.
    ''' </summary>
    Public Class NamespaceDoc

    End Class

End Namespace
