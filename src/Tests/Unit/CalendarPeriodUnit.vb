Imports Ltas.Database
Imports Ltas.Objects
Imports System.Data.SqlClient
Imports NUnit.Framework

Namespace Tests.Unit
''' <summary>
''' Property tests need no database. Construction, load and insert tests open the rate-set database
''' named by mStudy.RateSet.
''' </summary>
<TestFixture()> _
Public Class CalendarPeriodUnit
    Inherits UnitTestFixture

    <Test()> Public Sub CalendarPeriodConstruction()

        'Case 1 - Verify that a new instance can be constructed
        Dim period As New CalendarPeriod

        'Verify that the default value is returned
        Assert.IsNotNull(period, "Case 1 - null calendarPeriod returned.")

        'Case 2 - Argument null exception
        Try
            ' The cast makes Nothing select the SqlDataReader overload.
            period = New CalendarPeriod(CType(Nothing, SqlDataReader))
            Assert.Fail("Case 2 - expected ArgumentNullException")
        Catch e As ArgumentNullException
            'Pass
        End Try

        'Case 3 - Populated by constructor
        Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
        Dim command As SqlCommand = connection.CreateCommand
        ' ORDER BY BeginDate makes the first row read the earliest period.
        command.CommandText = "SELECT CalPdID, Description, BeginDate, EndDate FROM CalendarPeriod ORDER BY BeginDate"
        command.CommandType = CommandType.Text
        Dim reader As SqlDataReader = command.ExecuteReader
        Try
            ' On an empty table the period keeps its default Id of 0, and the assertion below
            ' fails.
            If reader.Read Then
                period = New CalendarPeriod(reader)
            End If
        Finally
            ' The reader is closed before its connection.
            reader.Close()
            connection.Close()
        End Try

        'Verify that the Id property is non-zero
        Assert.AreNotEqual(0, period.Id, "Case 3 - data did not load into calendarPeriod")

    End Sub

    <Test()> Public Sub Id()

        'Construct a calendarPeriod
        Dim period As New CalendarPeriod

        'Verify that the default value is returned
        Assert.AreEqual(0I, period.Id, "Case 1 - Default value mismatch.")

        'Change the value
        period.Id = 1

        'Verify that the new value is returned
        Assert.AreEqual(1I, period.Id, "Case 2 - New value mismatch.")

        'Change the value
        period.Id = 2

        'Verify that the new value is returned
        Assert.AreEqual(2I, period.Id, "Case 3 - New value mismatch.")

        'Change the value
        period.Id = 3

        'Verify that the new value is returned
        Assert.AreEqual(3I, period.Id, "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub Description()

        'Construct a calendarPeriod
        Dim period As New CalendarPeriod

        'Verify that the default value is returned
        Assert.AreEqual(Nothing, period.Description, "Case 1 - Default value mismatch.")

        'Change the value
        period.Description = "Test Description"

        'Verify that the new value is returned
        Assert.AreEqual("Test Description", period.Description, "Case 2 - New value mismatch.")

        'Change the value
        period.Description = Nothing

        'Verify that the new value is returned
        Assert.AreEqual(Nothing, period.Description, "Case 3 - New value mismatch.")

        'Change the value
        period.Description = String.Empty

        'Verify that the new value is returned
        Assert.AreEqual(String.Empty, period.Description, "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub BeginDate()

        'Construct a calendarPeriod
        Dim period As New CalendarPeriod

        'Verify that the default value is returned
        Assert.AreEqual(Date.MinValue, period.BeginDate, "Case 1 - Default value mismatch.")

        'Change the value
        period.BeginDate = Date.MaxValue

        'Verify that the new value is returned
        Assert.AreEqual(Date.MaxValue, period.BeginDate, "Case 2 - New value mismatch.")

        'Change the value
        Dim testDate As DateTime = DateTime.Now
        ' DateTime.Now carries a time of day, so this checks that the setter keeps the time as
        ' well as the date.
        period.BeginDate = testDate

        'Verify that the new value is returned
        Assert.AreEqual(testDate, period.BeginDate, "Case 3 - New value mismatch.")

        'Change the value
        period.BeginDate = Date.MinValue

        'Verify that the new value is returned
        Assert.AreEqual(Date.MinValue, period.BeginDate, "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub EndDate()

        'Construct a calendarPeriod
        Dim period As New CalendarPeriod

        'Verify that the default value is returned
        Assert.AreEqual(Date.MinValue, period.EndDate, "Case 1 - Default value mismatch.")

        'Change the value
        period.EndDate = Date.MaxValue

        'Verify that the new value is returned
        Assert.AreEqual(Date.MaxValue, period.EndDate, "Case 2 - New value mismatch.")

        'Change the value
        Dim testDate As DateTime = DateTime.Now
        period.EndDate = testDate

        'Verify that the new value is returned
        Assert.AreEqual(testDate, period.EndDate, "Case 3 - New value mismatch.")

        'Change the value
        period.EndDate = Date.MinValue

        'Verify that the new value is returned
        Assert.AreEqual(Date.MinValue, period.EndDate, "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub LoadFirst()

        'Construct a calendarPeriod
        Dim period As New CalendarPeriod

        'Case 1 - Argument null exception
        Try
            period.LoadFirst(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch e As ArgumentNullException
            'Pass
        End Try

        'Case 2 - First calendarPeriod should appear
        Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
        ' The Id check below depends on the first period in the rate-set data having Id 1.
        period.LoadFirst(connection)
        connection.Close()

        'Verify that the Id property is equal to 1
        Assert.AreEqual(period.Id, 1, "Case 2 - Id not first.")

    End Sub

    <Test()> Public Sub Load()

        'Construct a calendarPeriod
        Dim period As New CalendarPeriod

        'Case 1 - Argument null exception
        Try
            period.Load(CType(Nothing, SqlDataReader))
            Assert.Fail("Case 1 - expected ArgumentNullException")
        Catch e As ArgumentNullException
            'Pass
        End Try

        'Case 2 - Populated by Load
        Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
        Dim command As SqlCommand = connection.CreateCommand
        command.CommandText = "SELECT CalPdID, Description, BeginDate, EndDate FROM CalendarPeriod ORDER BY BeginDate"
        command.CommandType = CommandType.Text
        Dim reader As SqlDataReader = command.ExecuteReader
        Try
            If reader.Read Then
                period.Load(reader)
            End If
        Finally
            reader.Close()
            connection.Close()
        End Try

        'Verify that the Id property is non-zero
        Assert.AreNotEqual(0, period.Id, "Case 2 - data did not load into calendarPeriod")

    End Sub

    <Test()> Public Sub PrepareInsertCommand()

        'Construct a calendarPeriod
        Dim period As New CalendarPeriod
        Dim command As SqlCommand

        'Case 1 - Argument null exception
        Try
            CalendarPeriod.PrepareInsertCommand(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch e As ArgumentNullException
            'Pass
        End Try

        'Case 2 - Command must be returned
        Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
        ' Only a non-null result is checked. The command is not executed, and its connection is
        ' closed before the assertion.
        command = CalendarPeriod.PrepareInsertCommand(connection)
        connection.Close()

        'Verify that the command is not null
        Assert.IsNotNull(command, "Case 2 - command null.")

    End Sub

    <Test()> Public Sub ToStringMethod()

        'Construct a calendarPeriod
        Dim period As New CalendarPeriod

        'Verify that the default value is returned
        Assert.AreEqual(Nothing, period.ToString(), "Case 1 - Default value mismatch.")

        'Change the value
        period.Description = "Test Description"

        'Verify that the new value is returned
        Assert.AreEqual("Test Description", period.ToString(), "Case 2 - New value mismatch.")

        'Change the value
        period.Description = Nothing

        'Verify that the new value is returned
        Assert.AreEqual(Nothing, period.ToString(), "Case 3 - New value mismatch.")

        'Change the value
        period.Description = String.Empty

        'Verify that the new value is returned
        Assert.AreEqual(String.Empty, period.ToString(), "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub Insert()

        'Construct a calendarPeriod
        Dim period As New CalendarPeriod
        Dim command As SqlCommand

        'Load initial values
        period.Id = 99
        period.Description = "Test"
        ' LoadFirst must return this row for the asserts to pass, so this BeginDate has to fall
        ' before every stored period.
        period.BeginDate = New Date(1799, 9, 9)
        period.EndDate = New Date(1799, 9, 19)

        'Case 1 - Argument null exception
        Try
            period.Insert(Nothing)
            Assert.Fail("Case 1 - ArgumentNullException expected.")
        Catch e As ArgumentNullException
            'Pass
        End Try

        'Case 2 - Insert into the database
        Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
        Try
            command = CalendarPeriod.PrepareInsertCommand(connection)
            period.Insert(command)

            'Create new instance and reload for comparison
            period = New CalendarPeriod
            period.LoadFirst(connection)
        Finally
            Try
                'Delete the calendar period
                command = New SqlCommand("Delete from CalendarPeriod where CalPdId = 99", connection)
                ' The delete runs before the asserts, so a value mismatch still removes the row.
                command.ExecuteNonQuery()
            Finally
                'Close connection
                connection.Close()
            End Try
        End Try

        'Verify that the values have been restored from the database
        Assert.AreEqual(99, period.Id, "Case 2 - Id not saved")
        Assert.AreEqual("Test", period.Description, "Case 2 - Description not saved")
        ' Dates have no time part, so exact equality is expected after the round trip.
        Assert.AreEqual(New Date(1799, 9, 9), period.BeginDate, "Case 2 - BeginDate not saved")
        Assert.AreEqual(New Date(1799, 9, 19), period.EndDate, "Case 2 - EndDate not saved")

    End Sub

End Class
End Namespace
