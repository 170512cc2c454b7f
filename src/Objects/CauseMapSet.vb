' Represents one row of the CauseMapSet table and its CauseMap rows, with field validation,
' ADO.NET load, insert and update, and XML round-tripping through XmlSerializer. The scalar fields
' come from a reader positioned on a row. That reader can be supplied by the caller or opened by
' one of two lookup overloads, which run the same filtered SELECT and pass the first row to
' Load(reader). The CauseMap rows live in a private array that only LoadCauseMap fills and only
' SaveCauseMap reads, both keyed by Id, so SaveCauseMap needs LoadCauseMap to have run first on
' the same instance. Validate checks the same 50- and 80-character limits that Insert and Update
' declare for their Name and Description parameters.
Imports System.IO
Imports System.Xml.Serialization

Namespace Objects
Public Class CauseMapSet

#Region "Private Members"
   Private mId As Integer
   Private mName, mDescription As String
   Private mIsICD As Boolean
   Private mResidual As Integer
   Private mCauseMapData As String
   Private mCauses As ArrayList
   ''' <summary>
   ''' Holds the message of the first rule Validate found broken, or Nothing after a passing
   ''' Validate; it is read through BrokenRules.
   ''' </summary>
   Private mBrokenRules As String
   ''' <summary>
   ''' Filled only by LoadCauseMap and read only by SaveCauseMap; being private and not a property,
   ''' it is left out of ExportXml output.
   ''' </summary>
   Private mCauseMap() As CauseMap

   ''' <summary>
   ''' One row of the CauseMap table, linking a Code and an IcdRevision to a MinorCause for this
   ''' set.
   ''' </summary>
   Private Structure CauseMap
      Public MinorCause As Integer
      Public IcdRevision As Integer
      Public Code As String
   End Structure

