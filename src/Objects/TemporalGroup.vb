Option Explicit On

Namespace Objects
''' <summary>
''' One TemporalGroup row: the category that a group Id takes for one stratifier.
''' </summary>
Public Class TemporalGroup

  ''' <summary>
  ''' Fills the new row from the reader's current record through Load, so the reader must already be
  ''' positioned on a row with GroupID, StratifierID and CategoryID in columns 0 to 2.
  ''' </summary>
  Public Sub New(ByVal reader As SqlClient.SqlDataReader)
    If reader Is Nothing Then
      Throw New ArgumentNullException("reader")
    End If
    Load(reader)
  End Sub

  ''' <summary>
  ''' Leaves Id, StratifierId and CategoryId at zero until they are set.
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Long, to match the BigInt parameter used for GroupID on insert.
  ''' </summary>
  Public Property Id() As Long
    Get
      Return mId
    End Get
    Set(ByVal Value As Long)
      mId = Value
    End Set
  End Property
  Private mId As Long

  Public Property StratifierId() As Integer
    Get
      Return mStratifierId
    End Get
    Set(ByVal Value As Integer)
      mStratifierId = Value
    End Set
  End Property
  Private mStratifierId As Integer

  Public Property CategoryId() As Integer
    Get
      Return mCategoryId
    End Get
    Set(ByVal Value As Integer)
      mCategoryId = Value
    End Set
  End Property
  Private mCategoryId As Integer

  Public Overrides Function ToString() As String
    ' Shows only the group Id, so rows of one group under different stratifiers print alike.
    Return CStr(mId)
  End Function

  ''' <summary>
  ''' Declares typed parameters without values so one command can be prepared once and reused;
  ''' Insert fills the values on each call, and nothing here disposes the command.
  ''' </summary>
  Public Shared Function PrepareInsertCommand(ByVal connection As SqlClient.SqlConnection) As SqlClient.SqlCommand
    If connection Is Nothing Then
      Throw New ArgumentNullException("connection")
    End If
    Dim command As SqlClient.SqlCommand
    command = connection.CreateCommand()
    ' Insert looks these parameter names up by string, so renaming one here breaks Insert.
    command.CommandText = "INSERT INTO TemporalGroup(GroupID,StratifierID,CategoryID) VALUES(@Id,@StratifierId,@CategoryId)"
    command.CommandType = CommandType.Text
    command.Parameters.Add("@Id", SqlDbType.BigInt)
    command.Parameters.Add("@StratifierId", SqlDbType.Int)
    command.Parameters.Add("@CategoryId", SqlDbType.Int)
    Return command
  End Function

  Public Sub Insert(ByVal command As SqlClient.SqlCommand)
    If command Is Nothing Then
      Throw New ArgumentNullException("command")
    End If
    command.Parameters("@Id").Value = mId
    command.Parameters("@StratifierId").Value = mStratifierId
    command.Parameters("@CategoryId").Value = mCategoryId
    ' Needs an open connection; Id 7, StratifierId 2, CategoryId 5 writes one row (7, 2, 5).
    command.ExecuteNonQuery()
  End Sub

  Public Sub Load(ByVal reader As SqlClient.SqlDataReader)
    If reader Is Nothing Then
      Throw New ArgumentNullException("reader")
    End If
    ' Columns are read in the order GroupID, StratifierID, CategoryID.
    mId = reader.GetInt64(0)
    ' GetInt32 does not convert, so a NULL or non-int value in column 1 or 2 throws.
    mStratifierId = reader.GetInt32(1)
    mCategoryId = reader.GetInt32(2)
  End Sub

End Class

End Namespace
