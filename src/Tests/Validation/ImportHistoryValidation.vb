Imports System.IO
Imports NUnit.Framework

Namespace Tests.Validation
	''' <summary>
	''' Every test here follows the same steps: load the defaults for its case code, change options,
	''' store them with Update, import the records, export the import exceptions and score them. The
	''' case code passed to LoadDefaultOptions, used in the Actual file name and passed to
	''' CompareDiffAndScore must be the same string, or the test scores against another case.
	''' </summary>
	<TestFixture()> Public Class ImportHistoryValidation
		Inherits BaseTestFixture

        <Test()> Public Sub EF10t()
            LoadDefaultOptions("EF10t")

            ' No option is changed after the defaults are loaded, but Update still runs before
            ' LoadTestData, keeping the same store-then-import order as the tests that add
            ' columns.
            mStudy.ImportOptions.Update(mStudyConnection)

            ' Load ALL the test data rows and run through the validation procedure 
            ' By default an IE will be written for all validation errors
            LoadTestData()

            ' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EF10tActualIE.xml")
            ' FileMode.Create truncates an existing file, so output left by an earlier run never
            ' reaches the comparison.
            Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
            ' Closing the writer flushes it and closes the FileStream under it; the file must be
            ' complete before CompareDiffAndScore reads it.
            sw.Close()

            ' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EF10t", "IE", "Import Exceptions")
        End Sub

		''' <summary>
		''' Adds one stratified history column of type CAT on top of the defaults for this case.
		''' </summary>
		<Test()> Public Sub EP10r()
			LoadDefaultOptions("EP10r")

			' Create categorical and add study object
            Dim hCol As New Ltas.Import.ImportColumn("Categorical", "Categorical", 33, 10) ' Categorical
            hCol.Stratify = True
            hCol.Type = "CAT"
            ' The number is taken before Add, one past the history columns already present: with 2
            ' columns loaded by the defaults the new one gets 3. Adding first would make Count
            ' include the column itself.
            hCol.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
            mStudy.ImportOptions.HistoryColumns.Add(hCol)
            ' The column must already be in HistoryColumns when Update runs so it is stored with
            ' the other options.
            mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EP10rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EP10r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub EP20w()
			LoadDefaultOptions("EP20w")

			' Create agent list and add study object
			Dim a As Objects.Agent '  Exposure
			' The agent is named "Exposure" with Id 1, and the history column added below has the
			' same name; all three stratify flags are set.
			a = New Objects.Agent
			a.Name = "Exposure"
			a.Description = "Exposure"
			a.Id = 1
			a.StratifyLevel = True
            a.StratifyTsfe = True
            a.StratifyTsle = True
            mStudy.ImportOptions.Agents.Add(a)
            ' Same 33, 10 arguments as the categorical column in EP10r, but no Type is set on this
            ' one.
            Dim hCol As New Ltas.Import.ImportColumn("Exposure", "Exposure", 33, 10)
            hCol.Stratify = True
            ' Derived from the count before Add, as in EP10r.
            hCol.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
            mStudy.ImportOptions.HistoryColumns.Add(hCol)
            mStudy.ImportOptions.Update(mStudyConnection)

            ' Load DSG and run through the validation procedure 
            ' By default an IE will be written for all validation errors
            LoadTestData()

            ' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EP20wActualIE.xml")
            Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
            sw.Close()

            ' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EP20w", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub EP30r()
			LoadDefaultOptions("EP30r")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EP30rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EP30r", "IE", "Import Exceptions")
        End Sub

		''' <summary>
		''' StudyBeginDate is assigned after LoadDefaultOptions, so 1 January 1940 replaces any
		''' begin date the defaults set; the agent and column are then set up as in EP20w.
		''' </summary>
		<Test()> Public Sub EP40r()
			LoadDefaultOptions("EP40r")

			' Create agent list and add study object
			mStudy.ImportOptions.StudyBeginDate = New DateTime(1940, 1, 1)
			Dim a As Objects.Agent '  Exposure
            a = New Objects.Agent
            a.Name = "Exposure"
            a.Description = "Exposure"
            a.Id = 1
            a.StratifyLevel = True
            a.StratifyTsfe = True
            a.StratifyTsle = True
            mStudy.ImportOptions.Agents.Add(a)
            Dim hCol As New Ltas.Import.ImportColumn("Exposure", "Exposure", 33, 10)
            hCol.Stratify = True
            hCol.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
            mStudy.ImportOptions.HistoryColumns.Add(hCol)
            ' The date, the agent and the column are all stored by this single Update, before the
            ' import.
            mStudy.ImportOptions.Update(mStudyConnection)

            ' Load ALL the test data rows and run through the validation procedure 
            ' By default an IE will be written for all validation errors
            LoadTestData()

            ' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EP40rActualIE.xml")
            Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
            Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
            sw.Close()

            ' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EP40r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub ER10r()
			LoadDefaultOptions("ER10r")

            mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\ER10rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "ER10r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub EC10r()
			LoadDefaultOptions("EC10r")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EC10rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EC10r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub EC20r()
			LoadDefaultOptions("EC20r")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EC20rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EC20r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub EC30x()
			LoadDefaultOptions("EC30x")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EC30xActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EC30x", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub EC50d()
			LoadDefaultOptions("EC50d")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EC50dActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EC50d", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub EC60r()
			LoadDefaultOptions("EC60r")

			' Create agent list and add study object
			Dim a As Objects.Agent '  Exposure
            a = New Objects.Agent
            a.Name = "Exposure"
            a.Description = "Exposure"
            a.Id = 1
            a.StratifyLevel = True
            a.StratifyTsfe = True
            a.StratifyTsle = True
            mStudy.ImportOptions.Agents.Add(a)
            ' Same agent and column setup as EP20w and EP40r, so the three tests differ only in
            ' their case code and test data.
            Dim hCol As New Ltas.Import.ImportColumn("Exposure", "Exposure", 33, 10)
            hCol.Stratify = True
            hCol.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
            mStudy.ImportOptions.HistoryColumns.Add(hCol)
            mStudy.ImportOptions.Update(mStudyConnection)

            ' Load DSG and run through the validation procedure 
            ' By default an IE will be written for all validation errors
            LoadTestData()

            ' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EC60rActualIE.xml")
            Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
            sw.Close()

            ' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EC60r", "IE", "Import Exceptions")
        End Sub

		''' <summary>
		''' Same categorical history column as EP10r, numbered from the column count before it is
		''' added.
		''' </summary>
		<Test()> Public Sub EC70r()
			LoadDefaultOptions("EC70r")

			' Create categorical and add study object
			Dim hCol As New Ltas.Import.ImportColumn("Categorical", "Categorical", 33, 10) ' Categorical
			hCol.Stratify = True
			hCol.Type = "CAT"
			hCol.Number = mStudy.ImportOptions.HistoryColumns.Count + 1

			' Add comes after Number is set, so the count used above excludes this column.
			mStudy.ImportOptions.HistoryColumns.Add(hCol)
			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\EC70rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "EC70r", "IE", "Import Exceptions")
        End Sub

	End Class
End Namespace
