' Carries a person ID, cell ID, calendar period, age category, optional group ID and a person-day
' count, and writes or reads them as one HistoryCell row. PrepareInsertCommand builds a reusable
' command once; Insert then fills its parameters from this object and executes it. Load rebuilds
' an object from a reader row in the same column order. A GroupId of 0 stands for a NULL group in
' both directions.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Namespace Objects
#Region " HistoryCell.vb "
    <Serializable()> _
    Public Class HistoryCell

        Private mPersonId As String
        Private mCellId As Integer
        Private mCalendarPeriod As Integer
        Private mAgeCategory As Integer
        Private mGroupId As Long
        Private mPersonDays As Integer

        ''' <remarks>Default constructor</remarks>
        Public Sub New()

        End Sub

        <XmlElement(ElementName:="PersonID")> _
        Public Property PersonId() As String
            Get
                Return Me.mPersonId
            End Get
            Set(ByVal Value As String)
                Me.mPersonId = Value
            End Set
        End Property

        <XmlElement(ElementName:="CellID")> _
        Public Property CellId() As Integer
            Get
                Return Me.mCellId
            End Get
            Set(ByVal Value As Integer)
                Me.mCellId = Value
            End Set
        End Property

        <XmlElement(ElementName:="GroupID")> _
        Public Property GroupId() As Long
            Get
                Return Me.mGroupId
            End Get
            Set(ByVal Value As Long)
                Me.mGroupId = Value
            End Set
        End Property

        Public Property AgeCategory() As Integer
            Get
                Return Me.mAgeCategory
            End Get
            Set(ByVal Value As Integer)
                Me.mAgeCategory = Value
            End Set
        End Property

        Public Property CalendarPeriod() As Integer
            Get
                Return Me.mCalendarPeriod
            End Get
            Set(ByVal Value As Integer)
                Me.mCalendarPeriod = Value
            End Set
        End Property

        Public Property PersonDays() As Integer
            Get
                Return Me.mPersonDays
            End Get
            Set(ByVal Value As Integer)
                Me.mPersonDays = Value
            End Set
        End Property

        ''' <remarks>
        ''' Create a SqlCommand to insert a new history cell record into the 
        ''' study's HistoryCell table with the following parameters:
        ''' @PersonId, @CellId, @CalPdId, @AgeCatId, @GroupId, @PersonDays
        ''' </remarks>
        Public Shared Function PrepareInsertCommand(ByVal connection As SqlConnection) As SqlCommand
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            Dim command As SqlCommand = connection.CreateCommand
            ' The explicit column list makes this insert independent of the table's physical
            ' column order, unlike the History and HistoryStratifier inserts.
            command.CommandText = "INSERT INTO HistoryCell(PersonID,CellID,CalPdID,AgeCatID,GroupID,PersonDays) " _
                & "VALUES(@PersonId,@CellId,@CalPdId,@AgeCatId,@GroupId,@PersonDays)"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@PersonId", SqlDbType.VarChar, 15)
            command.Parameters.Add("@CellId", SqlDbType.Int)
            command.Parameters.Add("@CalPdId", SqlDbType.Int)
            command.Parameters.Add("@AgeCatId", SqlDbType.Int)
            ' BigInt so the full Long range of GroupId fits.
            command.Parameters.Add("@GroupId", SqlDbType.BigInt)
            command.Parameters.Add("@PersonDays", SqlDbType.Int)
            Return command
        End Function

        ''' <remarks>
        ''' Insert a new record into the study's HistoryCell table using 
        ''' 'command' as the SqlInsertCommand.  'command' must be created 
        ''' using PrepareInsertCommand
        ''' </remarks>
        Public Sub Insert(ByVal command As SqlClient.SqlCommand)
            If command Is Nothing Then
                Throw New ArgumentNullException("command")
            End If
            command.Parameters.Item("@PersonId").Value = Me.mPersonId
            command.Parameters.Item("@CellId").Value = Me.mCellId
            command.Parameters.Item("@CalPdId").Value = Me.mCalendarPeriod
            command.Parameters.Item("@AgeCatId").Value = Me.mAgeCategory
            ' 0 is written as NULL and Load turns NULL back into 0, so a real group ID of 0 cannot
            ' be stored as distinct from no group.
            If mGroupId = 0 Then
                command.Parameters.Item("@GroupId").Value = DBNull.Value
            Else
                command.Parameters.Item("@GroupId").Value = Me.mGroupId
            End If
            command.Parameters.Item("@PersonDays").Value = Me.mPersonDays
            ' The command is reused across cells, and every parameter is overwritten above, so no
            ' value carries over from the previous row.
            command.ExecuteNonQuery()
        End Sub

        ''' <remarks>
        ''' Initialize a new HistoryCell object from the states of the current
        ''' data record of the specified reader.
        ''' </remarks>
        Public Sub Load(ByVal reader As SqlClient.SqlDataReader)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' The select must return PersonID, CellID, CalPdID, AgeCatID, GroupID and PersonDays
            ' in that order. Only GroupID may be NULL; a NULL in any other column makes its Get
            ' call throw.
            Me.mPersonId = reader.GetString(0)
            Me.mCellId = reader.GetInt32(1)
            Me.mCalendarPeriod = reader.GetInt32(2)
            Me.mAgeCategory = reader.GetInt32(3)
            If reader.IsDBNull(4) Then
                Me.mGroupId = 0
            Else
                Me.mGroupId = reader.GetInt64(4)
            End If
            Me.mPersonDays = reader.GetInt32(5)
        End Sub

    End Class
#End Region

End Namespace
