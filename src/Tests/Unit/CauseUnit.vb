' Exercises Cause with NUnit: property round-trips on new instances, ToString, and construction
' and Load from a SqlDataReader over the connection inherited from UnitTestFixture. The reader
' tests need a CauseMajor row with ID 1 and shape it into the column layout Cause reads. Each of
' them closes its reader in a Finally block before asserting.
Imports NUnit.Framework
Imports Ltas.Objects
Imports System.Data.SqlClient

Namespace Tests.Unit
    <TestFixture()> Public Class CauseUnit
        Inherits UnitTestFixture

        <Test()> Public Sub CauseConstruction()
            Dim cause As Cause = New Cause()
            Assert.IsNotNull(cause, "Case 1 - null cause returned.")
            Try
                cause = New Cause(Nothing)
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            Dim cm As SqlCommand = mSystemConnection.CreateCommand
            ' A CauseMajor row has no minor number, so NULL fills that column and MajorCauseID
            ' doubles as the sequence, giving the seven columns in the order Cause reads them.
            cm.CommandText = "SELECT MajorCauseID, NULL AS minor, Description, Label, Parent, NestLevel, MajorCauseID AS [sequence] FROM CauseMajor WHERE MajorCauseID = 1"
            cm.CommandType = CommandType.Text
            Dim reader As SqlDataReader = cm.ExecuteReader
            Try
                If reader.Read Then cause = New Cause(reader)
            Finally
                reader.Close()
            End Try
            ' Major is a Decimal, so it is compared with 0D; if no row is read, cause keeps its
            ' default Major of zero and the test fails.
            Assert.AreNotEqual(0D, cause.Major, "Case 3 - data did not load into cause")
        End Sub

        <Test()> Public Sub Id()
            Dim cause As Cause = New Cause()
            Assert.AreEqual(0, cause.Id, "Case 1 - Default value mismatch.")
            cause.Id = 1
            Assert.AreEqual(1, cause.Id, "Case 2 - New value mismatch.")
            cause.Id = 2
            Assert.AreEqual(2, cause.Id, "Case 3 - New value mismatch.")
            cause.Id = 3
            Assert.AreEqual(3, cause.Id, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub ParentId()
            Dim cause As Cause = New Cause()
            Assert.AreEqual(0, cause.ParentId, "Case 1 - Default value mismatch.")
            cause.ParentId = 1
            Assert.AreEqual(1, cause.ParentId, "Case 2 - New value mismatch.")
            cause.ParentId = 2
            Assert.AreEqual(2, cause.ParentId, "Case 3 - New value mismatch.")
            cause.ParentId = 3
            Assert.AreEqual(3, cause.ParentId, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Level()
            Dim cause As Cause = New Cause()
            Assert.AreEqual(0, cause.Level, "Case 1 - Default value mismatch.")
            cause.Level = 1
            Assert.AreEqual(1, cause.Level, "Case 2 - New value mismatch.")
            cause.Level = 2
            Assert.AreEqual(2, cause.Level, "Case 3 - New value mismatch.")
            cause.Level = 3
            Assert.AreEqual(3, cause.Level, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Minor()
            Dim cause As Cause = New Cause()
            Assert.AreEqual(0, cause.Minor, "Case 1 - Default value mismatch.")
            cause.Minor = 1
            Assert.AreEqual(1, cause.Minor, "Case 2 - New value mismatch.")
            cause.Minor = 2
            Assert.AreEqual(2, cause.Minor, "Case 3 - New value mismatch.")
            cause.Minor = 3
            Assert.AreEqual(3, cause.Minor, "Case 4 - New value mismatch.")
        End Sub

        ''' <summary>
        ''' Major must keep fractional values such as 1.5, not just whole numbers.
        ''' </summary>
        <Test()> Public Sub Major()
            Dim cause As Cause = New Cause()
            Assert.AreEqual(0D, cause.Major, "Case 1 - Default value mismatch.")
            cause.Major = 1D
            ' CObj sends the call to AreEqual(Object, Object), where NUnit compares the Double 1.0
            ' and the Decimal by numeric value.
            Assert.AreEqual(1.0, CObj(cause.Major), "Case 2 - New value mismatch.")
            cause.Major = 1.5D
            Assert.AreEqual(1.5, CObj(cause.Major), "Case 3 - New value mismatch.")
            cause.Major = 3D
            Assert.AreEqual(3.0, CObj(cause.Major), "Case 4 - New value mismatch.")
        End Sub

        ''' <summary>
        ''' ParentMajor gets the same Decimal checks as Major, including the fractional 1.5.
        ''' </summary>
        <Test()> Public Sub ParentMajor()
            Dim cause As Cause = New Cause()
            Assert.AreEqual(0D, cause.ParentMajor, "Case 1 - Default value mismatch.")
            cause.ParentMajor = 1D
            Assert.AreEqual(1.0, CObj(cause.ParentMajor), "Case 2 - New value mismatch.")
            cause.ParentMajor = 1.5D
            Assert.AreEqual(1.5, CObj(cause.ParentMajor), "Case 3 - New value mismatch.")
            cause.ParentMajor = 3D
            Assert.AreEqual(3.0, CObj(cause.ParentMajor), "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Description()
            Dim cause As Cause = New Cause()
            Assert.AreEqual(Nothing, cause.Description, "Case 1 - Default value mismatch.")
            cause.Description = "Test Description"
            Assert.AreEqual("Test Description", cause.Description, "Case 2 - New value mismatch.")
            cause.Description = Nothing
            Assert.AreEqual(Nothing, cause.Description, "Case 3 - New value mismatch.")
            cause.Description = String.Empty
            Assert.AreEqual(String.Empty, cause.Description, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Label()
            Dim cause As Cause = New Cause()
            Assert.AreEqual(Nothing, cause.Label, "Case 1 - Default value mismatch.")
            cause.Label = "Test Label"
            Assert.AreEqual("Test Label", cause.Label, "Case 2 - New value mismatch.")
            cause.Label = Nothing
            Assert.AreEqual(Nothing, cause.Label, "Case 3 - New value mismatch.")
            cause.Label = String.Empty
            Assert.AreEqual(String.Empty, cause.Label, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Load()
            Dim cause As Cause = New Cause()
            Try
                ' Load on an existing instance must reject a Nothing reader with
                ' ArgumentNullException, as the reader constructor does.
                cause.Load(Nothing)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            Dim cm As SqlCommand = mSystemConnection.CreateCommand
            cm.CommandText = "SELECT MajorCauseID, NULL AS minor, Description, Label, Parent, NestLevel, MajorCauseID AS [sequence] FROM CauseMajor WHERE MajorCauseID = 1"
            cm.CommandType = CommandType.Text
            Dim reader As SqlDataReader = cm.ExecuteReader
            Try
                If reader.Read Then cause.Load(reader)
            Finally
                reader.Close()
            End Try
            Assert.AreNotEqual(0D, cause.Major, "Case 2 - data did not load into cause")
        End Sub

        ''' <summary>
        ''' ToString returns Description unchanged, with Nothing and the empty string passed through
        ''' as they are.
        ''' </summary>
        <Test()> Public Sub ToStringMethod()
            Dim cause As Cause = New Cause()
            Assert.AreEqual(Nothing, cause.ToString, "Case 1 - Default value mismatch.")
            cause.Description = "Test Description"
            Assert.AreEqual("Test Description", cause.ToString, "Case 2 - New value mismatch.")
            cause.Description = Nothing
            Assert.AreEqual(Nothing, cause.ToString, "Case 3 - New value mismatch.")
            cause.Description = String.Empty
            Assert.AreEqual(String.Empty, cause.ToString, "Case 4 - New value mismatch.")
        End Sub

    End Class
End Namespace
