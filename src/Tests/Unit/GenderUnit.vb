#Region " Imports "

Imports System.Data
Imports System.Data.SqlClient
Imports Ltas.Objects
Imports Ltas.Database
Imports NUnit.Framework

#End Region

Namespace Tests.Unit

''' <summary>
''' Each test here opens its own connection to the rate-set database named by mStudy.RateSet and
''' closes it before asserting, so a failed assertion leaves no connection open.
''' </summary>
<TestFixture()> Public Class GenderUnit
	Inherits UnitTestFixture

	<Test()> Public Sub GenderConstruction()

		Dim testGender As New Gender

#Region " case 1 - default construction "

		'	Case Description
		'	Setup:	none
		'	Action:	construct gender
		'	Assert:	must not be null

		Assert.IsNotNull(testGender, "Case 1 - null gender returned.")

#End Region

#Region " case 2 - argument exceptions "

		'	Case Description
		'	Setup:	none
		'	Action:	construct gender using null command
		'	Assert:	must throw ArgumentNullException

		Try
			' Passing Nothing as the reader must raise ArgumentNullException. Any other exception
			' type escapes the Catch and fails the test.
			testGender = New Gender(Nothing)
			' This is reached only if the constructor returned normally.
			Assert.Fail("Case 2 - expected ArgumentNullException")
		Catch argExc As ArgumentNullException
			'	this is success
		End Try

#End Region

#Region " case 3 - construct using valid reader "

		'	Case Description
		'	Setup:	open reader to get data
		'	Action:	construct and populate gender
		'	Assert:	destination field must not be null

		Dim cmd As SqlCommand
		Dim rdr As SqlDataReader
		Dim connection As SqlConnection

		connection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
		cmd = connection.CreateCommand
		cmd.CommandText = "SELECT GenCatID, Description FROM GenderCategory"
		cmd.CommandType = CommandType.Text

		rdr = cmd.ExecuteReader()
		Try

			' If GenderCategory has no rows, testGender stays the default instance with Id 0, and
			' the assertion below fails.
			If rdr.Read Then
				testGender = New Gender(rdr)
			End If

		Finally
			' The reader is closed before its connection. Finally runs even when the constructor
			' throws.
			rdr.Close()
			connection.Close()
		End Try

		Assert.AreNotEqual(0, testGender.Id, "Case 3 - data did not load into gender")

#End Region

	End Sub

	<Test()> Public Sub Id()

		Dim testGender As New Gender

		'	Case Description
		'	Setup:	empty gender instance
		'	Action:	get & set property
		'	Assert:	value should be retained

#Region " Case 1: default value "

		' The default Id is 0. The load cases rely on this by expecting a nonzero GenCatID after
		' loading.
		Assert.AreEqual(0, testGender.Id, "Case 1 - Default value mismatch.")

