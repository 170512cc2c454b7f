' Stores per-user preferences (the recent studies list and two show flags) as XML in the system
' database's [Option] table, one row per Windows account name with Type "System". ExportXml makes
' the text that Insert and Update write to Definition, and Load parses it back with ImportXml.
' Load takes LastModifiedDate from its own column, because that property is left out of the XML.
' The Prepare functions build parameterised commands, and the Command overloads fill and run one,
' so a prepared command can be reused.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.IO
Imports System.Security.Permissions
Imports System.Security.Principal

Namespace Objects
<Serializable()> Public Class SystemOptions

  Public Sub New()
  End Sub

  Private mShowReleaseNotes As Boolean
  Private mShowWelcome As Boolean
  Private mRecentStudies As New ArrayList
  Private mLastModifiedDate As Date

  ''' <summary>
  ''' Lets the serializer write each list entry as a string element.
  ''' </summary>
  <XmlArrayItem(Type:=GetType(String))> _
  Public Property RecentStudies() As ArrayList
    Get
      Return mRecentStudies
    End Get
    Set(ByVal Value As ArrayList)
      mRecentStudies = Value
    End Set
  End Property

  Public Property ShowReleaseNotes() As Boolean
    Get
      Return mShowReleaseNotes
    End Get
    Set(ByVal Value As Boolean)
      mShowReleaseNotes = Value
    End Set
  End Property


  Public Property ShowWelcome() As Boolean
    Get
      Return mShowWelcome
    End Get
    Set(ByVal Value As Boolean)
      mShowWelcome = Value
    End Set
  End Property

  ''' <summary>
  ''' Not in the XML; Load sets it from the row's date column, which Insert and Update fill with the
  ''' server's GETDATE().
  ''' </summary>
  <XmlIgnore()> Public Property LastModifiedDate() As Date
    Get
      Return mLastModifiedDate
    End Get
    Set(ByVal Value As Date)
      mLastModifiedDate = Value
    End Set
  End Property

  Public Function ExportXml() As String
    'create serializer
    Dim Serializer As New XmlSerializer(Me.GetType)
    Dim StringWriter As New StringWriter

    'serialize following options
    Try
      Serializer.Serialize(StringWriter, Me)
    Catch ex As Exception
      Console.WriteLine(ex.Message)
    End Try
    Return StringWriter.ToString
  End Function

  ''' <summary>
  ''' Returns Object, which Load assigns to a SystemOptions variable.
  ''' </summary>
  Public Shared Function ImportXml(ByVal xml As String)
    'create serializer
    Dim Serializer As New XmlSerializer(GetType(SystemOptions))
    Dim StringReader As New StringReader(xml)

    Return Serializer.Deserialize(StringReader)
  End Function

  Public Shared Function PrepareLoadCommand(ByVal SystemConnection As SqlConnection) As SqlCommand
    Dim Command As SqlCommand
    Command = SystemConnection.CreateCommand()
    ' Column order matters: Load(reader) reads the XML at ordinal 2 and the date at ordinal 3.
    Command.CommandText = "SELECT Name, Type, Definition, LastModifiedDate FROM [Option] WHERE Name = @Name And Type = @Type"
    Command.CommandType = CommandType.Text
    Command.Parameters.Add("@Name", SqlDbType.VarChar, 50)
    Command.Parameters.Add("@Type", SqlDbType.VarChar, 20)
    Return Command
  End Function

  Public Shared Function PrepareInsertCommand(ByVal SystemConnection As SqlConnection) As SqlCommand
    Dim Command As SqlCommand
    Command = SystemConnection.CreateCommand()
    Command.CommandText = "INSERT INTO [Option](Name, Type, Definition, LastModifiedDate) VALUES(@Name,@Type,@Definition,GETDATE())"
    Command.CommandType = CommandType.Text
    Command.Parameters.Add("@Name", SqlDbType.VarChar, 50)
    Command.Parameters.Add("@Type", SqlDbType.VarChar, 20)
    Command.Parameters.Add("@Definition", SqlDbType.Text)
    Return Command
  End Function

  Public Shared Function PrepareUpdateCommand(ByVal SystemConnection As SqlConnection) As SqlCommand
    Dim Command As SqlCommand
    Command = SystemConnection.CreateCommand()
    Command.CommandText = "UPDATE [Option] SET Definition = @Definition, LastModifiedDate = GETDATE() WHERE Name = @Name And Type = @Type"
    Command.CommandType = CommandType.Text
    Command.Parameters.Add("@Name", SqlDbType.VarChar, 50)
    Command.Parameters.Add("@Type", SqlDbType.VarChar, 20)
    Command.Parameters.Add("@Definition", SqlDbType.Text)
    Return Command
  End Function

  ''' <summary>
  ''' The row key is the current process's Windows account name plus Type "System"; Definition gets
  ''' a fresh export.
  ''' </summary>
  Public Sub Insert(ByVal Command As SqlCommand)
    Command.Parameters("@Name").Value = WindowsIdentity.GetCurrent.Name
    Command.Parameters("@Type").Value = "System"
    Command.Parameters("@Definition").Value = ExportXml()
    Command.ExecuteNonQuery()
  End Sub

  Public Sub Insert(ByVal SystemConnection As SqlConnection)
    Dim Command As SqlCommand
    Command = PrepareInsertCommand(SystemConnection)
    Insert(Command)
  End Sub

  ''' <summary>
  ''' Uses the same key as Insert. If no row matches, ExecuteNonQuery changes nothing and raises no
  ''' error.
  ''' </summary>
  Public Sub Update(ByVal Command As SqlCommand)
    Command.Parameters("@Name").Value = WindowsIdentity.GetCurrent.Name
    Command.Parameters("@Type").Value = "System"
    Command.Parameters("@Definition").Value = ExportXml()
    Command.ExecuteNonQuery()
  End Sub

  Public Sub Update(ByVal Connection As SqlConnection)
    Dim Command As SqlCommand = PrepareUpdateCommand(Connection)
    Update(Command)
  End Sub

  ''' <summary>
  ''' The reader must be on a row laid out as in PrepareLoadCommand.
  ''' </summary>
  Public Shared Function Load(ByVal Reader As SqlDataReader) As SystemOptions
    Dim Options As SystemOptions = SystemOptions.ImportXml(Reader.GetString(2))
    Options.LastModifiedDate = Reader.GetDateTime(3)
    Return Options
  End Function

  Public Shared Function Load(ByVal Connection As SqlConnection) As SystemOptions
    Dim Command As SqlCommand = Report.PrepareLoadCommand(Connection)
    Command.Parameters("@Name").Value = WindowsIdentity.GetCurrent.Name
    Command.Parameters("@Type").Value = "System"
    Dim Result As SystemOptions
    Dim Reader As SqlDataReader
    Reader = Command.ExecuteReader
    Try
      ' A user with no row gets a new SystemOptions with both flags False and an empty recent
      ' list, never Nothing.
      If Reader.Read Then
        Result = Load(Reader)
      Else
        Result = New SystemOptions
      End If
    Finally
      ' The reader is closed even if parsing the XML throws.
      Reader.Close()
    End Try
    Return Result
  End Function

  ''' <summary>
  ''' True when a row is read for the current account name and Type "System"; the reader is closed
  ''' before returning.
  ''' </summary>
  Public Shared Function Exists(ByVal Connection As SqlConnection) As Boolean
    Dim Command As SqlCommand = ImportOptions.PrepareLoadCommand(Connection)
    Command.Parameters("@Name").Value = WindowsIdentity.GetCurrent.Name
    Command.Parameters("@Type").Value = "System"
    Dim Reader As SqlDataReader
    Exists = False
    Reader = Command.ExecuteReader
    If Reader.Read Then
      Exists = True
    End If
    Reader.Close()
  End Function

End Class
End Namespace
