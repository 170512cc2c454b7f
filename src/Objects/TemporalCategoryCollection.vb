Namespace Objects
  ''' <summary>
  ''' One stratifier's categories are keyed by Id, so the list is ordered by Id, and a duplicate Id
  ''' throws on Add. Ids repeat across stratifiers, so the load of all of them keys by read order.
  ''' </summary>
  Public Class TemporalCategoryCollection
    Inherits SortedList

    Public Sub Load(ByVal connection As SqlClient.SqlConnection)
      If connection Is Nothing Then
        Throw New ArgumentNullException("connection")
      End If
      Dim command As SqlClient.SqlCommand
      command = connection.CreateCommand()
      command.CommandText = "SELECT StratifierID, CategoryID, Label, CategoryWeight, CategoryDate, CategoryText FROM TemporalCategory ORDER BY StratifierID, CategoryID"
      command.CommandType = CommandType.Text
      Dim reader As SqlClient.SqlDataReader
      reader = command.ExecuteReader()
      Try
        While reader.Read
          Dim category As New TemporalCategory(reader)
          Me.Add(Me.Count, category)
        End While
      Finally
        reader.Close()
        reader = Nothing
        command = Nothing
      End Try
    End Sub

    Public Sub Load(ByVal connection As SqlClient.SqlConnection, ByVal stratifierId As Integer)
      Dim command As SqlClient.SqlCommand
      command = connection.CreateCommand()
      command.CommandText = "SELECT StratifierID, CategoryID, Label, CategoryWeight, CategoryDate, CategoryText FROM TemporalCategory WHERE StratifierID = @StratifierId ORDER BY CategoryID"
      command.CommandType = CommandType.Text
      command.Parameters.Add("@StratifierId", SqlDbType.Int)
      command.Parameters("@StratifierId").Value = stratifierId
      Dim reader As SqlClient.SqlDataReader
      reader = command.ExecuteReader()
      Try
        While reader.Read
          Dim category As New TemporalCategory(reader)
          Me.Add(category.Id, category)
        End While
      Finally
        reader.Close()
        reader = Nothing
        command = Nothing
      End Try
    End Sub

    ''' <summary>
    ''' Returns this stratifier's category that applies on transitionDate, or Nothing when none
    ''' matches.
    ''' </summary>
    Public Function Lookup(ByVal stratifier As TemporalStratifier, ByVal transitionDate As Date, ByVal histories As ArrayList, ByVal options As StratifyOptions) As TemporalCategory
      'iterate through the histories from the end (most recent)
      If (stratifier.StratifierType = "CAT") OrElse (stratifier.StratifierType = "STAT") Then
        ' Histories are scanned newest first, and the first one that begins on or before the date
        ' supplies the label. Stratifier Id is a 1-based position in each history's stratifiers.
        Dim historyIndex As Integer
        For historyIndex = histories.Count To 1 Step -1
          Dim History As History = DirectCast(histories(historyIndex - 1), History)
          'if the strat value for this history is before the transition date
          If (stratifier.Id <= History.Stratifiers.Count) AndAlso (transitionDate >= History.BeginDate) Then
            Dim Label As String = CStr(DirectCast(History.Stratifiers.Item(stratifier.Id - 1), HistoryStratifier).Value)
            'if this is a status stratifier, and the current status is "Inactive"
            If (historyIndex > 1) And (stratifier.StratifierType = "STAT") And (Label = "Inactive") Then
              'Modify Category to Active if the Inactive status does not meet the lag time...
              Dim activeHistoryNumber As Integer = -1
              Dim previousIndex As Integer
              For previousIndex = (historyIndex - 1) To 1 Step -1
                'get the previous history state where stratifier was set to active
                If DirectCast(DirectCast(histories(previousIndex - 1), History).Stratifiers.Item(stratifier.Id - 1), HistoryStratifier).Value = "Active" Then
                  activeHistoryNumber = previousIndex
                  Exit For
                End If
              Next
              If activeHistoryNumber <> -1 Then
                Dim activeTransitionDate As Date = TemporalStratifier.AddLag(DirectCast(histories.Item(activeHistoryNumber), History).BeginDate, options.StatusLagTimeValue, options.StatusLagTimeUnits)
                If transitionDate < activeTransitionDate Then
                  Label = "Active"
                End If
              End If
            End If
            'find the first category in the set that matches the matching strat value
            For i As Integer = Me.Count To 1 Step -1
              Dim Category As TemporalCategory = DirectCast(Me.Item(i), TemporalCategory)
              If CStr(Category.Category) = Label Then Return Category
            Next
            Return Nothing
          End If
        Next
      Else
        ' This is the same key walk. The highest Id with a transition date on or before the date
        ' wins. A date before every transition falls back to Id 1, unless that category's
        ' TransitionDate is Date.MaxValue. For example, with transitions D1 < D2 < D3, a date
        ' between D2 and D3 gives Id 2.
        For i As Integer = Me.Count To 1 Step -1
          Dim Category As TemporalCategory = DirectCast(Me.Item(i), TemporalCategory)
          If Category.TransitionDate <= transitionDate OrElse ((i = 1) AndAlso (Category.TransitionDate <> Date.MaxValue)) Then
            Return Category
          End If
        Next
        Return Nothing
      End If
      Return Nothing
    End Function

  End Class
End Namespace
