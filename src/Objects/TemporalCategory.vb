' Models one category of a temporal stratifier, keyed by stratifier Id and category Id, with a
' label and a value that may be a number, a date or text. Insert writes the value into whichever
' of three nullable columns matches its runtime type, and Load reads back the first non-null one,
' so the type survives a round trip through the TemporalCategory table. Category and
' TransitionDate are left out of XML serialization.
Option Explicit On

Namespace Objects
Public Class TemporalCategory
  Implements ICategory

  ''' <summary>
  ''' The reader must be on a row in the column order Load expects.
  ''' </summary>
  Public Sub New(ByVal reader As SqlClient.SqlDataReader)
    If reader Is Nothing Then
      Throw (New ArgumentNullException("reader"))
    End If
    Load(reader)
  End Sub

  ''' <summary>
  ''' Empty strings give a new category a text value, which Insert would write to CategoryText.
  ''' </summary>
  Public Sub New()
    mDescription = ""
    mCategory = ""
  End Sub

  <Xml.Serialization.XmlElement(ElementName:="ID")> Public Property Id() As Integer Implements ICategory.Id
    Get
      Return mId
    End Get
    Set(ByVal Value As Integer)
      mId = Value
    End Set
  End Property
  Private mId As Integer

  <Xml.Serialization.XmlElement(ElementName:="StratifierID")> Public Property StratifierId() As Integer
    Get
      Return mStratifierId
    End Get
    Set(ByVal Value As Integer)
      mStratifierId = Value
    End Set
  End Property
  Private mStratifierId As Integer

  Public Property Description() As String Implements ICategory.Description
    Get
      Return mDescription
    End Get
    Set(ByVal Value As String)
      mDescription = Value
    End Set
  End Property
  Private mDescription As String

  ''' <summary>
  ''' Holds a Double, a Date or a String; the runtime type of this value, not a separate flag, picks
  ''' the storage column.
  ''' </summary>
  <Xml.Serialization.XmlIgnore()> Public Property Category() As Object
    Get
      Return mCategory
    End Get
    Set(ByVal Value As Object)
      mCategory = Value
    End Set
  End Property
  Private mCategory As Object

  <Xml.Serialization.XmlIgnore()> Public Property TransitionDate() As Date
    Get
      Return mTransitionDate
    End Get
    Set(ByVal Value As Date)
      mTransitionDate = Value
    End Set
  End Property
  Private mTransitionDate As Date

  Public Overrides Function ToString() As String
    Return mDescription
  End Function

  Public Shared Function PrepareInsertCommand(ByVal connection As SqlClient.SqlConnection) As SqlClient.SqlCommand
    If connection Is Nothing Then
      Throw New ArgumentNullException("connection")
    End If
    Dim command As SqlClient.SqlCommand
    command = connection.CreateCommand()
    ' The parameter sizes cap Description at 30 characters and CategoryText at 15.
    command.CommandText = "INSERT INTO TemporalCategory(StratifierID,CategoryID,Label,CategoryWeight,CategoryDate,CategoryText) VALUES(@StratifierId,@Id,@Description,@CategoryWeight,@CategoryDate,@CategoryText)"
    command.CommandType = CommandType.Text
    command.Parameters.Add("@StratifierId", SqlDbType.Int)
    command.Parameters.Add("@Id", SqlDbType.Int)
    command.Parameters.Add("@Description", SqlDbType.VarChar, 30)
    command.Parameters.Add("@CategoryWeight", SqlDbType.Float)
    command.Parameters.Add("@CategoryDate", SqlDbType.DateTime)
    command.Parameters.Add("@CategoryText", SqlDbType.VarChar, 15)
    Return command
  End Function

  Public Sub Insert(ByVal command As SqlClient.SqlCommand)
    If command Is Nothing Then
      Throw New ArgumentNullException("command")
    End If
    command.Parameters("@StratifierId").Value = mStratifierId
    command.Parameters("@Id").Value = mId
    command.Parameters("@Description").Value = mDescription
    ' Exactly one value column gets the category and the other two get DBNull. A Category of 2.5
    ' stores 2.5 in CategoryWeight with a null date and text; a Date goes to CategoryDate; any
    ' other type, such as a String, goes to CategoryText.
    If mCategory.GetType Is GetType(Double) Then
      command.Parameters("@CategoryWeight").Value = mCategory
      command.Parameters("@CategoryDate").Value = DBNull.Value
      command.Parameters("@CategoryText").Value = DBNull.Value
    ElseIf mCategory.GetType Is GetType(DateTime) Then
      command.Parameters("@CategoryWeight").Value = DBNull.Value
      command.Parameters("@CategoryDate").Value = mCategory
      command.Parameters("@CategoryText").Value = DBNull.Value
    Else
      command.Parameters("@CategoryWeight").Value = DBNull.Value
      command.Parameters("@CategoryDate").Value = DBNull.Value
      command.Parameters("@CategoryText").Value = mCategory
      End If
    command.ExecuteNonQuery()
  End Sub

  Public Sub Load(ByVal reader As SqlClient.SqlDataReader)
    If reader Is Nothing Then
      Throw New ArgumentNullException("reader")
    End If
    ' Columns 0 to 5 must be StratifierID, CategoryID, Label, CategoryWeight, CategoryDate and
    ' CategoryText, the order the collection's queries select.
    mStratifierId = reader.GetInt32(0)
    mId = reader.GetInt32(1)
    mDescription = reader.GetString(2)
    ' Checked in the same order Insert uses: weight, then date, then text. If all three are null,
    ' Category keeps its old value, which is Nothing for a category built from a reader.
    If reader.IsDBNull(3) = False Then
      mCategory = reader.GetDouble(3)
    ElseIf reader.IsDBNull(4) = False Then
      mCategory = reader.GetDateTime(4)
    ElseIf reader.IsDBNull(5) = False Then
      mCategory = reader.GetString(5)
    End If
  End Sub

End Class
End Namespace
