' Maps a raw code to its stored value through a lookup table and records whether the value was
' valid and, if not, why. Transform must run first; the IsValid overload only reports that result
' and fills in the column label.
Imports Ltas.Objects
Imports Ltas.Utility

Imports Ltas.Validation

Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace Transformation
Public Class CodeTransformer
    Inherits DataTransformer

    Private mMappings As Hashtable
    Private mCodeColumn As String

    Public Sub New( ByVal codeColumn As String, ByVal mappings As Hashtable )
        MyBase.New()

        mCodeColumn = codeColumn
        mMappings = mappings
    End Sub


    Public Overrides Sub Transform( ByVal rawValue As String, ByVal connection As SqlConnection, ByVal columns As Hashtable, ByVal parts As String() ) 
        mFields = CStr( columns( mCodeColumn ).Label )
        ' The lookup is an exact key match: with a mapping of M to Male, M gives Male, while m or
        ' M padded with spaces is invalid; a Nothing rawValue makes Hashtable.Contains throw.
        If mMappings.Contains( rawValue ) Then
            mValid = True
            mTransformedValue = CStr( mMappings( rawValue ) )
        Else
            If Len( Trim( rawValue ) ) = 0 And Not Required Then
                mValid = True
                mTransformedValue = ""
            Else
                mBadData = rawValue
                mValid = False
                ' A blank value is reported as missing and a non-blank unknown code as invalid,
                ' and both leave an empty transformed value.
                If Len( Trim( rawValue ) ) = 0 Then
                    mMessage = "Missing required field"
                Else
                    mMessage = "Invalid value"
                End If
                mTransformedValue = ""
            End If
        End If
    End Sub

    Public Overloads Function IsValid( ByVal columnValues As SqlParameterCollection, ByVal columns As Hashtable, ByVal rawData As Hashtable, ByVal parts As String(), ByVal person As Person ) As Boolean
        If Not mValid Then
            mFields = CStr( columns( mCodeColumn ).Label )
        End If
        Return mValid
    End Function

End Class
End Namespace
