#Region " Imports "

Imports Ltas.Objects
Imports System.Data
Imports System.Data.SqlClient
Imports NUnit.Framework

#End Region

Namespace Tests.Unit

''' <summary>
''' These tests share mStudyConnection from UnitTestFixture and never close it. Each reader must be
''' closed before the next command runs, because SqlClient allows one open reader per connection by
''' default.
''' </summary>
<TestFixture()> Public Class FixedGroupUnit
    Inherits UnitTestFixture

    <Test()> Public Sub FixedGroupConstruction()

        Dim testGroup As FixedGroup

#Region " Case 1: default construction "

        '   Case Description
        '   Setup:  none
        '   Action: construct group
        '   Assert: must not be null

        testGroup = New FixedGroup()
        Assert.IsNotNull(testGroup, "Case 1 - null fixedGroup returned.")

#End Region

#Region " Case 2 - argument exceptions "

        '   Case Description
        '   Setup:  none
        '   Action: construct group using null command
        '   Assert: must throw ArgumentNullException
        Try
            testGroup = New FixedGroup(Nothing)
            Assert.Fail("Case 2 - expected ArgumentNullException")
        Catch argExc As ArgumentNullException
            'this is success
        End Try

#End Region

#Region " Case 3: construct using valid reader "

        '   Case Description
        '   Setup:  open reader to get data
        '   Action: construct and populate fixed group
        '   Assert: destination field must not be null

        Dim cmd As SqlCommand
        Dim rdr As SqlDataReader

        ' This query runs without ORDER BY, so the row read first is whichever row SQL Server
        ' returns first. The test needs only a nonzero GroupID.
        cmd = mStudyConnection.CreateCommand
        cmd.CommandText = "SELECT GroupID, StratifierID, CategoryID FROM FixedGroup"
        cmd.CommandType = CommandType.Text

        rdr = cmd.ExecuteReader()
        Try

            ' If FixedGroup has no rows, testGroup keeps its default Id, and the CDec(Id) check
            ' fails.
            If rdr.Read Then
                testGroup = New FixedGroup(rdr)
            End If

        Finally
            rdr.Close()
        End Try
        ' Every Id assertion in this fixture converts Id with CDec, and every StratifierId and
        ' CategoryId assertion uses CInt. Keep these conversions when adding cases.
        Assert.AreNotEqual(0, CDec(testGroup.Id), "Case 3 - data did not load into fixedGroup")

#End Region

    End Sub

    <Test()> Public Sub Id()

        Dim testGroup As FixedGroup

        '   Case Description
        '   Setup:  empty fixed group instance
        '   Action: get & set property
        '   Assert: value should be retained

        testGroup = New FixedGroup()

#Region " Case 1: default value "

        Assert.AreEqual(0, CDec(testGroup.Id), "Case 1 - Default value mismatch.")
#End Region
#Region " Case 2: 1 "

        testGroup.Id = 1
        Assert.AreEqual(1, CDec(testGroup.Id), "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: 2 "

        testGroup.Id = 2
        Assert.AreEqual(2, CDec(testGroup.Id), "Case 3 - New value mismatch.")

#End Region
#Region " Case 4: 3 "

        testGroup.Id = 3
        Assert.AreEqual(3, CDec(testGroup.Id), "Case 4 - New value mismatch.")

#End Region

    End Sub

    <Test()> Public Sub CategoryId()

        Dim testGroup As FixedGroup

        '   Case Description
        '   Setup:  empty fixed group instance
        '   Action: get & set property
        '   Assert: value should be retained

        testGroup = New FixedGroup()

#Region " Case 1: default value "

        Assert.AreEqual(0, CInt(testGroup.CategoryId), "Case 1 - Default value mismatch.")

#End Region
#Region " Case 2: Valid Category instance "

        testGroup.CategoryId = 1
        Assert.AreEqual(1, CInt(testGroup.CategoryId), "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: New Category "

        testGroup.CategoryId = 2
        Assert.AreEqual(2, CInt(testGroup.CategoryId), "Case 3 - New value mismatch.")

#End Region
#Region " Case 4: New Category "

        testGroup.CategoryId = 3
        Assert.AreEqual(3, CInt(testGroup.CategoryId), "Case 4 - New value mismatch.")

#End Region
    End Sub

    <Test()> Public Sub StratifierId()

        Dim testGroup As FixedGroup

        '   Case Description
        '   Setup:  empty fixed group instance
        '   Action: get & set property
        '   Assert: value should be retained

        testGroup = New FixedGroup()

#Region " Case 1: default value "

        Assert.AreEqual(0, CInt(testGroup.StratifierId), "Case 1 - Default value mismatch.")

#End Region
#Region " Case 2: Valid stratifier instance "

        testGroup.StratifierId = 1
        Assert.AreEqual(1, CInt(testGroup.StratifierId), "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: New stratifier "

        testGroup.StratifierId = 2
        Assert.AreEqual(2, CInt(testGroup.StratifierId), "Case 3 - New value mismatch.")

#End Region
#Region " Case 4: New stratifier "

        testGroup.StratifierId = 3
        Assert.AreEqual(3, CInt(testGroup.StratifierId), "Case 4 - New value mismatch.")

#End Region
    End Sub

    <Test()> Public Sub Load()

        Dim testGroup As New FixedGroup

        '   Case Description
        '   Setup:  none
        '   Action: load object
        '   Assert: id must be loaded from the first row

#Region " Case 1: argument null "

        Try
            testGroup.Load(Nothing)
            Assert.Fail("Case 1 - expected ArgumentNullException")
        Catch argExc As ArgumentNullException
            'this is success
        End Try

#End Region

#Region " Case 2: Valid ID "

        Dim cmd As SqlCommand
        Dim rdr As SqlDataReader

        cmd = mStudyConnection.CreateCommand
        cmd.CommandText = "SELECT GroupID, StratifierID, CategoryID FROM FixedGroup"
        cmd.CommandType = CommandType.Text

        rdr = cmd.ExecuteReader()
        Try

            If rdr.Read Then
                ' Load needs a current row, so it runs only after a successful Read.
                testGroup.Load(rdr)
            End If

        Finally
            rdr.Close()
        End Try

        Assert.AreNotEqual(0, CDec(testGroup.Id), "Case 2 - data did not load into fixedGroup")

#End Region

    End Sub

    <Test()> Public Sub PrepareInsertCommand()

        '   Case Description
        '   Setup:  none
        '   Action: call method
        '   Assert: ensure command is returned

        Dim testGroup As New FixedGroup()
        Dim cmd As SqlCommand

#Region " case 1: ArgumentNullException "

        Try
            FixedGroup.PrepareInsertCommand(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch e As ArgumentNullException

        End Try

#End Region

#Region " case 2: return command "

        ' This command is built on the shared connection, so no connection is opened or closed
        ' here.
        cmd = FixedGroup.PrepareInsertCommand(mStudyConnection)
        Assert.IsNotNull(cmd, "Case 2 - command null.")

#End Region

    End Sub

    <Test()> Public Sub ToStringMethod()

        Dim testGroup As FixedGroup

        '   Case Description
        '   Setup:  empty fixed group instance
        '   Action: call ToString
        '   Assert: value should be retained

        testGroup = New FixedGroup()
#Region " Case 1: default value "

        ' ToString gives Id as text. The default is "0", unlike Gender and FixedStratifier, which
        ' return their Description.
        Assert.AreEqual("0", testGroup.ToString, "Case 1 - Default value mismatch.")

#End Region
#Region " Case 2: 1 "

        testGroup.Id = 1
        Assert.AreEqual("1", testGroup.ToString, "Case 2 - New value mismatch.")

#End Region
#Region " Case 3: 2 "

        testGroup.Id = 2
        Assert.AreEqual("2", testGroup.ToString, "Case 3 - New value mismatch.")

#End Region
#Region " Case 4: 3 "

        testGroup.Id = 3
        Assert.AreEqual("3", testGroup.ToString, "Case 4 - New value mismatch.")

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
        Dim testGroup As New FixedGroup
        ' The test row uses GroupID 99 with StratifierId 1 and CategoryId 1. The delete below
        ' matches on both GroupId 99 and StratifierId 1.
        testGroup.Id = 99
        testGroup.StratifierId = 1
        testGroup.CategoryId = 1

        Try
            testGroup.Insert(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch e As ArgumentNullException
        End Try

#End Region

#Region " case 2: insert data, read, assert, delete "

        cmd = FixedGroup.PrepareInsertCommand(mStudyConnection)
        testGroup.Insert(cmd)

        ' The command object returned by PrepareInsertCommand is reused for the read-back by
        ' replacing its text after Insert has run.
        cmd.CommandText = "SELECT GroupID, StratifierID, CategoryID FROM FixedGroup where GroupID = 99"
        rdr = cmd.ExecuteReader()
        Try
            rdr.Read()
            testGroup = New FixedGroup(rdr)
        Finally
            rdr.Close()

            ' The delete runs before the assertions, so the row is removed even when an assertion
            ' fails.
            cmd = New SqlCommand("Delete from FixedGroup where StratifierId = 1 And GroupId = 99", mStudyConnection)
            cmd.ExecuteNonQuery()
        End Try

        Assert.AreEqual(99, CDec(testGroup.Id), "Case 2 - Id not saved")
        ' CategoryId is set to 1 but not checked after the read-back.
        Assert.AreEqual(1, CInt(testGroup.StratifierId), "Case 2 - StratifierId not saved")

#End Region

    End Sub

End Class
End Namespace
