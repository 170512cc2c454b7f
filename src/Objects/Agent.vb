' Describes an exposure agent: id, name, description, a lag given as a value plus units, and five
' stratification flags. The class is marked serializable, and XmlElement attributes rename three
' properties in XML output. Only the id, name, description, lag value and lag units go to or come
' from the database; the stratification flags are never written by these commands or set by Load.
' As with Age, a Prepare method builds a parameterized command once, and Insert or Update binds
' this object's fields and executes it, so one command can be reused across many agents.
Imports System.Xml
Imports System.Xml.Serialization

Namespace Objects

<Serializable()> Public Class Agent

    Private mName As String
    Private mId As Integer
    Private mDescription As String
    ''' <summary>
    ''' The lag is read together with mLagUnits; the parameterless constructor defaults the units to
    ''' Years, and the database column holds at most 7 characters.
    ''' </summary>
    Private mLagValue As Integer
    Private mLagUnits As String
    ''' <summary>
    ''' The five flags are only set through their properties or XML; they never go to or come from
    ''' the database.
    ''' </summary>
    Private mStratifyLevel As Boolean
    Private mStratifyDuration As Boolean
    Private mStratifyTSFE As Boolean
    Private mStratifyTSLE As Boolean
    Private mStratifyStatus As Boolean

    ''' <summary>
    ''' Unlike the parameterless constructor, this applies no defaults; every loaded field comes
    ''' from the current reader row.
    ''' </summary>
    Public Sub New(ByVal reader As SqlClient.SqlDataReader)
        Load(reader)
    End Sub

    ''' <summary>
    ''' Strings start empty rather than Nothing, and LagUnits starts as Years. Id and LagValue are
    ''' zero and every flag is False.
    ''' </summary>
    Public Sub New()
        mName = ""
        mDescription = ""
        mLagUnits = "Years"
    End Sub

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    ''' <summary>
    ''' XML output names this element ID instead of Id.
    ''' </summary>
    <XmlElement(ElementName:="ID")> Public Property Id() As Integer
        Get
            Return mId
        End Get
        Set(ByVal Value As Integer)
            mId = Value
        End Set
    End Property

    Public Property Description As String
        Get
            Return mDescription
        End Get
        Set(ByVal Value As String)
            mDescription = Value
        End Set
    End Property

    Public Property LagValue() As Integer
        Get
            Return mLagValue
        End Get
        Set(ByVal Value As Integer)
            mLagValue = Value
        End Set
    End Property

    Public Property LagUnits() As String
        Get
            Return mLagUnits
        End Get
        Set(ByVal Value As String)
            mLagUnits = Value
        End Set
    End Property

    Public Property StratifyLevel() As Boolean
        Get
            Return mStratifyLevel
        End Get
        Set(ByVal Value As Boolean)
            mStratifyLevel = Value
        End Set
    End Property

    Public Property StratifyDuration() As Boolean
        Get
            Return mStratifyDuration
        End Get
        Set(ByVal Value As Boolean)
            mStratifyDuration = Value
        End Set
    End Property

    ''' <summary>
    ''' XML output uses the upper-case name StratifyTSFE.
    ''' </summary>
    <XmlElement(ElementName:="StratifyTSFE")> Public Property StratifyTsfe() As Boolean
        Get
            Return mStratifyTSFE
        End Get
        Set(ByVal Value As Boolean)
            mStratifyTSFE = Value
        End Set
    End Property

    ''' <summary>
    ''' XML output uses the upper-case name StratifyTSLE.
    ''' </summary>
    <XmlElement(ElementName:="StratifyTSLE")> Public Property StratifyTsle() As Boolean
        Get
            Return mStratifyTSLE
        End Get
        Set(ByVal Value As Boolean)
            mStratifyTSLE = Value
        End Set
    End Property

    Public Property StratifyStatus() As Boolean
        Get
            Return mStratifyStatus
        End Get
        Set(ByVal Value As Boolean)
            mStratifyStatus = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return mName
    End Function

    ''' <summary>
    ''' The INSERT has no column list, so the five values bind to the Agent table's columns by
    ''' position. The table's columns must match id, name, description, lag value and lag units in
    ''' order and number.
    ''' </summary>
    Public Shared Function PrepareInsertCommand(ByVal connection As SqlClient.SqlConnection) As SqlClient.SqlCommand

        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If

        Dim command As SqlClient.SqlCommand = connection.CreateCommand

        command.CommandText = "INSERT INTO Agent VALUES(@Id,@Name,@Description,@LagValue,@LagUnits)"
        command.CommandType = CommandType.Text
        command.Parameters.Add("@Id", SqlDbType.Int)
        command.Parameters.Add("@Name", SqlDbType.VarChar, 15)
        command.Parameters.Add("@Description", SqlDbType.VarChar, 50)
        command.Parameters.Add("@LagValue", SqlDbType.Int)
        command.Parameters.Add("@LagUnits", SqlDbType.VarChar, 7)

        Return command

    End Function

    ''' <summary>
    ''' Rows are matched on AgentID; if no row has this id, the statement changes nothing and raises
    ''' no error.
    ''' </summary>
    Public Shared Function PrepareUpdateCommand(ByVal connection As SqlClient.SqlConnection) As SqlClient.SqlCommand

        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If

        Dim command As SqlClient.SqlCommand = connection.CreateCommand

        command.CommandText = "UPDATE Agent " & _
                              "SET Name = @Name, " & _
                              "Description = @Description, " & _
                              "LagValue = @LagValue, " & _
                              "LagUnits = @LagUnits " & _
                              "WHERE AgentID = @Id"
        command.CommandType = CommandType.Text
        command.Parameters.Add("@Id", SqlDbType.Int)
        command.Parameters.Add("@Name", SqlDbType.VarChar, 15)
        command.Parameters.Add("@Description", SqlDbType.VarChar, 50)
        command.Parameters.Add("@LagValue", SqlDbType.Int)
        command.Parameters.Add("@LagUnits", SqlDbType.VarChar, 7)

        Return command

    End Function

    ''' <summary>
    ''' The command must come from PrepareInsertCommand. Each call rebinds all five parameters from
    ''' the current fields, so stale values from an earlier agent never carry over.
    ''' </summary>
    Public Sub Insert(ByVal command As SqlClient.SqlCommand)

        If command Is Nothing Then
            Throw New ArgumentNullException("command")
        End If

        command.Parameters("@Id").Value = mId
        command.Parameters("@Name").Value = mName
        command.Parameters("@Description").Value = mDescription
        command.Parameters("@LagValue").Value = mLagValue
        command.Parameters("@LagUnits").Value = mLagUnits

        command.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' The command must come from PrepareUpdateCommand. The id is bound too but only selects the
    ''' row; the id itself is never changed.
    ''' </summary>
    Public Sub Update(ByVal command As SqlClient.SqlCommand)

        If command Is Nothing Then
            Throw New ArgumentNullException("command")
        End If

        command.Parameters("@Id").Value = mId
        command.Parameters("@Name").Value = mName
        command.Parameters("@Description").Value = mDescription
        command.Parameters("@LagValue").Value = mLagValue
        command.Parameters("@LagUnits").Value = mLagUnits

        command.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Columns are taken by position 0 to 4, matching the SELECT in AgentCollection.Load. A NULL in
    ''' any column makes its typed getter throw, and the stratification flags are left untouched.
    ''' </summary>
    Public Sub Load(ByVal reader As SqlClient.SqlDataReader)

        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If

        mId = reader.GetInt32(0)
        mName = reader.GetString(1)
        mDescription = reader.GetString(2)
        mLagValue = reader.GetInt32(3)
        mLagUnits = reader.GetString(4)

    End Sub

End Class

End Namespace
