' Holds the value of one stratifier for one history, stored as either a number or a short string,
' and carries it between the HistoryStratifier table and XML. The row keeps the two kinds in
' separate DoubleValue and StringValue columns, with one of them filled. Insert picks the column
' from the runtime type of Value, and Load picks the type from which column is NULL. Value,
' StringValue and DoubleValue all read and write the same single field.
Imports System.Data
Imports System.Data.SqlClient
Imports System.xml.Serialization
Namespace Objects
#Region " HistoryStratifier.VB "
    <Serializable()> _
    Public Class HistoryStratifier

        Private mHistoryId As Integer
        Private mStratifierId As Integer
        ''' <summary>
        ''' Holds a Double or a String; Insert handles only these two types.
        ''' </summary>
        Private mValue As Object

        ''' <remarks>Default constructor</remarks>
        Public Sub New()

        End Sub

        ''' <remarks>
        ''' Initialize a new HistoryStratifier object from the states of the current
        ''' data record of the specified reader and set Value to a string or double
        ''' value.
        ''' </remarks>
        Public Sub New(ByVal reader As SqlDataReader)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            Me.Load(reader)
        End Sub

        <XmlElement(ElementName:="HistoryID")> _
        Public Property HistoryId() As Integer
            Get
                Return Me.mHistoryId
            End Get
            Set(ByVal Value As Integer)
                Me.mHistoryId = Value
            End Set
        End Property

        <XmlElement(ElementName:="StratifierID")> _
        Public Property StratifierId() As Integer
            Get
                Return Me.mStratifierId
            End Get
            Set(ByVal Value As Integer)
                Me.mStratifierId = Value
            End Set
        End Property

        Public Property Value() As Object
            Get
                Return Me.mValue
            End Get
            Set(ByVal Value As Object)
                mValue = Value
            End Set
        End Property

        Public Property StringValue() As String
            Get
                Return mValue
            End Get
            Set(ByVal Value As String)
                mValue = Value
            End Set
        End Property

        Public Property DoubleValue() As Double
            Get
                ' Returns 0 when no value is set or the value is a string, so 0 here cannot be
                ' told apart from an unset or text value.
                If Not mValue Is Nothing AndAlso mValue.GetType Is GetType(Double) Then
                    Return mValue
                Else
                    Return 0
                End If
            End Get
            Set(ByVal Value As Double)
                ' Setting through DoubleValue stores a boxed Double, which Insert then sends to
                ' the DoubleValue column.
                mValue = Value
            End Set
        End Property

        Public Function ExportXml() As String
            Dim serializer As XmlSerializer
            serializer = New XmlSerializer(Me.GetType())
            Dim output As New System.IO.StringWriter
            serializer.Serialize(output, Me)
            ' The output begins with an XML declaration, which HistoryStratifierList.ExportXml
            ' strips.
            Return output.ToString
        End Function

        ''' <remarks>
        ''' Create a SqlCommand to insert a new history stratifier record into the 
        ''' study's HistoryStratifier table with the following parameters:
        ''' @HistoryId, @StratifierId, @DoubleValue, @StringValue
        ''' </remarks>
        Public Shared Function PrepareInsertCommand( _
                ByVal connection As SqlConnection _
                ) As SqlCommand
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            Dim command As SqlClient.SqlCommand = connection.CreateCommand
            ' VALUES binds by position, so the table's columns must be in the order history ID,
            ' stratifier ID, double value, string value.
            command.CommandText = "INSERT INTO HistoryStratifier" & _
                " VALUES(@HistoryId,@StratifierId,@DoubleValue,@StringValue)"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@HistoryId", SqlDbType.Int)
            command.Parameters.Add("@StratifierId", SqlDbType.Int)
            command.Parameters.Add("@DoubleValue", SqlDbType.Float)
            command.Parameters.Add("@StringValue", SqlDbType.VarChar, 10)
            Return command
        End Function

        ''' <remarks>
        ''' Insert a new history stratifier record into the study's HistoryStratifier table 
        ''' using 'command' as the SqlInsertCommand.  'command' must be created 
        ''' using PrepareInsertCommand
        ''' </remarks>
        Public Sub Insert(ByVal command As SqlClient.SqlCommand)
            If command Is Nothing Then
                Throw New ArgumentNullException("command")
            End If
            command.Parameters.Item("@HistoryId").Value = Me.mHistoryId
            command.Parameters.Item("@StratifierId").Value = Me.mStratifierId
            ' The column not in use is set to DBNull, so a reused command does not keep the
            ' previous record's value there, and Load can recover the type from which column is
            ' NULL. Example: Value 2.5 writes (2.5, NULL) and Value "M" writes (NULL, "M").
            If mValue.GetType Is System.Type.GetType("System.Double") Then
                command.Parameters.Item("@StringValue").Value = DBNull.Value
                command.Parameters.Item("@DoubleValue").Value = mValue
            ElseIf mValue.GetType Is System.Type.GetType("System.String") Then
                command.Parameters.Item("@StringValue").Value = mValue
                command.Parameters.Item("@DoubleValue").Value = DBNull.Value
            End If
            command.ExecuteNonQuery()
        End Sub

        ''' <remarks>
        ''' Initialize a new HistoryStratifier object from the states of the current
        ''' data record of the specified reader.
        ''' </remarks>
        Public Sub Load(ByVal reader As SqlClient.SqlDataReader)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            Me.mHistoryId = reader.GetInt32(0)
            Me.mStratifierId = reader.GetInt32(1)
            ' A NULL DoubleValue means the value was stored as a string, so column 3 is read
            ' instead.
            If reader.IsDBNull(2) Then
                mValue = reader.GetString(3)
            Else
                mValue = reader.GetDouble(2)
            End If
        End Sub

    End Class
#End Region

End Namespace
