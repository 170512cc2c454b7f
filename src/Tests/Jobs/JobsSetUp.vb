Imports System.IO
Imports NUnit.Framework

Namespace Tests.Jobs
''' <summary>
''' The test runner starts in the folder of the tested assembly (bin). The program reads Setup\,
''' Data\, Reports\ and Tests\ beside that folder, so the job tests run from there.
''' </summary>
<SetUpFixture()> _
Public Class JobsSetUp

    <SetUp()> Public Sub RunBesideStartupFolder()
        If Not Directory.Exists("Setup") Then
            Environment.CurrentDirectory = Path.GetDirectoryName(Environment.CurrentDirectory)
        End If
    End Sub

End Class
End Namespace
