' Stand-in for System.Data.SqlClient.SqlParameter and SqlParameterCollection: the named values of a
' command. Each value is converted as SQL Server's client would send it for its SqlDbType (or for
' the value's own type with AddWithValue) into what SQLite stores: integers, 1/0 for bit, doubles,
' text, and datetime as text 'yyyy-MM-dd HH:mm:ss[.fff]'.
Imports System.Globalization

Namespace Global.System.Data.SqlClient

    ''' <summary>
    ''' One named value of a command.
    ''' </summary>
    Public Class SqlParameter

        Private ReadOnly mName As String
        Private ReadOnly mType As Nullable(Of SqlDbType)
        Private ReadOnly mSize As Integer
        Private mValue As Object
        Private mPrecision As Byte
        Private mScale As Byte

        ''' <summary>
        ''' A parameter with a name, an optional type (Nothing: taken from the value) and a size.
        ''' </summary>
        Friend Sub New(ByVal name As String, ByVal kind As Nullable(Of SqlDbType), ByVal size As Integer)
            mName = name
            mType = kind
            mSize = size
        End Sub

        ''' <summary>
        ''' The name, e.g. "@PersonID".
        ''' </summary>
        Friend ReadOnly Property ParameterName() As String
            Get
                Return mName
            End Get
        End Property

        ''' <summary>
        ''' The value sent; DBNull.Value sends NULL.
        ''' </summary>
        Public Property Value() As Object
            Get
                Return mValue
            End Get
            Set(ByVal value As Object)
                mValue = value
            End Set
        End Property

        ''' <summary>
        ''' The precision of a decimal parameter.
        ''' </summary>
        Public Property Precision() As Byte
            Get
                Return mPrecision
            End Get
            Set(ByVal value As Byte)
                mPrecision = value
            End Set
        End Property

        ''' <summary>
        ''' The scale of a decimal parameter.
        ''' </summary>
        Public Property Scale() As Byte
            Get
                Return mScale
            End Get
            Set(ByVal value As Byte)
                mScale = value
            End Set
        End Property

        ''' <summary>
        ''' The value as SQLite is to store it. A value never set fails as on SQL Server (8178);
        ''' text longer than the size is cut to it, as the client does; a date before 1753 does not
        ''' fit a datetime.
        ''' </summary>
        Friend Function Bound(ByVal sql As String) As Object
            Dim v As Object = mValue
            If v Is Nothing Then Throw New SqlException(8178, "The parameterized query '" & sql & "' expects the parameter '" & mName & "', which was not supplied.")
            If TypeOf v Is DBNull Then Return v
            Dim kind As SqlDbType
            If mType.HasValue Then
                kind = mType.Value
            ElseIf TypeOf v Is Boolean Then
                kind = SqlDbType.Bit
            ElseIf TypeOf v Is Date Then
                kind = SqlDbType.DateTime
            ElseIf TypeOf v Is Double Or TypeOf v Is Single Or TypeOf v Is Decimal Then
                kind = SqlDbType.Float
            ElseIf TypeOf v Is String Or TypeOf v Is Char Then
                kind = SqlDbType.VarChar
            Else
                kind = SqlDbType.BigInt
            End If
            Select Case kind
                Case SqlDbType.Int, SqlDbType.SmallInt, SqlDbType.TinyInt, SqlDbType.BigInt
                    Return Convert.ToInt64(v)
                Case SqlDbType.Bit
                    Return If(Convert.ToBoolean(v), 1L, 0L)
                Case SqlDbType.Float, SqlDbType.Real, SqlDbType.Decimal, SqlDbType.Money
                    Return Convert.ToDouble(v)
                Case SqlDbType.DateTime, SqlDbType.SmallDateTime
                    Dim d As Date = Convert.ToDateTime(v)
                    If d.Year < 1753 Then Throw New SqlTypes.SqlTypeException("SqlDateTime overflow. Must be between 1/1/1753 12:00:00 AM and 12/31/9999 11:59:59 PM.")
                    Return d.ToString("yyyy-MM-dd HH:mm:ss.FFF", CultureInfo.InvariantCulture)
                Case Else
                    Dim s As String = Convert.ToString(v, CultureInfo.InvariantCulture)
                    If mSize > 0 AndAlso s.Length > mSize Then s = s.Substring(0, mSize)
                    Return s
            End Select
        End Function

    End Class

    ''' <summary>
    ''' The parameters of a command, found by name without regard to case.
    ''' </summary>
    Public Class SqlParameterCollection

        Private ReadOnly mList As New Collections.Generic.List(Of SqlParameter)

        ''' <summary>
        ''' Adds a parameter of the given type.
        ''' </summary>
        Public Function Add(ByVal parameterName As String, ByVal sqlDbType As SqlDbType) As SqlParameter
            Return Add(parameterName, sqlDbType, 0)
        End Function

        ''' <summary>
        ''' Adds a parameter of the given type and size.
        ''' </summary>
        Public Function Add(ByVal parameterName As String, ByVal sqlDbType As SqlDbType, ByVal size As Integer) As SqlParameter
            Dim p As New SqlParameter(parameterName, sqlDbType, size)
            mList.Add(p)
            Return p
        End Function

        ''' <summary>
        ''' Adds a parameter typed by its value.
        ''' </summary>
        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlParameter
            Dim p As New SqlParameter(parameterName, Nothing, 0)
            p.Value = value
            mList.Add(p)
            Return p
        End Function

        ''' <summary>
        ''' The parameter of the given name.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal parameterName As String) As SqlParameter
            Get
                Dim p As SqlParameter = Find(parameterName)
                If p Is Nothing Then Throw New IndexOutOfRangeException("An SqlParameter with ParameterName '" & parameterName & "' is not contained by this SqlParameterCollection.")
                Return p
            End Get
        End Property

        ''' <summary>
        ''' The parameter of the given name, or Nothing.
        ''' </summary>
        Friend Function Find(ByVal parameterName As String) As SqlParameter
            For Each p As SqlParameter In mList
                If String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase) Then Return p
            Next
            Return Nothing
        End Function

    End Class

End Namespace
