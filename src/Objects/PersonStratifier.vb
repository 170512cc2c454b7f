' Holds one person-to-stratifier value and moves it between the PersonStratifier table and XML.
' PrepareInsertCommand builds a parameterized insert once; Insert then refills its three
' parameters from the fields and executes it, so one command can be reused for many objects on the
' same connection. Load fills the fields from a reader already positioned on a row.
Imports System.Xml.Serialization
Imports System.Xml

Namespace Objects

    <Serializable()> _
    Public Class PersonStratifier

        Private mPersonId As String = ""
        Private mStratifierId As Int32
        Private mValue As String = ""

        <XmlElement(ElementName:="PersonID")> _
        Public Property PersonId() As String
            Get
                Return mPersonId
            End Get
            Set(ByVal Value As String)
                mPersonId = Value
            End Set
        End Property

        <XmlElement(ElementName:="StratifierID")> _
        Public Property StratifierId() As Int32
            Get
                Return mStratifierId
            End Get
            Set(ByVal Value As Int32)
                mStratifierId = Value
            End Set
        End Property

        ''' <summary>
        ''' Has no XmlElement attribute, so XML serialization uses the property name itself as the
        ''' element name.
        ''' </summary>
        Public Property Value() As String
            Get
                Return mValue
            End Get
            Set(ByVal Value As String)
                mValue = Value
            End Set
        End Property

        Public Shared Function PrepareInsertCommand(ByVal connection As SqlClient.SqlConnection) As SqlClient.SqlCommand
            If connection Is Nothing Then Throw New ArgumentNullException("connection")

            Dim command As SqlClient.SqlCommand = connection.CreateCommand()
            ' No column list is given, so the table's columns must be person ID, stratifier ID and
            ' value in that order.
            command.CommandText = "INSERT INTO PersonStratifier VALUES(@PersonId,@StratifierId,@Value)"
            command.CommandType = CommandType.Text

            command.Parameters.Add("@PersonId", SqlDbType.VarChar, 15)
            command.Parameters.Add("@StratifierId", SqlDbType.Int)
            command.Parameters.Add("@Value", SqlDbType.VarChar, 15)

            Return command
        End Function

        Public Sub Insert(ByVal command As SqlClient.SqlCommand)
            If command Is Nothing Then Throw New ArgumentNullException("command")

            command.Parameters("@PersonId").Value = mPersonId
            command.Parameters("@StratifierId").Value = mStratifierId
            command.Parameters("@Value").Value = mValue

            command.ExecuteNonQuery()
        End Sub

        Public Sub Load(ByVal reader As SqlClient.SqlDataReader)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            ' Columns are read by ordinal, so the query must return person ID, stratifier ID and
            ' value at positions 0 to 2; GetString throws if either string column is NULL.
            mPersonId = reader.GetString(0)
            mStratifierId = reader.GetInt32(1)
            mValue = reader.GetString(2)

        End Sub

    End Class

End Namespace
