' Categories of a stratifier stored in the FixedCategory table, and a sorted collection that loads
' them. A FixedCategory holds a stratifier id, a category id and a text value. It is filled from a
' reader row with columns in the order StratifierID, CategoryID, CategoryValue. It is saved
' through a command built once by PrepareInsertCommand and reused by Insert for each object.
' FixedCategoryCollection runs the matching SELECT and adds one object per row, keyed either by
' stratifier and text or by category id, depending on which Load is called.
Imports System.Data.SqlClient

Namespace Objects
Public Class FixedCategory
    Implements ICategory

#Region " Constructors "
    Public Sub New(ByVal reader As SqlDataReader)
        MyBase.New()

        ' Reads the reader's current row, so Read must already have returned True.
        Load(reader)
    End Sub

    Public Sub New()

        MyBase.New()

        ' Starts with empty text so Description and ToString do not return Nothing before a value
        ' is assigned.
        mCategory = ""

    End Sub
#End Region

#Region " Public Properties "
    Public Property Id() As Integer Implements ICategory.Id

        Get
            Return mId
        End Get

        Set(ByVal Value As Integer)
            mId = Value

        End Set

    End Property

    Public Property StratifierId() As Integer

        Get
            Return mStratifierId
        End Get

        Set(ByVal Value As Integer)
            mStratifierId = Value

        End Set

    End Property

    Public Property Description() As String Implements ICategory.Description

        Get
            Return mCategory
        End Get

        Set(ByVal Value As String)
            mCategory = Value

        End Set

    End Property
#End Region

#Region " Public Methods "
    Public Overrides Function ToString() As String

        Return mCategory

    End Function

    ' Prepare the insert command.
    Public Shared Function PrepareInsertCommand(ByVal connection As SqlConnection) As SqlCommand

        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If

        Dim command As SqlCommand = connection.CreateCommand()

        ' Parameter values are left unset here; Insert fills them from each object, so one command
        ' can insert many rows.
        command.CommandText = "INSERT INTO FixedCategory(StratifierID,CategoryID,CategoryValue) VALUES(@StratifierID,@Id,@CategoryValue)"
        command.CommandType = CommandType.Text
        command.Parameters.Add("@Id", SqlDbType.Int)
        command.Parameters.Add("@StratifierId", SqlDbType.Int)
        command.Parameters.Add("@CategoryValue", SqlDbType.VarChar, 10)
        Return command

    End Function

    ' Save the current category record to the database.
    Public Sub Insert(ByVal command As SqlCommand)

        If command Is Nothing Then
            Throw New ArgumentNullException("command")
        End If

        ' The command must come from PrepareInsertCommand so that these parameter names exist.
        command.Parameters("@Id").Value = mId
        command.Parameters("@StratifierId").Value = mStratifierId
        command.Parameters("@CategoryValue").Value = mCategory
        command.ExecuteNonQuery()

    End Sub

    ' Load the category.
    Public Sub Load(ByVal reader As SqlDataReader)

        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If

        ' Column positions are fixed: 0 stratifier, 1 category id, 2 text, matching both SELECTs
        ' below; a NULL CategoryValue makes GetString throw.
        mStratifierId = reader.GetInt32(0)
        mId = reader.GetInt32(1)
        mCategory = reader.GetString(2)

    End Sub

#End Region

#Region " Private Members "
    Private mId As Integer
    Private mStratifierId As Integer
    Private mCategory As String
#End Region

End Class

''' <summary>
''' As a SortedList, Values enumerate in key order, not in the order rows were read.
''' </summary>
Public Class FixedCategoryCollection
    Inherits SortedList

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region " Public Methods "
    Public Sub Load(ByVal connection As SqlConnection)
        If connection Is Nothing Then Throw New ArgumentNullException("connection")

        Dim command As SqlCommand = connection.CreateCommand()
        command.CommandText = "SELECT StratifierID, CategoryID, CategoryValue FROM FixedCategory ORDER BY StratifierID,CategoryID"
        command.CommandType = CommandType.Text

        Dim reader As SqlDataReader = command.ExecuteReader()
        Try
            Do While reader.Read
                Dim category As FixedCategory = New FixedCategory(reader)
                ' The key is the stratifier id, a colon and the text, so stratifier 3 with value
                ' "Male" gives "3:Male"; a second row with the same pair makes Add throw.
                Me.Add(CStr(category.StratifierId) & ":" & category.Description, category)
            Loop
        Finally
            ' Closing in Finally releases the reader even if a row fails to load, so the
            ' connection can run other commands.
            reader.Close()
        End Try
        reader = Nothing


        command = Nothing

    End Sub

    ''' <summary>
    ''' Loads one stratifier's categories keyed by integer category id, so Values come out in
    ''' ascending id order.
    ''' </summary>
    Public Sub Load(ByVal connection As SqlConnection, ByVal stratifierId As Integer)

        Dim command As SqlCommand = connection.CreateCommand()
        command.CommandText = "SELECT StratifierID, CategoryID, CategoryValue FROM FixedCategory WHERE StratifierID = @StratifierID ORDER BY CategoryID"
        command.CommandType = CommandType.Text
        command.Parameters.Add("@StratifierId", SqlDbType.Int)
        command.Parameters("@StratifierId").Value = stratifierId

        Dim reader As SqlDataReader = command.ExecuteReader()
        Do While reader.Read
            Dim category As FixedCategory = New FixedCategory(reader)
            Me.Add(category.Id, category)
        Loop

        reader.Close()
        reader = Nothing

        command = Nothing

    End Sub

    ''' <summary>
    ''' Linear search over all values for an exact text match; returns the first match in key order,
    ''' or Nothing when none matches.
    ''' </summary>
    Public Function Lookup(ByVal stratifierValue As String) As FixedCategory

        Dim category As FixedCategory

        For Each category In Me.Values
            If category.Description = stratifierValue Then Return category
        Next

        Return Nothing

    End Function

#End Region

End Class
End Namespace
