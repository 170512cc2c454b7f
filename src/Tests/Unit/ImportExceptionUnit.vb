#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports NUnit.Framework

#End Region

Namespace Tests.Unit

    ''' <summary>
    ''' Tests for ImportException. Every test that touches the database needs the inherited
    ''' mStudyConnection to be open, because CreateCommand and ExecuteReader run on it directly.
    ''' </summary>
    <TestFixture()> _
    Public Class ImportExceptionUnit
        Inherits UnitTestFixture

#Region " Constructors "

        ''' <summary>
        ''' Covers the three ways to build the record: no arguments, a null reader, and a reader
        ''' positioned on a row of the Exceptions table.
        ''' </summary>
        <Test()> Public Sub ImportExceptionConstruction()

            Dim myException As New Objects.ImportException
            Assert.IsNotNull(myException, "Case 1 - null importException returned.")

            Try

                myException = New Objects.ImportException(Nothing)
                ' Assert.Fail throws an NUnit assertion exception, not ArgumentNullException, so
                ' the Catch below lets it through and the test fails when no exception is thrown.
                Assert.Fail("Case 2 - expected ArgumentNullException")

            Catch ex As ArgumentNullException
                ' Expected
            End Try

            Dim myCommand As SqlCommand = mStudyConnection.CreateCommand
            ' Action is bracketed so SQL Server reads it as a column name and not as a keyword.
            myCommand.CommandText = "SELECT PersonID,InFile,Gender,Race,VitalStatus,Message,Fields,Line,BadData,[Action] FROM Exceptions ORDER BY ExceptionID"
            myCommand.CommandType = CommandType.Text

            Dim myReader As SqlDataReader = myCommand.ExecuteReader()

            Try

                ' If the table has no rows, Read returns False and the instance from Case 1 is
                ' kept. Its Person default of String.Empty is still not Nothing, so the Case 3
                ' check passes either way.
                If myReader.Read Then
                    myException = New Objects.ImportException(myReader)
                End If

            Finally
                ' Closing in Finally frees the shared connection. Without multiple active result
                ' sets, a reader left open would make the next command on mStudyConnection fail.
                myReader.Close()
            End Try

            Assert.IsNotNull(myException.Person, "Case 3 - data did not load into importException")

        End Sub

#End Region

#Region " Properties "

#Region " Person "

        ''' <summary>
        ''' Each string property test follows the same pattern: default String.Empty, a set value,
        ''' Nothing, then String.Empty again.
        ''' </summary>
        <Test()> Public Sub Person()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test default value.
            Assert.AreEqual(String.Empty, myException.Person, "Case 1 - Default value mismatch.")

            ' Case 2 - Test setting new value.
            myException.Person = "TestId001"
            Assert.AreEqual("TestId001", myException.Person, "Case 2 - New value mismatch.")

            ' Case 3 - Test that changes to a new value.
            myException.Person = Nothing
            ' The setter must keep Nothing as Nothing. If it turned Nothing into String.Empty,
            ' this check would fail, because NUnit does not treat null and an empty string as
            ' equal.
            Assert.AreEqual(Nothing, myException.Person, "Case 3 - New value mismatch.")

            ' Case 4 - Test setting an empty string.
            myException.Person = String.Empty
            Assert.AreEqual(String.Empty, myException.Person, "Case 4 - New value mismatch.")

        End Sub

#End Region

#Region " Race "

        <Test()> Public Sub Race()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test default value.
            Assert.AreEqual(String.Empty, myException.Race, "Case 1 - Default value mismatch.")

            ' Case 2 - Test setting new value.
            myException.Race = "TestId001"
            Assert.AreEqual("TestId001", myException.Race, "Case 2 - New value mismatch.")

            ' Case 3 - Test that changes to a new value.
            myException.Race = Nothing
            Assert.AreEqual(Nothing, myException.Race, "Case 3 - New value mismatch.")

            ' Case 4 - Test setting an empty string.
            myException.Race = String.Empty
            Assert.AreEqual(String.Empty, myException.Race, "Case 4 - New value mismatch.")

        End Sub

#End Region

#Region " Gender "

        <Test()> Public Sub Gender()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test default value.
            Assert.AreEqual(String.Empty, myException.Gender, "Case 1 - Default value mismatch.")

            ' Case 2 - Test setting new value.
            myException.Gender = "TestId001"
            Assert.AreEqual("TestId001", myException.Gender, "Case 2 - New value mismatch.")

            ' Case 3 - Test that changes to a new value.
            myException.Gender = Nothing
            Assert.AreEqual(Nothing, myException.Gender, "Case 3 - New value mismatch.")

            ' Case 4 - Test setting an empty string.
            myException.Gender = String.Empty
            Assert.AreEqual(String.Empty, myException.Gender, "Case 4 - New value mismatch.")

        End Sub


#End Region

