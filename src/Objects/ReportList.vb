Imports System.Data.SqlClient

Namespace Objects
''' <summary>
''' The names of the analysis reports saved in a study database, in name order.
''' </summary>
Public Class ReportList
    Inherits ArrayList

    ''' <summary>
    ''' Fills the list with the names of the [Option] rows of type "Report", the rows Report.Insert
    ''' writes, less the unnamed copy of the last run. The connection must already be open.
    ''' </summary>
    Public Sub Load(ByVal connection As SqlConnection)
        If connection Is Nothing Then
            Throw New ArgumentNullException("connection")
        End If
        Dim command As SqlCommand = connection.CreateCommand
        command.CommandText = "SELECT Name FROM [Option] WHERE Type = @Type AND Name <> '' ORDER BY Name"
        command.CommandType = CommandType.Text
        command.Parameters.Add("@Type", SqlDbType.VarChar, 20)
        command.Parameters("@Type").Value = "Report"
        Dim reader As SqlDataReader = command.ExecuteReader
        While reader.Read
            Me.Add(reader.GetString(0))
        End While
        reader.Close()
    End Sub
End Class
End Namespace
