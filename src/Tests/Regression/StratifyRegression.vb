' Regression tests run a study through import and, in most cases, stratification, then write one
' result list to an XML file and score it against a named baseline. Each test starts from
' LoadDefaultOptions with its own case name. It edits ImportOptions and saves them with Update
' before LoadTestData. Where stratification matters, it edits StratifyOptions and saves them
' before StratifyTestData. CM0014 repeats the stratify, export and compare cycle three times on
' one loaded data set, changing only stratify options between runs.
Imports NUnit.Framework
Imports Ltas.Objects
Imports Ltas.Import

Namespace Tests.Regression
    <TestFixture()> _
    Public Class StratifyRegression
        Inherits BaseTestFixture

        <Test()> _
        Public Sub B85()
            ' run with the defaults options modified
            ' Import options changes
            '   Need "exposure"
            LoadDefaultOptions("B85")
            ' The agent name "Exposure" is the same string given to the history column below;
            ' StratifyLevel, StratifyTsfe and StratifyTsle are all switched on for it.
            Dim a As New Agent
            a.Name = "Exposure"
            a.Description = "Exposure"
            a.Id = 1
            a.StratifyLevel = True
            a.StratifyTsfe = True
            a.StratifyTsle = True
            mStudy.ImportOptions.Agents.Add(a)


            Dim col As New ImportColumn("Exposure", "Exposure", ImportColumn.ColumnType.ExposureHistory, 1)
            col.Stratify = True
            ' Number is one past the current count, so a list that already holds 4 history columns
            ' gives this one 5, placing it after the existing ones.
            col.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
            mStudy.ImportOptions.HistoryColumns.Add(col)


            ' The options are saved before LoadTestData, so the load runs after the modified
            ' import setup has been written through mStudyConnection.
            mStudy.ImportOptions.Update(mStudyConnection)

            ' Load Data
            LoadTestData()

            Dim file As String = GetTestPath("Actual\B85ActualPCD.xml")
            ' FileMode.Create truncates any actual output file left by an earlier run instead of
            ' appending to it.
            Dim writer As System.IO.TextWriter = New System.IO.StreamWriter(New System.IO.FileStream(file, IO.FileMode.Create))
            Objects.PersonalCumulativeList.ExportXml(mStudyConnection, writer, False)
            ' Close flushes the StreamWriter buffer and releases the file before
            ' CompareDiffAndScore reads it; without it the compared file could be incomplete or
            ' still locked.
            writer.Close()

            ' The case name "B85" and the suffix "PCD" match the actual file name B85ActualPCD.xml
            ' built above.
            CompareDiffAndScore(file, "B85", "PCD", "Personal Cumulative Dose")
        End Sub

        <Test()> _
        Public Sub SR101()
            ' Run with the defaults options
            ' - reset stratify options
            ' - add an exposure stratify variable
            '   need exposures with levels >10, <10 and <1e-5
            LoadDefaultOptions("SR101")
            Dim a As New Agent
            a.Name = "Exposure"
            a.Description = "Exposure"
            a.Id = 1
            a.StratifyLevel = True
            ' Only StratifyLevel is set here, unlike B85, which also turns on StratifyTsfe and
            ' StratifyTsle.
            mStudy.ImportOptions.Agents.Add(a)

            Dim col As New ImportColumn("Exposure", "Exposure", ImportColumn.ColumnType.ExposureHistory, 1)
            col.Stratify = True
            col.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
            mStudy.ImportOptions.HistoryColumns.Add(col)

            mStudy.ImportOptions.Update(mStudyConnection)

            ' Load Data
            LoadTestData()

            ' reset stratify options
            mStudy.StratifyOptions.Agents.Clear()
            ' Each stratify option list is cleared and refilled after the data is loaded, leaving
            ' one agent, one lag unit and one lag value (zero days), so entries line up at index
            ' 0.
            mStudy.StratifyOptions.Agents.Add("Exposure")
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Add("Days")
            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeValues.Add(0)

            Dim labels As New ArrayList
            Dim values As New ArrayList

            ' Labels and values pair by position: index 0 is "1e-5 < 10" with cut point 0.00001
            ' and index 1 is "10+" with 10.0, so by the labels an exposure of 5 belongs to the
            ' first and 12 to the second.
            labels.Add("1e-5 < 10")
            values.Add(0.00001)

            labels.Add("10+")
            values.Add(10.0)

            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            ' The whole labels list is added as a single element, so stratifiers, category labels,
            ' category values and units each hold exactly one entry at index 0.
            mStudy.StratifyOptions.TemporalCategoryLabels.Add(labels)
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Add(values)
            mStudy.StratifyOptions.TemporalStratifiers.Clear()

            mStudy.StratifyOptions.TemporalStratifiers.Add("Exposure level")
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.TemporalCategoryUnits.Add("Rads")

            ' Clearing the fixed stratifiers leaves "Exposure level" as the only stratifier for
            ' this run.
            mStudy.StratifyOptions.FixedStratifiers.Clear()
            mStudy.StratifyOptions.Update(mStudyConnection)

            StratifyTestData()

            Dim file As String = GetTestPath("Actual\SR101ActualSR.xml")
            Dim writer As System.IO.TextWriter = New System.IO.StreamWriter(New System.IO.FileStream(file, IO.FileMode.Create))
            Objects.StratifyRejectList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(file, "SR101", "SR", "Stratify Rejects")
        End Sub

        <Test()> _
        Public Sub B130()
            ' B130 keeps the default options unchanged and only loads and stratifies before
            ' exporting the cohort denominator.
            LoadDefaultOptions("B130")

            ' Load Data
            LoadTestData()
            StratifyTestData()

            Dim file As String = GetTestPath("Actual\B130ActualCD.xml")
            Dim writer As System.IO.TextWriter = New System.IO.StreamWriter(New System.IO.FileStream(file, IO.FileMode.Create))
            Objects.CohortDenominatorList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(file, "B130", "CD", "Cohort Denominator")
        End Sub

        <Test()> _
        Public Sub CM0014()
            'STRATIFY - SEPARATE LAG
            ' change the default options so that:
            '   an exposure agent is added (with 3 levels of exposure)
            '   history units are set to Rads, importing risk days from begin file
            '     to end file (or dlo)
            '   Save a copy of the cohortdenominator.xml file where stratify categories
            '     are: -1, 0-<10, 10-<20, 20+ seperate lag time is turned ON with lag time = 10 years
            '   Save a copy of the cohortdenominator.xml file where stratify categories
            '     are: 0-<10, 10-<20, 20+ seperate lag time is turned OFF with lag time = 10 years 
            '   Save a copy of the cohortdenominator.xml file where stratify categories
            '     are: 0-<10, 10-<20, 20+ seperate lag time is turned OFF with lag time = 0
            LoadDefaultOptions("CM0014")
            Dim e As New Agent
            e.Name = "Exposure"
            e.Description = "Exposure"
            e.Id = 1
            e.StratifyLevel = True
            mStudy.ImportOptions.Agents.Add(e)


            Dim col As New ImportColumn("Exposure", "Exposure", ImportColumn.ColumnType.ExposureHistory, 3)
            col.Stratify = True
            col.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
            mStudy.ImportOptions.HistoryColumns.Add(col)

            mStudy.ImportOptions.Update(mStudyConnection)

            ' The risk-window flags are set after the first Update and saved by a second one: risk
            ' begins from the person file rather than at first exposure or study begin, and ends
            ' at dlo.
            mStudy.ImportOptions.BeginRiskFromPersonFile = True
            mStudy.ImportOptions.BeginRiskAtFirstExposed = False
            mStudy.ImportOptions.BeginRiskAtStudyBegin = False
            mStudy.ImportOptions.EndRiskAtDlo = True
            mStudy.ImportOptions.Update(mStudyConnection)

            ' Load Data
            LoadTestData()

            mStudy.StratifyOptions.Agents.Clear()
            mStudy.StratifyOptions.Agents.Add("Exposure")
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Add("Years")
            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeValues.Add(10)
            ' SeparateLag is turned on together with a single 10-year lag for the first of the
            ' three runs.
            mStudy.StratifyOptions.SeparateLag = True

            Dim labels As New ArrayList
            Dim values As New ArrayList

            labels.Add("Lagged Time")
            ' "Lagged Time" at -1 sits below the 0 cut point and is the extra category the case
            ' comment asks for only while separate lag is on.
            values.Add(-1D)
            labels.Add("0 < 10")
            values.Add(0)
            labels.Add("10 < 20")
            values.Add(10.0)
            labels.Add("20+")
            values.Add(20.0)

            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryLabels.Add(labels)
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Add(values)
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Add("Exposure level")
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()

            mStudy.StratifyOptions.TemporalCategoryUnits.Add("Rads")
            mStudy.StratifyOptions.FixedStratifiers.Clear()

            mStudy.StratifyOptions.Update(mStudyConnection)
            StratifyTestData()

            Dim file As String = GetTestPath("Actual\CM0014ActualCD.xml")
            Dim writer As System.IO.TextWriter = New System.IO.StreamWriter(New System.IO.FileStream(file, IO.FileMode.Create))
            Objects.CohortDenominatorList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(file, "CM0014", "CD", "Cohort Denominator")
            ' For the second run, RemoveAt(0) drops "Lagged Time" and -1 from both lists together,
            ' so the remaining categories 0, 10 and 20 stay paired with their labels before being
            ' re-added and saved.
            mStudy.StratifyOptions.SeparateLag = False
            labels.RemoveAt(0)
            values.RemoveAt(0)
            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryLabels.Add(labels)
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Add(values)
            mStudy.StratifyOptions.Update(mStudyConnection)

            StratifyTestData()

            file = GetTestPath("Actual\CM0014ActualCD2.xml")
            ' The file and writer variables are reused, so each run writes its own actual file,
            ' named with suffix CD2 here.
            writer = New System.IO.StreamWriter(New System.IO.FileStream(file, IO.FileMode.Create))
            Objects.CohortDenominatorList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(file, "CM0014", "CD2", "Cohort Denominator")

            ' The third run changes only the lag value to 0; SeparateLag stays False, and the
            ' three categories from the second run remain.
            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeValues.Add(0)
            mStudy.StratifyOptions.Update(mStudyConnection)
            ' No data is reloaded, so each run stratifies the same loaded data set under new
            ' options.
            StratifyTestData()

            file = GetTestPath("Actual\CM0014ActualCD3.xml")
            writer = New System.IO.StreamWriter(New System.IO.FileStream(file, IO.FileMode.Create))
            Objects.CohortDenominatorList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(file, "CM0014", "CD3", "Cohort Denominator")

        End Sub

    End Class

End Namespace
