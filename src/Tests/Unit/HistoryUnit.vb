' NUnit tests for the History object: construction, property round-trips, loading from a data
' reader, preparing and running an insert, XML export, and the null-argument guards of its lookup
' methods. The database cases read through the study connection inherited from UnitTestFixture,
' and ExecuteReader requires that connection to be open. Reading cases need at least one History
' row. Insert adds a row with HistoryID 99 and deletes it again.
Imports System.Data.SqlClient
Imports System.Xml

Imports NUnit.Framework

Imports Ltas.Utility

Namespace Tests.Unit
    <TestFixture()> Public Class HistoryUnit
        Inherits UnitTestFixture

#Region " Constructor Tests "

        ''' <summary>
        ''' Covers all three ways to obtain a History: the default constructor, the reader
        ''' constructor given Nothing, and the reader constructor given a positioned row.
        ''' </summary>
        <Test()> Public Sub HistoryConstruction()
            Dim history As New Objects.History
            Assert.IsNotNull(history, "Case 1 - null history returned.")

            Try
                ' The cast pins Nothing to the SqlDataReader overload, so this call exercises that
                ' constructor's null check.
                history = New Objects.History(CType(Nothing, SqlDataReader))
                ' Assert.Fail throws an AssertionException, which the ArgumentNullException
                ' handler does not catch, so NUnit reports it as a failure.
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
                'Expected
            End Try

            Dim command As SqlCommand
            Dim reader As SqlDataReader
            command = mStudyConnection.CreateCommand()
            command.CommandText = "SELECT HistoryID, PersonID, BeginDate, EndDate FROM History"
            command.CommandType = CommandType.Text

            reader = command.ExecuteReader()
            Try
                ' On an empty table Read returns False, history keeps its default Id of 0, and
                ' Case 3 fails.
                If reader.Read() Then
                    history = New Objects.History(reader)
                End If
            Finally
                ' Closing in Finally frees the connection even if the constructor throws, because
                ' a SqlConnection without multiple active result sets allows only one open reader.
                reader.Close()
            End Try
            Assert.AreNotEqual(0, history.Id, "Case 3 - data did not load into history")
        End Sub

#End Region

