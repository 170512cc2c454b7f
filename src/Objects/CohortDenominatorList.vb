' Reads every CohortDenominator row in id order and either writes the rows out as XML or CSV or
' keeps them in this list. Each method first loads the temporal and fixed stratifier collections
' and their category tables. It then opens one reader over the table and builds a
' CohortDenominator from each row using those shared lookups. The lookups are loaded before the
' reader opens because a SqlConnection without multiple active result sets allows only one open
' reader at a time. In all three methods the reader is closed in a Finally block, even when
' building a row throws.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports Ltas.Stratify
Imports System.IO

Namespace Objects
Public Class CohortDenominatorList
   Inherits ArrayList
#Region "Public Methods"
   ''' <summary>
   ''' Streams the rows as XML inside a single CohortDenominatorList root element, holding only one
   ''' row's serialized string at a time.
   ''' </summary>
   Public Shared Sub ExportXml(ByVal connection As SqlConnection, ByVal writer As TextWriter)
      If (connection Is Nothing) Then Throw New ArgumentNullException("connection")
      If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

      Dim temporalStratifiers As TemporalStratifierCollection = New TemporalStratifierCollection()
      temporalStratifiers.Load(connection)
      Dim temporalCategories As Hashtable = StratifyEngine.GetTemporalCategories(connection, temporalStratifiers)

      Dim fixedStratifiers As FixedStratifierCollection = New FixedStratifierCollection()
      fixedStratifiers.Load(connection)
      Dim fixedCategories As Hashtable = StratifyEngine.GetFixedCategories(connection, fixedStratifiers)

      Dim cmd As SqlCommand = connection.CreateCommand()
      cmd.CommandText = "SELECT CohortDenomID,GenCatID,RaceCatID,AgeCatID,CalPdID,TemporalGroupID,FixedGroupID,Denom FROM CohortDenominator ORDER BY CohortDenomID"
      cmd.CommandType = CommandType.Text

      Dim reader As SqlDataReader = cmd.ExecuteReader()
      Try
      Dim obj As CohortDenominator
      Dim xml As String

      writer.Write("<CohortDenominatorList>")
      While (reader.Read())
         obj = New CohortDenominator(reader, temporalStratifiers, temporalCategories, fixedStratifiers, fixedCategories)
         xml = obj.ExportXml()
         ' Each ExportXml result starts with its own XML declaration; cutting off everything up to
         ' and including the first ?> keeps only the element, so no declarations appear inside the
         ' root.
         writer.Write(xml.Substring(xml.IndexOf("?>") + 2))
      End While
      writer.WriteLine("")
      writer.WriteLine("</CohortDenominatorList>")

      Finally
      reader.Close()
      End Try
      reader = Nothing
      cmd = Nothing
   End Sub

   ''' <summary>
   ''' Writes a header line and then one CRLF-terminated line per row. The leading query columns are
   ''' copied as they are: with the eight selected columns, that is CohortDenomID through CalPdID.
   ''' TemporalGroupID, FixedGroupID and Denom are replaced by one column per stratifier and a final
   ''' Person Days column.
   ''' </summary>
   Public Shared Sub ExportCsv(ByVal connection As SqlConnection, ByVal writer As TextWriter)
      If (connection Is Nothing) Then Throw New ArgumentNullException("connection")
      If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

      Dim temporalStratifiers As TemporalStratifierCollection = New TemporalStratifierCollection()
      temporalStratifiers.Load(connection)
      Dim temporalCategories As Hashtable = StratifyEngine.GetTemporalCategories(connection, temporalStratifiers)

      Dim fixedStratifiers As FixedStratifierCollection = New FixedStratifierCollection()
      fixedStratifiers.Load(connection)
      Dim fixedCategories As Hashtable = StratifyEngine.GetFixedCategories(connection, fixedStratifiers)

      Dim cmd As SqlCommand = connection.CreateCommand()
      cmd.CommandText = "SELECT CohortDenomID,GenCatID,RaceCatID,AgeCatID,CalPdID,TemporalGroupID,FixedGroupID,Denom FROM CohortDenominator ORDER BY CohortDenomID"
      cmd.CommandType = CommandType.Text

      Dim reader As SqlDataReader = cmd.ExecuteReader()
      Try
      Dim i As Integer
      ' FieldCount - 4 is the last index kept: with 8 fields, i runs from 0 to 4.
      For i = 0 To reader.FieldCount - 4
         If (i > 0) Then
            writer.Write(",")
         End If
         writer.Write(reader.GetName(i))
      Next

      For Each temporalStratifier As IStratifier In temporalStratifiers.Values
         writer.Write(",")
         writer.Write(temporalStratifier.Name)
      Next

      For Each fixedStratifier As IStratifier In fixedStratifiers.Values
         writer.Write(",")
         writer.Write(fixedStratifier.Name)
      Next

      writer.Write(",Person Days")
      writer.Write(vbCrLf)

      Dim obj As CohortDenominator
      Dim cat As ICategory
      While (reader.Read())
         obj = New CohortDenominator(reader, temporalStratifiers, temporalCategories, fixedStratifiers, fixedCategories)
         For i = 0 To reader.FieldCount - 4
            If (i > 0) Then
               writer.Write(",")
            End If
            ' String columns are wrapped in double quotes; other values are written in their
            ' default text form.
            If reader.GetFieldType(i) Is GetType(String) Then
               writer.Write("""" + reader.GetString(i) + """")
            Else
               writer.Write(reader.GetValue(i))
            End If
         Next

         ' Category ids come out in the same stratifier order as the header, because both loops
         ' walk the same SortedList.
         For Each cat In obj.TemporalCategories
            writer.Write(",")
            writer.Write(cat.Id)
         Next

         For Each cat In obj.FixedCategories
            writer.Write(",")
            writer.Write(cat.Id)
         Next

         writer.Write(",")
         ' PersonDays is a Double holding a whole number, so it prints without decimals.
         writer.Write(obj.PersonDays)
         writer.Write(vbCrLf)
      End While

      Finally
      reader.Close()
      End Try
      reader = Nothing
      cmd = Nothing
   End Sub

   ''' <summary>
   ''' Appends to the list without clearing it first, so a second call adds every row again.
   ''' </summary>
   Public Sub Load(ByVal connection As SqlConnection)
      If (connection Is Nothing) Then Throw New ArgumentNullException("connection")

      Dim temporalStratifiers As TemporalStratifierCollection = New TemporalStratifierCollection()
      temporalStratifiers.Load(connection)
      Dim temporalCategories As Hashtable = StratifyEngine.GetTemporalCategories(connection, temporalStratifiers)

      Dim fixedStratifiers As FixedStratifierCollection = New FixedStratifierCollection()
      fixedStratifiers.Load(connection)
      Dim fixedCategories As Hashtable = StratifyEngine.GetFixedCategories(connection, fixedStratifiers)

      Dim cmd As SqlCommand = connection.CreateCommand()
      cmd.CommandText = "SELECT CohortDenomID,GenCatID,RaceCatID,AgeCatID,CalPdID,TemporalGroupID,FixedGroupID,Denom FROM CohortDenominator ORDER BY CohortDenomID"
      cmd.CommandType = CommandType.Text

      Dim reader As SqlDataReader = cmd.ExecuteReader()
      Try
      Dim obj As CohortDenominator
      While (reader.Read())
         obj = New CohortDenominator(reader, temporalStratifiers, temporalCategories, fixedStratifiers, fixedCategories)
         Me.Add(obj)
      End While

      Finally
      reader.Close()
      End Try
      reader = Nothing
      cmd = Nothing
   End Sub
#End Region

End Class
End Namespace
