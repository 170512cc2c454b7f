' Stand-in for System.Data.SqlClient.SqlException: what a failing statement throws, with the SQL Server
' error number. Errors from SQLite are given the number SQL Server uses for the same fault.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    ''' <summary>
    ''' The error a statement sent to the server ends with.
    ''' </summary>
    Public Class SqlException
        Inherits Common.DbException

        Private ReadOnly mNumber As Integer

        ''' <summary>
        ''' An error with its SQL Server number and message.
        ''' </summary>
        Friend Sub New(ByVal number As Integer, ByVal message As String, Optional ByVal inner As Exception = Nothing)
            MyBase.New(message, inner)
            mNumber = number
        End Sub

        ''' <summary>
        ''' The error of a statement SQLite refused, numbered as SQL Server numbers that fault.
        ''' </summary>
        Friend Sub New(ByVal inner As SqliteException)
            Me.New(NumberOf(inner.Message), inner.Message.Replace(vbLf, " "), inner)
        End Sub

        ''' <summary>
        ''' The SQL Server error number, e.g. 1801 for a database name that is taken, 2627 for a
        ''' duplicate key.
        ''' </summary>
        Public ReadOnly Property Number() As Integer
            Get
                Return mNumber
            End Get
        End Property

        ''' <summary>
        ''' Maps the text of a SQLite error to the SQL Server number of the same fault.
        ''' </summary>
        Private Shared Function NumberOf(ByVal message As String) As Integer
            Dim faults As String() = {"UNIQUE constraint", "NOT NULL constraint", "FOREIGN KEY constraint", _
                "no such table", "no such column", "syntax error", "database is locked", "no such function"}
            Dim numbers As Integer() = {2627, 515, 547, 208, 207, 102, 1222, 195}
            For i As Integer = 0 To faults.Length - 1
                If message.IndexOf(faults(i), StringComparison.OrdinalIgnoreCase) >= 0 Then Return numbers(i)
            Next
            Return 50000
        End Function

    End Class

End Namespace
