' Functional NUnit tests of study stratification, built on the shared study, connections and
' helper methods inherited from BaseTestFixture. SF010 saves stratify options, reloads a fresh
' Study from the database, writes its options as XML and compares the file, then edits the
' reloaded options and repeats the round trip. The other tests start from LoadDefaultOptions,
' stratify the loaded data, export the cohort numerator and denominator tables to files under
' Actual, and pass each file to CompareDiffAndScore with the test id and a suffix. Import settings
' are always saved before LoadTestData, and stratify settings are always saved before
' StratifyTestData. The tests share mStudy and mStudyConnection, so each test clears the option
' lists it fills before adding to them.
Option Strict On
Option Explicit On 

Imports Ltas.Objects
Imports System.IO
Imports NUnit.Framework

Namespace Tests.Functional
    <TestFixture()> _
      Public Class StratifyFunctional
        Inherits BaseTestFixture

        ''' <summary>
        ''' Round-trips StratifyOptions through storage twice and compares each reloaded copy's XML,
        ''' first as SO1 and then as SO2.
        ''' </summary>
        <Test()> Public Sub SF010()
            '-------------------------------------------------------
            ' Tests Set Stratify options
            '-------------------------------------------------------
            mStudy.StratifyOptions.Completed = False
            ' Completed, Denominator, Numerator and Rejects are given fixed values, so these
            ' fields are the same on every run and the exported XML stays comparable.
            mStudy.StratifyOptions.Denominator = 0
            mStudy.StratifyOptions.Numerator = 0
            mStudy.StratifyOptions.Rejects = 0
            ' Agents, LagTimeUnits and LagTimeValues are filled in step, so index 0 of each
            ' describes the same agent, here Exposure with 123 Days. Each list is cleared first
            ' because mStudy may already hold entries, and Add would append after them.
            mStudy.StratifyOptions.Agents.Clear()
            mStudy.StratifyOptions.Agents.Add("Exposure")
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Add("Days")
            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeValues.Add(123)
            ' tcls and tclv are filled in step, so label i pairs with value i: "5 years" with 5,
            ' "10 years" with 10 and "15 years" with 15. ArrayList holds Object, so these values
            ' are stored as boxed Integers.
            Dim tcls As New ArrayList
            Dim tclv As New ArrayList
            tcls.Add("5 years") : tclv.Add(5)
            tcls.Add("10 years") : tclv.Add(10)
            tcls.Add("15 years") : tclv.Add(15)

            ' TemporalCategoryLabels and TemporalCategoryValues are lists of lists: each Add puts
            ' a whole category list at the next index, and here tcls and tclv both land at index
            ' 0.
            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryLabels.Add(tcls)
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Add(tclv)
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Add("Exposure TSFE")
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.TemporalCategoryUnits.Add("Years")
            ' Smoking is appended after the units are filled, so TemporalStratifiers ends with two
            ' entries while the label, value and unit lists hold one each. The saved and exported
            ' options carry exactly these counts.
            mStudy.StratifyOptions.TemporalStratifiers.Add("Smoking")

            ' Region is the only fixed stratifier for the first save; Country is appended before
            ' the second save.
            mStudy.StratifyOptions.FixedStratifiers.Clear()
            mStudy.StratifyOptions.FixedStratifiers.Add("Region")

            ' Exists chooses between Update and Insert, so this step works whether or not a
            ' stratify options row is already stored for the study.
            If StratifyOptions.Exists(mStudyConnection) Then
                mStudy.StratifyOptions.Update(mStudyConnection)
            Else
                mStudy.StratifyOptions.Insert(mStudyConnection)
            End If

            ' A new Study is loaded through the system and study connections, so the XML below
            ' reflects what was read back from storage rather than the object that was just saved.
            ' Later steps work on this new instance.
            mStudy = New Objects.Study
            mStudy.Load(mSystemConnection, mStudyConnection.Database, GetTestDatabasePath)

            ' FileMode.Create overwrites any file left by a previous run.
            Dim fi As String = GetTestPath("Actual\SF010ActualSO1.xml")
            Dim objWriter As New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            ' The utf-16 declaration from ExportXml is removed because StreamWriter writes UTF-8
            ' by default, so the declaration would name an encoding the file is not written in.
            ' Replace only removes this exact text.
            objWriter.WriteLine(mStudy.StratifyOptions.ExportXml.Replace("<?xml version=""1.0"" encoding=""utf-16""?>", ""))
            ' Close flushes the writer and closes the FileStream, so the full text is on disk
            ' before the path is handed to CompareDiffAndScore.
            objWriter.Close()
            ' CompareDiffAndScore gets the written path, the test id, the suffix SO1 that also
            ' appears in the file name, and a label.
            CompareDiffAndScore(fi, "SF010", "SO1", "Stratify Options")

            ' The unit at index 0 stays Days; only the lag value changes, from 123 to 321, on the
            ' freshly loaded instance.
            mStudy.StratifyOptions.LagTimeUnits.Item(0) = "Days"
            mStudy.StratifyOptions.LagTimeValues.Item(0) = 321

            ' A second agent is added together with its own lag entry at index 1, 4 Years, which
            ' keeps all three lists at two entries each.
            mStudy.StratifyOptions.Agents.Add("Exposure #2")
            mStudy.StratifyOptions.LagTimeUnits.Add("Years")
            mStudy.StratifyOptions.LagTimeValues.Add(4)

            mStudy.StratifyOptions.FixedStratifiers.Add("Country")

            ' Update is enough here because the first phase has already stored the row through
            ' Update or Insert.
            mStudy.StratifyOptions.Update(mStudyConnection)

            ' Reloading again means the SO2 comparison covers the new lag value, the second agent
            ' and Country exactly as they were read back from storage.
            mStudy = New Objects.Study
            mStudy.Load(mSystemConnection, mStudyConnection.Database, GetTestDatabasePath)

            fi = GetTestPath("Actual\SF010ActualSO2.xml")
            objWriter = New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            objWriter.WriteLine(mStudy.StratifyOptions.ExportXml.Replace("<?xml version=""1.0"" encoding=""utf-16""?>", ""))
            objWriter.Close()
            CompareDiffAndScore(fi, "SF010", "SO2", "Stratify Options")

        End Sub

        ''' <summary>
        ''' Starts from the SF020 defaults with every stratifier list and the agent list emptied,
        ''' then stratifies the loaded data and compares both cohort tables.
        ''' </summary>
        <Test()> Public Sub SF020()
            '-------------------------------------------------------
            ' Tests Stratify denominator and numerator tables
            ' Case full 7 stratifiers
            '-------------------------------------------------------
            LoadDefaultOptions("SF020")

            ' The lag time lists are not cleared here, so they keep whatever LoadDefaultOptions
            ' stored.
            mStudy.StratifyOptions.FixedStratifiers.Clear()
            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            mStudy.StratifyOptions.Agents.Clear()
            ' The emptied lists are stored before LoadTestData and StratifyTestData run.
            mStudy.StratifyOptions.Update(mStudyConnection)

            ' No import options are changed in this test, so the stored import options are those
            ' left by LoadDefaultOptions.
            LoadTestData()
            StratifyTestData()

            Dim fi As String = GetTestPath("Actual\SF020ActualCN.xml")
            Dim objWriter As New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            ' ExportXml is called on the type, not on an instance. It takes the study connection
            ' and the open writer and writes the numerator table straight into the file.
            CohortNumeratorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF020", "CN", "Cohort Numerator")

            fi = GetTestPath("Actual\SF020ActualCD.xml")
            objWriter = New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            ' The denominator table goes through the same steps with suffix CD, reusing the writer
            ' variable after the first writer was closed.
            CohortDenominatorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF020", "CD", "Cohort Denominator")

        End Sub

        ''' <summary>
        ''' Adds an Exposure agent stratified by level, loads the data, then stratifies with three
        ''' level categories in Rads.
        ''' </summary>
        <Test()> Public Sub SF030()
            '-------------------------------------------------------
            ' Tests Stratify denominator and numerator tables
            ' case exposure level and fixed strat region and smoking
            '-------------------------------------------------------
            LoadDefaultOptions("SF030")

            ' The agent name Exposure is the prefix of the temporal stratifier Exposure level set
            ' below. StratifyLevel is the only stratify flag set here; later tests set the
            ' duration, TSFE, TSLE or status flag and name their stratifier to match.
            Dim oAgent As New Objects.Agent
            oAgent.Name = "Exposure"
            oAgent.Description = "Exposure"
            oAgent.Id = 1
            oAgent.StratifyLevel = True
            mStudy.ImportOptions.Agents.Add(oAgent)
            Dim strHistoryField As New Ltas.Import.ImportColumn("Exposure", "Exposure", 33, 10)
            strHistoryField.Stratify = True
            ' Number is one past the current column count, so the new column takes the next
            ' position. For example, with two history columns already present it gets 3.
            strHistoryField.Number = CInt(mStudy.ImportOptions.HistoryColumns.Count + 1)
            mStudy.ImportOptions.HistoryColumns.Add(strHistoryField)
            ' Import options are stored before LoadTestData, so the agent and column are already
            ' saved when the data is loaded.
            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            mStudy.StratifyOptions.Agents.Clear()
            mStudy.StratifyOptions.Agents.Add("Exposure")
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Add("Days")
            mStudy.StratifyOptions.LagTimeValues.Clear()
            ' The single agent gets a lag of 0 Days, so index 0 of Agents, LagTimeUnits and
            ' LagTimeValues line up.
            mStudy.StratifyOptions.LagTimeValues.Add(0)
            Dim tcls As New ArrayList
            Dim tclv As New ArrayList
            ' Values are Doubles that rise with the labels: 0.0 pairs with "0 < 1e-5", 0.00001
            ' with "1e-5 < 10", and 10.0 with "10+".
            tcls.Add("0 < 1e-5") : tclv.Add(0.0)
            tcls.Add("1e-5 < 10") : tclv.Add(0.00001)
            tcls.Add("10+") : tclv.Add(10.0)

            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryLabels.Add(tcls)
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Add(tclv)
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Add("Exposure level")
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.TemporalCategoryUnits.Add("Rads")
            ' FixedStratifiers is left empty, so no fixed stratifier is stored for this test.
            mStudy.StratifyOptions.FixedStratifiers.Clear()

            mStudy.StratifyOptions.Update(mStudyConnection)

            ' StratifyTestData runs after both option sets are saved and the data is loaded; the
            ' CN and CD exports that follow read the study connection.
            StratifyTestData()

            Dim fi As String = GetTestPath("Actual\SF030ActualCN.xml")
            Dim objWriter As New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortNumeratorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF030", "CN", "Cohort Numerator")

            fi = GetTestPath("Actual\SF030ActualCD.xml")
            objWriter = New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortDenominatorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF030", "CD", "Cohort Denominator")

        End Sub

        ''' <summary>
        ''' Like SF030, but with BeginRiskAtFirstExposed set, the duration flag on the agent, and
        ''' three duration categories in Years.
        ''' </summary>
        <Test()> Public Sub SF040()
            '-------------------------------------------------------
            ' Tests Stratify denominator and numerator tables
            ' case Cum duration
            '-------------------------------------------------------
            LoadDefaultOptions("SF040")

            ' Set before ImportOptions.Update, so it is stored together with the agent and the
            ' history column.
            mStudy.ImportOptions.BeginRiskAtFirstExposed = True

            Dim oAgent As New Objects.Agent
            oAgent.Name = "Exposure"
            oAgent.Description = "Exposure"
            oAgent.Id = 1
            oAgent.StratifyDuration = True
            mStudy.ImportOptions.Agents.Add(oAgent)
            ' Built like the column in SF030 except for the last argument, which is 4 here and 10
            ' there.
            Dim strHistoryField As New Ltas.Import.ImportColumn("Exposure", "Exposure", 33, 4)
            strHistoryField.Stratify = True
            strHistoryField.Number = CInt(mStudy.ImportOptions.HistoryColumns.Count + 1)
            mStudy.ImportOptions.HistoryColumns.Add(strHistoryField)

            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            ' The lag lists are cleared before Agents here, but all three end with one entry each,
            ' so index 0 still lines up.
            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.LagTimeValues.Add(0)
            mStudy.StratifyOptions.LagTimeUnits.Add("Days")
            mStudy.StratifyOptions.Agents.Clear()
            mStudy.StratifyOptions.Agents.Add("Exposure")
            Dim tcls As New ArrayList
            Dim tclv As New ArrayList
            ' Labels and values pair by index: "0" with 0.0, "5 < 10" with 5.0, and "10+" with
            ' 10.0.
            tcls.Add("0") : tclv.Add(0.0)
            tcls.Add("5 < 10") : tclv.Add(5.0)
            tcls.Add("10+") : tclv.Add(10.0)

            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryLabels.Add(tcls)
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Add(tclv)
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            ' The stratifier name Exposure duration matches the StratifyDuration flag set on the
            ' agent.
            mStudy.StratifyOptions.TemporalStratifiers.Add("Exposure duration")
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.TemporalCategoryUnits.Add("Years")
            mStudy.StratifyOptions.FixedStratifiers.Clear()

            mStudy.StratifyOptions.Update(mStudyConnection)

            StratifyTestData()

            Dim fi As String = GetTestPath("Actual\SF040ActualCN.xml")
            Dim objWriter As New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortNumeratorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF040", "CN", "Cohort Numerator")

            fi = GetTestPath("Actual\SF040ActualCD.xml")
            objWriter = New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortDenominatorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF040", "CD", "Cohort Denominator")

        End Sub

        ''' <summary>
        ''' Time since first exposure: the agent is flagged with StratifyTsfe and gets three
        ''' categories whose unit is Days.
        ''' </summary>
        <Test()> Public Sub SF050()
            '-------------------------------------------------------
            ' Tests Stratify denominator and numerator tables
            ' case time since first exposure
            '-------------------------------------------------------
            LoadDefaultOptions("SF050")

            Dim oAgent As New Objects.Agent
            oAgent.Name = "Exposure"
            oAgent.Description = "Exposure"
            oAgent.Id = 1
            ' StratifyTsfe pairs with the Exposure TSFE stratifier added below.
            oAgent.StratifyTsfe = True
            mStudy.ImportOptions.Agents.Add(oAgent)
            Dim strHistoryField As New Ltas.Import.ImportColumn("Exposure", "Exposure", 33, 4)
            strHistoryField.Stratify = True
            strHistoryField.Number = CInt(mStudy.ImportOptions.HistoryColumns.Count + 1)
            mStudy.ImportOptions.HistoryColumns.Add(strHistoryField)

            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.LagTimeValues.Add(0)
            mStudy.StratifyOptions.LagTimeUnits.Add("Days")
            mStudy.StratifyOptions.Agents.Clear()
            mStudy.StratifyOptions.Agents.Add("Exposure")
            Dim tcls As New ArrayList
            Dim tclv As New ArrayList
            ' The thresholds are 0, 12 and 36, paired by index with "0 < 12", "12 < 36" and "36+".
            ' The unit, Days, is set separately below.
            tcls.Add("0 < 12") : tclv.Add(0.0)
            tcls.Add("12 < 36") : tclv.Add(12.0)
            tcls.Add("36+") : tclv.Add(36.0)

            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryLabels.Add(tcls)
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Add(tclv)
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Add("Exposure TSFE")
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.TemporalCategoryUnits.Add("Days")
            mStudy.StratifyOptions.FixedStratifiers.Clear()

            mStudy.StratifyOptions.Update(mStudyConnection)

            StratifyTestData()

            Dim fi As String = GetTestPath("Actual\SF050ActualCN.xml")
            Dim objWriter As New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortNumeratorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF050", "CN", "Cohort Numerator")

            fi = GetTestPath("Actual\SF050ActualCD.xml")
            objWriter = New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortDenominatorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF050", "CD", "Cohort Denominator")

        End Sub

        ''' <summary>
        ''' Same flow as SF050, but for time since last exposure, using StratifyTsle and the
        ''' Exposure TSLE stratifier.
        ''' </summary>
        <Test()> Public Sub SF060()
            '-------------------------------------------------------
            ' Tests Stratify denominator and numerator tables
            ' case time since last exposure
            '-------------------------------------------------------
            LoadDefaultOptions("SF060")

            Dim oAgent As New Objects.Agent
            oAgent.Name = "Exposure"
            oAgent.Description = "Exposure"
            oAgent.Id = 1
            oAgent.StratifyTsle = True
            mStudy.ImportOptions.Agents.Add(oAgent)
            Dim strHistoryField As New Ltas.Import.ImportColumn("Exposure", "Exposure", 33, 4)
            strHistoryField.Stratify = True
            strHistoryField.Number = CInt(mStudy.ImportOptions.HistoryColumns.Count + 1)
            mStudy.ImportOptions.HistoryColumns.Add(strHistoryField)

            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.LagTimeValues.Add(0)
            mStudy.StratifyOptions.LagTimeUnits.Add("Days")
            mStudy.StratifyOptions.Agents.Clear()
            mStudy.StratifyOptions.Agents.Add("Exposure")
            Dim tcls As New ArrayList
            Dim tclv As New ArrayList
            ' The thresholds are 0, 120 and 1000 Days, paired by index with their labels.
            tcls.Add("0 < 120") : tclv.Add(0.0)
            tcls.Add("120 < 1000") : tclv.Add(120.0)
            tcls.Add("1000+") : tclv.Add(1000.0)

            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryLabels.Add(tcls)
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Add(tclv)
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Add("Exposure TSLE")
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.TemporalCategoryUnits.Add("Days")
            mStudy.StratifyOptions.FixedStratifiers.Clear()

            mStudy.StratifyOptions.Update(mStudyConnection)

            StratifyTestData()

            Dim fi As String = GetTestPath("Actual\SF060ActualCN.xml")
            Dim objWriter As New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortNumeratorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF060", "CN", "Cohort Numerator")

            fi = GetTestPath("Actual\SF060ActualCD.xml")
            objWriter = New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortDenominatorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF060", "CD", "Cohort Denominator")

        End Sub

        ''' <summary>
        ''' Exposure status stratification: the agent carries StratifyStatus, and the temporal
        ''' stratifier gets no categories.
        ''' </summary>
        <Test()> Public Sub SF070()
            '-------------------------------------------------------
            ' Tests Stratify denominator and numerator tables
            ' case exposure status
            '-------------------------------------------------------
            LoadDefaultOptions("SF070")

            Dim oAgent As New Objects.Agent
            oAgent.Name = "Exposure"
            oAgent.Description = "Exposure"
            oAgent.Id = 1
            oAgent.StratifyStatus = True
            mStudy.ImportOptions.Agents.Add(oAgent)
            Dim strHistoryField As New Ltas.Import.ImportColumn("Exposure", "Exposure", 33, 4)
            strHistoryField.Stratify = True
            strHistoryField.Number = CInt(mStudy.ImportOptions.HistoryColumns.Count + 1)
            mStudy.ImportOptions.HistoryColumns.Add(strHistoryField)

            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.LagTimeValues.Add(0)
            mStudy.StratifyOptions.LagTimeUnits.Add("Days")
            mStudy.StratifyOptions.Agents.Clear()
            mStudy.StratifyOptions.Agents.Add("Exposure")

            ' The status stratifier is given no label, value or unit lists, so all three are
            ' emptied and left empty while TemporalStratifiers holds only Exposure status.
            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Add("Exposure status")
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.FixedStratifiers.Clear()

            mStudy.StratifyOptions.Update(mStudyConnection)

            StratifyTestData()

            Dim fi As String = GetTestPath("Actual\SF070ActualCN.xml")
            Dim objWriter As New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortNumeratorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF070", "CN", "Cohort Numerator")

            fi = GetTestPath("Actual\SF070ActualCD.xml")
            objWriter = New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortDenominatorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF070", "CD", "Cohort Denominator")

        End Sub

        ''' <summary>
        ''' No agent is defined; a Smoking history column marked CAT is the only temporal
        ''' stratifier.
        ''' </summary>
        <Test()> Public Sub SF080()
            '-------------------------------------------------------
            ' Tests Stratify denominator and numerator tables
            ' Case only a categorical strat smoking
            '-------------------------------------------------------
            LoadDefaultOptions("SF080")

            Dim strHistoryField As New Ltas.Import.ImportColumn("Smoking", "Smoking", 33, 10)
            strHistoryField.Stratify = True
            ' Type CAT is set only on this column; the exposure columns in the other tests leave
            ' Type unset.
            strHistoryField.Type = "CAT"
            strHistoryField.Number = CInt(mStudy.ImportOptions.HistoryColumns.Count + 1)
            mStudy.ImportOptions.HistoryColumns.Add(strHistoryField)

            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            ' The lag lists and Agents are emptied and stay empty, since no agent is added to
            ' ImportOptions in this test.
            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.Agents.Clear()

            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            ' Smoking goes into TemporalStratifiers with no category labels, values or units.
            mStudy.StratifyOptions.TemporalStratifiers.Add("Smoking")
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.FixedStratifiers.Clear()

            mStudy.StratifyOptions.Update(mStudyConnection)

            StratifyTestData()

            Dim fi As String = GetTestPath("Actual\SF080ActualCN.xml")
            Dim objWriter As New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortNumeratorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF080", "CN", "Cohort Numerator")

            fi = GetTestPath("Actual\SF080ActualCD.xml")
            objWriter = New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortDenominatorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF080", "CD", "Cohort Denominator")

        End Sub

        ''' <summary>
        ''' Calendar-period stratification through a global named Decades, with Date values as the
        ''' category bounds.
        ''' </summary>
        <Test()> Public Sub SF090()
            '-------------------------------------------------------
            ' Tests Stratify denominator and numerator tables
            ' Case only calender time
            '-------------------------------------------------------

            LoadDefaultOptions("SF090")

            ' Globals and GlobalLabels both get Decades, and the temporal stratifier added below
            ' uses the same name.
            mStudy.ImportOptions.Globals.Add("Decades")
            mStudy.ImportOptions.GlobalLabels.Add("Decades")
            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.Agents.Clear()
            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.FixedStratifiers.Clear()

            mStudy.StratifyOptions.TemporalStratifiers.Add("Decades")
            ' The unit is Dates, matching the Date objects used as category values below.
            mStudy.StratifyOptions.TemporalCategoryUnits.Add("Dates")

            Dim tcls As New ArrayList
            Dim tclv As New ArrayList
            ' Each value is 1 January of a decade start, from 1940 through 1980, giving five
            ' label/value pairs such as "40's" with 1940-01-01.
            tcls.Add("40's") : tclv.Add(New Date(1940, 1, 1))
            tcls.Add("50's") : tclv.Add(New Date(1950, 1, 1))
            tcls.Add("60's") : tclv.Add(New Date(1960, 1, 1))
            tcls.Add("70's") : tclv.Add(New Date(1970, 1, 1))
            tcls.Add("80's") : tclv.Add(New Date(1980, 1, 1))
            ' These are added after every list was cleared above, so each category list is the
            ' only one, at index 0.
            mStudy.StratifyOptions.TemporalCategoryLabels.Add(tcls)
            mStudy.StratifyOptions.TemporalCategoryValues.Add(tclv)

            mStudy.StratifyOptions.Update(mStudyConnection)

            StratifyTestData()

            Dim fi As String = GetTestPath("Actual\SF090ActualCN.xml")
            Dim objWriter As New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortNumeratorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF090", "CN", "Cohort Numerator")

            fi = GetTestPath("Actual\SF090ActualCD.xml")
            objWriter = New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortDenominatorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF090", "CD", "Cohort Denominator")

        End Sub

        ''' <summary>
        ''' Like SF070, but with BeginRiskAtFirstExposed set and a 10-day status lag time stored
        ''' before stratifying.
        ''' </summary>
        <Test()> Public Sub SF100()
            '-------------------------------------------------------
            ' Tests Stratify denominator and numerator tables
            ' case exposure status (using status lag time)
            '-------------------------------------------------------
            LoadDefaultOptions("SF100")

            mStudy.ImportOptions.BeginRiskAtFirstExposed = True

            Dim oAgent As New Objects.Agent
            oAgent.Name = "Exposure"
            oAgent.Description = "Exposure"
            oAgent.Id = 1
            oAgent.StratifyStatus = True
            mStudy.ImportOptions.Agents.Add(oAgent)
            Dim strHistoryField As New Ltas.Import.ImportColumn("Exposure", "Exposure", 33, 4)
            strHistoryField.Stratify = True
            strHistoryField.Number = CInt(mStudy.ImportOptions.HistoryColumns.Count + 1)
            mStudy.ImportOptions.HistoryColumns.Add(strHistoryField)

            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            ' StatusLagTimeValue and StatusLagTimeUnits are single values, not lists. They are
            ' saved by the Update below before StratifyTestData runs.
            mStudy.StratifyOptions.StatusLagTimeValue = 10
            mStudy.StratifyOptions.StatusLagTimeUnits = "Days"

            mStudy.StratifyOptions.LagTimeValues.Clear()
            mStudy.StratifyOptions.LagTimeUnits.Clear()
            mStudy.StratifyOptions.LagTimeValues.Add(0)
            mStudy.StratifyOptions.LagTimeUnits.Add("Days")
            mStudy.StratifyOptions.Agents.Clear()
            mStudy.StratifyOptions.Agents.Add("Exposure")

            mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
            mStudy.StratifyOptions.TemporalCategoryValues.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Clear()
            mStudy.StratifyOptions.TemporalStratifiers.Add("Exposure status")
            mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
            mStudy.StratifyOptions.FixedStratifiers.Clear()

            mStudy.StratifyOptions.Update(mStudyConnection)

            StratifyTestData()

            ' This reset comes after StratifyTestData, so stratification already ran with the
            ' stored 10-day value; saving 0 puts the stored status lag back before the exports.
            mStudy.StratifyOptions.StatusLagTimeValue = 0
            mStudy.StratifyOptions.Update(mStudyConnection)

            Dim fi As String = GetTestPath("Actual\SF100ActualCN.xml")
            Dim objWriter As New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortNumeratorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF100", "CN", "Cohort Numerator")

            ' The denominator export and comparison follow the same steps as the earlier tests,
            ' with suffix CD.
            fi = GetTestPath("Actual\SF100ActualCD.xml")
            objWriter = New IO.StreamWriter(New IO.FileStream(fi, FileMode.Create))
            CohortDenominatorList.ExportXml(mStudyConnection, objWriter)
            objWriter.Close()
            CompareDiffAndScore(fi, "SF100", "CD", "Cohort Denominator")

        End Sub

    End Class

End Namespace
