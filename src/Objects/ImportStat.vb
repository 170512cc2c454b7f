' Holds the counts for one import group, identified by input file, gender, race and vital status,
' and writes them as a row of the ImportStats table. PrepareInsertCommand builds one parameterised
' INSERT on a connection. Insert then fills those parameters from a single instance and executes
' it, so one command can be reused across many instances. Strings start empty and integers at
' zero, so an unset field is stored as an empty string or 0.
Imports System.Data.SqlClient

Namespace Objects
    Public Class ImportStat
        ''' <summary>
        ''' Empty-string defaults mean a parameter never receives Nothing unless a setter assigns
        ''' it.
        ''' </summary>
        Private mInFile As String = ""
        Private mGender As String = ""
        Private mRace As String = ""
        Private mVitalStatus As String = ""
        ''' <summary>
        ''' No relation among Total, Eliminated and Available is enforced here; callers set each
        ''' value independently.
        ''' </summary>
        Private mTotal As Integer
        Private mEliminated As Integer
        Private mAvailable As Integer


        Public Property InFile() As String
            Get
                Return mInFile
            End Get
            Set(ByVal Value As String)
                mInFile = Value
            End Set
        End Property

        Public Property Gender() As String
            Get
                Return mGender
            End Get
            Set(ByVal Value As String)
                mGender = Value
            End Set
        End Property

        Public Property Race() As String
            Get
                Return mRace
            End Get
            Set(ByVal Value As String)
                mRace = Value
            End Set
        End Property

        Public Property VitalStatus() As String
            Get
                Return mVitalStatus
            End Get
            Set(ByVal Value As String)
                mVitalStatus = Value
            End Set
        End Property

        Public Property Eliminated() As Integer
            Get
                Return mEliminated
            End Get
            Set(ByVal Value As Integer)
                mEliminated = Value
            End Set
        End Property

        Public Property Total() As Integer
            Get
                Return mTotal
            End Get
            Set(ByVal Value As Integer)
                mTotal = Value
            End Set
        End Property

        Public Property Available() As Integer
            Get
                Return mAvailable
            End Get
            Set(ByVal Value As Integer)
                mAvailable = Value
            End Set
        End Property


        ''' <summary>
        ''' The command is bound to the given connection. Because the VarChar parameters have fixed
        ''' sizes, longer strings are cut on send: a 20-character InFile reaches the server as its
        ''' first 15 characters.
        ''' </summary>
        Public Shared Function PrepareInsertCommand(ByVal connection As SqlConnection) As SqlCommand
            Dim command As SqlCommand
            command = connection.CreateCommand()
            command.CommandText = "INSERT INTO ImportStats(InFile,Gender,Race,VitalStatus,Total,Available, Eliminated) VALUES(@InFile,@Gender,@Race,@VitalStatus,@Total,@Available,@Eliminated)"
            command.CommandType = System.Data.CommandType.Text
            command.Parameters.Add("@InFile", SqlDbType.VarChar, 15)
            command.Parameters.Add("@Gender", SqlDbType.VarChar, 10)
            command.Parameters.Add("@Race", SqlDbType.VarChar, 20)
            command.Parameters.Add("@VitalStatus", SqlDbType.VarChar, 10)
            command.Parameters.Add("@Total", SqlDbType.Int)
            command.Parameters.Add("@Available", SqlDbType.Int)
            command.Parameters.Add("@Eliminated", SqlDbType.Int)
            Return command
        End Function

        ''' <summary>
        ''' Expects a command from PrepareInsertCommand, since parameters are looked up by name, and
        ''' its connection must already be open for ExecuteNonQuery to succeed.
        ''' </summary>
        Public Sub Insert(ByVal command As SqlCommand)
            command.Parameters("@InFile").Value = mInFile
            command.Parameters("@Gender").Value = mGender
            command.Parameters("@Race").Value = mRace
            command.Parameters("@VitalStatus").Value = mVitalStatus
            command.Parameters("@Total").Value = mTotal
            command.Parameters("@Available").Value = mAvailable
            command.Parameters("@Eliminated").Value = mEliminated
            command.ExecuteNonQuery()
        End Sub

    End Class

End Namespace
