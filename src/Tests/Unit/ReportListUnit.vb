' Unit tests for the ReportList collection. They check that it can be built, that Load rejects a
' null connection, and that loading through the inherited study connection yields at least one
' item.
Imports Ltas.Objects
Imports NUnit.Framework

Namespace Tests.Unit
<TestFixture()> _
Public Class ReportListUnit
    Inherits UnitTestFixture

    <Test()> Public Sub ReportListConstruction()
        Dim rl As New ReportList()
        Assert.IsNotNull(rl, "Case 1 - null collection returned.")
    End Sub

    <Test()> Public Sub Load()

        Dim rl As New ReportList()

        ' Only ArgumentNullException is caught here; any other exception escapes and fails the
        ' test.
        Try
            rl.Load(Nothing)
            Assert.Fail("Case 1 - expected ArgumentNullException")
        Catch ex As ArgumentNullException

        End Try

        rl.Load(mStudyConnection)
        Assert.AreNotEqual(0, rl.Count, "Case 2 - data did not load into collection")

    End Sub

End Class
End Namespace
