' Declares an empty public class inside the Database namespace, with no members.
Namespace Database
    Public Class NamespaceDoc
    End Class
End Namespace
