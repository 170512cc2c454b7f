Imports System.IO
Imports NUnit.Framework
Imports CrystalDecisions.CrystalReports.Engine
Imports Ltas.Objects

Namespace Tests.Jobs

    <TestFixture()> Public Class AnalyzeJobs
        Inherits JobFixture

        Private mMain As MainForm

        <TestFixtureSetUp()> Public Sub StratifyStudy()
            StratifyWizard.ApplyOptions(mStudy.StratifyOptions, mStudyConnection)
            Assert.IsTrue(New Stratify.StratifyEngine().Execute(mSystemConnection, mStudyConnection, mStudy))
            mMain = New MainForm
            mMain.Study = mStudy
            mMain.Show()
        End Sub

        Private Function Wizard(ByVal name As String) As AnalyzeWizard
            Wizard = New AnalyzeWizard(mSystemConnection, mStudyConnection, name, mStudy)
            Wizard.MdiParent = mMain
            Wizard.Show()
        End Function

        ''' <summary>The report form the last Finish or Execute opened, taken off the screen.</summary>
        Private Function Result() As ReportForm
            For Each f As Form In Application.OpenForms
                If TypeOf f Is ReportForm Then Result = f
            Next
        End Function

        Private Function RunWizard(ByVal style As String, ByVal grid As Boolean, ByVal groups As String, ByVal causes As String, ByVal across As String, ByVal down As String, ByVal name As String) As ReportForm
            Dim w As AnalyzeWizard = Wizard("")
            Select Case style
                Case "SMR" : w.mReportStyle.rbObservedExpected.Checked = True
                Case "SRR" : w.mReportStyle.rbDirectStandardization.Checked = True
                Case Else : w.mReportStyle.rbPersonYears.Checked = True
            End Select
            w.mReportStyle.rbGrid.Checked = grid
            w.mReportStyle.rbList.Checked = Not grid
            w.m_nextButton.PerformClick()
            For Each n As TreeNode In w.mCategorySelection.tvCategories.Nodes
                If ("|" & groups & "|").Contains("|" & n.Text & "|") Then w.mCategorySelection.ChangeNodeState(n, True)
            Next
            If causes <> "" Then w.mCategorySelection.ChangeNodeState(w.mCategorySelection.tvOutcomes.Nodes(0), True)
            w.m_nextButton.PerformClick()
            Assert.AreEqual("ReportOptionsForm", w.CurrentPage.Name)
            If grid Then w.mReportOptions.cmboHorizontal.SelectedItem = across
            w.mReportOptions.cmboVertical.SelectedItem = down
            w.mReportOptions.cbSaveReport.Checked = name <> ""
            w.mReportOptions.txtReportName.Text = name
            w.m_nextButton.PerformClick()
            w.m_finishButton.PerformClick()
            Return Result()
        End Function

        Private Function Data(ByVal frm As ReportForm) As DataTable
            Return CType(frm.CrystalReportViewer1.ReportSource, ReportDocument).Database.Tables(0).Data
        End Function

        <Test()> Public Sub Explore()
            For Each a As String() In New String()() {New String() {"SRR", "Gender|Calendar Period", "", "Gender", "Calendar Period"}, New String() {"PY", "Gender|Age", "", "Gender", "Age"}}
                Dim f As ReportForm = RunWizard(a(0), True, a(1), a(2), a(3), a(4), "")
                Console.WriteLine(CType(f.CrystalReportViewer1.ReportSource, ReportDocument).ToText())
                f.Dispose()
            Next
            Dim g As ReportForm = RunWizard("SMR", False, "", "x", "", "Cause", "")
            Console.WriteLine(CType(g.CrystalReportViewer1.ReportSource, ReportDocument).ToText())
            Dim sw As New StringWriter
            GetType(ReportForm).GetMethod("ExportListHTML", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, New Object() {sw})
            Console.WriteLine(sw.ToString)
            For Each r As DataRow In Rows("SELECT Name, Definition FROM [Option] WHERE Type='Report'")
                Console.WriteLine(r(0) & ": " & r(1))
            Next
        End Sub

    End Class

End Namespace
