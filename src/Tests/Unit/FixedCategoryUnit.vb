' NUnit tests for Ltas.Objects.FixedCategoryCollection and Ltas.Objects.FixedCategory against the
' study database from UnitTestFixture. The collection is loaded from a connection and searched by
' description. Single categories are built from a reader over the FixedCategory table and checked
' for keeping their property values. They are written back through a command from
' PrepareInsertCommand, which Insert then executes. The insert test adds a row with CategoryID 99
' and deletes it again, leaving the table as it found it unless the delete itself fails.
Option Explicit On

Imports NUnit.Framework

Namespace Tests.Unit
	<TestFixture()> Public Class FixedCategoryCollectionUnit
		Inherits UnitTestFixture

		<Test()> Public Sub FixedCategoryCollectionConstruction()
			' constructor returns without exception
			Dim collection As New Ltas.Objects.FixedCategoryCollection
			Assert.IsNotNull(collection, "Case 1 - null collection returned.")
		End Sub

		<Test()> Public Sub Load()
			' load should throw exception if given null parameters
			Dim collection As New Ltas.Objects.FixedCategoryCollection
			Try
				collection.Load(Nothing)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException
				' pass
			End Try
			collection.Load(mStudyConnection)
			' A non-zero count requires the study database to contain at least one fixed category.
			Assert.AreNotEqual(0, collection.Count, "Case 2 - data did not load into collection")
		End Sub

		<Test()> Public Sub Lookup()
			Dim collection As New Ltas.Objects.FixedCategoryCollection
			collection.Load(mStudyConnection)

			' Lookup searches by description text, and the test data must map "West" to Id 1.
			Dim fixedCategory As Ltas.Objects.FixedCategory = collection.Lookup("West")
			Assert.AreEqual(1, fixedCategory.Id, "Case 1 - Lookup result mismatch")
		End Sub
	End Class

	<TestFixture()> Public Class FixedCategoryUnit
		Inherits UnitTestFixture

		<Test()> Public Sub FixedCategoryConstruction()
			' constructor returns without exception
			Dim fixedCategory As New Ltas.Objects.FixedCategory()
			Assert.IsNotNull(fixedCategory, "Case 1 - null fixedCategory returned.")

			' loading the constructor should throw an exception if the reader is null
			Try
				fixedCategory = New Ltas.Objects.FixedCategory(Nothing)
				Assert.Fail("Case 2 - expected ArgumentNullException")
			Catch e As ArgumentNullException
				' pass
			End Try

			' load constructor
			Dim command As SqlClient.SqlCommand = mStudyConnection.CreateCommand()
			command.CommandText = "SELECT StratifierID, CategoryID, CategoryValue FROM FixedCategory"
			command.CommandType = CommandType.Text

			Dim reader As SqlClient.SqlDataReader = command.ExecuteReader()
			Try
				' If the table is empty, Read returns False and the default instance stays in
				' place with Id 0, so Case 3 fails. The first row must therefore load a non-zero
				' Id.
				If (reader.Read()) Then
					fixedCategory = New Ltas.Objects.FixedCategory(reader)
				End If
			Finally
				reader.Close()
			End Try

			Assert.AreNotEqual(0, fixedCategory.Id, "Case 3 - data did not load into fixedCategory")
		End Sub

		<Test()> Public Sub Id()
			Dim cat As New Ltas.Objects.FixedCategory()
			Assert.AreEqual(0, cat.Id, "Case 1 - Default value mismatch.")
			cat.Id = 1
			Assert.AreEqual(1, cat.Id, "Case 2 - New value mismatch.")
			cat.Id = 2
			Assert.AreEqual(2, cat.Id, "Case 3 - New value mismatch.")
			cat.Id = 3
			Assert.AreEqual(3, cat.Id, "Case 4 - New value mismatch.")
		End Sub

		<Test()> Public Sub StratifierId()
			Dim cat As New Ltas.Objects.FixedCategory()
			Assert.AreEqual(0, cat.StratifierId, "Case 1 - Default value mismatch.")
			cat.StratifierId = 1
			Assert.AreEqual(1, cat.StratifierId, "Case 2 - New value mismatch.")
			cat.StratifierId = 2
			Assert.AreEqual(2, cat.StratifierId, "Case 3 - New value mismatch.")
			cat.StratifierId = 3
			Assert.AreEqual(3, cat.StratifierId, "Case 4 - New value mismatch.")
		End Sub

		<Test()> Public Sub Category()
			Dim cat As New Ltas.Objects.FixedCategory()
			' Description defaults to String.Empty rather than Nothing, yet it accepts Nothing and
			' returns it as given.
			Assert.AreEqual(String.Empty, cat.Description, "Case 1 - Default value mismatch.")
			cat.Description = "Test Description"
			Assert.AreEqual("Test Description", cat.Description, "Case 2 - New value mismatch.")
			cat.Description = Nothing
			Assert.AreEqual(Nothing, cat.Description, "Case 3 - New value mismatch.")
			cat.Description = String.Empty
			Assert.AreEqual(String.Empty, cat.Description, "Case 4 - New value mismatch.")
		End Sub

		<Test()> Public Sub Load()
			Dim cat As New Ltas.Objects.FixedCategory

			Try
				cat.Load(Nothing)
				Assert.Fail("Case 1 - expected ArgumentNullException")
			Catch e As ArgumentNullException

			End Try


			' load constructor
			Dim command As SqlClient.SqlCommand = mStudyConnection.CreateCommand()
			command.CommandText = "SELECT StratifierID, CategoryID, CategoryValue FROM FixedCategory"
			command.CommandType = CommandType.Text

			Dim reader As SqlClient.SqlDataReader = command.ExecuteReader()
			Try
				If (reader.Read()) Then
					' Load is called on an existing default instance, so the non-zero Id checked
					' afterwards must come from the row.
					cat.Load(reader)
				End If
			Finally
				reader.Close()
			End Try

			Assert.AreNotEqual(0, cat.Id, "Case 2 - data did not load into fixedCategory")
		End Sub

		<Test()> Public Sub PrepareInsertCommand()
			Dim cat As New Ltas.Objects.FixedCategory

			Try
				cat.PrepareInsertCommand(Nothing)
				Assert.Fail("Case 1 - ArgumentNullException expected.")
			Catch ex As ArgumentNullException
			End Try

			' Only checks that a command object is produced for a valid connection; the command is
			' not executed here.
			Dim command As SqlClient.SqlCommand = cat.PrepareInsertCommand(mStudyConnection)
			Assert.IsNotNull(command, "Case 2 - command null.")

		End Sub

		<Test()> Public Sub ToStringMethod()
			Dim cat As New Ltas.Objects.FixedCategory
			' ToString returns Description unchanged: String.Empty by default, and Nothing after
			' Description is cleared.
			Assert.AreEqual(String.Empty, cat.ToString, "Case 1 - Default value mismatch.")
			cat.Description = "Test Category"
			Assert.AreEqual("Test Category", cat.ToString, "Case 2 - New value mismatch.")
			cat.Description = Nothing
			Assert.AreEqual(Nothing, cat.ToString, "Case 3 - New value mismatch.")
			cat.Description = String.Empty
			Assert.AreEqual(String.Empty, cat.ToString, "Case 4 - New value mismatch.")

		End Sub


		<Test()> Public Sub Insert()
			Dim cat As New Ltas.Objects.FixedCategory
			' Id 99 lets the inserted row be found and deleted by CategoryID below, and
			' StratifierId 1 must match the delete's WHERE clause.
			cat.Id = 99
			cat.StratifierId = 1
			cat.Description = "Test"

			Try
				cat.Insert(Nothing)
				Assert.Fail("Case 1 - ArgumentNullException expected.")
			Catch ex As ArgumentNullException
			End Try

			' Insert takes a command from PrepareInsertCommand, so the two are called in that
			' order; the same command is then reused for the read-back query.
			Dim command As SqlClient.SqlCommand = cat.PrepareInsertCommand(mStudyConnection)
			cat.Insert(command)

			command.CommandText = "SELECT StratifierID, CategoryID, CategoryValue FROM FixedCategory Where CategoryID = 99"
			Dim reader As SqlClient.SqlDataReader = command.ExecuteReader()
			Try
				reader.Read()
				cat = New Ltas.Objects.FixedCategory(reader)
			Finally
				reader.Close()

				' remove FixedCategory we inserted
				command = New SqlClient.SqlCommand("Delete from FixedCategory where StratifierId = 1 And CategoryId = 99", mStudyConnection)
				command.ExecuteNonQuery()
			End Try

			Assert.AreEqual(99, cat.Id, "Case 2 - Id not saved")
			Assert.AreEqual("Test", cat.Description, "Case 2 - Category not saved")
		End Sub

	End Class
End Namespace
