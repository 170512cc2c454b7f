Imports Ltas.Database
Imports Ltas.Objects
Imports System.Data.SqlClient
Imports NUnit.Framework

Namespace Tests.Unit
''' <summary>
''' Reads calendar periods from the rate-set database named by mStudy.RateSet, so mStudy must be
''' loaded before these tests run.
''' </summary>
<TestFixture()> _
Public Class CalendarPeriodCollectionUnit
    Inherits UnitTestFixture

    <Test()> Public Sub CalendarPeriodCollectionConstruction()

        'Case 1 - Verify that a new instance can be constructed
        Dim collection As New CalendarPeriodCollection

        'Verify that the default value is returned
        Assert.IsNotNull(collection, "Case 1 - null collection returned.")

    End Sub

    <Test()> Public Sub Load()

        'Construct a collection
        Dim collection As New CalendarPeriodCollection

        'Case 1 - Argument null exception
        Try
            ' A null connection must raise ArgumentNullException. The Assert.Fail exception is not
            ' caught here, so the test fails when nothing is thrown.
            collection.Load(Nothing)
            Assert.Fail("Case 1 - expected ArgumentNullException")
        Catch e As ArgumentNullException
            'Pass
        End Try

        'Case 2 - Collection should be populated
        Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
        ' Try/Finally closes the connection even if Load throws.
        Try
            collection.Load(connection)
        Finally
            connection.Close()
        End Try

        'Verify that the collection was populated
        Assert.AreNotEqual(0, collection.Count, "Case 2 - data did not load into collection")

    End Sub

    <Test()> Public Sub Lookup()

        'Construct a collection
        Dim collection As New CalendarPeriodCollection

        'Case 1 - Collection should be populated
        Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)

        Dim period As CalendarPeriod
        Dim expectedId As Integer
        Dim periodId As Integer

        Try
            collection.Load(connection)

            'Case 1 - Middle of range - Should find
            Dim testDate As Date = New Date(1964, 12, 31)
            ' Period 5 for this date depends on the calendar data in the rate-set database.
            expectedId = 5
            periodId = collection.Lookup(testDate)
            Assert.AreEqual(expectedId, periodId, "Case 1 - Lookup result mismatch")

            'Case 2 - One day after last date in the calendar - Should find last
            period = DirectCast(collection.GetByIndex(collection.Count - 1), CalendarPeriod)
            ' Dates past the last period map to the last period rather than failing the lookup.
            testDate = period.EndDate.AddDays(1)
            periodId = collection.Lookup(testDate)
            Assert.AreEqual(period.Id, periodId, "Case 2 - Lookup result mismatch")

            'Case 3 - One day before first date in the calendar - Should find first
            period = DirectCast(collection.GetByIndex(0), CalendarPeriod)
            ' Dates before the first period likewise map to the first period.
            testDate = period.BeginDate.AddDays(-1)
            periodId = collection.Lookup(testDate)
            Assert.AreEqual(period.Id, periodId, "Case 3 - Lookup result mismatch")

        Finally
            connection.Close()
        End Try

    End Sub

End Class
End Namespace
