Imports System.Data.SqlClient

Namespace Objects

Public Class IcdRevisionCollection
  Inherits SortedList


  ''' <summary>
  ''' The list is keyed by ICDRevisionID, so a repeated ID makes Add throw.
  ''' </summary>
  Public Sub Load(ByVal connection As SqlConnection)
    If connection Is Nothing Then
      Throw New ArgumentNullException
    End If
    Dim command As SqlCommand = connection.CreateCommand
    command.CommandText = "SELECT ICDRevisionID, Description, BeginDate, EndDate FROM ICDRevision ORDER BY ICDRevisionID"
    command.CommandType = CommandType.Text
    Dim reader As SqlDataReader = command.ExecuteReader
    Try
      Do While reader.Read
        Dim revision As New IcdRevision(reader)
        Add(revision.Id, revision)
      Loop
    Finally
      reader.Close()
    End Try
    reader = Nothing
    command = Nothing
  End Sub

  ''' <summary>
  ''' Revisions are scanned in ID order with both end dates inclusive, and the first match wins. An
  ''' empty collection throws.
  ''' </summary>
  Public Function Lookup(ByVal referenceDate As DateTime) As Integer
    Dim revision As IcdRevision
    For Each revision In MyBase.Values
      If (DateTime.Compare(referenceDate, revision.StartDate) >= 0 And _
         DateTime.Compare(referenceDate, revision.EndDate) <= 0) Then
        Return revision.Id
      End If
    Next
    ' If we have not found it yet, then either it is after the last
    ' revision - in which case return the last revision, or it is
    ' before the first revision - in which case return the first
    ' revision.
    revision = GetByIndex(Count - 1)
    If DateTime.Compare(referenceDate, revision.EndDate) > 0 Then
      Return revision.Id
    End If

    ' Dates that fall in a gap between ranges also reach here and get the first revision.
    revision = GetByIndex(0)
    Return revision.Id
  End Function

End Class

End Namespace
