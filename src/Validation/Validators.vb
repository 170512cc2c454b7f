' Validation failures are collected here. FailedValidations is a list to which Assert adds one
' FailedValidation record per false condition. DataValidator holds the shared state that the
' transformers fill in and that those records copy: action, message, bad data, field label, file
' and line.
Namespace Validation
  Public Class NamespaceDoc
  End Class
End Namespace

Namespace Validation
  Public Class FailedValidations
    Inherits System.Collections.ArrayList


    ''' <summary>
    ''' Returns the condition unchanged so that a caller can test and record in one step. Nothing is
    ''' added when the condition holds.
    ''' </summary>
    Public Function Assert(ByVal inFile As String, ByVal action As ValidationAction, ByVal message As String, ByVal badData As String, ByVal fields As String, ByVal line As Integer, ByVal condition As Boolean) As Boolean
      If Not condition Then
        Dim failure As New FailedValidation
        failure.Action = action
        failure.Message = message
        failure.BadData = badData
        failure.Fields = fields
        failure.InFile = inFile
        failure.Line = line
        Me.Add(failure)
      End If
      Return condition
    End Function
    ''' <summary>
    ''' Same as the overload above but without a line number, so Line stays 0.
    ''' </summary>
    Public Function Assert(ByVal inFile As String, ByVal action As ValidationAction, ByVal message As String, ByVal badData As String, ByVal fields As String, ByVal condition As Boolean) As Boolean
      If Not condition Then
        Dim failure As New FailedValidation
        failure.Action = action
        failure.Message = message
        failure.BadData = badData
        failure.Fields = fields
        failure.InFile = inFile
        Me.Add(failure)
      End If
      Return condition
    End Function
  End Class

End Namespace

Namespace Validation
  ''' <summary>
  ''' A concrete DataValidator used only to carry one failure's values. Its IsValid returns the
  ''' default True.
  ''' </summary>
  Public Class FailedValidation
    Inherits DataValidator
  End Class
End Namespace

Namespace Validation
  Public MustInherit Class DataValidator


#Region "Class Variables"
    ''' <summary>
    ''' These defaults stand until a subclass sets them: Rejection, "Validation failed", "?"
    ''' placeholders, and valid.
    ''' </summary>
    Protected mAction As ValidationAction = ValidationAction.Rejection
    Protected mMessage As String = "Validation failed"
    Protected mBadData As String = "?"
    Protected mFields As String = "?"
    Protected mInFile As String = "?"
    Protected mLine As Int32
    Protected mValid As Boolean = True
#End Region

#Region "Public Methods"
    Public Property Line() As Integer
      Get
        Return mLine
      End Get
      Set(ByVal Value As Integer)
        mLine = Value
      End Set
    End Property

    ''' <summary>
    ''' Returns the flag left by the last evaluation. The arguments are unused here and are
    ''' available to subclasses that override this method.
    ''' </summary>
    Public Overridable Function IsValid(ByVal columnValues As System.Data.SqlClient.SqlParameterCollection, ByVal columns As System.Collections.Hashtable, ByVal rawData As System.Collections.Hashtable, ByVal parts As String(), ByVal person As Ltas.Objects.Person) As Boolean
      Return mValid
    End Function

    Public Overridable Property Message() As String
      Get
        Return mMessage
      End Get
      Set(ByVal Value As String)
        mMessage = Value
      End Set
    End Property

    Public Overridable Property InFile() As String
      Get
        Return mInFile
      End Get
      Set(ByVal Value As String)
        mInFile = Value
      End Set
    End Property

    Public Overridable Property Action() As ValidationAction
      Get
        Return mAction
      End Get
      Set(ByVal Value As ValidationAction)
        mAction = Value
      End Set
    End Property

    Public Overridable Property BadData() As String
      Get
        Return mBadData
      End Get
      Set(ByVal Value As String)
        mBadData = Value
      End Set
    End Property

    Public Overridable Property Fields() As String
      Get
        Return mFields
      End Get
      Set(ByVal Value As String)
        mFields = Value
      End Set
    End Property
#End Region

  End Class

End Namespace
