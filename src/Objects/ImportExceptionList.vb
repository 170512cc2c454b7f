' Writes every row of the Exceptions table, ordered by ExceptionID, to a TextWriter as either XML
' or CSV. Each shared method runs its own SELECT on the given connection and closes the reader in
' a Finally block, while the writer stays open for the caller.
Imports System.Data.SqlClient
Imports System.IO

Namespace Objects

Public Class ImportExceptionList
	Inherits ArrayList

	Public Shared Sub ExportXml(ByVal connection As SqlConnection, ByVal writer As TextWriter)
		If connection Is Nothing Then Throw New System.ArgumentNullException("connection")
		If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

		Dim command As SqlCommand = connection.CreateCommand

		command.CommandText = "SELECT PersonID,InFile,Gender,Race,VitalStatus,Message,Fields,Line,BadData,[Action] FROM Exceptions ORDER BY ExceptionID"
		command.CommandType = CommandType.Text
		Dim reader As SqlDataReader = command.ExecuteReader
		Try

		writer.Write("<ImportExceptionList>")
		While reader.Read
			Dim exc As New ImportException(reader)
			Dim sXml As String = exc.ExportXml
			' Keeping only the text after the first "?>" drops each record's XML declaration, so
			' all records can nest under one root element.
			writer.Write(sXml.Substring(sXml.IndexOf("?>") + 2))
		End While
		writer.WriteLine("")
		writer.WriteLine("</ImportExceptionList>")
		Finally
		reader.Close()
		End Try
		reader = Nothing
		command = Nothing
	End Sub


	Public Shared Sub ExportCsv(ByVal connection As SqlConnection, ByVal writer As TextWriter)
		If connection Is Nothing Then Throw New System.ArgumentNullException("connection")
		If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

		Dim command As SqlCommand = connection.CreateCommand

		command.CommandText = "SELECT PersonID,InFile,Gender,Race,VitalStatus,Message,Fields,Line,BadData,[Action] FROM Exceptions ORDER BY ExceptionID"
		command.CommandType = CommandType.Text
		Dim reader As SqlDataReader = command.ExecuteReader
		Try

		' The header row uses the column names from the query, so it runs from PersonID to Action.
		For i As Integer = 0 To reader.FieldCount - 1
			If i > 0 Then writer.Write(",")
			writer.Write(reader.GetName(i))
		Next
		writer.Write(vbCrLf)
		While reader.Read
			For i As Integer = 0 To reader.FieldCount - 1
				If i > 0 Then writer.Write(",")
				If reader.GetFieldType(i) Is GetType(String) Then
					' Text columns are quoted with any inner quotes doubled, so He said "no"
					' becomes "He said ""no""" and commas inside a field stay intact; Line is
					' written without quotes.
					writer.Write(ControlChars.Quote & reader.GetString(i).Replace("""", """""") & ControlChars.Quote)
				Else
					writer.Write(reader.GetValue(i))
				End If
			Next
			writer.Write(vbCrLf)
		End While
		Finally
		reader.Close()
		End Try
		reader = Nothing
		command = Nothing
	End Sub

End Class

End Namespace
