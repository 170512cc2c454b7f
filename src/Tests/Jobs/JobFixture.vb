Imports System.Data.SqlClient
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports NUnit.Framework
Imports Ltas.Database
Imports Ltas.Objects
Imports Ltas.Import

Namespace Tests.Jobs

    ''' <summary>
    ''' Base of the job fixtures: makes a fresh study as File > New does, points its import options
    ''' at the test cohort and the test rate set (imported first if missing, as Manage Rates does)
    ''' and imports it as the import progress form does. The study is dropped at teardown.
    ''' </summary>
    Public MustInherit Class JobFixture

        Protected mSystemConnection As SqlConnection
        Protected mStudyConnection As SqlConnection
        Protected mStudy As Study
        ''' <summary>The engine of the last Import, for its statistics.</summary>
        Protected mEngine As ImportEngine

        <TestFixtureSetUp()> Public Sub CreateStudy()
            mSystemConnection = DatabaseEngine.OpenSystemConnection()
            ImportTestRates(mSystemConnection)

            mStudy = New Study
            mStudy.DatabaseName = "Job" & Me.GetType().Name & Date.Now.Ticks
            mStudy.DatabaseFile = MainForm.GetLtasProjectRoot() & "\My LTAS Projects\" & mStudy.DatabaseName & ".ltas"
            mStudy.ImportOptions = ImportOptions.SystemDefaults
            mStudy.StratifyOptions = New StratifyOptions
            Assert.IsTrue(DatabaseEngine.CreateNewStudyDatabase(mSystemConnection, mStudy.DatabaseName, mStudy.DatabaseFile, True))
            mStudyConnection = DatabaseEngine.OpenStudyConnection(mStudy.DatabaseName)
            mStudy.ImportOptions.Insert(mStudyConnection)
            mStudy.StratifyOptions.Insert(mStudyConnection)
            For Each analyzeReport As Report In mStudy.AnalyzeReports
                analyzeReport.Insert(mStudyConnection)
            Next

            SetTestOptions(mStudy.ImportOptions, False)
            Assert.IsTrue(Import(), "import failed")
        End Sub

        ''' <summary>Imports the test cause map and rate set if missing, as Manage Rates does.</summary>
        Friend Shared Sub ImportTestRates(ByVal systemConnection As SqlConnection)
            Dim rates As New RateSetCollection
            rates.Load(systemConnection)
            If Not rates.ContainsKey("ltas_test") Then
                Dim engine As New RatesEngine
                engine.ImportCauseMap(DataPath("Rates\TestCauseMap.xml"), systemConnection, True)
                engine.ImportRateSet(DataPath("Rates\TestRateSet.xml"), systemConnection, True)
            End If
        End Sub

        <TestFixtureTearDown()> Public Sub DropStudy()
            If Not mStudyConnection Is Nothing Then mStudyConnection.Close()
            If Not mSystemConnection Is Nothing Then mSystemConnection.Close()
            If Not mStudy Is Nothing Then DatabaseEngine.DeleteDatabase(mStudy.DatabaseName)
        End Sub

        ''' <summary>
        ''' Full path of a file under Tests\Data, as BaseTestFixture.GetTestPath builds it, made absolute
        ''' (Mono's File.Exists maps "\" only in a path that holds a "/").
        ''' </summary>
        Protected Friend Shared Function DataPath(ByVal name As String) As String
            Dim root As String = Application.StartupPath
            Return IO.Path.GetFullPath(root.Substring(0, root.LastIndexOf("\") + 1) & "Tests\Data\" & name)
        End Function

        ''' <summary>
        ''' The canonical options of the test cohort (notes: mode B): rate set LTAS_Test, risk begin
        ''' from the person file, end at DLO, agent "Dust" (level and duration) in history field 4.
        ''' </summary>
        Protected Shared Sub SetTestOptions(ByVal options As ImportOptions, ByVal delimited As Boolean)
            options.RateSet = "LTAS_Test"
            Dim folder As String = IIf(delimited, "CohortDelimited\", "Cohort\")
            Dim ext As String = IIf(delimited, ".csv", ".txt")
            options.PersonFile = DataPath(folder & "Person" & ext)
            options.OutcomeFile = DataPath(folder & "Outcome" & ext)
            options.HistoryFile = DataPath(folder & "History" & ext)
            If delimited Then
                options.FileFormat = "Delimited"
                options.Delimiter = "Comma"
            End If
            options.BeginRiskFromPersonFile = True
            options.EndRiskAtDlo = True
            Dim dust As New Agent
            dust.Name = "Dust"
            dust.Id = 1
            dust.StratifyLevel = True
            dust.StratifyDuration = True
            options.Agents.Clear()
            options.Agents.Add(dust)
            Dim column As New ImportColumn("Dust", "Dust", 33, 6)
            column.Number = 4
            column.Stratify = True
            column.Type = "EXP"
            options.HistoryColumns.Add(column)
        End Sub

        ''' <summary>
        ''' Saves the options and reloads the study as the wizard's Finish does, then imports as
        ''' ImportProgressForm.Import does. Returns what ImportEngine.Execute returned.
        ''' </summary>
        Protected Function Import() As Boolean
            mStudy.ImportOptions.Completed = False
            mStudy.ImportOptions.Update(mStudyConnection)
            mStudy.StratifyOptions.Completed = False
            mStudy.StratifyOptions.Update(mStudyConnection)
            mStudy.Load(mSystemConnection, mStudyConnection.Database, mStudy.DatabaseFile)
            mEngine = New ImportEngine
            Dim completed As Boolean = mEngine.Execute(mSystemConnection, mStudyConnection, mStudy)
            mStudy.ImportOptions.Completed = completed
            mStudy.ImportOptions.Update(mStudyConnection)
            Return completed
        End Function

        ''' <summary>
        ''' Stratifies with the study's stratify options as Stratify with recent options does: the
        ''' options applied, then StratifyEngine run as StratifyProgressForm runs it. With the
        ''' options of a new study (no temporal stratifier) this is the simple stratification of the
        ''' test data notes. Returns what StratifyEngine.Execute returned.
        ''' </summary>
        Protected Function Stratify() As Boolean
            StratifyWizard.ApplyOptions(mStudy.StratifyOptions, mStudyConnection)
            mStudy.StratifyOptions.Completed = False
            Return New Ltas.Stratify.StratifyEngine().Execute(mSystemConnection, mStudyConnection, mStudy)
        End Function

        ''' <summary>The rows a query on the study database gives.</summary>
        Protected Function Rows(ByVal sql As String) As DataRowCollection
            Dim table As New DataTable
            Dim reader As SqlDataReader = New SqlCommand(sql, mStudyConnection).ExecuteReader()
            table.Load(reader)
            reader.Close()
            Return table.Rows
        End Function

        ''' <summary>A report's text as ReportForm shows it, built as MainForm builds the form.</summary>
        Protected Function ReportText(ByVal report As String, Optional ByVal data As DataSet = Nothing) As String
            Dim frm As ReportForm
            If data Is Nothing Then
                frm = New ReportForm(report, mStudyConnection, mSystemConnection, mStudy)
            Else
                frm = New ReportForm(report, mStudyConnection, mSystemConnection, mStudy, data)
            End If
            Dim file As String = Path.GetTempFileName()
            CType(frm.CrystalReportViewer1.ReportSource, ReportDocument).ExportToDisk(CrystalDecisions.Shared.ExportFormatType.RichText, file)
            frm.Dispose()
            ReportText = IO.File.ReadAllText(file)
            IO.File.Delete(file)
        End Function

    End Class

End Namespace
