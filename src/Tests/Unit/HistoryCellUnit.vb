Imports System.Data.SqlClient
Imports Ltas.Objects
Imports NUnit.Framework

Namespace Tests.Unit
  ''' <summary>
  ''' Tests for HistoryCell: property defaults and assignment, loading from a reader, and inserting
  ''' into the HistoryCell table of the study database.
  ''' </summary>
  <TestFixture()> Public Class HistoryCellUnit
    Inherits UnitTestFixture

    <Test()> Public Sub HistoryCellConstruction()

      Dim cell As New HistoryCell()

      Assert.IsNotNull(cell, "Case 1 - null historyCell returned.")

    End Sub


    '** CLASS PROPERTY TEST
    <Test()> Public Sub CellId()

      'instantiate cell
      Dim cell As New HistoryCell()

      'check initial default value
      Assert.AreEqual(0, cell.CellId, "Case 1 - Default value mismatch.")

      'check value assignment
      cell.CellId = 1
      Assert.AreEqual(1, cell.CellId, "Case 2 - New value mismatch.")

      'assign numeric value
      cell.CellId = 2
      Assert.AreEqual(2, cell.CellId, "Case 3 - New value mismatch.")

      'assign numeric value
      cell.CellId = 3
      Assert.AreEqual(3, cell.CellId, "Case 4 - New value mismatch.")

    End Sub


    '** CLASS PROPERTY TEST
    <Test()> Public Sub PersonId()

      'instantiate cell
      Dim cell As New HistoryCell()

      'check initial default value
      Assert.AreEqual(Nothing, cell.PersonId, "Case 1 - Default value mismatch.")

      'check value assignment
      cell.PersonId = "TestId001"
      Assert.AreEqual("TestId001", cell.PersonId, "Case 2 - New value mismatch.")

      'assign empty value
      cell.PersonId = Nothing
      Assert.AreEqual(Nothing, cell.PersonId, "Case 3 - New value mismatch.")

      'assign empty string
      cell.PersonId = String.Empty
      ' Nothing and String.Empty are checked one after the other. PersonId must keep them as
      ' distinct values and not turn one into the other.
      Assert.AreEqual(String.Empty, cell.PersonId, "Case 4 - New value mismatch.")

    End Sub


    '** CLASS PROPERTY TEST
    <Test()> Public Sub GroupId()

      'instantiate cell
      Dim cell As New HistoryCell()

      'check initial default value
      Assert.AreEqual(0D, CDec(cell.GroupId), "Case 1 - Default value mismatch.")

      'check value assignment
      cell.GroupId = 1
      ' CDec converts GroupId to Decimal so it is compared with the Decimal literals 0D, 1D, 2D
      ' and 3D as the same type.
      Assert.AreEqual(1D, CDec(cell.GroupId), "Case 2 - New value mismatch.")

      'assign numeric value
      cell.GroupId = 2
      Assert.AreEqual(2D, CDec(cell.GroupId), "Case 3 - New value mismatch.")

      'assign numeric value
      cell.GroupId = 3
      Assert.AreEqual(3D, CDec(cell.GroupId), "Case 4 - New value mismatch.")

    End Sub


    '** CLASS PROPERTY TEST
    <Test()> Public Sub AgeCategory()

      'instantiate cell
      Dim cell As New HistoryCell()

      'check initial default value
      Assert.AreEqual(0, cell.AgeCategory, "Case 1 - Default value mismatch.")

      'check value assignment
      cell.AgeCategory = 1
      Assert.AreEqual(1, cell.AgeCategory, "Case 2 - New value mismatch.")

      'assign numeric value
      cell.AgeCategory = 2
      Assert.AreEqual(2, cell.AgeCategory, "Case 3 - New value mismatch.")

      'assign numeric value
      cell.AgeCategory = 3
      Assert.AreEqual(3, cell.AgeCategory, "Case 4 - New value mismatch.")

    End Sub


    '** CLASS PROPERTY TEST
    <Test()> Public Sub CalendarPeriod()

      'instantiate cell
      Dim cell As New HistoryCell()

      'check initial default value
      Assert.AreEqual(0, cell.CalendarPeriod, "Case 1 - Default value mismatch.")

      'check value assignment
      cell.CalendarPeriod = 1
      Assert.AreEqual(1, cell.CalendarPeriod, "Case 2 - New value mismatch.")

      'assign numeric value
      cell.CalendarPeriod = 2
      Assert.AreEqual(2, cell.CalendarPeriod, "Case 3 - New value mismatch.")

      'assign numeric value
      cell.CalendarPeriod = 3
      Assert.AreEqual(3, cell.CalendarPeriod, "Case 4 - New value mismatch.")

    End Sub


    '** CLASS PROPERTY TEST
    <Test()> Public Sub PersonDays()

      'instantiate cell
      Dim cell As New HistoryCell()

      'check initial default value
      Assert.AreEqual(0, cell.PersonDays, "Case 1 - Default value mismatch.")

      'check value assignment
      cell.PersonDays = 1
      Assert.AreEqual(1, cell.PersonDays, "Case 2 - New value mismatch.")

      'assign numeric value
      cell.PersonDays = 2
      Assert.AreEqual(2, cell.PersonDays, "Case 3 - New value mismatch.")

      'assign numeric value
      cell.PersonDays = 3
      Assert.AreEqual(3, cell.PersonDays, "Case 4 - New value mismatch.")

    End Sub


    '** CLASS METHOD TEST
    <Test()> Public Sub Load()

      Dim command As SqlCommand
      Dim cell As New HistoryCell()
      Dim reader As SqlDataReader

      'check that ArgumentNullException is thrown when reader is set to nothing
      Try
        ' Load must reject a Nothing reader with ArgumentNullException. If no exception is thrown,
        ' Assert.Fail ends the test.
        cell.Load(Nothing)
        Assert.Fail("Case 1 - expected ArgumentNullException")
      Catch ex As ArgumentNullException
        'if exception is not thrown the test will fail
      End Try

      ' Only the first row returned is loaded. Row order is not fixed, so the test only checks
      ' that some row arrived.
      command = mStudyConnection.CreateCommand
      command.CommandText = _
        "SELECT PersonID, CellID, CalPdId, AgeCatId, GroupID, PersonDays FROM HistoryCell"
      command.CommandType = CommandType.Text

      'load cell from data reader
      reader = command.ExecuteReader()
      Try
        ' If the HistoryCell table is empty, nothing is loaded and CellId stays at its default 0,
        ' so Case 2 fails. The test needs at least one row with a non-zero CellID.
        If reader.Read Then
          cell.Load(reader)
        End If

      Finally
        ' The reader is closed in Finally so the connection is released even if Load throws. A
        ' SqlConnection without multiple active result sets runs no other command while a reader
        ' is open.
        reader.Close()

      End Try

      Assert.AreNotEqual(0, cell.CellId, "Case 2 - data did not load into historyCell")

    End Sub


    '** CLASS METHOD TEST
    <Test()> Public Sub PrepareInsertCommand()

      'define command objects used by test
      Dim cell As New HistoryCell()
      Dim command As SqlCommand

      Try
        'attempt to prepare insert command without connection
        HistoryCell.PrepareInsertCommand(Nothing)
        Assert.Fail("Case 1 - ArgumentNullException expected.")

      Catch exArgumentNull As ArgumentNullException
        'if exception is not thrown the test will fail
      End Try

      'gen command
      command = HistoryCell.PrepareInsertCommand(mStudyConnection)

      'check that a command was created
      Assert.IsNotNull(command, "Case 2 - command null.")

    End Sub


    '** INSTANCE METHOD TEST
    <Test()> Public Sub Insert()

      'define command objects used by test
      Dim command As SqlCommand
      ' CellId 99 marks the test row. The same value is used to read the row back and to delete
      ' it.
      Dim cell As New HistoryCell()

      'assign values so that cell can be successfully inserted
      cell.CellId = 99
      cell.PersonId = "000000001"
      cell.CalendarPeriod = 1
      cell.AgeCategory = 1
      cell.PersonDays = 1
      cell.GroupId = 1

      Dim reader As SqlDataReader

      Try
        'attempt to call insert without passing in command
        cell.Insert(Nothing)
        Assert.Fail("Case 1 - ArgumentNullException expected.")

      Catch exArgumentNull As ArgumentNullException
        'if exception is not thrown the test will fail
      End Try

      command = HistoryCell.PrepareInsertCommand(mStudyConnection)
      cell.Insert(command)

      ' The prepared insert command is reused for the read-back by replacing its CommandText.
      command.CommandText = _
        "SELECT PersonID, CellID, CalPdId, AgeCatId, GroupID, PersonDays FROM HistoryCell where CellID = 99"
      reader = command.ExecuteReader()
      Try
        reader.Read()
        ' A fresh HistoryCell is loaded so the asserts see values read from the database, not the
        ' values assigned above.
        cell = New HistoryCell()
        cell.Load(reader)
      Finally
        reader.Close()

        'clean up database by removing known non production record
        command = New SqlCommand("Delete from HistoryCell where CellId = 99", mStudyConnection)
        ' Cleanup runs before the asserts. A failing Assert throws, so cleanup placed after the
        ' asserts would leave the CellID 99 row behind.
        command.ExecuteNonQuery()
      End Try

      Assert.AreEqual(99, cell.CellId, "Case 2 - CellId not saved")
      Assert.AreEqual("000000001", cell.PersonId, "Case 2 - PersonId not saved")

    End Sub

  End Class
End Namespace