#Region " VitalStatus "

        <Test()> Public Sub VitalStatus()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test default value.
            Assert.AreEqual(String.Empty, myException.VitalStatus, "Case 1 - Default value mismatch.")

            ' Case 2 - Test setting new value.
            myException.VitalStatus = "TestId001"
            Assert.AreEqual("TestId001", myException.VitalStatus, "Case 2 - New value mismatch.")

            ' Case 3 - Test that changes to a new value.
            myException.VitalStatus = Nothing
            Assert.AreEqual(Nothing, myException.VitalStatus, "Case 3 - New value mismatch.")

            ' Case 4 - Test setting an empty string.
            myException.VitalStatus = String.Empty
            Assert.AreEqual(String.Empty, myException.VitalStatus, "Case 4 - New value mismatch.")

        End Sub

#End Region

#Region " Action "

        <Test()> Public Sub Action()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test default value.
            Assert.AreEqual(String.Empty, myException.Action, "Case 1 - Default value mismatch.")

            ' Case 2 - Test setting new value.
            myException.Action = "TestAction"
            Assert.AreEqual("TestAction", myException.Action, "Case 2 - New value mismatch.")

            ' Case 3 - Test that changes to a new value.
            myException.Action = Nothing
            Assert.AreEqual(Nothing, myException.Action, "Case 3 - New value mismatch.")

            ' Case 4 - Test setting an empty string.
            myException.Action = String.Empty
            Assert.AreEqual(String.Empty, myException.Action, "Case 4 - New value mismatch.")

        End Sub

#End Region

#Region " BadData "

        <Test()> Public Sub BadData()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test default value.
            Assert.AreEqual(String.Empty, myException.BadData, "Case 1 - Default value mismatch.")

            ' Case 2 - Test setting new value.
            myException.BadData = "TestBadData"
            Assert.AreEqual("TestBadData", myException.BadData, "Case 2 - New value mismatch.")

            ' Case 3 - Test that changes to a new value.
            myException.BadData = Nothing
            Assert.AreEqual(Nothing, myException.BadData, "Case 3 - New value mismatch.")

            ' Case 4 - Test setting an empty string.
            myException.BadData = String.Empty
            Assert.AreEqual(String.Empty, myException.BadData, "Case 4 - New value mismatch.")

        End Sub

#End Region

#Region " InFile "

        <Test()> Public Sub InFile()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test default value.
            Assert.AreEqual(String.Empty, myException.InFile, "Case 1 - Default value mismatch.")

            ' Case 2 - Test setting new value.
            myException.InFile = "TestInFile"
            Assert.AreEqual("TestInFile", myException.InFile, "Case 2 - New value mismatch.")

            ' Case 3 - Test that changes to a new value.
            myException.InFile = Nothing
            Assert.AreEqual(Nothing, myException.InFile, "Case 3 - New value mismatch.")

            ' Case 4 - Test setting an empty string.
            myException.InFile = String.Empty
            Assert.AreEqual(String.Empty, myException.InFile, "Case 4 - New value mismatch.")

        End Sub

#End Region

#Region " Fields "

        <Test()> Public Sub Fields()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test default value.
            Assert.AreEqual(String.Empty, myException.Fields, "Case 1 - Default value mismatch.")

            ' Case 2 - Test setting new value.
            myException.Fields = "TestFields"
            Assert.AreEqual("TestFields", myException.Fields, "Case 2 - New value mismatch.")

            ' Case 3 - Test that changes to a new value.
            myException.Fields = Nothing
            Assert.AreEqual(Nothing, myException.Fields, "Case 3 - New value mismatch.")

            ' Case 4 - Test setting an empty string.
            myException.Fields = String.Empty
            Assert.AreEqual(String.Empty, myException.Fields, "Case 4 - New value mismatch.")

        End Sub

#End Region

#Region " Message "

        <Test()> Public Sub Message()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test default value.
            Assert.AreEqual(String.Empty, myException.Message, "Case 1 - Default value mismatch.")

            ' Case 2 - Test setting new value.
            myException.Message = "TestMessage"
            Assert.AreEqual("TestMessage", myException.Message, "Case 2 - New value mismatch.")

            ' Case 3 - Test that changes to a new value.
            myException.Message = Nothing
            Assert.AreEqual(Nothing, myException.Message, "Case 3 - New value mismatch.")

            ' Case 4 - Test setting an empty string.
            myException.Message = String.Empty
            Assert.AreEqual(String.Empty, myException.Message, "Case 4 - New value mismatch.")

        End Sub

#End Region

