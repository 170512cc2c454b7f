' NUnit tests for AgeCollection cover construction, Load with a null connection and with a live
' rate-set database, and Lookup of an age Id for a date range. The database name comes from
' mStudy's rate set and is opened through DatabaseEngine.
Option Strict On
Option Explicit On 

Imports Ltas.Objects
Imports Ltas.Database
Imports NUnit.Framework
Imports System.Data.SqlClient

Namespace Tests.Unit
    <TestFixture()> Public Class AgeCollectionUnit : Inherits UnitTestFixture

        <Test()> Public Sub AgeCollectionConstruction()
            '
            '  Use of default constructor gives an empty collection. Count = 0
            '
            Dim ages As New AgeCollection()
            Assert.IsNotNull(ages, "Case 1 - null collection returned.")
        End Sub

        <Test()> Public Sub Load()
            '
            '  Passing null reference throws exception
            '
            Dim ages As New AgeCollection()
            ' Load must reject Nothing with ArgumentNullException. Any other exception type
            ' escapes the Catch and fails the test.
            Try
                ages.Load(Nothing)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
                '
                '  No further tests required for case of null reference
                '
            End Try
            '
            '  When the underlying data contains records, the collection Count is > 0
            '
            Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
            ' The connection is closed even if Load throws. The Count check runs after closing, so
            ' the loaded items stay in the collection after the connection closes.
            Try
                ages.Load(connection)
            Finally
                connection.Close()
            End Try
            Assert.AreNotEqual(0, ages.Count, "Case 2 - data did not load into collection")
        End Sub

        <Test()> Public Sub Lookup()
            '
            '  Lookup returns the correct value
            '
            Dim ages As New AgeCollection()
            Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
            Try
                ages.Load(connection)
                ' The range runs 20 years, from 1 Jan 1964 to 1 Jan 1984. The expected Id 2
                ' depends on the rows in the rate-set database.
                Dim beginDate As DateTime = New DateTime(1964, 1, 1)
                Dim endDate As DateTime = beginDate.AddYears(20)
                Dim ageId As Integer = ages.Lookup(beginDate, endDate)
                Assert.AreEqual(2, ageId, "Case 1 - Lookup result mismatch")
            Finally
                connection.Close()
            End Try
        End Sub

    End Class
End Namespace
