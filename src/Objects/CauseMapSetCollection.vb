' Loads every cause map set into a Hashtable keyed by its lower-cased name, so callers must
' lower-case a name before looking it up.
Namespace Objects
Public Class CauseMapSetCollection
   Inherits Hashtable

   Public Sub Load(ByVal connection As SqlClient.SqlConnection)
      If connection Is Nothing Then Throw New ArgumentNullException()

      Dim cmd As SqlClient.SqlCommand = connection.CreateCommand()
      cmd.CommandText = "SELECT CauseMapSetID, Name, Description, IsICD, Residual FROM CauseMapSet ORDER BY Name"
      cmd.CommandType = CommandType.Text
      Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
      Dim causeMapSet As CauseMapSet
      Try
         Do While reader.Read()
            causeMapSet = New CauseMapSet(reader)
            ' Hashtable.Add throws ArgumentException if two stored names differ only in case.
            Add(causeMapSet.Name.ToLower(), causeMapSet)
         Loop
      Finally
         reader.Close()
      End Try
      reader = Nothing
      cmd = Nothing
   End Sub
End Class
End Namespace
