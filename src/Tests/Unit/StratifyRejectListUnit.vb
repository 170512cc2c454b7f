' Unit tests check that a StratifyRejectList can be constructed. They also check that ExportXml
' and ExportCsv reject a missing connection or writer with ArgumentNullException, and otherwise
' write non-empty output to an in-memory StringWriter.
Imports System.Data.SqlClient
Imports NUnit.Framework
Imports Ltas.Objects

Namespace Tests.Unit
    <TestFixture()> _
    Public Class StratifyRejectListUnit
        Inherits UnitTestFixture

        <Test()> _
        Public Sub StratifyRejectListConstruction()
            Dim list As New StratifyRejectList()
            Assert.IsNotNull(list, "Case 1 - null collection returned.")
        End Sub

        <Test()> _
        Public Sub ExportXml()
            Dim sw As New System.IO.StringWriter
            Dim FixedStratifierList As String = "1,2,3"
            ' When no exception is raised, Assert.Fail throws an assertion exception that the
            ' ArgumentNullException catch does not handle, so the test fails; any other exception
            ' type also escapes and fails it.
            Try
                StratifyRejectList.ExportXml(Nothing, sw)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try

            Try
                StratifyRejectList.ExportXml(mStudyConnection, Nothing)
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try

            ' With both arguments supplied, only a non-zero output length is checked, not the
            ' content.
            StratifyRejectList.ExportXml(mStudyConnection, sw)
            Assert.AreNotEqual(0, sw.ToString().Length, "Case 3 - writer empty")

        End Sub

        <Test()> _
        Public Sub ExportCsv()
            Dim sw As New System.IO.StringWriter
            Dim FixedStratifierList As String = "1,2,3"
            Try
                StratifyRejectList.ExportCsv(Nothing, sw)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try

            ' The same pattern as ExportXml, here with the writer missing instead of the
            ' connection.
            Try
                StratifyRejectList.ExportCsv(mStudyConnection, Nothing)
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try

            StratifyRejectList.ExportCsv(mStudyConnection, sw)
            Assert.AreNotEqual(0, sw.ToString().Length, "Case 3 - writer empty")
        End Sub

    End Class
End Namespace
