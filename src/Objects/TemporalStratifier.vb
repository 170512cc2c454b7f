' Represents one row of the TemporalStratifier table and turns a person's history records into the
' dates on which that person moves between the stratifier's categories. Load fills the fields from
' a reader whose columns come in the fixed order that the collection's query selects. Insert and
' Update push the same fields into commands built once by PrepareInsertCommand or
' PrepareUpdateCommand. UpdateTransitionDates reads this stratifier's slot (Id minus one) in each
' History's Stratifiers list, sets each TemporalCategory's TransitionDate, and appends the dates
' that fall in the risk window to the caller's list. AddDateThreshold, AddLag and
' ConvertDurationUnits turn thresholds and lags given in Days or Years into dates or day counts.
Option Explicit On

Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Drawing

Namespace Objects

  Public Class TemporalStratifier
    Implements IStratifier

#Region " Constructor "
    ''' <summary>
    ''' Builds the object from the current row of a reader that has already been advanced to that
    ''' row; Load gives the column order it expects.
    ''' </summary>
    Public Sub New(ByVal reader As SqlDataReader)

      Load(reader)

    End Sub
    ''' <summary>
    ''' Strings start empty rather than Nothing, so Insert and string comparisons see empty values.
    ''' Id and AgentId start at zero, and Insert writes an AgentId of zero as a NULL agent.
    ''' </summary>
    Public Sub New()
      mName = ""
      mDescription = ""
      mStratifierType = ""
      mColumn = ""
      mUnits = ""
    End Sub
#End Region

