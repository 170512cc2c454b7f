' Stratifier contract: readable and writable Int32 Id, plus Description and Name strings.
Namespace Objects
    Public Interface IStratifier
        Property Id() As Int32
        Property Description() As String
        Property Name() As String
    End Interface
End Namespace
