' NUnit tests for IcdRevisionCollection construction and for loading it from the system
' connection. A Lookup routine loads a CalendarPeriodCollection and checks which period Id a date
' maps to.
Imports NUnit.Framework

Namespace Tests.Unit

    <TestFixture()> Public Class IcdRevisionCollectionUnit
        Inherits UnitTestFixture


#Region " Constructor Tests "

        <Test()> Public Sub IcdRevisionCollectionConstruction()
            Dim collection As New Objects.IcdRevisionCollection
            Assert.IsNotNull(collection, "Case 1 - null collection returned.")
        End Sub

#End Region

#Region " Method Tests "

        <Test()> Public Sub Load()
            Dim collection As New Objects.IcdRevisionCollection
            Try
                collection.Load(Nothing)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
                'Expected
            End Try

            ' Case 2 requires only that the system database yields at least one revision; the
            ' contents are not inspected.
            collection.Load(mSystemConnection)
            Assert.AreNotEqual(0, collection.Count, "Case 2 - data did not load into collection")
        End Sub

        Public Sub Lookup()
            ' Setup test variables.
            Dim collection As New Objects.CalendarPeriodCollection
            Dim calendarPeriod As Objects.CalendarPeriod
            Dim date1 As Date
            Dim result As Int32

            ' Setup test objects.
            collection.Load(mSystemConnection)


            ' Valid first record in collection
            date1 = New Date(1964, 12, 31)
            result = collection.Lookup(date1)
            Assert.AreEqual(5, result, "Case 1 - Lookup result mismatch")

            ' Valid last record in collection
            calendarPeriod = CType(collection.GetByIndex(collection.Count - 1), Objects.CalendarPeriod)
            date1 = calendarPeriod.EndDate.AddDays(1)
            ' A date one day after the last period's end is expected to map to that last period's
            ' Id.
            result = collection.Lookup(date1)
            Assert.AreEqual(calendarPeriod.Id, result, "Case 2 - Lookup result mismatch")

            ' First record less than minimum in collection
            calendarPeriod = CType(collection.GetByIndex(0), Objects.CalendarPeriod)
            date1 = calendarPeriod.BeginDate.AddDays(-1)
            ' A date one day before the first period's begin date maps to the first period's Id.
            ' Out-of-range dates on either side are thus expected to resolve to the nearest end.
            result = collection.Lookup(date1)
            Assert.AreEqual(calendarPeriod.Id, result, "Case 3 - Lookup result mismatch")

        End Sub

#End Region

    End Class
End Namespace
