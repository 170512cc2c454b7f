Imports Ltas.Database
Imports Ltas.Objects
Imports Ltas.Dialogs
Imports Ltas.Utility
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports NUnit.Framework

Namespace Tests
''' <summary>
''' Shared base for fixtures that need both databases. Derived fixtures read mSystemConnection,
''' mStudyConnection and mStudy, which stay open for the whole fixture.
''' </summary>
Public Class BaseTestFixture

    'Member declarations
    Protected mSystemConnection As SqlConnection
    Protected mStudyConnection As SqlConnection
    Protected mStudy As Study

#Region "Setup and Teardown"

    ''' <summary>
    ''' Runs once per fixture, not per test. The system connection must be opened before Study.Load,
    ''' because Load takes it along with the study database name and path.
    ''' </summary>
    <TestFixtureSetUp()> Public Sub Setup()

        'Open the LTAS system database
        mSystemConnection = DatabaseEngine.OpenSystemConnection()

        'Create the Study object
        mStudy = New Study

        'Open the Study
        Dim path As String = GetTestDatabasePath()
        mStudyConnection = DatabaseEngine.OpenStudyDatabase(path)

        'Load the study
        mStudy.Load(mSystemConnection, mStudyConnection.Database, path)

    End Sub

    ''' <summary>
    ''' Each connection is checked for Nothing, so a Setup that failed partway still closes whatever
    ''' it had opened.
    ''' </summary>
    <TestFixtureTearDown()> Public Sub Teardown()

        'Close the study database if it was opened
        If Not mStudyConnection Is Nothing Then
            mStudyConnection.Close()
            mStudyConnection = Nothing
        End If

        'Close the system database if it was opened
        If Not mSystemConnection Is Nothing Then
            mSystemConnection.Close()
            mSystemConnection = Nothing
        End If

        'Release the study
        mStudy = Nothing

    End Sub

#End Region

