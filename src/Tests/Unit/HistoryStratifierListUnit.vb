Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports Ltas.Objects
Imports NUnit.Framework

Namespace Tests.Unit
  ''' <summary>
  ''' Tests for HistoryStratifierList construction and its shared ExportXml method.
  ''' </summary>
  <TestFixture()> Public Class HistoryStratifierListUnit
    Inherits UnitTestFixture

    <Test()> Public Sub HistoryStratifierListConstruction()

      Dim list As New HistoryStratifierList()

      Assert.IsNotNull(list, "Case 1 - null collection returned.")

    End Sub

    <Test()> Public Sub ExportXml()

      Dim writer As New StringWriter()

      'export xml without connection
      Try
        ' The connection and the writer are each checked separately for ArgumentNullException when
        ' passed as Nothing.
        HistoryStratifierList.ExportXml(Nothing, writer)
        Assert.Fail("Case 1 - expected ArgumentNullException")
      Catch ex As ArgumentNullException
        'if exception is not thrown the test will fail
      End Try

      'export xml without writer
      Try
        HistoryStratifierList.ExportXml(mStudyConnection, Nothing)
        Assert.Fail("Case 1 - expected ArgumentNullException")
      Catch ex As ArgumentNullException
        'if exception is not thrown the test will fail
      End Try

      HistoryStratifierList.ExportXml(mStudyConnection, writer)

      ' Only non-empty output is checked; the XML content is not validated.
      Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")

    End Sub

  End Class
End Namespace
