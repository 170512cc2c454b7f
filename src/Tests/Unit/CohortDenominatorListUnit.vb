' Exercises CohortDenominatorList against the study connection inherited from UnitTestFixture:
' construction, Load, and the shared XML and CSV exports. Each null-argument case passes only when
' the call throws ArgumentNullException, which the empty Catch absorbs. If nothing is thrown,
' Assert.Fail raises a different exception type that escapes the Catch and fails the test. The
' success cases check only for non-empty output, so they need the study database to hold
' denominator data.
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
	''' Unit tests for Ltas.Objects.CohortDenominatorList
	''' </summary>
	<TestFixture()> _
	Public Class CohortDenominatorListUnit
		Inherits UnitTestFixture

		<Test()> _
		Public Sub CohortDenominatorListConstruction()
			' Default construction validation
			Dim collection As New CohortDenominatorList()
			Assert.IsNotNull(collection, "Case 1 - null collection returned.")
		End Sub

		<Test()> _
		Public Sub Load()
			Dim denominators As New CohortDenominatorList

			' Case 1: Null connection
			Try
				denominators.Load(Nothing)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 2: Successful load
			denominators.Load(mStudyConnection)
			' A Count of zero after Load fails this case, so the connected study must supply at
			' least one denominator row for the test to pass.
			Assert.AreNotEqual(0, denominators.Count, "Case 2 - data did not load into collection")
		End Sub

		<Test()> _
		Public Sub ExportXml()
			Dim list As New CohortDenominatorList
			list.Load(mStudyConnection)
			Dim writer As New StringWriter

			' Case 1: Null connection
			Try
				' ExportXml and ExportCsv are called on the class rather than on the loaded list,
				' so their output comes from the connection passed in.
				CohortDenominatorList.ExportXml(Nothing, writer)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 2: Null writer
			Try
				CohortDenominatorList.ExportXml(mStudyConnection, Nothing)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 3: Valid strat data
			CohortDenominatorList.ExportXml(mStudyConnection, writer)
			Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")
		End Sub

		<Test()> _
		Public Sub ExportCsv()
			Dim list As New CohortDenominatorList
			list.Load(mStudyConnection)
			Dim writer As New StringWriter

			' Case 1: Null study connection
			Try
				CohortDenominatorList.ExportCsv(Nothing, writer)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 2: Null writer
			Try
				CohortDenominatorList.ExportCsv(mStudyConnection, Nothing)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException
			End Try

			' Case 3: Valid strat data
			CohortDenominatorList.ExportCsv(mStudyConnection, writer)
			Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")
		End Sub
	End Class
End Namespace
