' Tests RaceCollection with NUnit: the constructor must return an object, and Load must reject a
' null connection. Otherwise Load must fill the collection from the rate set database named by the
' study that the base fixture supplies.
Option Strict On
Option Explicit On 

Imports NUnit.Framework
Imports Ltas.Database
Imports Ltas.Objects
Imports System.Data.SqlClient

Namespace Tests.Unit
<TestFixture()> _
Public Class RaceCollectionUnit
    Inherits UnitTestFixture

    <Test()> _
    Public Sub RaceCollectionConstruction()
        Dim lCollection As RaceCollection

        'Test no-argument constructor.
        lCollection = New RaceCollection
        Assert.IsNotNull(lCollection, "Case 1 - null collection returned.")

    End Sub

    <Test()> _
    Public Sub Load()
        Dim lCollection As RaceCollection
        Dim lConnection As SqlConnection

        ' Setup for the test.
        lCollection = New RaceCollection

        'Case 1 - Attempt to load an existing database
        '         using a null connection.
        Try
            lCollection.Load(Nothing)
            Assert.Fail("Case 1 - expected ArgumentNullException")
        Catch lError As ArgumentNullException ' expected
        End Try

        ' Case 2 - Normal, valid, case.
        lConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
        Try
            lCollection.Load(lConnection)
        Finally
            lConnection.Close()
        End Try
        Assert.AreNotEqual( _
            0, _
            lCollection.Count, _
            "Case 2 - data did not load into collection")
    End Sub


End Class

End Namespace
