Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports Ltas.Objects
Imports NUnit.Framework

Namespace Tests.Unit
  ''' <summary>
  ''' Tests for HistoryList construction and its shared ExportXml method.
  ''' </summary>
  <TestFixture()> Public Class HistoryListUnit
    Inherits UnitTestFixture

    <Test()> Public Sub HistoryListConstruction()

      Dim list As New HistoryList()

      Assert.IsNotNull(list, "Case 1 - null collection returned.")

    End Sub

    <Test()> Public Sub ExportXml()

      Dim writer As New StringWriter()

      'export xml without connection
      Try
        ' ExportXml takes the connection and the writer. Each must be rejected with
        ' ArgumentNullException when it is Nothing.
        HistoryList.ExportXml(Nothing, writer)
        Assert.Fail("Case 1 - expected ArgumentNullException")
      Catch ex As ArgumentNullException
        'if exception is not thrown the test will fail
      End Try

      'export xml without writer
      Try
        HistoryList.ExportXml(mStudyConnection, Nothing)
        Assert.Fail("Case 1 - expected ArgumentNullException")
      Catch ex As ArgumentNullException
        'if exception is not thrown the test will fail
      End Try

      HistoryList.ExportXml(mStudyConnection, writer)

      ' Only non-empty output is checked; the XML content is not validated.
      Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")

    End Sub
  End Class
End Namespace
