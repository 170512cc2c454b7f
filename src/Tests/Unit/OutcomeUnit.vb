' Tests the Outcome class against a live study database through mStudyConnection, and through
' mSystemConnection for validation. Property tests check the value of a new instance and that
' assignments read back unchanged. Loading tests read the first Outcome row with a SqlDataReader
' and build or fill an object from it. The Insert and Update tests write a row tagged with
' MinorCauseID 99, read it back through a fresh reader, and then delete every row with that tag
' before asserting. The Prepare*Command methods and each null argument are checked for
' ArgumentNullException.
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports NUnit.Framework

Imports Ltas.Objects

Namespace Tests.Unit

  ''' <summary>
  ''' Each test builds its own Outcome, so tests share only the database connections and the rows in
  ''' the Outcome table.
  ''' </summary>
  <TestFixture()> _
  Public Class OutcomeUnit
    Inherits UnitTestFixture

    <Test()> _
    Public Sub OutcomeConstruction()
      Dim outcome As New Outcome()
      Assert.IsNotNull(outcome, "Case 1 - null outcome returned.")

      Try
        ' Nothing must raise ArgumentNullException. The empty Catch swallows only that type, so
        ' any other exception still fails the test, and outcome keeps the instance from Case 1.
        outcome = New Outcome(Nothing)
        Assert.Fail("Case 2 - expected ArgumentNullException")
      Catch ex As ArgumentNullException
      End Try

      Dim sqlCommand As SqlCommand
      ' ExecuteReader below needs mStudyConnection to be open already, because the test never
      ' opens it.
      sqlCommand = mStudyConnection.CreateCommand
      ' Ordering by OutcomeID makes the first row read the same one on every run.
      sqlCommand.CommandText = "SELECT OutcomeID, PersonID, OccurrenceDate, " & _
        "MinorCauseID, Terminal, Underlying, CellID " & _
        "FROM Outcome " & _
        "ORDER BY OutcomeID"
      sqlCommand.CommandType = CommandType.Text

      Dim reader As SqlDataReader
      reader = sqlCommand.ExecuteReader

      Try
        ' Case 3 relies on the Outcome table holding at least one row with a PersonID. With no
        ' row, outcome keeps the default instance, whose PersonId is Nothing.
        If reader.Read Then
          outcome = New Outcome(reader)
        End If
      Finally
        ' Closing in Finally releases the connection even if the constructor throws, so later
        ' commands on the same connection can run while no other reader is open.
        reader.Close()
      End Try

      Assert.IsNotNull(outcome.PersonId, "Case 3 - data did not load into outcome")
    End Sub

    <Test()> _
    Public Sub PersonId()
      Dim outcome As New Outcome()
      ' A new Outcome starts with PersonId Nothing, while a new PersonStratifier starts with
      ' String.Empty.
      Assert.AreEqual(Nothing, outcome.PersonId, "Case 1 - Default value mismatch.")

      outcome.PersonId = "TestId001"
      Assert.AreEqual("TestId001", outcome.PersonId, "Case 2 - New value mismatch.")

      ' Cases 3 and 4 show that the setter stores Nothing and String.Empty as given, without
      ' turning one into the other.
      outcome.PersonId = Nothing
      Assert.AreEqual(Nothing, outcome.PersonId, "Case 3 - New value mismatch.")

      outcome.PersonId = String.Empty
      Assert.AreEqual(String.Empty, outcome.PersonId, "Case 4 - New value mismatch.")
    End Sub

    <Test()> _
    Public Sub OccurrenceDate()
      Dim outcome As New Outcome()
      ' Date is a value type, so the unset value is Date.MinValue. Cases 2 and 4 cover both ends
      ' of the Date range.
      Assert.AreEqual(Date.MinValue, outcome.OccurrenceDate, "Case 1 - Default value mismatch.")

      outcome.OccurrenceDate = Date.MaxValue
      Assert.AreEqual(Date.MaxValue, outcome.OccurrenceDate, "Case 2 - New value mismatch.")

      ' Date.Now carries ticks below one second, so exact equality shows that the property keeps
      ' the full value without rounding.
      Dim occurrenceDate As Date = Date.Now
      outcome.OccurrenceDate = occurrenceDate
      Assert.AreEqual(occurrenceDate, outcome.OccurrenceDate, "Case 3 - New value mismatch.")

      outcome.OccurrenceDate = Date.MinValue
      Assert.AreEqual(Date.MinValue, outcome.OccurrenceDate, "Case 4 - New value mismatch.")
    End Sub

    <Test()> _
    Public Sub CellId()
      Dim outcome As New Outcome()
      ' Integer properties start at 0, and the next cases only check that each assignment reads
      ' back.
      Assert.AreEqual(0, outcome.CellId, "Case 1 - Default value mismatch.")

      outcome.CellId = 1
      Assert.AreEqual(1, outcome.CellId, "Case 2 - New value mismatch.")

      outcome.CellId = 2
      Assert.AreEqual(2, outcome.CellId, "Case 3 - New value mismatch.")

      outcome.CellId = 3
      Assert.AreEqual(3, outcome.CellId, "Case 4 - New value mismatch.")
    End Sub

    <Test()> _
    Public Sub DiseaseCode()
      Dim outcome As New Outcome()
      Assert.AreEqual(0, outcome.DiseaseCode, "Case 1 - Default value mismatch.")

      outcome.DiseaseCode = 1
      Assert.AreEqual(1, outcome.DiseaseCode, "Case 2 - New value mismatch.")

      outcome.DiseaseCode = 2
      Assert.AreEqual(2, outcome.DiseaseCode, "Case 3 - New value mismatch.")

      outcome.DiseaseCode = 3
      Assert.AreEqual(3, outcome.DiseaseCode, "Case 4 - New value mismatch.")
    End Sub

    <Test()> _
    Public Sub Line()
      Dim outcome As New Outcome()
      Assert.AreEqual(0, outcome.Line, "Case 1 - Default value mismatch.")

      outcome.Line = 1
      Assert.AreEqual(1, outcome.Line, "Case 2 - New value mismatch.")

      outcome.Line = 2
      Assert.AreEqual(2, outcome.Line, "Case 3 - New value mismatch.")

      outcome.Line = 3
      Assert.AreEqual(3, outcome.Line, "Case 4 - New value mismatch.")
    End Sub

    <Test()> _
    Public Sub TerminalFlag()
      Dim outcome As New Outcome()
      ' Both flags start False. Setting True and then False shows that the value can be cleared
      ' again once set.
      Assert.AreEqual(False, outcome.TerminalFlag, "Case 1 - Default value mismatch.")

      outcome.TerminalFlag = True
      Assert.AreEqual(True, outcome.TerminalFlag, "Case 2 - New value mismatch.")

      outcome.TerminalFlag = False
      Assert.AreEqual(False, outcome.TerminalFlag, "Case 3 - New value mismatch.")
    End Sub

    <Test()> _
    Public Sub UnderlyingFlag()
      Dim outcome As New Outcome()
      Assert.AreEqual(False, outcome.UnderlyingFlag, "Case 1 - Default value mismatch.")

      outcome.UnderlyingFlag = True
      Assert.AreEqual(True, outcome.UnderlyingFlag, "Case 2 - New value mismatch.")

      outcome.UnderlyingFlag = False
      Assert.AreEqual(False, outcome.UnderlyingFlag, "Case 3 - New value mismatch.")
    End Sub

    <Test()> _
    Public Sub Load()
      Dim outcome As New Outcome()
      Try
        ' Load is checked for a null reader before any database work is done.
        outcome.Load(Nothing)
        Assert.Fail("Case 1 - expected ArgumentNullException")
      Catch ex As ArgumentNullException
      End Try

      Dim sqlCommand As SqlCommand = mStudyConnection.CreateCommand
      sqlCommand.CommandText = "SELECT OutcomeID, PersonID, OccurrenceDate, " & _
        "MinorCauseID, Terminal, Underlying, CellID " & _
        "FROM Outcome " & _
        "ORDER BY OutcomeID"
      sqlCommand.CommandType = CommandType.Text

      Dim reader As SqlDataReader
      reader = sqlCommand.ExecuteReader

      Try
        ' Load fills an existing instance from the reader's current row, so Read must succeed
        ' first. Case 2 then needs a row with a PersonID.
        If reader.Read Then
          outcome.Load(reader)
        End If
      Finally
        reader.Close()
      End Try

      Assert.IsNotNull(outcome.PersonId, "Case 2 - data did not load into outcome")
    End Sub

    <Test()> _
    Public Sub PrepareInsertCommand()
      Dim testOutcome As New Outcome()
      Try
        ' The local is named testOutcome so that Outcome here names the class. VB names ignore
        ' case, so a local called outcome would be found first.
        Outcome.PrepareInsertCommand(Nothing)
        Assert.Fail("Case 1 - ArgumentNullException expected.")
      Catch ex As ArgumentNullException
      End Try

      Dim sqlCommand As SqlCommand
      ' Only a non-null result is checked. The command's text and parameters are not examined, and
      ' the command is not executed.
      sqlCommand = Outcome.PrepareInsertCommand(mStudyConnection)
      Assert.IsNotNull(sqlCommand, "Case 2 - command null.")
    End Sub

    <Test()> _
    Public Sub PrepareLoadCommand()
      Dim testOutcome As New Outcome()
      Try
        Outcome.PrepareLoadCommand(Nothing)
        Assert.Fail("Case 1 - ArgumentNullException expected.")
      Catch ex As ArgumentNullException
      End Try

      Dim sqlCommand As SqlCommand
      sqlCommand = Outcome.PrepareLoadCommand(mStudyConnection)
      Assert.IsNotNull(sqlCommand, "Case 2 - command null.")
    End Sub

    <Test()> _
    Public Sub PrepareUpdateCommand()
      Dim testOutcome As New Outcome()
      Try
        Outcome.PrepareUpdateCommand(Nothing)
        Assert.Fail("Case 1 - ArgumentNullException expected.")
      Catch ex As ArgumentNullException
      End Try

      Dim sqlCommand As SqlCommand
      sqlCommand = Outcome.PrepareUpdateCommand(mStudyConnection)
      Assert.IsNotNull(sqlCommand, "Case 2 - command null.")
    End Sub

    <Test()> _
    Public Sub Insert()
      Dim testOutcome As New Outcome()
      testOutcome.PersonId = "000000001"
      testOutcome.OccurrenceDate = New Date(1999, 1, 1)
      ' The later SELECT and DELETE find this row by MinorCauseID = 99, so the test relies on
      ' DiseaseCode being stored in that column. Any existing rows with that value would also be
      ' read or deleted.
      testOutcome.DiseaseCode = 99
      testOutcome.CellId = 1

      Try
        ' The null guard is tested before a real command exists, so this case never touches the
        ' table.
        testOutcome.Insert(Nothing)
        Assert.Fail("Case 1 - ArgumentNullException expected.")
      Catch ex As ArgumentNullException
      End Try

      Dim sqlCommand As SqlCommand
      sqlCommand = Outcome.PrepareInsertCommand(mStudyConnection)

      testOutcome.Insert(sqlCommand)

      ' The insert command object is reused for the read-back by replacing its text.
      sqlCommand.CommandText = "SELECT OutcomeID, PersonID, OccurrenceDate, " & _
      "MinorCauseID, Terminal, Underlying, CellID " & _
      "FROM Outcome " & _
      "WHERE MinorCauseID = 99"

      Dim reader As SqlDataReader

      reader = sqlCommand.ExecuteReader
      ' The check assumes this insert is the only row with MinorCauseID 99, because the first
      ' matching row is the one loaded.
      reader.Read()
      testOutcome = New Outcome(reader)
      reader.Close()

      ' cleanup
      sqlCommand = New SqlCommand("Delete from Outcome where MinorCauseID = 99", mStudyConnection)
      sqlCommand.ExecuteNonQuery()

      ' The assertion comes after the delete, so a failing check does not leave the test row in
      ' the table.
      Assert.AreEqual("000000001", testOutcome.PersonId, "Case 2 - PersonId not saved")
    End Sub

    <Test()> _
    Public Sub Update()
      Dim testOutcome As New Outcome()
      testOutcome.PersonId = "000000001"
      testOutcome.OccurrenceDate = New Date(1999, 1, 1)
      testOutcome.DiseaseCode = 99
      testOutcome.CellId = 1

      Dim sqlCommand As SqlCommand
      sqlCommand = Outcome.PrepareInsertCommand(mStudyConnection)
      ' This Insert only supplies a row to update, and its own behaviour is covered by the Insert
      ' test.
      testOutcome.Insert(sqlCommand)

      sqlCommand = New SqlCommand("SELECT OutcomeID, PersonID, OccurrenceDate, " & _
        "MinorCauseID, Terminal, Underlying, CellID " & _
        "FROM Outcome " & _
        "WHERE MinorCauseID = 99", mStudyConnection)
      Dim reader As SqlDataReader
      reader = sqlCommand.ExecuteReader
      reader.Read()
      ' Rebuilding from the stored row means Update works on an object loaded from the table,
      ' rather than one built only from the properties set above.
      testOutcome = New Outcome(reader)
      reader.Close()

      Try
        testOutcome.Update(Nothing)
        Assert.Fail("Case 1 - ArgumentNullException expected.")
      Catch ex As ArgumentNullException
      End Try

      ' Only OccurrenceDate changes from the inserted value, so Case 2 can pass only if Update
      ' wrote the new value.
      testOutcome.OccurrenceDate = New Date(1999, 12, 31)

      sqlCommand = Outcome.PrepareUpdateCommand(mStudyConnection)
      testOutcome.Update(sqlCommand)

      sqlCommand = New SqlCommand("SELECT OutcomeID, PersonID, OccurrenceDate, " & _
        "MinorCauseID, Terminal, Underlying, CellID " & _
        "FROM Outcome " & _
        "WHERE MinorCauseID = 99", mStudyConnection)
      ' A fresh reader and a new object confirm that the change reached the table and is not just
      ' held in memory.
      reader = sqlCommand.ExecuteReader
      reader.Read()
      testOutcome = New Outcome(reader)
      reader.Close()

      ' cleanup after update
      sqlCommand = New SqlCommand("Delete from Outcome where MinorCauseID = 99", mStudyConnection)
      sqlCommand.ExecuteNonQuery()

      ' As in Insert, the row is deleted before this check runs.
      Assert.AreEqual(New Date(1999, 12, 31), testOutcome.OccurrenceDate, "Case 2 - OccurrenceDate not saved")
    End Sub

    <Test()> _
    Public Sub ExportXml()
      Dim outcome As New Outcome()

      Dim xml As String
      ' An instance holding only default values must still produce non-empty XML.
      xml = outcome.ExportXml()
      Assert.IsNotNull(xml, "Case 1 - null result.")
      Assert.AreNotEqual(0, xml.Length, "Case 1 - empty result.")
    End Sub

    <Test()> _
    Public Sub GetFailedValidations()
      Dim outcome As New Outcome()
      Dim person As New Person()

      Try
        ' Each call passes Nothing in one position and valid values in the others, so every
        ' argument's null check is shown on its own. The connection passed here is
        ' mSystemConnection, not mStudyConnection.
        outcome.GetFailedValidations(Nothing, mStudy, person)
        Assert.Fail("Case 1 - ArgumentNullException expected")
      Catch ex As ArgumentNullException
      End Try

      Try
        outcome.GetFailedValidations(mSystemConnection, Nothing, person)
        Assert.Fail("Case 2 - ArgumentNullException expected")
      Catch ex As ArgumentNullException
      End Try

      Try
        outcome.GetFailedValidations(mSystemConnection, mStudy, Nothing)
        Assert.Fail("Case 3 - ArgumentNullException expected")
      Catch ex As ArgumentNullException
      End Try
    End Sub

    <Test()> _
    Public Sub GetTransforms()
      Dim testOutcome As New Outcome()
      Dim person As New Person()

      Try
        ' GetTransforms is called on the class with the same connection and study pair, and only
        ' its null guards are checked, not its result.
        Outcome.GetTransforms(Nothing, mStudy)
        Assert.Fail("Case 1 - ArgumentNullException expected")
      Catch ex As ArgumentNullException
      End Try

      Try
        Outcome.GetTransforms(mSystemConnection, Nothing)
        Assert.Fail("Case 2 - ArgumentNullException expected")
      Catch ex As ArgumentNullException
      End Try
    End Sub

  End Class
End Namespace
