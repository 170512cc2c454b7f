' Holds one report definition (demographic selections, stratifier and category lists, and page
' formatting) and stores it as XML text in the [Option] table under its name and the fixed type
' "Report". ExportXml turns the whole object into the Definition value written by Insert and
' Update. Load reads that column back through ImportXml. The Prepare*Command functions build
' parameterized commands with empty values, and the overloads taking a command fill those values
' and execute. The overloads taking a connection build a new command on each call, and the
' connection must already be open.
Imports System.Xml 
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.IO

Namespace Objects
''' <summary>
''' A generic report class
''' </summary>
<Serializable()>
Public Class Report
    Private mName As String
    ''' <summary>
    ''' The list fields start as empty ArrayLists, so a new Report never returns Nothing from these
    ''' getters. The setters still accept Nothing.
    ''' </summary>
    Private mGenders As New ArrayList
    Private mRaces As New ArrayList
    Private mAges As New ArrayList
    Private mCalPds As New ArrayList
    Private mDiseases As New ArrayList
    Private mFixedStratifiers As New ArrayList
    Private mFixedCategories As New ArrayList
    Private mTemporalStratifiers As New ArrayList
    Private mTemporalCategories As New ArrayList
    Private mVerticalStratifier As String
    Private mHorizontalStratifier As String
    ''' <summary>
    ''' Starts as "1". A new report keeps that value, and so does imported XML that has no
    ''' ConfidenceInterval element, because the serializer only sets properties it finds.
    ''' </summary>
    Private mConfidenceInterval As String = "1"
    Private mReferenceGroup As String
    Private mLayout As String
    Private mStyle As String
    Private mPageOrientation As String
    Private mFontSize As Integer
    Private mColumnWidth As String

    ''' <summary>
    ''' Only String is declared as an item type for the serializer, so putting items of another type
    ''' in this list can make ExportXml fail.
    ''' </summary>
    <XmlArrayItem(GetType([String]))> _
    Public Property Genders() As ArrayList
        Get
            Return Me.mGenders
        End Get
        Set(ByVal value As ArrayList)
            Me.mGenders = value
        End Set
    End Property

    <XmlArrayItem(GetType([String]))> _
    Public Property Races() As ArrayList
        Get
            Return Me.mRaces
        End Get
        Set(ByVal value As ArrayList)
            Me.mRaces = value
        End Set
    End Property

    <XmlArrayItem(GetType([String]))> _
    Public Property Ages() As ArrayList
        Get
            Return Me.mAges
        End Get
        Set(ByVal value As ArrayList)
            Me.mAges = value
        End Set
    End Property

    <XmlArrayItem(GetType([String]))> _
    Public Property CalendarPeriods() As ArrayList
        Get
            Return Me.mCalPds
        End Get
        Set(ByVal value As ArrayList)
            Me.mCalPds = value
        End Set
    End Property

    <XmlArrayItem(GetType([String]))> _
    Public Property Diseases() As ArrayList
        Get
            Return Me.mDiseases
        End Get
        Set(ByVal value As ArrayList)
            Me.mDiseases = value
        End Set
    End Property

    <XmlArrayItem(GetType([String]))> _
    Public Property FixedStratifiers() As ArrayList
        Get
            Return Me.mFixedStratifiers
        End Get
        Set(ByVal value As ArrayList)
            Me.mFixedStratifiers = value
        End Set
    End Property

    <XmlArrayItem(GetType([String]))> _
    Public Property TemporalStratifiers() As ArrayList
        Get
            Return Me.mTemporalStratifiers
        End Get
        Set(ByVal value As ArrayList)
            Me.mTemporalStratifiers = value
        End Set
    End Property


    ''' <summary>
    ''' Each element of this list is itself an ArrayList, so the XML holds one nested array per
    ''' element.
    ''' </summary>
    <XmlArrayItem(GetType(ArrayList))> _
    Public Property FixedCategories() As ArrayList
        Get
            Return Me.mFixedCategories
        End Get
        Set(ByVal value As ArrayList)
            Me.mFixedCategories = value
        End Set
    End Property

    <XmlArrayItem(GetType(ArrayList))> _
    Public Property TemporalCategories() As ArrayList
        Get
            Return Me.mTemporalCategories
        End Get
        Set(ByVal value As ArrayList)
            Me.mTemporalCategories = value
        End Set
    End Property

    Public Property VerticalStratifier() As String
        Get
            Return Me.mVerticalStratifier
        End Get
        Set(ByVal Value As String)
            Me.mVerticalStratifier = value
        End Set
    End Property

    Public Property HorizontalStratifier() As String
        Get
            Return Me.mHorizontalStratifier
        End Get
        Set(ByVal Value As String)
            Me.mHorizontalStratifier = value
        End Set
    End Property

    Public Property ReferenceGroup() As String
        Get
            Return Me.mReferenceGroup
        End Get
        Set(ByVal Value As String)
            Me.mReferenceGroup = value
        End Set
    End Property

    Public Property ConfidenceInterval() As String
        Get
            Return Me.mConfidenceInterval
        End Get
        Set(ByVal Value As String)
            Me.mConfidenceInterval = value
        End Set
    End Property

    Public Property Layout() As String
        Get
            Return Me.mLayout
        End Get
        Set(ByVal Value As String)
            Me.mLayout = value
        End Set
    End Property

    Public Property Style() As String
        Get
            Return Me.mStyle
        End Get
        Set(ByVal Value As String)
            Me.mStyle = value
        End Set
    End Property

    Public Property PageOrientation() As String
        Get
            Return Me.mPageOrientation
        End Get
        Set(ByVal Value As String)
            Me.mPageOrientation = value
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return Me.mFontSize
        End Get
        Set(ByVal Value As Integer)
            Me.mFontSize = value
        End Set
    End Property

    Public Property ColumnWidth() As String
        Get
            Return Me.mColumnWidth
        End Get
        Set(ByVal Value As String)
            Me.mColumnWidth = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Always reads False and discards any value assigned. It is written to XML as false, and the
    ''' value in imported XML has no effect.
    ''' </summary>
    Public Property FilterCauses() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

#Region "XMLSerialization"
    ''' <summary>
    ''' Serializes every public read/write property, including Name, using the object's runtime
    ''' type. The result is the text stored in the Definition column.
    ''' </summary>
    Public Function ExportXml() As String
        Dim Serializer As New XmlSerializer(Me.GetType())
        Dim Writer As New StringWriter
        Serializer.Serialize(Writer, Me)
        Return Writer.ToString
    End Function

    ''' <summary>
    ''' Always deserializes as Report and returns Object, so callers cast the result, as Load does.
    ''' Text that is not valid Report XML makes Deserialize throw.
    ''' </summary>
    Public Shared Function ImportXml(ByVal xml As String) As Object
        Dim Serializer As New XmlSerializer(GetType(Report))
        Dim Reader As New StringReader(xml)
        Return Serializer.Deserialize(Reader)
    End Function
#End Region

    Public Shared Function PrepareLoadCommand(ByVal Connection As SqlConnection) As SqlCommand
        Dim result As SqlCommand = Connection.CreateCommand
        With result
            .CommandText = "SELECT Name, Type, Definition, LastModifiedDate FROM [Option] WHERE Name = @Name And Type = @Type"
            .CommandType = CommandType.Text
            .Parameters.Add("@Name", SqlDbType.VarChar, 50)
            .Parameters.Add("@Type", SqlDbType.VarChar, 20)
        End With
        Return result
    End Function

    Public Shared Function PrepareInsertCommand(ByVal Connection As SqlConnection) As SqlCommand
        Dim result As SqlCommand = Connection.CreateCommand
        With result
            ' LastModifiedDate comes from the server clock through GETDATE(), not from the client.
            .CommandText = "INSERT INTO [Option](Name, Type, Definition, LastModifiedDate) VALUES(@Name,@Type,@Definition,GETDATE())"
            .CommandType = CommandType.Text
            .Parameters.Add("@Name", SqlDbType.VarChar, 50)
            .Parameters.Add("@Type", SqlDbType.VarChar, 20)
            .Parameters.Add("@Definition", SqlDbType.Text)
        End With
        Return result
    End Function

    Public Shared Function PrepareUpdateCommand(ByVal Connection As SqlConnection) As SqlCommand
        Dim result As SqlCommand = Connection.CreateCommand
        With result
            .CommandText = "UPDATE [Option] SET Definition = @Definition, LastModifiedDate = GETDATE() WHERE Name = @Name And Type = @Type"
            .CommandType = CommandType.Text
            .Parameters.Add("@Name", SqlDbType.VarChar, 50)
            .Parameters.Add("@Type", SqlDbType.VarChar, 20)
            .Parameters.Add("@Definition", SqlDbType.Text)
        End With
        Return result
    End Function

    Public Shared Function PrepareDeleteCommand(ByVal Connection As SqlConnection) As SqlCommand
        Dim result As SqlCommand = Connection.CreateCommand
        With result
            .CommandText = "DELETE FROM [Option] WHERE Name = @Name And Type = @Type"
            .CommandType = CommandType.Text
            .Parameters.Add("@Name", SqlDbType.VarChar, 50)
            .Parameters.Add("@Type", SqlDbType.VarChar, 20)
        End With
        Return result
    End Function

    Public Sub Insert(ByVal Command As SqlCommand)
        Command.Parameters("@Name").Value = Me.mName
        Command.Parameters("@Type").Value = "Report"
        Command.Parameters("@Definition").Value = Me.ExportXml
        Command.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Builds a fresh command for each call. When saving many reports, prepare once and use the
    ''' overload that takes a command.
    ''' </summary>
    Public Sub Insert(ByVal Connection As SqlConnection)
        Dim Command As SqlCommand = Report.PrepareInsertCommand(Connection)
        Me.Insert(Command)
    End Sub

    ''' <summary>
    ''' Matches on the current Name and type "Report". If no row matches, ExecuteNonQuery affects
    ''' zero rows and the count is discarded, so nothing signals that the report was missing.
    ''' </summary>
    Public Sub Update(ByVal Command As SqlCommand)
        Command.Parameters("@Name").Value = Me.mName
        Command.Parameters("@Type").Value = "Report"
        Command.Parameters("@Definition").Value = Me.ExportXml
        Command.ExecuteNonQuery()
    End Sub

    Public Sub Update(ByVal Connection As SqlConnection)
        Dim Command As SqlCommand = Report.PrepareUpdateCommand(Connection)
        Me.Update(Command)
    End Sub

    Public Sub Delete(ByVal Command As SqlCommand)
        Command.Parameters("@Name").Value = Me.mName
        Command.Parameters("@Type").Value = "Report"
        Command.ExecuteNonQuery()
    End Sub

    Public Sub Delete(ByVal Connection As SqlConnection)
        Dim Command As SqlCommand = Report.PrepareDeleteCommand(Connection)
        Me.Delete(Command)
    End Sub

    ''' <summary>
    ''' The reader must already be on a row, with Read called and returning True, and the Definition
    ''' value must be at ordinal 2. GetString throws if that column is NULL.
    ''' </summary>
    Public Shared Function Load(ByVal Reader As SqlDataReader) As Report
        Return CType(Report.ImportXml(Reader.GetString(2)), Report)
    End Function

    ''' <summary>
    ''' If no row matches, this returns a new empty Report (Name is Nothing, lists are empty,
    ''' ConfidenceInterval is "1") rather than Nothing. Use Exists to tell a missing report from an
    ''' empty one.
    ''' </summary>
    Public Shared Function Load(ByVal Connection As SqlConnection, ByVal Name As String) As Report
        Dim Command As SqlCommand = Report.PrepareLoadCommand(Connection)
        Command.Parameters("@Name").Value = Name
        Command.Parameters("@Type").Value = "Report"
        Dim Reader As SqlDataReader = Command.ExecuteReader
        Dim Result As New Report
        ' The Finally block closes the reader even when deserialization throws. This frees the
        ' connection for later commands.
        Try
            If Reader.Read = True Then
                Result = Report.Load(Reader)
            End If
        Finally
            Reader.Close()
        End Try
        Return Result
    End Function


    ''' <summary>
    ''' Reuses the load query and only checks whether a first row exists. For example, a name saved
    ''' as "Summary" returns True, and any name never inserted returns False.
    ''' </summary>
    Public Shared Function Exists(ByVal Connection As SqlConnection, ByVal Name As String) As Boolean
        Dim Command As SqlCommand = Report.PrepareLoadCommand(Connection)
        Command.Parameters("@Name").Value = Name
        Command.Parameters("@Type").Value = "Report"
        Dim Reader As SqlDataReader = Command.ExecuteReader
        Dim Result As Boolean = Reader.Read
        Reader.Close()
        Return Result
    End Function

    Public Shared Sub Rename(ByVal Connection As SqlConnection, ByVal Name As String, ByVal NewName As String)
        Dim Command As SqlCommand = Connection.CreateCommand
        With Command
            .CommandText = "UPDATE [Option] SET Name = @NewName, LastModifiedDate = GETDATE() WHERE Name = @Name And Type = @Type"
            .CommandType = CommandType.Text
            .Parameters.Add("@Name", SqlDbType.VarChar, 50)
            .Parameters("@Name").Value = Name
            .Parameters.Add("@Type", SqlDbType.VarChar, 20)
            .Parameters("@Type").Value = "Report"
            .Parameters.Add("@NewName", SqlDbType.VarChar, 50)
            .Parameters("@NewName").Value = NewName
            .ExecuteNonQuery()
        End With
    End Sub
End Class
End Namespace
