Imports System.IO
Imports System.Reflection
Imports NUnit.Framework
Imports CrystalDecisions.CrystalReports.Engine
Imports Ltas.Objects
Imports Ltas.Analyze

Namespace Tests.Jobs

    ''' <summary>
    ''' The Analyze Data menu's jobs and the report viewer on the simply stratified test cohort,
    ''' read back against the hand-computed numbers of the test data notes.
    ''' </summary>
    <TestFixture()> Public Class AnalyzeJobs
        Inherits JobFixture

        Private mMain As MainForm

        ''' <summary>Stratifies, then shows the main form with the project open as File > Open leaves it.</summary>
        <TestFixtureSetUp()> Public Sub OpenStratified()
            Assert.IsTrue(Stratify())
            mMain = New MainForm
            GetType(MainForm).GetField("mStudyConnection", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(mMain, mStudyConnection)
            mMain.Study = mStudy
            mMain.Show()
        End Sub

        <TestFixtureTearDown()> Public Sub CloseMain()
            For Each frm As Form In New ArrayList(Application.OpenForms)
                If TypeOf frm Is ReportForm Then frm.Dispose()
            Next
            mMain.Dispose()
        End Sub

        ''' <summary>The report form opened last (Finish and Execute show it on its own).</summary>
        Private Shared Function Shown() As ReportForm
            For Each frm As Form In Application.OpenForms
                If TypeOf frm Is ReportForm Then Shown = frm
            Next
        End Function

        ''' <summary>
        ''' The Analyze wizard as its menu item opens it, walked as a user: the style page; each
        ''' named group node clicked until it reaches its state (1 its categories, 3 with totals),
        ''' others cleared (causes as the last run left them); the axes and the name to save under;
        ''' Finish.
        ''' Returns the pages passed and leaves the report form it opened in Shown.
        ''' </summary>
        Private Function RunWizard(ByVal style As String, ByVal grid As Boolean, ByVal groups As String, ByVal across As String, ByVal down As String, ByVal name As String) As String
            Dim wizard As New AnalyzeWizard(mSystemConnection, mStudyConnection, "", mStudy)
            wizard.MdiParent = mMain
            wizard.Show()
            RunWizard = wizard.CurrentPage.Name
            Dim page As ReportStyleForm = wizard.mReportStyle
            Dim button As RadioButton = If(style = "PY", page.rbPersonYears, If(style = "SRR", page.rbDirectStandardization, page.rbObservedExpected))
            button.Checked = True
            page.rbGrid.Checked = grid
            page.rbList.Checked = Not grid
            wizard.m_nextButton.PerformClick()
            RunWizard &= " " & wizard.CurrentPage.Name
            For Each node As TreeNode In wizard.mCategorySelection.tvCategories.Nodes
                Dim state As Integer = CategorySelectionForm.CHECK_NONE
                For Each group As String In groups.Split("|"c)
                    If group.StartsWith(node.Text & "=") Then state = CInt(group.Substring(node.Text.Length + 1))
                Next
                Do While node.ImageIndex <> state
                    wizard.mCategorySelection.ChangeNodeState(node, True)
                Loop
            Next
            wizard.m_nextButton.PerformClick()
            RunWizard &= " " & wizard.CurrentPage.Name
            If grid Then wizard.mReportOptions.cmboHorizontal.SelectedItem = across
            wizard.mReportOptions.cmboVertical.SelectedItem = down
            wizard.mReportOptions.cbSaveReport.Checked = name <> ""
            wizard.mReportOptions.txtReportName.Text = name
            wizard.m_nextButton.PerformClick()
            RunWizard &= " " & wizard.CurrentPage.Name
            wizard.m_finishButton.PerformClick()
        End Function

        ''' <summary>The report a report form shows.</summary>
        Private Shared Function Document(ByVal frm As ReportForm) As ReportDocument
            Return CType(frm.CrystalReportViewer1.ReportSource, ReportDocument)
        End Function

        ''' <summary>The rows of a report's DataSet, each as "PageHeader/Vertical/Horizontal" to its first fields.</summary>
        Private Shared Function Cells(ByVal table As DataTable, ByVal fields As Integer) As Hashtable
            Dim result As New Hashtable
            For Each row As DataRow In table.Rows
                Dim text As String = ""
                For i As Integer = 0 To fields - 1
                    text &= If(TypeOf row(i) Is Double, CDbl(row(i)).ToString("0.######"), row(i).ToString()) & " "
                Next
                result(row("PageHeader") & "/" & row("VerticalCategory") & "/" & row("HorizontalCategory")) = text.TrimEnd()
            Next
            Return result
        End Function

        ''' <summary>The item of Analyze > Reports that runs the named report.</summary>
        Private Function ReportItem(ByVal name As String) As MenuItem
            For Each item As MenuItem In mMain.miAnalyze_Reports.MenuItems
                If item.Text = name Then ReportItem = item
            Next
        End Function

        ''' <summary>A report form's handler for a toolbar button, as a click calls it.</summary>
        Private Shared Sub Click(ByVal frm As ReportForm, ByVal button As ToolBarButton)
            GetType(ReportForm).GetMethod("tbMain_ButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, _
                New Object() {frm.tbMain, New ToolBarButtonClickEventArgs(button)})
        End Sub

        ''' <summary>
        ''' Analyze Wizard: an SMR grid of gender across and period down through every page; Finish
        ''' saves the definition under its name (and the unnamed copy), lists it under Analyze >
        ''' Reports and shows the result.
        ''' </summary>
        <Test()> Public Sub WizardFinish()
            Assert.AreEqual("ReportStyleForm CategorySelectionForm ReportOptionsForm AnalyzeFinalPageForm", _
                RunWizard("SMR", True, "Gender=1|Calendar Period=1", "Gender", "Calendar Period", "By period"))
            Dim result As Hashtable = Cells(Document(Shown()).Database.Tables(0).Data, 6)
            Assert.AreEqual(12, result.Count)
            Assert.AreEqual("2 0.295874 6.759636 0.818623 24.418129", result("/1990-1994/Male"))
            Assert.AreEqual("3 0.145164 20.666242 4.261876 60.395531 **", result("/1995 - 1999/Male"))
            Assert.AreEqual("6 0.895828 6.697717 2.457944 14.578109 **", result("/Total/Total"))
            Assert.IsTrue(Report.Exists(mStudyConnection, "By period") And Report.Exists(mStudyConnection, ""))
            Assert.IsNotNull(ReportItem("By period"))
            Assert.IsNull(ReportItem(""))
        End Sub

        ''' <summary>
        ''' Analyze > Reports: a saved person-years list runs again from its menu item. A definition
        ''' naming a gender the project lacks is outdated: Execute leaves it to the wizard.
        ''' </summary>
        <Test()> Public Sub SavedReportRunsAgain()
            RunWizard("PY", False, "Age=1", "", "Age", "By age")
            Shown().Dispose()
            ReportItem("By age").PerformClick()
            Dim result As Hashtable = Cells(Document(Shown()).Database.Tables(0).Data, 1)
            Dim years As String = ""
            For Each age As String In "40-44 45-49 50-54 55-59 60+ Total".Split(" "c)
                years &= result("/" & age & "/Total") & " "
            Next
            Assert.AreEqual("15.9973 22.9952 32 28.7392 15.7399 115.4716 ", years)
            Dim outdated As Report = Report.Load(mStudyConnection, "By age")
            outdated.Name = "Outdated"
            outdated.Genders.Add("Unknown")
            outdated.Insert(mStudyConnection)
            Dim wizard As New AnalyzeWizard(mSystemConnection, mStudyConnection, "Outdated", mStudy)
            Assert.IsFalse(wizard.Execute())
            wizard.Dispose()
        End Sub

        ''' <summary>
        ''' Manage Reports on a saved SRR grid (gender across, Male the reference group): renamed as
        ''' the rename dialog's OK gives it, customised in the wizard the dialog's choice opens, where
        ''' Finish runs it again (the hand-computed SRR of women against men), then deleted.
        ''' </summary>
        <Test()> Public Sub ManageReports()
            RunWizard("SRR", True, "Gender=1|Calendar Period=1", "Gender", "Calendar Period", "Managed")
            Dim reports As New ReportList
            reports.Load(mStudyConnection)
            Dim rename As New RenameReportForm(reports, reports.IndexOf("Managed"))
            rename.Show()
            rename.txtReportName.Text = "Renamed"
            rename.btnOK.PerformClick()
            Assert.AreEqual(DialogResult.OK, rename.DialogResult)
            Report.Rename(mStudyConnection, "Managed", rename.NewReportName)
            rename.Dispose()
            Dim manage As New ManageReportForm(mStudyConnection)
            manage.Show()
            manage.lstReports.SelectedItem = "Renamed"
            manage.btnCustomize.PerformClick()
            Dim wizard As New AnalyzeWizard(mSystemConnection, mStudyConnection, manage.CustomizeReport, mStudy)
            wizard.MdiParent = mMain
            wizard.Show()
            Assert.AreEqual("True Gender Male Renamed", wizard.mReportStyle.rbDirectStandardization.Checked & " " & wizard.mReportOptions.cmboHorizontal.Text & " " & _
                CType(wizard.mReportOptions.cmboReferenceGroup.SelectedItem, ICategory).Description & " " & wizard.mReportOptions.txtReportName.Text)
            wizard.m_nextButton.PerformClick()
            wizard.m_nextButton.PerformClick()
            wizard.m_nextButton.PerformClick()
            wizard.m_finishButton.PerformClick()
            Dim result As Hashtable = Cells(Document(Shown()).Database.Tables(0).Data, 6)
            ' The reference shows its rate, 5 deaths over the cohort's 115.4716 years, and 1.96 x its
            ' standard error; women: EVANS (55-59, other races) weighted by that stratum's years.
            Assert.AreEqual("5 61.73 0.0433 -3 -3 0.03795", result("/Total/Male"))
            Assert.AreEqual("1 53.74 0.56 0.065902 4.828628", result("/Total/Female"))
            Dim deleted As New Report
            deleted.Name = manage.CustomizeReport
            deleted.Delete(mStudyConnection)
            Assert.IsFalse(Report.Exists(mStudyConnection, "Renamed"))
            manage.Dispose()
        End Sub

        ''' <summary>
        ''' The viewer: an analysis result exported to HTML by the program's own export and to a
        ''' stand-in format; a database-bound report paged with the toolbar, zoomed, searched and
        ''' printed (there is no printer here: it says so).
        ''' </summary>
        <Test()> Public Sub ReportViewer()
            RunWizard("SMR", True, "Gender=1|Calendar Period=1", "Gender", "Calendar Period", "")
            Dim frm As ReportForm = Shown()
            Dim html As New StringWriter
            GetType(ReportForm).GetMethod("ExportGridHTML", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {html})
            StringAssert.Contains("<th>1990-1994</th><td align=""right"">2<br>0.2959<br>6.76<br>(0.82,24.42)</td>", html.ToString())
            StringAssert.Contains("<td align=""right"">6<br>0.8958<br>6.70**<br>(2.46,14.58)</td></tr>", html.ToString())
            Dim file As String = Path.GetTempFileName()
            Document(frm).ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, file)
            StringAssert.Contains("2" & vbTab & "0.295873921971253", IO.File.ReadAllText(file))
            IO.File.Delete(file)

            frm = New ReportForm("ImportExceptionsByType.rpt", mStudyConnection, mSystemConnection, mStudy)
            frm.Show()
            Assert.IsTrue(frm.btnNextPage.Enabled And Not frm.btnPriorPage.Enabled)
            Click(frm, frm.btnLastPage)
            Assert.IsTrue(frm.btnPriorPage.Enabled And Not frm.btnNextPage.Enabled)
            Click(frm, frm.btnFirstPage)
            Assert.IsFalse(frm.btnFirstPage.Enabled)
            Dim grid As DataGridView = Nothing
            Dim header As Label = Nothing
            For Each part As Control In frm.CrystalReportViewer1.Controls
                If TypeOf part Is DataGridView Then grid = part
                If TypeOf part Is Label Then header = part
            Next
            frm.mi200Pct.PerformClick()
            Assert.AreEqual(frm.CrystalReportViewer1.Font.Size * 2, grid.Rows(0).Cells(0).InheritedStyle.Font.Size, 0.01)
            Dim search As New ReportSearchForm(frm.CrystalReportViewer1)
            search.Show()
            search.txtSearch.Text = "000000015"
            search.btnFind.PerformClick()
            Assert.AreEqual("000000015", grid.CurrentCell.Value)
            search.txtSearch.Text = "no such text"
            search.btnFind.PerformClick()
            Assert.AreEqual("Not found after this point.", search.lblResult.Text)
            search.Dispose()
            Click(frm, frm.btnPrintReport)
            StringAssert.Contains("Not printed", header.Text)
        End Sub

        ''' <summary>The chosen categories (descriptions split by "|", "*" all) into a new collection.</summary>
        Private Shared Function Pick(ByVal from As SortedList, ByVal into As SortedList, ByVal descriptions As String) As SortedList
            For Each category As ICategory In from.Values
                If descriptions = "*" Or Array.IndexOf(descriptions.Split("|"c), category.Description) >= 0 Then into.Add(category.Id, category)
            Next
            Return into
        End Function

        ''' <summary>
        ''' AnalyzeEngine as Execute builds it, for all causes combined and no fixed or temporal
        ''' stratifier, as a list down the given axis; totals over the combined stratifiers.
        ''' </summary>
        Private Function Engine(ByVal genders As String, ByVal races As String, ByVal ages As String, ByVal periods As String, ByVal down As String, ByVal combined As Hashtable) As DataTable
            Dim allCauses As New CauseCollection
            allCauses.Load(mSystemConnection, mStudy.RateSet.CauseMapSetId)
            Return New AnalyzeEngine(mStudyConnection, mStudy, Pick(mStudy.GenderCategories, New GenderCollection, genders), _
                Pick(mStudy.RaceCategories, New RaceCollection, races), Pick(mStudy.AgeCategories, New AgeCollection, ages), _
                Pick(mStudy.CalendarPeriods, New CalendarPeriodCollection, periods), New CauseCollection, allCauses, _
                New SortedList, New SortedList, New SortedList, New SortedList, down, "", 1, combined).ObservedExpectedDataSet().Tables(0)
        End Function

        ''' <summary>
        ''' Expected = rate x person-years summed over a stratum's cells, and the 95% limits from the
        ''' table for 1 to 10 deaths and the zero-death bound: the two strata worked out by hand.
        ''' </summary>
        <Test()> Public Sub StrataExpectedAndLimits()
            Dim result As Hashtable = Cells(Engine("*", "White", "50-54|60+", "1990-1994|1995 - 1999", "Gender", New Hashtable), 6)
            Assert.AreEqual("2 0.140205 14.264792 1.727532 51.529333 *", result("Race=White, Age=60+, Calendar Period=1990-1994/Male/Total"))
            Assert.AreEqual("0 0.025202 0 0 146.369775", result("Race=White, Age=50-54, Calendar Period=1995 - 1999/Female/Total"))
        End Sub

        ''' <summary>
        ''' The WITH CUBE totals: gender combined gives an "All Selected" page from the cube's
        ''' subtotal rows, and each page's Total row is the cube's total (checked by the engine
        ''' against the sum of its rows).
        ''' </summary>
        <Test()> Public Sub CubeTotals()
            Dim combined As New Hashtable
            combined.Add("Gender", "Gender")
            Dim result As Hashtable = Cells(Engine("*", "", "", "*", "Calendar Period", combined), 6)
            Assert.AreEqual("3 0.362292 8.280606 1.70766 24.199445 *", result("Gender=All Selected/1990-1994/Total"))
            Assert.AreEqual("6 0.895828 6.697717 2.457944 14.578109 **", result("Gender=All Selected/Total/Total"))
            Assert.AreEqual("5 0.719519 6.949087 2.25635 16.216851 **", result("Gender=Male/Total/Total"))
            Assert.AreEqual("0 0.043799 0 0 84.222824", result("Gender=Female/1985-1989/Total"))
        End Sub

        ''' <summary>
        ''' PMR: with a proportionate rate set the wizard offers observed/expected only, expected is
        ''' the rate x deaths of each death's stratum (each death's five rates: 0.018 for the four
        ''' white men, 0.0216 for CLARK, 0.00675 for EVANS), and the report is titled PMR.
        ''' </summary>
        <Test()> Public Sub ProportionateMortality()
            mStudy.RateSet.Proportions = True
            Try
                RunWizard("SMR", False, "Gender=1", "", "Gender", "")
            Finally
                mStudy.RateSet.Proportions = False
            End Try
            Dim result As Hashtable = Cells(Document(Shown()).Database.Tables(0).Data, 6)
            Assert.AreEqual("5 0.0936 53.418803 17.34494 124.661667 **", result("/Male/Total"))
            Assert.AreEqual("1 0.00675 148.148148 3.750786 825.428647 *", result("/Female/Total"))
            Assert.AreEqual("6 0.10035 59.790732 21.942145 130.139254 **", result("/Total/Total"))
            Dim html As New StringWriter
            GetType(ReportForm).GetMethod("ExportListHTML", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Shown(), New Object() {html})
            StringAssert.Contains("Proportionate Mortality Ratio", html.ToString())
        End Sub

    End Class

End Namespace
