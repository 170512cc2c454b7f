' Checks that OutcomeList constructs, and that its XML export throws ArgumentNullException when
' either the study connection or the writer is Nothing. It then checks that a valid call writes
' some text.
Imports System.IO
Imports NUnit.Framework

Namespace Tests.Unit

    <TestFixture()> _
    Public Class OutcomeListUnit
        Inherits UnitTestFixture

        <Test()> Public Sub OutcomeListConstruction()
            Dim cf As New Ltas.Objects.OutcomeList
            Assert.IsNotNull(cf, "Case 1 - null collection returned.")
        End Sub

        <Test()> Public Sub ExportXml()
            Dim writer As New StringWriter
            Try
                Ltas.Objects.OutcomeList.ExportXml(Nothing, writer)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch exception As ArgumentNullException
            End Try
            Try
                Ltas.Objects.OutcomeList.ExportXml(mStudyConnection, Nothing)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch exception As ArgumentNullException
            End Try
            ' Reached only after both null checks pass; any exception or empty output here fails
            ' the test.
            Objects.OutcomeList.ExportXml(mStudyConnection, writer)
            Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")
        End Sub

    End Class

End Namespace
