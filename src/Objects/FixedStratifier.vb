Imports System.Collections.Hashtable

Namespace Objects

#Region "FixedStratifier.vb"

    ''' <summary>
    ''' Represents a person characteristic which does not change within a study 
    ''' (e.g. cohort name) and is stored in the study database.
    ''' </summary>
    Public Class FixedStratifier
        Implements IStratifier

        Private mName As String
        Private mId As Integer
        Private mDescription As String
        Private mStratify As Boolean

        ''' <remarks>
        ''' Initialize a new FixedStratifier object from the states of the current
        ''' data record of the specified reader.
        ''' </remarks>
        Public Sub New(ByVal reader As SqlClient.SqlDataReader)
            ' Loads field values by column position. The reader's current row must hold
            ' StratifierID, Name, Description and Stratify in that order.
            Me.Load(reader)
        End Sub

        ''' <remarks>
        ''' Initialize a new FixedStratifier object with empty name.
        ''' </remarks>
        Public Sub New()
            ' These are empty strings rather than Nothing. A parameter whose Value is Nothing
            ' counts as not supplied, so Insert would fail unless Name and Description were set
            ' first.
            mName = ""
            mDescription = ""
        End Sub

        Public Property Name() As String Implements IStratifier.Name
            Get
                Return Me.mName
            End Get
            Set(ByVal Value As String)
                Me.mName = Value
            End Set
        End Property

        Public Property Id() As Integer Implements IStratifier.Id
            Get
                Return Me.mId
            End Get
            Set(ByVal Value As Integer)
                Me.mId = Value
            End Set
        End Property

        Public Property Description() As String Implements IStratifier.Description
            Get
                Return Me.mDescription
            End Get
            Set(ByVal Value As String)
                Me.mDescription = Value
            End Set
        End Property

        ''' <summary>
        ''' Stratify is not part of IStratifier, so code that works only through the interface
        ''' cannot read or set it.
        ''' </summary>
        Public Property Stratify() As Boolean
            Get
                Return Me.mStratify
            End Get
            Set(ByVal Value As Boolean)
                Me.mStratify = Value
            End Set
        End Property

        ''' <remarks>
        ''' Returns the description of the fixed stratifier.
        ''' </remarks>
        Public Overrides Function ToString() As String
            ' Returns the description, not the name, wherever the object is shown as text.
            Return mDescription
        End Function

        ''' <remarks>
        ''' Create a SqlCommand to insert a new stratifier into the study's 
        ''' FixedStratifier table with the following parameters:
        ''' @Id, @Name, @Description, @Stratify
        ''' </remarks>
        Public Shared Function PrepareInsertCommand( _
                ByVal connection As SqlClient.SqlConnection _
                ) As SqlClient.SqlCommand
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            Dim command As SqlClient.SqlCommand = connection.CreateCommand
            ' There is no column list, so the four values must follow the column order of the
            ' FixedStratifier table itself. Adding or reordering a column there breaks this
            ' insert.
            command.CommandText = "INSERT INTO FixedStratifier VALUES(@Id,@Name,@Description,@Stratify)"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@Id", SqlDbType.Int)
            ' Keep these sizes in step with the table and with the parameters in
            ' PrepareUpdateCommand.
            command.Parameters.Add("@Name", SqlDbType.VarChar, 15)
            command.Parameters.Add("@Description", SqlDbType.VarChar, 50)
            command.Parameters.Add("@Stratify", SqlDbType.Bit)
            Return command
        End Function

        ''' <remarks>
        ''' Create a SqlCommand to update an existing stratifier in the study's 
        ''' FixedStratifier table with the following parameters:
        ''' @Id, @Name, @Description, @Stratify
        ''' </remarks>
        Public Shared Function PrepareUpdateCommand( _
                ByVal connection As SqlClient.SqlConnection _
                ) As SqlClient.SqlCommand
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            Dim command As SqlClient.SqlCommand = connection.CreateCommand
            ' Only the row whose StratifierID equals Id changes. An Id with no matching row
            ' updates nothing and raises no error.
            command.CommandText = "UPDATE FixedStratifier " _
                & "SET Name = @Name, Description = @Description, " _
                & "Stratify = @Stratify " _
                & "WHERE StratifierID = @Id"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@Id", SqlDbType.Int)
            command.Parameters.Add("@Name", SqlDbType.VarChar, 15)
            command.Parameters.Add("@Description", SqlDbType.VarChar, 50)
            command.Parameters.Add("@Stratify", SqlDbType.Bit)
            Return command
        End Function

        ''' <remarks>
        ''' Insert a new record into the study's FixedStratifier using 
        ''' 'command' as the SqlInsertCommand.  'command' must be created 
        ''' using PrepareInsertCommand
        ''' </remarks>
        Public Sub Insert(ByVal command As SqlClient.SqlCommand)
            If command Is Nothing Then
                Throw New ArgumentNullException("command")
            End If
            ' Every parameter is overwritten on each call, so one prepared command can serve many
            ' inserts without values carrying over.
            command.Parameters.Item("@Id").Value = Me.mId
            command.Parameters.Item("@Name").Value = Me.mName
            command.Parameters.Item("@Description").Value = Me.mDescription
            command.Parameters.Item("@Stratify").Value = Me.mStratify
            command.ExecuteNonQuery()
        End Sub

        ''' <remarks>
        ''' Update the existing record in the study's FixedStratifier table
        ''' using 'command' as the SqlUpdateCommand.  'command' must be created 
        ''' using PrepareUpdateCommand
        ''' </remarks>
        Public Sub Update(ByVal command As SqlClient.SqlCommand)
            If command Is Nothing Then
                Throw New ArgumentNullException("command")
            End If
            command.Parameters.Item("@Id").Value = Me.mId
            command.Parameters.Item("@Name").Value = Me.mName
            command.Parameters.Item("@Description").Value = Me.mDescription
            command.Parameters.Item("@Stratify").Value = Me.mStratify
            command.ExecuteNonQuery()
        End Sub

        ''' <remarks>
        ''' Initialize a new FixedStratifier object from the states of the current
        ''' data record of the specified reader.
        ''' </remarks>
        Public Sub Load(ByVal reader As SqlClient.SqlDataReader)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' GetString throws on a NULL name or description, so both columns must hold values.
            Me.mId = reader.GetInt32(0)
            Me.mName = reader.GetString(1)
            Me.mDescription = reader.GetString(2)
            Me.mStratify = reader.GetBoolean(3)
        End Sub

        ''' <remarks>
        ''' Retrieve a hashtable of FixedCategories with distinct descriptions
        ''' for a given FixedStratifier from the specified connection.  The categories
        ''' are keyed from 1 in the order of their descriptions.
        ''' </remarks>
        Public Function GetDistinctCategories( _
                ByVal connection As SqlClient.SqlConnection _
                ) As Hashtable
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            Dim command As SqlClient.SqlCommand = connection.CreateCommand()
            ' Values come from PersonStratifier, so only values actually recorded for persons
            ' become categories.
            command.CommandText = "SELECT DISTINCT StratifierValue " _
                & "FROM PersonStratifier " _
                & "WHERE StratifierID = @Id " _
                & "ORDER BY StratifierValue"
            command.CommandType = CommandType.Text
            command.Parameters.Add("@Id", SqlDbType.Int)
            command.Parameters.Item("@Id").Value = mId
            Dim categories As New Hashtable
            ' The reader stays open until the loop ends. The connection cannot run another command
            ' meanwhile unless it allows multiple active result sets.
            Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
            ' Keys are positions in sort order, not stored ids. With values "A", "B" and "C" the
            ' keys are 1, 2 and 3. A new value "AA" would move B and C to 3 and 4. No rows gives
            ' an empty table.
            Dim key As Integer = 1
            Try
                While reader.Read
                    Dim category As New FixedCategory
                    category.StratifierId = mId
                    category.Description = reader.GetString(0)
                    category.Id = key
                    categories.Add(key, category)
                    key += 1
                End While
            Finally
                reader.Close()
            End Try
            Return categories
        End Function

    End Class

#End Region

End Namespace
