' Holds one major cause of a cause map set, as built by Cause.ToMajor, and writes it as a new
' CauseMajor row. Each Insert call creates and runs its own parameterized command on the given
' connection, so nothing is shared between calls. ParentMajor = -1 stands for "no parent" and is
' stored as NULL.
Imports System.Data.SqlClient
Namespace Objects
    <Serializable()>
    Public Class CauseMajor

        Private mCauseMapSetId As Integer
        Private mMajor As Decimal
        Private mDescription As String
        Private mLabel As String
        ''' <summary>
        ''' -1 means no parent; Insert converts it to a database NULL.
        ''' </summary>
        Private mParentMajor As Decimal
        Private mLevel As Integer

        Public Sub New()

        End Sub

        Public Property CauseMapSetId() As Integer
            Get
                Return mCauseMapSetId
            End Get
            Set(ByVal value As Integer)
                mCauseMapSetId = value
            End Set
        End Property

        Public Property Major() As Decimal
            Get
                Return mMajor
            End Get
            Set(ByVal value As Decimal)
                mMajor = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return mDescription
            End Get
            Set(ByVal value As String)
                mDescription = value
            End Set
        End Property

        Public Property Level() As Integer
            Get
                Return mLevel
            End Get
            Set(ByVal value As Integer)
                mLevel = value
            End Set
        End Property

        Public Property ParentMajor() As Decimal
            Get
                Return mParentMajor
            End Get
            Set(ByVal value As Decimal)
                mParentMajor = value
            End Set

        End Property
        Public Property Label() As String
            Get
                Return mLabel
            End Get
            Set(ByVal value As String)
                mLabel = value
            End Set
        End Property

        ''' <summary>
        ''' The connection must be open and not Nothing, since CreateCommand is called on it
        ''' directly.
        ''' </summary>
        Public Sub Insert(ByVal connection As SqlConnection)
            Dim command As SqlCommand
            Dim parameter As SqlParameter

            command = connection.CreateCommand()
            command.CommandText = "INSERT INTO CauseMajor(CauseMapSetId, MajorCauseId, Description,Label, Parent, NestLevel) VALUES(@CauseMapSetId, @Major, @Description, @Label, @ParentMajor, @Level)"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@CauseMapSetId", SqlDbType.Int)
            parameter = command.Parameters.Add("@Major", SqlDbType.Decimal)
            ' Precision 6 with scale 1 allows values up to 99999.9 with one digit after the point.
            parameter.Scale = 1
            parameter.Precision = 6

            ' Parameter sizes cap Description at 80 and Label at 50 characters; longer strings are
            ' cut to fit when the command is sent.
            command.Parameters.Add("@Description", SqlDbType.VarChar, 80)
            command.Parameters.Add("@Label", SqlDbType.VarChar, 50)

            parameter = command.Parameters.Add("@ParentMajor", SqlDbType.Decimal)

            parameter.Scale = 1
            parameter.Precision = 6

            command.Parameters.Add("@Level", SqlDbType.Int)

            command.Parameters("@CauseMapSetId").Value = mCauseMapSetId
            command.Parameters("@Major").Value = mMajor
            command.Parameters("@Description").Value = mDescription
            command.Parameters("@Label").Value = mLabel
            ' -1 is the value Cause.Load stores for a NULL Parent column, so it is turned back
            ' into NULL here.
            If mParentMajor = -1 Then
                command.Parameters("@ParentMajor").Value = DBNull.Value
            Else
                command.Parameters("@ParentMajor").Value = mParentMajor
            End If
            command.Parameters("@Level").Value = mLevel

            command.ExecuteNonQuery()

        End Sub

        Public Overrides Function ToString() As String
            Return mDescription
        End Function

    End Class

End Namespace
