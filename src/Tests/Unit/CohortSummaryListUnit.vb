' NUnit tests for the shared ExportXml and ExportCsv methods of Ltas.Objects.CohortSummaryList,
' which take a study, a connection, a string of layer IDs and a TextWriter. Each export test nulls
' one of the four arguments in turn, expecting ArgumentNullException. It then runs a full export
' into a StringWriter and requires some output.
Option Explicit On

Imports NUnit.Framework
Imports System.IO

Namespace Tests.Unit
	<TestFixture()> Public Class CohortSummaryListUnit
		Inherits UnitTestFixture

		<Test()> Public Sub CohortSummaryListConstruction()
			' constructor returns without exception
			Dim csl As Ltas.Objects.CohortSummaryList = New Ltas.Objects.CohortSummaryList
			Assert.IsNotNull(csl, "Case 1 - null collection returned.")
		End Sub

		<Test()> Public Sub ExportXml()
			Dim writer As New StringWriter()
      ' Layer IDs are passed as one comma-separated string rather than as a collection.
      Dim layerIds As String = "1,2,3"

			Try
				' The empty Catch blocks accept the expected exception. Assert.Fail raises a
				' different exception type, so a call that returns normally still fails the case.
				Ltas.Objects.CohortSummaryList.ExportXml(Nothing, mStudyConnection, layerIds, writer)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException

			End Try

			Try
				Ltas.Objects.CohortSummaryList.ExportXml(mStudy, Nothing, layerIds, writer)
				Assert.Fail("Case 2 - expected ArgumentNullException")
			Catch e As ArgumentNullException

			End Try

			Try
				Ltas.Objects.CohortSummaryList.ExportXml(mStudy, mStudyConnection, Nothing, writer)
				Assert.Fail("Case 3 - expected ArgumentNullException")
			Catch e As ArgumentNullException

			End Try

			Try
				Ltas.Objects.CohortSummaryList.ExportXml(mStudy, mStudyConnection, layerIds, Nothing)
				Assert.Fail("Case 4 - expected ArgumentNullException")
			Catch e As ArgumentNullException

			End Try

			' With every argument supplied, the export must write at least one character to the
			' writer; its format and content are not checked.
			Ltas.Objects.CohortSummaryList.ExportXml(mStudy, mStudyConnection, layerIds, writer)
			Assert.AreNotEqual(0, writer.ToString().Length, "Case 5 - writer empty")

		End Sub

		''' <summary>
		''' Same argument order and null cases as ExportXml, applied to the CSV export.
		''' </summary>
		<Test()> Public Sub ExportCsv()
			Dim writer As New StringWriter()
			Dim layerIds As String = "1,2,3"

			Try
				Ltas.Objects.CohortSummaryList.ExportCsv(Nothing, mStudyConnection, layerIds, writer)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException

			End Try

			Try
				Ltas.Objects.CohortSummaryList.ExportCsv(mStudy, Nothing, layerIds, writer)
				Assert.Fail("Case 2 - expected ArgumentNullException")
			Catch e As ArgumentNullException

			End Try

			Try
				Ltas.Objects.CohortSummaryList.ExportCsv(mStudy, mStudyConnection, Nothing, writer)
				Assert.Fail("Case 3 - expected ArgumentNullException")
			Catch e As ArgumentNullException

			End Try

			Try
				Ltas.Objects.CohortSummaryList.ExportCsv(mStudy, mStudyConnection, layerIds, Nothing)
				Assert.Fail("Case 4 - expected ArgumentNullException")
			Catch e As ArgumentNullException

			End Try

			Ltas.Objects.CohortSummaryList.ExportCsv(mStudy, mStudyConnection, layerIds, writer)
			Assert.AreNotEqual(0, writer.ToString().Length, "Case 5 - writer empty")

		End Sub

	End Class
End Namespace
