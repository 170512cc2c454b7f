' Base class for field transformers. Each subclass's Transform sets the validity flag and the
' converted value, and IsValid and TransformedValue report them unchanged until the next
' Transform.
Imports Ltas.Objects
Imports Ltas.Utility

Imports Ltas.Validation

Imports System.Data.SqlClient

Namespace Transformation
Public MustInherit Class DataTransformer
    Inherits DataValidator

    ''' <summary>
    ''' Fields count as required unless a caller sets Required to False, so a blank value fails by
    ''' default in both transformers.
    ''' </summary>
    Protected mRequired As Boolean = True
    Protected mTransformedValue As String

    Public MustOverride Sub Transform( ByVal rawValue As String, ByVal connection As SqlConnection, ByVal columns As Hashtable, ByVal parts As String() )

    Public Overloads Function IsValid() As Boolean
        Return mValid
    End Function

    Public Property TransformedValue() As String
        Get
            Return mTransformedValue
        End Get
        Set( ByVal Value As String )
            mTransformedValue = Value
        End Set
    End Property

    Public Overridable Property Required() As Boolean
        Get
            Return mRequired
        End Get

        Set( ByVal Value As Boolean )
            mRequired = Value
        End Set
    End Property

End Class
End Namespace