#Region " Public Instance Members "
    ''' <summary>
    ''' Sets TransitionDate on every category and adds window dates to transitionDates, choosing the
    ''' rule by StratifierType. Change points are found by comparing each history with the one
    ''' before it in list order. transitionDates is appended to and never cleared, and nothing stops
    ''' the same date from being added more than once.
    ''' </summary>
    Public Sub UpdateTransitionDates(ByVal transitionDates As ArrayList, ByVal histories As ArrayList, ByVal categories As TemporalCategoryCollection, ByVal agents As AgentCollection, ByVal riskBeginDate As DateTime, ByVal riskEndDate As DateTime, ByVal options As StratifyOptions)
      If transitionDates Is Nothing Then Throw New ArgumentNullException("transitionDates")
      If histories Is Nothing Then Throw New ArgumentNullException("histories")
      If categories Is Nothing Then Throw New ArgumentNullException("categories")
      If agents Is Nothing Then Throw New ArgumentNullException("agents")
      If options Is Nothing Then Throw New ArgumentNullException("options")

      ' The agent supplies LagValue and LagUnits for the TSFE, TSLE, XL and XD cases.
      Dim agent As Agent = CType(agents(mAgentId), Agent)
      Dim transitionDate As DateTime
      Dim category As TemporalCategory
      Dim stratifier As HistoryStratifier
      Dim history As History
      Dim index As Integer

      ' MaxValue marks a category that is not reached; each case below overwrites it only for the
      ' categories it reaches.
      For Each category In categories.Values
        category.TransitionDate = DateTime.MaxValue
      Next

      ' An unmatched StratifierType leaves every category at MaxValue and adds no dates.
      Select Case StratifierType
        ' Each category's Category holds a date string. The date is stored as it is and added only
        ' if it lies strictly between riskBeginDate and riskEndDate, so a date equal to either
        ' bound is not added.
        Case "GCAT"
          For Each category In categories.Values
            transitionDate = CDate(category.Category)
            category.TransitionDate = transitionDate
            If transitionDate > riskBeginDate And transitionDate < riskEndDate Then transitionDates.Add(transitionDate)
          Next
        Case "STAT"
          ' lastStatus starts empty, so the first history always counts as a change. lagDate keeps
          ' an Active-to-Inactive date whose lag ran past the end of the history where the change
          ' happened.
          Dim lastStatus As String = ""
          Dim lagDate As DateTime = DateTime.MinValue
          For index = 0 To histories.Count - 1
            ' Histories with too few stratifier entries are skipped and leave lastStatus as it
            ' was.
            If mId <= histories(index).Stratifiers.Count Then
              stratifier = CType(histories(index).Stratifiers(mId - 1), HistoryStratifier)
              If lastStatus <> stratifier.StringValue Then
                transitionDate = CType(histories(index), History).BeginDate
                ' Only a move from Active to Inactive is delayed by the status lag. Example: an
                ' Inactive history from 1 Jan to 15 Jan with a 30 Days lag gives 31 Jan, which
                ' lies past that history, so the date is saved in lagDate instead of being added.
                If lastStatus = "Active" And stratifier.StringValue = "Inactive" Then
                  transitionDate = AddLag(transitionDate, options.StatusLagTimeValue, options.StatusLagTimeUnits)
                  If transitionDate > CType(histories(index), History).EndDate Then lagDate = transitionDate
                End If
                ' A date is added only if it still falls within the current history and strictly
                ' inside the risk window.
                If transitionDate <= CType(histories(index), History).EndDate And transitionDate > riskBeginDate And transitionDate < riskEndDate Then transitionDates.Add(transitionDate)
                lastStatus = stratifier.StringValue
              ElseIf lastStatus = "Inactive" And stratifier.StringValue = "Inactive" Then
                transitionDate = CType(histories(index), History).BeginDate
                If lagDate > transitionDate Then
                  transitionDate = lagDate
                  If transitionDate <= CType(histories(index), History).EndDate And transitionDate > riskBeginDate And transitionDate < riskEndDate Then transitionDates.Add(transitionDate)
                  lastStatus = stratifier.StringValue
                End If
              End If
            End If
          Next
        Case "CAT"
          ' Every change of StringValue between consecutive histories, including the first
          ' history, adds that history's BeginDate when it lies strictly inside the risk window.
          Dim lastCategory As String = ""
          For index = 0 To histories.Count - 1
            If mId <= histories(index).Stratifiers.Count Then
              stratifier = CType(histories(index).Stratifiers(mId - 1), HistoryStratifier)
              If lastCategory <> stratifier.StringValue Then
                transitionDate = CType(histories(index), History).BeginDate
                If transitionDate > riskBeginDate And transitionDate < riskEndDate Then transitionDates.Add(transitionDate)
                lastCategory = stratifier.StringValue
              End If
            End If
          Next
        Case "TSFE"
          ' A zero first threshold is set to MinValue, so it reads as reached when no history has
          ' a positive value. If one does, the loop below overwrites it with that history's
          ' BeginDate plus the agent lag.
          If CDbl(CType(categories.GetByIndex(0), TemporalCategory).Category) = 0 Then
            categories.GetByIndex(0).TransitionDate = DateTime.MinValue
          End If
          ' Only the first history with a positive DoubleValue is used. Each category's date is
          ' that BeginDate plus its threshold in mUnits plus the agent lag, and, unlike GCAT, both
          ' window bounds are inclusive. Example: BeginDate 1 Mar 2000, threshold 10 Days and lag
          ' 0 give 11 Mar 2000.
          For Each history In histories
            If CType(history.Stratifiers(mId - 1), HistoryStratifier).DoubleValue > 0 Then
              For Each category In categories.Values
                transitionDate = AddDateThreshold(history.BeginDate, CDbl(category.Category))
                transitionDate = AddLag(transitionDate, agent.LagValue, agent.LagUnits)
                category.TransitionDate = transitionDate
                If transitionDate >= riskBeginDate And transitionDate <= riskEndDate Then transitionDates.Add(transitionDate)
              Next
              Exit For
            End If
          Next
        Case "TSLE"
          If CDbl(CType(categories.GetByIndex(0), TemporalCategory).Category) = 0 Then
            categories.GetByIndex(0).TransitionDate = DateTime.MinValue
          End If
          For Each history In histories
            If CType(history.Stratifiers(mId - 1), HistoryStratifier).DoubleValue > 0 Then
              For Each category In categories.Values
                transitionDate = AddDateThreshold(history.BeginDate, CDbl(category.Category))
                transitionDate = AddLag(transitionDate, agent.LagValue, agent.LagUnits)
                category.TransitionDate = transitionDate
                If transitionDate >= riskBeginDate And transitionDate <= riskEndDate Then transitionDates.Add(transitionDate)
              Next
              Exit For
            End If
          Next
        Case "XL", "XD"
          ' The threshold is the first category's value, or the second's when the first is the -1
          ' placeholder. For XD it is converted to days, like the category values, so the
          ' comparisons below use one unit.
          Dim threshold As Single = CSng(CType(categories.GetByIndex(0), TemporalCategory).Category)
          If threshold = -1 Then threshold = CSng(CType(categories.GetByIndex(1), TemporalCategory).Category)
          If StratifierType = "XD" Then threshold = CSng(ConvertDurationUnits(CDec(threshold)))
          For Each category In categories.Values
            ' Categories equal to -1 skip the exposure walk and are set to riskBeginDate in the
            ' Else branch.
            If category.Category <> -1D Then
              ' Each category collects its dates in its own list, so the pruning below looks only
              ' at this category's date.
              Dim dates As New ArrayList()
              Dim exposure As Decimal = 0
              Dim categoryValue As Decimal = CDec(category.Category)
              If StratifierType = "XD" Then categoryValue = ConvertDurationUnits(categoryValue)
              Dim firstCategory As TemporalCategory = CType(categories.GetByIndex(0), TemporalCategory)
              ' A zero category starts as reached at riskBeginDate unless the first category is
              ' the -1 placeholder. Any other category starts as not reached and stays at MaxValue
              ' if cumulative exposure never reaches its value.
              If firstCategory.Category <> -1D And categoryValue = 0 Then
                category.TransitionDate = riskBeginDate
              Else
                category.TransitionDate = DateTime.MaxValue
              End If
              For Each history In histories
                ' Histories with a rate of zero or less add no exposure and are skipped. Exposure
                ' counts the rate times the inclusive day count of each history.
                Dim rate As Decimal = CDec(CType(history.Stratifiers(mId - 1), HistoryStratifier).DoubleValue)
                If CDbl(rate) > 0 Then
                  If exposure + rate * (history.EndDate.Subtract(history.BeginDate).Days + 1) >= categoryValue Then
                    ' days is the day within this history on which cumulative exposure first
                    ' reaches the value. Example: rate 2, prior exposure 0 and value 5 give
                    ' Ceiling(2.5) = 3, so the date is BeginDate plus 2. A value at or above the
                    ' threshold moves it one day later.
                    Dim days As Integer = CInt(Math.Ceiling((categoryValue - exposure) / rate))
                    transitionDate = history.BeginDate.AddDays(days - 1)
                    If CSng(categoryValue) >= threshold Then transitionDate = transitionDate.AddDays(1)
                    ' When the first category is the -1 placeholder, a zero category also gives
                    ' the first category this pre-lag date.
                    If firstCategory.Category = -1D And categoryValue = 0 Then firstCategory.TransitionDate = transitionDate
                    transitionDate = AddLag(transitionDate, agent.LagValue, agent.LagUnits)
                    category.TransitionDate = transitionDate
                    ' Dates after riskEndDate are not added but stay on the category. Dates before
                    ' riskBeginDate are clamped to riskBeginDate in both the list and the
                    ' category.
                    If transitionDate >= riskBeginDate And transitionDate <= riskEndDate Then
                      dates.Add(transitionDate)
                    ElseIf transitionDate < riskBeginDate Then
                      dates.Add(riskBeginDate)
                      category.TransitionDate = riskBeginDate
                    End If
                    ' For the category equal to the threshold, dates in this category's list whose
                    ' lagged value falls before transitionDate are removed.
                    If CSng(categoryValue) = threshold Then
                      Dim position As Integer
                      For position = dates.Count - 1 To 0 Step -1
                        If AddLag(CDate(dates(position)), agent.LagValue, agent.LagUnits) < transitionDate Then dates.RemoveAt(position)
                      Next
                    End If
                    Exit For
                  End If
                  ' This line is reached only when the history leaves the running total below the
                  ' value.
                  exposure = exposure + rate * (history.EndDate.Subtract(history.BeginDate).Days + 1)
                End If
              Next
              transitionDates.AddRange(dates)
            Else
              category.TransitionDate = riskBeginDate
            End If
          Next
      End Select
    End Sub
