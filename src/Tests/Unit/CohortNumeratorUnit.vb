' NUnit tests for Ltas.Objects.CohortNumerator, run against the study database connection
' inherited from UnitTestFixture. The simple properties are checked for their default and for
' keeping assigned values. The reader-based constructor and Load are checked in two ways: each
' must reject every null argument, and each must accept a reader positioned on a row of the
' CohortNumerator table. The two stratifier collections and two Hashtables are created empty in
' each test and passed as they are, so loading must succeed with no stratifiers defined. ExportXml
' is only checked for returning a non-empty string.
Option Explicit On

Imports NUnit.Framework

Namespace Tests.Unit
	''' <summary>
	''' Each test opens and closes its own reader on the shared study connection, so no test depends
	''' on another's state.
	''' </summary>
	<TestFixture()> Public Class CohortNumeratorUnit
		Inherits UnitTestFixture

		''' <summary>
		''' Covers both constructors. The parameterless one must succeed on its own. The
		''' five-argument one must throw ArgumentNullException whenever any one argument is Nothing.
		''' </summary>
		<Test()> Public Sub CohortNumeratorConstruction()
			' constructor returns without exception
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator
			Assert.IsNotNull(cohortNumerator, "Case 1 - null cohortNumerator returned.")

			' loading the constructor should throw an exception if the reader is null
			Dim fixedCategories As New Ltas.Objects.FixedStratifierCollection
			Dim fixedTable As New Hashtable
			Dim commonCategories As Ltas.Objects.TemporalStratifierCollection = New Ltas.Objects.TemporalStratifierCollection
			Dim commonTable As New Hashtable

			' load constructor
			Dim command As SqlClient.SqlCommand = mStudyConnection.CreateCommand()
			' The Load test uses the same column list, so the constructor and Load are exercised
			' against identical rows.
			command.CommandText = "SELECT CohortNumID, GenCatID, RaceCatID, AgeCatID, CalPdID, MinorCauseID, TemporalGroupID, FixedGroupID, N FROM CohortNumerator"
			command.CommandType = CommandType.Text

			Dim reader As SqlClient.SqlDataReader = Nothing
      Try
         reader = command.ExecuteReader()
         ' Positions the reader on the first row before any constructor call; every call below
         ' reuses this same reader and row.
         reader.Read()
         cohortNumerator = New Ltas.Objects.CohortNumerator()
         Assert.IsNotNull(cohortNumerator, "Case 1 - null cohortNumerator returned.")
         Try
            ' Each Try passes Nothing for exactly one argument while the others are valid, so the
            ' exception can only come from that argument. Assert.Fail raises an NUnit assertion
            ' exception, which the ArgumentNullException Catch does not trap. A constructor that
            ' returns normally therefore fails the case, and any other exception type also escapes
            ' and fails the test.
            cohortNumerator = New Ltas.Objects.CohortNumerator(Nothing, commonCategories, commonTable, fixedCategories, fixedTable)
            Assert.Fail("Case 2 - expected ArgumentNullException")
         Catch e As ArgumentNullException
            ' pass
         End Try
         Try
            cohortNumerator = New Ltas.Objects.CohortNumerator(reader, Nothing, commonTable, fixedCategories, fixedTable)
            Assert.Fail("Case 3 - expected ArgumentNullException")
         Catch e As ArgumentNullException
            ' pass
         End Try
         Try
            cohortNumerator = New Ltas.Objects.CohortNumerator(reader, commonCategories, Nothing, fixedCategories, fixedTable)
            Assert.Fail("Case 4 - expected ArgumentNullException")
         Catch e As ArgumentNullException
            ' pass
         End Try
         Try
            cohortNumerator = New Ltas.Objects.CohortNumerator(reader, commonCategories, commonTable, Nothing, fixedTable)
            Assert.Fail("Case 5 - expected ArgumentNullException")
         Catch e As ArgumentNullException
            ' pass
         End Try
         Try
            cohortNumerator = New Ltas.Objects.CohortNumerator(reader, commonCategories, commonTable, fixedCategories, Nothing)
            Assert.Fail("Case 6 - expected ArgumentNullException")
         Catch e As ArgumentNullException
            ' pass
         End Try
         ' With all five arguments valid, the constructor must complete without throwing; nothing
         ' about the loaded values is asserted.
         cohortNumerator = New Ltas.Objects.CohortNumerator(reader, commonCategories, commonTable, fixedCategories, fixedTable)
      Finally
         ' A SqlConnection cannot run another command while a reader is open on it, so closing
         ' here in Finally frees the connection for later tests even when an assertion fails.
         reader.Close()
      End Try
		End Sub

		''' <summary>
		''' Each integer property test follows one pattern: a fresh instance must report 0, and then
		''' 1, 2 and 3 must each read back exactly as assigned.
		''' </summary>
		<Test()> Public Sub Id()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()
			Assert.AreEqual(0, cohortNumerator.Id, "Case 1 - Default value mismatch.")
			cohortNumerator.Id = 1
			Assert.AreEqual(1, cohortNumerator.Id, "Case 2 - New value mismatch.")
			cohortNumerator.Id = 2
			Assert.AreEqual(2, cohortNumerator.Id, "Case 3 - New value mismatch.")
			cohortNumerator.Id = 3
			Assert.AreEqual(3, cohortNumerator.Id, "Case 4 - New value mismatch.")
		End Sub

		''' <summary>
		''' Same default-then-round-trip pattern as Id, applied to GenderCategory.
		''' </summary>
		<Test()> Public Sub GenderCategory()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()
			Assert.AreEqual(0, cohortNumerator.GenderCategory, "Case 1 - Default value mismatch.")
			cohortNumerator.GenderCategory = 1
			Assert.AreEqual(1, cohortNumerator.GenderCategory, "Case 2 - New value mismatch.")
			cohortNumerator.GenderCategory = 2
			Assert.AreEqual(2, cohortNumerator.GenderCategory, "Case 3 - New value mismatch.")
			cohortNumerator.GenderCategory = 3
			Assert.AreEqual(3, cohortNumerator.GenderCategory, "Case 4 - New value mismatch.")
		End Sub

		<Test()> Public Sub RaceCategory()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()
			Assert.AreEqual(0, cohortNumerator.RaceCategory, "Case 1 - Default value mismatch.")
			cohortNumerator.RaceCategory = 1
			Assert.AreEqual(1, cohortNumerator.RaceCategory, "Case 2 - New value mismatch.")
			cohortNumerator.RaceCategory = 2
			Assert.AreEqual(2, cohortNumerator.RaceCategory, "Case 3 - New value mismatch.")
			cohortNumerator.RaceCategory = 3
			Assert.AreEqual(3, cohortNumerator.RaceCategory, "Case 4 - New value mismatch.")
		End Sub

	 <Test()> Public Sub AgeCategory()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()
			Assert.AreEqual(0, cohortNumerator.AgeCategory, "Case 1 - Default value mismatch.")
			cohortNumerator.AgeCategory = 1
			Assert.AreEqual(1, cohortNumerator.AgeCategory, "Case 2 - New value mismatch.")
			cohortNumerator.AgeCategory = 2
			Assert.AreEqual(2, cohortNumerator.AgeCategory, "Case 3 - New value mismatch.")
			cohortNumerator.AgeCategory = 3
			Assert.AreEqual(3, cohortNumerator.AgeCategory, "Case 4 - New value mismatch.")
		End Sub

		<Test()> Public Sub CalendarPeriod()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()
			Assert.AreEqual(0, cohortNumerator.CalendarPeriod, "Case 1 - Default value mismatch.")
			cohortNumerator.CalendarPeriod = 1
			Assert.AreEqual(1, cohortNumerator.CalendarPeriod, "Case 2 - New value mismatch.")
			cohortNumerator.CalendarPeriod = 2
			Assert.AreEqual(2, cohortNumerator.CalendarPeriod, "Case 3 - New value mismatch.")
			cohortNumerator.CalendarPeriod = 3
			Assert.AreEqual(3, cohortNumerator.CalendarPeriod, "Case 4 - New value mismatch.")
		End Sub

		<Test()> Public Sub MinorCause()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()
			Assert.AreEqual(0, cohortNumerator.MinorCause, "Case 1 - Default value mismatch.")
			cohortNumerator.MinorCause = 1
			Assert.AreEqual(1, cohortNumerator.MinorCause, "Case 2 - New value mismatch.")
			cohortNumerator.MinorCause = 2
			Assert.AreEqual(2, cohortNumerator.MinorCause, "Case 3 - New value mismatch.")
			cohortNumerator.MinorCause = 3
			Assert.AreEqual(3, cohortNumerator.MinorCause, "Case 4 - New value mismatch.")
		End Sub

	 <Test()> Public Sub Observations()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()
			Assert.AreEqual(0, cohortNumerator.Observations, "Case 1 - Default value mismatch.")
			cohortNumerator.Observations = 1
			Assert.AreEqual(1, cohortNumerator.Observations, "Case 2 - New value mismatch.")
			cohortNumerator.Observations = 2
			Assert.AreEqual(2, cohortNumerator.Observations, "Case 3 - New value mismatch.")
			cohortNumerator.Observations = 3
			Assert.AreEqual(3, cohortNumerator.Observations, "Case 4 - New value mismatch.")
		End Sub

		''' <summary>
		''' Unlike the integer properties, the collection properties default to Nothing rather than
		''' an empty list. Assigning Nothing must clear them again, and any ArrayList, even an empty
		''' one, counts as set.
		''' </summary>
		<Test()> Public Sub TemporalCategories()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()
			Assert.IsNull(cohortNumerator.TemporalCategories, "Case 1 - Default value mismatch.")
			cohortNumerator.TemporalCategories = New ArrayList
			Assert.IsNotNull(cohortNumerator.TemporalCategories, "Case 2 - New value mismatch.")
			cohortNumerator.TemporalCategories = Nothing
			Assert.IsNull(cohortNumerator.TemporalCategories, "Case 3 - New value mismatch.")
		End Sub

		''' <summary>
		''' Same contract as TemporalCategories: Nothing by default and Nothing again after
		''' clearing.
		''' </summary>
		<Test()> Public Sub FixedCategories()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()
			Assert.IsNull(cohortNumerator.FixedCategories, "Case 1 - Default value mismatch.")
			cohortNumerator.FixedCategories = New ArrayList
			Assert.IsNotNull(cohortNumerator.FixedCategories, "Case 2 - New value mismatch.")
			cohortNumerator.FixedCategories = Nothing
			Assert.IsNull(cohortNumerator.FixedCategories, "Case 3 - New value mismatch.")
		End Sub

		''' <summary>
		''' Load mirrors the five-argument constructor, with the same argument order and the same
		''' ArgumentNullException for each Nothing. It ends with a call on a valid reader that must
		''' not throw. It runs on an instance built with the parameterless constructor, so it fills
		''' an existing object rather than creating one.
		''' </summary>
		<Test()> Public Sub Load()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()

			Dim fixedCategories As New Ltas.Objects.FixedStratifierCollection
			Dim fixedTable As New Hashtable
			Dim commonCategories As Ltas.Objects.TemporalStratifierCollection = New Ltas.Objects.TemporalStratifierCollection
			Dim commonTable As New Hashtable

			' load constructor
			Dim command As SqlClient.SqlCommand = mStudyConnection.CreateCommand()
			command.CommandText = "SELECT CohortNumID, GenCatID, RaceCatID, AgeCatID, CalPdID, MinorCauseID, TemporalGroupID, FixedGroupID, N FROM CohortNumerator"
			command.CommandType = CommandType.Text

			Dim reader As SqlClient.SqlDataReader = Nothing
			Try
				reader = command.ExecuteReader()
				reader.Read()
				Try
					' Case numbering starts at 1 here because there is no default-construction
					' case; each case nulls one argument, in constructor order.
					cohortNumerator.Load(Nothing, commonCategories, commonTable, fixedCategories, fixedTable)
					Assert.Fail("Case 1 - expected ArgumentNullException")
				Catch e As ArgumentNullException
					' pass
				End Try
				Try
					cohortNumerator.Load(reader, Nothing, commonTable, fixedCategories, fixedTable)
					Assert.Fail("Case 2 - expected ArgumentNullException")
				Catch e As ArgumentNullException
					' pass
				End Try
				Try
					cohortNumerator.Load(reader, commonCategories, Nothing, fixedCategories, fixedTable)
					Assert.Fail("Case 3 - expected ArgumentNullException")
				Catch e As ArgumentNullException
					' pass
				End Try
				Try
					cohortNumerator.Load(reader, commonCategories, commonTable, Nothing, fixedTable)
					Assert.Fail("Case 4 - expected ArgumentNullException")
				Catch e As ArgumentNullException
					' pass
				End Try
				Try
					cohortNumerator.Load(reader, commonCategories, commonTable, fixedCategories, Nothing)
					Assert.Fail("Case 5 - expected ArgumentNullException")
				Catch e As ArgumentNullException
					' pass
				End Try
				' This is the successful load, on the reader positioned by the Read call above.
				cohortNumerator.Load(reader, commonCategories, commonTable, fixedCategories, fixedTable)
			Finally
				reader.Close()
			End Try
		End Sub

		''' <summary>
		''' A default-constructed numerator, with both category properties still Nothing, must still
		''' export a non-empty XML string; the content itself is not checked.
		''' </summary>
		<Test()> Public Sub ExportXml()
			Dim cohortNumerator As Ltas.Objects.CohortNumerator = New Ltas.Objects.CohortNumerator()
			Dim result As String = cohortNumerator.ExportXml()
			Assert.IsNotNull(result, "Case 1 - null result.")
			Assert.AreNotEqual(0, result.Length, "Case 1 - empty result.")
		End Sub

	End Class
End Namespace
