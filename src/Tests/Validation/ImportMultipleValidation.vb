Imports System.IO
Imports NUnit.Framework

Namespace Tests.Validation
	''' <summary>
	''' Tests in this fixture change at most one import option; the others run on the defaults for
	''' their case code alone, stored unchanged by Update.
	''' </summary>
	<TestFixture()> Public Class ImportMultipleValidation
		Inherits BaseTestFixture

		<Test()> Public Sub M1r()
			LoadDefaultOptions("M1r")

            ' Update runs even with unchanged defaults so the stored options are written before
            ' LoadTestData.
            mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\M1rActualIE.xml")
			' FileMode.Create overwrites the output of any earlier run.
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			' The writer must be closed, which flushes the file, before CompareDiffAndScore reads
			' it.
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "M1r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub M10r()
			LoadDefaultOptions("M10r")

            mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\M10rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "M10r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub M20r()
			LoadDefaultOptions("M20r")

            mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\M20rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "M20r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub M30r()
			LoadDefaultOptions("M30r")
            ' Set after LoadDefaultOptions so the defaults cannot replace it, and before Update so
            ' it is stored before the import.
            mStudy.ImportOptions.EndRiskAtDlo = True

            mStudy.ImportOptions.Update(mStudyConnection)

            ' Load DSG and run through the validation procedure 
            ' By default an IE will be written for all validation errors
            LoadTestData()

            ' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\M30rActualIE.xml")
            Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
            sw.Close()

            ' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "M30r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub M40r()
			LoadDefaultOptions("M40r")

            ' The rate set is given by name and stored by the Update below; no other test in this
            ' fixture changes it.
            mStudy.ImportOptions.RateSet = "LTAS_Us92mr"
			mStudy.ImportOptions.Update(mStudyConnection)

			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\M40rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "M40r", "IE", "Import Exceptions")
        End Sub

		<Test()> Public Sub M50r()
			LoadDefaultOptions("M50r")

			mStudy.ImportOptions.Update(mStudyConnection)

			' Load ALL the test data rows and run through the validation procedure 
			' By default an IE will be written for all validation errors
			LoadTestData()

			' Open text writer and export import exceptions
            Dim fn As String = GetTestPath("Actual\M50rActualIE.xml")
			Dim sw As TextWriter = New StreamWriter(New FileStream(fn, FileMode.Create))
			Ltas.Objects.ImportExceptionList.ExportXml(mStudyConnection, sw)
			sw.Close()

			' Display differences between actual/expected and calculate points
            CompareDiffAndScore(fn, "M50r", "IE", "Import Exceptions")
        End Sub

	End Class
End Namespace
