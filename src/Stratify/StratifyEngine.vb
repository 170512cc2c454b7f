' Stratifies a study cohort by walking each person's history rows, cutting follow-up into date
' periods, and writing one HistoryCell per period tagged with a calendar period, an age category
' and a temporal group id. Execute does all the work in order: it clears the output tables, builds
' the cells person by person, assigns fixed group ids to persons, expands every distinct group id
' back into per-stratifier category rows, and then aggregates the CohortNumerator and
' CohortDenominator tables. Group ids use a mixed-radix code built by CalculateHash and decoded by
' DeriveCategory, so those two must stay in step. Cancel sets a flag that every loop in Execute
' checks.
Namespace Stratify

    Public Class StratifyEngine

        ''' <summary>
        ''' Reads the total of N over all CohortNumerator rows; an empty table makes Sum return
        ''' NULL, which leaves the result at 0.
        ''' </summary>
        Public Shared Function CalculateNumerator(ByVal studyConnection As SqlClient.SqlConnection) As Integer
            Dim count As Integer = 0
            Dim command As SqlClient.SqlCommand = studyConnection.CreateCommand

            command.CommandText = "SELECT Sum(N) From CohortNumerator"
            Dim reader As SqlClient.SqlDataReader = command.ExecuteReader

            If reader.Read Then
                If Not reader.IsDBNull(0) Then
                    count = reader.GetInt32(0)
                End If
            End If
            reader.Close()
            Return count
        End Function

        ''' <summary>
        ''' In rate mode the denominator is person-years, taken from the person-days that Execute
        ''' stores in CohortDenominator.Denom.
        ''' </summary>
        Public Shared Function CalculateDenominator(ByVal studyConnection As SqlClient.SqlConnection, ByVal study As Objects.Study) As Double
            If study.RateSet.Proportions Then
                ' In proportions mode this simply returns the same outcome count that
                ' CalculateNumerator gives.
                Return CalculateNumerator(studyConnection)
            Else
                Dim total As Double = 0
                Dim command As SqlClient.SqlCommand = studyConnection.CreateCommand

                ' Each Denom is converted to bigint before summing so large day totals do not
                ' overflow int, and dividing by 365.25 turns days into years, e.g. 730.5 total
                ' days gives 2.0.
                command.CommandText = "SELECT (Sum(Convert(bigint,Denom))/365.25) From CohortDenominator"
                Dim reader As SqlClient.SqlDataReader = command.ExecuteReader

                If reader.Read Then
                    If Not reader.IsDBNull(0) Then
                        ' CDec takes the numeric SQL result and the function return widens it to
                        ' Double.
                        total = CDec(reader.GetValue(0))
                    End If
                End If
                reader.Close()
                Return total
            End If
        End Function

        ''' <summary>
        ''' Raised synchronously from inside Execute every 20 persons in the temporal pass, on the
        ''' 1st, 21st, 41st and so on in the fixed pass, and once before each later phase with 100
        ''' percent.
        ''' </summary>
        Public Event OnProgress(ByVal progressDescription As String, ByVal percentComplete As Integer, ByVal personCount As Integer, ByVal personReject As Integer, ByVal historyCount As Integer, ByVal historyReject As Integer, ByVal numeratorCount As Integer, ByVal denominatorCount As Long)

        ''' <summary>
        ''' Cancellation flag read by every row loop in Execute; Execute resets it at its start, so
        ''' a Cancel made before Execute begins has no effect.
        ''' </summary>
        Private mCancel As Boolean

        ''' <summary>
        ''' Returns False when cancelled or when an exception is shown, and the options below are
        ''' then not written as completed.
        ''' </summary>
        Public Function Execute(ByVal systemConnection As SqlClient.SqlConnection, ByVal studyConnection As SqlClient.SqlConnection, ByVal study As Objects.Study) As Boolean
            ' Declared up front because it also serves as the For Each variable over the temporal
            ' stratifiers for each person.
            Dim tempstrat As Objects.TemporalStratifier = Nothing

            mCancel = False
            ' Clears all five output tables first, so every run rebuilds cells, groups, numerator
            ' and denominator from scratch.
            Database.DatabaseEngine.ClearTable(studyConnection, "FixedGroup", False, False)
            Database.DatabaseEngine.ClearTable(studyConnection, "TemporalGroup", False, False)
            Database.DatabaseEngine.ClearTable(studyConnection, "HistoryCell", True, False)
            Database.DatabaseEngine.ClearTable(studyConnection, "CohortDenominator", True, False)
            Database.DatabaseEngine.ClearTable(studyConnection, "CohortNumerator", True, False)

            Dim temporal As New Objects.TemporalStratifierCollection
            temporal.Load(studyConnection)
            ' Holds category collections only for stratifiers whose Stratify flag is set, so a
            ' missing key means the stratifier is not in use.
            Dim temporalCategories As Hashtable = GetTemporalCategories(studyConnection, temporal)
            Dim fixed As New Objects.FixedStratifierCollection
            fixed.Load(studyConnection)
            Dim fixedCategories As Hashtable = GetFixedCategories(studyConnection, fixed)
            Dim agents As New Objects.AgentCollection
            agents.Load(studyConnection)

            ' Initialize counters
            Dim personcnt As Integer = 0
            Dim personrejcnt As Integer = 0
            Dim personTotal As Integer = 0
            Dim historycnt As Integer = 0
            Dim outcomecnt As Integer = 0
            Dim denominatorCount As Long = 0
            Dim historyrejcnt As Integer = 0
            Dim hreader As SqlClient.SqlDataReader = Nothing
            Dim breader As SqlClient.SqlDataReader = Nothing
            Dim hstudyConnection As SqlClient.SqlConnection = Nothing
            Dim bstudyConnection As SqlClient.SqlConnection = Nothing
            Dim reject As String = ""

            Try
                Dim command1 As SqlClient.SqlCommand = studyConnection.CreateCommand
                Dim groupInsertCommand As SqlClient.SqlCommand

                ' Run the person query to get total person count (for progress bar)
                command1.CommandText = "SELECT Count(PersonId) From Person"
                breader = command1.ExecuteReader()
                ' personTotal only scales the progress percentage.
                If breader.Read Then personTotal = breader.GetInt32(0)
                breader.Close()

                ' Run the person and history query in sync.
                command1.CommandText = "SELECT H.HistoryId, H.PersonId, H.BeginDate, H.EndDate, " _
                                     & "P.DOB, P.DLO, P.Deceased, P.PyBeg " _
                                     & "FROM History H LEFT JOIN Person P ON (H.PersonId = P.PersonId) " _
                                     & "ORDER BY H.HistoryId"
                command1.CommandTimeout = 3000
                ' SqlClient lets a connection have only one open data reader, so the stratifier
                ' reader needs its own connection to stay open beside the history reader.
                hstudyConnection = Database.DatabaseEngine.OpenStudyConnection(studyConnection.Database)

                Dim hcommand1 As SqlClient.SqlCommand = hstudyConnection.CreateCommand
                hcommand1.CommandText = "SELECT S.HistoryId, S.StratifierId, S.DoubleValue, S.StringValue " _
                                      & "FROM HistoryStratifier S " _
                                      & "ORDER BY S.HistoryId, S.StratifierId"
                hcommand1.CommandTimeout = 120

                ' Both readers are ordered by HistoryId, which lets the loop below merge them in a
                ' single forward pass.
                hreader = hcommand1.ExecuteReader()
                breader = command1.ExecuteReader()

                Dim hist As New ArrayList
                ' A third connection is opened for the inserts and updates, because the other two
                ' connections are busy with open readers.
                bstudyConnection = Database.DatabaseEngine.OpenStudyConnection(studyConnection.Database)
                Dim historyCellInsertCommand As SqlClient.SqlCommand = Objects.HistoryCell.PrepareInsertCommand(bstudyConnection)
                Dim outcomeUpdateCommand As SqlClient.SqlCommand = Objects.Outcome.PrepareUpdateCommand(bstudyConnection)
                Dim personLoadCommand As SqlClient.SqlCommand = objects.Person.PrepareLoadCommand(bstudyConnection)
                Dim personUpdateCommand As SqlClient.SqlCommand = objects.Person.PrepareUpdateCommand(bstudyConnection)
                Dim PersonId As String = ""

                ' An empty result closes the reader at once, so the IsClosed test doubles as the
                ' end-of-data signal for every loop below.
                If Not breader.Read Then breader.Close()
                If Not hreader.Read Then hreader.Close()
                While Not breader.IsClosed And Not mcancel
                    hist.Clear()
                    ' Person fields come from the first history row of each person, since the join
                    ' repeats them on every row.
                    PersonId = breader.GetString(1)
                    personcnt += 1
                    ' Columns 4 to 7 are DOB, DLO, Deceased and PyBeg, so follow-up runs from
                    ' PyBeg to DLO inclusive.
                    Dim endDate As Date = breader.GetDateTime(5)
                    Dim DOBDate As Date = breader.GetDateTime(4)
                    Dim deceased As Boolean = breader.GetBoolean(6)
                    Dim beginDate As Date = breader.GetDateTime(7)

                    ' Slurp up history rows for person until person does not match.
                    While breader.GetString(1) = PersonId
                        ' A person's rows are gathered only while they stay consecutive in
                        ' HistoryId order; once another person's row appears, the group ends and
                        ' the person is handled here.
                        historycnt += 1
                        Dim currentHistory As New Objects.History
                        currentHistory.Stratifiers = New ArrayList
                        currentHistory.Load(breader)
                        ' Stratifiers are cleared after Load and refilled only from the second
                        ' reader.
                        currentHistory.Stratifiers.Clear()
                        hist.Add(currentHistory)
                        If Not hreader.IsClosed Then
                            ' Takes every HistoryStratifier row whose HistoryId matches this
                            ' history, which advances the second reader in step with the first.
                            While hreader.GetInt32(0) = currentHistory.Id
                                If Not hreader.IsDBNull(1) Then
                                    Dim s As New Objects.HistoryStratifier
                                    s.Load(hreader)
                                    currentHistory.Stratifiers.Add(s)
                                End If
                                ' Once the second reader runs out it is closed, and later
                                ' histories skip the merge through the IsClosed test.
                                If Not hreader.Read Then
                                    hreader.Close()
                                    Exit While
                                End If
                            End While
                        End If
                        ' When the main reader runs out, both loops end; the outer loop sees the
                        ' reader closed after this person has been written.
                        If Not breader.Read Then
                            breader.Close()
                            Exit While
                        End If
                    End While

                    If hist.Count > 0 Then

                        Dim dates As New ArrayList
                        ' Determine next summary period date, for each calendar period
                        For Each calendarPeriod As Objects.CalendarPeriod In study.CalendarPeriods.Values
                            ' Only period starts strictly after beginDate and no later than
                            ' endDate split the follow-up; beginDate itself is added separately
                            ' below.
                            If calendarPeriod.BeginDate > beginDate And calendarPeriod.BeginDate <= endDate Then
                                dates.Add(calendarPeriod.BeginDate)
                            End If
                        Next

                        ' Determine next summary date, for each age category
                        For Each ageCategory As Objects.Age In study.AgeCategories.Values
                            Dim nextDate As Date = DOBDate.AddYears(ageCategory.EntryPointYears)
                            ' AddYears maps 29 February to 28 February in a non-leap year, so the
                            ' day is moved on, e.g. a DOB of 2000-02-29 with 1 entry year gives
                            ' 2001-02-28 and then 2001-03-01.
                            If DOBDate.Day = 29 And DOBDate.Month = 2 And nextDate.Day <> 29 Then
                                nextDate = nextDate.AddDays(1)
                            End If
                            If nextDate > beginDate And nextDate <= endDate Then
                                dates.Add(nextDate)
                            End If
                        Next

                        ' Determine next summary period date, for each temporal stratifier
                        For Each tempstrat In temporal.Values
                            ' The ArrayList is a reference, so any dates the stratifier adds land
                            ' in the same list used below.
                            If tempstrat.Stratify Then
                                Dim categories As Objects.TemporalCategoryCollection = temporalCategories(tempstrat.Id)
                                ' dates will be passed byref and update by tempstrat
                                tempstrat.UpdateTransitionDates(dates, hist, categories, agents, beginDate, endDate, study.StratifyOptions)
                            End If
                        Next

                        ' add begin date
                        dates.Add(beginDate)

                        ' endDate + 1 is an exclusive end marker that closes the last period; with
                        ' a single-day or reversed span, no marker is added.
                        If endDate > beginDate Then
                            dates.Add(endDate.AddDays(1))
                        End If

                        ' After sorting, equal dates sit next to each other, and the cell test
                        ' below only fires on the last of a run of equal dates.
                        dates.Sort()

                        ' Start a transaction for historycells for each person, to avoid orphan cells for person.
                        historyCellInsertCommand.Transaction = bstudyConnection.BeginTransaction
                        ' Cell ids are numbered from 1 within each person and count only inserted
                        ' cells.
                        Dim i As Integer = 1
                        Dim hash As Long = -1
                        ' Saved so that a rejected person's person-days can be taken off the
                        ' running total again.
                        Dim savedDenominatorCount As Long = denominatorCount
                        For hpos As Integer = 0 To dates.Count - 1
                            ' Example: begin 2000-01-01, end 2000-12-31, a calendar period
                            ' starting 2000-07-01 gives dates 2000-01-01, 2000-07-01, 2001-01-01;
                            ' only the first two make cells.
                            If hpos = dates.Count - 1 And endDate > beginDate Then
                                ' Skip last date if endDate is after beginDate. It only closes the last period.
                                Exit For
                            End If
                            Dim CurrentDate As Date = dates(hpos)
                            ' If current date is the last date, OR
                            ' if it is earlier than the next date then store the person's history in the cell
                            '   for this time period, find the cell defined by this cohort
                            If hpos = dates.Count - 1 Or (hpos <> dates.Count - 1 AndAlso dates(hpos + 1) > CurrentDate) Then
                                ' hash is reset for each cell, so after the loop it holds the
                                ' value of the last cell evaluated, and the acceptance test below
                                ' reads that value.
                                hash = 0
                                For Each st As Objects.TemporalStratifier In temporal.Values
                                    If st.Stratify Then
                                        Dim categories As Objects.TemporalCategoryCollection = temporalCategories(st.Id)
                                        ' A Nothing result means the person is not in any category
                                        ' of this stratifier on this date; the cell is marked -1
                                        ' and the other stratifiers are not looked at.
                                        Dim cat As Objects.TemporalCategory = categories.Lookup(st, CurrentDate, hist, study.StratifyOptions)

                                        If cat Is Nothing Then
                                            reject = "Failed to reach minimum " & st.Name
                                            hash = -1
                                            Exit For
                                        Else
                                            ' Each stratifier adds its mixed-radix digit to the
                                            ' hash, e.g. category 2 of stratifier 1 with 3
                                            ' categories and category 2 of stratifier 2 gives 1 +
                                            ' 3 = 4.
                                            hash += CalculateHash(st.Id, temporalCategories, cat.Id)
                                        End If
                                    End If
                                Next
                                Dim hc As New Objects.HistoryCell
                                hc.PersonId = PersonId
                                hc.CalendarPeriod = study.CalendarPeriods.Lookup(CurrentDate)
                                hc.AgeCategory = study.AgeCategories.Lookup(DOBDate, CurrentDate)
                                ' Group ids start at 1, so a hash of 4 is stored as 5, and a
                                ' rejected hash of -1 becomes 0.
                                hc.GroupId = hash + 1

                                ' store number of days in-between for proportios computation/adjustments
                                If hpos < dates.Count - 1 Then
                                    ' Days up to the next date, which is the exclusive start of
                                    ' the next period; from 2000-01-01 to 2000-07-01 this is 182.
                                    hc.PersonDays = DateDiff(DateInterval.Day, CurrentDate, dates(hpos + 1))
                                Else
                                    hc.PersonDays = 0
                                End If

                                ' Cells with hash -1 are never inserted, and person-days are added
                                ' to the running total only in rate mode.
                                If hash <> -1 Then
                                    hc.CellId = i
                                    hc.Insert(historyCellInsertCommand)
                                    i += 1
                                    If Not study.RateSet.Proportions Then denominatorCount += hc.PersonDays
                                End If

                            End If
                        Next

                        ' Runs only when the last cell was accepted.
                        If hash <> -1 Then
                            ' Person has matched.  Are we validating exposures?  If so,
                            ' we need to check for at least one positive-exposure stratify
                            ' temporal history for person.  If none, then throw all
                            ' person histories away.
                            Dim hasExposureStratifier As Boolean = False
                            Dim hasPositiveExposure As Boolean = False
                            For Each p As Objects.History In hist
                                For Each s As Objects.HistoryStratifier In p.Stratifiers
                                    ' Only stratifiers that are being stratified and whose type is
                                    ' not STAT, GCAT or CAT count as exposures; a single
                                    ' DoubleValue above 0 ends both loops.
                                    Dim ts As Objects.TemporalStratifier = temporal(s.StratifierId)
                                    If ts.Stratify And
                                       ts.StratifierType <> "STAT" And
                                       ts.StratifierType <> "GCAT" And
                                       ts.StratifierType <> "CAT" Then
                                        hasExposureStratifier = True
                                        If s.DoubleValue > 0.0 Then
                                            hasPositiveExposure = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                If hasPositiveExposure Then Exit For
                            Next
                            ' A person with no exposure-type stratifier at all is kept; rejection
                            ' needs exposure data that is never positive.
                            If hasExposureStratifier And Not hasPositiveExposure Then
                                reject = "No exposure"
                                hash = -1
                            End If
                        End If

                        ' Rollback drops every cell inserted for this person, so a rejected person
                        ' leaves only a RejectReason on the Person row.
                        If hash = -1 Then
                            personrejcnt += 1
                            historyrejcnt += hist.Count
                            historyCellInsertCommand.Transaction.Rollback()
                            ' Rejected.  Touch person.
                            Dim person As New objects.Person
                            person.Load(personLoadCommand, PersonId)
                            person.RejectReason = reject
                            person.Update(personUpdateCommand)
                            ' Puts back the person-days that were added for the dropped cells.
                            denominatorCount = savedDenominatorCount
                        Else
                            ' Accepted.  Increment the denominator count.
                            If study.RateSet.Proportions Then
                                ' In proportions mode each accepted person adds 1, in place of
                                ' person-days.
                                denominatorCount += 1
                            End If
                            historyCellInsertCommand.Transaction.Commit()
                        End If

                        ' Outcomes are loaded for every person, whether or not accepted, but are
                        ' only rewritten when the person is deceased or the rate set uses
                        ' diagnoses.
                        Dim outcomes As ArrayList = Objects.Outcome.Load(bstudyConnection, PersonId, Not study.RateSet.Multicause)

                        'the outcome dxdate is required to place the outcome in the correct historycell
                        If deceased Or study.RateSet.Diagnosis Then
                            For Each c As Objects.Outcome In outcomes
                                ' Rejected persons get CellId 0, which matches no cell since ids
                                ' start at 1; accepted ones are put in the person's last inserted
                                ' cell, i - 1.
                                If hash = -1 Then
                                    c.CellId = 0
                                Else
                                    c.CellId = i - 1
                                    outcomecnt += 1
                                End If
                                c.Update(outcomeUpdateCommand)
                            Next
                        End If
                    End If
                    ' Integer / gives a Double that CInt rounds, e.g. 40 of 150 persons gives
                    ' 26.67 and shows 27.
                    If (personcnt Mod 20) = 0 Then
                        RaiseEvent OnProgress("Stratifying temporal stratifiers...", CInt((personcnt * 100) / personTotal), personcnt, personrejcnt, historycnt, historyrejcnt, outcomecnt, denominatorCount)
                    End If
                End While
                If Not breader.IsClosed Then breader.Close()
                If Not hreader.IsClosed Then hreader.Close()

                ' PersonStratifier is read ordered by PersonId so each person's rows form one
                ' block.
                command1.CommandText = "SELECT * FROM PersonStratifier ORDER BY PersonId"
                breader = command1.ExecuteReader()
                PersonId = ""
                If Not breader.Read Then breader.Close()
                Dim fixedPersonCount As Integer = 0
                ' Update fixed groupid in person table
                While Not breader.IsClosed And Not mcancel
                    fixedPersonCount += 1
                    PersonId = breader.GetString(0)
                    Dim personHash As Long = 0
                    ' The fixed group hash uses the same mixed-radix scheme as the temporal one,
                    ' but over fixed stratifiers, and collects one digit per stratifying row.
                    While breader.GetString(0) = PersonId
                        Dim p As New Objects.PersonStratifier
                        p.Load(breader)
                        Dim pCategories As Objects.FixedCategoryCollection = fixedCategories(p.StratifierId)
                        Dim ps As Objects.FixedStratifier = fixed(p.StratifierId)
                        ' Non-stratifying stratifiers have no entry in fixedCategories, so they
                        ' are looked up only under this test.
                        If ps.Stratify Then
                            Dim c As Objects.FixedCategory = pCategories.Lookup(p.Value)
                            personHash += CalculateHash(ps.Id, fixedCategories, c.Id)
                        End If
                        If Not breader.Read Then
                            breader.Close()
                            Exit While
                        End If
                    End While
                    Dim person As New objects.Person
                    person.Load(personLoadCommand, PersonId)
                    ' A person with no stratifying rows keeps a hash of 0 and gets GroupId 1.
                    person.GroupId = personHash + 1
                    person.Update(personUpdateCommand)
                    If fixedPersonCount Mod 20 = 1 Then
                        RaiseEvent OnProgress("Stratifying fixed stratifiers...", CInt((fixedPersonCount * 100) / personTotal), personcnt, personrejcnt, historycnt, historyrejcnt, outcomecnt, denominatorCount)
                    End If
                End While
                If Not breader.IsClosed Then breader.Close()
                If Not hreader.IsClosed Then hreader.Close()
                RaiseEvent OnProgress("Processing temporal stratify groups...", 100, personcnt, personrejcnt, historycnt, historyrejcnt, outcomecnt, denominatorCount)

                ' Pass two - now that history cells have been marked with group id,
                ' iterate distinct group ids and create stratify datarow for
                ' each one in stratify groups table.
                command1.CommandText = "SELECT DISTINCT GroupId From HistoryCell Where GroupId Is Not Null"
                ' The inserts use hstudyConnection, whose reader is closed by now, while breader
                ' keeps studyConnection busy.
                groupInsertCommand = Objects.TemporalGroup.PrepareInsertCommand(hstudyConnection)

                ' One TemporalGroup object is reused; every field is set again before each Insert.
                Dim tg As New Objects.TemporalGroup
                breader = command1.ExecuteReader()
                While breader.Read And Not mcancel
                    tg.Id = breader.GetInt64(0)
                    For Each temporalstratifier As Objects.TemporalStratifier In temporal.Values
                        Dim tempCategories As Objects.TemporalCategoryCollection = temporalCategories(temporalstratifier.Id)
                        If Not tempCategories Is Nothing Then
                            ' Decodes this stratifier's digit from the group id, giving one row
                            ' per group and stratifier.
                            Dim tempCategory As Objects.TemporalCategory = DeriveCategory(temporalstratifier.Id, temporalCategories, tg.Id)
                            tg.StratifierId = temporalstratifier.Id
                            tg.CategoryId = tempCategory.Id
                            tg.Insert(groupInsertCommand)
                        End If
                    Next
                End While
                breader.Close()

                ' Pass three - now that person has been marked with group id,
                ' iterate distinct group ids and create stratify datarow for
                ' each one in stratify groups table.
                RaiseEvent OnProgress("Processing fixed stratify groups...", 100, personcnt, personrejcnt, historycnt, historyrejcnt, outcomecnt, denominatorCount)
                command1.CommandText = "SELECT DISTINCT GroupId From Person Where GroupId Is Not Null"
                ' The fixed groups repeat the temporal decoding, taking their ids from
                ' Person.GroupId.
                groupInsertCommand = Objects.FixedGroup.PrepareInsertCommand(hstudyConnection)
                Dim fg As New Objects.FixedGroup
                breader = command1.ExecuteReader()
                While breader.Read And Not mcancel
                    fg.Id = breader.GetInt64(0)
                    For Each fixedstratifier As Objects.FixedStratifier In fixed.Values
                        Dim fixedCategoryCollection As Objects.FixedCategoryCollection = fixedCategories(fixedstratifier.Id)
                        If Not fixedCategoryCollection Is Nothing Then
                            Dim fixedCategory As Objects.FixedCategory = DeriveCategory(fixedstratifier.Id, fixedCategories, fg.Id)
                            fg.StratifierId = fixedstratifier.Id
                            fg.CategoryId = fixedCategory.Id
                            fg.Insert(groupInsertCommand)
                        End If
                    Next
                End While
                breader.Close()

                'generate the cohort numerator table
                If Not mcancel Then
                    RaiseEvent OnProgress("Generating Cohort Numerator...", 100, personcnt, personrejcnt, historycnt, historyrejcnt, outcomecnt, denominatorCount)

                    ' Outcomes are counted per combination of person categories, cell categories
                    ' and both group ids; outcomes with CellId 0 drop out of the inner join with
                    ' HistoryCell.
                    command1.CommandText = "INSERT INTO CohortNumerator(GenCatID, RaceCatID, AgeCatID, CalPdID, MinorCauseID, TemporalGroupID, FixedGroupID, N) " _
                                         & "SELECT P.GenCatID, P.RaceCatID, C.AgeCatID, C.CalPdID, O.MinorCauseID, C.GroupID, P.GroupID, COUNT(O.PersonID) AS N " _
                                         & "FROM Outcome O LEFT OUTER JOIN Person P ON O.PersonID = P.PersonID " _
                                         & "INNER JOIN HistoryCell C ON O.CellID = C.CellID AND O.PersonID = C.PersonID " _
                                         & "GROUP BY P.GenCatID, P.RaceCatID, C.AgeCatID, C.CalPdID, O.MinorCauseID, C.GroupID, P.GroupID"
                    command1.CommandType = CommandType.Text
                    command1.ExecuteNonQuery()

                    'generate the cohort denominator table
                    RaiseEvent OnProgress("Generating Cohort Denominator...", 100, personcnt, personrejcnt, historycnt, historyrejcnt, outcomecnt, denominatorCount)
                    ' Proportions mode counts person-cells, while rate mode sums person-days;
                    ' cells with 0 days are left out in both.
                    If study.RateSet.Proportions Then
                        command1.CommandText = "INSERT INTO CohortDenominator(GenCatID, RaceCatID, AgeCatID, CalPdID, TemporalGroupID, FixedGroupID, Denom) " _
                                             & "SELECT P.GenCatID, P.RaceCatID, C.AgeCatID, C.CalPdID, " _
                                             & " C.GroupID, P.GroupID, Count(C.PersonID) AS Denom " _
                                             & "FROM Person P INNER JOIN HistoryCell C ON P.PersonID = C.PersonID " _
                                             & "And C.PersonDays > 0 " _
                                             & "GROUP BY P.GenCatID, P.RaceCatID, C.AgeCatID, C.CalPdID, C.GroupID, P.GroupID"
                        command1.CommandType = CommandType.Text
                    Else
                        command1.CommandText = "INSERT INTO CohortDenominator(GenCatID, RaceCatID, AgeCatID, CalPdID, TemporalGroupID, FixedGroupID, Denom) " _
                                             & "SELECT P.GenCatID, P.RaceCatID, C.AgeCatID, C.CalPdID, " _
                                             & " C.GroupID, P.GroupID, Sum(C.PersonDays) AS Denom " _
                                             & "FROM Person P INNER JOIN HistoryCell C ON P.PersonID = C.PersonID " _
                                             & "And C.PersonDays > 0 " _
                                             & "GROUP BY P.GenCatID, P.RaceCatID, C.AgeCatID, C.CalPdID, C.GroupID, P.GroupID"
                        command1.CommandType = CommandType.Text
                    End If
                    command1.ExecuteNonQuery()

                End If

            Catch ex As Exception
                ' Any failure shows the message and returns False; Finally still closes the
                ' readers and the two extra connections, and the completion options are not
                ' written.
                MsgBox(ex.Message)
                Return False

            Finally

                If Not breader Is Nothing Then
                    If Not breader.IsClosed Then breader.Close()
                End If
                If Not hreader Is Nothing Then
                    If Not hreader.IsClosed Then hreader.Close()
                End If
                If Not hstudyConnection Is Nothing Then hstudyConnection.Close()
                If Not bstudyConnection Is Nothing Then bstudyConnection.Close()
            End Try

            ' Totals are read back from the tables just built, not from the in-memory counters,
            ' except for the reject count.
            If Not mCancel Then
                Dim options As Objects.StratifyOptions = study.StratifyOptions
                options.Numerator = CalculateNumerator(studyConnection)
                options.Denominator = CalculateDenominator(studyConnection, study)
                options.Rejects = personrejcnt
                options.Completed = True
                options.Update(studyConnection)
            End If
            Return Not mCancel

        End Function

        ''' <summary>
        ''' Because OnProgress is raised inside Execute, a handler can call this, and the loops stop
        ''' at their next check.
        ''' </summary>
        Public Sub Cancel()
            mCancel = True
        End Sub

        ''' <summary>
        ''' Inverts CalculateHash: e.g. group id 5 gives hash 4; for stratifier 2 the base is 3
        ''' (stratifier 1 has 3 categories) and (4 Mod 6) \ 3 = 1, so category key 2.
        ''' </summary>
        Public Shared Function DeriveCategory(ByVal stratifierId As Integer, ByVal categories As Hashtable, ByVal hash As Long) As Object

            Dim base As Long = 1
            ' Undoes the +1 offset that was added when the group id was stored.
            hash -= 1
            If stratifierId > 1 Then
                For i As Integer = 1 To stratifierId - 1
                    Dim scategories As SortedList = CType(categories.Item(i), SortedList)
                    ' Stratifiers with a lower id and no category entry count as a factor of 1,
                    ' the same as in CalculateHash.
                    If Not scategories Is Nothing Then base *= (scategories.Count)
                Next
            End If
            Dim scategories2 As SortedList = CType(categories.Item(stratifierId), SortedList)
            Dim catix As Integer = CInt(((hash Mod (base * scategories2.Count)) \ base))
            ' SortedList.Item here looks up by key, so category ids are expected to run from 1 to
            ' Count.
            Return scategories2.Item(catix + 1)

        End Function

        ''' <summary>
        ''' Returns this stratifier's weight, the product of the category counts of every lower
        ''' stratifier id present in the table, times its zero-based category index.
        ''' </summary>
        Private Shared Function CalculateHash(ByVal stratifierId As Integer, ByVal categories As Hashtable, ByVal categoryId As Integer) As Long
            Dim hash As Long = 1
            If stratifierId > 1 Then
                For i As Integer = 1 To stratifierId - 1
                    Dim scategories As SortedList = CType(categories.Item(i), SortedList)
                    If Not scategories Is Nothing Then hash *= (scategories.Count)
                Next
            End If
            ' Category 1 always adds 0, so a person in the first category of every stratifier
            ' hashes to 0 and gets group 1.
            hash = hash * (categoryId - 1)
            Return hash
        End Function

        ''' <summary>
        ''' The categories of every stratifier are loaded, but only stratifying ones are kept, keyed
        ''' by stratifier id.
        ''' </summary>
        Public Shared Function GetTemporalCategories(ByVal studyConnection As SqlClient.SqlConnection, ByVal temporal As Objects.TemporalStratifierCollection) As Hashtable
            ' Create a table of temporal categories
            Dim categories As New Hashtable
            For Each stratifier As Objects.TemporalStratifier In temporal.Values
                Dim stratifierCategories As New Objects.TemporalCategoryCollection
                stratifierCategories.Load(studyConnection, stratifier.Id)
                If stratifier.Stratify Then categories.Add(stratifier.Id, stratifierCategories)
            Next
            Return categories
        End Function

        ''' <summary>
        ''' Built the same way as the temporal table; CalculateHash and DeriveCategory use its keys
        ''' and counts as the radix for fixed groups.
        ''' </summary>
        Public Shared Function GetFixedCategories(ByVal studyConnection As SqlClient.SqlConnection, ByVal fixed As Objects.FixedStratifierCollection) As Hashtable
            ' Create a table of fixed categories
            Dim categories As New Hashtable
            For Each stratifier As Objects.FixedStratifier In fixed.Values
                Dim stratifierCategories As New Objects.FixedCategoryCollection
                stratifierCategories.Load(studyConnection, stratifier.Id)
                If stratifier.Stratify Then categories.Add(stratifier.Id, stratifierCategories)
            Next
            Return categories
        End Function
    End Class

End Namespace
