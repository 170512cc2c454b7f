' Four transformers each turn one raw field string from an import line into a stored value, and
' record the outcome in inherited state: validity, transformed value, message, bad data, field
' label and action. The constructors load their lookup data from the system connection once.
' Transform then runs once per value, and IsValid afterwards just reports the flag that the last
' Transform set. DiseaseCodeTransformer depends on the ICD revision and occurrence date columns of
' the same line, and uses the shared DateTransformer.ConvertDate to pick a revision by date.
Imports Ltas.Objects
Imports Ltas.Validation
Imports System.Data.SqlClient
Imports System.Globalization

Namespace Transformation

  Public Class IcdRevisionTransformer
    Inherits DataTransformer

    Private mIcdRevisions As IcdRevisionCollection
    Private mIcdRevisionColumn As String
    ''' <summary>
    ''' Used as a set of accepted revision ids: each key maps to itself and only ContainsKey is
    ''' consulted.
    ''' </summary>
    Private mRevisions As Generic.Dictionary(Of Integer, Integer) '(Of IcdRevision)
    Private mIsIcd As Boolean

    Public Sub New(ByVal icdRevisionColumn As String, ByVal systemConnection As SqlConnection, ByVal study As Study)

      Dim mapSet As New CauseMapSet
      mapSet.Load(systemConnection, study.RateSet.CauseMapSetId)
      mRevisions = New Generic.Dictionary(Of Integer, Integer)
      mIsIcd = mapSet.IsIcd

      ' For an ICD map set every known ICD revision is accepted; otherwise only the revisions that
      ' actually appear in CauseMap rows for this map set are. Dictionary.Add throws on a repeated
      ' id, but the DISTINCT query returns each id once.
      If mapSet.IsIcd Then
        mIcdRevisions = New IcdRevisionCollection
        mIcdRevisions.Load(systemConnection)
        Dim r As IcdRevision
        For Each r In mIcdRevisions.Values
          mRevisions.Add(r.Id, r.Id)
        Next
      Else
        Dim cmd = New SqlCommand("SELECT DISTINCT ICDRevisionID FROM CauseMap WHERE CauseMapSetID = @CauseMapSetId ORDER BY ICDRevisionID", systemConnection)
        cmd.Parameters.AddWithValue("@CauseMapSetId", mapSet.Id)
        Dim reader = cmd.ExecuteReader()
        While reader.Read
          mRevisions.Add(reader.GetInt32(0), reader.GetInt32(0))
        End While
        ' Closing the reader frees the system connection for the next command issued on it.
        reader.Close()

      End If

      mIcdRevisionColumn = icdRevisionColumn
    End Sub


    Public Overrides Sub Transform(ByVal rawValue As String, ByVal connection As System.Data.SqlClient.SqlConnection, ByVal columns As System.Collections.Hashtable, ByVal parts As String())
      mFields = columns.Item(mIcdRevisionColumn).Label
      Dim revision As Integer
      Try
        If rawValue = "" Then
          mBadData = rawValue
          mValid = False
          mTransformedValue = ""
          mMessage = "Missing required field"
        Else
          ' CInt failing on text such as "abc" is caught below and reported as "Invalid Data". A
          ' numeric value that is not in mRevisions gets a message that depends on whether the map
          ' set is ICD.
          revision = CInt(rawValue)
          If mRevisions.ContainsKey(revision) Then
            mValid = True
            mTransformedValue = revision
          Else
            mBadData = rawValue
            mValid = False
            mTransformedValue = ""
            If mIsIcd Then
              mMessage = "Unknown ICD revision"
            Else
              mMessage = "Unknown disease code revision"
            End If
          End If
        End If
      Catch ex As Exception
        mBadData = rawValue
        mValid = False
        mTransformedValue = ""
        mMessage = "Invalid Data"
      End Try

    End Sub

    ''' <summary>
    ''' Shadows hides rather than overrides the base IsValid, so a call made through a base-typed
    ''' reference runs DataValidator.IsValid, which returns the same mValid without touching
    ''' mFields.
    ''' </summary>
    Public Shadows Function IsValid(ByVal columnValues As System.Data.SqlClient.SqlParameterCollection, ByVal columns As System.Collections.Hashtable, ByVal rawData As System.Collections.Hashtable, ByVal parts() As String, ByVal person As Person) As Boolean
      If Not mValid Then mFields = columns.Item(mIcdRevisionColumn).Label
      Return mValid
    End Function
  End Class

  Public Class DiseaseCodeTransformer
    Inherits DataTransformer

    Private mDiseaseColumn As String
    Private mCommand As SqlCommand
    Private mRateSet As RateSet
    Private mGlobalRev As Integer
    Private mUseTOD As Boolean
    Private mUseFile As Boolean
    Private mIcdRevisions As IcdRevisionCollection
    Private mCauseMapSet As CauseMapSet
    Private mResidual As Integer
    Private mRevisions As Generic.Dictionary(Of Integer, Integer) '(Of IcdRevision)

    Public Sub New(ByVal diseaseColumn As String, ByVal systemConnection As SqlConnection, ByVal study As Study)
      mCauseMapSet = New CauseMapSet
      mCauseMapSet.Load(systemConnection, study.RateSet.CauseMapSetId)
      mUseTOD = study.ImportOptions.IcdRevisionAtTimeOfDeath
      mUseFile = study.ImportOptions.IcdRevisionFromFile
      mGlobalRev = study.ImportOptions.IcdRevisionGlobalRev
      mDiseaseColumn = diseaseColumn
      mRateSet = study.RateSet
      ' The residual cause id is what a missing or unmatched code maps to.
      mResidual = mCauseMapSet.Residual
      ' A single command is prepared once and reused for every value; only the parameter values
      ' change per call.
      mCommand = New SqlCommand( _
          "select MinorCauseId from CauseMap where Code = @Code And CauseMapSetId = @CauseMapSetId And IcdRevisionId = @IcdRevisionId", systemConnection)
      mCommand.Parameters.Add("@Code", SqlDbType.VarChar, 10)
      mCommand.Parameters.Add("@IcdRevisionId", SqlDbType.Int)
      mCommand.Parameters.Add("@CauseMapSetId", SqlDbType.Int)


      mRevisions = New Generic.Dictionary(Of Integer, Integer)

      ' mIcdRevisions is loaded when the map set is ICD or when the revision is looked up by time
      ' of death, which are the two branches of Transform that read it.
      If mCauseMapSet.IsIcd Then
        mIcdRevisions = New IcdRevisionCollection
        mIcdRevisions.Load(systemConnection)
        Dim r As IcdRevision
        For Each r In mIcdRevisions.Values
          mRevisions.Add(r.Id, r.Id)
        Next

      Else
        If mUseTOD Then
          mIcdRevisions = New IcdRevisionCollection
          mIcdRevisions.Load(systemConnection)
        End If
        Dim cmd = New SqlCommand("SELECT DISTINCT ICDRevisionID FROM CauseMap WHERE CauseMapSetID = @CauseMapSetId ORDER BY ICDRevisionID", systemConnection)
        cmd.Parameters.AddWithValue("@CauseMapSetId", mCauseMapSet.Id)
        Dim reader = cmd.ExecuteReader()
        While reader.Read
          mRevisions.Add(reader.GetInt32(0), reader.GetInt32(0))
        End While
        reader.Close()

      End If

    End Sub

    Public Overrides Sub Transform(ByVal rawValue As String, ByVal connection As System.Data.SqlClient.SqlConnection, ByVal columns As System.Collections.Hashtable, ByVal parts As String())
      mFields = columns.Item(mDiseaseColumn).Label

      Dim revision As Integer

      If mUseFile Then
        'rev is given as "1","2"..."10"
        Try
          ' Column Number is 1-based, so it is reduced by one to index parts. A missing "ICDRev"
          ' column, an index out of range or a non-numeric field all fall to -1.
          revision = parts(columns.Item("ICDRev").Number - 1)
        Catch ex As Exception
          revision = -1
        End Try
        'check it's valid
        If mCauseMapSet.IsIcd Then
          ' An unknown revision from the file still counts as valid: the code lookup is skipped
          ' and -1 is stored as the transformed value.
          If Not mIcdRevisions.Contains(revision) Then
            mValid = True
            mTransformedValue = -1
            Return
          End If
        Else
          If Not mRevisions.ContainsKey(revision) Then
            mValid = True
            mTransformedValue = -1
            Return
          End If
        End If
      ElseIf mUseTOD Then
        ' mIcdRevisions is filled for an ICD map set or when the revision at time of death is used,
        ' so it is loaded here.
        revision = mIcdRevisions.Lookup(DateTransformer.ConvertDate(parts(columns.Item("OccurrenceDate").Number - 1)))
      Else
        'use global
        revision = mGlobalRev
      End If

      ' Only this value is trimmed; an empty result takes the residual cause with Redemption, so
      ' the record can still be kept.
      rawValue = rawValue.Trim
      If rawValue = "" Then
        mMessage = "Missing value"
        mAction = ValidationAction.Redemption
        mValid = False
        mTransformedValue = mResidual
        mBadData = ""
      Else
        If mCauseMapSet.IsIcd Then
          'this code is to deal with a bug in the os import
          'file in which the ICD codes have a ".X" on the end
          'we just remove this before we doo the validation
          If rawValue.EndsWith(".X") Then
            rawValue = rawValue.Substring(0, rawValue.Length - 2)
          End If
        End If

        mCommand.Parameters("@Code").Value = rawValue
        mCommand.Parameters("@IcdRevisionId").Value = revision
        mCommand.Parameters("@CauseMapSetId").Value = mRateSet.CauseMapSetId

        ' Only the first matching row is read. For example, a code with no row for the chosen
        ' revision and map set yields the residual id and "Unknown ICD".
        Dim reader = mCommand.ExecuteReader()
        If reader.Read Then
          mValid = True
          mTransformedValue = reader.GetInt32(0)
        Else
          mValid = False
          mTransformedValue = mResidual
          mBadData = rawValue
          mMessage = "Unknown ICD"
          mAction = ValidationAction.Redemption
        End If
        reader.Close()

      End If

    End Sub

    Public Shadows Function IsValid(ByVal columnValues As System.Data.SqlClient.SqlParameterCollection, ByVal columns As System.Collections.Hashtable, ByVal rawData As System.Collections.Hashtable, ByVal parts() As String, ByVal person As Person) As Boolean
      If Not mValid Then mFields = columns.Item(mDiseaseColumn).Label
      Return mValid
    End Function
  End Class

  Public Class BooleanTransformer
    Inherits DataTransformer

    Private mBooleanColumn As String
    Private mTrueValue As String
    Private mFalseValue As String


    Public Sub New(ByVal booleanColumn As String, ByVal trueValue As String, ByVal falseValue As String)

      mBooleanColumn = booleanColumn
      ' Both sides are lowered so that matching ignores case. With trueValue "Y" and falseValue
      ' "N", input "y" gives "true" and "n" gives "false".
      mTrueValue = trueValue.ToLower
      mFalseValue = falseValue.ToLower
      mMessage = "Invalid Data"
      mAction = Validation.ValidationAction.Rejection
    End Sub
    ''' <summary>
    ''' This overload takes the action from the caller and does not set mMessage; Transform assigns
    ''' a message only on the failure paths.
    ''' </summary>
    Public Sub New(ByVal booleanColumn As String, ByVal trueValue As String, ByVal falseValue As String, ByVal action As Validation.ValidationAction)
      mBooleanColumn = booleanColumn
      mTrueValue = trueValue.ToLower
      mFalseValue = falseValue.ToLower
      mAction = action
    End Sub

    Public Overrides Sub Transform(ByVal rawValue As String, ByVal connection As System.Data.SqlClient.SqlConnection, ByVal columns As System.Collections.Hashtable, ByVal parts() As String)
      mFields = columns.Item(mBooleanColumn).Label
      Dim testValue As String
      testValue = rawValue.ToLower
      ' The true and false values are tested before the empty check. If either configured value is
      ' "", an empty input is therefore accepted rather than reported as missing.
      If testValue = mTrueValue Then
        mValid = True
        mTransformedValue = "true"
      ElseIf testValue = mFalseValue Then
        mValid = True
        mTransformedValue = "false"
      ElseIf testValue = "" Then
        mBadData = rawValue
        mTransformedValue = ""
        mMessage = "Missing required field"
        mValid = False
      Else
        mBadData = rawValue
        mTransformedValue = ""
        mMessage = "Invalid Data"
        mValid = False
      End If

    End Sub

    Public Shadows Function IsValid(ByVal columnValues As System.Data.SqlClient.SqlParameterCollection, ByVal columns As System.Collections.Hashtable, ByVal rawData As System.Collections.Hashtable, ByVal parts() As String, ByVal person As Person) As Boolean
      If Not mValid Then mFields = columns.Item(mBooleanColumn).Label
      Return mValid
    End Function
  End Class

  Public Class DateTransformer
    Inherits DataTransformer

    Protected mDateColumn As String

    Public Sub New(ByVal dateColumn As String)
      mDateColumn = dateColumn
    End Sub

    ''' <summary>
    ''' Returns a DateTime, or Nothing (DateTime.MinValue) when the text cannot be read. Eight
    ''' characters are read as MMDDYYYY, so "03151990" becomes "03/15/1990".
    ''' </summary>
    Public Shared Function ConvertDate(ByVal rawValue As String) As DateTime
      Dim parsedDate As DateTime

      If Len(rawValue) = 8 Then
        rawValue = Mid(rawValue, 1, 2) & "/" & Mid(rawValue, 3, 2) & "/" & Mid(rawValue, 5)
      End If
      If Len(rawValue) <> 10 Then
        parsedDate = Nothing
      Else
        ' A blank month becomes "07" and a blank day becomes "15", while a blank year gives no
        ' date. The separators at positions 3 and 6 are forced to "/" before CDate parses the text
        ' using the current culture's date order.
        If Mid(rawValue, 1, 2) = "  " Then Mid(rawValue, 1, 2) = "07"
        Mid(rawValue, 3, 1) = "/"
        If Mid(rawValue, 4, 2) = "  " Then Mid(rawValue, 4, 2) = "15"
        Mid(rawValue, 6, 1) = "/"

        If Mid(rawValue, 7, 4) = "    " Then
          parsedDate = Nothing
        Else
          Try
            parsedDate = CDate(rawValue)
          Catch ex As InvalidCastException
            parsedDate = Nothing
          End Try
        End If
      End If
      Return parsedDate
    End Function

    Public Overrides Sub Transform(ByVal rawValue As String, ByVal connection As System.Data.SqlClient.SqlConnection, ByVal columns As System.Collections.Hashtable, ByVal parts() As String)
      ' Defaults are set first so that any early exit below reports a rejected "Invalid date"
      ' against this column.
      mAction = Validation.ValidationAction.Rejection
      mMessage = "Invalid date"
      mBadData = rawValue
      mFields = columns.Item(mDateColumn).Label

      Dim parsedDate As DateTime
      ' Eight digits with no slash are expanded as in ConvertDate. An eight-character value
      ' starting with "/" has lost its blank month, so two spaces are put back; "/05/1990" becomes
      ' "  /05/1990".
      If Len(rawValue) = 8 And InStr(rawValue, "/") < 1 Then
        rawValue = Mid(rawValue, 1, 2) & "/" & Mid(rawValue, 3, 2) & "/" & Mid(rawValue, 5)
      End If
      If Len(rawValue) = 8 And Left(rawValue, 1) = "/" Then rawValue = "  " & rawValue

      If Len(rawValue) <> 10 Or Trim(rawValue) = "" Then
        ' A blank optional date is valid and stored as DateTime.MinValue in sortable "s" form. A
        ' blank required one fails with "Missing value".
        If Len(Trim(rawValue)) = 0 And Not mRequired Then
          TransformedValue = DateTime.MinValue.ToString("s", DateTimeFormatInfo.InvariantInfo)
          mValid = True
          Exit Sub
        ElseIf Len(Trim(rawValue)) = 0 Then
          mMessage = "Missing value"
          mValid = False
          Exit Sub
        Else
          ' Any other length is padded or cut to exactly 10 characters so that the fixed positions
          ' below can be tested.
          rawValue = Left(rawValue & "          ", 10)
        End If
      End If
      ' Filling a blank month or day switches the action to Redemption, and the messages combine;
      ' "  /  /1990" becomes "07/15/1990" with "Missing month and day".
      If Mid(rawValue, 1, 2) = "  " Then
        Mid(rawValue, 1, 2) = "07"
        mAction = Validation.ValidationAction.Redemption
        mMessage = "Missing month"
      End If
      Mid(rawValue, 3, 1) = "/"
      If Mid(rawValue, 4, 2) = "  " Then
        Mid(rawValue, 4, 2) = "15"
        mAction = Validation.ValidationAction.Redemption
        If mMessage = "Missing month" Then
          mMessage = "Missing month and day"
        Else
          mMessage = "Missing day"
        End If
      End If
      Mid(rawValue, 6, 1) = "/"
      ' Without a year no default is supplied, so the date is rejected as incomplete.
      If Mid(rawValue, 7, 4) = "    " Then
        mAction = Validation.ValidationAction.Rejection
        mMessage = "Incomplete date"
        mTransformedValue = DateTime.MinValue.ToString("s", DateTimeFormatInfo.InvariantInfo)
        mValid = False
        Exit Sub
      End If

      Try
        parsedDate = CDate(rawValue)
        TransformedValue = parsedDate.ToString("s", DateTimeFormatInfo.InvariantInfo)
        ' A filled-in date is still parsed and stored, but it is marked invalid so that the
        ' Redemption action applies to it.
        If mAction <> Validation.ValidationAction.Redemption Then
          mValid = True
        Else
          mValid = False
        End If

        ' The stored value is parsed again and compared with the current time; a future date
        ' overrides any earlier outcome with a rejection.
        If CDate(TransformedValue) > Now() Then
          mAction = Validation.ValidationAction.Rejection
          mMessage = "Date after today"
          mValid = False
        End If

      Catch ex As InvalidCastException
        mTransformedValue = DateTime.MinValue.ToString("s", DateTimeFormatInfo.InvariantInfo)
        mValid = False
      End Try
    End Sub

    Public Shadows Function IsValid(ByVal columnValues As System.Data.SqlClient.SqlParameterCollection, ByVal columns As System.Collections.Hashtable, ByVal rawData As System.Collections.Hashtable, ByVal parts() As String, ByVal person As Person) As Boolean
      Return mValid
    End Function
  End Class

End Namespace
