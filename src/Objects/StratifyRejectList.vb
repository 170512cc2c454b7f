' Lists every person who has no HistoryCell row with CellID 1, writing them to a caller-supplied
' TextWriter as either XML or CSV. Both exporters run the same query and stream rows straight from
' a SqlDataReader to the writer without buffering them in the list. ExportXml builds a Person from
' each row and reuses its own XML, while ExportCsv formats the raw columns itself. The caller owns
' the connection, which must already be open.
Imports Ltas.Objects
Imports System.Data.SqlClient
Imports System.IO

Namespace Objects
Public Class StratifyRejectList
    Inherits ArrayList

    Public Shared Sub ExportXml(ByVal connection As SqlConnection, ByVal writer As TextWriter)
        If connection Is Nothing Then
            Throw New System.ArgumentNullException("connection")
        End If
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        ' create the command object
        Dim command As SqlCommand
        command = connection.CreateCommand
        ' The outer join plus the IS NULL test keeps only people lacking a CellID 1 history row;
        ' ordering by PersonID makes the output order repeatable.
        command.CommandText = _
            "SELECT P.PersonID, P.Name, P.GenCatID, P.RaceCatID," & _
            " P.DOB AS BirthDate, P.PYBeg AS RiskBeginDate," & _
            " P.DLO AS LastObservationDate, P.Deceased" & _
            " FROM Person P" & _
            " LEFT OUTER JOIN HistoryCell C ON P.PersonID = C.PersonID" & _
            " AND C.CellID = 1" & _
            " WHERE (C.CellID IS NULL)" & _
            " ORDER BY P.PersonID"
        command.CommandType = CommandType.Text

        ' create the data reader
        Dim reader As SqlDataReader
        reader = command.ExecuteReader
        writer.Write("<StratifyRejectList>")
        While reader.Read
            ' create the person object
            Dim item As New Person(reader)
            Dim xml As String
            xml = item.ExportXml
            ' Only text after the first "?>" is kept, so each person's XML declaration is dropped
            ' and the fragments can sit under one root element, e.g. "<?xml
            ' version=""1.0""?><Person/>" becomes "<Person/>".
            writer.Write(xml.Substring(xml.IndexOf("?>") + 2))
        End While
        writer.WriteLine("")
        writer.WriteLine("</StratifyRejectList>")
        ' close the data reader
        reader.Close()
        reader = Nothing

        ' release the command
        command = Nothing
    End Sub

    Public Shared Sub ExportCsv(ByVal connection As SqlConnection, ByVal writer As TextWriter)
        If connection Is Nothing Then
            Throw New System.ArgumentNullException("connection")
        End If
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        ' create the command object
        Dim command As SqlCommand
        command = connection.CreateCommand
        command.CommandText = _
            "SELECT P.PersonID, P.Name, P.GenCatID, P.RaceCatID," & _
            " P.DOB AS BirthDate, P.PYBeg AS RiskBeginDate," & _
            " P.DLO AS LastObservationDate, P.Deceased" & _
            " FROM Person P" & _
            " LEFT OUTER JOIN HistoryCell C ON P.PersonID = C.PersonID" & _
            " AND C.CellID = 1" & _
            " WHERE (C.CellID IS NULL)" & _
            " ORDER BY P.PersonID"
        command.CommandType = CommandType.Text

        ' create the data reader
        Dim reader As SqlDataReader
        reader = command.ExecuteReader

        Dim j As Integer

        ' output column names
        For j = 0 To reader.FieldCount - 1
            If (j > 0) Then
                writer.Write(",")
            End If
            ' Header names come from the query's column aliases, e.g. BirthDate rather than DOB.
            writer.Write(reader.GetName(j))
        Next

        ' new line after column names
        writer.Write(ControlChars.CrLf)

        While reader.Read
            For j = 0 To reader.FieldCount - 1
                If (j > 0) Then
                    writer.Write(",")
                End If
                ' String columns are quoted with inner quotes doubled, so Smith, "Jr" becomes
                ' "Smith, ""Jr""" and its comma does not split the field.
                If (reader.GetFieldType(j) Is GetType(System.String)) Then
                    writer.Write(ControlChars.Quote & reader.GetString(j).Replace("""", """""") & ControlChars.Quote)
                Else
                    ' Non-string values are written unquoted using the writer's default text form
                    ' for that object.
                    writer.Write(reader.GetValue(j))
                End If
            Next

            writer.Write(ControlChars.CrLf)
        End While
        ' close the data reader
        reader.Close()
        reader = Nothing

        ' release the command
        command = Nothing
    End Sub

End Class
End Namespace
