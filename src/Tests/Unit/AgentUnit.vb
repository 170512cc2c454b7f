' Exercises the Agent object against the Agent table through the fixture's mStudyConnection, which
' these tests use directly and never close. Property tests round-trip values through a fresh Agent
' and pin its defaults: empty strings for Name and Description, Years for LagUnits, 0 for LagValue
' and False for every Stratify flag. The Insert and Update tests both write a row with Id 99, read
' it back through the reader constructor and delete it inside a Finally block. Each method taking
' a reader, connection or command is first called with Nothing and must throw
' ArgumentNullException.
Imports LTAS.Objects
Imports NUnit.Framework
Imports System.Data
Imports System.Data.SqlClient

Namespace Tests.Unit
<TestFixture()> Public Class AgentUnit
	Inherits UnitTestFixture

	<Test()> Public Sub AgentConstruction()
		Dim agent As New Agent

		Assert.IsNotNull(agent, "Case 1 - null agent returned.")

		Try
			' Casting Nothing to SqlDataReader ties the call to the reader overload of the
			' constructor.
			agent = New Agent(DirectCast(Nothing, SqlDataReader))
			Assert.Fail("Case 2 - expected ArgumentNullException")
		Catch ex As ArgumentNullException
			' ok
		End Try

		Dim cmd As SqlCommand = mStudyConnection.CreateCommand
		' The columns are listed in the same order here as in the Insert and Update read-backs.
		' With no ORDER BY, the server decides which agent row comes first.
		cmd.CommandText = "SELECT AgentID, Name, Description, LagValue, LagUnits FROM Agent"
		cmd.CommandType = CommandType.Text
		Dim reader As SqlDataReader = cmd.ExecuteReader
		Try
			If reader.Read() Then
				agent = New Agent(reader)
			End If

		Finally
			' Only the reader is closed, because mStudyConnection stays in use by the fixture's
			' other tests.
			reader.Close()
		End Try
		' With no rows in Agent, the default instance keeps Id 0 and this check fails.
		Assert.AreNotEqual(0, agent.Id, "Case 3 - data did not load into agent")

	End Sub

	<Test()> Public Sub Id()
		Dim agent As New Agent

		Assert.AreEqual(0, agent.Id, "Case 1 - Default value mismatch.")

		agent.Id = 1
		Assert.AreEqual(1, agent.Id, "Case 2 - New value mismatch.")

		agent.Id = 2
		Assert.AreEqual(2, agent.Id, "Case 3 - New value mismatch.")

		agent.Id = 3
		Assert.AreEqual(3, agent.Id, "Case 4 - New value mismatch.")

	End Sub

	<Test()> Public Sub Name()
		Dim agent As New Agent

		' Name starts as String.Empty, but the setter accepts Nothing and stores it as given, as
		' Case 3 shows.
		Assert.AreEqual(String.Empty, agent.Name, "Case 1 - Default value mismatch.")

		agent.Name = "Test Name"
		Assert.AreEqual("Test Name", agent.Name, "Case 2 - New value mismatch.")

		agent.Name = Nothing
		Assert.AreEqual(Nothing, agent.Name, "Case 3 - New value mismatch.")

		agent.Name = String.Empty
		Assert.AreEqual(String.Empty, agent.Name, "Case 4 - New value mismatch.")

	End Sub

	<Test()> Public Sub Description()
		Dim agent As New Agent

		Assert.AreEqual(String.Empty, agent.Description, "Case 1 - Default value mismatch.")

		agent.Description = "Test Description"
		Assert.AreEqual("Test Description", agent.Description, "Case 2 - New value mismatch.")

		agent.Description = Nothing
		Assert.AreEqual(Nothing, agent.Description, "Case 3 - New value mismatch.")

		agent.Description = String.Empty
		Assert.AreEqual(String.Empty, agent.Description, "Case 4 - New value mismatch.")

	End Sub

	<Test()> Public Sub LagUnits()
		Dim agent As New Agent

		' Unlike Name and Description, LagUnits defaults to the non-empty value Years.
		Assert.AreEqual("Years", agent.LagUnits, "Case 1 - Default value mismatch.")

		agent.LagUnits = "Months"
		Assert.AreEqual("Months", agent.LagUnits, "Case 2 - New value mismatch.")

		agent.LagUnits = Nothing
		Assert.AreEqual(Nothing, agent.LagUnits, "Case 3 - New value mismatch.")

		agent.LagUnits = String.Empty
		Assert.AreEqual(String.Empty, agent.LagUnits, "Case 4 - New value mismatch.")

	End Sub

	<Test()> Public Sub LagValue()
		Dim agent As New Agent

		Assert.AreEqual(0, agent.LagValue, "Case 1 - Default value mismatch.")

		agent.LagValue = 1
		Assert.AreEqual(1, agent.LagValue, "Case 2 - New value mismatch.")

		agent.LagValue = 2
		Assert.AreEqual(2, agent.LagValue, "Case 3 - New value mismatch.")

		agent.LagValue = 3
		Assert.AreEqual(3, agent.LagValue, "Case 4 - New value mismatch.")

	End Sub

	<Test()> Public Sub StratifyDuration()
		Dim agent As New Agent

		' Each Stratify flag is a plain Boolean that starts as False; none of them is set before
		' Insert or read back in these tests.
		Assert.AreEqual(False, agent.StratifyDuration, "Case 1 - Default value mismatch.")

		agent.StratifyDuration = True
		Assert.AreEqual(True, agent.StratifyDuration, "Case 2 - New value mismatch.")

		agent.StratifyDuration = False
		Assert.AreEqual(False, agent.StratifyDuration, "Case 3 - New value mismatch.")

	End Sub

	<Test()> Public Sub StratifyLevel()
		Dim agent As New Agent

		Assert.AreEqual(False, agent.StratifyLevel, "Case 1 - Default value mismatch.")

		agent.StratifyLevel = True
		Assert.AreEqual(True, agent.StratifyLevel, "Case 2 - New value mismatch.")

		agent.StratifyLevel = False
		Assert.AreEqual(False, agent.StratifyLevel, "Case 3 - New value mismatch.")

	End Sub

	<Test()> Public Sub StratifyStatus()
		Dim agent As New Agent

		Assert.AreEqual(False, agent.StratifyStatus, "Case 1 - Default value mismatch.")

		agent.StratifyStatus = True
		Assert.AreEqual(True, agent.StratifyStatus, "Case 2 - New value mismatch.")

		agent.StratifyStatus = False
		Assert.AreEqual(False, agent.StratifyStatus, "Case 3 - New value mismatch.")

	End Sub

	<Test()> Public Sub StratifyTsfe()
		Dim agent As New Agent

		Assert.AreEqual(False, agent.StratifyTsfe, "Case 1 - Default value mismatch.")

		agent.StratifyTsfe = True
		Assert.AreEqual(True, agent.StratifyTsfe, "Case 2 - New value mismatch.")

		agent.StratifyTsfe = False
		Assert.AreEqual(False, agent.StratifyTsfe, "Case 3 - New value mismatch.")

	End Sub

	<Test()> Public Sub StratifyTsle()
		Dim agent As New Agent

		Assert.AreEqual(False, agent.StratifyTsle, "Case 1 - Default value mismatch.")

		agent.StratifyTsle = True
		Assert.AreEqual(True, agent.StratifyTsle, "Case 2 - New value mismatch.")

		agent.StratifyTsle = False
		Assert.AreEqual(False, agent.StratifyTsle, "Case 3 - New value mismatch.")

	End Sub

	<Test()> Public Sub Load()
		Dim agent As New Agent

		Try
			agent.Load(DirectCast(Nothing, SqlDataReader))
			Assert.Fail("Case 1 - expected ArgumentNullException")
		Catch ex As ArgumentNullException
			' ok
		End Try

		Dim cmd As SqlCommand = mStudyConnection.CreateCommand
		cmd.CommandText = "SELECT AgentID, Name, Description, LagValue, LagUnits FROM Agent"
		cmd.CommandType = CommandType.Text
		Dim reader As SqlDataReader = cmd.ExecuteReader
		Try
			If reader.Read() Then
				agent.Load(reader)

			End If

		Finally
			reader.Close()
		End Try
		Assert.AreNotEqual(0, agent.Id, "Case 2 - data did not load into agent")

	End Sub

	<Test()> Public Sub PrepareInsertCommand()
		Dim agent As New Agent
		Dim cmd As SqlCommand

		Try
			Agent.PrepareInsertCommand(Nothing)
			Assert.Fail("Case 1 - ArgumentNullException expected.")
		Catch ex As ArgumentNullException
			' ok
		End Try

		' Only a non-null result is checked here; whether the command works is covered by the
		' Insert test, which runs a command prepared the same way.
		cmd = Agent.PrepareInsertCommand(mStudyConnection)

		Assert.IsNotNull(cmd, "Case 2 - command null.")

	End Sub

	<Test()> Public Sub Insert()
		Dim agent As New Agent
		Dim cmd As SqlCommand
		Dim reader As SqlDataReader

		'save the test object
		agent.Id = 99
		agent.Name = "TestName"
		agent.Description = "Test Description"
		agent.LagUnits = "Months"
		agent.LagValue = 9

		'attempt to save the test object
		Try
			agent.Insert(Nothing)
			Assert.Fail("Case 1 - ArgumentNullException expected.")
		Catch ex As ArgumentNullException
			' ok
		End Try
		' Insert is handed the command built by PrepareInsertCommand on the same connection, and
		' the read-back below shows whether it stored Id, Name, Description, LagValue and LagUnits
		' as set above.
		cmd = Agent.PrepareInsertCommand(mStudyConnection)
		agent.Insert(cmd)

		' The row is read back by its Id so the saved values are compared through a fresh Agent,
		' not through the instance that was inserted.
		cmd = New SqlCommand("Select AgentID,Name,Description,LagValue,LagUnits from Agent where AgentId = 99", mStudyConnection)
		reader = cmd.ExecuteReader()
		Try
			reader.Read()
			agent = New Agent(reader)
		Finally
			reader.Close()

			' Deleting inside Finally removes row 99 even when the read-back throws, so the Update
			' test, which inserts the same Id, starts without it.
			cmd = New SqlCommand("Delete from Agent where AgentId = 99", mStudyConnection)
			cmd.ExecuteNonQuery()
		End Try

		Assert.AreEqual(99, agent.Id, "Case 2 - Id not saved")
		Assert.AreEqual("TestName", agent.Name, "Case 2 - Name not saved")
		Assert.AreEqual("Test Description", agent.Description, "Case 2 - Description not saved")
		Assert.AreEqual("Months", agent.LagUnits, "Case 2 - LagUnits not saved")
		Assert.AreEqual(9, agent.LagValue, "Case 2 - LagValue not saved")

	End Sub

	<Test()> Public Sub PrepareUpdateCommand()
		Dim agent As New Agent
		Dim cmd As SqlCommand

		Try
			Agent.PrepareUpdateCommand(Nothing)
			Assert.Fail("Case 1 - ArgumentNullException expected.")
		Catch ex As ArgumentNullException
			' ok
		End Try

		cmd = Agent.PrepareUpdateCommand(mStudyConnection)

		Assert.IsNotNull(cmd, "Case 2 - command null.")

	End Sub

	<Test()> Public Sub Update()
		Dim agent As New Agent
		Dim cmd As SqlCommand
		Dim reader As SqlDataReader

		'save the test object
		agent.Id = 99
		agent.Name = "TestName"
		agent.Description = "Test Description"
		agent.LagUnits = "Months"
		agent.LagValue = 9
		cmd = Agent.PrepareInsertCommand(mStudyConnection)
		' The row must exist before Update runs, so this test first inserts Id 99 with the same
		' values the Insert test uses.
		agent.Insert(cmd)

		'attempt to save the test object
		Try
			agent.Update(Nothing)
			Assert.Fail("Case 1 - ArgumentNullException expected.")
		Catch ex As ArgumentNullException
			' ok
		End Try
		' Every saved field is changed, including LagUnits from Months back to its default Years,
		' so each assertion below passes only if Update wrote that column.
		agent.Name = "TestName2"
		agent.Description = "Test Description 2"
		agent.LagUnits = "Years"
		agent.LagValue = 999
		cmd = Agent.PrepareUpdateCommand(mStudyConnection)
		agent.Update(cmd)

		cmd = New SqlCommand("Select AgentID,Name,Description,LagValue,LagUnits from Agent where AgentId = 99", mStudyConnection)
		reader = cmd.ExecuteReader()
		Try
			reader.Read()
			agent = New Agent(reader)
		Finally
			reader.Close()

			' This cleanup in Finally matches the Insert test, so Id 99 is free again after this
			' test.
			cmd = New SqlCommand("Delete from Agent where AgentId = 99", mStudyConnection)
			cmd.ExecuteNonQuery()
		End Try

		Assert.AreEqual(99, agent.Id, "Case 2 - Id not saved")
		Assert.AreEqual("TestName2", agent.Name, "Case 2 - Name not saved")
		Assert.AreEqual("Test Description 2", agent.Description, "Case 2 - Description not saved")
		Assert.AreEqual("Years", agent.LagUnits, "Case 2 - LagUnits not saved")
		Assert.AreEqual(999, agent.LagValue, "Case 2 - LagValue not saved")

	End Sub

	<Test()> Public Sub ToStringMethod()
		Dim agent As New Agent

		' ToString returns Name as stored, so the default gives String.Empty and a Name of Nothing
		' gives Nothing.
		Assert.AreEqual(String.Empty, agent.ToString, "Case 1 - Default value mismatch.")

		agent.Name = "Test Name"
		Assert.AreEqual("Test Name", agent.ToString, "Case 2 - New value mismatch.")

		agent.Name = Nothing
		Assert.AreEqual(Nothing, agent.ToString, "Case 3 - New value mismatch.")

		agent.Name = String.Empty
		Assert.AreEqual(String.Empty, agent.ToString, "Case 4 - New value mismatch.")

	End Sub

End Class
End Namespace