#End Region

#Region " Properties "
    Public Property Name() As String Implements IStratifier.Name
      Get
        Return mName
      End Get
      Set(ByVal Value As String)
        mName = Value
      End Set
    End Property

    Public Property Column() As String
      Get
        Return mColumn
      End Get
      Set(ByVal Value As String)
        mColumn = Value
      End Set
    End Property
    Public Property Id() As Integer Implements IStratifier.Id
      Get
        Return mId
      End Get
      Set(ByVal Value As Integer)
        mId = Value
      End Set
    End Property
    Public Property AgentId() As Integer
      Get
        Return mAgentId
      End Get
      Set(ByVal Value As Integer)
        mAgentId = Value
      End Set
    End Property
    Public Property Description() As String Implements IStratifier.Description
      Get
        Return mDescription
      End Get
      Set(ByVal Value As String)
        mDescription = Value
      End Set
    End Property
    Public Property Stratify() As Boolean
      Get
        Return mStratify
      End Get
      Set(ByVal Value As Boolean)
        mStratify = Value
      End Set
    End Property
    Public Property Units() As String
      Get
        Return mUnits
      End Get
      Set(ByVal Value As String)
        mUnits = Value
      End Set
    End Property
    Public Property StratifierType() As String
      Get
        Return mStratifierType
      End Get
      Set(ByVal Value As String)
        mStratifierType = Value
      End Set
    End Property

