' Checks that TemporalStratifierCollection can be constructed, that Load rejects a Nothing
' connection, and that Load fills the collection from the study connection the inherited fixture
' prepares.
Imports NUnit.Framework
Imports Ltas.Objects
Imports Ltas.Import

Namespace Tests.Unit
<TestFixture()> _
Public Class TemporalStratifierCollectionUnit
    Inherits UnitTestFixture

    <Test()> _
    Public Sub TemporalStratifierCollectionConstruction()
        Dim stratifiers As New TemporalStratifierCollection()
        Assert.IsNotNull( stratifiers, "Case 1 - null collection returned." )
    End Sub

    <Test()> _
    Public Sub Load()
        Dim stratifiers As New TemporalStratifierCollection()
        Try
            stratifiers.Load( Nothing )
            Assert.Fail( "Case 1 - expected ArgumentNullException" )
        Catch ex As ArgumentNullException
        End Try

        stratifiers.Load( mStudyConnection )
        Assert.AreNotEqual( 0, stratifiers.Count, "Case 2 - data did not load into collection" )
    End Sub

    <Test()> _
    Public Sub Lookup()
        Dim stratifiers As New TemporalStratifierCollection()
        stratifiers.Load( mStudyConnection )

        ' The expected id 2 depends on the data the shared fixture loads, where UnitTestFixture
        ' registers Smoking as a stratified history column.
        Dim stratifierId As Integer = stratifiers.Lookup( "Smoking" )
        Assert.AreEqual( 2, stratifierId, "Case 1 - Lookup result mismatch" )
    End Sub
End Class
End Namespace
