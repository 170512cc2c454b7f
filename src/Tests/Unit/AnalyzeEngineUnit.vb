' Builds an AnalyzeEngine from the fixture's study connection and study. It passes freshly
' created, empty gender, race, age, period and cause collections, empty sorted lists of agent
' choices and an empty Hashtable, then checks only that construction succeeds.
Imports LTAS.Objects
Imports NUnit.Framework
Imports LTAS.Analyze
Imports System.Data.SqlClient

Namespace Tests.Unit
<TestFixture()> Public Class AnalyzeEngineUnit
	Inherits UnitTestFixture

	<Test()> Public Sub AnalyzeEngineConstruction()
		Dim genderCol As New GenderCollection
		Dim raceCol As New RaceCollection
		Dim name, batchName As String
		Dim currentVariant As Integer
		Dim analyzeEngine As AnalyzeEngine
		Dim custom As Hashtable
		Dim ageCol As New AgeCollection
		Dim periodCol As New CalendarPeriodCollection
		Dim causeCol As New CauseCollection
		Dim excludedCauseCol As New CauseCollection
		Dim chosenAgentOptions As New SortedList
		Dim chosenAgentToCalculate As New SortedList
		Dim chosenAgentIDAndConc As New SortedList
		Dim chosenAgentStratification As New SortedList

		name = "Test"
		batchName = "Test"
		currentVariant = 1
		custom = New Hashtable
		' Name and batch name are both Test and the variant is 1; the constructor is expected not
		' to throw even with every selection empty.
		analyzeEngine = New AnalyzeEngine(Me.mStudyConnection, Me.mStudy, genderCol, raceCol, _
		ageCol, periodCol, causeCol, excludedCauseCol, chosenAgentOptions, chosenAgentToCalculate, _
		chosenAgentIDAndConc, chosenAgentStratification, name, _
		batchName, currentVariant, custom)
		Assert.IsNotNull(analyzeEngine, "Case 1 - null analyzeEngine returned.")

	End Sub

	<Test()> Public Sub ObservedExpectedDataSet()
	End Sub

	<Test()> Public Sub PersonYearsDataSet()

	End Sub
	<Test()> Public Sub SrrDataSet()
	End Sub

End Class


End Namespace
