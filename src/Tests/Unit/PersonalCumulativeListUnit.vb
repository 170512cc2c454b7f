' Tests that PersonalCumulativeList can be constructed and checks its two shared exporters,
' ExportXml and ExportCsv, which take a connection, a writer and a Boolean. Each exporter must
' reject a null connection or a null writer with ArgumentNullException. Given mStudyConnection,
' each must write non-empty text.
Imports System.IO

Imports NUnit.Framework

Imports Ltas.Objects

Namespace Tests.Unit
<TestFixture()> Public Class PersonalCumulativeListUnit
  Inherits UnitTestFixture

  <Test()> Public Sub PersonalCumulativeListConstruction()
    Dim personalCumulativeList As New PersonalCumulativeList
    Assert.IsNotNull(personalCumulativeList, "Case 1 - null collection returned.")
  End Sub

  <Test()> Public Sub ExportXml()

    Dim writer As New StringWriter

    Try
      PersonalCumulativeList.ExportXml(Nothing, writer, False)
      Assert.Fail("Case 1 - expected ArgumentNullException")
    Catch ex As ArgumentNullException
    End Try

    Try
      PersonalCumulativeList.ExportXml(mStudyConnection, Nothing, False)
      Assert.Fail("Case 1 - expected ArgumentNullException")
    Catch ex As ArgumentNullException
    End Try

    ' The Boolean is False in every call here, so only that setting is exercised, and the output
    ' is judged by its length alone.
    PersonalCumulativeList.ExportXml(mStudyConnection, writer, False)
    Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")

  End Sub

  <Test()> _
  Public Sub ExportCsv()
    Dim writer As New StringWriter

    Try
      PersonalCumulativeList.ExportCsv(Nothing, writer, False)
      Assert.Fail("Case 1 - expected ArgumentNullException")
    Catch ex As ArgumentNullException
    End Try

    Try
      PersonalCumulativeList.ExportCsv(mStudyConnection, Nothing, False)
      Assert.Fail("Case 1 - expected ArgumentNullException")
    Catch ex As ArgumentNullException
    End Try

    ' The CSV output is judged the same way, by its length alone and with the Boolean False.
    PersonalCumulativeList.ExportCsv(mStudyConnection, writer, False)
    Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")

  End Sub

End Class
End Namespace
