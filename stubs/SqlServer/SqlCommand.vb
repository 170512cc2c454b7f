' Stand-in for System.Data.SqlClient.SqlCommand: a statement sent to the instance. Statements on the
' instance itself are carried out by SqlInstance; the others are translated from T-SQL and run by
' SQLite on the connection's database file.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    ''' <summary>
    ''' A statement with its parameters, run on a connection.
    ''' </summary>
    Public Class SqlCommand

        Private mCommandText As String
        Private mCommandType As CommandType = CommandType.Text
        Private mCommandTimeout As Integer = 30
        Private ReadOnly mConnection As SqlConnection
        Private mTransaction As SqlTransaction
        Private ReadOnly mParameters As New SqlParameterCollection
        Private mTranslated As String
        Private mTranslation As SqlInstance.Translation

        ''' <summary>
        ''' A statement on a connection.
        ''' </summary>
        Public Sub New(ByVal cmdText As String, ByVal connection As SqlConnection)
            mCommandText = cmdText
            mConnection = connection
        End Sub

        ''' <summary>
        ''' The T-SQL statement.
        ''' </summary>
        Public Property CommandText() As String
            Get
                Return mCommandText
            End Get
            Set(ByVal value As String)
                mCommandText = value
            End Set
        End Property

        ''' <summary>
        ''' Always Text here.
        ''' </summary>
        Public Property CommandType() As CommandType
            Get
                Return mCommandType
            End Get
            Set(ByVal value As CommandType)
                mCommandType = value
            End Set
        End Property

        ''' <summary>
        ''' Seconds to wait, also for a database another connection is writing.
        ''' </summary>
        Public Property CommandTimeout() As Integer
            Get
                Return mCommandTimeout
            End Get
            Set(ByVal value As Integer)
                mCommandTimeout = value
            End Set
        End Property

        ''' <summary>
        ''' The transaction the statement runs in; the connection's transaction applies either way.
        ''' </summary>
        Public Property Transaction() As SqlTransaction
            Get
                Return mTransaction
            End Get
            Set(ByVal value As SqlTransaction)
                mTransaction = value
            End Set
        End Property

        ''' <summary>
        ''' The parameters the statement names.
        ''' </summary>
        Public ReadOnly Property Parameters() As SqlParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        ''' <summary>
        ''' Runs the statement and returns the number of rows it changed.
        ''' </summary>
        Public Function ExecuteNonQuery() As Integer
            Dim command As SqliteCommand = Prepare()
            If command Is Nothing Then Return -1
            Try
                Return command.ExecuteNonQuery()
            Catch ex As SqliteException
                Throw New SqlException(ex)
            Finally
                command.Dispose()
                mConnection.Track(Nothing, 0)
            End Try
        End Function

        ''' <summary>
        ''' Runs the statement and returns a reader over its rows.
        ''' </summary>
        Public Function ExecuteReader() As SqlDataReader
            Dim command As SqliteCommand = Prepare()
            Dim types As String() = Nothing
            If command Is Nothing Then command = New SqliteCommand("SELECT NULL WHERE 0", mConnection.Inner)
            Try
                If mTranslated = mCommandText AndAlso mTranslation.TypesSql IsNot Nothing Then
                    ' The rolled-up columns of WITH CUBE are expressions to SQLite; their declared
                    ' types are read from the plain grouping.
                    Using plain As SqliteCommand = Bind(mTranslation.TypesSql)
                        Using schema As SqliteDataReader = plain.ExecuteReader(CommandBehavior.SchemaOnly)
                            ReDim types(schema.FieldCount - 1)
                            For i As Integer = 0 To types.Length - 1
                                types(i) = schema.GetDataTypeName(i)
                            Next
                        End Using
                    End Using
                End If
                Return New SqlDataReader(command.ExecuteReader(), command, mConnection, types)
            Catch ex As SqliteException
                command.Dispose()
                mConnection.Track(Nothing, 0)
                Throw New SqlException(ex)
            End Try
        End Function

        ''' <summary>
        ''' Carries out a statement on the instance and returns Nothing, or returns the SQLite command
        ''' of the translated statement with its parameters bound and other databases attached.
        ''' </summary>
        Private Function Prepare() As SqliteCommand
            If mConnection Is Nothing OrElse mConnection.State <> ConnectionState.Open Then Throw New InvalidOperationException("The command requires an open connection.")
            If mTranslated Is Nothing OrElse mTranslated <> mCommandText Then
                If SqlInstance.Execute(mConnection, mCommandText, mParameters) Then Return Nothing
                mTranslation = SqlInstance.Translate(mCommandText, mConnection.Database)
                mTranslated = mCommandText
            End If
            For Each name As String In mTranslation.Databases
                mConnection.Attach(name)
            Next
            If mTranslation.Sql.IndexOf("sysfiles", StringComparison.OrdinalIgnoreCase) >= 0 Then SqlInstance.SysFiles(mConnection)
            Return Bind(mTranslation.Sql)
        End Function

        ''' <summary>
        ''' A SQLite command of the translated text with the parameters it names; error 137 for a
        ''' name the command does not hold.
        ''' </summary>
        Private Function Bind(ByVal sql As String) As SqliteCommand
            Dim command As New SqliteCommand(sql, mConnection.Inner)
            command.CommandTimeout = mCommandTimeout
            For Each name As String In mTranslation.Parameters
                Dim parameter As SqlParameter = mParameters.Find(name)
                If parameter Is Nothing Then Throw New SqlException(137, "Must declare the scalar variable """ & name & """.")
                command.Parameters.Add(New SqliteParameter(name, parameter.Bound(mCommandText)))
            Next
            Return command
        End Function

    End Class

End Namespace