#Region " Method Tests "

        <Test()> Public Sub Id()
            Dim history As New Objects.History

            Assert.AreEqual(0, history.Id, "Case 1 - Default value mismatch.")
            history.Id = 1
            Assert.AreEqual(1, history.Id, "Case 2 - New value mismatch.")
            history.Id = 2
            Assert.AreEqual(2, history.Id, "Case 3 - New value mismatch.")
            history.Id = 3
            Assert.AreEqual(3, history.Id, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub PersonId()
            Dim history As New Objects.History

            ' Passing Nothing makes NUnit test for a null reference. Cases 1 and 3 therefore
            ' require Nothing and Case 4 requires an empty string, so the property must keep the
            ' two distinct.
            Assert.AreEqual(Nothing, history.PersonId, "Case 1 - Default value mismatch.")
            history.PersonId = "TestId001"
            Assert.AreEqual("TestId001", history.PersonId, "Case 2 - New value mismatch.")
            history.PersonId = Nothing
            Assert.AreEqual(Nothing, history.PersonId, "Case 3 - New value mismatch.")
            history.PersonId = String.Empty
            Assert.AreEqual(String.Empty, history.PersonId, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub BeginDate()
            Dim history As New Objects.History

            Assert.AreEqual(Date.MinValue, history.BeginDate, "Case 1 - Default value mismatch.")
            history.BeginDate = Date.MaxValue
            Assert.AreEqual(Date.MaxValue, history.BeginDate, "Case 2 - New value mismatch.")
            ' The time is captured once so the assigned and expected values match to the tick,
            ' since two reads of Date.Now can differ. The local also shadows the Visual Basic Now
            ' function in this method.
            Dim Now As Date = Date.Now
            history.BeginDate = Now
            Assert.AreEqual(Now, history.BeginDate, "Case 3 - New value mismatch.")
            history.BeginDate = Date.MinValue
            Assert.AreEqual(Date.MinValue, history.BeginDate, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub EndDate()
            Dim history As New Objects.History

            Assert.AreEqual(Date.MinValue, history.EndDate, "Case 1 - Default value mismatch.")
            history.EndDate = Date.MaxValue
            Assert.AreEqual(Date.MaxValue, history.EndDate, "Case 2 - New value mismatch.")
            Dim Now As Date = Date.Now
            history.EndDate = Now
            Assert.AreEqual(Now, history.EndDate, "Case 3 - New value mismatch.")
            history.EndDate = Date.MinValue
            Assert.AreEqual(Date.MinValue, history.EndDate, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Line()
            Dim history As New Objects.History

            ' Line is not in the SELECT used by this fixture, so it is exercised only through its
            ' property.
            Assert.AreEqual(0, history.Line, "Case 1 - Default value mismatch.")
            history.Line = 1
            Assert.AreEqual(1, history.Line, "Case 2 - New value mismatch.")
            history.Line = 2
            Assert.AreEqual(2, history.Line, "Case 3 - New value mismatch.")
            history.Line = 3
            Assert.AreEqual(3, history.Line, "Case 4 - New value mismatch.")
        End Sub

        ''' <summary>
        ''' Same row precondition as the construction test, but an existing instance is populated
        ''' through Load.
        ''' </summary>
        <Test()> Public Sub Load()
            Dim history As New Objects.History
            Try
                history.Load(Nothing)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
                'Expected
            End Try

            Dim command As SqlCommand
            Dim reader As SqlDataReader
            command = mStudyConnection.CreateCommand()
            command.CommandText = "SELECT HistoryID, PersonID, BeginDate, EndDate FROM History"
            command.CommandType = CommandType.Text

            reader = command.ExecuteReader()
            Try
                If reader.Read() Then
                    history.Load(reader)
                End If
            Finally
                reader.Close()
            End Try
            Assert.AreNotEqual(0, history.Id, "Case 2 - data did not load into history")
        End Sub

        ''' <summary>
        ''' PrepareInsertCommand is shared and is called on the type. Case 2 checks only that a
        ''' command comes back, not its text or parameters.
        ''' </summary>
        <Test()> Public Sub PrepareInsertCommand()
            Dim history As New Objects.History

            Try
                Objects.History.PrepareInsertCommand(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
                '
            End Try

            Dim command As SqlCommand = Objects.History.PrepareInsertCommand(mStudyConnection)
            Assert.IsNotNull(command, "Case 2 - command null.")
        End Sub


        ''' <summary>
        ''' Round-trips a record: inserts a History with Id 99, reads that row back into a fresh
        ''' instance and compares Id and PersonId.
        ''' </summary>
        <Test()> Public Sub Insert()
            Dim history As New Objects.History

            history.Id = 99
            history.PersonId = "000000001"
            history.BeginDate = New DateTime(1999, 1, 1)
            history.EndDate = New DateTime(2002, 12, 31)

            Try
                history.Insert(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
                '
            End Try

            Dim command As SqlCommand
            command = Objects.History.PrepareInsertCommand(mStudyConnection)

            history.Insert(command)

            ' The insert command is reused for the read-back by swapping its text. The parameters
            ' it still carries are not referenced by this query.
            command.CommandText = "SELECT HistoryID, PersonID, BeginDate, EndDate FROM History where HistoryID = 99"
            Dim reader As SqlDataReader
            reader = command.ExecuteReader()
            Try
                reader.Read()
                history = New Objects.History(reader)
            Finally
                reader.Close()

                ' The delete runs in Finally so row 99 is removed even when the read-back throws,
                ' keeping later runs from meeting a leftover row.
                command = New SqlCommand("Delete from History where HistoryId = 99", mStudyConnection)
                command.ExecuteNonQuery()
            End Try

            ' The assertions run after cleanup, so a mismatch cannot leave the test row behind.
            ' BeginDate and EndDate are set but never compared.
            Assert.AreEqual(99, history.Id, "Case 2 - Id not saved")
            Assert.AreEqual("000000001", history.PersonId, "Case 2 - PersonId not saved")
        End Sub

        <Test()> Public Sub ExportXml()
            ' Setup test objects.
            Dim history As New Objects.History

            ' Exercise and verify test cases.
            Dim xml As String
            ' Called on a default instance with nothing set, so any non-empty text passes.
            xml = history.ExportXml()

            Assert.IsNotNull(xml, "Case 1 - null result.")
            Assert.AreNotEqual(0, xml.Length, "Case 1 - empty result.")
        End Sub

        ''' <summary>
        ''' Each case nulls exactly one of the three arguments and keeps the others valid, so each
        ''' guard is exercised on its own.
        ''' </summary>
        <Test()> Public Sub GetFailedValidations()
            ' Setup test objects.
            Dim History As New Objects.History
            Dim person As New ltas.Objects.Person

            ' Exercise and verify test cases.
            Try
                History.GetFailedValidations(Nothing, mStudy, person)
                Assert.Fail("Case 1 - ArgumentNullException expected")
            Catch ex As ArgumentNullException
                '
            End Try

            Try
                History.GetFailedValidations(mSystemConnection, Nothing, person)
                Assert.Fail("Case 2 - ArgumentNullException expected")
            Catch ex As ArgumentNullException
                '
            End Try

            Try
                History.GetFailedValidations(mSystemConnection, mStudy, Nothing)
                Assert.Fail("Case 3 - ArgumentNullException expected")
            Catch ex As ArgumentNullException
                '
            End Try

        End Sub

        <Test()> Public Sub GetStratifiers()
            ' Setup test objects.
            Dim History As New Objects.History
            Dim person As New ltas.Objects.Person

            ' Exercise and verify test cases.
            Try
                ' GetStratifiers takes the study connection and the study's ImportOptions.
                ' GetTransforms instead takes the system connection and the study itself.
                Objects.History.GetStratifiers(Nothing, mStudy.ImportOptions)
                Assert.Fail("Case 1 - ArgumentNullException expected")
            Catch ex As ArgumentNullException
                '
            End Try

            Try
                Objects.History.GetStratifiers(mStudyConnection, Nothing)
                Assert.Fail("Case 2 - ArgumentNullException expected")
            Catch ex As ArgumentNullException
                '
            End Try

        End Sub

        <Test()> Public Sub GetTransforms()
            ' Setup test objects.
            Dim History As New Objects.History
            Dim person As New ltas.Objects.Person

            ' Exercise and verify test cases.
            Try
                Objects.History.GetTransforms(Nothing, mStudy)
                Assert.Fail("Case 1 - ArgumentNullException expected")
            Catch ex As ArgumentNullException
                '
            End Try

            Try
                Objects.History.GetTransforms(mSystemConnection, Nothing)
                Assert.Fail("Case 2 - ArgumentNullException expected")
            Catch ex As ArgumentNullException
                '
            End Try

        End Sub

#End Region

    End Class

End Namespace
