Imports System.Data.SqlClient
Imports NUnit.Framework
Imports Ltas.Objects

Namespace Tests.Unit
    ''' <summary>
    ''' Needs at least one TemporalCategory row in the study database, or Case 2 fails.
    ''' </summary>
    <TestFixture()> _
    Public Class TemporalCategoryCollectionUnit
        Inherits UnitTestFixture

        ''' <summary>
        ''' Only checks that New returns an object. No database access happens here, so this case
        ''' passes even when the study database has no rows.
        ''' </summary>
        <Test()> _
        Public Sub TemporalCategoryCollectionConstruction()
            Dim collection As New TemporalCategoryCollection()
            Assert.IsNotNull(collection, "Case 1 - null collection returned.")
        End Sub

        <Test()> _
        Public Sub Load()
            ' The collection starts empty, so a non-zero Count in Case 2 can only come from the
            ' Load call on the study connection.
            Dim col As New TemporalCategoryCollection

            ' Assert.Fail throws NUnit's AssertionException, which the ArgumentNullException
            ' handler does not catch. So if Load accepts Nothing, the test fails, and any other
            ' exception type also escapes and fails it.
            Try
                ' The cast makes the call resolve to the Load taking a SqlConnection rather than
                ' leaving Nothing untyped.
                col.Load(DirectCast(Nothing, SqlConnection))
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try

            col.Load(mStudyConnection)
            ' AreNotEqual passes for any non-zero count, for example 1 row or 500, so it shows
            ' that something loaded but not which rows.
            Assert.AreNotEqual(0, col.Count, "Case 2 - data did not load into collection")
        End Sub

    End Class

    ''' <summary>
    ''' The property tests run on fresh in-memory objects. The reader-constructor, Load and Insert
    ''' tests read from or write to the TemporalCategory table through the shared study connection.
    ''' </summary>
    <TestFixture()> _
    Public Class TemporalCategoryUnit
        Inherits UnitTestFixture

        <Test()> _
        Public Sub TemporalCategoryConstruction()
            ' The parameterless constructor sets the defaults that the property tests below check:
            ' Id and StratifierId are 0, and Category and Description are String.Empty.
            Dim temporalCategory As New TemporalCategory()
            Assert.IsNotNull(temporalCategory, "Case 1 - null temporalCategory returned.")

            ' Case 2
            Try
                ' The cast picks the constructor taking a SqlDataReader for the Nothing argument.
                temporalCategory = New TemporalCategory(DirectCast(Nothing, SqlDataReader))
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try

            ' Case 3
            Dim command As SqlCommand
            ' CreateCommand binds the command to the study connection, which must already be open
            ' for ExecuteReader to succeed.
            command = mStudyConnection.CreateCommand
            ' Only the first row returned is used. The query has no ORDER BY, so the server
            ' decides which row that is.
            command.CommandText = "SELECT StratifierID, CategoryID, Label, CategoryWeight, CategoryDate, CategoryText FROM TemporalCategory"
            command.CommandType = CommandType.Text
            Dim reader As SqlDataReader = command.ExecuteReader
            Try
                ' If the table is empty, temporalCategory stays the default instance with Id 0, so
                ' Case 3 fails on the assert instead of throwing.
                If reader.Read Then
                    temporalCategory = New TemporalCategory(reader)
                End If
            Finally
                ' The reader is closed in Finally because the connection is shared with later
                ' commands. SqlClient allows only one open reader per connection unless MARS is
                ' on.
                reader.Close()
            End Try
            ' Id carries the CategoryID column, as the Insert round trip on CategoryId 99 shows.
            ' This case therefore passes only if the first row's CategoryID is non-zero.
            Assert.AreNotEqual(0, temporalCategory.Id, "Case 3 - data did not load into temporalCategory")
        End Sub

        <Test()> _
        Public Sub Id()
            ' Each property test checks the default, then sets and reads back three different
            ' values. A setter that ignores its argument, or a getter that returns a constant,
            ' fails by case 2 or 3.
            Dim tC As New TemporalCategory

            Assert.AreEqual(0, tC.Id, "Case 1 - Default value mismatch.")

            tC.Id = 1
            Assert.AreEqual(1, tC.Id, "Case 2 - New value mismatch.")

            tC.Id = 2
            Assert.AreEqual(2, tC.Id, "Case 3 - New value mismatch.")

            tC.Id = 3
            Assert.AreEqual(3, tC.Id, "Case 4 - New value mismatch.")
        End Sub

        <Test()> _
        Public Sub StratifierId()
            ' StratifierId defaults to 0 like Id, and only the values 1 to 3 are tried.
            Dim tC As New TemporalCategory

            Assert.AreEqual(0, tC.StratifierId, "Case 1 - Default value mismatch.")

            tC.StratifierId = 1
            Assert.AreEqual(1, tC.StratifierId, "Case 2 - New value mismatch.")

            tC.StratifierId = 2
            Assert.AreEqual(2, tC.StratifierId, "Case 3 - New value mismatch.")

            tC.StratifierId = 3
            Assert.AreEqual(3, tC.StratifierId, "Case 4 - New value mismatch.")
        End Sub

        <Test()> _
        Public Sub Category()
            Dim tC As New TemporalCategory

            ' A new category starts as String.Empty, not Nothing.
            Assert.AreEqual(String.Empty, tC.Category, "Case 1 - Default value mismatch.")

            ' The assert needs the exact same text back, so any trimming or case change in the
            ' property fails Case 2.
            tC.Category = "Test Category"
            Assert.AreEqual("Test Category", tC.Category, "Case 2 - New value mismatch.")

            tC.Category = Nothing
            ' Nothing must come back as Nothing, not be turned into String.Empty.
            Assert.AreEqual(Nothing, tC.Category, "Case 3 - New value mismatch.")

            ' Setting String.Empty after Nothing shows that the property can go from Nothing back
            ' to an empty string.
            tC.Category = String.Empty
            Assert.AreEqual(String.Empty, tC.Category, "Case 4 - New value mismatch.")
        End Sub

        <Test()> _
        Public Sub Description()
            ' Description runs through the same four cases as Category: default String.Empty, a
            ' value, Nothing kept as Nothing, then String.Empty.
            Dim tC As New TemporalCategory

            Assert.AreEqual(String.Empty, tC.Description, "Case 1 - Default value mismatch.")

            tC.Description = "Test Description"
            Assert.AreEqual("Test Description", tC.Description, "Case 2 - New value mismatch.")

            tC.Description = Nothing
            Assert.AreEqual(Nothing, tC.Description, "Case 3 - New value mismatch.")

            tC.Description = String.Empty
            Assert.AreEqual(String.Empty, tC.Description, "Case 4 - New value mismatch.")
        End Sub

        <Test()> _
        Public Sub Load()
            ' Load fills an existing instance in place, while the reader constructor builds a new
            ' one. Both must reject Nothing with ArgumentNullException.
            Dim tC As New TemporalCategory
            Try
                tC.Load(Nothing)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try

            Dim command As SqlCommand
            command = mStudyConnection.CreateCommand
            command.CommandText = "SELECT StratifierID, CategoryID, Label, CategoryWeight, CategoryDate, CategoryText FROM TemporalCategory"
            command.CommandType = CommandType.Text
            Dim reader As SqlDataReader = command.ExecuteReader
            Try
                ' Load is called only when Read finds a first row. On an empty table tC keeps Id
                ' 0, and Case 2 fails on the assert instead of throwing.
                If reader.Read Then
                    tC.Load(reader)
                End If
            Finally
                reader.Close()
            End Try
            Assert.AreNotEqual(0, tC.Id, "Case 2 - data did not load into temporalCategory")
        End Sub

        <Test()> _
        Public Sub PrepareInsertCommand()
            ' The null check comes first, so a failing Case 1 stops the test before any command is
            ' built for the study connection.
            Dim tC As New TemporalCategory

            Try
                tC.PrepareInsertCommand(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
            End Try

            Dim command As SqlCommand
            command = tC.PrepareInsertCommand(mStudyConnection)
            ' Case 2 checks only that a command comes back. It does not check its text or
            ' parameters, and the command is never executed, so no row is written.
            Assert.IsNotNull(command, "Case 2 - command null.")
        End Sub

        <Test()> _
        Public Sub ToStringMethod()
            Dim tC As New TemporalCategory

            ' ToString returns Description, so it follows every Description case, including
            ' Nothing.
            Assert.AreEqual(String.Empty, tC.ToString, "Case 1 - Default value mismatch.")

            tC.Description = "Test Description"
            Assert.AreEqual("Test Description", tC.ToString, "Case 2 - New value mismatch.")

            tC.Description = Nothing
            Assert.AreEqual(Nothing, tC.ToString, "Case 3 - New value mismatch.")

            tC.Description = String.Empty
            Assert.AreEqual(String.Empty, tC.ToString, "Case 4 - New value mismatch.")
        End Sub

        <Test()> _
        Public Sub Insert()
            ' The values set below are read back from the database after the insert. Id should
            ' come back as CategoryID 99 and Category as "Test".
            Dim tc As New TemporalCategory

            ' The select and the delete both look for CategoryId 99. The select reads the first
            ' row it finds with that id.
            tc.Id = 99
            ' The cleanup delete matches both StratifierId = 1 and CategoryId = 99. If either
            ' value changes here without changing the delete, the inserted row is left behind.
            tc.StratifierId = 1
            tc.Category = "Test"

            Try
                ' The null case runs before anything is inserted, so if Assert.Fail throws here,
                ' the test ends with no row written.
                tc.Insert(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
            End Try

            Dim command As SqlCommand

            ' The prepared command carries the study connection. That one command object is used
            ' for the insert and then for the select.
            command = tc.PrepareInsertCommand(mStudyConnection)
            ' The prepared insert command is reused for the select, so its CommandText is
            ' overwritten here.
            tc.Insert(command)

            ' Only CommandText changes. CommandType and the parameter collection stay on the
            ' command, and the literal 99 must match tc.Id above.
            command.CommandText = "SELECT StratifierID, CategoryID, Label, CategoryWeight, CategoryDate, CategoryText FROM TemporalCategory Where CategoryId = 99"
            Dim reader As SqlDataReader = command.ExecuteReader()

            Try
                reader.Read()
                ' tc is replaced by an instance built from the stored row, so the asserts check
                ' what the database holds, not the values set in memory.
                tc = New TemporalCategory(reader)
            Finally
                ' The reader must be closed before the delete can run on the same connection.
                reader.Close()

                ' The row is deleted before the asserts so that a failing assert does not leave it in
                ' the shared study database.
                command = New SqlCommand("Delete from TemporalCategory where StratifierId = 1 And CategoryId = 99", mStudyConnection)
                ' Because this runs inside Finally, the row is removed even if building the
                ' TemporalCategory from the reader throws.
                command.ExecuteNonQuery()
            End Try

            ' The first failing assert ends the test, so if Id is wrong, the Category check is
            ' never reported.
            Assert.AreEqual(99, tc.Id, "Case 2 - Id not saved")
            Assert.AreEqual("Test", tc.Category, "Case 2 - Category not saved")
        End Sub

    End Class

    ''' <summary>
    ''' Needs at least one TemporalGroup row in the study database for the load cases.
    ''' </summary>
    <TestFixture()> _
    Public Class TemporalGroupUnit
        Inherits UnitTestFixture

        ''' <summary>
        ''' Uses the same three construction cases as TemporalCategory, applied to the GroupID,
        ''' StratifierID and CategoryID columns of TemporalGroup.
        ''' </summary>
        <Test()> _
        Public Sub TemporalGroupConstruction()
            Dim temporalGroup As New TemporalGroup()
            Assert.IsNotNull(temporalGroup, "Case 1 - null temporalGroup returned.")

            ' Case 2
            Try
                temporalGroup = New TemporalGroup(DirectCast(Nothing, SqlDataReader))
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try

            ' Case 3
            Dim command As SqlCommand
            command = mStudyConnection.CreateCommand
            ' The first row returned fills the group, and Case 3 needs that row's GroupID to be
            ' non-zero.
            command.CommandText = "SELECT GroupID, StratifierID, CategoryID FROM TemporalGroup"
            command.CommandType = CommandType.Text
            Dim reader As SqlDataReader = command.ExecuteReader
            Try
                If reader.Read Then
                    temporalGroup = New TemporalGroup(reader)
                End If
            Finally
                reader.Close()
            End Try
            ' With no rows the group keeps Id 0 and this assert fails.
            Assert.AreNotEqual(0, temporalGroup.Id, "Case 3 - data did not load into temporalGroup")
        End Sub

        <Test()> _
        Public Sub Id()
            ' TemporalGroup's three integer properties follow the same pattern as the category
            ' tests: default 0, then set and read back 1, 2 and 3.
            Dim tC As New TemporalGroup

            Assert.AreEqual(0, tC.Id, "Case 1 - Default value mismatch.")

            tC.Id = 1
            Assert.AreEqual(1, tC.Id, "Case 2 - New value mismatch.")

            tC.Id = 2
            Assert.AreEqual(2, tC.Id, "Case 3 - New value mismatch.")

            tC.Id = 3
            Assert.AreEqual(3, tC.Id, "Case 4 - New value mismatch.")
        End Sub

        <Test()> _
        Public Sub CategoryId()
            Dim tC As New TemporalGroup

            ' CategoryId starts at 0 on a new group, like the other two integer properties.
            Assert.AreEqual(0, tC.CategoryId, "Case 1 - Default value mismatch.")

            tC.CategoryId = 1
            Assert.AreEqual(1, tC.CategoryId, "Case 2 - New value mismatch.")

            tC.CategoryId = 2
            Assert.AreEqual(2, tC.CategoryId, "Case 3 - New value mismatch.")

            tC.CategoryId = 3
            Assert.AreEqual(3, tC.CategoryId, "Case 4 - New value mismatch.")
        End Sub

        <Test()> _
        Public Sub StratifierId()
            Dim tC As New TemporalGroup

            Assert.AreEqual(0, tC.StratifierId, "Case 1 - Default value mismatch.")

            tC.StratifierId = 1
            Assert.AreEqual(1, tC.StratifierId, "Case 2 - New value mismatch.")

            tC.StratifierId = 2
            Assert.AreEqual(2, tC.StratifierId, "Case 3 - New value mismatch.")

            tC.StratifierId = 3
            Assert.AreEqual(3, tC.StratifierId, "Case 4 - New value mismatch.")
        End Sub

        <Test()> _
        Public Sub Load()
            ' Mirrors the category Load test: Nothing is refused, then the first row, if there is
            ' one, fills the instance in place.
            Dim tC As New TemporalGroup
            Try
                tC.Load(Nothing)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try

            Dim command As SqlCommand
            command = mStudyConnection.CreateCommand
            command.CommandText = "SELECT GroupID, StratifierID, CategoryID FROM TemporalGroup"
            command.CommandType = CommandType.Text
            Dim reader As SqlDataReader = command.ExecuteReader
            Try
                If reader.Read Then
                    tC.Load(reader)
                End If
            Finally
                reader.Close()
            End Try
            ' As in the constructor test, an empty TemporalGroup table leaves Id at 0 and fails
            ' this assert.
            Assert.AreNotEqual(0, tC.Id, "Case 2 - data did not load into temporalGroup")
        End Sub

        <Test()> _
        Public Sub PrepareInsertCommand()
            ' The returned command is not executed, so this test adds no TemporalGroup row.
            Dim tC As New TemporalGroup

            Try
                tC.PrepareInsertCommand(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
            End Try

            Dim command As SqlCommand
            command = tC.PrepareInsertCommand(mStudyConnection)
            Assert.IsNotNull(command, "Case 2 - command null.")
        End Sub

        <Test()> _
        Public Sub ToStringMethod()
            Dim tC As New TemporalGroup

            ' ToString is the Id as text, so a new group gives "0".
            Assert.AreEqual("0", tC.ToString, "Case 1 - Default value mismatch.")

            ' The text is just the digits of Id, for example Id 3 gives "3", with no padding or
            ' label.
            tC.Id = 1
            Assert.AreEqual("1", tC.ToString, "Case 2 - New value mismatch.")

            tC.Id = 2
            Assert.AreEqual("2", tC.ToString, "Case 3 - New value mismatch.")

            tC.Id = 3
            Assert.AreEqual("3", tC.ToString, "Case 4 - New value mismatch.")
        End Sub

        <Test()> _
        Public Sub Insert()
            ' The select and the cleanup both find the row only by GroupId, so the 99 set here
            ' must match the 99 in both statements.
            Dim tc As New TemporalGroup

            tc.Id = 99
            ' StratifierId 2 and CategoryId 1 are written. Only StratifierId is checked after the
            ' read, so a wrong CategoryId would go unnoticed.
            tc.StratifierId = 2
            tc.CategoryId = 1

            Try
                ' This runs first so that a failing Case 1 ends the test before any row is
                ' inserted.
                tc.Insert(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
            End Try

            Dim command As SqlCommand

            command = tc.PrepareInsertCommand(mStudyConnection)
            ' Insert runs the prepared command. The same command object, still on the study
            ' connection, is then reused for the select.
            tc.Insert(command)

            ' Only GroupID identifies the row here. StratifierId 2 is checked after the read to
            ' show it was saved.
            command.CommandText = "SELECT GroupID, StratifierID, CategoryID FROM TemporalGroup where GroupID = 99"
            Dim reader As SqlDataReader = command.ExecuteReader()

            Try
                reader.Read()
                ' Rebuilt from the stored row, so the asserts below show what the database holds.
                tc = New TemporalGroup(reader)
            Finally
                reader.Close()

                ' Cleanup runs before the asserts, as in the TemporalCategory insert test.
                command = New SqlCommand("Delete from TemporalGroup where GroupId = 99", mStudyConnection)
                ' Because this runs in Finally, row 99 is removed even if reading or building the
                ' group throws.
                command.ExecuteNonQuery()
            End Try

            ' Both asserts are labelled Case 2. If Id fails, the test stops and the StratifierId
            ' check never runs.
            Assert.AreEqual(99, tc.Id, "Case 2 - Id not saved")
            Assert.AreEqual(2, tc.StratifierId, "Case 2 - StratifierId not saved")
        End Sub

    End Class
End Namespace
