Namespace Objects
    ''' <summary>
    ''' A category needs only a readable and writable Int32 Id.
    ''' </summary>
    Public Interface ICategory
        Property Id() As Int32
    End Interface
End Namespace
