' Tests that PersonList can be constructed and that its shared ExportXml rejects a null connection
' or a null writer. Given mStudyConnection, ExportXml must write non-empty text into a
' StringWriter.
Imports System
Imports System.Data.SqlClient
Imports System.IO

Imports NUnit.Framework

Imports Ltas.Objects


Namespace Tests.Unit
<TestFixture()> Public Class PersonListUnit
  Inherits UnitTestFixture

  <Test()> _
  Public Sub PersonListConstruction()
    Dim personList As New PersonList
    Assert.IsNotNull(personList, "Case 1 - null collection returned.")
  End Sub

  <Test()> _
  Public Sub ExportXml()
    Dim writer As New StringWriter

    Try
      PersonList.ExportXml(Nothing, writer)
      Assert.Fail("Case 1 - expected ArgumentNullException")
    Catch ex As ArgumentNullException
    End Try

    Try
      PersonList.ExportXml(mStudyConnection, Nothing)
      Assert.Fail("Case 1 - expected ArgumentNullException")
    Catch ex As ArgumentNullException
    End Try

    ' Only the length is checked, so any non-empty output passes and the content is never parsed.
    PersonList.ExportXml(mStudyConnection, writer)
    Assert.AreNotEqual(0, writer.ToString.Length, "Case 3 - writer empty")
  End Sub

End Class
End Namespace
