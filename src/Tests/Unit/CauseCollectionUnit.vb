Imports Ltas.Database
Imports Ltas.Objects
Imports System.Data.SqlClient
Imports NUnit.Framework

Namespace Tests.Unit
''' <summary>
''' Causes are loaded through the system connection from the base fixture, not from the rate-set
''' database.
''' </summary>
<TestFixture()> _
Public Class CauseCollectionUnit
    Inherits UnitTestFixture

    <Test()> Public Sub CauseCollectionConstruction()

        'Case 1 - Verify that a new instance can be constructed
        Dim collection As New CauseCollection

        'Verify that the default value is returned
        Assert.IsNotNull(collection, "Case 1 - null collection returned.")

    End Sub

    <Test()> Public Sub Load()

        'Construct a collection
        Dim collection As New CauseCollection

        'Case 1 - Argument null exception
        Try
            ' Both cases pass the same second argument 1, so only the connection differs between
            ' them.
            collection.Load(Nothing, 1)
            Assert.Fail("Case 1 - expected ArgumentNullException")
        Catch e As ArgumentNullException
            'Pass
        End Try

        'Case 2 - Collection should be populated
        collection.Load(mSystemConnection, 1)

        'Verify that the collection was populated
        Assert.AreNotEqual(0, collection.Count, "Case 2 - data did not load into collection")

    End Sub

End Class
End Namespace
