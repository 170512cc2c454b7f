' Tests PersonStratifier's three properties, its loading from the PersonStratifier table, its
' insert-command builder and a full insert round trip. The insert test changes shared data. It
' deletes the row for stratifier 1 and person 000000001, inserts its own row tagged 'Test99',
' reads it back and deletes it. Finally it inserts a row for that person and stratifier again, so
' the table ends with that pair whether or not the checks pass.
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports NUnit.Framework

Imports Ltas.Objects

Namespace Tests.Unit
<TestFixture()> Public Class PersonStratifierUnit
  Inherits UnitTestFixture

  <Test()> Public Sub PersonStratifierConstruction()
    Dim personStratifier As New PersonStratifier()
    Assert.IsNotNull(personStratifier, "Case 1 - null personStratifier returned.")
  End Sub

  <Test()> Public Sub StratifierId()
    Dim personStratifier As New PersonStratifier()
    Assert.AreEqual(0, personStratifier.StratifierId, "Case 1 - Default value mismatch.")

    personStratifier.StratifierId = 1
    Assert.AreEqual(1, personStratifier.StratifierId, "Case 2 - New value mismatch.")

    personStratifier.StratifierId = 2
    Assert.AreEqual(2, personStratifier.StratifierId, "Case 3 - New value mismatch.")

    personStratifier.StratifierId = 3
    Assert.AreEqual(3, personStratifier.StratifierId, "Case 4 - New value mismatch.")
  End Sub

  <Test()> Public Sub PersonId()
    Dim personStratifier As New PersonStratifier()
    ' Unlike Outcome.PersonId, PersonId and Value here start as String.Empty, yet their setters
    ' still keep Nothing as given.
    Assert.AreEqual(String.Empty, personStratifier.PersonId, "Case 1 - Default value mismatch.")

    personStratifier.PersonId = "TestId001"
    Assert.AreEqual("TestId001", personStratifier.PersonId, "Case 2 - New value mismatch.")

    personStratifier.PersonId = Nothing
    Assert.AreEqual(Nothing, personStratifier.PersonId, "Case 3 - New value mismatch.")

    personStratifier.PersonId = String.Empty
    Assert.AreEqual(String.Empty, personStratifier.PersonId, "Case 4 - New value mismatch.")
  End Sub

  <Test()> Public Sub Value()
    Dim personStratifier As New PersonStratifier()
    Assert.AreEqual(String.Empty, personStratifier.Value, "Case 1 - Default value mismatch.")

    personStratifier.Value = "TestValue"
    Assert.AreEqual("TestValue", personStratifier.Value, "Case 2 - New value mismatch.")

    personStratifier.Value = Nothing
    Assert.AreEqual(Nothing, personStratifier.Value, "Case 3 - New value mismatch.")

    personStratifier.Value = String.Empty
    Assert.AreEqual(String.Empty, personStratifier.Value, "Case 4 - New value mismatch.")
  End Sub

  <Test()> Public Sub Load()
    Dim personStratifier As New PersonStratifier()
    Try
      personStratifier.Load(Nothing)
      Assert.Fail("Case 1 - expected ArgumentNullException")
    Catch ex As ArgumentNullException
    End Try

    Dim sqlCommand As SqlCommand = mStudyConnection.CreateCommand
    sqlCommand.CommandText = "SELECT PersonID, StratifierID, StratifierValue " &
      "FROM PersonStratifier"
    sqlCommand.CommandType = CommandType.Text

    Dim reader As SqlDataReader
    reader = sqlCommand.ExecuteReader

    Try
      ' Case 2 needs at least one row with a non-zero StratifierID, because a default instance
      ' reports 0.
      If reader.Read Then
        personStratifier.Load(reader)
      End If
    Finally
      reader.Close()
    End Try

    Assert.AreNotEqual(0, personStratifier.StratifierId, "Case 2 - data did not load into personStratifier")
  End Sub

  <Test()> Public Sub PrepareInsertCommand()
    Dim testStratifier As New PersonStratifier()
    Try
      PersonStratifier.PrepareInsertCommand(Nothing)
      Assert.Fail("Case 1 - ArgumentNullException expected.")
    Catch ex As ArgumentNullException
    End Try

    Dim sqlCommand As SqlCommand
    sqlCommand = PersonStratifier.PrepareInsertCommand(mStudyConnection)
    Assert.IsNotNull(sqlCommand, "Case 2 - command null.")
  End Sub

  <Test()> Public Sub Insert()
    Dim testStratifier As New PersonStratifier()
    testStratifier.StratifierId = 1
    testStratifier.PersonId = "000000001"
    testStratifier.Value = "Test99"

    ' Kludge first in case of previous failure (person already a member of stratifier)
    Dim sqlCommand As New SqlClient.SqlCommand("Delete from PersonStratifier where StratifierId = 1 and PersonId = '000000001'", mStudyConnection)
    ' This delete runs before the outer Try, so the restoring insert in Finally runs only after
    ' the delete has succeeded.
    sqlCommand.ExecuteNonQuery()

    Try
      Try
        testStratifier.Insert(Nothing)
        Assert.Fail("Case 1 - ArgumentNullException expected.")
      Catch ex As ArgumentNullException
      End Try

      sqlCommand = PersonStratifier.PrepareInsertCommand(mStudyConnection)
      ' The read-back below finds the row by the value 'Test99', not by the person and stratifier
      ' ids.
      testStratifier.Insert(sqlCommand)

      sqlCommand.CommandText = "SELECT PersonID, StratifierID, StratifierValue FROM PersonStratifier where StratifierValue = 'Test99'"
      Dim reader As SqlDataReader
      reader = sqlCommand.ExecuteReader
      Try
        reader.Read()
        testStratifier = New PersonStratifier()
        testStratifier.Load(reader)
      Finally
        ' Closing the reader in Finally frees the connection for the delete that follows, even if
        ' Load throws.
        reader.Close()
      End Try

      ' cleanup
      sqlCommand = New SqlCommand("Delete from PersonStratifier where StratifierValue = 'Test99'", mStudyConnection)
      sqlCommand.ExecuteNonQuery()

      ' All three checks run after the test row has been deleted, so a failure leaves only the row
      ' restored by Finally.
      Assert.AreEqual(1, testStratifier.StratifierId, "Case 2 - Id not saved")
      Assert.AreEqual("000000001", testStratifier.PersonId, "Case 2 - PersonId not saved")
      Assert.AreEqual("Test99", testStratifier.Value, "Case 2 - PersonId not saved")
    Finally
      ' reput what's expected
      sqlCommand = New SqlCommand("Insert Into PersonStratifier Values('000000001',1,'West')", mStudyConnection)
      ' This runs even when an assertion throws. The VALUES list is positional, so it expects the
      ' columns in the order PersonID, StratifierID, StratifierValue, the same order as the
      ' SELECT.
      sqlCommand.ExecuteNonQuery()
    End Try


  End Sub

End Class
End Namespace
