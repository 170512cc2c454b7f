Option Explicit On

Imports System
Imports NUnit.Framework
Imports System.Collections
Imports System.Security.Permissions
Imports System.Data.SqlClient
Imports Ltas.Objects
Imports Ltas.Utility

Namespace Tests.Unit
	''' <summary>
	''' Unit tests for Ltas.Objects.CohortDenominator
	''' </summary>
	<TestFixture()> _
	Public Class CohortDenominatorUnit
		Inherits UnitTestFixture

		<Test()> _
		Public Sub CohortDenominatorConstruction()
			Dim denominator As CohortDenominator
			' Empty stratifier collections and hashtables are valid input, and only Nothing must
			' be rejected. Case 7 passes if construction from these and the current row does not
			' throw.
			Dim temporalStrats As New TemporalStratifierCollection
			Dim temporalStrataHashtable As New Hashtable
			Dim fixedStrats As New FixedStratifierCollection
			Dim fixedStrataHashtable As New Hashtable
			Dim sqlTempStudyCommand As SqlCommand
			sqlTempStudyCommand = mStudyConnection.CreateCommand()
			' Keep this column list matching the one in Load so both tests give CohortDenominator
			' a reader of the same shape.
			sqlTempStudyCommand.CommandText = "SELECT CohortDenomID, GenCatID, RaceCatID, AgeCatID, " & _
				"CalPdID, TemporalGroupID, FixedGroupID, Denom FROM CohortDenominator"
			sqlTempStudyCommand.CommandType = CommandType.Text

			' Data Reader
			Dim sqlTempStudyReader As SqlDataReader = Nothing
			' The Finally closes the reader even when an assertion throws. Without MARS a
			' SqlConnection allows only one open reader, so a reader left open would break later
			' commands on the shared study connection.
			Try
				sqlTempStudyReader = sqlTempStudyCommand.ExecuteReader()
				' This puts the reader on the first row, but the result of Read is not checked, so
				' these tests need at least one CohortDenominator row.
				sqlTempStudyReader.Read()

				' Case 1: Default construction validation
				denominator = New CohortDenominator
				Assert.IsNotNull(denominator, "Case 1 - null cohortDenominator returned.")

				' Case 2: Null sqlTempStudyReader 
				Try
					' Each case passes Nothing for exactly one argument and keeps the others
					' valid, so the ArgumentNullException can only come from that argument. CType
					' on Nothing fixes the parameter type for overload resolution.
					denominator = New CohortDenominator((CType(Nothing, SqlDataReader)), temporalStrats, temporalStrataHashtable, fixedStrats, fixedStrataHashtable)
					Assert.Fail("Case 2 - expected ArgumentNullException")
				Catch e As ArgumentNullException
				End Try

				' Case 3: Null temporalStrats
				Try
					denominator = New CohortDenominator(sqlTempStudyReader, CType(Nothing, TemporalStratifierCollection), temporalStrataHashtable, fixedStrats, fixedStrataHashtable)
					Assert.Fail("Case 3 - expected ArgumentNullException")
				Catch e As ArgumentNullException
				End Try

				' Case 4: Null temporalStrataHash
				Try
					denominator = New CohortDenominator(sqlTempStudyReader, temporalStrats, CType(Nothing, Hashtable), fixedStrats, fixedStrataHashtable)
					Assert.Fail("Case 4 - expected ArgumentNullException")
				Catch e As ArgumentNullException
				End Try

				' Case 5: Null fixedStrats
				Try
					denominator = New CohortDenominator(sqlTempStudyReader, temporalStrats, temporalStrataHashtable, CType(Nothing, FixedStratifierCollection), fixedStrataHashtable)
					Assert.Fail("Case 5 - expected ArgumentNullException")
				Catch e As ArgumentNullException
				End Try

				' Case 6: Null fixedStrataHash
				Try
					denominator = New CohortDenominator(sqlTempStudyReader, temporalStrats, temporalStrataHashtable, fixedStrats, CType(Nothing, HashTable))
					Assert.Fail("Case 6 - expected ArgumentNullException")
				Catch e As ArgumentNullException
				End Try

				' Case 7: Instantiation with data
				denominator = New CohortDenominator(sqlTempStudyReader, temporalStrats, temporalStrataHashtable, fixedStrats, fixedStrataHashtable)
			Finally
				' Reader close
				sqlTempStudyReader.Close()
			End Try
		End Sub

		''' <summary>
		''' The default is 0 and the setter must store each value unchanged. Only 1 to 3 are tried,
		''' so negative or large values are not covered.
		''' </summary>
		<Test()> _
		Public Sub Id()
			Dim denominator As New CohortDenominator

			' Case 1: Default value check
			Assert.AreEqual(0, denominator.Id, "Case 1 - Default value mismatch.")

			' Case 2: Change value to specific valid value and test
			denominator.Id = 1
			Assert.AreEqual(1, denominator.Id, "Case 2 - New value mismatch.")

			' Case 3: Change value to specific valid value and test
			denominator.Id = 2
			Assert.AreEqual(2, denominator.Id, "Case 3 - New value mismatch.")

			' Case 4: Change value to specific valid value and test
			denominator.Id = 3
			Assert.AreEqual(3, denominator.Id, "Case 4 - New value mismatch.")
		End Sub

		<Test()> _
		Public Sub GenderCategory()
			Dim denominator As New CohortDenominator

			' Case 1: Default value check
			Assert.AreEqual(0, denominator.GenderCategory, "Case 1 - Default value mismatch.")

			' Case 2: Change value to specific valid value and test
			denominator.GenderCategory = 1
			Assert.AreEqual(1, denominator.GenderCategory, "Case 2 - New value mismatch.")

			' Case 3: Change value to specific valid value and test
			denominator.GenderCategory = 2
			Assert.AreEqual(2, denominator.GenderCategory, "Case 3 - New value mismatch.")

			' Case 4: Change value to specific valid value and test
			denominator.GenderCategory = 3
			Assert.AreEqual(3, denominator.GenderCategory, "Case 4 - New value mismatch.")
		End Sub

		<Test()> _
		Public Sub RaceCategory()
			Dim denominator As New CohortDenominator

			' Case 1: Default value check
			Assert.AreEqual(0, denominator.RaceCategory, "Case 1 - Default value mismatch.")

			' Case 2: Change value to specific valid value and test
			denominator.RaceCategory = 1
			Assert.AreEqual(1, denominator.RaceCategory, "Case 2 - New value mismatch.")

			' Case 3: Change value to specific valid value and test
			denominator.RaceCategory = 2
			Assert.AreEqual(2, denominator.RaceCategory, "Case 3 - New value mismatch.")

			' Case 4: Change value to specific valid value and test
			denominator.RaceCategory = 3
			Assert.AreEqual(3, denominator.RaceCategory, "Case 4 - New value mismatch.")
		End Sub

		<Test()> _
		Public Sub AgeCategory()
			Dim denominator As New CohortDenominator

			' Case 1: Default value check
			Assert.AreEqual(0, denominator.AgeCategory, "Case 1 - Default value mismatch.")

			' Case 2: Change value to specific valid value and test
			denominator.AgeCategory = 1
			Assert.AreEqual(1, denominator.AgeCategory, "Case 2 - New value mismatch.")

			' Case 3: Change value to specific valid value and test
			denominator.AgeCategory = 2
			Assert.AreEqual(2, denominator.AgeCategory, "Case 3 - New value mismatch.")

			' Case 4: Change value to specific valid value and test
			denominator.AgeCategory = 3
			Assert.AreEqual(3, denominator.AgeCategory, "Case 4 - New value mismatch.")
		End Sub

		<Test()> _
		Public Sub CalendarPeriod()
			Dim denominator As New CohortDenominator

			' Case 1: Default value check
			Assert.AreEqual(0, denominator.CalendarPeriod, "Case 1 - Default value mismatch.")

			' Case 2: Change value to specific valid value and test
			denominator.CalendarPeriod = 1
			Assert.AreEqual(1, denominator.CalendarPeriod, "Case 2 - New value mismatch.")

			' Case 3: Change value to specific valid value and test
			denominator.CalendarPeriod = 2
			Assert.AreEqual(2, denominator.CalendarPeriod, "Case 3 - New value mismatch.")

			' Case 4: Change value to specific valid value and test
			denominator.CalendarPeriod = 3
			Assert.AreEqual(3, denominator.CalendarPeriod, "Case 4 - New value mismatch.")
		End Sub

		''' <summary>
		''' This checks the person-time value the same way as Id: default 0, then each assigned
		''' value read back unchanged.
		''' </summary>
		<Test()> _
		Public Sub PersonDays()
			Dim denominator As New CohortDenominator

			' Case 1: Default value check
			Assert.AreEqual(0, denominator.PersonDays, "Case 1 - Default value mismatch.")

			' Case 2: Change value to specific valid value and test
			denominator.PersonDays = 1
			Assert.AreEqual(1, denominator.PersonDays, "Case 2 - New value mismatch.")

			' Case 3: Change value to specific valid value and test
			denominator.PersonDays = 2
			Assert.AreEqual(2, denominator.PersonDays, "Case 3 - New value mismatch.")

			' Case 4: Change value to specific valid value and test
			denominator.PersonDays = 3
			Assert.AreEqual(3, denominator.PersonDays, "Case 4 - New value mismatch.")
		End Sub

		''' <summary>
		''' The default is Nothing, not an empty list, and Nothing can be assigned back, so callers
		''' must check for Nothing before iterating.
		''' </summary>
		<Test()> _
		Public Sub TemporalCategories()
			Dim denominator As New CohortDenominator

			' Case 1: Default value check
			Assert.IsNull(denominator.TemporalCategories, "Case 1 - Default value mismatch.")

			' Case 2: Change value to specific valid value and test
			denominator.TemporalCategories = New ArrayList
			Assert.IsNotNull(denominator.TemporalCategories, "Case 2 - New value mismatch.")

			' Case 3: Change value to specific valid value and test
			denominator.TemporalCategories = Nothing
			Assert.IsNull(denominator.TemporalCategories, "Case 3 - New value mismatch.")
		End Sub

		''' <summary>
		''' This follows the same rule as TemporalCategories: it starts as Nothing and accepts
		''' Nothing.
		''' </summary>
		<Test()> _
		Public Sub FixedCategories()
			Dim denominator As New CohortDenominator

			' Case 1: Default value check
			Assert.IsNull(denominator.FixedCategories, "Case 1 - Default value mismatch.")

			' Case 2: Change value to specific valid value and test
			denominator.FixedCategories = New ArrayList
			Assert.IsNotNull(denominator.FixedCategories, "Case 2 - New value mismatch.")

			' Case 3: Change value to specific valid value and test
			denominator.FixedCategories = Nothing
			Assert.IsNull(denominator.FixedCategories, "Case 3 - New value mismatch.")
		End Sub

		''' <summary>
		''' Load on an existing instance must enforce the same null checks as the five-argument
		''' constructor, in the same argument order.
		''' </summary>
		<Test()> _
		Public Sub Load()
			Dim denominator As New CohortDenominator
			Dim temporalStrats As New TemporalStratifierCollection
			Dim temporalStrataHashtable As New Hashtable
			Dim fixedStrats As New FixedStratifierCollection
			Dim fixedStrataHashtable As New Hashtable
			Dim sqlTempStudyCommand As SqlCommand
			sqlTempStudyCommand = mStudyConnection.CreateCommand()
			sqlTempStudyCommand.CommandText = "SELECT CohortDenomID, GenCatID, RaceCatID, AgeCatID, " & _
				"CalPdID, TemporalGroupID, FixedGroupID, Denom FROM CohortDenominator"
			sqlTempStudyCommand.CommandType = CommandType.Text

			' Data Reader
			Dim sqlTempStudyReader As SqlDataReader = Nothing
			Try
				sqlTempStudyReader = sqlTempStudyCommand.ExecuteReader()
				' As in the constructor test, the result of Read is not checked, and every case,
				' including the final successful Load, uses this same first row.
				sqlTempStudyReader.Read()

				' Case 1: Null sqlTempStudyReader 
				Try
					denominator.Load(Nothing, temporalStrats, temporalStrataHashtable, fixedStrats, fixedStrataHashtable)
					Assert.Fail("Case 1 - expected ArgumentNullException")
				Catch e As ArgumentNullException
				End Try

				' Case 2: Null temporalStrats
				Try
					denominator.Load(sqlTempStudyReader, CType(Nothing, TemporalStratifierCollection), temporalStrataHashtable, fixedStrats, fixedStrataHashtable)
					Assert.Fail("Case 2 - expected ArgumentNullException")
				Catch e As ArgumentNullException
				End Try

				' Case 3: Null temporalStrataHash
				Try
					denominator.Load(sqlTempStudyReader, temporalStrats, CType(Nothing, Hashtable), fixedStrats, fixedStrataHashtable)
					Assert.Fail("Case 3 - expected ArgumentNullException")
				Catch e As ArgumentNullException
				End Try

				' Case 4: Null fixedStrats
				Try
					denominator.Load(sqlTempStudyReader, temporalStrats, temporalStrataHashtable, CType(Nothing, FixedStratifierCollection), fixedStrataHashtable)
					Assert.Fail("Case 4 - expected ArgumentNullException")
				Catch e As ArgumentNullException
				End Try

				' Case 5: Null fixedStrataHash
				Try
					denominator.Load(sqlTempStudyReader, temporalStrats, temporalStrataHashtable, fixedStrats, CType(Nothing, HashTable))
					Assert.Fail("Case 5 - expected ArgumentNullException")
				Catch e As ArgumentNullException
				End Try

				' Case 6: Instantiation with data
				denominator.Load(sqlTempStudyReader, temporalStrats, temporalStrataHashtable, fixedStrats, fixedStrataHashtable)
			Finally
				' Reader close
				sqlTempStudyReader.Close()
			End Try
		End Sub

		''' <summary>
		''' A default-constructed instance has Nothing for both category lists, so ExportXml must
		''' give non-empty output without loaded data or category lists.
		''' </summary>
		<Test()> _
		Public Sub ExportXml()
			Dim denominator As New CohortDenominator

			Dim html As String = denominator.ExportXml
			Assert.IsNotNull(html, "Case 1 - null result.")
			' Only non-null and non-empty are checked, and the XML content is not inspected.
			Assert.AreNotEqual(0, html.Length, "Case 1 - empty result.")
		End Sub

	End Class
End Namespace
