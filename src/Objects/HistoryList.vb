' Streams every History row as one XML document by loading each row into a History and appending
' its serialized element. It writes as it reads, so records come out in HistoryID order under a
' single HistoryList root.
Imports System.Data.SqlClient

Namespace Objects

    Public Class HistoryList
        Inherits ArrayList

        ''' <remarks>
        ''' Function to export histories as XML.
        ''' </remarks>
        Public Shared Sub ExportXml( _
                ByVal connection As SqlConnection, _
                ByVal writer As IO.TextWriter)
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            Dim command As SqlCommand = connection.CreateCommand()
            command.CommandText = "SELECT HistoryID, PersonID, BeginDate, EndDate " _
                & "FROM History ORDER BY HistoryID"
            command.CommandType = CommandType.Text
            Dim reader As SqlDataReader = command.ExecuteReader()
            writer.Write("<HistoryList>")
            Do While reader.Read()
                Dim history As New History(reader)
                Dim record As String = history.ExportXml
                ' Each History serializes with its own XML declaration; cutting everything up to
                ' "?>" keeps only the element, so all records nest under the one root.
                writer.Write(record.Substring(record.IndexOf("?>") + 2))
            Loop
            writer.WriteLine("")
            writer.WriteLine("</HistoryList>")
            reader.Close()
            reader = Nothing : command = Nothing
        End Sub

    End Class

End Namespace
