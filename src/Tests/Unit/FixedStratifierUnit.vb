' Tests FixedStratifier against the study database through the open mStudyConnection inherited
' from UnitTestFixture. Each test checks one member: property defaults and round-trips on a fresh
' instance, ArgumentNullException guards, and database round-trips. The Insert and Update tests
' write a row with StratifierId 99, read it back through the reader constructor and delete it.
' Several tests need existing data: a FixedStratifier table whose first row has a nonzero id, and
' stratifier 1 having exactly one distinct category whose description is "West".
#Region " Imports "

Imports Ltas.Objects
Imports Ltas.Database
Imports System.Data
Imports System.Data.SqlClient
Imports NUnit.Framework

#End Region

Namespace Tests.Unit

''' <summary>
''' Every database test shares one connection, so each reader must be closed before the next command
''' on it runs.
''' </summary>
<TestFixture()> Public Class FixedStratifierUnit
    Inherits UnitTestFixture

    <Test()> Public Sub FixedStratifierConstruction()

        Dim testStratifier As FixedStratifier

#Region " Case 1: default construction "

        '   Case Description
        '   Setup:  none
        '   Action: construct fixedStratifier
        '   Assert: must not be null

        testStratifier = New FixedStratifier()
        Assert.IsNotNull(testStratifier, "Case 1 - null fixedStratifier returned.")

#End Region

#Region " Case 2 - argument exceptions "

        '   Case Description
        '   Setup:  none
        '   Action: construct fixedStratifier using null command
        '   Assert: must throw ArgumentNullException

        Try
            ' The constructor must throw before the assignment completes, so testStratifier still
            ' holds the Case 1 instance afterwards.
            testStratifier = New FixedStratifier(Nothing)
            Assert.Fail("Case 2 - expected ArgumentNullException")
        Catch argExc As ArgumentNullException
            'this is success
        End Try

#End Region

#Region " Case 3: construct using valid reader "

        '   Case Description
        '   Setup:  open reader to get data
        '   Action: construct and populate fixed stratifier
        '   Assert: destination field must not be null

        Dim cmd As SqlCommand
        Dim rdr As SqlDataReader

        cmd = mStudyConnection.CreateCommand
        ' The reader constructor and Load are given rows with these four columns in this order,
        ' the same list the Insert and Update tests select back.
        cmd.CommandText = "SELECT StratifierID, Name, Description, Stratify FROM FixedStratifier"
        cmd.CommandType = CommandType.Text

        rdr = cmd.ExecuteReader()
        Try

            ' If the table is empty, testStratifier keeps the default instance from Case 1 with Id
            ' 0. The assert then fails with its message rather than throwing a null reference.
            If rdr.Read Then
                testStratifier = New FixedStratifier(rdr)
            End If

        Finally
            ' Closing in Finally matters because an open SqlDataReader blocks other commands on
            ' the same connection unless multiple active result sets is enabled. Later tests reuse
            ' mStudyConnection.
            rdr.Close()
        End Try
        Assert.AreNotEqual(0, testStratifier.Id, "Case 3 - data did not load into fixedStratifier")

#End Region

    End Sub

    <Test()> Public Sub Id()

        Dim testStratifier As FixedStratifier

        '   Case Description
        '   Setup:  empty fixed stratifier instance
        '   Action: get & set property
        '   Assert: value should be retained

        testStratifier = New FixedStratifier()

#Region " Case 1: default value "

        ' A fresh instance reports Id 0, the value the load tests treat as "nothing was read".
        Assert.AreEqual(0, testStratifier.Id, "Case 1 - Default value mismatch.")
