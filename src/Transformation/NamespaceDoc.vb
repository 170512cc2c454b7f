' Declares an empty class in the Transformation namespace.
Namespace Transformation
Public Class NamespaceDoc
End Class
End Namespace
