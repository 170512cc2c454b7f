' Holds the settings and result counts of a stratify run: chosen stratifiers, lag times per agent
' and for exposure status, and category labels and values for each temporal stratifier. The two
' Generate methods flatten this state into section/label/value rows of an OptionReportDataSet for
' display. ExportXml and ImportXml round-trip the whole object through XmlSerializer, and the SQL
' helpers store that XML as the Definition column of a single [Option] row keyed by a fixed name
' and type. Exists tells whether that row is already there, which decides between Insert and
' Update, and Load rebuilds an instance from it.
Imports Ltas.Utility
Imports Ltas.Utility.Strings
Imports System.IO
Imports System.Xml.Serialization

Namespace Objects

    <Serializable()> Public Class StratifyOptions

#Region " private variable declarations "

        Private mAgents As New ArrayList
        ''' <summary>
        ''' Parallel to mAgents by index: entry i holds the lag amount for agent i, and
        ''' mLagTimeUnits entry i holds its unit text.
        ''' </summary>
        Private mLagTimeValues As New ArrayList
        Private mLagTimeUnits As New ArrayList
        Private mStatusLagTimeValue As Integer
        ''' <summary>
        ''' Units paired with mStatusLagTimeValue; a fresh or defaulted instance reports the status
        ''' lag in "Years".
        ''' </summary>
        Private mStatusLagTimeUnits As String = "Years"
        Private mFixedStratifiers As New ArrayList
        Private mTemporalStratifiers As New ArrayList
        ''' <summary>
        ''' Each element is itself an ArrayList of labels for the temporal stratifier at the same
        ''' index in mTemporalStratifiers; mTemporalCategoryValues is nested the same way.
        ''' </summary>
        Private mTemporalCategoryLabels As New ArrayList
        Private mTemporalCategoryUnits As New ArrayList
        Private mTemporalCategoryValues As New ArrayList
        Private mNumerator As Integer
        Private mDenominator As Double
        Private mRejects As Integer

        Private mCompleted As Boolean
        Private mSeparateLag As Boolean

#End Region


#Region " public properties "

        Public Property SeparateLag() As Boolean
            Get
                Return mSeparateLag
            End Get
            Set(ByVal Value As Boolean)
                mSeparateLag = Value
            End Set
        End Property

        Public Property Completed() As Boolean
            Get
                Return mCompleted
            End Get
            Set(ByVal Value As Boolean)
                mCompleted = Value
            End Set
        End Property

        Public Property Numerator() As Integer
            Get
                Return mNumerator
            End Get
            Set(ByVal Value As Integer)
                mNumerator = Value
            End Set
        End Property

        Public Property Denominator() As Double
            Get
                Return mDenominator
            End Get
            Set(ByVal Value As Double)
                mDenominator = Value
            End Set
        End Property

        Public Property Rejects() As Integer
            Get
                Return mRejects
            End Get
            Set(ByVal Value As Integer)
                mRejects = Value
            End Set
        End Property
        ''' <summary>
        ''' XmlArrayItem tells XmlSerializer the element type stored in the untyped ArrayList, so
        ''' the items can be written and read back.
        ''' </summary>
        <XmlArrayItem(GetType(String))> Public Property Agents() As ArrayList
            Get
                Return mAgents
            End Get
            Set(ByVal Value As ArrayList)
                mAgents = Value
            End Set
        End Property
        <XmlArrayItem(GetType(String))> Public Property LagTimeUnits() As ArrayList
            Get
                Return mLagTimeUnits
            End Get
            Set(ByVal Value As ArrayList)
                mLagTimeUnits = Value
            End Set
        End Property
        <XmlArrayItem(GetType(Integer))> Public Property LagTimeValues() As ArrayList
            Get
                Return mLagTimeValues
            End Get
            Set(ByVal Value As ArrayList)
                mLagTimeValues = Value
            End Set
        End Property

        Public Property StatusLagTimeUnits() As String
            Get
                Return mStatusLagTimeUnits
            End Get
            Set(ByVal Value As String)
                mStatusLagTimeUnits = Value
            End Set
        End Property

        Public Property StatusLagTimeValue() As Integer
            Get
                Return mStatusLagTimeValue
            End Get
            Set(ByVal Value As Integer)
                mStatusLagTimeValue = Value
            End Set
        End Property
        <XmlArrayItem(GetType(String))> Public Property FixedStratifiers() As ArrayList
            Get
                Return mFixedStratifiers
            End Get
            Set(ByVal Value As ArrayList)
                mFixedStratifiers = Value
            End Set
        End Property
        <XmlArrayItem(GetType(String))> Public Property TemporalStratifiers() As ArrayList
            Get
                Return mTemporalStratifiers
            End Get
            Set(ByVal Value As ArrayList)
                mTemporalStratifiers = Value
            End Set
        End Property
        ''' <summary>
        ''' Elements are nested ArrayLists, one list of labels per temporal stratifier, so the item
        ''' type given here is ArrayList rather than String.
        ''' </summary>
        <XmlArrayItem(GetType(ArrayList))> Public Property TemporalCategoryLabels() As ArrayList
            Get
                Return mTemporalCategoryLabels
            End Get
            Set(ByVal Value As ArrayList)
                mTemporalCategoryLabels = Value
            End Set
        End Property
        <XmlArrayItem(GetType(String))> Public Property TemporalCategoryUnits() As ArrayList
            Get
                Return mTemporalCategoryUnits
            End Get
            Set(ByVal Value As ArrayList)
                mTemporalCategoryUnits = Value
            End Set
        End Property
        <XmlArrayItem(GetType(ArrayList))> Public Property TemporalCategoryValues() As ArrayList
            Get
                Return mTemporalCategoryValues
            End Get
            Set(ByVal Value As ArrayList)
                mTemporalCategoryValues = Value
            End Set
        End Property
