' NUnit tests for IcdRevision: its constructors, the Id, StartDate, EndDate and Description
' properties, loading from a data reader, and ToString. The reader-based cases query the system
' connection inherited from UnitTestFixture for the row whose IcdRevisionID is 5, so that row must
' exist. The property and ToString cases use only default instances and touch no database.
Imports System.Data.SqlClient

Imports NUnit.Framework

Imports Ltas.Utility

Namespace Tests.Unit

    <TestFixture()> Public Class IcdRevisionUnit
        Inherits UnitTestFixture

#Region " Constructor Tests "

        <Test()> Public Sub IcdRevisionConstruction()
            Dim icdRevision As New Objects.IcdRevision
            Assert.IsNotNull(icdRevision, "Case 1 - null icdRevision returned.")

            Try
                ' Casting Nothing to SqlDataReader selects the reader constructor, so its null
                ' check is the one exercised.
                icdRevision = New objects.IcdRevision(CType(Nothing, SqlDataReader))
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
                'Expected
            End Try

            Dim command As SqlCommand
            Dim reader As SqlDataReader
            command = mSystemConnection.CreateCommand()
            ' The WHERE clause pins the test to one known row rather than whichever row the server
            ' returns first. Load reuses the same column list.
            command.CommandText = "SELECT IcdRevisionID, Description, BeginDate, EndDate FROM IcdRevision WHERE IcdRevisionID = 5"
            command.CommandType = CommandType.Text

            reader = command.ExecuteReader()
            Try
                ' Without a matching row Read returns False, icdRevision stays a default instance
                ' with Id 0, and Case 3 fails.
                If reader.Read() Then
                    icdRevision = New objects.IcdRevision(reader)
                End If
            Finally
                ' Closing in Finally frees the connection even if the constructor throws, since
                ' the connection can hold only one open reader at a time.
                reader.Close()
            End Try
            Assert.AreNotEqual(0, icdRevision.Id, "Case 3 - data did not load into icdRevision")
        End Sub

#End Region

#Region " Method Tests "

        <Test()> Public Sub Id()
            Dim icdRevision As New objects.IcdRevision

            Assert.AreEqual(0, icdRevision.Id, "Case 1 - Default value mismatch.")
            icdRevision.Id = 1
            Assert.AreEqual(1, icdRevision.Id, "Case 2 - New value mismatch.")
            icdRevision.Id = 2
            Assert.AreEqual(2, icdRevision.Id, "Case 3 - New value mismatch.")
            icdRevision.Id = 3
            Assert.AreEqual(3, icdRevision.Id, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub StartDate()
            Dim icdRevision As New objects.IcdRevision

            ' Date.MinValue is the expected unset value. Both extremes and a single captured
            ' current time must round-trip exactly.
            Assert.AreEqual(Date.MinValue, icdRevision.StartDate, "Case 1 - Default value mismatch.")
            icdRevision.StartDate = Date.MaxValue
            Assert.AreEqual(Date.MaxValue, icdRevision.StartDate, "Case 2 - New value mismatch.")
            ' The time is captured once so the value set and the value expected are identical to
            ' the tick.
            Dim Now As Date = Date.Now
            icdRevision.StartDate = Now
            Assert.AreEqual(Now, icdRevision.StartDate, "Case 3 - New value mismatch.")
            icdRevision.StartDate = Date.MinValue
            Assert.AreEqual(Date.MinValue, icdRevision.StartDate, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub EndDate()
            Dim icdRevision As New objects.IcdRevision

            Assert.AreEqual(Date.MinValue, icdRevision.EndDate, "Case 1 - Default value mismatch.")
            icdRevision.EndDate = Date.MaxValue
            Assert.AreEqual(Date.MaxValue, icdRevision.EndDate, "Case 2 - New value mismatch.")
            Dim Now As Date = Date.Now
            icdRevision.EndDate = Now
            Assert.AreEqual(Now, icdRevision.EndDate, "Case 3 - New value mismatch.")
            icdRevision.EndDate = Date.MinValue
            Assert.AreEqual(Date.MinValue, icdRevision.EndDate, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Description()
            Dim icdRevision As New objects.IcdRevision

            ' Assert.AreEqual with Nothing checks for a null reference. Nothing and String.Empty
            ' are therefore distinct values that must both survive the setter unchanged.
            Assert.AreEqual(Nothing, icdRevision.Description, "Case 1 - Default value mismatch.")
            icdRevision.Description = "Test Description"
            Assert.AreEqual("Test Description", icdRevision.Description, "Case 2 - New value mismatch.")
            icdRevision.Description = Nothing
            Assert.AreEqual(Nothing, icdRevision.Description, "Case 3 - New value mismatch.")
            icdRevision.Description = String.Empty
            Assert.AreEqual(String.Empty, icdRevision.Description, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Load()
            Dim icdRevision As New objects.IcdRevision
            Try
                icdRevision.Load(Nothing)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
                'Expected
            End Try

            Dim command As SqlCommand
            Dim reader As SqlDataReader
            command = mSystemConnection.CreateCommand()
            command.CommandText = "SELECT IcdRevisionID, Description, BeginDate, EndDate FROM IcdRevision WHERE IcdRevisionID = 5"
            command.CommandType = CommandType.Text

            reader = command.ExecuteReader()
            Try
                If reader.Read() Then
                    icdRevision.Load(reader)
                End If
            Finally
                reader.Close()
            End Try
            Assert.AreNotEqual(0, icdRevision.Id, "Case 2 - data did not load into icdRevision")
        End Sub

        <Test()> Public Sub ToStringMethod()
            Dim icdRevision As New objects.IcdRevision

            ' ToString is expected to return Description unchanged in every case. For an unset
            ' description that means Nothing, not the type name or an empty string.
            Assert.AreEqual(Nothing, icdRevision.ToString(), "Case 1 - Default value mismatch.")
            icdRevision.Description = "Test Description"
            Assert.AreEqual("Test Description", icdRevision.ToString(), "Case 2 - New value mismatch.")
            icdRevision.Description = Nothing
            Assert.AreEqual(Nothing, icdRevision.ToString(), "Case 3 - New value mismatch.")
            icdRevision.Description = String.Empty
            Assert.AreEqual(String.Empty, icdRevision.ToString(), "Case 4 - New value mismatch.")
        End Sub

#End Region

    End Class
End Namespace
