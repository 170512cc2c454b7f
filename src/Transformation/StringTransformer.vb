' Checks a raw string against a maximum length and the required flag, then exposes the value to
' store. Input that is too long is cut to the limit and flagged as a warning, while a blank
' required value is rejected. Transform must run before the IsValid overload, which only reports
' the result.
Imports Ltas.Objects
Imports Ltas.Utility

Imports Ltas.Validation

Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace Transformation
Public Class StringTransformer
    Inherits DataTransformer

    Private mMaxLength As Integer
    Private mStringColumn As String

    Public Sub New( ByVal columnName As String, ByVal maxLength As Integer )
        MyBase.New()

        mStringColumn = columnName
        mMaxLength = maxLength
        mMessage = "Length of data > " & mMaxLength
        mAction = ValidationAction.Warning
    End Sub


    Public Overrides Sub Transform( ByVal rawValue As String, ByVal connection As SqlConnection, ByVal columns As Hashtable, ByVal parts As String() ) 
        mFields = CStr( columns( mStringColumn ).Label )
        ' The length check comes first: with a limit of 5, abcdefg becomes abcde with a warning,
        ' and seven spaces are also only truncated and warned about, not rejected; Len and Trim
        ' treat Nothing as empty.
        If Len( rawValue ) > mMaxLength Then
            mBadData = rawValue
            mValid = False
            mTransformedValue = Left( rawValue, mMaxLength )
            mMessage = "Length of data > " & mMaxLength
            mAction = ValidationAction.Warning
        Else
            If mRequired And Len( Trim( rawValue ) ) = 0 Then
                mBadData = rawValue
                mValid = False
                mMessage = "Missing value for required field"
                mAction = ValidationAction.Rejection
                mTransformedValue = ""
            Else
                mValid = True
                mTransformedValue = rawValue
            End If
        End If
    End Sub

    Public Overloads Function IsValid( ByVal columnValues As SqlParameterCollection, ByVal columns As Hashtable, ByVal rawData As Hashtable, ByVal parts As String(), ByVal person As Person ) As Boolean
        If Not mValid Then
            mFields = CStr( columns( mStringColumn ).Label )
        End If
        Return mValid
    End Function

End Class
End Namespace
