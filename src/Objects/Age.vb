' Represents one row of the AgeCategory table: an id, a description and the number of years after
' birth at which the category starts. An instance is filled from a reader whose first three
' columns are the id, description and entry point, or by LoadFirst, which picks the category with
' the smallest entry point. Inserting takes two steps: PrepareInsertCommand builds one
' parameterized command, and Insert binds this object's fields to it and runs it. Because of this
' split, one command can be reused for many categories.
Namespace Objects

Public Class Age
    Implements ICategory

    Public Sub New(ByVal reader As SqlClient.SqlDataReader)

        Load(reader)

    End Sub

    Public Sub New()

    End Sub

    Private mId As Integer
    Private mDescription As String
    ''' <summary>
    ''' AgeCollection.Lookup adds this many years to a birth date to find when the category begins.
    ''' </summary>
    Private mEntryPointYears As Integer

    Public Property Id() As Integer Implements ICategory.Id

        Get
            Return mId
        End Get
        Set(ByVal Value As Integer)
            mId = Value
        End Set

    End Property

    Public Property Description() As String Implements ICategory.Description

        Get
            Return mDescription
        End Get
        Set(ByVal Value As String)
            mDescription = Value
        End Set

    End Property

    Public Property EntryPointYears() As Integer
        Get
            Return mEntryPointYears
        End Get
        Set(ByVal Value As Integer)
            mEntryPointYears = Value
        End Set
    End Property

    ''' <summary>
    ''' Columns are read by position, so the query must select AgeCatID, Description and
    ''' EntryPointYears in that order; a NULL in any of them makes the typed getter throw.
    ''' </summary>
    Public Sub Load(ByVal reader As SqlClient.SqlDataReader)

        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If

        mId = reader.GetInt32(0)
        mDescription = reader.GetString(1)
        mEntryPointYears = reader.GetInt32(2)

    End Sub

    ''' <summary>
    ''' Because rows are ordered by EntryPointYears ascending, the first row read is the category
    ''' that starts earliest; if the table is empty, the fields keep their previous values.
    ''' </summary>
    Public Sub LoadFirst(ByVal connection As SqlClient.SqlConnection)

        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If

        Dim command As SqlClient.SqlCommand = connection.CreateCommand

        command.CommandText = "SELECT AgeCatID, Description, EntryPointYears " & _
                              "FROM AgeCategory " & _
                              "ORDER BY EntryPointYears"
        command.CommandType = CommandType.Text

        Dim reader As SqlClient.SqlDataReader = command.ExecuteReader

        If reader.Read Then

            Load(reader)

        End If

        reader.Close()
        reader = Nothing
        command = Nothing

    End Sub

    ''' <summary>
    ''' Parameters are created without values; Insert fills them on each call.
    ''' </summary>
    Public Shared Function PrepareInsertCommand(ByVal connection As SqlClient.SqlConnection) As SqlClient.SqlCommand

        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If

        Dim command As SqlClient.SqlCommand = connection.CreateCommand

        command.CommandText = "INSERT INTO AgeCategory(AgeCatId,Description,EntryPointYears) VALUES(@AgeCatId, @Description, @EntryPointYears)"
        command.CommandType = CommandType.Text
        command.Parameters.Add("@AgeCatId", SqlDbType.Int)
        command.Parameters.Add("@Description", SqlDbType.VarChar, 50)
        command.Parameters.Add("@EntryPointYears", SqlDbType.Int)

        Return command

    End Function

    ''' <summary>
    ''' The command must come from PrepareInsertCommand, since the parameters are looked up by name.
    ''' Each call rebinds all three values, so one command serves a whole loop of inserts.
    ''' </summary>
    Public Sub Insert(ByVal command As SqlClient.SqlCommand)

        If command Is Nothing Then
            Throw New ArgumentNullException("command")
        End If

        command.Parameters("@AgeCatId").Value = mId
        command.Parameters("@Description").Value = mDescription
        command.Parameters("@EntryPointYears").Value = mEntryPointYears

        command.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Returning the description makes lists and combo boxes show the category text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mDescription
    End Function

End Class

End Namespace