#End Region

#Region " Public Shared Methods "

    '
    '  Inserting or updating records in the TemporalStratifier Table given either a Temporal or Other stratifier
    '
    Public Shared Function PrepareInsertCommand(ByVal connection As SqlConnection) As SqlCommand
      ' The command only declares parameters without values, so one command can be reused for many
      ' stratifiers through Insert. The VALUES list names no columns, so its order must match the
      ' table's column order.
      If connection Is Nothing Then Throw New ArgumentNullException("connection")
      Dim command As SqlCommand = connection.CreateCommand()
      command.CommandText = "INSERT INTO TemporalStratifier VALUES(@Id,@AgentId,@Name,@StratifierType,@Description,@Stratify,@Units)"
      command.CommandType = CommandType.Text
      command.Parameters.Add("@Id", SqlDbType.Int)
      command.Parameters.Add("@AgentId", SqlDbType.Int)
      command.Parameters.Add("@Name", SqlDbType.VarChar, 25)
      command.Parameters.Add("@StratifierType", SqlDbType.VarChar, 15)
      command.Parameters.Add("@Description", SqlDbType.VarChar, 50)
      command.Parameters.Add("@Stratify", SqlDbType.Bit)
      command.Parameters.Add("@Units", SqlDbType.VarChar, 15)
      Return command
    End Function
    ''' <summary>
    ''' It has the same parameter set as the insert command, so Insert and Update fill either
    ''' command the same way. The row is matched by StratifierID.
    ''' </summary>
    Public Shared Function PrepareUpdateCommand(ByVal connection As SqlConnection) As SqlCommand
      If connection Is Nothing Then Throw New ArgumentNullException("connection")
      Dim command As SqlCommand = connection.CreateCommand()
      command.CommandText = "UPDATE TemporalStratifier SET AgentID = @AgentId, Name = @Name, StratifierType = @StratifierType, Description = @Description, Stratify = @Stratify, Units = @Units WHERE StratifierID = @Id"
      command.CommandType = CommandType.Text
      command.Parameters.Add("@Id", SqlDbType.Int)
      command.Parameters.Add("@AgentId", SqlDbType.Int)
      command.Parameters.Add("@Name", SqlDbType.VarChar, 25)
      command.Parameters.Add("@StratifierType", SqlDbType.VarChar, 15)
      command.Parameters.Add("@Description", SqlDbType.VarChar, 50)
      command.Parameters.Add("@Stratify", SqlDbType.Bit)
      command.Parameters.Add("@Units", SqlDbType.VarChar, 15)
      Return command
    End Function

    Public Sub Insert(ByVal command As SqlCommand)
      If command Is Nothing Then Throw New ArgumentNullException("command")
      command.Parameters("@Id").Value = mId
      ' An AgentId of zero is written as NULL, which matches Load reading NULL back as zero.
      If mAgentId = 0 Then
        command.Parameters("@AgentId").Value = DBNull.Value
      Else : command.Parameters("@AgentId").Value = mAgentId
      End If
      command.Parameters("@Name").Value = mName
      command.Parameters("@StratifierType").Value = mStratifierType
      command.Parameters("@Description").Value = mDescription
      command.Parameters("@Stratify").Value = mStratify
      command.Parameters("@Units").Value = mUnits
      ' A SqlException is written to the console and then rethrown to the caller.
      Try
        command.ExecuteNonQuery()
      Catch ex As SqlException
        Console.WriteLine(ex.Message)
        Throw
      End Try
    End Sub
    Public Sub Update(ByVal command As SqlCommand)
      If command Is Nothing Then Throw New ArgumentNullException("command")
      command.Parameters("@Id").Value = mId
      If mAgentId = 0 Then
        command.Parameters("@AgentId").Value = DBNull.Value
      Else : command.Parameters("@AgentId").Value = mAgentId
      End If
      command.Parameters("@Name").Value = mName
      command.Parameters("@StratifierType").Value = mStratifierType
      command.Parameters("@Description").Value = mDescription
      command.Parameters("@Stratify").Value = mStratify
      command.Parameters("@Units").Value = mUnits
      ' As in Insert, SQL errors are written to the console and rethrown. An Id with no matching row
      ' updates nothing and raises no error.
      Try
        command.ExecuteNonQuery()
      Catch ex As SqlException
        Console.WriteLine(ex.Message)
        Throw
      End Try
    End Sub

    ''' <summary>
    ''' Columns are read by position: 0 StratifierID, 1 AgentID, 2 Name, 3 StratifierType, 4
    ''' Description, 5 Stratify, 6 Units, which is the order TemporalStratifierCollection.Load
    ''' selects. Name, type and description must be non-NULL, because GetString throws on NULL.
    ''' </summary>
    Public Sub Load(ByVal reader As SqlDataReader)
      If reader Is Nothing Then Throw New ArgumentNullException("reader")
      mId = reader.GetInt32(0)
      If reader.IsDBNull(1) Then
        mAgentId = 0
      Else : mAgentId = reader.GetInt32(1)
      End If
      mName = reader.GetString(2)
      mStratifierType = reader.GetString(3)
      mDescription = reader.GetString(4)
      mStratify = reader.GetBoolean(5)
      ' NULL Units become an empty string, so AddDateThreshold and ConvertDurationUnits fall
      ' through to their unmatched case.
      If Not reader.IsDBNull(6) Then
        mUnits = reader.GetString(6)
      Else : mUnits = ""
      End If
    End Sub
    ''' <summary>
    ''' Builds one category for each distinct stored string value of this stratifier, numbered 1, 2,
    ''' 3 in sort order, with the string used as both Category and Description. The connection must
    ''' already be open.
    ''' </summary>
    Public Function GetDistinctCategories(ByVal connection As SqlConnection) As TemporalCategoryCollection
      If connection Is Nothing Then Throw New ArgumentNullException("connection")
      Dim command As SqlCommand = connection.CreateCommand()
      command.CommandText = "SELECT DISTINCT StringValue FROM HistoryStratifier WHERE StratifierID = @ID ORDER BY StringValue"
      command.CommandType = CommandType.Text
      command.Parameters.Add("@Id", SqlDbType.Int)
      command.Parameters("@Id").Value = mId
      Dim categories As New TemporalCategoryCollection()
      Dim reader As SqlDataReader = command.ExecuteReader()
      Dim id As Integer = 1
      Do While reader.Read
        Dim category As New TemporalCategory
        category.StratifierId = mId
        category.Description = reader.GetString(0)
        category.Category = reader.GetString(0)
        category.Id = id
        categories.Add(id, category)
        id += 1
      Loop
      reader.Close()
      Return categories

    End Function

