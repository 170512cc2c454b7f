Imports System.Data
Imports System.Data.SqlClient
Namespace Objects


#Region " Gender.vb "

    ''' <summary>
    ''' Represents a row of the GenderCategory table. Only Id is mapped to ICategory.
    ''' </summary>
    Public Class Gender
        Implements ICategory
        Private mId As Integer
        Private mDescription As String

        Public Sub New()
            MyBase.New()
        End Sub

        'Initialize a new Gender object from the states of the current
        'data record of the specified reader.
        Public Sub New(ByVal reader As SqlDataReader)
            Me.Load(reader)
        End Sub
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


        'Initialize a new Gender object from the states of the current
        'data record of the specified reader.
        Public Sub Load(ByVal reader As SqlDataReader)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' Reads by column position. The query must select GenCatID and then Description, as
            ' GenderCollection.Load does.
            mId = reader.GetInt32(0)
            mDescription = reader.GetString(1)
        End Sub

        'Create a SqlCommand to insert a new gender category into the study's 
        'GenderCategory table with the following parameters:
        '@GenCatId, @Description
        Public Shared Function PrepareInsertCommand(ByVal connection As SqlConnection) As SqlCommand
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            Dim command As SqlCommand = connection.CreateCommand
            ' Because the column list is explicit, any other columns of GenderCategory are left to
            ' the table.
            command.CommandText = "INSERT INTO GenderCategory(GenCatId,Description) VALUES(@GenCatId, @Description)"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@GenCatId", SqlDbType.Int)
            command.Parameters.Add("@Description", SqlDbType.VarChar, 50)
            Return command
        End Function

        ''' <remarks>Inserts a new record into the study's GenderCategory table </remarks>
        Public Sub Insert(ByVal command As SqlCommand)
            If command Is Nothing Then
                Throw New ArgumentNullException("command")
            End If
            command.Parameters.Item("@GenCatId").Value = Me.mId
            command.Parameters.Item("@Description").Value = Me.mDescription
            command.ExecuteNonQuery()
        End Sub

        Public Overrides Function ToString() As String
            ' This is the display text in lists. It is Nothing when no description was set.
            Return Me.mDescription
        End Function
    End Class
#End Region

End Namespace
