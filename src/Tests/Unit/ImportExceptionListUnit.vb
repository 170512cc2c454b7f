' NUnit tests for the shared ImportExceptionList exports, which write XML or CSV to a supplied
' writer using a study database connection. Each test checks both null-argument guards, then runs
' a real export into a StringWriter and requires some text.
Imports System.Data.SqlClient
Imports System.IO

Imports NUnit.Framework

Imports Ltas.Utility
Imports Ltas.Utility.Csv

Namespace Tests.Unit

    <TestFixture()> Public Class ImportExceptionListUnit
        Inherits UnitTestFixture

#Region " Constructor Tests "

        <Test()> Public Sub ImportExceptionListConstruction()
            Dim list As New Objects.ImportExceptionList
            Assert.IsNotNull(list, "Case 1 - null collection returned.")
        End Sub

#End Region

        <Test()> Public Sub ExportXml()
            ' A StringWriter keeps the output in memory, so its length can be checked without
            ' using the file system.
            Dim writer As New StringWriter
            Dim sourcePersonSelection As String
            sourcePersonSelection = "1,2,3"

            Try
                ' Each guard case nulls one argument and keeps the other valid, so each
                ' ArgumentNullException can be traced to one parameter.
                Objects.ImportExceptionList.ExportXml(Nothing, writer)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
                'Expected
            End Try

            Try
                Objects.ImportExceptionList.ExportXml(mStudyConnection, Nothing)
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
                'Expected
            End Try

            ' Case 3 requires only non-empty output; the XML structure and content are not
            ' checked.
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")

        End Sub

        <Test()> Public Sub ExportCsv()
            Dim writer As New StringWriter
            Dim sourcePersonSelection As String
            sourcePersonSelection = "1,2,3"

            Try
                Objects.ImportExceptionList.ExportCsv(Nothing, writer)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
                'Expected
            End Try

            Try
                Objects.ImportExceptionList.ExportCsv(mStudyConnection, Nothing)
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
                'Expected
            End Try

            Objects.ImportExceptionList.ExportCsv(mStudyConnection, writer)
            ' Any non-empty CSV text passes, so the column layout and row contents are not
            ' verified.
            Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")

        End Sub


    End Class
End Namespace
