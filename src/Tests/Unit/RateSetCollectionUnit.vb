Imports System.Data.SqlClient
Imports Ltas.Database
Imports Ltas.Objects
Imports NUnit.Framework

Namespace Tests.Unit

    ''' <summary>
    ''' Tests for RateSetCollection, loaded from the system database.
    ''' </summary>
    <TestFixture()> _
    Public Class RateSetCollectionUnit
        Inherits UnitTestFixture

        '''Tests construction of RateSetCollection
        <TestAttribute()> _
        Public Sub RateSetCollectionConstruction()

            Dim rateSets As New RateSetCollection
            ' Tests construction of RateSetCollection
            Assert.IsNotNull(rateSets, "Case 1 - null collection returned.")

        End Sub

        '''Test Load of rateSet collection from Connection Object mSystemConnection
        <TestAttribute()> _
        Public Sub Load()

            Dim rateSets As New RateSetCollection
            ' Test Load of rateSet collection from Connection object as Null
            Try
                rateSets.Load(CType(Nothing, SqlConnection))
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            ' Test Load of rateSet collection from Connection Object mSystemConnection
            rateSets.Load(mSystemConnection)
            ' Load must add at least one row, so the RateSet table must hold a rate set.
            Assert.AreNotEqual(0, rateSets.Count, "Case 2 - data did not load into collection")

        End Sub

    End Class

End Namespace