#Region " Line "

        ''' <summary>
        ''' Line is numeric, so it defaults to 0 rather than String.Empty.
        ''' </summary>
        <Test()> Public Sub Line()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test default value.
            Assert.AreEqual(0, myException.Line, "Case 1 - Default value mismatch.")

            ' Case 2 - Test setting new value.
            myException.Line = 1
            Assert.AreEqual(1, myException.Line, "Case 2 - New value mismatch.")

            ' Case 3 - Test that changes to a new value.
            myException.Line = 2
            Assert.AreEqual(2, myException.Line, "Case 3 - New value mismatch.")

            ' Case 4 - Test that changes to another new value.
            myException.Line = 3
            Assert.AreEqual(3, myException.Line, "Case 4 - New value mismatch.")

        End Sub

#End Region

#End Region

#Region " Methods "

#Region " Load "

        ''' <summary>
        ''' Load fills an existing instance from the current row of a reader, and rejects a null
        ''' reader.
        ''' </summary>
        <Test()> Public Sub Load()

            Dim myException As New Objects.ImportException

            Try

                ' Case 1 - Test that an exception is thrown when null reader is passed.
                myException.Load(Nothing)
                ' As in the constructor test, this Fail escapes the Catch when Load does not
                ' throw.
                Assert.Fail("Case 1 - expected ArgumentNullException")

            Catch ex As ArgumentNullException
                ' Expected
            End Try

            Dim myCommand As SqlCommand = mStudyConnection.CreateCommand
            myCommand.CommandText = "SELECT PersonID,InFile,Gender,Race,VitalStatus,Message,Fields,Line,BadData,[Action] FROM Exceptions ORDER BY ExceptionID"
            myCommand.CommandType = CommandType.Text

            Dim myReader As SqlDataReader = myCommand.ExecuteReader()

            Try

                If myReader.Read Then
                    myException.Load(myReader)
                End If

            Finally
                myReader.Close()
            End Try

            Assert.IsNotNull(myException.Person, "Case 2 - data did not load into importException")

        End Sub

#End Region

#Region " Insert "

        ''' <summary>
        ''' PrepareInsertCommand is shared, so it is called on the type and not on an instance.
        ''' </summary>
        <Test()> Public Sub PrepareInsertCommand()

            Dim myException As New Objects.ImportException

            Try

                ' Case 1 - Test that exception thrown when null connection passed in.
                Objects.ImportException.PrepareInsertCommand(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")

            Catch argumentException As ArgumentNullException
                ' Expected
            End Try

            ' Case 2 - Test command is initialized.
            Dim myCommand As SqlCommand = Objects.ImportException.PrepareInsertCommand(mStudyConnection)
            Assert.IsNotNull(myCommand, "Case 2 - command null.")

        End Sub

        ''' <summary>
        ''' Line is not set here, so the row is inserted with the default value of 0.
        ''' </summary>
        <Test()> Public Sub Insert()

            Dim myException As New Objects.ImportException
            myException.Person = "000000001"
            myException.Race = "White"
            myException.Gender = "Male"
            myException.VitalStatus = "Alive"
            myException.Action = "Redeem"
            myException.InFile = "Person"
            myException.BadData = "XXX"
            myException.Fields = "BirthDate"
            myException.Message = "TestError!"

            Try

                myException.Insert(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")

            Catch argumentException As ArgumentNullException
                ' Expected
            End Try

            ' Case 2 - Insert a row into the database.
            Dim myCommand As SqlCommand = Objects.ImportException.PrepareInsertCommand(mStudyConnection)
            ' Insert takes the command from PrepareInsertCommand. The same command object is
            ' reused below for the reload query.
            myException.Insert(myCommand)

            ' Make sure we can reload the newly inserted database record.
            myCommand.CommandText = "SELECT PersonID,InFile,Gender,Race,VitalStatus,Message,Fields,Line,BadData,[Action] FROM Exceptions Where Message = 'TestError!'"

            Dim myReader As SqlDataReader = myCommand.ExecuteReader
            Try
                ' The constructor reads from the reader's current row, so Read must come before it.
                myReader.Read()
                myException = New Objects.ImportException(myReader)
            Finally
                myReader.Close()

                ' Remove the test record.
                myCommand = New SqlCommand("Delete from Exceptions Where Message = 'TestError!'", mStudyConnection)
                myCommand.ExecuteNonQuery()
            End Try

            ' Reloaded values should match the inserted values.
            Assert.AreEqual("XXX", myException.BadData, "Case 2 - BadData not saved")
            Assert.AreEqual("Redeem", myException.Action, "Case 2 - Action not saved")

        End Sub

#End Region

#Region " ExportXML "

        ''' <summary>
        ''' ExportXml must return non-empty text even for a record that holds only default values.
        ''' </summary>
        <Test()> Public Sub ExportXml()

            Dim myException As New Objects.ImportException

            ' Case 1 - Test that something is returned by base method.
            Dim myXml As String = myException.ExportXml
            ' A null result fails here, before the Length check below could throw a
            ' NullReferenceException.
            Assert.IsNotNull(myXml, "Case 1 - null result.")
            Assert.AreNotEqual(0, myXml.Length, "Case 1 - empty result.")

        End Sub

#End Region

#End Region

    End Class

End Namespace
