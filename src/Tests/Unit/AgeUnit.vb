' Exercises the Age object against the AgeCategory table in the rate-set database, whose name
' comes from the inherited mStudy. Property tests only round-trip values through a fresh Age. The
' tests that touch the database each open their own connection with
' DatabaseEngine.OpenRateSetConnection and close it themselves. Each method taking a reader,
' connection or command is first called with Nothing and must throw ArgumentNullException, and the
' Insert test writes a row with Id 99 that it later deletes with plain SQL.
Imports LTAS.Objects
Imports NUnit.Framework
Imports System.Data
Imports System.Data.SqlClient
Imports LTAS.Database

Namespace Tests.Unit
<TestFixture()> Public Class AgeUnit
	Inherits UnitTestFixture


	<Test()> Public Sub AgeConstruction()
		Dim age As New Age

		Assert.IsNotNull(age, "Case 1 - null age returned.")

		Try
			' Casting Nothing to SqlDataReader ties the call to the reader overload of the
			' constructor, so the null check being tested is the one for readers.
			age = New Age(DirectCast(Nothing, SqlDataReader))
			Assert.Fail("Case 2 - expected ArgumentNullException")
		Catch ex As ArgumentNullException
			' ok
		End Try
		Dim connection As SqlConnection = Database.DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
		Dim cmd As SqlCommand = connection.CreateCommand
		' Selects the three columns fed to the Age reader constructor; ORDER BY EntryPointYears
		' makes the first row read the one with the smallest entry point.
		cmd.CommandText = "SELECT AgeCatID, Description, EntryPointYears FROM AgeCategory ORDER BY EntryPointYears"
		cmd.CommandType = CommandType.Text
		Dim reader As SqlDataReader = cmd.ExecuteReader
		Try
			If reader.Read() Then
				age = New Age(reader)

			End If

		Finally
			reader.Close()
			connection.Close()
		End Try
		' If AgeCategory is empty, Read returns False, age keeps the default Id of 0 from the
		' instance built in Case 1, and this assertion fails.
		Assert.AreNotEqual(0, age.Id, "Case 3 - data did not load into age")

	End Sub

	<Test()> Public Sub Id()
		Dim age As New Age

		Assert.AreEqual(0, age.Id, "Case 1 - Default value mismatch.")

		age.Id = 1
		Assert.AreEqual(1, age.Id, "Case 2 - New value mismatch.")

		age.Id = 2
		Assert.AreEqual(2, age.Id, "Case 3 - New value mismatch.")

		age.Id = 3
		Assert.AreEqual(3, age.Id, "Case 4 - New value mismatch.")

	End Sub

	<Test()> Public Sub Description()
		Dim age As New Age

		' A new Age starts with Description as Nothing, whereas Agent's text properties start as
		' String.Empty.
		Assert.AreEqual(Nothing, age.Description, "Case 1 - Default value mismatch.")

		age.Description = "Test Description"
		Assert.AreEqual("Test Description", age.Description, "Case 2 - New value mismatch.")

		age.Description = Nothing
		Assert.AreEqual(Nothing, age.Description, "Case 3 - New value mismatch.")

		age.Description = String.Empty
		Assert.AreEqual(String.Empty, age.Description, "Case 4 - New value mismatch.")

	End Sub

	<Test()> Public Sub EntryPointYears()
		Dim age As New Age

		Assert.AreEqual(0, age.EntryPointYears, "Case 1 - Default value mismatch.")

		age.EntryPointYears = 1
		Assert.AreEqual(1, age.EntryPointYears, "Case 2 - New value mismatch.")

		age.EntryPointYears = 2
		Assert.AreEqual(2, age.EntryPointYears, "Case 3 - New value mismatch.")

		age.EntryPointYears = 3
		Assert.AreEqual(3, age.EntryPointYears, "Case 4 - New value mismatch.")

	End Sub

	<Test()> Public Sub LoadFirst()
		Dim age As New Age

		Try
			age.LoadFirst(Nothing)
			Assert.Fail("Case 1 - ArgumentNullException expected.")
		Catch ex As ArgumentNullException
			' ok
		End Try
		Dim connection As SqlConnection = Database.DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
		age.LoadFirst(connection)
		connection.Close()
		' The first row that LoadFirst returns from the rate-set data is expected to have Id 1.
		Assert.AreEqual(age.Id, 1, "Case 2 - Id not first.")

	End Sub

	<Test()> Public Sub Load()
		Dim age As New Age

		Try
			age.Load(DirectCast(Nothing, SqlDataReader))
			Assert.Fail("Case 1 - expected ArgumentNullException")
		Catch ex As ArgumentNullException
			' ok
		End Try
		Dim connection As SqlConnection = Database.DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
		Dim cmd As SqlCommand = connection.CreateCommand
		cmd.CommandText = "SELECT AgeCatID, Description, EntryPointYears FROM AgeCategory ORDER BY EntryPointYears"
		cmd.CommandType = CommandType.Text
		Dim reader As SqlDataReader = cmd.ExecuteReader
		Try
			If reader.Read() Then
				age.Load(reader)

			End If

		Finally
			reader.Close()
			connection.Close()
		End Try
		Assert.AreNotEqual(0, age.Id, "Case 2 - data did not load into age")

	End Sub

	<Test()> Public Sub PrepareInsertCommand()
		Dim age As New Age
		Dim cmd As SqlCommand
		Dim connection As SqlConnection

		Try
			Age.PrepareInsertCommand(Nothing)
			Assert.Fail("Case 1 - ArgumentNullException expected.")
		Catch ex As ArgumentNullException
			' ok
		End Try

		connection = Database.DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
		cmd = Age.PrepareInsertCommand(connection)
		connection.Close()
		Assert.IsNotNull(cmd, "Case 2 - command null.")

	End Sub

	<Test()> Public Sub ToStringMethod()
		Dim age As New Age

		' ToString returns Description unchanged, so the default Nothing comes back as Nothing
		' rather than as an empty string.
		Assert.AreEqual(Nothing, age.ToString, "Case 1 - Default value mismatch.")

		age.Description = "Test Description"
		Assert.AreEqual(age.Description, age.ToString, "Case 2 - New value mismatch.")

		age.Description = Nothing
		Assert.AreEqual(Nothing, age.ToString, "Case 3 - New value mismatch.")

		age.Description = String.Empty
		Assert.AreEqual(String.Empty, age.ToString, "Case 4 - New value mismatch.")
	End Sub

	<Test()> Public Sub Insert()
		Dim age As New Age
		Dim cmd As SqlCommand
		Dim connection As SqlConnection

		'save the test object
		age.Id = 99
		age.Description = "Test"
		' An EntryPointYears of -1 checks that a negative value survives the round trip along with
		' Id 99 and the description.
		age.EntryPointYears = -1

		'attempt to save the test object
		Try
			age.Insert(Nothing)
			Assert.Fail("Case 1 - ArgumentNullException expected.")
		Catch ex As ArgumentNullException
			' ok
		End Try
		connection = Database.DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
		cmd = Age.PrepareInsertCommand(connection)
		age.Insert(cmd)

		age = New Age
		' The assertions require LoadFirst to return this newly inserted row with Id 99, not the
		' row with Id 1 that the LoadFirst test expects, so whatever order LoadFirst uses must put
		' it first.
		age.LoadFirst(connection)

		' The row is deleted before the assertions run, so a failed assertion does not leave Id 99
		' behind in AgeCategory.
		cmd = New SqlCommand("Delete from AgeCategory where AgeCatId = 99", connection)
		cmd.ExecuteNonQuery()
		connection.Close()

		Assert.AreEqual(99, age.Id, "Case 2 - Id not saved")
		Assert.AreEqual("Test", age.Description, "Case 2 - Description not saved")
		Assert.AreEqual(-1, age.EntryPointYears, "Case 2 - EntryPointYears not saved")

	End Sub

End Class
End Namespace
