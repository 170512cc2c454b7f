Imports System.IO
Imports NUnit.Framework
Imports Ltas.Objects

Namespace Tests.Jobs

    ''' <summary>
    ''' The Import Data menu's jobs on the test cohort that JobFixture imports (fixed layout, mode B
    ''' options), read back against the hand-computed numbers of the test data notes.
    ''' </summary>
    <TestFixture()> Public Class ImportJobs
        Inherits JobFixture

        ''' <summary>Person, outcome, history and exception rows of the imported cohort.</summary>
        Private Sub AssertImported()
            ' The four counts are joined into one string so a single assertion checks persons,
            ' outcomes, history rows and exceptions together, and a failure shows all four at
            ' once.
            Assert.AreEqual("10 6 12 14", String.Format("{0} {1} {2} {3}", Rows("SELECT COUNT(*) FROM Person")(0)(0), _
                Rows("SELECT COUNT(*) FROM Outcome")(0)(0), Rows("SELECT COUNT(*) FROM History")(0)(0), _
                Rows("SELECT COUNT(*) FROM Exceptions")(0)(0)))
        End Sub

        ''' <summary>
        ''' Import Wizard with the current options: fixed pages forward and back, then the delimited
        ''' files through the delimited pages, and Finish imports them as the progress form does,
        ''' keeping the page's vital status codes where the study's lists were empty.
        ''' </summary>
        <Test()> Public Sub WizardPagesAndFinish()
            ' The main form hosts the wizard as an MDI child and carries the same study object,
            ' which the Completed check after Finish reads back through main.Study.
            Dim main As New MainForm
            main.Study = mStudy
            ' The assertions after Finish read mStudy directly, so they rely on the wizard
            ' changing this same study object rather than a copy.
            Dim wizard As New ImportWizard(mSystemConnection, mStudyConnection, mStudy, False)
            wizard.MdiParent = main
            main.Show()
            wizard.Show()
            Try
                ' The walk takes two passes. The first starts from the wizard's opening page and
                ' lists the fixed layout pages. Its back walk ends on ProjectOptionsForm, so the
                ' second pass begins with FileFormatForm. TimeAtRiskForm follows
                ' PersonRecodingForm in both passes because this rate set is not one of
                ' proportions.
                For Each order As String In New String() { _
                    "ProjectOptionsForm FileFormatForm PersonOptionalsForm PersonRecodingForm TimeAtRiskForm PersonFixedForm OutcomeIcdRevForm OutcomeFixedForm HistoryOptionalsForm HistoryFixedForm ImportFinalPageForm", _
                    "FileFormatForm PersonOptionalsForm PersonRecodingForm TimeAtRiskForm PersonDelimitedForm OutcomeIcdRevForm OutcomeDelimitedForm HistoryOptionalsForm HistoryDelimitedForm ImportFinalPageForm"}
                    ' Each name is the page expected after one Next, in order.
                    Dim pages() As String = order.Split(" "c)
                    For Each page As String In pages
                        ' This is true once, in the second pass, while the wizard still shows the
                        ' file format page. The delimited choice and file paths must be set before
                        ' that Next, because the page after it depends on the format.
                        If wizard.CurrentPage Is wizard.mFileFormat And page = "PersonOptionalsForm" And order.Contains("Delimited") Then
                            wizard.mFileFormat.rbDelimitedASCII.Checked = True
                            wizard.mFileFormat.txtPersonFile.Text = DataPath("CohortDelimited\Person.csv")
                            wizard.mFileFormat.txtOutcomeFile.Text = DataPath("CohortDelimited\Outcome.csv")
                            wizard.mFileFormat.txtHistoryFile.Text = DataPath("CohortDelimited\History.csv")
                        End If
                        wizard.m_nextButton.PerformClick()
                        ' The current page is checked by its Name after every single Next, so a
                        ' skipped or extra page fails at the step where it happens.
                        Assert.AreEqual(page, wizard.CurrentPage.Name)
                    Next
                    ' The wizard stands on the last listed page, so Back starts at index Length -
                    ' 2 and ends on index 0. The first pass has 11 pages, so i runs from 9 to 0,
                    ' ten Backs in all.
                    For i As Integer = pages.Length - 2 To 0 Step -1
                        wizard.m_backButton.PerformClick()
                        Assert.AreEqual(pages(i), wizard.CurrentPage.Name)
                    Next
                Next
                ' From FileFormatForm, nine Nexts reach the final page again with the delimited
                ' choice kept. The names only set the count here; they are not compared.
                For Each page As String In "PersonOptionalsForm PersonRecodingForm TimeAtRiskForm PersonDelimitedForm OutcomeIcdRevForm OutcomeDelimitedForm HistoryOptionalsForm HistoryDelimitedForm ImportFinalPageForm".Split(" "c)
                    wizard.m_nextButton.PerformClick()
                Next
                ' Finish must be visible before it is pressed.
                Assert.IsTrue(wizard.m_finishButton.Visible)
                ' Both vital status lists are emptied so Finish must fill them from the recoding
                ' page's codes, which come back as "A D".
                mStudy.ImportOptions.VitalStatus.Clear()
                mStudy.ImportOptions.VitalStatusMappings.Clear()
                wizard.m_finishButton.PerformClick()
                Assert.IsTrue(main.Study.ImportOptions.Completed)
                Assert.AreEqual("A D", String.Join(" ", mStudy.ImportOptions.VitalStatusMappings.ToArray()))
                ' FileFormat and Delimiter read "Delimited Comma", so the second pass's choice
                ' reached the saved options.
                Assert.AreEqual("Delimited Comma", mStudy.ImportOptions.FileFormat & " " & mStudy.ImportOptions.Delimiter)
                ' The delimited files give the same counts as the fixed cohort the fixture
                ' imported.
                AssertImported()
            Finally
                ' The form is disposed even when an assertion fails, so later tests do not inherit
                ' an open main form.
                main.Dispose()
            End Try
        End Sub

        ''' <summary>Import with the saved options: the files and rate set checked first, then imported again.</summary>
        <Test()> Public Sub ImportWithRecentOptions()
            ' Reloading the study from the databases makes the checks below use the saved options,
            ' not ones left in memory.
            mStudy.Load(mSystemConnection, mStudyConnection.Database, mStudy.DatabaseFile)
            ' Each stored file name goes through FullyQualifyFile before it is checked against its
            ' record type.
            Assert.IsTrue(ImportWizard.ValidImportFile("Person", ImportOptions.FullyQualifyFile(mStudy.ImportOptions.PersonFile)))
            Assert.IsTrue(ImportWizard.ValidImportFile("Outcome", ImportOptions.FullyQualifyFile(mStudy.ImportOptions.OutcomeFile)))
            Assert.IsTrue(ImportWizard.ValidImportFile("History", ImportOptions.FullyQualifyFile(mStudy.ImportOptions.HistoryFile)))
            Assert.IsTrue(ImportWizard.ValidRateFile(mStudy))
            ' Import must report success and rebuild the same rows.
            Assert.IsTrue(Import())
            AssertImported()
        End Sub

        ''' <summary>
        ''' Without persons 11 and 12, person 13 is read when the orphan outcome of person 10 comes
        ''' next: the orphan is rejected and 13's own outcome still matches 13.
        ''' </summary>
        <Test()> Public Sub OutcomeAfterOrphanLine()
            ' A temporary person file holds every line except those of persons 11 and 12, matched
            ' by the nine-digit id at the start of each line.
            Dim persons As String = Path.GetTempFileName()
            File.WriteAllLines(persons, Array.FindAll(File.ReadAllLines(DataPath("Cohort\Person.txt")), _
                Function(line) Not line.StartsWith("000000011") And Not line.StartsWith("000000012")))
            ' The import reads the person file from this option, so the next Import uses the
            ' shortened copy.
            mStudy.ImportOptions.PersonFile = persons
            Try
                Assert.IsTrue(Import())
                Dim rejected As DataRowCollection = Rows("SELECT BadData FROM Exceptions WHERE InFile = 'Outcome' AND Message = 'No matching person'")
                ' BadData holds the orphan's own person id. A count of exactly one shows that the
                ' outcome of person 13 was not rejected as well.
                Assert.AreEqual("000000010", rejected(0)(0))
                Assert.AreEqual(1, rejected.Count)
            Finally
                ' The original file is restored and imported again so later tests see the full
                ' cohort; the result of that Import is not checked. The temporary file is deleted
                ' last.
                mStudy.ImportOptions.PersonFile = DataPath("Cohort\Person.txt")
                Import()
                File.Delete(persons)
            End Try
        End Sub

        ''' <summary>Each rejected, warned, redeemed and excluded record, in the order written.</summary>
        <Test()> Public Sub RejectedAndWarnedRecords()
            ' The expected dates use the current culture's short date pattern, so the strings
            ' match on any machine. "02/30/1941" is raw input text and is not formatted.
            Dim d As Func(Of Integer, Integer, Integer, String) = Function(y, m, day) New Date(y, m, day).ToShortDateString()
            ' Each entry is PersonID, InFile and Action, then Message, Fields, BadData and Line
            ' separated by "|". The fourteen entries match the fourteen exception rows counted
            ' after import.
            Dim expected() As String = { _
                "000000003 History Reject|Invalid value|Dust level|abc|5", _
                "000000004 History Reject|History sequence|BeginDate|" & d(1985, 1, 1) & "|7", _
                "000000004 Person Warn|Risk Begin Age < 1st Rate Age|Birth Date|" & d(1950, 1, 1) & "|4", _
                "000000006 History Reject|DLO < History End Date|End Date|" & d(1998, 12, 31) & "|10", _
                "000000007 Outcome Redeem|Unknown ICD|Disease Code|7999|5", _
                "000000011 Person Reject|Invalid date|Date of Birth|02/30/1941|10", _
                "000000011 Outcome Reject|No matching person|PersonID|000000010|7", _
                "000000012 Person Reject|Invalid value|Gender|U|11", _
                "000000013 Person Reject|Risk Begin > DLO|Risk Begin, DLO|" & d(1989, 1, 1) & ", " & d(1988, 6, 30) & "|12", _
                "000000014 Person Warn|Rates not available|DLO|" & d(1977, 5, 15) & "|13", _
                "000000014 Outcome Exclude|Occurrence Date not in rates|OccurrenceDate|" & d(1977, 5, 15) & "|9", _
                "000000014 Person Reject|Inconsistent underlying count|Underlying Count|0|13", _
                "000000014 Person Reject|Inconsistent terminal count|Terminal Count|0|13", _
                "000000015 Person Redeem|DLO > Study End|DLO|" & d(2001, 6, 30) & "|14"}
            Dim found As New List(Of String)
            ' ORDER BY ExceptionID gives the rows in the order they were written.
            For Each row As DataRow In Rows("SELECT PersonID, InFile, [Action], Message, Fields, BadData, Line FROM Exceptions ORDER BY ExceptionID")
                ' The seven values of ItemArray fill the placeholders in SELECT order.
                found.Add(String.Format("{0} {1} {2}|{3}|{4}|{5}|{6}", row.ItemArray))
            Next
            ' The two arrays are compared element by element, so both order and content must
            ' match.
            Assert.AreEqual(expected, found.ToArray())
            ' The row's three values are cast to strings and joined by spaces.
            Assert.AreEqual("Deceased Male All Other Races", String.Join(" ", Array.ConvertAll(Rows( _
                "SELECT VitalStatus, Gender, Race FROM Exceptions WHERE PersonID = '000000003'")(0).ItemArray, Function(o) CStr(o))))
        End Sub

        <Test()> Public Sub ImportOptionsReport()
            Dim text As String = ReportText("ImportOptions.rpt", mStudy.ImportOptions.GenerateReportDataSet(mStudy))
            ' Tabs stand between neighbouring cells of the report text, so each check ties a label
            ' to its value in the same row.
            StringAssert.Contains("References Rates" & vbTab & "Test rates (made up), per person-year (LTAS_Test)", text)
            StringAssert.Contains("Dust" & vbTab & "Level,Duration", text)
            StringAssert.Contains("Begin Risk Accumulation" & vbTab & vbTab & "From Person Data?" & vbTab & "Yes", text)
            StringAssert.Contains("StudyDescription: " & mStudy.DatabaseName, text)
        End Sub

        <Test()> Public Sub CohortSummaryReport()
            Dim text As String = ReportText("ImportSummaryReport.rpt")
            StringAssert.Contains("Person" & vbTab & "Deceased" & vbTab & "Male" & vbTab & "White" & vbTab & "6" & vbTab & "2" & vbTab & "4", text)
            StringAssert.Contains("History" & vbTab & "Alive" & vbTab & "Unknown" & vbTab & "White" & vbTab & "1" & vbTab & "1" & vbTab & "0", text)
        End Sub

        <Test()> Public Sub ExceptionsSummaryReport()
            Dim text As String = ReportText("ImportExceptionsSummary.rpt")
            ' Spaces become tabs before each search. The counts match the detailed list: Person
            ' Reject 5 covers persons 11, 12 and 13 and the two rows of person 14; Person Warn 2
            ' covers persons 4 and 14; History Reject 3 covers persons 3, 4 and 6.
            For Each line As String In New String() {"History 18 6 12", "Outcome 8 2 6", "Person 14 4 10", _
                    "History Reject 3", "Outcome Exclude 1", "Person Reject 5", "Person Warn 2"}
                StringAssert.Contains(line.Replace(" ", vbTab), text)
            Next
        End Sub

        <Test()> Public Sub ExceptionsByPersonReport()
            Dim text As String = ReportText("ImportExceptionsDetail.rpt")
            StringAssert.Contains("000000014" & vbTab & "Outcome" & vbTab & "Male" & vbTab & "White" & vbTab & "Deceased" & vbTab & "Occurrence Date not in rates", text)
            ' Splitting on a line break followed by "0000000" counts the lines that start with a
            ' person id (every id up to 000000015 has that prefix). The number of pieces minus one
            ' is 14, one line per exception.
            Assert.AreEqual(14, text.Split(New String() {vbLf & "0000000"}, StringSplitOptions.None).Length - 1)
        End Sub

        <Test()> Public Sub ExceptionsByTypeReport()
            Dim text As String = ReportText("ImportExceptionsByType.rpt")
            ' The two Invalid value rejects are the Dust level of person 3 and the Gender of
            ' person 12.
            StringAssert.Contains("Invalid value" & vbTab & "Reject" & vbTab & "2", text)
            StringAssert.Contains("Unknown ICD" & vbTab & "Redeem" & vbTab & "1", text)
        End Sub

        <Test()> Public Sub ExportExceptions()
            Dim csv As New StringWriter, xml As New StringWriter
            ' Both exports write to StringWriters, so their output is checked in memory without
            ' files.
            ImportExceptionList.ExportCsv(mStudyConnection, csv)
            ImportExceptionList.ExportXml(mStudyConnection, xml)
            ' Splitting on CRLF and dropping empty entries discards the trailing newline, leaving
            ' a header line and 14 rows, 15 lines in all.
            Dim lines() As String = csv.ToString().Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.AreEqual("PersonID,InFile,Gender,Race,VitalStatus,Message,Fields,Line,BadData,Action", lines(0))
            ' lines(8) is the eighth data row, the Gender reject of person 12. Text values are
            ' quoted and the Line number is not. The CSV column order differs from the Exceptions
            ' query in the test above.
            Assert.AreEqual("""000000012"",""Person"",""Unknown"",""White"",""Alive"",""Invalid value"",""Gender"",11,""U"",""Reject""", lines(8))
            Assert.AreEqual(15, lines.Length)
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(xml.ToString())
            ' ChildNodes(7) counts from zero, so it is the same eighth record as the CSV check.
            Assert.AreEqual(14, doc.DocumentElement.ChildNodes.Count)
            Assert.AreEqual("Gender", doc.DocumentElement.ChildNodes(7).SelectSingleNode("Fields").InnerText)
        End Sub

        <Test()> Public Sub ExportObservedDeaths()
            Dim csv As New StringWriter, xml As New StringWriter
            ObservedDeathList.ExportCsv(mStudyConnection, mSystemConnection, mStudy, csv)
            ObservedDeathList.ExportXml(mStudyConnection, mSystemConnection, mStudy, xml)
            ' These are the starts of the two calendar periods the deaths fall in, formatted for
            ' the current culture.
            Dim p2 As String = New Date(1990, 1, 1).ToShortDateString(), p3 As String = New Date(1995, 1, 1).ToShortDateString()
            ' The expected text is the whole CSV: a header, then the six deaths in person id
            ' order, with the cause given as its number.
            Assert.AreEqual("PersonId,Name,Cause,Gender,Race,Age,Calendar Period" & Environment.NewLine & _
                "000000001,ADAMS JOHN,1,Male,White,60," & p2 & vbCrLf & _
                "000000003,CLARK ROBERT,3,Male,All Other Races,60," & p3 & vbCrLf & _
                "000000005,EVANS SUSAN,2,Female,All Other Races,55," & p2 & vbCrLf & _
                "000000006,FOSTER JAMES,4,Male,White,60," & p3 & vbCrLf & _
                "000000007,GREEN PAUL,5,Male,White,60," & p3 & vbCrLf & _
                "000000009,JONES DAVID,3,Male,White,60," & p2 & vbCrLf, csv.ToString())
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(xml.ToString())
            Assert.AreEqual(6, doc.DocumentElement.ChildNodes.Count)
            ' XPath counts from 1, so Person[3] is the third death, person 5. Its fields must
            ' match that person's CSV row.
            Assert.AreEqual("EVANS SUSAN 2 Female 55 " & p2, String.Join(" ", New String() {doc.SelectSingleNode("//Person[3]/Name").InnerText, _
                doc.SelectSingleNode("//Person[3]/Cause").InnerText, doc.SelectSingleNode("//Person[3]/Gender").InnerText, _
                doc.SelectSingleNode("//Person[3]/Age").InnerText, doc.SelectSingleNode("//Person[3]/CalendarPeriod").InnerText}))
        End Sub

        ''' <summary>Every imported outcome is a death, so ADAMS's lung cancer is made a diagnosis for this job.</summary>
        <Test()> Public Sub ExportObservedDiagnosis()
            Dim csv As New StringWriter, xml As New StringWriter
            ' Rows also runs the UPDATE. Terminal = 0 makes person 1's outcome a non-terminal one
            ' so the diagnosis export has a row to list.
            Rows("UPDATE Outcome SET Terminal = 0 WHERE PersonID = '000000001'")
            Try
                ObservedDiagnosisList.ExportCsv(mStudyConnection, mSystemConnection, mStudy, csv)
                ObservedDiagnosisList.ExportXml(mStudyConnection, mSystemConnection, mStudy, xml)
            Finally
                ' Terminal is reset before any assertion runs, so a failed export does not leave
                ' the change for later tests.
                Rows("UPDATE Outcome SET Terminal = 1 WHERE PersonID = '000000001'")
            End Try
            ' Only the one non-terminal outcome is listed, with the same columns as the death
            ' export.
            Assert.AreEqual("PersonId,Name,Cause,Gender,Race,Age,Calendar Period" & Environment.NewLine & _
                "000000001,ADAMS JOHN,1,Male,White,60," & New Date(1990, 1, 1).ToShortDateString() & vbCrLf, csv.ToString())
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(xml.ToString())
            ' The root element is named ObservedDeath in the diagnosis export as well.
            Assert.AreEqual("000000001", doc.SelectSingleNode("/ObservedDeath/Person/Id").InnerText)
            Assert.AreEqual(1, doc.DocumentElement.ChildNodes.Count)
        End Sub

    End Class

End Namespace
