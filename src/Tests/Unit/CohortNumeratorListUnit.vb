' Exercises CohortNumeratorList the same way: construction, Load from the inherited study
' connection, and the shared XML and CSV exports. ExportCsv takes four arguments: the study
' connection, mSystemConnection, mStudy and a writer. Each one is set to Nothing in turn while the
' others stay valid, so a throw can be traced to the single null argument. Null cases pass only on
' ArgumentNullException, which the empty Catch absorbs. Otherwise Assert.Fail raises an exception
' that fails the test.
Option Explicit On

Imports System
Imports System.IO
Imports NUnit.Framework
Imports System.Security.Permissions
Imports System.Data.SqlClient
Imports Ltas.Objects
Imports Ltas.Utility

Namespace Tests.Unit
	''' <summary>
	''' Unit tests for Ltas.Objects.CohortNumeratorList
	''' </summary>
	<TestFixture()> _
	Public Class CohortNumeratorListUnit
		Inherits UnitTestFixture

		<Test()> _
		Public Sub CohortNumeratorListConstruction()
			' Default construction validation
			Dim collection As New CohortNumeratorList()
			Assert.IsNotNull(collection, "Case 1 - null collection returned.")
		End Sub

		<Test()> _
		Public Sub Load()
			Dim numerators As New CohortNumeratorList

			' Case 1: Null connection
			Try
				numerators.Load(Nothing)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 2: Successful load
			numerators.Load(mStudyConnection)
			' Passing requires at least one numerator row reachable through mStudyConnection,
			' because a Count of zero fails here.
			Assert.AreNotEqual(0, numerators.Count, "Case 2 - data did not load into collection")
		End Sub

		<Test()> _
		Public Sub ExportXml()
			Dim list As New CohortNumeratorList
			list.Load(mStudyConnection)
			Dim writer As New StringWriter

			' Case 1: Null connection
			Try
				CohortNumeratorList.ExportXml(Nothing, writer)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 2: Null writer
			Try
				CohortNumeratorList.ExportXml(mStudyConnection, Nothing)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 3: Valid strat data
			CohortNumeratorList.ExportXml(mStudyConnection, writer)
			Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")
		End Sub

		<Test()> _
		Public Sub ExportCsv()
			Dim list As New CohortNumeratorList
			list.Load(mStudyConnection)
			Dim writer As New StringWriter

			' Case 1: Null study connection
			Try
				' Unlike the denominator CSV export, which takes only a connection and a writer,
				' this one also needs the system connection and the study object, both inherited
				' from the fixture base.
				CohortNumeratorList.ExportCsv(Nothing, mSystemConnection, mStudy, writer)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 2: Null system connection
			Try
				CohortNumeratorList.ExportCsv(mStudyConnection, Nothing, mStudy, writer)
				Assert.Fail("Case 2 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 3: Null study object
			Try
				CohortNumeratorList.ExportCsv(mStudyConnection, mSystemConnection, Nothing, writer)
				Assert.Fail("Case 3 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 4: Null writer
			Try
				CohortNumeratorList.ExportCsv(mStudyConnection, mSystemConnection, mStudy, Nothing)
				Assert.Fail("Case 4 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 5: Valid parameters
			CohortNumeratorList.ExportCsv(mStudyConnection, mSystemConnection, mStudy, writer)
			' Only a non-empty writer is required, and the format of its content is not checked.
			Assert.AreNotEqual(0, writer.ToString.Length, "Case 5 - writer empty")
		End Sub
	End Class
End Namespace
