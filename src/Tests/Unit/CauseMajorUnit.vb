Imports Ltas.Database
Imports Ltas.Objects
Imports System.Data.SqlClient
Imports NUnit.Framework

Namespace Tests.Unit
''' <summary>
''' Property tests only. Each checks the default value, then that set values round-trip.
''' </summary>
<TestFixture()> _
Public Class CauseMajorUnit
    Inherits UnitTestFixture

    <Test()> Public Sub CauseMajorConstruction()

        'Case 1 - Verify that a new instance can be constructed
        Dim cause As New CauseMajor

        'Verify that the default value is returned
        Assert.IsNotNull(cause, "Case 1 - null causeMajor returned.")

    End Sub

    <Test()> Public Sub CauseMapSetId()

        'Construct a causeMajor
        Dim cause As New CauseMajor

        'Verify that the default value is returned
        Assert.AreEqual(0, cause.CauseMapSetId, "Case 1 - Default value mismatch.")

        'Change the value
        cause.CauseMapSetId = 1

        'Verify that the new value is returned
        Assert.AreEqual(1, cause.CauseMapSetId, "Case 2 - New value mismatch.")

        'Change the value
        cause.CauseMapSetId = 2

        'Verify that the new value is returned
        Assert.AreEqual(2, cause.CauseMapSetId, "Case 3 - New value mismatch.")

        'Change the value
        cause.CauseMapSetId = 3

        'Verify that the new value is returned
        Assert.AreEqual(3, cause.CauseMapSetId, "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub Level()

        'Construct a causeMajor
        Dim cause As New CauseMajor

        'Verify that the default value is returned
        Assert.AreEqual(0, cause.Level, "Case 1 - Default value mismatch.")

        'Change the value
        cause.Level = 1

        'Verify that the new value is returned
        Assert.AreEqual(1, cause.Level, "Case 2 - New value mismatch.")

        'Change the value
        cause.Level = 2

        'Verify that the new value is returned
        Assert.AreEqual(2, cause.Level, "Case 3 - New value mismatch.")

        'Change the value
        cause.Level = 3

        'Verify that the new value is returned
        Assert.AreEqual(3, cause.Level, "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub Major()

        'Construct a causeMajor
        Dim cause As New CauseMajor

        'Verify that the default value is returned
        Assert.AreEqual(Decimal.Zero, cause.Major, "Case 1 - Default value mismatch.")

        'Change the value
        cause.Major = Decimal.One

        'Verify that the new value is returned
        Assert.AreEqual(1.0, cause.Major, "Case 2 - New value mismatch.")

        'Change the value
        cause.Major = 1.5D

        'Verify that the new value is returned
        Assert.AreEqual(1.5, cause.Major, "Case 3 - New value mismatch.")

        'Change the value
        cause.Major = 3D

        'Verify that the new value is returned
        Assert.AreEqual(3.0, cause.Major, "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub ParentMajor()

        'Construct a causeMajor
        Dim cause As New CauseMajor

        'Verify that the default value is returned
        Assert.AreEqual(Decimal.Zero, cause.ParentMajor, "Case 1 - Default value mismatch.")

        'Change the value
        cause.ParentMajor = Decimal.One

        'Verify that the new value is returned
        Assert.AreEqual(1.0, cause.ParentMajor, "Case 2 - New value mismatch.")

        'Change the value
        cause.ParentMajor = 1.5D

        'Verify that the new value is returned
        Assert.AreEqual(1.5, cause.ParentMajor, "Case 3 - New value mismatch.")

        'Change the value
        cause.ParentMajor = 3D

        'Verify that the new value is returned
        Assert.AreEqual(3.0, cause.ParentMajor, "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub Description()

        'Construct a causeMajor
        Dim cause As New CauseMajor

        'Verify that the default value is returned
        Assert.AreEqual(Nothing, cause.Description, "Case 1 - Default value mismatch.")

        'Change the value
        cause.Description = "Test Description"

        'Verify that the new value is returned
        Assert.AreEqual("Test Description", cause.Description, "Case 2 - New value mismatch.")

        'Change the value
        cause.Description = Nothing

        'Verify that the new value is returned
        Assert.AreEqual(Nothing, cause.Description, "Case 3 - New value mismatch.")

        'Change the value
        cause.Description = String.Empty

        'Verify that the new value is returned
        Assert.AreEqual(String.Empty, cause.Description, "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub Label()

        'Construct a causeMajor
        Dim cause As New CauseMajor

        'Verify that the default value is returned
        Assert.AreEqual(Nothing, cause.Label, "Case 1 - Default value mismatch.")

        'Change the value
        cause.Label = "Test Label"

        'Verify that the new value is returned
        Assert.AreEqual("Test Label", cause.Label, "Case 2 - New value mismatch.")

        'Change the value
        cause.Label = Nothing

        'Verify that the new value is returned
        Assert.AreEqual(Nothing, cause.Label, "Case 3 - New value mismatch.")

        'Change the value
        cause.Label = String.Empty

        'Verify that the new value is returned
        Assert.AreEqual(String.Empty, cause.Label, "Case 4 - New value mismatch.")

    End Sub

    <Test()> Public Sub ToStringMethod()

        'Construct a causeMajor
        Dim cause As New CauseMajor

        'Verify that the default value is returned
        Assert.AreEqual(Nothing, cause.ToString(), "Case 1 - Default value mismatch.")

        'Change the value
        cause.Description = "Test Description"

        'Verify that the new value is returned
        Assert.AreEqual("Test Description", cause.ToString(), "Case 2 - New value mismatch.")

        'Change the value
        cause.Description = Nothing

        'Verify that the new value is returned
        Assert.AreEqual(Nothing, cause.ToString(), "Case 3 - New value mismatch.")

        'Change the value
        cause.Description = String.Empty

        'Verify that the new value is returned
        Assert.AreEqual(String.Empty, cause.ToString(), "Case 4 - New value mismatch.")

    End Sub

End Class
End Namespace