#End Region


   ''' <summary>
   ''' Builds the object from the current row of an already-positioned reader; see Load(reader) for
   ''' the required column order.
   ''' </summary>
   Public Sub New(ByVal reader As SqlClient.SqlDataReader)
      If reader Is Nothing Then Throw New ArgumentNullException("reader")
      Load(reader)
   End Sub

   Public Sub New()
   End Sub

   Public Property Id() As Integer
      Get
         Return mId
      End Get
      Set(ByVal Value As Integer)
         mId = Value
      End Set
   End Property

   Public Property Name() As String
      Get
         Return mName
      End Get
      Set(ByVal Value As String)
         mName = Value
      End Set
   End Property

   Public Property Description() As String
      Get
         Return mDescription
      End Get
      Set(ByVal Value As String)
         mDescription = Value
      End Set
   End Property

   Public Property IsIcd() As Boolean
      Get
         Return mIsICD
      End Get
      Set(ByVal Value As Boolean)
         mIsICD = Value
      End Set
   End Property

   Public Property Residual() As Integer
      Get
         Return mResidual
      End Get
      Set(ByVal Value As Integer)
         mResidual = Value
      End Set
   End Property

   Public Property CauseMapData() As String
      Get
         Return mCauseMapData
      End Get
      Set(ByVal Value As String)
         mCauseMapData = Value
      End Set
   End Property

   <XmlAnyElement()> _
   Public Property Causes() As ArrayList
      Get
         Return mCauses
      End Get
      Set(ByVal Value As ArrayList)
         mCauses = Value
      End Set
   End Property

   ''' <summary>
   ''' Get-only, so XmlSerializer leaves it out of ExportXml output.
   ''' </summary>
   Public ReadOnly Property BrokenRules() As String
      Get
         Return mBrokenRules
      End Get
   End Property

   ''' <summary>
   ''' Checks the rules in a fixed order and stops at the first failure, so BrokenRules holds at
   ''' most one message. Example: a 60-character name with an empty description reports only the
   ''' name-length rule.
   ''' </summary>
   Public Function Validate(ByVal connection As SqlClient.SqlConnection) As Boolean
      ' Cleared first so that a message from an earlier failed call does not survive a passing
      ' one.
      mBrokenRules = Nothing

      ' Do name validation
      If mName Is Nothing OrElse mName.Length = 0 Then
         mBrokenRules = "Name of Cause Map Set must be specified."
         Return False
      ElseIf mName.Length > 50 Then
         mBrokenRules = "Cause Map Set name too long. Name must be 50 characters or less."
         Return False
      ElseIf mDescription Is Nothing OrElse mDescription.Length = 0 Then
         mBrokenRules = "Description of Cause Map Set must be specified."
         Return False
      ElseIf mDescription.Length > 80 Then
         mBrokenRules = "Cause Map Set description too long. Description must be 80 characters or less."
         Return False
      End If

      Return True
   End Function

   ''' <summary>
   ''' Reads columns by ordinal, so the reader must return CauseMapSetID, Name, Description, IsICD
   ''' and Residual in that order, as the SELECT statements here and in CauseMapSetCollection do.
   ''' GetString and GetInt32 throw on database NULL, so none of these columns may be NULL.
   ''' </summary>
   Public Sub Load(ByVal reader As SqlClient.SqlDataReader)
      If reader Is Nothing Then Throw New ArgumentNullException("reader")
      mId = reader.GetInt32(0)
      mName = reader.GetString(1)
      mDescription = reader.GetString(2)
      mIsICD = reader.GetBoolean(3)
      mResidual = reader.GetInt32(4)
   End Sub

   Public Sub Load(ByVal connection As SqlClient.SqlConnection, ByVal id As Integer)
      If connection Is Nothing Then Throw New ArgumentNullException("connection")

      Dim cmd As SqlClient.SqlCommand = connection.CreateCommand()
      ' Passing NULL for a parameter turns its filter off; this overload supplies the id and
      ' leaves Name NULL.
      cmd.CommandText = "SELECT CauseMapSetID, Name, Description, IsICD, Residual FROM CauseMapSet WHERE (CauseMapSetID = @ID Or @ID IS NULL) And (Name = @Name Or @Name IS NULL)"
      cmd.CommandType = CommandType.Text
      cmd.Parameters.Add("@Id", SqlDbType.Int)
      cmd.Parameters.Add("@Name", SqlDbType.VarChar, 50)
      cmd.Parameters("@Id").Value = id
      cmd.Parameters("@Name").Value = DBNull.Value
      Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader()

      ' Only the first matching row is used; when none matches, the fields keep their previous
      ' values and no error is raised.
      If (reader.Read()) Then
         Load(reader)
      End If

      reader.Close()
      reader = Nothing
      cmd = Nothing
   End Sub

   Public Sub Load(ByVal connection As SqlClient.SqlConnection, ByVal name As String)
      If connection Is Nothing Then Throw New ArgumentNullException("connection")
      If name Is Nothing Then Throw New ArgumentNullException("name")

      Dim cmd As SqlClient.SqlCommand = connection.CreateCommand()
      cmd.CommandText = "SELECT CauseMapSetID, Name, Description, IsICD, Residual FROM CauseMapSet WHERE (CauseMapSetID = @ID Or @ID IS NULL) And (Name = @Name Or @Name IS NULL)"
      cmd.CommandType = CommandType.Text
      cmd.Parameters.Add("@Id", SqlDbType.Int)
      cmd.Parameters.Add("@Name", SqlDbType.VarChar, 50)
      cmd.Parameters("@Id").Value = DBNull.Value
      cmd.Parameters("@Name").Value = name
      Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader()

      If (reader.Read()) Then
         Load(reader)
      End If

      reader.Close()
      reader = Nothing
      cmd = Nothing
   End Sub

   ''' <summary>
   ''' Writes Name, Description, Residual and IsICD; Id is neither sent nor read back, so after the
   ''' insert the object's Id keeps whatever it held before.
   ''' </summary>
   Public Sub Insert(ByVal connection As SqlClient.SqlConnection)
      If connection Is Nothing Then Throw New ArgumentNullException("connection")
      Dim cmd As SqlClient.SqlCommand = connection.CreateCommand()

      cmd.CommandText = "INSERT INTO CauseMapSet(Name,Description,Residual,IsICD) VALUES(@Name, @Description, @Residual, @IsICD)"
      cmd.CommandType = CommandType.Text
      cmd.Parameters.Add("@Name", SqlDbType.VarChar, 50)
      cmd.Parameters.Add("@Description", SqlDbType.VarChar, 80)
      cmd.Parameters.Add("@Residual", SqlDbType.Int)
      cmd.Parameters.Add("@IsICD", SqlDbType.Bit)
      cmd.Parameters("@Name").Value = mName
      cmd.Parameters("@Description").Value = mDescription
      cmd.Parameters("@Residual").Value = mResidual
      cmd.Parameters("@IsICD").Value = mIsICD
      cmd.ExecuteNonQuery()
   End Sub

   Public Sub Update(ByVal connection As SqlClient.SqlConnection)
      If connection Is Nothing Then Throw New ArgumentNullException("connection")
      Dim cmd As SqlClient.SqlCommand = connection.CreateCommand()

      ' The row is found by Name, so Name itself cannot be changed here and Id is ignored; if no
      ' row has this name, nothing is updated and no error is raised.
      cmd.CommandText = "UPDATE CauseMapSet SET Description = @Description, Residual = @Residual, IsICD = @IsICD WHERE Name = @Name"
      cmd.CommandType = CommandType.Text
      cmd.Parameters.Add("@Name", SqlDbType.VarChar, 50)
      cmd.Parameters.Add("@Description", SqlDbType.VarChar, 80)
      cmd.Parameters.Add("@Residual", SqlDbType.Int)
      cmd.Parameters.Add("@IsICD", SqlDbType.Bit)
      cmd.Parameters("@Name").Value = mName
      cmd.Parameters("@Description").Value = mDescription
      cmd.Parameters("@Residual").Value = mResidual
      cmd.Parameters("@IsICD").Value = mIsICD
      cmd.ExecuteNonQuery()
   End Sub

   ''' <summary>
   ''' Serializes the public read/write properties, with Causes written as arbitrary elements; the
   ''' returned string starts with an XML declaration.
   ''' </summary>
   Public Function ExportXml() As String
      Dim ser As XmlSerializer = New XmlSerializer(Me.GetType())
      Dim writer As StringWriter = New StringWriter()
      ser.Serialize(writer, Me)
      Return writer.ToString()
   End Function

   ''' <summary>
   ''' Returns Object, so callers must cast the result to CauseMapSet; it expects XML in the shape
   ''' ExportXml writes.
   ''' </summary>
   Public Shared Function ImportXml(ByVal reader As TextReader) As Object
      Dim ser As XmlSerializer = New XmlSerializer(GetType(CauseMapSet))
      Return ser.Deserialize(reader)
   End Function

   Public Overrides Function ToString() As String
      Return mDescription
   End Function

   ''' <summary>
   ''' Replaces the whole map with the rows stored for the current Id; with no rows the map becomes
   ''' an empty array, not Nothing. Columns are read by ordinal in the order Code, IcdRevisionID,
   ''' MinorCauseID.
   ''' </summary>
   Public Sub LoadCauseMap(ByVal connection As SqlClient.SqlConnection)
      Dim cmd As New SqlClient.SqlCommand("SELECT Code, IcdRevisionID, MinorCauseID FROM CauseMap WHERE CauseMapSetID = @CauseMapSetID", connection)

      cmd.Parameters.Add("@CauseMapSetID", SqlDbType.Int)
      cmd.Parameters("@CauseMapSetID").Value = Id

      Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
      Dim map As CauseMap
      Dim objList As New List(Of CauseMap)
      Do While (reader.Read())
         map = New CauseMap()
         map.Code = reader.GetString(0)
         map.IcdRevision = reader.GetInt32(1)
         map.MinorCause = reader.GetInt32(2)
         objList.Add(map)
      Loop

      reader.Close()
      reader = Nothing
      cmd = Nothing

      mCauseMap = objList.ToArray()
   End Sub

   ''' <summary>
   ''' Inserts one CauseMap row per map entry under the current Id, reusing one command and changing
   ''' only the per-row parameter values. It only adds rows; existing rows for the set are left in
   ''' place. mCauseMap is Nothing until LoadCauseMap runs, and the loop throws
   ''' NullReferenceException in that case.
   ''' </summary>
   Public Sub SaveCauseMap(ByVal connection As SqlClient.SqlConnection)
      Dim cmd As New SqlClient.SqlCommand("INSERT INTO CauseMap(CauseMapSetID, Code, IcdRevisionID, MinorCauseID) VALUES(@CauseMapSetID, @Code, @IcdRevisionID, @MinorCauseID)", connection)

      cmd.Parameters.Add("@CauseMapSetID", SqlDbType.Int)
      cmd.Parameters.Add("@Code", SqlDbType.VarChar, 10)
      cmd.Parameters.Add("@IcdRevisionID", SqlDbType.Int)
      cmd.Parameters.Add("@MinorCauseID", SqlDbType.Int)

      ' Set once outside the loop because every inserted row belongs to the same set.
      cmd.Parameters("@CauseMapSetID").Value = Id

      For Each map As CauseMap In mCauseMap
         cmd.Parameters("@Code").Value = map.Code
         cmd.Parameters("@IcdRevisionID").Value = map.IcdRevision
         cmd.Parameters("@MinorCauseID").Value = map.MinorCause
         cmd.ExecuteNonQuery()
      Next

      cmd = Nothing
   End Sub

End Class
End Namespace
