' Stand-in for System.Data.SqlClient.SqlDataReader: the rows of a statement, read from a
' Mono.Data.Sqlite reader. Values are typed as SQL Server's client gives them for the column's
' declared type (int Int32, bigint Int64, smallint Int16, tinyint Byte, bit Boolean, float Double,
' real Single, decimal/numeric Decimal, datetime DateTime, char/varchar/text String); a computed
' column is Int32 for an integer that fits, else as SQLite computed it. The typed getters convert
' that value and fail on NULL as the client does.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    ''' <summary>
    ''' A forward-only reader over the rows of a statement.
    ''' </summary>
    Public Class SqlDataReader
        Inherits Common.DbDataReader

        Private ReadOnly mInner As SqliteDataReader
        Private ReadOnly mCommand As SqliteCommand
        Private ReadOnly mConnection As SqlConnection
        Private ReadOnly mTypes As String()
        Private mClosed As Boolean
        Private mOnRow As Boolean

        ''' <summary>
        ''' A reader over a SQLite reader; types, when given, are the declared column types.
        ''' </summary>
        Friend Sub New(ByVal inner As SqliteDataReader, ByVal command As SqliteCommand, ByVal connection As SqlConnection, ByVal types As String())
            mInner = inner
            mCommand = command
            mConnection = connection
            mTypes = types
            connection.Track(Me, 1)
        End Sub

        ''' <summary>
        ''' Moves to the next row; False after the last.
        ''' </summary>
        Public Overrides Function Read() As Boolean
            mOnRow = mInner.Read()
            Return mOnRow
        End Function

        ''' <summary>
        ''' Closes the reader and frees its connection.
        ''' </summary>
        Public Overrides Sub Close()
            If mClosed Then Return
            mClosed = True
            mInner.Close()
            mCommand.Dispose()
            mConnection.Track(Me, -1)
        End Sub

        ''' <summary>
        ''' True once closed.
        ''' </summary>
        Public Overrides ReadOnly Property IsClosed() As Boolean
            Get
                Return mClosed
            End Get
        End Property

        ''' <summary>
        ''' True when the statement returned rows.
        ''' </summary>
        Public Overrides ReadOnly Property HasRows() As Boolean
            Get
                Return mInner.HasRows
            End Get
        End Property

        ''' <summary>
        ''' The number of columns.
        ''' </summary>
        Public Overrides ReadOnly Property FieldCount() As Integer
            Get
                Return mInner.FieldCount
            End Get
        End Property

        ''' <summary>
        ''' The name of a column.
        ''' </summary>
        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return mInner.GetName(ordinal)
        End Function

        ''' <summary>
        ''' The position of a named column, found without regard to case.
        ''' </summary>
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            For i As Integer = 0 To FieldCount - 1
                If String.Equals(GetName(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        ''' <summary>
        ''' The declared type of a column; empty for a computed one.
        ''' </summary>
        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            If mTypes IsNot Nothing AndAlso Not String.IsNullOrEmpty(mTypes(ordinal)) Then Return mTypes(ordinal)
            Return mInner.GetDataTypeName(ordinal)
        End Function

        ''' <summary>
        ''' The .NET type of a column's values.
        ''' </summary>
        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Dim clr As Type = ClrType(GetDataTypeName(ordinal))
            If clr IsNot Nothing Then Return clr
            If mOnRow AndAlso Not IsDBNull(ordinal) Then Return GetValue(ordinal).GetType()
            Return GetType(Object)
        End Function

        ''' <summary>
        ''' The columns' names, positions, sizes (-1: not limited) and types, as DataTable.Load reads
        ''' them.
        ''' </summary>
        Public Overrides Function GetSchemaTable() As DataTable
            Dim table As New DataTable("SchemaTable")
            table.Columns.Add("ColumnName", GetType(String))
            table.Columns.Add("ColumnOrdinal", GetType(Integer))
            table.Columns.Add("ColumnSize", GetType(Integer))
            table.Columns.Add("DataType", GetType(Type))
            For i As Integer = 0 To FieldCount - 1
                table.Rows.Add(GetName(i), i, -1, GetFieldType(i))
            Next
            Return table
        End Function

        ''' <summary>
        ''' The value of a column typed for its declared type, or DBNull.Value.
        ''' </summary>
        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Dim raw As Object = mInner.GetValue(ordinal)
            If TypeOf raw Is DBNull Then Return raw
            Dim clr As Type = ClrType(GetDataTypeName(ordinal))
            If clr Is Nothing Then
                If TypeOf raw Is Long AndAlso CLng(raw) >= Integer.MinValue AndAlso CLng(raw) <= Integer.MaxValue Then Return CInt(raw)
                Return raw
            End If
            If clr Is GetType(Date) AndAlso TypeOf raw Is String Then Return Date.Parse(CStr(raw), CultureInfo.InvariantCulture)
            Return Convert.ChangeType(raw, clr, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Copies the row's values and returns their number.
        ''' </summary>
        Public Overrides Function GetValues(ByVal values As Object()) As Integer
            Dim count As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To count - 1
                values(i) = GetValue(i)
            Next
            Return count
        End Function

        ''' <summary>
        ''' True when the column is NULL.
        ''' </summary>
        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return mInner.IsDBNull(ordinal)
        End Function

        ''' <summary>
        ''' The value of a column by position.
        ''' </summary>
        Default Public Overloads Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        ''' <summary>
        ''' The value of a column by name.
        ''' </summary>
        Default Public Overloads Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        ''' <summary>
        ''' The value of a column that is not NULL.
        ''' </summary>
        Private Function Value(ByVal ordinal As Integer) As Object
            If IsDBNull(ordinal) Then Throw New SqlTypes.SqlNullValueException()
            Return GetValue(ordinal)
        End Function

        ''' <summary>
        ''' A bit column.
        ''' </summary>
        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return Convert.ToBoolean(Value(ordinal))
        End Function

        ''' <summary>
        ''' A tinyint column.
        ''' </summary>
        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return Convert.ToByte(Value(ordinal))
        End Function

        ''' <summary>
        ''' A smallint column.
        ''' </summary>
        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return Convert.ToInt16(Value(ordinal))
        End Function

        ''' <summary>
        ''' An int column.
        ''' </summary>
        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return Convert.ToInt32(Value(ordinal))
        End Function

        ''' <summary>
        ''' A bigint column.
        ''' </summary>
        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return Convert.ToInt64(Value(ordinal))
        End Function

        ''' <summary>
        ''' A real column.
        ''' </summary>
        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return Convert.ToSingle(Value(ordinal))
        End Function

        ''' <summary>
        ''' A float column.
        ''' </summary>
        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return Convert.ToDouble(Value(ordinal))
        End Function

        ''' <summary>
        ''' A decimal column.
        ''' </summary>
        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return Convert.ToDecimal(Value(ordinal))
        End Function

        ''' <summary>
        ''' A datetime column.
        ''' </summary>
        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return Convert.ToDateTime(Value(ordinal))
        End Function

        ''' <summary>
        ''' A character column.
        ''' </summary>
        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return Convert.ToString(Value(ordinal), CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Not used by the program.
        ''' </summary>
        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Throw New NotSupportedException()
        End Function

        ''' <summary>
        ''' Not used by the program.
        ''' </summary>
        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Char(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Throw New NotSupportedException()
        End Function

        ''' <summary>
        ''' Not used by the program.
        ''' </summary>
        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Byte(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Throw New NotSupportedException()
        End Function

        ''' <summary>
        ''' Not used by the program.
        ''' </summary>
        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Throw New NotSupportedException()
        End Function

        ''' <summary>
        ''' Statements return one result set.
        ''' </summary>
        Public Overrides Function NextResult() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Readers do not nest.
        ''' </summary>
        Public Overrides ReadOnly Property Depth() As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Rows changed; -1 for a query.
        ''' </summary>
        Public Overrides ReadOnly Property RecordsAffected() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Enumerates the rows as records.
        ''' </summary>
        Public Overrides Function GetEnumerator() As Collections.IEnumerator
            Return New Common.DbEnumerator(Me)
        End Function

        ''' <summary>
        ''' The .NET type of a declared SQL Server column type, or Nothing for an unknown one.
        ''' </summary>
        Private Shared Function ClrType(ByVal declared As String) As Type
            Select Case Regex.Match(If(declared, "").ToLowerInvariant(), "[a-z]+").Value
                Case "int", "integer"
                    Return GetType(Integer)
                Case "bigint"
                    Return GetType(Long)
                Case "smallint"
                    Return GetType(Short)
                Case "tinyint"
                    Return GetType(Byte)
                Case "bit"
                    Return GetType(Boolean)
                Case "float"
                    Return GetType(Double)
                Case "real"
                    Return GetType(Single)
                Case "decimal", "numeric", "money"
                    Return GetType(Decimal)
                Case "datetime", "smalldatetime"
                    Return GetType(Date)
                Case "char", "varchar", "nchar", "nvarchar", "text", "ntext"
                    Return GetType(String)
            End Select
            Return Nothing
        End Function

    End Class

End Namespace
