' Maps a race category row to an object and writes it back. The reader constructor or Load reads
' column 0 as the integer id and column 1 as the description. Inserts use a command from the
' shared PrepareInsertCommand, which Insert then fills from the fields and runs. Since Insert only
' resets parameter values, one prepared command can serve many Insert calls.
Imports System.Data.SqlClient

Namespace Objects
Public Class Race
    Implements Ltas.Objects.ICategory

    Dim mId As Integer
    Dim mDescription As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal reader As SqlDataReader)
        Load(reader)
    End Sub

    Public Property Id() As Integer Implements Ltas.Objects.ICategory.Id
        Get
            Return mId
        End Get
        Set(ByVal Value As Integer)
            mId = Value
        End Set
    End Property

    Public Property Description() As String Implements Ltas.Objects.ICategory.Description
        Get
            Return mDescription
        End Get
        Set(ByVal Value As String)
            mDescription = Value
        End Set
    End Property

    Public Sub Load(ByVal reader As SqlDataReader)
        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If

        ' Columns are read by position, so the query must select the id first and the description
        ' second; a NULL description makes GetString throw.
        mId = reader.GetInt32(0)
        mDescription = reader.GetString(1)
    End Sub

    Public Shared Function PrepareInsertCommand(ByVal connection As SqlConnection) As SqlCommand
        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If

        Dim command As SqlCommand = connection.CreateCommand

        command.CommandText = "INSERT INTO RaceCategory(RaceCatId,Description) VALUES(@RaceCatId, @Description)"
        command.CommandType = CommandType.Text

        command.Parameters.Add("@RaceCatId", SqlDbType.Int)
        command.Parameters.Add("@Description", SqlDbType.VarChar, 50)

        Return command
    End Function

    Public Sub Insert(ByVal command As SqlCommand)
        If command Is Nothing Then
            Throw New ArgumentNullException("command")
        End If

        ' These parameter names must match those added in PrepareInsertCommand, or the lookup
        ' throws.
        command.Parameters("@RaceCatId").Value = mId
        command.Parameters("@Description").Value = mDescription
        command.ExecuteNonQuery()
    End Sub

    Public Overrides Function ToString() As String
        ' Lets a Race in a list display its description text.
        Return mDescription
    End Function
End Class
End Namespace
