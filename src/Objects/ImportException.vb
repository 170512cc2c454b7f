' Holds one import exception record with ten fields that match the Exceptions table columns, and
' moves it between that table and XML. PrepareInsertCommand builds one parameterised INSERT for a
' connection, and Insert fills its parameters from a single object and runs it, so many records
' can share one command. Load fills an object from a reader row by column position. ExportXml
' serializes the public properties with XmlSerializer, which is the form ImportExceptionList
' writes out.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Serialization

Namespace Objects

Public Class ImportException
	'***************** internal data *****************
	Private mPerson As String
	Private mInFile As String
	Private mGender As String
	Private mRace As String
	Private mVitalStatus As String
	Private mMessage As String
	Private mFields As String
	Private mLine As Integer
	Private mBadData As String
	Private mAction As String

	'***************** construction *****************
	Public Sub New()
		mPerson = ""
		mInFile = ""
		mGender = ""
		mRace = ""
		mVitalStatus = ""
		mMessage = ""
		mFields = ""
		mBadData = ""
		mAction = ""
	End Sub
	''' <summary>
	''' The reader must already be on a row, moved there by Read; Load lists the column order it
	''' expects.
	''' </summary>
	Public Sub New(ByVal reader As SqlDataReader)
		If reader Is Nothing Then Throw New System.ArgumentNullException("reader")

		Load(reader)
	End Sub

	'***************** public properties *****************
	Property Person() As String
		Get
			Person = mPerson
		End Get
		Set(ByVal Value As String)
			mPerson = Value
		End Set
	End Property
	Property InFile() As String
		Get
			InFile = mInFile
		End Get
		Set(ByVal Value As String)
			mInFile = Value
		End Set
	End Property
	Property Gender() As String
		Get
			Gender = mGender
		End Get
		Set(ByVal Value As String)
			mGender = Value
		End Set
	End Property
	Property Race() As String
		Get
			Race = mRace
		End Get
		Set(ByVal Value As String)
			mRace = Value
		End Set
	End Property
	Property VitalStatus() As String
		Get
			VitalStatus = mVitalStatus
		End Get
		Set(ByVal Value As String)
			mVitalStatus = Value
		End Set
	End Property
	Property Message() As String
		Get
			Message = mMessage
		End Get
		Set(ByVal Value As String)
			mMessage = Value
		End Set
	End Property
	Property Action() As String
		Get
			Action = mAction
		End Get
		Set(ByVal Value As String)
			mAction = Value
		End Set
	End Property
	Property Fields() As String
		Get
			Fields = mFields
		End Get
		Set(ByVal Value As String)
			mFields = Value
		End Set
	End Property
	Property BadData() As String
		Get
			BadData = mBadData
		End Get
		Set(ByVal Value As String)
			mBadData = Value
		End Set
	End Property
	Property Line() As Integer
		Get
			Line = mLine
		End Get
		Set(ByVal Value As Integer)
			mLine = Value
		End Set
	End Property

	'***************** public methods *****************
	Public Function ExportXml() As String
		' The result is a complete document that begins with an XML declaration, and
		' ImportExceptionList.ExportXml strips that declaration before nesting the record.
		Dim serializer As New XmlSerializer(Me.GetType)
		Dim writer As New StringWriter
		serializer.Serialize(writer, Me)
		ExportXml = writer.ToString
	End Function
	''' <summary>
	''' The caller owns the returned command, which has no values yet; Insert sets every parameter
	''' before each run.
	''' </summary>
	Public Shared Function PrepareInsertCommand(ByVal connection As SqlConnection) As SqlCommand
		If connection Is Nothing Then Throw New System.ArgumentNullException("connection")

		Dim command As SqlCommand

		command = connection.CreateCommand
		command.CommandText = "INSERT INTO [Exceptions] " _
			+ "(PersonID,InFile,Gender,Race,VitalStatus,Message,Fields,Line,BadData,Action) " _
			+ "VALUES(@PersonID,@InFile,@Gender,@Race,@VitalStatus,@Message,@Fields,@Line,@BadData,@Action)"
		command.CommandType = CommandType.Text

		' The sizes set here limit what each column receives, and these names must match the ones
		' Insert looks up.
		command.Parameters.Add("@PersonId", SqlDbType.VarChar, 15)
		command.Parameters.Add("@InFile", SqlDbType.VarChar, 16)
		command.Parameters.Add("@Gender", SqlDbType.VarChar, 15)
		command.Parameters.Add("@Race", SqlDbType.VarChar, 15)
		command.Parameters.Add("@VitalStatus", SqlDbType.VarChar, 15)
		command.Parameters.Add("@Message", SqlDbType.VarChar, 40)
		command.Parameters.Add("@Fields", SqlDbType.VarChar, 80)
		command.Parameters.Add("@Line", SqlDbType.Int)
		command.Parameters.Add("@BadData", SqlDbType.VarChar, 30)
		command.Parameters.Add("@Action", SqlDbType.VarChar, 20)

		PrepareInsertCommand = command
	End Function

	Public Sub Insert(ByVal command As SqlCommand)
		If command Is Nothing Then Throw New System.ArgumentNullException("command")

		command.Parameters("@PersonId").Value = mPerson
		command.Parameters("@InFile").Value = mInFile
		command.Parameters("@Gender").Value = mGender
		command.Parameters("@Race").Value = mRace
		command.Parameters("@VitalStatus").Value = mVitalStatus
		command.Parameters("@Message").Value = mMessage
		command.Parameters("@Fields").Value = mFields
		command.Parameters("@Line").Value = mLine
		command.Parameters("@BadData").Value = mBadData
		command.Parameters("@Action").Value = mAction
		' Each call inserts one row through the command's own connection.
		command.ExecuteNonQuery()
	End Sub
	Public Sub Load(ByVal reader As SqlDataReader)
		If reader Is Nothing Then Throw New System.ArgumentNullException("reader")

		' Columns are read by position 0 to 9, so the query must select PersonID, InFile, Gender,
		' Race, VitalStatus, Message, Fields, Line, BadData and Action in that order; a NULL in
		' any of them makes GetString or GetInt32 throw.
		mPerson = reader.GetString(0)
		mInFile = reader.GetString(1)
		mGender = reader.GetString(2)
		mRace = reader.GetString(3)
		mVitalStatus = reader.GetString(4)
		mMessage = reader.GetString(5)
		mFields = reader.GetString(6)
		mLine = reader.GetInt32(7)
		mBadData = reader.GetString(8)
		mAction = reader.GetString(9)
	End Sub

End Class

End Namespace
