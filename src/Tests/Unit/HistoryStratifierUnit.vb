Imports System.Data.SqlClient
Imports Ltas.Objects
Imports NUnit.Framework

Namespace Tests.Unit
  ''' <summary>
  ''' Tests for HistoryStratifier: both constructors, property defaults, the Value mapping onto
  ''' StringValue and DoubleValue, loading, inserting and XML export.
  ''' </summary>
  <TestFixture()> Public Class HistoryStratifierUnit
    Inherits UnitTestFixture

    <Test()> Public Sub HistoryStratifierConstruction()

      Dim command As SqlCommand
      Dim stratifier As New HistoryStratifier()

      Assert.IsNotNull(stratifier, "Case 1 - null historyStratifier returned.")

      Dim reader As SqlDataReader

      ' The reader constructor must reject Nothing with ArgumentNullException, the same as Load.
      Try
        'attempt to create object with null reader
        stratifier = New HistoryStratifier(Nothing)
        Assert.Fail("Case 2 - expected ArgumentNullException")
      Catch ex As ArgumentNullException
        'if exception is not thrown the test will fail
      End Try

      ' Rows with HistoryID 1 must exist. Otherwise the default-constructed stratifier remains,
      ' StratifierId stays 0 and Case 3 fails.
      command = mStudyConnection.CreateCommand
      command.CommandText = _
        "SELECT HistoryID, StratifierID, DoubleValue, StringValue FROM HistoryStratifier " & _
        "WHERE HistoryID = 1"
      command.CommandType = CommandType.Text

      'load stratifier from data reader using the reader constructor
      reader = command.ExecuteReader()
      Try
        If reader.Read Then
          stratifier = New HistoryStratifier(reader)
        End If

      Finally
        ' Closed in Finally so the connection is free for later commands even if the constructor
        ' throws.
        reader.Close()

      End Try

      Assert.AreNotEqual(0, stratifier.StratifierId, "Case 3 - data did not load into cause")

    End Sub


    '** CLASS PROPERTY TEST
    <Test()> Public Sub HistoryId()

      'instantiate stratifier
      Dim stratifier As New HistoryStratifier()

      'check initial default value
      Assert.AreEqual(0, stratifier.HistoryId, "Case 1 - Default value mismatch.")

      'check value assignment
      stratifier.HistoryId = 1
      Assert.AreEqual(1, stratifier.HistoryId, "Case 2 - New value mismatch.")

      'assign numeric value
      stratifier.HistoryId = 2
      Assert.AreEqual(2, stratifier.HistoryId, "Case 3 - New value mismatch.")

      'assign numeric value
      stratifier.HistoryId = 3
      Assert.AreEqual(3, stratifier.HistoryId, "Case 4 - New value mismatch.")

    End Sub


    '** CLASS PROPERTY TEST
    <Test()> Public Sub DoubleValue()

      'instantiate stratifier
      Dim stratifier As New HistoryStratifier()

      'check initial default value
      Assert.AreEqual(0.0, stratifier.DoubleValue, "Case 1 - Default value mismatch.")

      'check value assignment
      stratifier.DoubleValue = 1.0
      Assert.AreEqual(1.0, stratifier.DoubleValue, "Case 2 - New value mismatch.")

      'assign numeric value
      stratifier.DoubleValue = 2.2
      Assert.AreEqual(2.2, stratifier.DoubleValue, "Case 3 - New value mismatch.")

      'assign numeric value
      stratifier.DoubleValue = 3.3
      Assert.AreEqual(3.3, stratifier.DoubleValue, "Case 4 - New value mismatch.")

    End Sub


    '** CLASS PROPERTY TEST
    <Test()> Public Sub StringValue()

      'instantiate stratifier
      Dim stratifier As New HistoryStratifier()

      'check initial default value
      Assert.AreEqual(Nothing, stratifier.StringValue, "Case 1 - Default value mismatch.")

      'check value assignment
      stratifier.StringValue = "TestId001"
      Assert.AreEqual("TestId001", stratifier.StringValue, "Case 2 - New value mismatch.")

      'assign empty value
      stratifier.StringValue = Nothing
      Assert.AreEqual(Nothing, stratifier.StringValue, "Case 3 - New value mismatch.")

      'assign empty string
      stratifier.StringValue = String.Empty
      Assert.AreEqual(String.Empty, _
        stratifier.StringValue, "Case 4 - New value mismatch.")

    End Sub


    '** CLASS PROPERTY TEST
    <Test()> Public Sub Value()

      'instantiate stratifier
      Dim stratifier As New HistoryStratifier()

      'check initial default value
      Assert.AreEqual(Nothing, stratifier.Value, "Case 1 - Default value mismatch.")

      'assign string value
      stratifier.StringValue = "TestId001"
      ' Value reads through to StringValue when StringValue is set.
      Assert.AreEqual("TestId001", stratifier.Value, "Case 2 - New value mismatch.")

      'assign string value
      stratifier.Value = "TestId002"
      ' Assigning a String to Value stores it in StringValue.
      Assert.AreEqual("TestId002", stratifier.StringValue, "Case 3 - New value mismatch.")

      'assign empty value
      stratifier.StringValue = Nothing
      ' With StringValue Nothing and DoubleValue still at its default 0.0, Value returns Nothing,
      ' not 0.0.
      Assert.AreEqual(Nothing, stratifier.Value, "Case 4 - New value mismatch.")

      'assign numeric value
      stratifier.DoubleValue = 2.2
      ' With DoubleValue 2.2 and StringValue Nothing, Value returns the double.
      Assert.AreEqual(2.2, stratifier.Value, "Case 5 - New value mismatch.")

      'assign numeric value
      stratifier.Value = 3.3
      ' Assigning a Double to Value stores it in DoubleValue.
      Assert.AreEqual(3.3, stratifier.DoubleValue, "Case 6 - New value mismatch.")

      'assign empty string
      stratifier.StringValue = String.Empty
      ' An empty string counts as set. With DoubleValue 3.3 and StringValue String.Empty, Value
      ' returns String.Empty, so a non-Nothing string takes precedence over the double.
      Assert.AreEqual(String.Empty, _
        stratifier.Value, "Case 7 - New value mismatch.")

    End Sub

    '** CLASS PROPERTY TEST
    <Test()> Public Sub StratifierId()

      'instantiate stratifier
      Dim stratifier As New HistoryStratifier()

      'check initial default value
      Assert.AreEqual(0, stratifier.StratifierId, "Case 1 - Default value mismatch.")

      'check value assignment
      stratifier.StratifierId = 1
      Assert.AreEqual(1, stratifier.StratifierId, "Case 2 - New value mismatch.")

      'assign numeric value
      stratifier.StratifierId = 2
      Assert.AreEqual(2, stratifier.StratifierId, "Case 3 - New value mismatch.")

      'assign numeric value
      stratifier.StratifierId = 3
      Assert.AreEqual(3, stratifier.StratifierId, "Case 4 - New value mismatch.")

    End Sub

    '** CLASS METHOD TEST
    <Test()> Public Sub Load()

      Dim command As SqlCommand
      Dim stratifier As New HistoryStratifier()
      Dim reader As SqlDataReader

      'check that ArgumentNullException is thrown when reader is set to nothing
      Try
        ' Load must reject a Nothing reader with ArgumentNullException.
        stratifier.Load(Nothing)
        Assert.Fail("Case 1 - expected ArgumentNullException")
      Catch ex As ArgumentNullException
        'if exception is not thrown the test will fail
      End Try

      command = mStudyConnection.CreateCommand
      command.CommandText = _
        "SELECT HistoryID, StratifierID, DoubleValue, StringValue FROM HistoryStratifier " & _
        "WHERE HistoryID = 1"
      command.CommandType = CommandType.Text

      'load stratifier from data reader
      reader = command.ExecuteReader()
      Try
        ' Only the first HistoryID 1 row is loaded. With no such row StratifierId stays 0 and Case
        ' 2 fails.
        If reader.Read Then
          stratifier.Load(reader)
        End If

      Finally
        ' Closed in Finally so the connection is released even if Load throws.
        reader.Close()

      End Try

      Assert.AreNotEqual(0, stratifier.StratifierId, "Case 2 - data did not load into historyStratifier")

    End Sub


    '** CLASS METHOD TEST
    <Test()> Public Sub PrepareInsertCommand()

      'define command objects used by test
      Dim command As SqlCommand
      Dim stratifier As New HistoryStratifier()

      Try
        'attempt to prepare insert command without connection
        HistoryStratifier.PrepareInsertCommand(Nothing)
        Assert.Fail("Case 1 - ArgumentNullException expected.")

      Catch exArgumentNull As ArgumentNullException
        'if exception is not thrown the test will fail
      End Try

      'gen command
      command = HistoryStratifier.PrepareInsertCommand(mStudyConnection)

      'check that a command was created
      Assert.IsNotNull(command, "Case 2 - command null.")

    End Sub


    '** INSTANCE METHOD TEST
    <Test()> Public Sub Insert()

      'define command objects used by test
      Dim command As SqlCommand
      ' The stratifier row is tied to HistoryId 99, so a History row with that Id is inserted
      ' first and removed last.
      Dim testHistory As New History()

      'populate test history
      testHistory.Id = 99
      testHistory.PersonId = "000000001"

      Dim stratifier As HistoryStratifier
      Dim reader As SqlDataReader
      ' Declared here because the Catch below names this variable without an As clause.
      Dim exArgumentNull As ArgumentNullException

      testHistory.BeginDate = New Date(1999, 1, 1)
      testHistory.EndDate = New Date(2002, 12, 31)

      'insert new test history record
      command = History.PrepareInsertCommand(mStudyConnection)
      testHistory.Insert(command)

      'populate stratifier for Insert Test
      stratifier = New HistoryStratifier()
      stratifier.HistoryId = 99
      stratifier.StratifierId = 1
      stratifier.DoubleValue = 2

      Try
        'attempt to call insert without passing in command
        stratifier.Insert(Nothing)
        Assert.Fail("Case 1 - ArgumentNullException expected.")

      Catch exArgumentNull
        'if exception is not thrown the test will fail
      End Try

      command = HistoryStratifier.PrepareInsertCommand(mStudyConnection)
      stratifier.Insert(command)

      ' The prepared insert command is reused for the read-back by replacing its CommandText.
      command.CommandText = _
      "SELECT HistoryID, StratifierID, DoubleValue, StringValue FROM HistoryStratifier " & _
      "WHERE HistoryID = 99"
      reader = command.ExecuteReader()
      Try
        reader.Read()
        ' A fresh stratifier is loaded so the asserts see stored values, not the values assigned
        ' above.
        stratifier = New HistoryStratifier()
        stratifier.Load(reader)
      Finally
        reader.Close()

        'clean up database by removing known non production record
        command = New SqlCommand("Delete from HistoryStratifier " & _
          "where HistoryId = 99", mStudyConnection)
        ' Stratifier rows are deleted before their History row, the reverse of insertion order. Both
        ' deletes run before the asserts so a failing assert does not leave rows behind.
        command.ExecuteNonQuery()
        command = New SqlCommand("Delete from History where HistoryId = 99", mStudyConnection)
        command.ExecuteNonQuery()
      End Try

      Assert.AreEqual(99, stratifier.HistoryId, "Case 2 - HistoryId not saved")
      Assert.AreEqual(2, stratifier.DoubleValue, "Case 2 - DoubleValue not saved")

    End Sub

    <Test()> Public Sub ExportXml()

      'define objects used by test
      Dim stratifier As New HistoryStratifier()
      ' Even a default-constructed stratifier must export a non-empty string.
      Dim assertString As String = stratifier.ExportXml()

      Assert.IsNotNull(assertString, "Case 1 - null result.")
      Assert.AreNotEqual(0, assertString.Length, "Case 1 - empty result.")

    End Sub
  End Class
End Namespace