#Region "Path Functions"

    ' Get a full path to a file or folder in /bin/Tests/...
    Protected Shared Function GetTestPath(ByVal test As String) As String
        Dim subdir As String = Application.StartupPath
        ' Drops the last path segment and keeps the trailing separator: "C:\LTAS.NET\Source\bin"
        ' becomes "C:\LTAS.NET\Source\", so GetTestPath("Data\X") gives
        ' "C:\LTAS.NET\Source\Tests\Data\X".
        subdir = subdir.Substring(0, subdir.LastIndexOf("\") + 1)
        Return subdir + "Tests\" + test
    End Function

    ' Get the path of the default test database
    Protected Shared Function GetTestDatabasePath() As String
        Dim subdir As String = Application.StartupPath
        subdir = subdir.Substring(0, subdir.LastIndexOf("\") + 1)
        Return subdir + "Tests\Data\TestStudy.ltas"
    End Function

#End Region

#Region "Compare Functions"

    'Compare the XmlEmitter output to the expected value and generate
    'the diff and score reports if any differences are found
    Protected Shared Sub CompareDiffAndScore(ByVal path As String, _
                                             ByVal test As String, _
                                             ByVal suffix As String, _
                                             ByVal title As String)

        'Get the xml comparison result
        Dim ostr As New MemoryStream()
        ' Expected file names are built from test and suffix: test "Foo" with suffix "1" gives
        ' "Expected/FooExpected1.xml".
        Dim expected As String = GetTestPath("Expected/" + test + "Expected" + suffix + ".xml")
        Dim result As Boolean = CompareResults(expected, path, ostr)

        'Get diff report path (diff report is an html file)
        Dim difference As String = GetTestPath("Failures/" + test + "Diff" + suffix + ".html")

        'If there are differences then generate reports that contain
        'the differences
        If (result = False) Then
            'Generate the diffgram file
            GenerateDiffFile(test, title, difference, expected, ostr)
        Else
            'No differences were found so remove the report files
            File.Delete(difference)
            ' The actual output is deleted only when it matches, so a failing run leaves both the
            ' output and its diff report for inspection.
            File.Delete(path)
        End If

        'Assert that the report matches the base
        Assert.IsTrue(result, "Results do not match. See " + difference)

    End Sub

    ' Compare two xml files and return true if they match
    Protected Shared Function CompareResults(ByVal sourceXmlFile As String, ByVal resultXmlFile As String, ByVal differences As System.IO.Stream) As Boolean
        ' Differences in whitespace alone do not count as a mismatch.
        Dim options As XmlDiffOptions = XmlDiffOptions.IgnoreWhitespace
        Dim xmlWriter As New XmlTextWriter(New StreamWriter(differences))
        Dim diff As New XmlDiff(options)
        ' The diffgram is written into the stream passed in, which GenerateDiffFile later reads
        ' back.
        Dim retval As Boolean = diff.Compare(sourceXmlFile, resultXmlFile, False, xmlWriter)
        Return retval
    End Function

    ' Generate the diff report (viewable html file)
    Protected Shared Sub GenerateDiffFile(ByVal test As String, ByVal title As String, ByVal resultHtmlViewFile As String, ByVal sourceXmlFile As String, ByVal diffGram As System.IO.Stream)

        Dim viewWriter As TextWriter = New StreamWriter(New FileStream(resultHtmlViewFile, FileMode.Create, FileAccess.Write))
        viewWriter.WriteLine("<html><head>")
        viewWriter.WriteLine("<style TYPE='text/css' MEDIA='screen'>")
        viewWriter.Write("<!-- td { font-family: Courier New; font-size:14; } th { font-family: Arial; } p { font-family: Arial; } -->")
        viewWriter.WriteLine("</style></head>")

        viewWriter.WriteLine("<body><h3 style='font-family:Arial'>Test " + test + "</h3><h4>" + title + "</h4><table border='0'><tr><td><table border='0'>")
        viewWriter.WriteLine("<tr><th>Expected</th><th>Actual</th></tr><tr><td colspan=2><hr size=1></td></tr>")

        ' Rewind so the diffgram reader starts at the first byte written rather than the current
        ' position.
        diffGram.Seek(0, SeekOrigin.Begin)

        Dim viewer As New XmlDiffView
        Dim sourceReader As XmlTextReader = New XmlTextReader(sourceXmlFile)
        ' With no resolver, external references in the expected file are not fetched while it is
        ' read.
        sourceReader.XmlResolver = Nothing
        viewer.Load(sourceReader, New XmlTextReader(diffGram))
        viewer.GetHtml(viewWriter)

        ' Closes the two nested tables opened in the body header.
        viewWriter.WriteLine("</table></table></body></html>")
        viewWriter.Close()
        sourceReader.Close()

    End Sub

#End Region

#Region "Load Test Data Functions"

    'Load default options from test subdirectory
    Protected Sub LoadDefaultOptions(ByVal test As String)

        'Get the path to the test folder
        Dim d As String = GetTestPath("Data\" + test)

        'Prepare the import options
        mStudy.ImportOptions = ImportOptions.SystemDefaults
        ' Expected XML files depend on this rate set and on global ICD revision 9. Changing either
        ' invalidates every expected file.
        mStudy.ImportOptions.RateSet = "LTAS_Us92ur"
        mStudy.ImportOptions.IcdRevisionGlobalRev = 9
        mStudy.ImportOptions.IcdRevisionAtTimeOfDeath = False
        mStudy.ImportOptions.IcdRevisionUsingGlobal = True
        ' d has no trailing separator, so test must end with "\": test "Case1\" gives
        ' "...Tests\Data\Case1\Person.txt".
        mStudy.ImportOptions.PersonFile = d + "Person.txt"
        mStudy.ImportOptions.OutcomeFile = d + "Outcome.txt"
        mStudy.ImportOptions.HistoryFile = d + "History.txt"
        mStudy.ImportOptions.BeginRiskFromPersonFile = True
        ' Options are saved to the study database because LoadTestData and StratifyTestData reload
        ' the study from it. Unsaved options would be lost.
        mStudy.ImportOptions.Update(mStudyConnection)

        'Save the stratify options
        mStudy.StratifyOptions.Update(mStudyConnection)

    End Sub

    'Load the test data in the studyConnection database
    'using the options in the study variable
    Protected Sub LoadTestData()

        ' The reload picks up options saved by LoadDefaultOptions, so call that first.
        mStudy.Load(mSystemConnection, mStudyConnection.Database, GetTestDatabasePath)
        Dim engine As New Ltas.Import.ImportEngine
        engine.Execute(mSystemConnection, mStudyConnection, mStudy)

    End Sub

    Protected Sub StratifyTestData()
        mStudy.Load(mSystemConnection, mStudyConnection.Database, GetTestDatabasePath)
        ' Applies the stratify options to the study database before the engine runs against it.
        StratifyWizard.ApplyOptions(mStudy.StratifyOptions, mStudyConnection)
        Dim engine As New Ltas.Stratify.StratifyEngine
        engine.Execute(mSystemConnection, mStudyConnection, mStudy)
    End Sub

#End Region

End Class
End Namespace
