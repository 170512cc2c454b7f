' Row of the FixedGroup table linking a group id to one category of one stratifier. The object is
' filled from a reader row with columns in the order GroupID, StratifierID, CategoryID. It is
' written back through a command from PrepareInsertCommand, which Insert reuses for each object by
' setting its three parameters before each execution.
Imports System.Data.SqlClient

Namespace Objects
Public Class FixedGroup

    Public Sub New(ByVal reader As SqlDataReader)

        MyBase.New()

        ' Reads the reader's current row; call only after Read has returned True.
        Load(reader)

    End Sub

    Public Sub New()

        MyBase.New()

    End Sub

#Region " Public Methods "

    Public Overrides Function ToString() As String

        ' Returns the group id converted to text, so 42 becomes "42".
        Return mId

    End Function

    ' Prepare the insert command.
    Public Shared Function PrepareInsertCommand(ByVal connection As SqlConnection) As SqlCommand

        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If

        Dim command As SqlCommand = connection.CreateCommand()

        command.CommandText = "INSERT INTO FixedGroup(GroupID,StratifierID,CategoryID) VALUES(@Id,@StratifierID,@CategoryID)"
        command.CommandType = CommandType.Text
        ' Group ids are 64-bit, so @Id is BigInt while the stratifier and category ids are Int.
        command.Parameters.Add("@Id", SqlDbType.BigInt)
        command.Parameters.Add("@StratifierId", SqlDbType.Int)
        command.Parameters.Add("@CategoryId", SqlDbType.Int)

        Return command

    End Function

    ' Save the current group record to the database.
    Public Sub Insert(ByVal command As SqlCommand)

        If command Is Nothing Then
            Throw New ArgumentNullException("command")
        End If

        ' The command must come from PrepareInsertCommand so that these parameter names exist.
        command.Parameters("@Id").Value = mId
        command.Parameters("@StratifierId").Value = mStratifierId
        command.Parameters("@CategoryId").Value = mCategoryId
        command.ExecuteNonQuery()

    End Sub

    ' Load the group.
    Public Sub Load(ByVal reader As SqlDataReader)

        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If

        ' GetInt64 needs a bigint value at position 0; another type or NULL there makes it throw.
        mId = reader.GetInt64(0)
        mStratifierId = reader.GetInt32(1)
        mCategoryId = reader.GetInt32(2)

    End Sub

#End Region

#Region " Public Properties "

    Public Property Id() As Long

        Get
            Return mId
        End Get

        Set(ByVal Value As Long)
            mId = Value

        End Set

    End Property

    Public Property StratifierId() As Integer

        Get
            Return mStratifierId
        End Get

        Set(ByVal Value As Integer)
            mStratifierId = Value

        End Set

    End Property

    Public Property CategoryId() As Integer
		Get
			Return mCategoryId
		End Get

		Set(ByVal Value As Integer)
			mCategoryId = Value
		End Set

	End Property
#End Region

#Region " Private Members "
	Private mId As Long
	Private mStratifierId As Integer
    Private mCategoryId As Integer

#End Region

End Class
End Namespace