#End Region

#Region " Protected Instance Methods "

    ' The following routine takes a day-based threshold and adds it to a date.
    ' The date returned is TemporalCategory.TransitionDate
    Private Function AddDateThreshold(ByVal baseDate As DateTime, _
                                        ByVal category As Double) As DateTime
      ' Days may be fractional, while Years are rounded to a whole number by CInt. Any other
      ' mUnits leaves the function's default DateTime, which equals DateTime.MinValue.
      Select Case mUnits
        Case "Days"
          AddDateThreshold = baseDate.AddDays(category)
        Case "Years"
          AddDateThreshold = baseDate.AddYears(CInt(category))
          ' if the AddDateThreshold = Feb-29 then the AddDateThreshold day defaults to end of month
          ' which is 28
          ' if baseDate is Feb-29 and the AddDateThreshold date is Feb-28, then tack on another day.
          If baseDate.Day = 29 And baseDate.Month = 2 And _
             AddDateThreshold.Day <> 29 Then

            AddDateThreshold = AddDateThreshold.AddDays(1)
          End If
      End Select
    End Function

    ''' <summary>
    ''' Returns baseDate unchanged when lagValue is zero or negative, or when lagUnits is neither
    ''' Days nor Years. Example: 29 Feb 2000 plus 1 Year gives 28 Feb 2001 from AddYears, and the
    ''' check below moves it to 1 Mar 2001.
    ''' </summary>
    Public Shared Function AddLag(ByVal baseDate As DateTime, ByVal lagValue As Integer, ByVal lagUnits As String) As DateTime
      AddLag = baseDate
      If lagValue > 0 Then
        Select Case lagUnits
          Case "Days"
            AddLag = baseDate.AddDays(lagValue)
          Case "Years"
            AddLag = baseDate.AddYears(lagValue)
            ' if baseDate is last date of Feb, AddYear's default of non-leap year may result in errors
            If baseDate.Day = 29 And baseDate.Month = 2 And _
               AddLag.Day <> 29 Then
              AddLag = AddLag.AddDays(1)
            End If
        End Select
      End If
    End Function

    ''' <summary>
    ''' Converts a threshold to days. Days stay unchanged and Years are multiplied by 365.25, so 2
    ''' Years gives 730.5. Any other unit returns zero, the Decimal default.
    ''' </summary>
    Private Function ConvertDurationUnits(ByVal category As Decimal) As Decimal
      Select Case mUnits
        Case "Days"
          ConvertDurationUnits = category
        Case "Years"
          ConvertDurationUnits = CDec(CDbl(category) * 365.25)
        Case Else
      End Select
    End Function
#End Region

#Region " Private Instance Members "
    Private mName As String
    Private mId As Integer
    Private mAgentId As Integer
    Private mDescription As String
    Private mStratifierType As String
    Private mColumn As String
    Private mStratify As Boolean
    Private mUnits As String
#End Region

    ''' <summary>
    ''' The display text is the Name alone.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return mName
    End Function
  End Class

End Namespace
