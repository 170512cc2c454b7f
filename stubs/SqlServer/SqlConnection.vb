' Stand-in for System.Data.SqlClient.SqlConnection and SqlTransaction: a session with one database of
' the instance (SqlInstance), held as a Mono.Data.Sqlite connection to that database's file.
' "Initial Catalog" names the database; the other keys of the connection string are not used.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    ''' <summary>
    ''' A session with one database of the instance.
    ''' </summary>
    Public Class SqlConnection

        Private ReadOnly mConnectionString As String
        Private ReadOnly mDatabase As String = "master"
        Private mFile As String
        Private mInner As SqliteConnection
        Private ReadOnly mReaders As New Collections.Generic.List(Of SqlDataReader)
        Private ReadOnly mAttached As New Collections.Generic.List(Of String)

        ''' <summary>
        ''' A closed connection to the database the string names.
        ''' </summary>
        Public Sub New(ByVal connectionString As String)
            mConnectionString = connectionString
            Dim keys As New Common.DbConnectionStringBuilder()
            keys.ConnectionString = connectionString
            Dim name As Object = Nothing
            If keys.TryGetValue("Initial Catalog", name) Then mDatabase = CStr(name)
        End Sub

        ''' <summary>
        ''' The connection string given.
        ''' </summary>
        Public ReadOnly Property ConnectionString() As String
            Get
                Return mConnectionString
            End Get
        End Property

        ''' <summary>
        ''' The name of the database.
        ''' </summary>
        Public ReadOnly Property Database() As String
            Get
                Return mDatabase
            End Get
        End Property

        ''' <summary>
        ''' Open or Closed.
        ''' </summary>
        Public ReadOnly Property State() As ConnectionState
            Get
                Return If(mInner Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        ''' <summary>
        ''' Opens the database; error 4060 when the instance has no database of that name.
        ''' </summary>
        Public Sub Open()
            mFile = SqlInstance.FileOf(mDatabase)
            If mFile Is Nothing Then Throw New SqlException(4060, "Cannot open database """ & mDatabase & """ requested by the login. The login failed.")
            mInner = SqlInstance.OpenFile(mFile)
            SqlInstance.Use(mDatabase, 1)
        End Sub

        ''' <summary>
        ''' Closes the open readers and the session; an open transaction is rolled back.
        ''' </summary>
        Public Sub Close()
            If mInner Is Nothing Then Return
            For Each reader As SqlDataReader In mReaders.ToArray()
                reader.Close()
            Next
            mInner.Close()
            mInner = Nothing
            mAttached.Clear()
            SqlInstance.Use(mDatabase, -1)
        End Sub

        ''' <summary>
        ''' A new command on this connection.
        ''' </summary>
        Public Function CreateCommand() As SqlCommand
            Return New SqlCommand(Nothing, Me)
        End Function

        ''' <summary>
        ''' Starts a transaction; the statements of this connection run in it until Commit or
        ''' Rollback.
        ''' </summary>
        Public Function BeginTransaction() As SqlTransaction
            SqlInstance.Run(Inner, "BEGIN IMMEDIATE")
            Return New SqlTransaction(Me)
        End Function

        ''' <summary>
        ''' The open SQLite connection; InvalidOperationException when closed.
        ''' </summary>
        Friend ReadOnly Property Inner() As SqliteConnection
            Get
                If mInner Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
                Return mInner
            End Get
        End Property

        ''' <summary>
        ''' The data file of the database.
        ''' </summary>
        Friend ReadOnly Property File() As String
            Get
                Return mFile
            End Get
        End Property

        ''' <summary>
        ''' Makes the tables of another database reachable as [name].table in this session.
        ''' </summary>
        Friend Sub Attach(ByVal name As String)
            If mAttached.Contains(name.ToLowerInvariant()) Then Return
            Dim file As String = SqlInstance.FileOf(name)
            If file Is Nothing Then Throw New SqlException(911, "Could not locate entry in sysdatabases for database '" & name & "'. No entry found with that name. Make sure that the name is entered correctly.")
            SqlInstance.Run(Inner, "ATTACH DATABASE '" & file.Replace("'", "''") & "' AS " & SqlInstance.Quote(name))
            mAttached.Add(name.ToLowerInvariant())
        End Sub

        ''' <summary>
        ''' Notes a reader opened (1) or closed (-1) on this connection, or a statement done (0).
        ''' Other databases are let go once no reader is open.
        ''' </summary>
        Friend Sub Track(ByVal reader As SqlDataReader, ByVal delta As Integer)
            If delta > 0 Then mReaders.Add(reader)
            If delta < 0 Then mReaders.Remove(reader)
            If mReaders.Count > 0 OrElse mInner Is Nothing Then Return
            For Each name As String In mAttached.ToArray()
                Try
                    SqlInstance.Run(mInner, "DETACH DATABASE " & SqlInstance.Quote(name))
                    mAttached.Remove(name)
                Catch ex As SqlException
                End Try
            Next
        End Sub

    End Class

    ''' <summary>
    ''' A transaction on one connection.
    ''' </summary>
    Public Class SqlTransaction

        Private ReadOnly mConnection As SqlConnection

        ''' <summary>
        ''' The transaction just begun on the connection.
        ''' </summary>
        Friend Sub New(ByVal connection As SqlConnection)
            mConnection = connection
        End Sub

        ''' <summary>
        ''' Makes the changes lasting.
        ''' </summary>
        Public Sub Commit()
            SqlInstance.Run(mConnection.Inner, "COMMIT")
        End Sub

        ''' <summary>
        ''' Undoes the changes.
        ''' </summary>
        Public Sub Rollback()
            SqlInstance.Run(mConnection.Inner, "ROLLBACK")
        End Sub

    End Class

End Namespace
