#Region " Imports "

Imports Ltas.Objects
Imports NUnit.Framework

#End Region

Namespace Tests.Unit

<TestFixture()> Public Class FixedStratifierCollectionUnit
    Inherits UnitTestFixture

    <Test()> Public Sub FixedStratifierCollectionConstruction()

        Dim collection As FixedStratifierCollection

#Region " Case 1: default construction "

        '   Case Description
        '   Setup:  none
        '   Action: construct collection
        '   Assert: must not be null

        collection = New FixedStratifierCollection
        Assert.IsNotNull(collection, "Case 1 - null collection returned.")

#End Region

    End Sub

    <Test()> Public Sub Load()

        Dim collection As FixedStratifierCollection

        '   Case Description
        '   Setup:  none
        '   Action: populate collection
        '   Assert: check target collection items, count, etc.

        collection = New FixedStratifierCollection

#Region " Case 1 - argument exceptions "

        Try
            collection.Load(Nothing)
            Assert.Fail("Case 1 - expected ArgumentNullException")
        Catch argExc As ArgumentNullException
            'this is success
        End Try

#End Region

#Region " Case 2 - Load Stratifier Collection "

        ' This uses the shared connection, which stays open after Load.
        collection.Load(mStudyConnection)
        Assert.AreNotEqual(0, collection.Count, "Case 2 - data did not load into collection")

#End Region

    End Sub

    <Test()> Public Sub Lookup()

        '   Case Description
        '   Setup:  none
        '   Action: call lookup
        '   Assert: check lookup id

        Dim collection As New FixedStratifierCollection
        Dim lkupId As Integer

        collection.Load(mStudyConnection)

#Region " Case 1 - Lookup "

        ' This depends on the study database holding a stratifier that Lookup matches with
        ' "Region" and whose id is 1.
        lkupId = collection.Lookup("Region")
        Assert.AreEqual(1, lkupId, "Case 1 - Lookup result mismatch")

#End Region

    End Sub


End Class
End Namespace
