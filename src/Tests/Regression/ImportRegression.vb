Imports System.IO
Imports NUnit.Framework

Namespace Tests.Regression

    ''' <summary>
    ''' These follow the same steps as the validation tests (load options, save, import, export
    ''' exceptions, compare) for single regression cases.
    ''' </summary>
    <TestFixture()> _
    Public Class ImportRegression
        Inherits BaseTestFixture

        ''' <summary>
        ''' Person Import file w/ empty DODs.
        ''' </summary>
        <Test()> Public Sub B45()

            'Force Dates to generate errors -- not in pure CSV
            LoadDefaultOptions("B45")
            ' Options are saved through the study connection before LoadTestData so the import
            ' runs with them.
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\B45ActualIE.xml")
            ' FileMode.Create replaces any file left by an earlier run.
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            ' Closing flushes the StreamWriter; without it the comparison below could read a
            ' partial file.
            writer.Close()

            CompareDiffAndScore(filename, "B45", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' Too many non-white characters in DOD field
        ''' </summary>
        <Test()> Public Sub K135()

            'Force Dates to generate errors -- not in pure CSV
            LoadDefaultOptions("K135")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\K135ActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "K135", "IE", "Import Exceptions")

        End Sub

    End Class

End Namespace
