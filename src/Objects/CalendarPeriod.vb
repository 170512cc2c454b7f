#Region "references"
Imports System.Data.SqlClient
#End Region

Namespace Objects

    ''' <summary>Represents a calendar period in the LTAS database.</summary>
    Public Class CalendarPeriod
        Implements ICategory

#Region "private attributes"

        ''' <summary>
        ''' Holds a calendar period row. Field order matches the column order that Load(reader)
        ''' expects.
        ''' </summary>
        Private mId As Integer
        Private mDescription As String
        Private mBeginDate As Date
        Private mEndDate As Date

#End Region

#Region "constructors"

        ''' <summary>Creates a new, empty instance of the CalendarPeriod class.</summary>
        Public Sub New()

        End Sub

        ''' <summary>Creates a new instance of the CalendarPeriod class for a CalendarPeriod from an existing LTAS database.</summary>
        ''' <param name="reader">SqlDataReader containing the current record.</param>
        Public Sub New(ByVal reader As SqlDataReader)

            Load(reader)

        End Sub

#End Region

#Region "public methods"

        ''' <summary>Gets or sets the database ID for this CalendarPeriod.</summary>
        ''' <value>Database ID for this CalendarPeriod.</value>
        ''' <returns>Database ID for this CalendarPeriod.</returns>
        Public Property Id() As Integer Implements ICategory.Id
            Get
                Return mId
            End Get
            Set(ByVal Value As Integer)
                mId = Value
            End Set
        End Property

        ''' <summary>Gets or sets the description for this CalendarPeriod.</summary>
        ''' <value>Description for this CalendarPeriod.</value>
        ''' <returns>Description for this CalendarPeriod.</returns>
        Public Property Description() As String Implements ICategory.Description
            Get
                Return mDescription
            End Get
            Set(ByVal Value As String)
                mDescription = Value
            End Set
        End Property

        ''' <summary>Gets or sets the Begin Date for this CalendarPeriod.</summary>
        ''' <value>Begin Date for this CalendarPeriod.</value>
        ''' <returns>Begin Date for this CalendarPeriod.</returns>
        Public Property BeginDate() As Date
            Get
                Return mBeginDate
            End Get
            Set(ByVal Value As Date)
                mBeginDate = Value
            End Set
        End Property

        ''' <summary>Gets or sets the End Date for this CalendarPeriod.</summary>
        ''' <value>End Date for this CalendarPeriod.</value>
        ''' <returns>End Date for this CalendarPeriod.</returns>
        Public Property EndDate() As Date
            Get
                Return mEndDate
            End Get
            Set(ByVal Value As Date)
                mEndDate = Value
            End Set
        End Property

        ''' <summary>Loads the current row for this instance from the reader.</summary>
        ''' <param name="reader">SqlDataReader containing the current record.</param>
        Public Overloads Sub Load(ByVal reader As SqlDataReader)

            If (reader Is Nothing) Then
                Throw (New ArgumentNullException("reader"))
            End If

            ' Column order must be CalPdID, Description, BeginDate, EndDate. GetString and
            ' GetDateTime throw on a NULL column, so these columns must not be NULL.
            mId = reader.GetInt32(0)
            mDescription = reader.GetString(1)
            mBeginDate = reader.GetDateTime(2)
            mEndDate = reader.GetDateTime(3)
        End Sub

        ''' <summary>
        ''' Loads the earliest period by BeginDate. If the table is empty, the properties are left
        ''' as they were. The connection must already be open.
        ''' </summary>
        Public Sub LoadFirst(ByVal connection As SqlConnection)

            Dim command As SqlCommand
            Dim Reader As SqlDataReader

            'throw error if connection is null
            If (connection Is Nothing) Then
                Throw (New ArgumentNullException("connection"))
            End If


            'create command
            command = connection.CreateCommand()
            command.CommandText = "SELECT CalPdID, Description, BeginDate, EndDate FROM CalendarPeriod ORDER BY BeginDate"
            command.CommandType = CommandType.Text

            'get reader object which holds results of query
            Reader = command.ExecuteReader()

            'load first 
            If (Reader.Read()) Then
                ' Only the first row is read; the rest of the result is discarded when the reader
                ' closes.
                Load(Reader)
            End If

            Reader.Close()
            Reader = Nothing
            command = Nothing
        End Sub

        ''' <summary>Loads the row in the database with the given ID.</summary>
        ''' <param name="connection">Connections to the database.</param>
        ''' <param name="id">CalendarPeriod id to load.</param>
        ''' <remarks>If no existing CalendarPeriod with that ID exists, the current properties are left untouched.</remarks>
        Public Overloads Sub Load(ByVal connection As SqlConnection, ByVal id As Integer)

            Dim command As SqlCommand
            Dim reader As SqlDataReader

            If (connection Is Nothing) Then
                Throw (New ArgumentNullException("connection"))
            End If

            ' The id goes in as a parameter rather than being joined into the SQL text.
            command = New SqlCommand("SELECT CalPdId, Description, BeginDate, EndDate from CalendarPeriod where CalPdId = @Id", connection)
            command.Parameters.Add("@Id", SqlDbType.Int)
            command.Parameters("@Id").Value = id

            reader = command.ExecuteReader
            ' No matching row leaves the current values unchanged, so callers cannot tell a miss
            ' from a hit by the properties alone.
            If reader.Read Then
                Load(reader)
            End If

            reader.Close()
            reader = Nothing
            command = Nothing

        End Sub

        ''' <summary>Prepares a command for inserting new CalendarPeriod records into the database.</summary>
        ''' <param name="connection">Connection to the database.</param>
        ''' <returns>Insert command with defined parameters.</returns>
        Public Shared Function PrepareInsertCommand(ByVal connection As SqlConnection) As SqlCommand

            ' The command is built once and reused for many inserts. Insert fills only the values,
            ' so the parameter names here must match the ones Insert sets.
            Dim command As SqlCommand

            If (connection Is Nothing) Then
                Throw (New ArgumentNullException("connection"))
            End If

            command = connection.CreateCommand
            command.CommandText = "INSERT INTO CalendarPeriod(CalPdId,Description,BeginDate,EndDate) " _
                & "VALUES(@CalPdId,@Description,@BeginDate,@EndDate)"

            command.CommandType = CommandType.Text
            command.Parameters.Add("@CalPdId", SqlDbType.Int)
            ' Description is sized to 50 characters for the CalendarPeriod column.
            command.Parameters.Add("@Description", SqlDbType.VarChar, 50)
            command.Parameters.Add("@BeginDate", SqlDbType.DateTime)
            command.Parameters.Add("@EndDate", SqlDbType.DateTime)

            Return command

        End Function

        ''' <summary>Inserts the CalendarPeriod record represented by this instance into the database.</summary>
        ''' <param name="command">Command to use for the insert, as returned by the PrepareInsertCommand method.</param>
        Public Sub Insert(ByVal command As SqlCommand)

            ' The command must come from PrepareInsertCommand. Insert looks up parameters by name
            ' and would fail on a command that lacks them.
            If (command Is Nothing) Then
                Throw (New ArgumentNullException("command"))
            End If

            ' The id is supplied by this object, not generated by the database, so duplicate ids
            ' depend on the caller to prevent.
            command.Parameters("@CalPdId").Value = mId
            command.Parameters("@Description").Value = mDescription
            command.Parameters("@BeginDate").Value = mBeginDate
            command.Parameters("@EndDate").Value = mEndDate

            command.ExecuteNonQuery()

        End Sub


#End Region

#Region "overriden methods"

        ''' <summary>Returns the description for this CalendarPeriod.</summary>
        ''' <returns>Description for this CalendarPeriod.</returns>
        Public Overrides Function ToString() As String

            Return mDescription

        End Function

#End Region

    End Class

End Namespace
