Imports System.IO
Imports NUnit.Framework

Namespace Tests.Validation
	''' <summary>
	''' Outcome tests. Only OC50r changes options, by adding an outcome column; the others store the
	''' defaults for their case code unchanged. Each writes Actual\&lt;case&gt;ActualIE.xml,
	''' replaced on every run.
	''' </summary>
	<TestFixture()> Public Class ImportOutcomeValidation
		Inherits BaseTestFixture

		<Test()> Public Sub OF10t()
			LoadDefaultOptions("OF10t")

			' Update runs even with unchanged defaults so the options are stored before
			' LoadTestData.
			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\OF10tActualIE.xml")
			' FileMode.Create truncates an existing file, so only this run's exceptions are
			' compared.
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			' Closing flushes the writer and closes the FileStream; CompareDiffAndScore must read
			' a complete file.
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "OF10t", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub OP10r()
			LoadDefaultOptions("OP10r")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\OP10rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "OP10r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub OC09r()
			LoadDefaultOptions("OC09r")

            mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\OC09rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "OC09r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub OC10d()
			LoadDefaultOptions("OC10d")

            mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\OC10dActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "OC10d", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub OC20r()
			LoadDefaultOptions("OC20r")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\OC20rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "OC20r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub OC22x()
			LoadDefaultOptions("OC22x")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\OC22xActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "OC22x", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub OC23w()
			LoadDefaultOptions("OC23w")

            mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\OC23wActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "OC23w", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub OC30d()
			LoadDefaultOptions("OC30d")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\OC30dActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "OC30d", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub OC40r()
			LoadDefaultOptions("OC40r")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\OC40rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "OC40r", "IE", "Import Exceptions")
        End Sub

		''' <summary>
		''' IcdRevisionFromFile is turned on and an ICDRev column is added together, before the
		''' single Update, so the stored options carry both.
		''' </summary>
		<Test()> Public Sub OC50r()
			LoadDefaultOptions("OC50r")

			' Create ICD revision column
            mStudy.ImportOptions.IcdRevisionFromFile = True
            ' Takes the arguments 32, 2, unlike the 33, 10 used for the history columns in the
            ' other fixture.
            Dim hCol As New Ltas.Import.ImportColumn("ICDRev", "ICDRev", 32, 2)
            hCol.Number = 6 ' This is bad
            ' This column goes to OutcomeColumns, not HistoryColumns, and its number is a fixed
            ' value instead of one derived from the column count.
            mStudy.ImportOptions.OutcomeColumns.Add(hCol)
			' Update must follow the Add so the new outcome column is stored before LoadTestData
			' runs.
			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\OC50rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "OC50r", "IE", "Import Exceptions")
        End Sub

	End Class
End Namespace
