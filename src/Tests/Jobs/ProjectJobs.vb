Imports System.IO
Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Xml
Imports NUnit.Framework
Imports Ltas.Database
Imports Ltas.Objects

Namespace Tests.Jobs

    ''' <summary>
    ''' The start and the File menu's jobs through the calls MainForm makes: a project made as File >
    ''' New makes it (rate set LTAS_Test, two saved reports), opened again by path, through the
    ''' recent list, exported, and a file that is no project refused.
    ''' </summary>
    <TestFixture()> Public Class ProjectJobs

        Private mSystemConnection As SqlConnection
        Private mName As String = "ProjectJobs" & Date.Now.Ticks
        Private mFile As String = ProjectPath(mName)

        ''' <summary>A project file in the folder Install makes, as the project dialogs start there.</summary>
        Private Shared Function ProjectPath(ByVal name As String) As String
            Return MainForm.GetLtasProjectRoot() & "\My LTAS Projects\" & name & ".ltas"
        End Function

        ''' <summary>
        ''' Imports the test rate set if missing, as Manage Rates does, and makes the project as
        ''' miFile_New_Click does; then closes it as Close Project does.
        ''' </summary>
        <TestFixtureSetUp()> Public Sub NewProject()
            mSystemConnection = DatabaseEngine.OpenSystemConnection()
            JobFixture.ImportTestRates(mSystemConnection)
            Dim study As New Study
            study.DatabaseName = mName
            study.DatabaseFile = mFile
            study.ImportOptions = ImportOptions.SystemDefaults
            study.ImportOptions.RateSet = "LTAS_Test"
            For Each name As String In New String() {"Beta", "Alpha"}
                Dim report As New Report
                report.Name = name
                study.AnalyzeReports.Add(report)
            Next
            Assert.IsTrue(DatabaseEngine.CreateNewStudyDatabase(mSystemConnection, mName, mFile, True))
            Dim connection As SqlConnection = DatabaseEngine.OpenStudyConnection(mName)
            study.ImportOptions.Insert(connection)
            study.StratifyOptions.Insert(connection)
            For Each analyzeReport As Report In study.AnalyzeReports
                analyzeReport.Insert(connection)
            Next
            connection.Close()
            DatabaseEngine.CloseStudyDatabase(mName)
        End Sub

        ''' <summary>Drops the project if a failed test left it attached, and deletes its file.</summary>
        <TestFixtureTearDown()> Public Sub DropProject()
            DatabaseEngine.DeleteDatabase(mName)
            IO.File.Delete(mFile)
            mSystemConnection.Close()
        End Sub

        ''' <summary>Open Project as OpenStudy does: attach, revision check, load.</summary>
        Private Function Open(ByVal file As String, ByRef study As Study) As SqlConnection
            Open = DatabaseEngine.OpenStudyDatabase(file)
            study = New Study
            study.Load(mSystemConnection, Open.Database, file)
        End Function

        ''' <summary>Close Project as miFile_Close_Click does.</summary>
        Private Sub Close(ByVal connection As SqlConnection)
            connection.Close()
            DatabaseEngine.CloseStudyDatabase(connection.Database)
        End Sub

        ''' <summary>The revision the Version table holds.</summary>
        Private Shared Function Revision(ByVal connection As SqlConnection) As Integer
            Dim reader As SqlDataReader = New SqlCommand("SELECT Revision FROM [Version]", connection).ExecuteReader()
            reader.Read()
            Revision = reader.GetInt32(0)
            reader.Close()
        End Function

        ''' <summary>
        ''' The new project opens again by its path at revision 2, with its options and rate set.
        ''' </summary>
        <Test()> Public Sub NewProjectOpensByPath()
            Dim study As Study = Nothing
            Dim connection As SqlConnection = Open(mFile, study)
            Try
                Assert.AreEqual(mName, connection.Database)
                Assert.AreEqual(2, Revision(connection))
                Assert.AreEqual("LTAS_Test", study.RateSet.DatabaseName)
                Assert.AreEqual(ImportOptions.SystemDefaults.PersonColumns.Count, study.ImportOptions.PersonColumns.Count)
                Assert.AreEqual(2, study.AnalyzeReports.Count)
            Finally
                Close(connection)
            End Try
        End Sub

        ''' <summary>
        ''' The sample cohort that Install puts in the projects folder opens, and Import Wizard is
        ''' built as miImport_Wizard_Click builds it, on the defaults of a new project.
        ''' </summary>
        <Test()> Public Sub InstalledSampleOpensImportWizard()
            Dim study As Study = Nothing
            Dim connection As SqlConnection = Open(ProjectPath("Sample Cohort"), study)
            Try
                Dim wizard As New ImportWizard(mSystemConnection, connection, study, False)
                wizard.Show()
                Assert.AreEqual("ImportOptionsForm", wizard.CurrentPage.Name)
                Assert.AreEqual(New Date(1900, 1, 1), wizard.mProjectOptions.dtStudyStart.Value)
                wizard.Dispose()
            Finally
                Close(connection)
            End Try
        End Sub

        ''' <summary>
        ''' A second new project of a name still attached meets error 1801: the old one is dropped
        ''' and the template attached afresh. Dropping it deletes its file.
        ''' </summary>
        <Test()> Public Sub NewProjectOverAttachedNameThenDrop()
            Dim file As String = ProjectPath(mName & "b")
            Assert.IsTrue(DatabaseEngine.CreateNewStudyDatabase(mSystemConnection, mName & "b", file, True))
            Assert.IsTrue(DatabaseEngine.CreateNewStudyDatabase(mSystemConnection, mName & "b", file, True))
            Dim connection As SqlConnection = DatabaseEngine.OpenStudyConnection(mName & "b")
            Assert.AreEqual(2, Revision(connection))
            connection.Close()
            DatabaseEngine.DeleteDatabase(mName & "b")
            Assert.IsFalse(IO.File.Exists(file))
        End Sub

        ''' <summary>
        ''' A project named with "]" and "'" (bracketed with "]" doubled in the program's SQL) is made
        ''' as File > New makes it (the system options copied in by a cross-database insert), then
        ''' closed, opened by its path and dropped.
        ''' </summary>
        <Test()> Public Sub NameWithBracketAndQuote()
            Dim name As String = mName & " 's [Q]"
            Dim file As String = ProjectPath(name)
            Dim created As Boolean
            Assert.AreEqual("", RatesJobs.Messages(Sub() created = DatabaseEngine.CreateNewStudyDatabase(mSystemConnection, name, file, True)))
            Assert.IsTrue(created)
            DatabaseEngine.CloseStudyDatabase(name)
            Dim study As Study = Nothing
            Open(file, study).Close()
            Assert.AreEqual(name, study.DatabaseName)
            DatabaseEngine.DeleteDatabase(name)
            Assert.IsFalse(IO.File.Exists(file))
        End Sub

        ''' <summary>
        ''' The start as Main and MainForm_Load make it: the welcome screen shows, and its "don't show
        ''' again" is kept in SystemOptions for the next start.
        ''' </summary>
        <Test()> Public Sub StartShowsWelcomeUntilDontShowAgain()
            Dim options As SystemOptions = SystemOptions.Load(mSystemConnection)
            options.ShowWelcome = True
            If SystemOptions.Exists(mSystemConnection) Then options.Update(mSystemConnection)
            Assert.IsTrue(DatabaseEngine.CheckAndStartMsde())
            Dim form As New MainForm()
            Try
                form.Show()
                Dim welcome As WelcomeForm = CType(form.MdiChildren(0), WelcomeForm)
                welcome.cbNoWelcome.Checked = True
                welcome.Close()
                Assert.IsFalse(SystemOptions.Load(mSystemConnection).ShowWelcome)
            Finally
                form.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' UpdateRecentStudies keeps five names, newest first, each once; UpdateMenus shows only
        ''' those whose file exists, and the shown entry's path opens the project again.
        ''' </summary>
        <Test()> Public Sub RecentListReopensProject()
            Dim form As New MainForm()
            Dim saved As SystemOptions = SystemOptions.Load(mSystemConnection)
            Dim update As MethodInfo = GetType(MainForm).GetMethod("UpdateRecentStudies", BindingFlags.NonPublic Or BindingFlags.Instance)
            Try
                If Not SystemOptions.Exists(mSystemConnection) Then saved.Insert(mSystemConnection)
                update.Invoke(form, New Object() {mName, mFile})
                For i As Integer = 1 To 6
                    update.Invoke(form, New Object() {"Gone" & i, ProjectPath("Gone" & i)})
                Next
                update.Invoke(form, New Object() {mName, mFile})
                Dim recent As ArrayList = SystemOptions.Load(mSystemConnection).RecentStudies
                Assert.AreEqual(New String() {mName & "|" & mFile, "Gone6|" & ProjectPath("Gone6"), _
                    "Gone5|" & ProjectPath("Gone5"), "Gone4|" & ProjectPath("Gone4"), "Gone3|" & ProjectPath("Gone3")}, recent.ToArray())
                form.UpdateMenus()
                Dim items As New ArrayList
                For Each item As MenuItem In form.miFile.MenuItems
                    If Not item.Tag Is Nothing Then items.Add(item)
                Next
                Assert.AreEqual(1, items.Count)
                Assert.AreEqual(mName, CType(items(0), MenuItem).Text)
                Dim study As Study = Nothing
                Close(Open(CStr(CType(items(0), MenuItem).Tag), study))
                Assert.AreEqual(mName, study.DatabaseName)
            Finally
                saved.Update(mSystemConnection)
                form.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Export Project Settings writes the study's XML; its saved reports come through
        ''' ReportList, in name order.
        ''' </summary>
        <Test()> Public Sub ExportSettingsGivesStudyXml()
            Dim study As Study = Nothing
            Dim connection As SqlConnection = Open(mFile, study)
            Try
                Dim reports As New ReportList
                reports.Load(connection)
                Assert.AreEqual(New String() {"Alpha", "Beta"}, reports.ToArray())
                Dim xml As New XmlDocument
                xml.LoadXml(study.ExportXml())
                Assert.AreEqual(mName, xml.SelectSingleNode("/Study/DatabaseName").InnerText)
                Assert.AreEqual(mFile, xml.SelectSingleNode("/Study/Description").InnerText)
                Assert.AreEqual("LTAS_Test", xml.SelectSingleNode("/Study/ImportOptions/RateSet").InnerText)
                Assert.AreEqual(2, xml.SelectNodes("/Study/AnalyzeReports/Report/Name").Count)
            Finally
                Close(connection)
            End Try
        End Sub

        ''' <summary>
        ''' Open Project refuses a file that is no project with the invalid-project message.
        ''' </summary>
        <Test()> Public Sub FileThatIsNoProjectIsRefused()
            Dim file As String = ProjectPath(mName & "x")
            IO.File.WriteAllText(file, "not a project")
            Try
                Dim ex As InvalidOperationException = Assert.Throws(Of InvalidOperationException)(Sub() DatabaseEngine.OpenStudyDatabase(file))
                Assert.AreEqual("The file does not appear to be a valid LTAS project.", ex.Message)
            Finally
                DatabaseEngine.CloseStudyDatabase(mName & "x")
                IO.File.Delete(file)
            End Try
        End Sub

        ''' <summary>
        ''' A project file named as a rate set's database is warned of and not opened.
        ''' </summary>
        <Test()> Public Sub ProjectNamedAsRateSetIsNotOpened()
            Dim file As String = ProjectPath("LTAS_Test")
            IO.File.Copy(mFile, file)
            Dim form As MainForm = Nothing
            Try
                Assert.AreEqual("A rate set with the same database name exists. Please choose another name.|", _
                    RatesJobs.Messages(Sub() form = New MainForm(file)))
                Assert.IsNull(form.Study)
            Finally
                form.Dispose()
                IO.File.Delete(file)
            End Try
        End Sub

        ''' <summary>
        ''' Stratify > Export > Cohort: the minors the user checks come back as a comma list.
        ''' </summary>
        <Test()> Public Sub MinorSelectionGivesCheckedMinors()
            Dim study As Study = Nothing
            Close(Open(mFile, study))
            Dim dlg As New MinorSelectionForm(mSystemConnection, study)
            Assert.AreEqual(5, dlg.lstMinors.Items.Count)
            dlg.lstMinors.SetItemChecked(0, True)
            dlg.lstMinors.SetItemChecked(2, True)
            Assert.AreEqual("1,3", dlg.GetMinors())
            dlg.Dispose()
        End Sub

        ''' <summary>Help > About shows the version of the running assembly.</summary>
        <Test()> Public Sub AboutShowsVersion()
            Dim dlg As New AboutForm
            dlg.Show()
            Assert.AreEqual("Version " & GetType(AboutForm).Assembly.GetName().Version.ToString(), dlg.lblVersion.Text)
            dlg.Close()
        End Sub

    End Class

End Namespace
