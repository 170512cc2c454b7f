Imports System.IO
Imports NUnit.Framework
Imports Ltas.Objects

Namespace Tests.Jobs

    ''' <summary>
    ''' The Stratify Data menu's jobs on the test cohort that JobFixture imports, read back against
    ''' the hand-computed numbers of the test data notes.
    ''' </summary>
    <TestFixture()> Public Class StratifyJobs
        Inherits JobFixture

        ''' <summary>Stratifies with the options of a new project: gender, race, age and period only.</summary>
        Private Sub StratifySimple()
            ' A fresh options object replaces any saved choices on the study, so the run uses only
            ' the defaults; Stratify must report success before the tests read any table.
            mStudy.StratifyOptions = New StratifyOptions
            Assert.IsTrue(Stratify())
        End Sub

        ''' <summary>
        ''' Saves options stratifying by Dust level (above 0; 10 and more) as the wizard stores them
        ''' and reloads the study as opening the project does. OWENS (no dust) fails the minimum.
        ''' </summary>
        Private Sub SaveDustLevelOptions()
            ' The lists are filled in step. Item 0 of Agents, LagTimeValues and LagTimeUnits
            ' describes the one agent. Item 0 of the temporal lists describes the one stratifier,
            ' with its labels, values and units.
            Dim options As New StratifyOptions
            options.Agents.Add("Dust")
            options.LagTimeValues.Add(0)
            options.LagTimeUnits.Add("Years")
            options.TemporalStratifiers.Add("Dust level")
            options.TemporalCategoryLabels.Add(New ArrayList(New String() {"> 0 to < 10", "10.0+"}))
            ' Each value sits at the same position as its label and starts that band. 1E-05 opens
            ' the first band just above zero, and 10 opens the "10.0+" band.
            options.TemporalCategoryValues.Add(New ArrayList(New String() {"1E-05", "10"}))
            options.TemporalCategoryUnits.Add("")
            options.Update(mStudyConnection)
            ' Reloading from the database, rather than assigning the options to mStudy, means the
            ' tests see the options as Update stored them.
            mStudy.Load(mSystemConnection, mStudyConnection.Database, mStudy.DatabaseFile)
        End Sub

        ''' <summary>The wizard with no saved choices, shown under the main form as its menu item does.</summary>
        Private Function ShowWizard(ByVal main As MainForm) As StratifyWizard
            ' Empty options make every page start without saved choices.
            mStudy.StratifyOptions = New StratifyOptions
            main.Study = mStudy
            ShowWizard = New StratifyWizard(mSystemConnection, mStudyConnection, mStudy)
            ShowWizard.MdiParent = main
            ' The main form is shown before the wizard, its MDI child. WizardPagesAndFinish later
            ' looks for the progress form among main.MdiChildren.
            main.Show()
            ShowWizard.Show()
        End Function

        ''' <summary>
        ''' Stratify Wizard with both Dust stratifiers: the pages forward and back with the example
        ''' categories, then Finish saves the options and stratifies in the progress form.
        ''' </summary>
        <Test()> Public Sub WizardPagesAndFinish()
            Dim main As New MainForm
            Dim wizard As StratifyWizard = ShowWizard(main)
            Try
                ' Items 4 and 5 are the two Dust stratifiers. The walk below shows one lag page
                ' for them, then one category visit for each.
                wizard.mStratifier.listStratifiers.SetItemChecked(4, True)
                wizard.mStratifier.listStratifiers.SetItemChecked(5, True)
                Dim walk As String = ""
                ' Four Nexts go from StratifierForm to the final page, four Backs return to
                ' StratifierForm, and four Nexts reach the final page again. That makes twelve
                ' entries.
                For Each forward As Boolean In New Boolean() {True, True, True, True, False, False, False, False, True, True, True, True}
                    If forward Then wizard.m_nextButton.PerformClick() Else wizard.m_backButton.PerformClick()
                    ' The example categories are filled on every category visit. Each stratifier
                    ' therefore has categories when Finish runs.
                    If wizard.CurrentPage Is wizard.mCategory Then wizard.mCategory.btnExample.PerformClick()
                    ' mCategory is one page reused for every stratifier, so its title tells the
                    ' visits apart. Substring(19) drops "Edit Categories for" and keeps the
                    ' leading space. "Edit Categories for Dust level" therefore gives " Dust
                    ' level".
                    walk &= wizard.CurrentPage.Name & If(wizard.CurrentPage Is wizard.mCategory, wizard.mCategory.m_titleLabel.Text.Substring(19), "") & ","
                Next
                Assert.AreEqual("LagTimeForm,CategoryForm Dust duration,CategoryForm Dust level,StratifyFinalPageForm,CategoryForm Dust level,CategoryForm Dust duration," & _
                    "LagTimeForm,StratifierForm,LagTimeForm,CategoryForm Dust duration,CategoryForm Dust level,StratifyFinalPageForm,", walk)
                wizard.m_finishButton.PerformClick()
                ' Finish opens the progress form as another child of main rather than returning
                ' it, so it is found by type.
                Dim progress As StratifyProgressForm = Array.Find(main.MdiChildren, Function(f) TypeOf f Is StratifyProgressForm)
                Assert.AreEqual("Finished!", progress.btnCancel.Text)
                Dim saved As StratifyOptions = StratifyOptions.Load(mStudyConnection)
                ' One joined string reports every mismatch at once: the saved stratifier order,
                ' the category rows written for both stratifiers, the reject count and the
                ' completion flag.
                Assert.AreEqual("Dust duration,Dust level 9 1 True", String.Join(",", saved.TemporalStratifiers.ToArray()) & " " & _
                    Rows("SELECT COUNT(*) FROM TemporalCategory")(0)(0) & " " & saved.Rejects & " " & saved.Completed)
            Finally
                main.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' A global (no agent, so no lag row) alone: Next skips the lag page to the global's category
        ''' page, and Back from there skips it again.
        ''' </summary>
        <Test()> Public Sub WizardWithoutLagPage()
            ' Only the Era global is kept, and the cohort is imported again so that the stratifier
            ' list offers it.
            mStudy.ImportOptions.Globals.Clear()
            mStudy.ImportOptions.Globals.Add("Era")
            Assert.IsTrue(Import())
            Dim main As New MainForm
            Dim wizard As StratifyWizard = ShowWizard(main)
            Try
                ' Item 6 is the Era global. Being no agent, it has no lag row.
                wizard.mStratifier.listStratifiers.SetItemChecked(6, True)
                wizard.m_nextButton.PerformClick()
                ' The category page opens straight after the stratifier page, titled for Era, with
                ' Dates as its threshold unit.
                Assert.AreEqual("Edit Categories for Era Dates", wizard.mCategory.m_titleLabel.Text & " " & wizard.mCategory.cmboThreshUnits.Text)
                wizard.m_backButton.PerformClick()
                Assert.AreEqual("StratifierForm", wizard.CurrentPage.Name)
            Finally
                main.Dispose()
            End Try
        End Sub

        ''' <summary>Stratify with recent options: the saved options applied, then the progress form's run.</summary>
        <Test()> Public Sub StratifyWithRecentOptions()
            SaveDustLevelOptions()
            ' The saved options are applied to the study database before the progress form runs,
            ' as the recent-options path does.
            StratifyWizard.ApplyOptions(mStudy.StratifyOptions, mStudyConnection)
            Dim progress As New StratifyProgressForm(mSystemConnection, mStudyConnection, mStudy)
            progress.Show()
            progress.Stratify()
            Assert.AreEqual("Finished!", progress.btnCancel.Text)
            progress.Dispose()
            ' Two rows match the two labels and values saved by SaveDustLevelOptions.
            Assert.AreEqual(2, Rows("SELECT COUNT(*) FROM TemporalCategory WHERE StratifierID = 2")(0)(0))
            Assert.AreEqual("Failed to reach minimum Dust level", Rows("SELECT RejectReason FROM Person WHERE PersonID = '000000015'")(0)(0))
            ' OWENS's 5478 days are left out.
            Assert.AreEqual(115.471595 - 5478 / 365.25, StratifyOptions.Load(mStudyConnection).Denominator, 0.000001)
        End Sub

        ''' <summary>
        ''' Gender, race, age and period only, against the hand-computed cells: each person's days,
        ''' adding up to the cohort's time at risk, and the denominator and numerator rows.
        ''' </summary>
        <Test()> Public Sub PersonYearsAndDeaths()
            StratifySimple()
            ' The numerator of 6 equals the six rows below, each with N of 1.
            Assert.AreEqual(6, mStudy.StratifyOptions.Numerator)
            ' The ten per-person sums add to 42176 days, and 42176 / 365.25 = 115.471595 years.
            Assert.AreEqual(115.471595, mStudy.StratifyOptions.Denominator, 0.000001)
            Dim found As New List(Of String)
            For Each row As DataRow In Rows("SELECT SUM(PersonDays) FROM HistoryCell GROUP BY PersonID ORDER BY PersonID")
                found.Add(CStr(row(0)))
            Next
            ' The people are in PersonID order. These totals add to 42176 days, the same as the
            ' denominator cells below.
            Assert.AreEqual("2922 5478 4092 3652 3195 4929 4473 5478 2479 5478", String.Join(" ", found))
            found.Clear()
            For Each row As DataRow In Rows("SELECT GenCatID, RaceCatID, AgeCatID, CalPdID, Denom FROM CohortDenominator ORDER BY 1, 2, 3, 4")
                ' ItemArray fills the format's placeholders with nothing between the IDs.
                ' "1112:1826" therefore reads gender 1, race 1, age 1, period 2, with 1826 days,
                ' as long as each ID is one digit.
                found.Add(String.Format("{0}{1}{2}{3}:{4}", row.ItemArray))
            Next
            ' These 28 cells also add to 42176 days, so splitting by cell loses no person-time.
            Assert.AreEqual("1112:1826 1121:365 1123:1826 1131:2191 1132:365 1141:4017 1142:2191 1143:365 1151:731 1152:2845 1153:1733 " & _
                "1231:1826 1242:1826 1253:440 2111:2556 2121:1096 2122:2556 2132:1096 2133:2557 2143:1095 " & _
                "2211:1461 2221:1095 2222:1461 2231:731 2232:1461 2233:1461 2242:638 2243:365", String.Join(" ", found))
            found.Clear()
            For Each row As DataRow In Rows("SELECT GenCatID, RaceCatID, AgeCatID, CalPdID, MinorCauseID, N FROM CohortNumerator ORDER BY 1, 2, 3, 4, 5")
                found.Add(String.Format("{0}{1}{2}{3}{4}:{5}", row.ItemArray))
            Next
            ' The fifth digit is the minor cause, so "11523:1" is one death of minor 3 in cell
            ' 1152.
            Assert.AreEqual("11521:1 11523:1 11534:1 11535:1 12533:1 22422:1", String.Join(" ", found))
        End Sub

        <Test()> Public Sub StratifyOptionsReport()
            SaveDustLevelOptions()
            ' ReportText renders the report as text with tabs between fields, so the "|" in each
            ' expected line becomes a tab.
            Dim text As String = ReportText("StratifyOptions.rpt", mStudy.StratifyOptions.GenerateReportDataSet())
            For Each line As String In New String() {"Selected Stratifiers|Dust level", "Lag Times|Dust|0 Years", "Dust level Categories|> 0 to < 10|1E-05"}
                StringAssert.Contains(line.Replace("|", vbTab), text)
            Next
        End Sub

        <Test()> Public Sub StratifySummaryReport()
            StratifySimple()
            Dim text As String = ReportText("StratifySummary.rpt", mStudy.StratifyOptions.GenerateSummaryDataSet())
            For Each line As String In New String() {"Completed?|Yes", "Rejects|0", "Numerator|6", "Denominator|115.4715947"}
                StringAssert.Contains(line.Replace("|", vbTab), text)
            Next
        End Sub

        ''' <summary>The doses of BAKER and FOSTER (his rejected history left out) as worked out by hand.</summary>
        <Test()> Public Sub PersonalCumulativeDoseReport()
            ' The list is read from the imported histories, with no stratify run first.
            Dim text As String = ReportText("PersonalCumulative.rpt", PersonalCumulativeList.GenerateReportDataSet(mStudyConnection, mStudy.RateSet.Diagnosis))
            For Each line As String In New String() {"3653|000000002|BAKER MARY|1|Dust duration", "3653.5|000000002|BAKER MARY|1|Dust level", _
                    "6574|000000006|FOSTER JAMES|1|Dust duration", "8217.5|000000006|FOSTER JAMES|1|Dust level"}
                StringAssert.Contains(line.Replace("|", vbTab), text)
            Next
        End Sub

        <Test()> Public Sub RejectsReport()
            SaveDustLevelOptions()
            Assert.IsTrue(Stratify())
            Dim text As String = ReportText("StratifyRejects.rpt")
            StringAssert.Contains("000000015" & vbTab & "OWENS RUTH" & vbTab & "2" & vbTab & "2", text)
            ' Splitting on a newline followed by "0000000" and taking one from the pieces counts
            ' the report lines that begin with such an ID. Exactly one is OWENS's.
            Assert.AreEqual(1, text.Split(New String() {vbLf & "0000000"}, StringSplitOptions.None).Length - 1)
        End Sub

        ''' <summary>Cohort export of the lung cancer and IHD rows chosen in the minor cause dialog.</summary>
        <Test()> Public Sub ExportCohort()
            StratifySimple()
            Dim dlg As New MinorSelectionForm(mSystemConnection, mStudy)
            dlg.lstMinors.SetItemChecked(0, True)
            dlg.lstMinors.SetItemChecked(2, True)
            Dim minors As String = dlg.GetMinors()
            dlg.Dispose()
            ' Checked rows 0 and 2 come back as IDs 1 and 3. Those IDs index the arrays below.
            Assert.AreEqual("1,3", minors)
            Dim csv As New StringWriter
            CohortSummaryList.ExportCsv(mStudy, mStudyConnection, minors, csv)
            Dim lines() As String = csv.ToString().TrimEnd().Split(New String() {vbCrLf}, StringSplitOptions.None)
            Assert.AreEqual("Gender,Race,Age,Calendar Period,Minor,Expected,Observed,Person Days,Rate", lines(0))
            ' Both arrays run from 0 to 3, so they have room for minor IDs 1 and 3.
            Dim expected(3) As Double, observed(3) As Integer
            For i As Integer = 1 To lines.Length - 1
                Dim f() As String = lines(i).Split(","c)
                ' Field 4 is the minor, field 5 the expected count, read with Val, and field 6 the
                ' observed count. A plain comma split works because these fields hold no quoted
                ' commas.
                expected(CInt(f(4))) += Val(f(5))
                observed(CInt(f(4))) += CInt(f(6))
            Next
            ' The observed counts follow the numerator rows. Minor 1 has one death (11521); minor
            ' 3 has two (11523 and 12533).
            Assert.AreEqual("56 1 0.100806 2 0.321500", String.Format("{0} {1} {2:0.000000} {3} {4:0.000000}", lines.Length - 1, observed(1), expected(1), observed(3), expected(3)))
            Dim xml As New StringWriter
            CohortSummaryList.ExportXml(mStudy, mStudyConnection, minors, xml)
            Assert.AreEqual(56, xml.ToString().Split(New String() {"<CohortSummary "}, StringSplitOptions.None).Length - 1)
            ' Three cells hold one death each: 11521, 11523 and 12533.
            Assert.AreEqual(3, xml.ToString().Split(New String() {"<Observations>1</Observations>"}, StringSplitOptions.None).Length - 1)
        End Sub

        <Test()> Public Sub ExportPersonalCumulativeDose()
            Dim csv As New StringWriter
            PersonalCumulativeList.ExportCsv(mStudyConnection, csv, mStudy.RateSet.Diagnosis)
            For Each line As String In New String() {"PersonId,Name,Dust duration,Dust level", """000000002"",""BAKER MARY"",3653,3653.5", """000000006"",""FOSTER JAMES"",6574,8217.5"}
                ' Adding the newline makes each expected text match a whole line, not the start of
                ' a longer one. IDs and names are quoted; doses are not.
                StringAssert.Contains(line & vbNewLine, csv.ToString())
            Next
            Dim xml As New StringWriter
            PersonalCumulativeList.ExportXml(mStudyConnection, xml, mStudy.RateSet.Diagnosis)
            ' Joining with the writer's own NewLine requires these elements on consecutive lines,
            ' in this order.
            StringAssert.Contains(String.Join(xml.NewLine, New String() {"<ID>000000006</ID>", "<Name>FOSTER JAMES</Name>", "<Stratifier>", "<Name>Dust duration</Name>", _
                "<Dose>6574</Dose>", "</Stratifier>", "<Stratifier>", "<Name>Dust level</Name>", "<Dose>8217.5</Dose>"}), xml.ToString())
        End Sub

        <Test()> Public Sub ExportRejects()
            SaveDustLevelOptions()
            Assert.IsTrue(Stratify())
            Dim csv As New StringWriter
            StratifyRejectList.ExportCsv(mStudyConnection, csv)
            Dim lines() As String = csv.ToString().TrimEnd().Split(New String() {vbCrLf}, StringSplitOptions.None)
            ' The CSV holds the header and one reject row.
            Assert.AreEqual(2, lines.Length)
            ' OWENS's row carries the same two counts as the rejects report.
            StringAssert.StartsWith("""000000015"",""OWENS RUTH"",2,2,", lines(1))
            Dim xml As New StringWriter
            StratifyRejectList.ExportXml(mStudyConnection, xml)
            Assert.AreEqual(1, xml.ToString().Split(New String() {"<Person "}, StringSplitOptions.None).Length - 1)
            StringAssert.Contains("<ID>000000015</ID>", xml.ToString())
        End Sub

    End Class

End Namespace