#End Region

#Region " public methods "

        ''' <summary>
        ''' Adds four rows under "Stratify Summary" in a fixed order (completed flag, rejects,
        ''' numerator, denominator); column 0 is the section, column 1 the label and column 2 the
        ''' value as text.
        ''' </summary>
        Public Function GenerateSummaryDataSet() As DataSet

            Dim ds As DataSet = New Data.OptionReportDataSet
            Dim dr As DataRow

            'get a reference to the data table
            Dim dt As DataTable = ds.Tables(0)

            dr = dt.NewRow
            dr(0) = "Stratify Summary"
            dr(1) = "Stratify Completed?"
            dr(2) = ReportBoolean(mCompleted)
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr(0) = "Stratify Summary"
            dr(1) = "Rejects"
            dr(2) = mRejects.ToString
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr(0) = "Stratify Summary"
            dr(1) = "Cohort Numerator"
            dr(2) = mNumerator.ToString
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr(0) = "Stratify Summary"
            dr(1) = "Cohort Denominator"
            ' Double.ToString follows the current culture, so a denominator of 1234.5 may print as
            ' "1234,5" on some systems.
            dr(2) = mDenominator.ToString
            dt.Rows.Add(dr)

            Return ds

        End Function

        Private Shared Function ReportBoolean(ByVal flag As Boolean) As String
            If flag Then
                Return "Yes"
            Else
                Return "No"
            End If
        End Function

        ''' <summary>
        ''' Builds the options report in four passes: fixed stratifiers, temporal stratifiers, lag
        ''' times, then category rows for each temporal stratifier.
        ''' </summary>
        Public Function GenerateReportDataSet() As DataSet

            Dim ds As DataSet = New Data.OptionReportDataSet
            Dim foundstatus As Boolean = False
            Dim row As DataRow

            'get a reference to the data table
            Dim dt As DataTable = ds.Tables(0)

            For Each variable As String In mFixedStratifiers
                row = dt.NewRow
                row(0) = "Selected Stratifiers"
                row(1) = variable
                row(2) = ""
                dt.Rows.Add(row)
            Next

            For Each variable As String In mTemporalStratifiers
                row = dt.NewRow
                row(0) = "Selected Stratifiers"
                row(1) = variable
                row(2) = ""
                dt.Rows.Add(row)
                ' Any temporal stratifier whose name ends in " status" (for example "Smoking
                ' status") switches on the single exposure-status lag row added below.
                If variable.EndsWith(" status") Then
                    foundstatus = True
                End If
            Next

            For i As Integer = 0 To mAgents.Count - 1
                ' A lag row is written only for indexes present in all three parallel lists; with
                ' three agents but two lag values, only the first two agents are reported.
                If (i < mLagTimeValues.Count) And (i < mLagTimeUnits.Count) Then
                    row = dt.NewRow
                    row(0) = "Lag Times"
                    row(1) = mAgents(i)
                    row(2) = mLagTimeValues(i) & " " & mLagTimeUnits(i)
                    dt.Rows.Add(row)
                End If
            Next

            If foundstatus Then
                row = dt.NewRow
                row(0) = "Lag Times"
                row(1) = "Exposure Status"
                ' With StatusLagTimeValue 5 and the default units, column 2 reads "5 Years".
                row(2) = mStatusLagTimeValue & " " & mStatusLagTimeUnits
                dt.Rows.Add(row)
            End If

            Dim catlabels As ArrayList
            Dim catvalues As ArrayList

            ' Pairs lists by position: labels list i, values list i and temporal stratifier i must
            ' line up, and values list i needs at least as many entries as labels list i, or the
            ' indexing fails.
            For i As Integer = 0 To mTemporalCategoryLabels.Count - 1
                catlabels = CType(mTemporalCategoryLabels(i), ArrayList)
                catvalues = CType(mTemporalCategoryValues(i), ArrayList)
                For v As Integer = 0 To catlabels.Count - 1
                    row = dt.NewRow
                    row(0) = mTemporalStratifiers(i) & " Categories"
                    row(1) = catlabels(v)
                    row(2) = catvalues(v)
                    dt.Rows.Add(row)
                Next
            Next

            Return ds

        End Function


        ''' <summary>
        ''' Serializes every public read/write property to an XML string; on failure the message
        ''' goes to the console and whatever text the writer holds is returned instead of throwing.
        ''' </summary>
        Public Function ExportXml() As String

            Dim serializer As New XmlSerializer(Me.GetType())
            Dim writer As New StringWriter

            Try
                serializer.Serialize(writer, Me)
            Catch e As Exception
                Console.WriteLine(e.Message)
            End Try

            Return writer.ToString()

        End Function

        ''' <summary>
        ''' Returns Object, so callers cast the result to StratifyOptions; malformed or mismatched
        ''' XML makes XmlSerializer throw, and nothing here catches it.
        ''' </summary>
        Public Shared Function ImportXml(ByVal xml As String) As Object

            Dim serializer As New XmlSerializer(GetType(StratifyOptions))
            Dim reader As New StringReader(xml)

            Return serializer.Deserialize(reader)

        End Function

#Region " static sql support methods "

        ''' <summary>
        ''' The SELECT column order matters: Load(Reader) reads Definition by ordinal 2.
        ''' </summary>
        Public Shared Function PrepareLoadCommand(ByVal Connection As System.Data.SqlClient.SqlConnection) As System.Data.SqlClient.SqlCommand
            Dim command As System.Data.SqlClient.SqlCommand
            command = Connection.CreateCommand()
            command.CommandText = "SELECT Name, Type, Definition, LastModifiedDate FROM [Option] WHERE Name = @Name And Type = @Type"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@Name", SqlDbType.VarChar, 50)
            command.Parameters.Add("@Type", SqlDbType.VarChar, 20)
            Return command
        End Function
        ''' <summary>
        ''' LastModifiedDate is stamped by the server through GETDATE(), so no parameter is needed
        ''' for it; Definition is Text so the XML is not limited to a fixed length.
        ''' </summary>
        Public Shared Function PrepareInsertCommand(ByVal Connection As System.Data.SqlClient.SqlConnection) As System.Data.SqlClient.SqlCommand
            Dim command As System.Data.SqlClient.SqlCommand
            command = Connection.CreateCommand()
            command.CommandText = "INSERT INTO [Option](Name, Type, Definition, LastModifiedDate) VALUES(@Name,@Type,@Definition,GETDATE())"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@Name", SqlDbType.VarChar, 50)
            command.Parameters.Add("@Type", SqlDbType.VarChar, 20)
            command.Parameters.Add("@Definition", SqlDbType.Text)
            Return command
        End Function

        ''' <summary>
        ''' Matches on the same Name and Type pair as the load and insert commands, so it changes
        ''' only the row those commands write.
        ''' </summary>
        Public Shared Function PrepareUpdateCommand(ByVal Connection As System.Data.SqlClient.SqlConnection) As System.Data.SqlClient.SqlCommand
            Dim command As System.Data.SqlClient.SqlCommand
            command = Connection.CreateCommand()
            command.CommandText = "UPDATE [Option] SET Definition = @Definition, LastModifiedDate = GETDATE() WHERE Name = @Name And Type = @Type"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@Name", SqlDbType.VarChar, 50)
            command.Parameters.Add("@Type", SqlDbType.VarChar, 20)
            command.Parameters.Add("@Definition", SqlDbType.Text)
            Return command
        End Function

        ''' <summary>
        ''' Name and Type are fixed values, so every instance targets the same single row; passing a
        ''' command from PrepareInsertCommand lets a caller reuse it.
        ''' </summary>
        Public Sub Insert(ByVal Command As System.Data.SqlClient.SqlCommand)
            Command.Parameters("@Name").Value = "Stratify Options"
            Command.Parameters("@Type").Value = "Stratify"
            Command.Parameters("@Definition").Value = ExportXml()
            Command.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Builds a fresh insert command for each call; the connection must already be open for
        ''' ExecuteNonQuery to run.
        ''' </summary>
        Public Sub Insert(ByVal Connection As System.Data.SqlClient.SqlConnection)
            Dim command As System.Data.SqlClient.SqlCommand = PrepareInsertCommand(Connection)
            Insert(command)
        End Sub

        ''' <summary>
        ''' Fills the same fixed Name and Type as Insert and refreshes Definition with the current
        ''' XML; if no row matches, nothing is changed and no error is raised here.
        ''' </summary>
        Public Sub Update(ByVal Command As System.Data.SqlClient.SqlCommand)
            Command.Parameters("@Name").Value = "Stratify Options"
            Command.Parameters("@Type").Value = "Stratify"
            Command.Parameters("@Definition").Value = ExportXml()
            Command.ExecuteNonQuery()
        End Sub

        Public Sub Update(ByVal Connection As System.Data.SqlClient.SqlConnection)
            Dim command As System.Data.SqlClient.SqlCommand = PrepareUpdateCommand(Connection)
            Update(command)
        End Sub

        ''' <summary>
        ''' The reader must already be positioned on a row; ordinal 2 is Definition in the load
        ''' query's column list.
        ''' </summary>
        Public Shared Function Load(ByVal Reader As System.Data.SqlClient.SqlDataReader) As StratifyOptions
            Return CType(ImportXml(Reader.GetString(2)), StratifyOptions)
        End Function

        ''' <summary>
        ''' Draws its command from Report.PrepareLoadCommand and fills it with the same fixed Name
        ''' and Type as this class's Insert and Update.
        ''' </summary>
        Public Shared Function Load(ByVal Connection As System.Data.SqlClient.SqlConnection) As StratifyOptions
            Dim command As System.Data.SqlClient.SqlCommand = Report.PrepareLoadCommand(Connection)
            command.Parameters("@Name").Value = "Stratify Options"
            command.Parameters("@Type").Value = "Stratify"
            Dim options As StratifyOptions
            Dim reader As System.Data.SqlClient.SqlDataReader = command.ExecuteReader
            ' Starting with a default instance means a missing row yields default options instead
            ' of Nothing.
            options = New StratifyOptions
            Try
                If reader.Read() Then
                    options = Load(reader)
                End If
            Finally
                ' Closing in Finally releases the reader even when deserializing the stored XML
                ' throws.
                reader.Close()
            End Try
            Return options
        End Function

        ''' <summary>
        ''' True when the fixed Name/Type row is present, which lets a caller choose Insert for a
        ''' first save and Update afterwards.
        ''' </summary>
        Public Shared Function Exists(ByVal Connection As System.Data.SqlClient.SqlConnection) As Boolean
            Dim command As System.Data.SqlClient.SqlCommand = PrepareLoadCommand(Connection)
            command.Parameters("@Name").Value = "Stratify Options"
            command.Parameters("@Type").Value = "Stratify"
            Dim found As Boolean
            Dim reader As System.Data.SqlClient.SqlDataReader = command.ExecuteReader
            ' Read returns False when the query matched no row, so found is False for an empty
            ' result.
            found = reader.Read()
            reader.Close()
            Return found
        End Function

#End Region

#End Region

    End Class

End Namespace
