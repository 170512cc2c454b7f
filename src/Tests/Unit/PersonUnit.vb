' Tests the Person object with NUnit. Each property test builds a new Person, checks the default
' value, then assigns values and reads them back. The data-access tests read, insert, update and
' delete rows in the Person table through the mStudyConnection inherited from UnitTestFixture.
' Load, Insert and Update each take a SqlCommand built by the matching shared Prepare*Command
' method, so the tests follow the order a caller must use: prepare the command on the connection,
' then pass it to the instance method. Argument checks are Try blocks in which Assert.Fail runs
' only when the expected exception was not thrown.
Option Strict On
Option Explicit On 

Imports NUnit.Framework
Imports System.Data.SqlClient
Imports Ltas.Database
Imports Ltas.Objects

Namespace Tests.Unit
''' <summary>
''' The base fixture supplies the mStudyConnection, mSystemConnection and mStudy members used
''' throughout. None of them are declared in this class.
''' </summary>
<TestFixture()> _
Public Class PersonUnit
    Inherits UnitTestFixture

    ''' <summary>
    ''' Covers both constructors: the one with no arguments, and the one that builds a Person from
    ''' the current row of a SqlDataReader.
    ''' </summary>
    <Test()> _
    Public Sub PersonConstruction()
        Dim lCommand As SqlCommand
        Dim lPerson As Person
        Dim lReader As SqlDataReader
        
        'Case 1 - Test no-argument constructor.
        lPerson = New Person
        Assert.IsNotNull(lPerson, "Case 1 - null person returned.")
        
        'Case 2 - Test constructor with null reader.
        Try
            ' Casting Nothing to SqlDataReader makes the call bind to the reader constructor. If
            ' the constructor accepts a null reader, Assert.Fail is reached and reports it.
            lPerson = New Person(CType(Nothing, SqlDataReader))
            Assert.Fail("Case 2 - expected ArgumentNullException")
        Catch lError As ArgumentNullException 'expected
        End Try
        
        'Case 3 - Test constructor with valid reader.
        lCommand = mStudyConnection.CreateCommand
        ' This is the same column list used by the Load test and by the Insert and Update
        ' read-backs. Ordering by PersonID makes the first row the same on every run.
        lCommand.CommandText = _
            "SELECT PersonID, Name, GenCatID, RaceCatID, DOB, PYBeg, DLO, Deceased, GroupID, RejectReason FROM Person ORDER BY PersonID"
        lCommand.CommandType = CommandType.Text
        ' Needs at least one Person row. With an empty table lPerson is still the Case 1 object
        ' when the assertion runs.
        lReader = lCommand.ExecuteReader
        Try
            ' Read must return True before the row is handed to Person, because a new reader is
            ' positioned before the first row.
            If lReader.Read Then
                lPerson = New Person(lReader)
            End If
        Finally
            ' The reader is closed in Finally so the connection is free for the next command even
            ' if the constructor throws. By default a SqlConnection allows only one open reader at
            ' a time.
            lReader.Close()
        End Try
        Assert.IsNotNull(lPerson.Id, "Case 3 - data did not load into person")
    End Sub

    ''' <summary>
    ''' Id defaults to Nothing. The cases expect Nothing and String.Empty to be stored as two
    ''' distinct values, with no conversion in either direction.
    ''' </summary>
    <Test()> _
    Public Sub Id()
        Dim lPerson As Person

        lPerson = New Person
        Assert.AreEqual(Nothing, lPerson.Id, "Case 1 - Default value mismatch.")

        lPerson.Id = "TestId001"
        Assert.AreEqual("TestId001", lPerson.Id, "Case 2 - New value mismatch.")

        lPerson.Id = Nothing
        Assert.AreEqual(Nothing, lPerson.Id, "Case 3 - New value mismatch.")

        lPerson.Id = String.Empty
        Assert.AreEqual(String.Empty, lPerson.Id, "Case 4 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' RejectReason follows the same pattern as Id: it defaults to Nothing and keeps Nothing and
    ''' String.Empty apart.
    ''' </summary>
    <Test()> _
    Public Sub RejectReason()
        Dim lPerson As Person

        lPerson = New Person
        Assert.AreEqual(Nothing, lPerson.RejectReason, "Case 1 - Default value mismatch.")

        lPerson.RejectReason = "TestReason"
        Assert.AreEqual("TestReason", lPerson.RejectReason, "Case 2 - New value mismatch.")

        lPerson.RejectReason = Nothing
        Assert.AreEqual(Nothing, lPerson.RejectReason, "Case 3 - New value mismatch.")

        lPerson.RejectReason = String.Empty
        Assert.AreEqual(String.Empty, lPerson.RejectReason, "Case 4 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' Name is unlike Id and RejectReason because it starts as String.Empty. Case 3 still expects
    ''' Nothing to be kept as Nothing, not turned back into the empty default.
    ''' </summary>
    <Test()> _
    Public Sub Name()
        Dim lPerson As Person

        lPerson = New Person
        Assert.AreEqual(String.Empty, lPerson.Name, "Case 1 - Default value mismatch.")

        lPerson.Name = "TestName"
        Assert.AreEqual("TestName", lPerson.Name, "Case 2 - New value mismatch.")

        lPerson.Name = Nothing
        Assert.AreEqual(Nothing, lPerson.Name, "Case 3 - New value mismatch.")

        lPerson.Name = String.Empty
        Assert.AreEqual(String.Empty, lPerson.Name, "Case 4 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' A new Person is not marked deceased, and the flag can be switched on and off again.
    ''' </summary>
    <Test()> _
    Public Sub DeceasedFlag()
        Dim lPerson As Person

        lPerson = New Person
        Assert.AreEqual(False, lPerson.DeceasedFlag, "Case 1 - Default value mismatch.")

        lPerson.DeceasedFlag = True
        Assert.AreEqual(True, lPerson.DeceasedFlag, "Case 2 - New value mismatch.")

        lPerson.DeceasedFlag = False
        Assert.AreEqual(False, lPerson.DeceasedFlag, "Case 3 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' Dates default to Date.MinValue. Setting Date.MaxValue and then MinValue again shows the
    ''' setter accepts both ends of the Date range without clamping.
    ''' </summary>
    <Test()> _
    Public Sub BirthDate()
        Dim lPerson As Person
        Dim lNow As Date

        lPerson = New Person
        Assert.AreEqual(Date.MinValue, lPerson.BirthDate, "Case 1 - Default value mismatch.")

        lPerson.BirthDate = Date.MaxValue
        Assert.AreEqual(Date.MaxValue, lPerson.BirthDate, "Case 2 - New value mismatch.")

        ' Date.Now is captured once, so the value set and the value expected are the same down to
        ' the tick. The equality holds only if the property keeps full precision.
        lNow = Date.Now
        lPerson.BirthDate = lNow
        Assert.AreEqual(lNow, lPerson.BirthDate, "Case 3 - New value mismatch.")

        lPerson.BirthDate = Date.MinValue
        Assert.AreEqual(Date.MinValue, lPerson.BirthDate, "Case 4 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' Same four cases as BirthDate: MinValue default, MaxValue, the current time, and back to
    ''' MinValue.
    ''' </summary>
    <Test()> _
    Public Sub RiskBeginDate()
        Dim lPerson As Person
        Dim lNow As Date

        lPerson = New Person
        Assert.AreEqual(Date.MinValue, lPerson.RiskBeginDate, "Case 1 - Default value mismatch.")

        lPerson.RiskBeginDate = Date.MaxValue
        Assert.AreEqual(Date.MaxValue, lPerson.RiskBeginDate, "Case 2 - New value mismatch.")

        lNow = Date.Now
        lPerson.RiskBeginDate = lNow
        Assert.AreEqual(lNow, lPerson.RiskBeginDate, "Case 3 - New value mismatch.")

        lPerson.RiskBeginDate = Date.MinValue
        Assert.AreEqual(Date.MinValue, lPerson.RiskBeginDate, "Case 4 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' Same four cases as BirthDate, applied to the last observation date.
    ''' </summary>
    <Test()> _
    Public Sub LastObservationDate()
        Dim lPerson As Person
        Dim lNow As Date

        lPerson = New Person
        Assert.AreEqual(Date.MinValue, lPerson.LastObservationDate, "Case 1 - Default value mismatch.")

        lPerson.LastObservationDate = Date.MaxValue
        Assert.AreEqual(Date.MaxValue, lPerson.LastObservationDate, "Case 2 - New value mismatch.")

        lNow = Date.Now
        lPerson.LastObservationDate = lNow
        Assert.AreEqual(lNow, lPerson.LastObservationDate, "Case 3 - New value mismatch.")

        lPerson.LastObservationDate = Date.MinValue
        Assert.AreEqual(Date.MinValue, lPerson.LastObservationDate, "Case 4 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' The code defaults to 0, and the values 1 to 3 are stored exactly as given. No value outside
    ''' that range is tried, so the test makes no claim about validation.
    ''' </summary>
    <Test()> _
      Public Sub GenderCode()
        Dim lPerson As Person

        lPerson = New Person
        Assert.AreEqual(0, lPerson.GenderCode, "Case 1 - Default value mismatch.")

        lPerson.GenderCode = 1
        Assert.AreEqual(1, lPerson.GenderCode, "Case 2 - New value mismatch.")

        lPerson.GenderCode = 2
        Assert.AreEqual(2, lPerson.GenderCode, "Case 3 - New value mismatch.")

        lPerson.GenderCode = 3
        Assert.AreEqual(3, lPerson.GenderCode, "Case 4 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' Same pattern as GenderCode: default 0, and 1 to 3 stored unchanged.
    ''' </summary>
    <Test()> _
      Public Sub RaceCode()
        Dim lPerson As Person

        lPerson = New Person
        Assert.AreEqual(0, lPerson.RaceCode, "Case 1 - Default value mismatch.")

        lPerson.RaceCode = 1
        Assert.AreEqual(1, lPerson.RaceCode, "Case 2 - New value mismatch.")

        lPerson.RaceCode = 2
        Assert.AreEqual(2, lPerson.RaceCode, "Case 3 - New value mismatch.")

        lPerson.RaceCode = 3
        Assert.AreEqual(3, lPerson.RaceCode, "Case 4 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' Same pattern as GenderCode: default 0, and 1 to 3 stored unchanged.
    ''' </summary>
    <Test()> _
      Public Sub GroupId()
        Dim lPerson As Person

        lPerson = New Person
        Assert.AreEqual(0, lPerson.GroupId, "Case 1 - Default value mismatch.")

        lPerson.GroupId = 1
        Assert.AreEqual(1, lPerson.GroupId, "Case 2 - New value mismatch.")

        lPerson.GroupId = 2
        Assert.AreEqual(2, lPerson.GroupId, "Case 3 - New value mismatch.")

        lPerson.GroupId = 3
        Assert.AreEqual(3, lPerson.GroupId, "Case 4 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' Same pattern as GenderCode: default 0, and 1 to 3 stored unchanged.
    ''' </summary>
    <Test()> _
      Public Sub Line()
        Dim lPerson As Person

        lPerson = New Person
        Assert.AreEqual(0, lPerson.Line, "Case 1 - Default value mismatch.")

        lPerson.Line = 1
        Assert.AreEqual(1, lPerson.Line, "Case 2 - New value mismatch.")

        lPerson.Line = 2
        Assert.AreEqual(2, lPerson.Line, "Case 3 - New value mismatch.")

        lPerson.Line = 3
        Assert.AreEqual(3, lPerson.Line, "Case 4 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' A new Person comes with a non-null Histories collection, and the setter accepts Nothing.
    ''' FillHistoryGaps below treats a null Histories as an invalid state.
    ''' </summary>
    <Test()> _
    Public Sub Histories()
        Dim lPerson As Person
        
        lPerson = New Person
        Assert.IsNotNull(lPerson.Histories, "Case 1 - Default value mismatch.")
        
        lPerson.Histories = Nothing
        Assert.IsNull(lPerson.Histories, "Case 2 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' Outcomes, like Histories, starts non-null and can be set to Nothing.
    ''' </summary>
    <Test()> _
     Public Sub Outcomes()
        Dim lPerson As Person

        lPerson = New Person
        Assert.IsNotNull(lPerson.Outcomes, "Case 1 - Default value mismatch.")

        lPerson.Outcomes = Nothing
        Assert.IsNull(lPerson.Outcomes, "Case 2 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' Stratifiers, like Histories, starts non-null and can be set to Nothing.
    ''' </summary>
    <Test()> _
     Public Sub Stratifiers()
        Dim lPerson As Person

        lPerson = New Person
        Assert.IsNotNull(lPerson.Stratifiers, "Case 1 - Default value mismatch.")

        lPerson.Stratifiers = Nothing
        Assert.IsNull(lPerson.Stratifiers, "Case 2 - New value mismatch.")
    End Sub

    ''' <summary>
    ''' Load has two overloads. One fills the object from an already positioned reader. The other
    ''' runs a prepared load command for a PersonID string.
    ''' </summary>
    <Test()> _
    Public Sub Load()
        Dim lCommand As SqlCommand
        Dim lReader As SqlDataReader
        Dim lPerson As Person

        'Case 1 - Test the Load method with a null reader.
        lPerson = New Person
        Try
            ' The cast selects the reader overload, which must reject Nothing.
            lPerson.Load(CType(Nothing, SqlDataReader))
            Assert.Fail("Case 1 - expected ArgumentNullException")
        Catch lError As ArgumentNullException 'expected
        End Try

        'Case 2 - Test the Load method with a valid reader.
        lCommand = mStudyConnection.CreateCommand
        lCommand.CommandText = _
              "SELECT PersonID, Name, GenCatID, RaceCatID, DOB, PYBeg, DLO, Deceased, GroupID, RejectReason FROM Person ORDER BY PersonID"
        lCommand.CommandType = CommandType.Text
        ' Same read-and-close pattern as the constructor test, so the connection is free again
        ' before Case 4 runs its own command.
        lReader = lCommand.ExecuteReader
        Try
            If lReader.Read Then
                lPerson.Load(lReader)
            End If
        Finally
            lReader.Close()
        End Try
        ' This passes only if the row with the lowest PersonID has Name TEST1. If the table is
        ' empty, Name stays String.Empty and the assertion fails.
        Assert.AreEqual("TEST1", lPerson.Name, "Case 2 - data did not load into person")

        'Case 3 - Test the Load method with a null command.
        Try
            ' The cast selects the command overload. Without it, a bare Nothing would match either
            ' overload.
            lPerson.Load(CType(Nothing, SqlCommand), "000000001")
            Assert.Fail("Case 3 - expected ArgumentNullException")
        Catch lError As ArgumentNullException 'expected
        End Try

        'Case 4 - Test the Load method with a valid command.
        lCommand = Person.PrepareLoadCommand(mStudyConnection)
        lPerson.Load(lCommand, "000000001")
        Assert.AreEqual("TEST1", lPerson.Name, "Case 4 - data did not load into person")
    End Sub


    ''' <summary>
    ''' Each Prepare*Command method is shared, takes the connection, and must throw
    ''' ArgumentNullException for Nothing. The normal case checks only that a command comes back,
    ''' not what it contains.
    ''' </summary>
    <Test()> _
      Public Sub PrepareInsertCommand()
        Dim lCommand As SqlCommand
        Dim lPerson As Person

        'Case 1 - Test null connection.
        lPerson = New Person
        Try
            Person.PrepareInsertCommand(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch lError As ArgumentNullException
            'expected
        End Try

        'Case 2 - normal case.
        lCommand = Person.PrepareInsertCommand(mStudyConnection)
        Assert.IsNotNull(lCommand, "Case 2 - command null.")
    End Sub

    ''' <summary>
    ''' Same null-then-normal pattern as PrepareInsertCommand, this time for the load command.
    ''' </summary>
    <Test()> _
      Public Sub PrepareLoadCommand()
        Dim lCommand As SqlCommand
        Dim lPerson As Person

        'Case 1 - Test null connection.
        lPerson = New Person
        Try
            Person.PrepareLoadCommand(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch lError As ArgumentNullException
            'expected
        End Try

        'Case 2 - normal case.
        lCommand = Person.PrepareLoadCommand(mStudyConnection)
        Assert.IsNotNull(lCommand, "Case 2 - command null.")
    End Sub

    ''' <summary>
    ''' Same null-then-normal pattern as PrepareInsertCommand, this time for the update command.
    ''' </summary>
    <Test()> _
      Public Sub PrepareUpdateCommand()
        Dim lCommand As SqlCommand
        Dim lPerson As Person

        'Case 1 - Test null connection.
        lPerson = New Person
        Try
            Person.PrepareUpdateCommand(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch lError As ArgumentNullException
            'expected
        End Try

        'Case 2 - normal case.
        lCommand = Person.PrepareUpdateCommand(mStudyConnection)
        Assert.IsNotNull(lCommand, "Case 2 - command null.")
    End Sub

    ''' <summary>
    ''' Inserts a temporary Person, reads the row back with a plain query, deletes it, then checks
    ''' Id and BirthDate.
    ''' </summary>
    <Test()> _
    Public Sub Insert()
        Dim lCommand As SqlCommand
        Dim lPerson As Person
        Dim lReader As SqlDataReader
        Dim lError As ArgumentNullException

        lPerson = New Person
        ' 000000099 is the temporary key that is deleted below. RiskBeginDate is copied from
        ' BirthDate, so both columns receive 1999-01-01.
        lPerson.Id = "000000099"
        lPerson.BirthDate = CDate("1999-01-01")
        lPerson.LastObservationDate = CDate("2002-12-31")
        lPerson.RiskBeginDate = lPerson.BirthDate

        'Case 1 - Test the Insert method with a null command.
        Try
            ' The Catch below names the local lError, declared As ArgumentNullException. So only
            ' that exception type is treated as expected, and any other exception fails the test.
            lPerson.Insert(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch lError
            'expected
        End Try

        'Setup the command object.
        lCommand = Person.PrepareInsertCommand(mStudyConnection)

        'Case 2 - Test the Insert method with a valid command.
        lPerson.Insert(lCommand)

        'Reload the command and retrieve the object to test the save.
        lCommand = New SqlCommand( _
            "Select PersonID, Name, GenCatID, RaceCatID, DOB, PYBeg, DLO, Deceased, GroupID, RejectReason " & _
            "FROM Person WHERE PersonID = '000000099'", _
            mStudyConnection)
        ' The row is read back with an ad hoc SELECT rather than Load, so the check does not
        ' depend on the load command. Read is assumed to find the row that was just inserted.
        lReader = lCommand.ExecuteReader
        lReader.Read()

        lPerson = New Person(lReader)
        lReader.Close()

        ' The delete runs before the assertions, so a failing assertion does not leave PersonID
        ' 000000099 behind. The Update test inserts the same key.
        lCommand = New SqlCommand( _
            "Delete from Person where PersonID = '000000099'", _
            mStudyConnection)
        lCommand.ExecuteNonQuery()

        Assert.AreEqual("000000099", lPerson.Id, "Case 2 - Id not saved")
        Assert.AreEqual(CDate("1999-01-01"), lPerson.BirthDate, "Case 2 - OccurrenceDate not saved")
    End Sub


    ''' <summary>
    ''' Update needs an existing row, so the Person is first inserted with BirthDate 1999-01-01 and
    ''' then changed to 1999-12-31. Reading back 1999-12-31 shows the update command wrote the new
    ''' value, not the inserted one.
    ''' </summary>
    <Test()> _
    Public Sub Update()
        Dim lCommand As SqlCommand
        Dim lPerson As Person
        Dim lReader As SqlDataReader
        Dim lError As ArgumentNullException

        lPerson = New Person
        lPerson.Id = "000000099"
        lPerson.BirthDate = CDate("1999-01-01")
        lPerson.LastObservationDate = CDate("2002-12-31")
        lPerson.RiskBeginDate = lPerson.BirthDate

        'Setup the command object.
        lCommand = Person.PrepareInsertCommand(mStudyConnection)

        ' This insert creates the row that the update command changes later. Both commands work on
        ' the same in-memory lPerson.
        lPerson.Insert(lCommand)

        'Case 1 - Test the Update method with a null command.
        Try
            ' As in Insert, Catch lError catches only the ArgumentNullException type it was
            ' declared with.
            lPerson.Update(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch lError
            'expected
        End Try

        'Now make a change so we have something to update.
        lPerson.BirthDate = CDate("1999-12-31")

        'Setup the update command object.
        lCommand = Person.PrepareUpdateCommand(mStudyConnection)

        'Case 2 - Test the Update method with a valid command.
        lPerson.Update(lCommand)

        'Reload the command and retrieve the object to test the save.
        lCommand = New SqlCommand( _
            "Select PersonID, Name, GenCatID, RaceCatID, DOB, PYBeg, DLO, Deceased, GroupID, RejectReason " & _
            "FROM Person WHERE PersonID = '000000099'", _
            mStudyConnection)
        lReader = lCommand.ExecuteReader
        lReader.Read()
        lPerson = New Person(lReader)
        lReader.Close()

        'Delete the temporary record.
        lCommand = New SqlCommand("Delete from Person where PersonID = '000000099'", mStudyConnection)
        ' The temporary row is removed before asserting, as in Insert, so the key is free for the
        ' next run.
        lCommand.ExecuteNonQuery()

        Assert.AreEqual(CDate("1999-12-31"), lPerson.BirthDate, "Case 2 - OccurrenceDate not saved")
    End Sub

    ''' <summary>
    ''' A default Person, with no fields set, must still export a non-null, non-empty string.
    ''' </summary>
    <Test()> _
    Public Sub ExportXml()
        'NOTE: ExportXml() is actually tested during the MigratorUnit tests,
        'so the test here just does basic checking.

        Dim lPerson As Person
        Dim lResult As String

        lPerson = New Person()
        lResult = lPerson.ExportXml()
        Assert.IsNotNull(lResult, "Case 1 - null result.")
        Assert.AreNotEqual(0, lResult.Length, "Case 1 - empty result.")
    End Sub


    <Test()> _
    Public Sub ImportXml()
        'NOTE: ImportXml() is actually tested during the MigratorUnit tests,
        'so the test here just does basic checking.

        Dim lXml As String
        Dim lResult As Person

        lXml = "<Person><ID>TEST003</ID><Name>TestName</Name></Person>"
        ' The XML supplies only the ID and Name elements. The test checks that they map to Id and
        ' Name and leaves all other fields unchecked.
        lResult = CType(Person.ImportXml(lXml), Person)
        Assert.IsNotNull(lResult, "Case 1 - null result.")
        Assert.AreEqual("TEST003", lResult.Id, "Case 1 - Id mismatch.")
        Assert.AreEqual("TestName", lResult.Name, "Case 1 - Name mismatch.")
    End Sub

    ''' <summary>
    ''' Each case passes Nothing for exactly one of the four arguments (connection, stratifiers,
    ''' databases, study) while the others are valid, so each null check is reached on its own.
    ''' Validation is given the system connection, not the study connection.
    ''' </summary>
    <Test()> _
    Public Sub GetFailedValidations()
        Dim lObject As Person
        Dim lStratifiers As FixedStratifierCollection
        Dim lDatabases As Hashtable

        'Setup for the test.
        lObject = New Person
        lStratifiers = New FixedStratifierCollection
        lDatabases = New Hashtable

        'Case 1 - null connection.
        Try
            lObject.GetFailedValidations( _
                Nothing, _
                lStratifiers, _
                lDatabases, _
                mStudy)
            Assert.Fail("Case 1 - ArgumentNullException expected")
        Catch lError As ArgumentNullException 'expected
        End Try

        'Case 2 - null stratifiers.
        Try
            lObject.GetFailedValidations( _
                mSystemConnection, _
                Nothing, _
                lDatabases, _
                mStudy)
            Assert.Fail("Case 2 - ArgumentNullException expected")
        Catch lError As ArgumentNullException 'expected
        End Try

        'Case 3 - null databases.
        Try
            lObject.GetFailedValidations( _
                mSystemConnection, _
                lStratifiers, _
                Nothing, _
                mStudy)
            Assert.Fail("Case 3 - ArgumentNullException expected")
        Catch lError As ArgumentNullException 'expected
        End Try

        'Case 4 - null study.
        Try
            lObject.GetFailedValidations( _
                mSystemConnection, _
                lStratifiers, _
                lDatabases, _
                Nothing)
            Assert.Fail("Case 4 - ArgumentNullException expected")
        Catch lError As ArgumentNullException 'expected
        End Try
    End Sub

    <Test()> _
    Public Sub GetTransforms()
        Dim lObject As Person

        'Setup for the test.
        lObject = New Person

        'Case 1 - null connection.
        Try
            ' GetTransforms is shared and follows the same one-null-at-a-time pattern for the
            ' connection and the study.
            Person.GetTransforms( _
                Nothing, _
                mStudy)
            Assert.Fail("Case 1 - ArgumentNullException expected")
        Catch lError As ArgumentNullException 'expected
        End Try

        'Case 2 - null study.
        Try
            Person.GetTransforms( _
                mSystemConnection, _
                Nothing)
            Assert.Fail("Case 2 - ArgumentNullException expected")
        Catch lError As ArgumentNullException 'expected
        End Try
    End Sub

    ''' <summary>
    ''' Both Hashtable-type arguments must be non-null, or ArgumentNullException is thrown. With
    ''' valid arguments, a null Histories gives InvalidOperationException.
    ''' </summary>
    <Test()> _
    Public Sub FillHistoryGaps()
        Dim lObject As Person

        'Setup for the test.
        lObject = New Person

        'Case 1 - Null from databases.
        Try
            lObject.FillHistoryGaps(Nothing, New Hashtable, 1)
            Assert.Fail("Case 1 - ArgumentNullException expected")
        Catch lError As ArgumentNullException 'expected
        End Try

        'Case 2 - Null to databases.
        Try
            lObject.FillHistoryGaps(mStudy.ImportOptions, Nothing, 1)
            Assert.Fail("Case 2 - ArgumentNullException expected")
        Catch lError As ArgumentNullException 'expected
        End Try

        'Case 3 - invalid operation.
        Try
            ' Histories is cleared inside the Try so the call sees the invalid state. Without
            ' this, the default non-null collection would let the call succeed and Assert.Fail
            ' would run.
            lObject.Histories = Nothing
            lObject.FillHistoryGaps(mStudy.ImportOptions, New Hashtable, 1)
            Assert.Fail("Case 3 - InvalidOperationException expected")
        Catch lError As InvalidOperationException 'expected
        End Try

        'Case 4 - normal case.
        lObject.Histories = New ArrayList
        lObject.FillHistoryGaps(mStudy.ImportOptions, New Hashtable, 1)
    End Sub
End Class
End Namespace
