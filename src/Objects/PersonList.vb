' Streams every Person row, in PersonID order, as one PersonList XML document: each row is loaded
' into a Person, serialized by Person.ExportXml, and appended without its own XML declaration.
Namespace Objects

  Public Class PersonList
        Inherits ArrayList

        Public Shared Sub ExportXml(ByVal connection As SqlClient.SqlConnection, ByVal writer As IO.TextWriter)
            If connection Is Nothing Then Throw New ArgumentNullException("connection")
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            Dim command As SqlClient.SqlCommand = connection.CreateCommand()
            command.CommandText = "SELECT PersonID, Name, GenCatID, RaceCatID, DOB, PYBeg, " & _
               "DLO, Deceased, GroupID, RejectReason FROM Person ORDER BY PersonID"
            command.CommandType = CommandType.Text

            Dim reader As SqlClient.SqlDataReader = command.ExecuteReader()
            Try

            writer.Write("<PersonList>")
            While reader.Read()
                Dim person As Person = New Person(reader)
                Dim text As String = person.ExportXml()
                ' Drops the text through the first "?>" so each person's XML declaration does not
                ' repeat inside the list element.
                writer.Write(text.Substring(text.IndexOf("?>") + 2))
            End While

            writer.WriteLine("")
            writer.WriteLine("</PersonList>")

            Finally
            ' Closing in Finally frees the connection even when a row fails to load or serialize.
            reader.Close()
            End Try
            reader = Nothing
            command = Nothing
        End Sub


    End Class

End Namespace
