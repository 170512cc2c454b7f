Imports Ltas.Database
Imports Ltas.Objects
Imports NUnit.Framework
Imports System.Data.SqlClient

Namespace Tests.Unit

    ''' <summary>
    ''' Tests for Race. Race rows are read from the RaceCategory table of the study's rate set
    ''' database, not the system database, and each test closes the connection it opens.
    ''' </summary>
    <TestFixture()> _
    Public Class RaceUnit
        Inherits UnitTestFixture

        '''Test no value in constructor
        '''Test null reader in constructor
        '''Load a race from the rate set database of the study
        '''Test that the race was loaded.
        <TestAttribute()> _
        Public Sub RaceConstruction()

            Dim testRace As New Race
            'Test no value in constructor
            Assert.IsNotNull(testRace, "Case 1 - null race returned.")
            'Test null reader in constructor
            Try
                testRace = New Race(CType(Nothing, SqlDataReader))
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            'Load a race from the rate set database of the study
            Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
            Dim command As SqlCommand = connection.CreateCommand
            command.CommandText = "SELECT RaceCatID, Description FROM RaceCategory"
            command.CommandType = CommandType.Text
            Dim reader As SqlDataReader = command.ExecuteReader
            Try
                ' Case 3 needs a RaceCategory row whose RaceCatID is not 0. With an empty table Id
                ' keeps its default 0 and the test fails.
                If reader.Read Then
                    testRace = New Race(reader)
                End If
            Finally
                ' The reader is closed before the connection, and both close even when the read
                ' throws.
                reader.Close()
                connection.Close()
            End Try

            'Test that the race was loaded.
            Assert.AreNotEqual(0, testRace.Id, "Case 3 - data did not load into race")

        End Sub

        '''Tests the default value of Id
        '''Tests setting Id to 1, 2 and 3
        <TestAttribute()> _
        Public Sub Id()

            Dim testRace As New Race
            ' Tests the default value
            Assert.AreEqual(0, testRace.Id, "Case 1 - Default value mismatch.")
            ' Tests setting Id to 1
            testRace.Id = 1
            Assert.AreEqual(1, testRace.Id, "Case 2 - New value mismatch.")
            ' Tests setting Id to 2
            testRace.Id = 2
            Assert.AreEqual(2, testRace.Id, "Case 3 - New value mismatch.")
            ' Tests setting Id to 3
            testRace.Id = 3
            Assert.AreEqual(3, testRace.Id, "Case 4 - New value mismatch.")

        End Sub

        '''Tests the default value of Description
        '''Tests setting Description to a value, to null and to an empty string
        <TestAttribute()> _
        Public Sub Description()

            Dim testRace As New Race
            ' Tests the default value
            Assert.AreEqual(Nothing, testRace.Description, "Case 1 - Default value mismatch.")
            ' Tests setting Description to a value, to null and to an empty string
            testRace.Description = "Test Description"
            Assert.AreEqual("Test Description", testRace.Description, "Case 2 - New value mismatch.")
            testRace.Description = Nothing
            Assert.AreEqual(Nothing, testRace.Description, "Case 3 - New value mismatch.")
            testRace.Description = String.Empty
            Assert.AreEqual(String.Empty, testRace.Description, "Case 4 - New value mismatch.")

        End Sub

        '''Tests loading Values
        <TestAttribute()> _
        Public Sub Load()

            Dim testRace As New Race
            ' Tests loading from a null reader
            Try
                testRace.Load(Nothing)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            'Tests loading Values
            Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
            Dim command As SqlCommand = connection.CreateCommand
            ' ORDER BY makes the first row the smallest RaceCatID, so this test fails if that id
            ' is 0.
            command.CommandText = "SELECT RaceCatID, Description FROM RaceCategory ORDER BY RaceCatID"
            command.CommandType = CommandType.Text
            Dim reader As SqlDataReader = command.ExecuteReader
            Try
                If reader.Read Then
                    testRace.Load(reader)
                End If
            Finally
                reader.Close()
                connection.Close()
            End Try
            Assert.AreNotEqual(0, testRace.Id, "Case 2 - data did not load into race")

        End Sub

        '''Tests preparing the insert command with a null connection
        '''Tests preparing the insert command with an open connection
        <TestAttribute()> _
        Public Sub PrepareInsertCommand()

            Dim testRace As New Race
            Try
                Race.PrepareInsertCommand(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
            End Try
            Dim connection As SqlConnection = _
                DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
            Dim command As SqlCommand = Race.PrepareInsertCommand(connection)
            ' The command is checked after its connection is closed, so only its creation is
            ' tested here, not its use.
            connection.Close()
            Assert.IsNotNull(command, "Case 2 - command null.")

        End Sub

        '''Tests ToString() with no description set
        '''Tests ToString() with a description set
        '''Tests ToString() with a null and an empty description
        <TestAttribute()> _
        Public Sub ToStringMethod()

            Dim testRace As New Race
            ' Tests ToString() with no description set
            Assert.AreEqual(Nothing, testRace.ToString, "Case 1 - Default value mismatch.")
            ' Tests ToString() with a description set
            testRace.Description = "Test Description"
            Assert.AreEqual("Test Description", testRace.ToString, "Case 2 - New value mismatch.")
            ' Tests ToString() with a null and an empty description
            testRace.Description = Nothing
            Assert.AreEqual(Nothing, testRace.ToString, "Case 3 - New value mismatch.")
            testRace.Description = String.Empty
            Assert.AreEqual(String.Empty, testRace.ToString, "Case 4 - New value mismatch.")

        End Sub

        '''Create new Race, set id and Description
        '''Test inserting with command null
        '''Prepare insert command and insert the race
        ''' Load the race again by selecting it by id
        ''' delete id from RaceCategory
        ''' Test Id Value
        ''' Test Description
        <TestAttribute()> _
        Public Sub Insert()

            'Create new Race, set id and Description
            Dim testRace As New Race
            ' Id 99 must not already exist in RaceCategory. The row is deleted by that id before
            ' the asserts run, so a failed assert does not leave it behind.
            testRace.Id = 99
            testRace.Description = "Test"
            'Test inserting with command null
            Try
                testRace.Insert(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
            End Try
            ' Prepare insert command and insert the race
            Dim connection As SqlConnection = DatabaseEngine.OpenRateSetConnection(mStudy.RateSet.DatabaseName)
            Dim command As SqlCommand = Race.PrepareInsertCommand(connection)
            ' Insert takes the command from PrepareInsertCommand, not a connection. The stored
            ' RaceCatID is the given Id, since the row is read back as 99 below.
            Try
                testRace.Insert(command)
                ' Load the race again by selecting it by id
                command = New SqlCommand( _
                    "Select RaceCatID,Description from RaceCategory where RaceCatId = 99", _
                    connection)
                Dim reader As SqlDataReader = command.ExecuteReader
                Try
                    reader.Read()
                    testRace = New Race(reader)
                Finally
                    reader.Close()
                End Try
            Finally
                Try
                    ' delete id from RaceCategory
                    command = New SqlCommand( _
                        "Delete from RaceCategory where RaceCatId = 99", _
                        connection)
                    command.ExecuteNonQuery()
                Finally
                    connection.Close()
                End Try
            End Try
            ' Test Id Value
            Assert.AreEqual(99, testRace.Id, "Case 2 - Id not saved")
            ' Test Description
            Assert.AreEqual("Test", testRace.Description, "Case 2 - Description not saved")

        End Sub

    End Class

End Namespace