#End Region
#Region " Case 2: 1 "

		testGender.Id = 1
		Assert.AreEqual(1, testGender.Id, "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: 2 "

		testGender.Id = 2
		Assert.AreEqual(2, testGender.Id, "Case 3 - New value mismatch.")

#End Region
#Region " Case 4: 3 "

		testGender.Id = 3
		Assert.AreEqual(3, testGender.Id, "Case 4 - New value mismatch.")

#End Region

	End Sub

	<Test()> Public Sub Description()

		Dim testGender As New Gender

		'	Case Description
		'	Setup:	empty gender instance
		'	Action:	get & set property
		'	Assert:	value should be retained

#Region " Case 1: default value "
		' Description defaults to Nothing here, whereas FixedStratifier defaults to String.Empty.
		Assert.AreEqual(Nothing, testGender.Description, "Case 1 - Default value mismatch.")

#End Region
#Region " Case 2: Valid ID "

		testGender.Description = "Test Description"
		Assert.AreEqual("Test Description", testGender.Description, "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: Nothing "

		testGender.Description = Nothing
		Assert.AreEqual(Nothing, testGender.Description, "Case 3 - New value mismatch.")

#End Region

#Region " Case 4: Empty "

		' NUnit treats Nothing and String.Empty as unequal, so Cases 3 and 4 check that the two
		' values are kept apart.
		testGender.Description = String.Empty
		Assert.AreEqual(String.Empty, testGender.Description, "Case 4 - New value mismatch.")

#End Region

	End Sub

	<Test()> Public Sub Load()

		Dim testGender As New Gender

		'	Case Description
		'	Setup:	none
		'	Action:	load object
		'	Assert:	id must be loaded from the first row

#Region " Case 1: argument null "

		Try
			testGender.Load(Nothing)
			Assert.Fail("Case 1 - expected ArgumentNullException")
		Catch argExc As ArgumentNullException
			'	success
		End Try

#End Region

#Region " Case 2: Valid ID "
		Dim cmd As SqlCommand
		Dim rdr As SqlDataReader
		Dim connection As SqlConnection

		connection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
		cmd = connection.CreateCommand
		' ORDER BY makes the first row read the one with the lowest GenCatID.
		cmd.CommandText = "SELECT GenCatID, Description FROM GenderCategory ORDER BY GenCatID"
		cmd.CommandType = CommandType.Text

		rdr = cmd.ExecuteReader()
		Try

			If rdr.Read Then
				' Load works on the reader's current row, so Read must succeed before it is
				' called.
				testGender.Load(rdr)
			End If

		Finally
			rdr.Close()
			connection.Close()
		End Try

		Assert.AreNotEqual(0, testGender.Id, "Case 2 - data did not load into gender")

#End Region

	End Sub

	<Test()> Public Sub PrepareInsertCommand()

		Dim testGender As New Gender
		Dim cmd As SqlCommand

		'	Case Description
		'	Setup:	none
		'	Action:	call method
		'	Assert:	ensure command is returned

#Region " case 1: ArgumentNullException "
		Try
			Gender.PrepareInsertCommand(Nothing)
			Assert.Fail("Case 1 - ArgumentNullException expected.")
		Catch e As ArgumentNullException

		End Try
#End Region

#Region " case 2: return command "

		Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
		cmd = Gender.PrepareInsertCommand(connection)
		' The returned command is only checked for Nothing and is never executed, so it is safe to
		' close the connection first.
		connection.Close()

		Assert.IsNotNull(cmd, "Case 2 - command null.")

#End Region

	End Sub

	<Test()> Public Sub ToStringMethod()

		Dim testGender As New Gender

		'	Case Description
		'	Setup:	empty gender instance
		'	Action:	call ToString
		'	Assert:	value should be retained

#Region " Case 1: default value "

		' ToString returns Description, so it follows the same defaults as Description, including
		' Nothing.
		Assert.AreEqual(Nothing, testGender.ToString, "Case 1 - Default value mismatch.")

#End Region
#Region " Case 2: Valid Description "

		testGender.Description = "Test Description"
		Assert.AreEqual("Test Description", testGender.ToString, "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: Nothing "

		testGender.Description = Nothing
		Assert.AreEqual(Nothing, testGender.ToString, "Case 3 - New value mismatch.")

#End Region
#Region " Case 4: Empty "

		testGender.Description = String.Empty
		Assert.AreEqual(String.Empty, testGender.ToString, "Case 4 - New value mismatch.")

#End Region

	End Sub


	<Test()> Public Sub Insert()

		Dim testGender As New Gender
		Dim cmd As SqlCommand
		Dim rdr As SqlDataReader

		' Id 99 is written as given and read back by that key. The test needs GenderCategory to
		' hold no row with GenCatID 99 beforehand.
		testGender.Id = 99
		testGender.Description = "Test"

		'	Case Description
		'	Setup:	open connection
		'	Action:	insert data using Insert method
		'	Assert:	verify that data is correct by Reading

#Region " case 1: no connection "

		Try
			testGender.Insert(Nothing)
			Assert.Fail("Case 1 - ArgumentNullException expected.")
		Catch e As ArgumentNullException

		End Try

#End Region

#Region " case 2: insert data, read, assert, delete "

		Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
		Try

			cmd = Gender.PrepareInsertCommand(connection)
			testGender.Insert(cmd)

			' The object is rebuilt from the stored row, so the assertions check what was saved rather
			' than the values held in memory.
			cmd = New SqlCommand("Select GenCatID,Description from GenderCategory where GenCatId = 99", connection)
			rdr = cmd.ExecuteReader()
			Try
				rdr.Read()
				testGender = New Gender(rdr)
			Finally
				rdr.Close()
			End Try

		Finally
			' The delete runs before the assertions, so the test row is removed even when an assertion
			' fails.
			Try
				cmd = New SqlCommand("Delete from GenderCategory where GenCatId = 99", connection)
				cmd.ExecuteNonQuery()
			Finally
				connection.Close()
			End Try
		End Try

		Assert.AreEqual(99, testGender.Id, "Case 2 - Id not saved")
		Assert.AreEqual("Test", testGender.Description, "Case 2 - Description not saved")

#End Region

	End Sub

End Class
End Namespace
