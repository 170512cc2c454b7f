' Checks that ObservedDeathList can be constructed. It also checks that its shared XML and CSV
' exporters reject Nothing for each of their four arguments in turn, and write non-empty output
' when given the study connection, the system connection, the study and a writer. Both export
' tests follow one pattern: one Try block per null argument, then a full call into a StringWriter
' whose length is checked. The connections and the study are fixture members, so every call
' depends on that shared state being ready before each test runs.
Imports System.IO
Imports NUnit.Framework

Namespace Tests.Unit

    <TestFixture()> _
    Public Class ObservedDeathListUnit
        Inherits UnitTestFixture

        ''' <summary>
        ''' Passes whenever the constructor returns without throwing, since a New expression never
        ''' yields Nothing.
        ''' </summary>
        <Test()> Public Sub ObservedDeathListConstruction()
            Dim cf As New Ltas.Objects.ObservedDeathList
            Assert.IsNotNull(cf, "Case 1 - null collection returned.")
        End Sub

        <Test()> Public Sub ExportXml()
            Dim writer As New StringWriter
            Dim startYear As String = "1,2,3"
            ' Assert.Fail throws an NUnit assertion exception, which this Catch does not match, so
            ' the test fails if the null is accepted; only an ArgumentNullException is swallowed.
            Try
                Ltas.Objects.ObservedDeathList.ExportXml( _
                    Nothing, mSystemConnection, mStudy, writer)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch exception As ArgumentNullException
            End Try
            Try
                Ltas.Objects.ObservedDeathList.ExportXml( _
                    mStudyConnection, Nothing, mStudy, writer)
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch exception As ArgumentNullException
            End Try
            Try
                Ltas.Objects.ObservedDeathList.ExportXml( _
                    mStudyConnection, mSystemConnection, Nothing, writer)
                Assert.Fail("Case 3 - expected ArgumentNullException")
            Catch exception As ArgumentNullException
            End Try
            Try
                Ltas.Objects.ObservedDeathList.ExportXml( _
                    mStudyConnection, mSystemConnection, mStudy, Nothing)
                Assert.Fail("Case 4 - expected ArgumentNullException")
            Catch exception As ArgumentNullException
            End Try
            ' With every argument set, the output must hold at least one character; its content is
            ' not checked here.
            Ltas.Objects.ObservedDeathList.ExportXml( _
                mStudyConnection, mSystemConnection, mStudy, writer)
            Assert.AreNotEqual(0, writer.ToString.Length, "Case 5 - writer empty")
        End Sub

        ''' <summary>
        ''' Same four null checks and final non-empty check as ExportXml, run against the CSV
        ''' exporter.
        ''' </summary>
        <Test()> Public Sub ExportCsv()
            Dim writer As New StringWriter
            Dim startYear As String = "1,2,3"
            Try
                Ltas.Objects.ObservedDeathList.ExportCsv( _
                    Nothing, mSystemConnection, mStudy, writer)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch exception As ArgumentNullException
            End Try
            Try
                Ltas.Objects.ObservedDeathList.ExportCsv( _
                    mStudyConnection, Nothing, mStudy, writer)
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch exception As ArgumentNullException
            End Try
            Try
                Ltas.Objects.ObservedDeathList.ExportCsv( _
                    mStudyConnection, mSystemConnection, Nothing, writer)
                Assert.Fail("Case 3 - expected ArgumentNullException")
            Catch exception As ArgumentNullException
            End Try
            Try
                Ltas.Objects.ObservedDeathList.ExportCsv( _
                    mStudyConnection, mSystemConnection, mStudy, Nothing)
                Assert.Fail("Case 4 - expected ArgumentNullException")
            Catch exception As ArgumentNullException
            End Try
            Ltas.Objects.ObservedDeathList.ExportCsv( _
                mStudyConnection, mSystemConnection, mStudy, writer)
            Assert.AreNotEqual(0, writer.ToString.Length, "Case 5 - writer empty")
        End Sub

    End Class
End Namespace
