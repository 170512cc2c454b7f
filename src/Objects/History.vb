' Holds one person's history interval and moves it between the study database, import validation
' and XML. GetTransforms supplies per-column converters for raw PersonID, BeginDate and EndDate
' input. GetFailedValidations checks the dates against the study and the person, and it clamps an
' end date past the study end on the object itself. GetStratifiers writes the import's agents and
' their temporal stratifiers to the study database using one running stratifier ID.
' PrepareInsertCommand must come before Insert, and one command serves many histories because
' Insert only replaces parameter values.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.Collections.Hashtable
Imports Ltas.Transformation
Imports Ltas.Validation
Imports Ltas.Import

Namespace Objects

#Region " History.vb "
    <Serializable()> _
    Public Class History

        Private mId As Integer
        Private mPersonId As String
        Private mBeginDate As DateTime
        Private mEndDate As DateTime
        ''' <summary>
        ''' Line is kept only in memory and in the XML; neither Load nor Insert touches it.
        ''' </summary>
        Private mLine As Integer
        ''' <summary>
        ''' Untyped list; the XmlArrayItem attribute on Stratifiers tells the serializer that its
        ''' elements are HistoryStratifier objects.
        ''' </summary>
        Private mStratifiers As ArrayList

        ''' <remarks>Default constructor</remarks>
        Public Sub New()
            ' Only this constructor creates the list; the reader constructor leaves Stratifiers as
            ' Nothing, and XmlSerializer then omits the element.
            mStratifiers = New ArrayList
        End Sub

        ''' <remarks>
        ''' Initialize a new History object from the states of the current
        ''' data record of the specified reader.
        ''' </remarks>
        Public Sub New(ByVal Reader As SqlDataReader)
            ' Load reads columns 0 to 3 as ID, person ID, begin date and end date, so the query
            ' feeding this reader must select them in that order.
            Me.Load(Reader)
        End Sub

        <XmlElement(ElementName:="ID")> _
        Public Property Id() As Integer
            Get
                Return Me.mId
            End Get
            Set(ByVal value As Integer)
                Me.mId = value
            End Set
        End Property

        Public Property Line() As Integer
            Get
                Return Me.mLine
            End Get
            Set(ByVal value As Integer)
                Me.mLine = value
            End Set
        End Property

        <XmlElement(ElementName:="PersonID")> _
        Public Property PersonId() As String
            Get
                Return Me.mPersonId
            End Get
            Set(ByVal value As String)
                Me.mPersonId = value
            End Set
        End Property

        Public Property BeginDate() As DateTime
            Get
                Return Me.mBeginDate
            End Get
            Set(ByVal value As DateTime)
                Me.mBeginDate = value
            End Set
        End Property

        Public Property EndDate() As DateTime
            Get
                Return Me.mEndDate
            End Get
            Set(ByVal value As DateTime)
                Me.mEndDate = value
            End Set
        End Property

        ''' <summary>
        ''' Without this attribute XmlSerializer cannot handle the untyped ArrayList elements and
        ''' throws when the history is exported.
        ''' </summary>
        <XmlArrayItem(Type:=GetType(HistoryStratifier))> _
        Public Property Stratifiers() As ArrayList
            Get
                Return Me.mStratifiers
            End Get
            Set(ByVal value As ArrayList)
                Me.mStratifiers = value
            End Set
        End Property

        ''' <remarks>
        ''' Collect and return a collection of invalid values for this history.
        ''' </remarks>
        Public Function GetFailedValidations( _
                ByVal systemConnection As SqlConnection, _
                ByVal study As Study, _
                ByVal person As Person _
                ) As FailedValidations
            If systemConnection Is Nothing Then
                Throw New ArgumentNullException("systemConnection")
            End If
            If study Is Nothing Then
                Throw New ArgumentNullException("study")
            End If
            If person Is Nothing Then
                Throw New ArgumentNullException("person")
            End If
            ' Every outcome is recorded in this collection; only the end-date Assert's return
            ' value is used here, and the caller reads the rest from the returned object.
            Dim failedValidations As FailedValidations = New FailedValidations
            ' The bounds differ by check: begin may equal end, and end may equal the study end or
            ' the last observation date, but begin must be strictly before the study end and
            ' strictly after the birth date.
            Dim studyEndDate As DateTime = study.ImportOptions.StudyEndDate
            'Check for valid ordering of begin and end dates
            failedValidations.Assert( _
                "History", _
                ValidationAction.Rejection, _
                "Begin Date > End Date", _
                mBeginDate.ToShortDateString() + ", " + mEndDate.ToShortDateString(), _
                "Begin Date, End Date", _
                DateTime.Compare(mBeginDate, mEndDate) <= 0 _
                )

            'Check for valid begin date (must be less than study end date)
            failedValidations.Assert( _
                "History", _
                ValidationAction.Rejection, _
                "Begin Date >= Study End", _
                mBeginDate.ToShortDateString(), _
                "Begin Date", _
                DateTime.Compare(mBeginDate, studyEndDate) < 0 _
                )

            'Correct invalid end date (reset it to study end date)
            If Not failedValidations.Assert( _
                    "History", _
                    ValidationAction.Redemption, _
                    "End Date > Study End", _
                    mEndDate.ToShortDateString(), _
                    "End Date", _
                    DateTime.Compare(mEndDate, studyEndDate) <= 0 _
                    ) Then
                ' Clamping happens before the DOB and last-observation checks, so those checks see
                ' the corrected end date, while the ordering check saw the original one. Example:
                ' with a study end of 31 Dec 2000 and an end date of 1 May 2003, a Redemption
                ' entry is recorded and the end date becomes 31 Dec 2000. The last-observation
                ' check then compares 31 Dec 2000. The change stays on this history, so a later
                ' Insert writes the clamped date.
                mEndDate = studyEndDate
            End If

            'Check for history begin date earlier than DOB
            failedValidations.Assert( _
                "History", _
                ValidationAction.Rejection, _
                "History Begin Date <= DOB", _
                mBeginDate.ToShortDateString(), _
                "Begin Date", _
                DateTime.Compare(person.BirthDate, mBeginDate) < 0 _
                )

            'Check for end date greater than date of last observation
            failedValidations.Assert( _
                "History", _
                ValidationAction.Rejection, _
                "DLO < History End Date", _
                mEndDate.ToShortDateString(), _
                "End Date", _
                DateTime.Compare(mEndDate, person.LastObservationDate) <= 0 _
                )

            Return failedValidations
        End Function

        ''' <remarks>
        ''' Get a collection of transforms for history data
        ''' transformations (e.g. from user defined options).
        ''' </remarks>
        Public Shared Function GetTransforms( _
                ByVal systemConnection As SqlConnection, _
                ByVal study As Study _
                ) As Hashtable
            If systemConnection Is Nothing Then
                Throw New ArgumentNullException("systemConnection")
            End If
            If study Is Nothing Then
                Throw New ArgumentNullException("study")
            End If
            ' Each transformer is stored under the same column name it is built with, so lookups
            ' go by PersonID, BeginDate or EndDate.
            Dim transforms As New Hashtable
            Dim transform As DataTransformer

            ' The 15 matches the VarChar(15) width of @PersonId in this class's and HistoryCell's
            ' insert commands.
            transform = New StringTransformer("PersonID", 15)
            transforms.Add("PersonID", transform)
            transform = Nothing

            transform = New DateTransformer("BeginDate")
            transforms.Add("BeginDate", transform)
            transform = Nothing

            transform = New DateTransformer("EndDate")
            transforms.Add("EndDate", transform)
            transform = Nothing

            Return transforms
        End Function

        ''' <remarks>
        ''' Insert the agents of the given import options into the study database
        ''' and create and insert the temporal stratifiers for them, for the
        ''' categorical history columns and for the global categories.
        ''' </remarks>
        Public Shared Function GetStratifiers( _
                ByVal studyConnection As SqlConnection, _
                ByVal options As ImportOptions _
                ) As Hashtable
            If studyConnection Is Nothing Then
                Throw New ArgumentNullException("studyConnection")
            End If
            If options Is Nothing Then
                Throw New ArgumentNullException("options")
            End If

            ' Both commands are prepared once and reused for every agent and stratifier; each
            ' Insert only replaces the parameter values.
            Dim cmdAgentInsert As SqlCommand = Agent.PrepareInsertCommand(studyConnection)
            Dim cmdTemporalStratifierInsert As SqlCommand = TemporalStratifier.PrepareInsertCommand(studyConnection)

            Dim currentAgent As New Agent
            Dim tmpstrats As New Hashtable
            ' agentKey numbers agents from 1 in the order of options.Agents. key numbers all
            ' temporal stratifiers from 1 across agents, categorical columns and globals, so IDs
            ' never repeat within one call and Hashtable.Add cannot collide.
            Dim agentKey As Integer = 1
            Dim xstrat As TemporalStratifier
            Dim key As Integer = 1

            ' Example: if the first agent stratifies duration and level and the second only TSFE,
            ' stratifiers 1 and 2 get AgentId 1 and stratifier 3 gets AgentId 2. Categorical
            ' columns then start at key 4.
            For Each currentAgent In options.Agents
                'Insert the agent
                currentAgent.Id = agentKey
                Try
                    ' A SqlException from the agent insert is written to the console and then
                    ' passed on to the caller, so no stratifiers are inserted for that agent.
                    currentAgent.Insert(cmdAgentInsert)
                Catch ex As SqlException
                    Console.WriteLine(ex.Message)
                    Throw
                End Try

                ' Each enabled flag adds one stratifier. The five blocks differ only in the name
                ' suffix, the type code and the description wording, and all of them point Column
                ' at the agent name.
                If currentAgent.StratifyDuration Then
                    xstrat = New TemporalStratifier
                    xstrat.Name = currentAgent.Name + " duration"
                    xstrat.Id = key
                    xstrat.AgentId = agentKey
                    xstrat.StratifierType = "XD"
                    xstrat.Description = "Duration of exposure to " + currentAgent.Name
                    xstrat.Column = currentAgent.Name
                    tmpstrats.Add(xstrat.Id, xstrat)
                    xstrat.Insert(cmdTemporalStratifierInsert)
                    key += 1
                End If

                If currentAgent.StratifyLevel Then
                    xstrat = New TemporalStratifier
                    xstrat.Name = currentAgent.Name + " level"
                    xstrat.Id = key
                    xstrat.AgentId = agentKey
                    xstrat.StratifierType = "XL"
                    xstrat.Description = "Level of exposure to " + currentAgent.Name
                    xstrat.Column = currentAgent.Name
                    tmpstrats.Add(xstrat.Id, xstrat)
                    xstrat.Insert(cmdTemporalStratifierInsert)
                    key += 1
                End If

                If currentAgent.StratifyTsfe Then
                    xstrat = New TemporalStratifier
                    xstrat.Name = currentAgent.Name + " TSFE"
                    xstrat.Id = key
                    xstrat.AgentId = agentKey
                    xstrat.StratifierType = "TSFE"
                    xstrat.Description = "Time since first exposure to " + currentAgent.Name
                    xstrat.Column = currentAgent.Name
                    tmpstrats.Add(xstrat.Id, xstrat)
                    xstrat.Insert(cmdTemporalStratifierInsert)
                    key += 1
                End If

                If currentAgent.StratifyTsle Then
                    xstrat = New TemporalStratifier
                    xstrat.Name = currentAgent.Name + " TSLE"
                    xstrat.Id = key
                    xstrat.AgentId = agentKey
                    xstrat.StratifierType = "TSLE"
                    xstrat.Description = "Time since last exposure to " + currentAgent.Name
                    xstrat.Column = currentAgent.Name
                    tmpstrats.Add(xstrat.Id, xstrat)
                    xstrat.Insert(cmdTemporalStratifierInsert)
                    key += 1
                End If

                If currentAgent.StratifyStatus Then
                    xstrat = New TemporalStratifier
                    xstrat.Name = currentAgent.Name + " status"
                    xstrat.Id = key
                    xstrat.AgentId = agentKey
                    xstrat.StratifierType = "STAT"
                    xstrat.Description = "Exposure status to " + currentAgent.Name
                    xstrat.Column = currentAgent.Name
                    tmpstrats.Add(xstrat.Id, xstrat)
                    xstrat.Insert(cmdTemporalStratifierInsert)
                    key += 1
                End If

                ' agentKey advances even for an agent with no stratify flag set, so agent IDs stay
                ' aligned with positions in options.Agents.
                agentKey += 1
            Next

            'Load Categorical Temporal Stratifiers
            For Each column As ImportColumn In options.HistoryColumns
                ' Only history columns of type CAT become stratifiers; these and the globals below
                ' leave AgentId unset, as they are not tied to an agent.
                If column.Type = "CAT" Then
                    xstrat = New TemporalStratifier
                    xstrat.Name = column.Name
                    xstrat.Id = key
                    xstrat.StratifierType = "CAT"
                    xstrat.Description = xstrat.Name
                    xstrat.Column = xstrat.Name
                    tmpstrats.Add(xstrat.Id, xstrat)
                    xstrat.Insert(cmdTemporalStratifierInsert)
                    key += 1
                    xstrat = Nothing
                End If
            Next

            'Load History Level Global Categories
            For Each name As String In options.Globals
                ' Every global name becomes a GCAT stratifier whose name, description and column
                ' are all that name.
                xstrat = New TemporalStratifier
                xstrat.Name = name
                xstrat.Id = key
                xstrat.StratifierType = "GCAT"
                xstrat.Description = name
                xstrat.Column = name
                tmpstrats.Add(xstrat.Id, xstrat)
                xstrat.Insert(cmdTemporalStratifierInsert)
                key += 1
                xstrat = Nothing
            Next

            cmdTemporalStratifierInsert = Nothing : cmdAgentInsert = Nothing : currentAgent = Nothing : xstrat = Nothing

            ' Maps stratifier ID (Integer) to TemporalStratifier for every stratifier row this
            ' call inserted.
            Return tmpstrats
        End Function

        Public Function ExportXml() As String
            Dim serializer As XmlSerializer
            ' Serializes the public read/write properties: ID and PersonID renamed by XmlElement,
            ' plus Line, BeginDate, EndDate and Stratifiers. The text starts with an XML
            ' declaration, which HistoryList.ExportXml strips.
            serializer = New XmlSerializer(Me.GetType())
            Dim output As New System.IO.StringWriter
            serializer.Serialize(output, Me)
            Return output.ToString
        End Function

        ''' <remarks>
        ''' Create a SqlCommand to insert a new history record into the 
        ''' study's History table with the following parameters:
        ''' @Id, @PersonId, @BeginDate, @EndDate
        ''' </remarks>
        Public Shared Function PrepareInsertCommand(ByVal connection As SqlClient.SqlConnection) As SqlCommand
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            Dim command As SqlClient.SqlCommand = connection.CreateCommand()
            ' VALUES without a column list binds by position, so the table's columns must be in
            ' the order ID, person ID, begin date, end date.
            command.CommandText = "INSERT INTO History VALUES(@Id, @PersonID, @BeginDate, @EndDate)"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@Id", SqlDbType.Int)
            command.Parameters.Add("@PersonId", SqlDbType.VarChar, 15)
            command.Parameters.Add("@BeginDate", SqlDbType.DateTime)
            command.Parameters.Add("@EndDate", SqlDbType.DateTime)
            ' This is only a starting value; Insert overwrites @Id with the history's ID on every
            ' call.
            command.Parameters("@Id").Value = 0
            Return command
        End Function

        ''' <remarks>
        ''' Insert a new record into the study's History table using 
        ''' 'command' as the SqlInsertCommand.  'command' must be created 
        ''' using PrepareInsertCommand
        ''' </remarks>
        Public Sub Insert(ByVal command As SqlClient.SqlCommand)
            If command Is Nothing Then
                Throw New ArgumentNullException("command")
            End If

            command.Parameters.Item("@Id").Value = Me.mId
            command.Parameters.Item("@PersonId").Value = Me.mPersonId

            command.Parameters.Item("@BeginDate").Value = Me.mBeginDate

            command.Parameters.Item("@EndDate").Value = Me.mEndDate
            ' Database errors are not caught here and pass to the caller.
            command.ExecuteNonQuery()
        End Sub

        ''' <remarks>
        ''' Initialize a new History object from the states of the current
        ''' data record of the specified reader.
        ''' </remarks>
        Public Sub Load(ByVal reader As SqlClient.SqlDataReader)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' These ordinals match the select in HistoryList.ExportXml (HistoryID, PersonID,
            ' BeginDate, EndDate); a NULL in any of these columns makes its Get call throw.
            Me.mId = reader.GetInt32(0)
            Me.mPersonId = reader.GetString(1)
            Me.mBeginDate = reader.GetDateTime(2)
            Me.mEndDate = reader.GetDateTime(3)
        End Sub

    End Class

#End Region

End Namespace
