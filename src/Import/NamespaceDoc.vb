Namespace Import
''' <exclude/>
Public Class NamespaceDoc
End Class

End Namespace