#End Region
#Region " Case 2: 1 "

        testStratifier.Id = 1
        Assert.AreEqual(1, testStratifier.Id, "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: 2 "

        testStratifier.Id = 2
        Assert.AreEqual(2, testStratifier.Id, "Case 3 - New value mismatch.")

#End Region
#Region " Case 4: 3 "

        testStratifier.Id = 3
        Assert.AreEqual(3, testStratifier.Id, "Case 4 - New value mismatch.")

#End Region

    End Sub

    <Test()> Public Sub Name()

        Dim testStratifier As FixedStratifier

        '   Case Description
        '   Setup:  empty fixed stratifier instance
        '   Action: get & set property
        '   Assert: value should be retained

        testStratifier = New FixedStratifier()

#Region " Case 1: default value "

        ' Name starts as String.Empty rather than Nothing, so ToString and Name defaults differ
        ' from Gender's.
        Assert.AreEqual(String.Empty, testStratifier.Name, "Case 1 - Default value mismatch.")

#End Region
#Region " Case 2: Valid Description "

        testStratifier.Name = "Test Name"
        Assert.AreEqual("Test Name", testStratifier.Name, "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: Nothing "

        testStratifier.Name = Nothing
        ' Nothing is stored as given and not turned into an empty string.
        Assert.AreEqual(Nothing, testStratifier.Name, "Case 3 - New value mismatch.")

#End Region

#Region " Case 4: Empty "

        testStratifier.Name = String.Empty
        Assert.AreEqual(String.Empty, testStratifier.Name, "Case 4 - New value mismatch.")

#End Region

    End Sub

    <Test()> Public Sub Description()

        Dim testStratifier As FixedStratifier

        '   Case Description
        '   Setup:  empty fixed stratifier instance
        '   Action: get & set property
        '   Assert: value should be retained

        testStratifier = New FixedStratifier()

#Region " Case 1: default value "

        Assert.AreEqual(String.Empty, testStratifier.Description, "Case 1 - Default value mismatch.")

#End Region
#Region " Case 2: Valid Description "

        testStratifier.Description = "Test Description"
        Assert.AreEqual("Test Description", testStratifier.Description, "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: Nothing "

        testStratifier.Description = Nothing
        Assert.AreEqual(Nothing, testStratifier.Description, "Case 3 - New value mismatch.")

#End Region

#Region " Case 4: Empty "

        testStratifier.Description = String.Empty
        Assert.AreEqual(String.Empty, testStratifier.Description, "Case 4 - New value mismatch.")

#End Region

    End Sub

    <Test()> Public Sub Stratify()

        Dim testStratifier As FixedStratifier

        '   Case Description
        '   Setup:  empty fixed stratifier instance
        '   Action: get & set property
        '   Assert: value should be retained

        testStratifier = New FixedStratifier()

#Region " Case 1: default value "

        ' Stratify starts False, so the Update test's switch from True to False shows that a
        ' stored value really changed.
        Assert.AreEqual(False, testStratifier.Stratify, "Case 1 - Default value mismatch.")

#End Region

#Region " Case 2: True "

        testStratifier.Stratify = True
        Assert.AreEqual(True, testStratifier.Stratify, "Case 2 - New value mismatch.")

#End Region

#Region " Case 3: False "

        testStratifier.Stratify = False
        Assert.AreEqual(False, testStratifier.Stratify, "Case 3 - New value mismatch.")

#End Region

    End Sub

    <Test()> Public Sub Load()

        Dim testStratifier As New FixedStratifier

        '   Case Description
        '   Setup:  none
        '   Action: load object
        '   Assert: id must be loaded from the first row

#Region " Case 1: argument null "

        Try
            ' Load on an existing instance must reject a null reader the same way the constructor
            ' does.
            testStratifier.Load(Nothing)
            Assert.Fail("Case 1 - expected ArgumentNullException")
        Catch argExc As ArgumentNullException
            'this is success
        End Try

#End Region

#Region " Case 2: Valid ID "

        Dim cmd As SqlCommand
        Dim rdr As SqlDataReader

        cmd = mStudyConnection.CreateCommand
        cmd.CommandText = "SELECT StratifierID, Name, Description, Stratify FROM FixedStratifier"
        cmd.CommandType = CommandType.Text

        rdr = cmd.ExecuteReader()
        Try

            If rdr.Read Then
                ' Unlike the constructor, Load refills the existing instance from the reader's
                ' current row.
                testStratifier.Load(rdr)
            End If

        Finally
            rdr.Close()
        End Try

        Assert.AreNotEqual(0, testStratifier.Id, "Case 2 - data did not load into fixedStratifier")

#End Region

    End Sub

    <Test()> Public Sub PrepareInsertCommand()

        '   Case Description
        '   Setup:  none
        '   Action: call method
        '   Assert: ensure command is returned

        Dim testStratifier As New FixedStratifier()
        Dim cmd As SqlCommand

#Region " case 1: ArgumentNullException "

        Try
            ' PrepareInsertCommand is Shared and takes a connection, so it needs no instance.
            FixedStratifier.PrepareInsertCommand(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch e As ArgumentNullException

        End Try

#End Region

#Region " case 2: return command "

        ' Only a non-null result is checked here. Whether the command actually writes a row is
        ' exercised by the Insert test.
        cmd = FixedStratifier.PrepareInsertCommand(mStudyConnection)
        Assert.IsNotNull(cmd, "Case 2 - command null.")

#End Region

    End Sub

    <Test()> Public Sub Insert()

        '   Case Description
        '   Setup:  open connection
        '   Action: insert data using Insert method
        '   Assert: verify that data is correct by Reading

#Region " case 1: no connection "
        Dim cmd As SqlCommand
        Dim rdr As SqlDataReader
        Dim testStratifier As New FixedStratifier
        ' Id 99 is the test row's key. No row with StratifierId 99 may exist before the test, and
        ' the delete below uses the same key.
        testStratifier.Id = 99
        testStratifier.Name = "TestName"
        testStratifier.Description = "Test Description"
        testStratifier.Stratify = True

        Try
            ' Insert takes a prepared command, not a connection, so a null command is the case to
            ' guard.
            testStratifier.Insert(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch e As ArgumentNullException

        End Try
#End Region

#Region " case 2: insert data, read, assert, delete "

        cmd = FixedStratifier.PrepareInsertCommand(mStudyConnection)
        ' After this call, the row with StratifierId 99 must carry TestName, Test Description and
        ' True, which the read below checks.
        testStratifier.Insert(cmd)

        ' A new command is built instead of reusing the insert command, so the prepared insert is
        ' not altered.
        cmd = New SqlCommand("Select StratifierId,Name,Description,Stratify from FixedStratifier where StratifierId = 99", mStudyConnection)
        rdr = cmd.ExecuteReader()
        Try
            rdr.Read()
            ' Replacing testStratifier with an instance built from the row makes the asserts check
            ' stored values, not the ones set in memory.
            testStratifier = New FixedStratifier(rdr)
        Finally
            rdr.Close()

            ' The delete sits in Finally, so it runs whether or not the read or the constructor
            ' throws. This removes row 99 so the Update test can insert it again.
            cmd = New SqlCommand("Delete from FixedStratifier where StratifierId = 99", mStudyConnection)
            cmd.ExecuteNonQuery()
        End Try

        ' The asserts run after cleanup because they only inspect the already-loaded object.
        Assert.AreEqual(99, testStratifier.Id, "Case 2 - Id not saved")
        Assert.AreEqual("TestName", testStratifier.Name, "Case 2 - Name not saved")
        Assert.AreEqual("Test Description", testStratifier.Description, "Case 2 - Description not saved")
        Assert.AreEqual(True, testStratifier.Stratify, "Case 2 - Stratify not saved")

#End Region

    End Sub

    <Test()> Public Sub PrepareUpdateCommand()

        '   Case Description
        '   Setup:  none
        '   Action: call method
        '   Assert: ensure command is returned

        Dim testStratifier As New FixedStratifier()
        Dim cmd As SqlCommand

#Region " case 1: ArgumentNullException "

        Try
            ' PrepareUpdateCommand follows the same null-connection rule as PrepareInsertCommand.
            FixedStratifier.PrepareUpdateCommand(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch e As ArgumentNullException

        End Try

#End Region

#Region " case 2: return command "

        cmd = FixedStratifier.PrepareUpdateCommand(mStudyConnection)
        Assert.IsNotNull(cmd, "Case 2 - command null.")

#End Region

    End Sub

    <Test()> Public Sub Update()

        '   Case Description
        '   Setup:  open connection
        '   Action: update data using Update method
        '   Assert: verify that data is correct by Reading

        Dim cmd As SqlCommand
        Dim rdr As SqlDataReader
        Dim testStratifier As New FixedStratifier
        testStratifier.Id = 99
        testStratifier.Name = "TestName"
        testStratifier.Description = "Test Description"
        testStratifier.Stratify = True

        ' Update needs an existing row, so row 99 is first inserted with TestName, Test
        ' Description and True.
        cmd = FixedStratifier.PrepareInsertCommand(mStudyConnection)
        testStratifier.Insert(cmd)

#Region " case 1: no connection "

        Try
            testStratifier.Update(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch e As ArgumentNullException

        End Try

#End Region

#Region " case 2: update data, read, assert, delete "

        ' All three non-key fields change, so each assert can tell updated data from the inserted
        ' data: for example, Stratify goes from True to False. The Id stays 99 so the update
        ' targets the inserted row.
        testStratifier.Name = "TestName2"
        testStratifier.Description = "Test Description 2"
        testStratifier.Stratify = False
        cmd = FixedStratifier.PrepareUpdateCommand(mStudyConnection)
        ' Update uses its own prepared command, created from the same connection as the insert
        ' command.
        testStratifier.Update(cmd)

        cmd = New SqlCommand("Select StratifierId,Name,Description,Stratify from FixedStratifier where StratifierId = 99", mStudyConnection)
        rdr = cmd.ExecuteReader()
        Try
            rdr.Read()
            testStratifier = New FixedStratifier(rdr)
        Finally
            rdr.Close()

            cmd = New SqlCommand("Delete from FixedStratifier where StratifierId = 99", mStudyConnection)
            cmd.ExecuteNonQuery()
        End Try

        Assert.AreEqual(99, testStratifier.Id, "Case 2 - Id not saved")
        Assert.AreEqual("TestName2", testStratifier.Name, "Case 2 - Name not saved")
        Assert.AreEqual("Test Description 2", testStratifier.Description, "Case 2 - Description not saved")
        Assert.AreEqual(False, testStratifier.Stratify, "Case 2 - LagUnits not saved")

#End Region

    End Sub

    <Test()> Public Sub ToStringMethod()

        Dim testStratifier As FixedStratifier

        '   Case Description
        '   Setup:  empty fixed stratifier instance
        '   Action: call ToString
        '   Assert: value should be retained

        testStratifier = New FixedStratifier()
#Region " Case 1: default value "

        ' ToString returns Description, not Name or Id, so an empty default gives String.Empty.
        Assert.AreEqual(String.Empty, testStratifier.ToString, "Case 1 - Default value mismatch.")

#End Region
#Region " Case 2: Valid Description "

        testStratifier.Description = "Test Name"
        Assert.AreEqual("Test Name", testStratifier.ToString, "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: Nothing "

        testStratifier.Description = Nothing
        ' A Nothing Description makes ToString return Nothing, not an empty string.
        Assert.AreEqual(Nothing, testStratifier.ToString, "Case 3 - New value mismatch.")

#End Region
#Region " Case 4: Empty "

        testStratifier.Description = String.Empty
        Assert.AreEqual(String.Empty, testStratifier.ToString, "Case 4 - New value mismatch.")

#End Region

    End Sub

    <Test()> Public Sub GetDistinctCategories()

        Dim cat As FixedCategory
        Dim result As Hashtable
        Dim testStratifier As New FixedStratifier
        ' Id 1 must name a stratifier in the database. The expected data below is one category
        ' described as "West".
        testStratifier.Id = 1
        '   Case Description
        '   Setup:  fixed stratifier instance with id 1
        '   Action: call GetDistinctCategories
        '   Assert: check result hashtable count & items

#Region " Case 1 - argument exceptions "

        Try
            ' The connection argument is checked before the database is queried.
            testStratifier.GetDistinctCategories(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch e As ArgumentNullException

        End Try

#End Region

        ' The method is called once, and its result is reused by both Case 2 asserts.
        result = testStratifier.GetDistinctCategories(mStudyConnection)

#Region " Case 2 - return results "

        Assert.IsNotNull(result, "Case 2 - result null.")
        ' Exactly one distinct category is expected for stratifier 1.
        Assert.AreEqual(1, result.Count, "Case 2 - wrong number of categories.")

        ' Hashtable keys are compared with Equals, so the boxed Integer 1 only matches a key of
        ' Integer type. Any other key type would give Nothing, and cat.Description would then
        ' throw.
        cat = CType(result.Item(1), FixedCategory)
        Assert.AreEqual("West", cat.Description, "Case 2 - wrong category value.")


#End Region

    End Sub

End Class
End Namespace
