' Reads every row of the CohortNumerator table in CohortNumID order and turns each into a
' CohortNumerator, which is either collected into this list or written straight out as XML or CSV.
' Each of the three methods first loads the temporal and fixed stratifier collections and their
' category tables from the same connection. It then opens one data reader and hands the current
' row, plus those four lookups, to the CohortNumerator constructor. The reader stays open for the
' whole loop and is closed in a Finally block, so the caller's connection is free again even when
' writing or construction throws.
Imports System
Imports System.IO
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports Ltas.Stratify

Namespace Objects

  Public Class CohortNumeratorList

    Inherits ArrayList

    ''' <summary>
    ''' exports cohort numerators to the specified TextWriter
    ''' </summary>
    ''' <param name="connection">Source database</param>
    ''' <param name="writer">TextWriter</param>
    ''' <remarks></remarks>
    Public Shared Sub ExportXml(ByVal connection As SqlConnection, ByVal writer As TextWriter)

      ' validate arguments
      If connection Is Nothing Then
        Throw New ArgumentNullException("connection")
      End If
      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      ' load stratifiers
      Dim temporalStratifiers As New TemporalStratifierCollection
      ' Stratifiers and categories are loaded before ExecuteReader for two reasons: every row's
      ' constructor needs them, and a connection serves only one open reader at a time unless
      ' multiple active result sets are enabled.
      temporalStratifiers.Load(connection)
      Dim temporalCategories As Hashtable = StratifyEngine.GetTemporalCategories( _
          connection, temporalStratifiers)

      Dim fixedStratifiers As New FixedStratifierCollection
      fixedStratifiers.Load(connection)
      Dim fixedCategories As Hashtable = StratifyEngine.GetFixedCategories( _
          connection, fixedStratifiers)

      ' create command
      Dim command As SqlCommand = connection.CreateCommand
      ' The column order is fixed by this text, and ExportCsv relies on the same order when it
      ' picks header and value columns by index.
      command.CommandText = "SELECT CohortNumID," _
          & "GenCatID,RaceCatID,AgeCatID,CalPdID,MinorCauseID," _
          & "TemporalGroupID,FixedGroupID,N" _
          & " FROM CohortNumerator" _
          & " ORDER BY CohortNumID"
      command.CommandType = CommandType.Text

      ' execute reader
      Dim reader As SqlDataReader = command.ExecuteReader

      ' process datareader
      Try
      ' The opening element is written inside the Try, so a failure here still reaches the Finally
      ' that closes the reader.
      writer.Write("<CohortNumeratorList>")
      While reader.Read
        Dim cohortNumerator As New CohortNumerator(reader, temporalStratifiers, _
            temporalCategories, fixedStratifiers, fixedCategories)
        Dim s As String = cohortNumerator.ExportXml()
        ' Each serialized numerator begins with an XML declaration. Keeping only the text after
        ' the first "?>" lets all elements sit under one root without repeating the declaration
        ' for every row.
        writer.Write(s.Substring(s.IndexOf("?>") + 2))
      End While
      ' The elements are written without line breaks, so this break puts the closing tag on its
      ' own line.
      writer.WriteLine("")
      writer.WriteLine("</CohortNumeratorList>")

      ' clean up
      Finally
        reader.Close()
      End Try
      reader = Nothing
      command = Nothing

    End Sub

    ''' <summary>
    ''' Writes the numerators as CSV: one header row, then one line per numerator in CohortNumID
    ''' order, each ended by CR LF.
    ''' </summary>
    Public Shared Sub ExportCsv(ByVal connection As SqlConnection, ByVal systemConnection As SqlConnection, ByVal study As Study, ByVal writer As TextWriter)

      ' validate arguments
      If connection Is Nothing Then
        Throw New ArgumentNullException("connection")
      End If
      If systemConnection Is Nothing Then
        Throw New ArgumentNullException("systemConnection")
      End If
      If study Is Nothing Then
        Throw New ArgumentNullException("study")
      End If
      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      ' load stuff
      Dim temporalStratifiers As New TemporalStratifierCollection
      temporalStratifiers.Load(connection)
      Dim temporalCategories As Hashtable = StratifyEngine.GetTemporalCategories( _
          connection, temporalStratifiers)

      Dim causes As New CauseCollection
      causes.Load(systemConnection, study.RateSet.CauseMapSetId)

      Dim fixedStratifiers As New FixedStratifierCollection
      fixedStratifiers.Load(connection)
      Dim fixedCategories As Hashtable = StratifyEngine.GetFixedCategories( _
          connection, fixedStratifiers)

      ' create command
      Dim command As SqlCommand = connection.CreateCommand
      command.CommandText = "SELECT CohortNumID," _
          & "GenCatID,RaceCatID,AgeCatID,CalPdID,MinorCauseID," _
          & "TemporalGroupID,FixedGroupID,N" _
          & " FROM CohortNumerator" _
          & " ORDER BY CohortNumID"
      command.CommandType = CommandType.Text

      ' execute reader
      Dim reader As SqlDataReader = command.ExecuteReader

      Try
      ' create header row
      Dim i As Integer

      ' With the nine selected columns, FieldCount - 5 is 4, so indexes 0 to 4 are written:
      ' CohortNumID and the four reference cohort ids. The columns from MinorCauseID onward are
      ' not written by this loop.
      For i = 0 To reader.FieldCount - 5
        If i > 0 Then writer.Write(",")
        If reader.GetName(i) = "MinorCauseId" Then
          writer.Write("Minor")
        Else
          writer.Write(reader.GetName(i))
        End If
      Next

      ' temporal stratifiers
      Dim ts As TemporalStratifier
      ' Only stratifiers flagged Stratify get a header column, in the collection's own order;
      ' fixed stratifiers follow the same rule below.
      For Each ts In temporalStratifiers.Values
        If ts.Stratify Then
          writer.Write(",")
          writer.Write(ts.Name)
        End If
      Next

      ' fixed stratifiers
      Dim fs As FixedStratifier
      For Each fs In fixedStratifiers.Values
        If fs.Stratify Then
          writer.Write(",")
          writer.Write(fs.Name)
        End If
      Next

      writer.Write(",Observations")
      writer.Write(ControlChars.CrLf)

      ' process datareader
      While reader.Read

        ' instantiate cohort
        Dim cohortNumerator As New CohortNumerator(reader, temporalStratifiers, _
            temporalCategories, fixedStratifiers, fixedCategories)

        ' write row
        For i = 0 To reader.FieldCount - 5
          If i > 0 Then writer.Write(",")
          ' These are the same five leading columns as in the header. String columns are wrapped
          ' in double quotes, and other types are written with the writer's default formatting.
          If reader.GetFieldType(i) Is GetType(String) Then
            writer.Write(ControlChars.Quote & reader.GetString(i) & ControlChars.Quote)
          Else
            writer.Write(reader.GetValue(i))
          End If
        Next

        ' temporal group id
        Dim tc As ICategory
        ' One id is written for each category the numerator derived, placed after the five leading
        ' columns and before the fixed category ids.
        For Each tc In cohortNumerator.TemporalCategories
          writer.Write(",")
          writer.Write(tc.Id)
        Next

        ' fixed group id
        Dim fc As ICategory
        For Each fc In cohortNumerator.FixedCategories
          writer.Write(",")
          writer.Write(fc.Id)
        Next

        writer.Write(",")
        ' The last value on the line is the numerator's Observations count, matching the
        ' Observations header column.
        writer.Write(cohortNumerator.Observations)

        writer.Write(ControlChars.CrLf)
      End While

      ' clean up
      Finally
        reader.Close()
      End Try
      reader = Nothing
      command = Nothing

    End Sub

    ''' <summary>
    ''' loads cohort numerators from specified SqlConnection
    ''' </summary>
    ''' <param name="connection">Source database</param>
    Public Sub Load(ByVal connection As SqlConnection)

      ' validate arguments
      If connection Is Nothing Then
        Throw New ArgumentNullException("connection")
      End If

      ' load stratifiers
      Dim temporalStratifiers As New TemporalStratifierCollection
      temporalStratifiers.Load(connection)
      Dim temporalCategories As Hashtable = StratifyEngine.GetTemporalCategories( _
          connection, temporalStratifiers)

      Dim fixedStratifiers As New FixedStratifierCollection
      fixedStratifiers.Load(connection)
      Dim fixedCategories As Hashtable = StratifyEngine.GetFixedCategories( _
          connection, fixedStratifiers)

      ' create command
      Dim command As SqlCommand = connection.CreateCommand
      command.CommandText = "SELECT CohortNumID," _
          & "GenCatID,RaceCatID,AgeCatID,CalPdID,MinorCauseID," _
          & "TemporalGroupID,FixedGroupID,N" _
          & " FROM CohortNumerator" _
          & " ORDER BY CohortNumID"
      command.CommandType = CommandType.Text

      ' execute reader
      Dim reader As SqlDataReader = command.ExecuteReader

      ' process datareader
      Try
      While reader.Read
        Dim cohortNumerator As New CohortNumerator(reader, temporalStratifiers, _
            temporalCategories, fixedStratifiers, fixedCategories)
        ' Rows are appended in CohortNumID order. The list is not cleared first, so calling Load
        ' twice holds each row twice.
        MyBase.Add(cohortNumerator)
      End While

      ' clean up
      Finally
        reader.Close()
      End Try
      reader = Nothing
      command = Nothing

    End Sub

  End Class

End Namespace
