Namespace Objects
    ''' <summary>
    ''' A category needs a readable and writable Int32 Id and a String Description.
    ''' </summary>
    Public Interface ICategory
        Property Id() As Int32
        Property Description() As String
    End Interface
End Namespace
