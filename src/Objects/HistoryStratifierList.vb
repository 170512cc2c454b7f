' Streams every HistoryStratifier row as one XML document, ordered by history and then by
' stratifier, by loading each row into a HistoryStratifier and appending its serialized element.
' The select lists the columns in the order that HistoryStratifier.Load reads by ordinal.
Imports System.Data.SqlClient

Namespace Objects

    Public Class HistoryStratifierList
        Inherits ArrayList

        ''' <remarks>
        ''' Function to export history stratifiers as XML.
        ''' </remarks>
        Public Shared Sub ExportXml( _
                ByVal connection As SqlConnection, _
                ByVal writer As IO.TextWriter _
                )
            If connection Is Nothing Then
                Throw New ArgumentNullException("connection")
            End If
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            Dim command As SqlCommand = connection.CreateCommand()
            command.CommandText = "SELECT HistoryID, StratifierID, " _
                & "DoubleValue, StringValue FROM HistoryStratifier " _
                & "ORDER BY HistoryID, StratifierID"
            command.CommandType = CommandType.Text
            Dim reader As SqlDataReader = command.ExecuteReader()
            Try
            writer.Write("<HistoryStratifierList>")
            Do While reader.Read()
                Dim historyStratifier As New HistoryStratifier(reader)
                Dim record As String = historyStratifier.ExportXml
                ' Drops the XML declaration that each record carries, so all records sit under the
                ' single HistoryStratifierList root.
                writer.Write(record.Substring(record.IndexOf("?>") + 2))
            Loop
            writer.WriteLine("")
            writer.WriteLine("</HistoryStratifierList>")
            Finally
                ' Closing in Finally frees the connection for later commands even if a row fails
                ' to load or the writer throws.
                reader.Close()
            End Try
            reader = Nothing : command = Nothing
        End Sub

    End Class

End Namespace
