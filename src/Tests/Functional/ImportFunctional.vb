' Functional tests of the study import. Each test starts from LoadDefaultOptions for its own test
' id, changes mStudy.ImportOptions, saves them with Update on mStudyConnection, and runs
' LoadTestData. It then writes the resulting exception, person, history, stratifier or outcome
' lists to XML files under Actual, and CompareDiffAndScore checks each file against the expected
' result named by the test id and a suffix. Most tests run several passes with a few options
' changed between them, so each pass calls Update before LoadTestData and uses its own suffix.
' IF020 instead runs no import and checks that the options survive a save and reload of the study.
Option Explicit On
Option Strict On

Imports NUnit.Framework
Imports Ltas.Objects
Imports Ltas.Import

Namespace Tests.Functional

  ''' <summary>
  ''' NUnit runs each method marked Test separately; every test begins with LoadDefaultOptions under
  ''' its own id, so one test's option changes are not carried into the next.
  ''' </summary>
  <TestFixture()> _
  Public Class ImportFunctional
    Inherits BaseTestFixture


    ''' <summary>
    ''' Imports history with one exposure agent in three passes, each with a different set of agent
    ''' stratification flags, and compares history and history stratifiers after each pass. The
    ''' suffixes do not follow pass order: the Tsfe-only pass is 1, the Status-only pass is 3, and
    ''' the Duration, Level and Tsle pass is 2.
    ''' </summary>
    <Test()> _
    Public Sub IF010()

      LoadDefaultOptions("IF010")

      Dim lAgent As New Ltas.Objects.Agent()
      lAgent.Name = "Exposure"
      lAgent.Description = "Exposure"
      lAgent.Id = 1
      lAgent.StratifyTsfe = True
      mStudy.ImportOptions.Agents.Add(lAgent)

      Dim lStratifier As New ImportColumn("Exposure", "Exposure", 33, 1)
      lStratifier.Stratify = True
      ' Number is one-based and follows the columns already present: with three history columns
      ' loaded by the defaults it becomes 4.
      lStratifier.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
      mStudy.ImportOptions.HistoryColumns.Add(lStratifier)

      mStudy.ImportOptions.Update(mStudyConnection)

      Me.IF010process("1")

      ' StratifyTsfe is switched off so that only StratifyStatus is set for the pass saved under
      ' suffix 3.
      lAgent.StratifyTsfe = False
      lAgent.StratifyStatus = True
      mStudy.ImportOptions.Update(mStudyConnection)
      Me.IF010process("3")

      ' Tsfe and Status are both cleared so this pass has only the other three flags set.
      lAgent.StratifyTsfe = False
      lAgent.StratifyStatus = False
      lAgent.StratifyDuration = True
      lAgent.StratifyLevel = True
      lAgent.StratifyTsle = True
      mStudy.ImportOptions.Update(mStudyConnection)
      Me.IF010process("2")

    End Sub

    ''' <summary>
    ''' Round-trip test of the import options. Many options are set, saved with Update, and the
    ''' study is reloaded from the database and exported as XML (IO1). Then the values are changed
    ''' on the reloaded options, saved, reloaded and exported again (IO2).
    ''' </summary>
    <Test()> _
    Public Sub IF020()

      LoadDefaultOptions("IF020")

      ' All four begin-risk choices and the include flags are set together; no import runs in this
      ' test, so only the stored values are compared.
      mStudy.ImportOptions.BeginRiskAtFirstExposed = True
      mStudy.ImportOptions.BeginRiskAtStudyBegin = True
      mStudy.ImportOptions.BeginRiskFromPersonFile = True
      mStudy.ImportOptions.BeginRiskUsingGlobal = True
      mStudy.ImportOptions.BeginRiskGlobalDate = New Date(1944, 1, 1)
      mStudy.ImportOptions.EndRiskAtDlo = True
      mStudy.ImportOptions.IcdRevisionAtTimeOfDeath = True
      mStudy.ImportOptions.IcdRevisionUsingGlobal = False
      mStudy.ImportOptions.IcdRevisionFromFile = False
      mStudy.ImportOptions.IcdRevisionGlobalRev = 8
      mStudy.ImportOptions.IncludeName = True
      mStudy.ImportOptions.IncludeRiskBegin = True
      mStudy.ImportOptions.IncludeTerminal = True
      mStudy.ImportOptions.IncludeUnderlying = True
      mStudy.ImportOptions.StudyBeginDate = New Date(1942, 1, 1)
      mStudy.ImportOptions.StudyEndDate = New Date(1988, 12, 31)
      mStudy.ImportOptions.FileFormat = "Delim"
      mStudy.ImportOptions.Delimiter = ":"

      Dim lAgent As New Ltas.Objects.Agent()
      lAgent.Name = "Exposure"
      lAgent.Description = "Exposure"
      lAgent.Id = 1
      lAgent.StratifyTsfe = True
      lAgent.StratifyDuration = True
      lAgent.StratifyLevel = True
      lAgent.StratifyStatus = True
      lAgent.StratifyTsle = True
      mStudy.ImportOptions.Agents.Add(lAgent)

      Dim lStratifier As New ImportColumn("Exposure", "Exposure", 33, 1)
      lStratifier.Stratify = True
      lStratifier.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
      mStudy.ImportOptions.HistoryColumns.Add(lStratifier)

      lStratifier = New ImportColumn("Smoking", "Smoking", 35, 10)
      lStratifier.Stratify = True
      lStratifier.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
      mStudy.ImportOptions.HistoryColumns.Add(lStratifier)

      mStudy.ImportOptions.Globals.Add("Decades")
      mStudy.ImportOptions.GlobalLabels.Add("Decades in time")

      Dim lPStratifier As New ImportColumn("Region", "Region", 95, 10)
      lPStratifier.Stratify = True
      lPStratifier.Number = mStudy.ImportOptions.PersonColumns.Count + 1
      mStudy.ImportOptions.PersonColumns.Add(lPStratifier)

      ' Only single entries at index 0 or 1 are changed, leaving the rest of each mapping and
      ' select array at its defaults, so the saved XML shows whether individual elements of these
      ' arrays are stored.
      mStudy.ImportOptions.GenderMappings(0) = "X"
      mStudy.ImportOptions.GenderSelects(1) = False
      mStudy.ImportOptions.RaceMappings(1) = "Y"
      mStudy.ImportOptions.RaceSelects(0) = False
      mStudy.ImportOptions.VitalStatusMappings(0) = "Z"

      mStudy.ImportOptions.RateSet = "LTAS_Us92up" 'removed space because it isn't valid; can't use a bogus rateset for import

      mStudy.ImportOptions.Update(mStudyConnection)

      ' A fresh Study, loaded through the system connection using the study database name and the
      ' test database path, replaces mStudy. The export below therefore comes from what Update
      ' saved, not from the objects edited above.
      mStudy = New Ltas.Objects.Study
      mStudy.Load(mSystemConnection, mStudyConnection.Database, GetTestDatabasePath())
      Dim lFileName As String = GetTestPath("Actual\IF020ActualIO1.xml")
      Dim lWriter As IO.TextWriter
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ' The UTF-16 XML declaration is removed before writing, because the StreamWriter writes
      ' UTF-8 by default and the file would otherwise name the wrong encoding. Only that exact
      ' declaration text is removed.
      lWriter.WriteLine(mStudy.ImportOptions.ExportXml().Replace("<?xml version=""1.0"" encoding=""utf-16""?>", ""))
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF020", "IO1", "Import Options")


      ' Second round. Values on the reloaded options go from true to false and false to true,
      ' dates move, the format changes from delimited to fixed, and the delimiter becomes empty.
      mStudy.ImportOptions.BeginRiskAtFirstExposed = False
      mStudy.ImportOptions.BeginRiskFromPersonFile = False
      mStudy.ImportOptions.BeginRiskGlobalDate = New Date(1944, 1, 3)
      mStudy.ImportOptions.EndRiskAtDlo = False
      mStudy.ImportOptions.IcdRevisionAtTimeOfDeath = False
      mStudy.ImportOptions.IcdRevisionUsingGlobal = True
      mStudy.ImportOptions.IcdRevisionGlobalRev = 10
      mStudy.ImportOptions.IncludeName = False
      mStudy.ImportOptions.IncludeTerminal = False
      mStudy.ImportOptions.StudyBeginDate = New Date(1944, 1, 1)
      mStudy.ImportOptions.StudyEndDate = New Date(1984, 12, 31)
      mStudy.ImportOptions.FileFormat = "Fixed"
      mStudy.ImportOptions.Delimiter = ""

      ' lAgent still refers to the agent of the study object replaced at the reload, so the agent
      ' is taken again from Agents(0) of the reloaded options before it is edited.
      lAgent = CType(mStudy.ImportOptions.Agents(0), Ltas.Objects.Agent)
      lAgent.Name = "Exposure2"
      lAgent.Description = "Exposure #2"
      lAgent.Id = 1
      lAgent.StratifyTsfe = False
      lAgent.StratifyDuration = True
      lAgent.StratifyLevel = False
      lAgent.StratifyStatus = True
      lAgent.StratifyTsle = False

      ' Globals and GlobalLabels are edited in place at index 0, where the first round added its
      ' single entry, rather than appended.
      mStudy.ImportOptions.Globals(0) = "Decades2"
      mStudy.ImportOptions.GlobalLabels(0) = "Decades in time #2"

      ' Both indexes 0 and 1 now change, and the selects switched off in the first round (gender
      ' 1, race 0) are switched back on. The compare therefore shows whether both entries of each
      ' array are saved.
      mStudy.ImportOptions.GenderMappings(0) = "G"
      mStudy.ImportOptions.GenderMappings(1) = "2"
      mStudy.ImportOptions.GenderSelects(1) = True
      mStudy.ImportOptions.GenderSelects(0) = False
      mStudy.ImportOptions.RaceMappings(1) = "R"
      mStudy.ImportOptions.RaceMappings(0) = "2"
      mStudy.ImportOptions.RaceSelects(0) = True
      mStudy.ImportOptions.RaceSelects(1) = False
      mStudy.ImportOptions.VitalStatusMappings(0) = "V"
      mStudy.ImportOptions.VitalStatusMappings(1) = "2"

      mStudy.ImportOptions.RateSet = "LTAS_Us92ur" 'removed space because it isn't valid; can't use a bogus rateset for import

      mStudy.ImportOptions.Update(mStudyConnection)

      ' Reloaded again so that the IO2 export reflects the second Update.
      mStudy = New Ltas.Objects.Study
      mStudy.Load(mSystemConnection, mStudyConnection.Database, GetTestDatabasePath())
      lFileName = GetTestPath("Actual\IF020ActualIO2.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      lWriter.WriteLine(mStudy.ImportOptions.ExportXml.Replace("<?xml version=""1.0"" encoding=""utf-16""?>", ""))
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF020", "IO2", "Import Options")

    End Sub

    ''' <summary>
    ''' Imports twice with a different gender selection each time. In the first pass the select at
    ''' index 1 is off; in the second, index 1 is back on and index 0 is off. Import exceptions and
    ''' persons are compared after each pass under suffixes 1 and 2.
    ''' </summary>
    <Test()> _
    Public Sub IF030()

      LoadDefaultOptions("IF030")

      mStudy.ImportOptions.GenderSelects(1) = False
      mStudy.ImportOptions.Update(mStudyConnection)

      ' LoadTestData runs only after Update, so the import sees the saved selects.
      LoadTestData()

      Dim lFileName As String
      Dim lWriter As IO.TextWriter

      lFileName = GetTestPath("Actual\IF030ActualIE1.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF030", "IE1", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF030ActualP1.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF030", "P1", "Persons")

      ' Index 1 is turned back on first; otherwise both selects would be off in the second pass.
      mStudy.ImportOptions.GenderSelects(1) = True
      mStudy.ImportOptions.GenderSelects(0) = False
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      lFileName = GetTestPath("Actual\IF030ActualIE2.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF030", "IE2", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF030ActualP2.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF030", "P2", "Persons")

    End Sub

    ''' <summary>
    ''' Same two-pass pattern as IF030, applied to the race selects at indexes 1 and then 0,
    ''' comparing import exceptions and persons.
    ''' </summary>
    <Test()> _
    Public Sub IF040()

      LoadDefaultOptions("IF040")

      mStudy.ImportOptions.RaceSelects(1) = False
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      Dim lFileName As String
      Dim lWriter As IO.TextWriter

      lFileName = GetTestPath("Actual\IF040ActualIE1.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF040", "IE1", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF040ActualP1.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF040", "P1", "Persons")

      ' Index 1 is restored before index 0 is cleared, so exactly one race is deselected in each
      ' pass.
      mStudy.ImportOptions.RaceSelects(1) = True
      mStudy.ImportOptions.RaceSelects(0) = False
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      lFileName = GetTestPath("Actual\IF040ActualIE2.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF040", "IE2", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF040ActualP2.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF040", "P2", "Persons")

    End Sub

    ''' <summary>
    ''' Six imports that vary how the risk begin date is chosen, comparing import exceptions and
    ''' persons after each pass under suffixes 1 to 6. The RiskBeginDate person column is held aside
    ''' and only added back for the passes that read the begin date from the person file.
    ''' </summary>
    <Test()> _
    Public Sub IF050()

      LoadDefaultOptions("IF050")

      ' All begin-risk choices and IncludeRiskBegin are cleared first, so each pass below switches
      ' on only the choice it tests.
      mStudy.ImportOptions.BeginRiskAtFirstExposed = False
      mStudy.ImportOptions.BeginRiskAtStudyBegin = False
      mStudy.ImportOptions.BeginRiskFromPersonFile = False
      mStudy.ImportOptions.BeginRiskUsingGlobal = False
      mStudy.ImportOptions.IncludeRiskBegin = False

      Dim lIndex As Integer
      Dim lColumn As ImportColumn = Nothing

      ' Finds the first person column named RiskBeginDate, keeps it in lColumn for later passes
      ' and removes it. Exit For stops the loop right after RemoveAt, so the shifted indexes are
      ' never read. If no column has that name, lColumn stays Nothing.
      For lIndex = 0 To mStudy.ImportOptions.PersonColumns.Count - 1
        If CType(mStudy.ImportOptions.PersonColumns(lIndex), ImportColumn).Name = "RiskBeginDate" Then
          lColumn = CType(mStudy.ImportOptions.PersonColumns(lIndex), ImportColumn)
          mStudy.ImportOptions.PersonColumns.RemoveAt(lIndex)
          Exit For
        End If
      Next

      Dim lAgent As New Ltas.Objects.Agent()
      lAgent.Name = "Exposure"
      lAgent.Description = "Exposure"
      lAgent.Id = 1
      lAgent.StratifyTsfe = True
      mStudy.ImportOptions.Agents.Add(lAgent)

      Dim lStratifier As New ImportColumn("Exposure", "Exposure", 33, 1)
      lStratifier.Stratify = True
      lStratifier.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
      mStudy.ImportOptions.HistoryColumns.Add(lStratifier)

      ' Pass 1: risk begins at first exposure, with the exposure agent and the history stratifier
      ' column added just above.
      mStudy.ImportOptions.BeginRiskAtFirstExposed = True
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      Dim lFileName As String
      Dim lWriter As IO.TextWriter

      lFileName = GetTestPath("Actual\IF050ActualIE1.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "IE1", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF050ActualP1.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "P1", "Persons")

      ' Pass 2: risk begins at study begin, moved to 1950-01-01 for this and all later passes
      ' until pass 6.
      mStudy.ImportOptions.BeginRiskAtFirstExposed = False
      mStudy.ImportOptions.BeginRiskAtStudyBegin = True
      mStudy.ImportOptions.StudyBeginDate = New Date(1950, 1, 1)
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      lFileName = GetTestPath("Actual\IF050ActualIE2.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "IE2", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF050ActualP2.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "P2", "Persons")

      ' Pass 3: risk begin comes from the person file. lColumn is appended, so it is now the last
      ' person column rather than at its original position.
      mStudy.ImportOptions.BeginRiskAtStudyBegin = False
      mStudy.ImportOptions.BeginRiskFromPersonFile = True
      mStudy.ImportOptions.IncludeRiskBegin = True
      mStudy.ImportOptions.PersonColumns.Add(lColumn)
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      lFileName = GetTestPath("Actual\IF050ActualIE3.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "IE3", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF050ActualP3.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "P3", "Persons")

      mStudy.ImportOptions.BeginRiskFromPersonFile = False
      mStudy.ImportOptions.IncludeRiskBegin = False
      ' Removes the column appended for pass 3. This relies on it still being the last person
      ' column, so no person column may be added between these two passes.
      mStudy.ImportOptions.PersonColumns.RemoveAt(mStudy.ImportOptions.PersonColumns.Count - 1)
      mStudy.ImportOptions.BeginRiskUsingGlobal = True
      ' Pass 4: a global risk begin date of 1952-01-01, with the RiskBeginDate column removed
      ' again.
      mStudy.ImportOptions.BeginRiskGlobalDate = New Date(1952, 1, 1)
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      lFileName = GetTestPath("Actual\IF050ActualIE4.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "IE4", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF050ActualP4.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "P4", "Persons")

      ' Pass 5: no begin-risk choice is on, and the RiskBeginDate column stays removed.
      mStudy.ImportOptions.BeginRiskUsingGlobal = False
      mStudy.ImportOptions.BeginRiskAtFirstExposed = False
      mStudy.ImportOptions.BeginRiskAtStudyBegin = False
      mStudy.ImportOptions.BeginRiskFromPersonFile = False
      mStudy.ImportOptions.BeginRiskUsingGlobal = False
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      lFileName = GetTestPath("Actual\IF050ActualIE5.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "IE5", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF050ActualP5.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "P5", "Persons")

      ' Pass 6: all four choices are on and the column is restored. The global date, 1940-01-03,
      ' is one day after the study begin, 1940-01-02, so the two dates differ in the results.
      mStudy.ImportOptions.BeginRiskAtFirstExposed = True
      mStudy.ImportOptions.BeginRiskAtStudyBegin = True
      mStudy.ImportOptions.BeginRiskFromPersonFile = True
      mStudy.ImportOptions.BeginRiskUsingGlobal = True
      mStudy.ImportOptions.IncludeRiskBegin = True
      mStudy.ImportOptions.PersonColumns.Add(lColumn)
      mStudy.ImportOptions.BeginRiskGlobalDate = New Date(1940, 1, 3)
      mStudy.ImportOptions.StudyBeginDate = New Date(1940, 1, 2)
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      lFileName = GetTestPath("Actual\IF050ActualIE6.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "IE6", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF050ActualP6.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF050", "P6", "Persons")

    End Sub

    ''' <summary>
    ''' Imports with the study end at 1985-01-01 and one exposure agent, once with EndRiskAtDlo off
    ''' (H1) and once with it on (H2), and compares the history list only.
    ''' </summary>
    <Test()> _
   Public Sub IF060()

      LoadDefaultOptions("IF060")

      mStudy.ImportOptions.StudyEndDate = New Date(1985, 1, 1)

      Dim lAgent As New Ltas.Objects.Agent()
      lAgent.Name = "Exposure"
      lAgent.Description = "Exposure"
      lAgent.Id = 1
      lAgent.StratifyTsfe = True
      mStudy.ImportOptions.Agents.Add(lAgent)

      Dim lStratifier As New ImportColumn("Exposure", "Exposure", 33, 1)
      lStratifier.Stratify = True
      lStratifier.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
      mStudy.ImportOptions.HistoryColumns.Add(lStratifier)

      mStudy.ImportOptions.EndRiskAtDlo = False

      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      Dim lFileName As String
      Dim lWriter As IO.TextWriter

      lFileName = GetTestPath("Actual\IF060ActualH1.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      HistoryList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF060", "H1", "History")

      ' Only EndRiskAtDlo changes between the two passes, so any difference between H1 and H2
      ' comes from that flag.
      mStudy.ImportOptions.EndRiskAtDlo = True
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      lFileName = GetTestPath("Actual\IF060ActualH2.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      HistoryList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF060", "H2", "History")

    End Sub

    ''' <summary>
    ''' A single import with FileFormat and Delimiter given as words, comparing all four result
    ''' lists: import exceptions, persons, history and outcomes.
    ''' </summary>
    <Test()> _
    Public Sub IF070()

      LoadDefaultOptions("IF070")

      mStudy.ImportOptions.FileFormat = "Delimited"
      mStudy.ImportOptions.Delimiter = "Semicolon"
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      Dim lFileName As String
      Dim lWriter As IO.TextWriter

      lFileName = GetTestPath("Actual\IF070ActualIE.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      ImportExceptionList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF070", "IE", "Import Exceptions")

      lFileName = GetTestPath("Actual\IF070ActualP.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      PersonList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF070", "P", "Persons")

      lFileName = GetTestPath("Actual\IF070ActualH.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      HistoryList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF070", "H", "History")

      lFileName = GetTestPath("Actual\IF070ActualO.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      OutcomeList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF070", "O", "Outcome")

    End Sub

    ''' <summary>
    ''' Three imports that vary how the ICD revision of outcomes is chosen, comparing the outcome
    ''' list after each pass under suffixes O1 to O3.
    ''' </summary>
    <Test()> _
    Public Sub IF080()

      LoadDefaultOptions("IF080")

      ' IcdRevisionAtTimeOfDeath is cleared with the other two choices and then set, so the first
      ' pass runs with only that choice on.
      mStudy.ImportOptions.IcdRevisionAtTimeOfDeath = False
      mStudy.ImportOptions.IcdRevisionFromFile = False
      mStudy.ImportOptions.IcdRevisionUsingGlobal = False
      mStudy.ImportOptions.IcdRevisionAtTimeOfDeath = True
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      Dim lFileName As String
      Dim lWriter As IO.TextWriter

      lFileName = GetTestPath("Actual\IF080ActualO1.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      OutcomeList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF080", "O1", "Outcomes")

      ' Pass 2 adds the global revision 8, while AtTimeOfDeath stays on.
      mStudy.ImportOptions.IcdRevisionAtTimeOfDeath = True
      mStudy.ImportOptions.IcdRevisionUsingGlobal = True
      mStudy.ImportOptions.IcdRevisionGlobalRev = 8
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      lFileName = GetTestPath("Actual\IF080ActualO2.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      OutcomeList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF080", "O2", "Outcomes")

      mStudy.ImportOptions.IcdRevisionUsingGlobal = True
      ' Pass 3 adds an ICDRev outcome column, numbered after the existing outcome columns, and
      ' sets IcdRevisionFromFile; the two earlier choices remain on.
      Dim lOutcomeColumn As New Ltas.Import.ImportColumn("ICDRev", "ICDRev", 32, 2)
      lOutcomeColumn.Number = mStudy.ImportOptions.OutcomeColumns.Count + 1
      mStudy.ImportOptions.OutcomeColumns.Add(lOutcomeColumn)
      mStudy.ImportOptions.IcdRevisionFromFile = True
      mStudy.ImportOptions.Update(mStudyConnection)

      LoadTestData()

      lFileName = GetTestPath("Actual\IF080ActualO3.xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      OutcomeList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF080", "O3", "Outcomes")

      mStudy.ImportOptions.IcdRevisionFromFile = True

    End Sub

    ''' <summary>
    ''' Shared body of each IF010 pass. It imports with the options currently saved, then writes and
    ''' compares the history list and the history stratifier list, so callers must call Update
    ''' first. Iter goes into both the file name and the expected-result suffix: for example, "3"
    ''' gives IF010ActualH3.xml compared as H3, and IF010ActualHS3.xml compared as HS3.
    ''' </summary>
    Private Sub IF010process(ByVal Iter As String)

      LoadTestData()

      Dim lFileName As String
      Dim lWriter As IO.TextWriter

      lFileName = GetTestPath("Actual\IF010ActualH" & Iter & ".xml")
      ' FileMode.Create replaces any file left by an earlier run, so the compare never reads stale
      ' output.
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      HistoryList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF010", "H" & Iter, "History")

      lFileName = GetTestPath("Actual\IF010ActualHS" & Iter & ".xml")
      lWriter = New IO.StreamWriter(New IO.FileStream(lFileName, IO.FileMode.Create))
      HistoryStratifierList.ExportXml(mStudyConnection, lWriter)
      lWriter.Close()
      CompareDiffAndScore(lFileName, "IF010", "HS" & Iter, "History Stratifiers")

    End Sub

  End Class
End Namespace
