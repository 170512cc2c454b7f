Imports NUnit.Framework
Imports Ltas.Objects
Imports System.Data.SqlClient

Namespace Tests.Unit
    ''' <summary>
    ''' Tests for CauseMinor properties and ToString. None of them touch the database, so no rows
    ''' need to exist.
    ''' </summary>
    <TestFixture()> Public Class CauseMinorUnit
        Inherits UnitTestFixture

        ''' <summary>
        ''' Only checks that New yields an instance; since New in Visual Basic never produces
        ''' Nothing, this passes whenever the constructor does not throw.
        ''' </summary>
        <Test()> Public Sub CauseMinorConstruction()
            Dim cause As CauseMinor = New CauseMinor()
            Assert.IsNotNull(cause, "Case 1 - null causeMinor returned.")
        End Sub

        <Test()> Public Sub CauseMapSetId()
            Dim cause As CauseMinor = New CauseMinor()
            ' The fresh instance must report 0 before any assignment, so the default is checked
            ' before the setter is ever used.
            Assert.AreEqual(0, cause.CauseMapSetId, "Case 1 - Default value mismatch.")
            ' Three distinct values are set in turn and each is read back at once, so a setter
            ' that drops its value or a getter that returns a constant fails at Case 2 or later.
            cause.CauseMapSetId = 1
            Assert.AreEqual(1, cause.CauseMapSetId, "Case 2 - New value mismatch.")
            cause.CauseMapSetId = 2
            Assert.AreEqual(2, cause.CauseMapSetId, "Case 3 - New value mismatch.")
            cause.CauseMapSetId = 3
            Assert.AreEqual(3, cause.CauseMapSetId, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Minor()
            Dim cause As CauseMinor = New CauseMinor()
            ' Only whole numbers are assigned here, so no fractional handling of Minor is
            ' exercised.
            Assert.AreEqual(0, cause.Minor, "Case 1 - Default value mismatch.")
            cause.Minor = 1
            Assert.AreEqual(1, cause.Minor, "Case 2 - New value mismatch.")
            cause.Minor = 2
            Assert.AreEqual(2, cause.Minor, "Case 3 - New value mismatch.")
            cause.Minor = 3
            Assert.AreEqual(3, cause.Minor, "Case 4 - New value mismatch.")
        End Sub

        ''' <summary>
        ''' Major must round-trip fractional values such as 1.5, unlike the whole-number Minor.
        ''' </summary>
        <Test()> Public Sub Major()
            Dim cause As CauseMinor = New CauseMinor()
            ' 0D is a Decimal literal, and so are the values assigned below.
            Assert.AreEqual(0D, cause.Major, "Case 1 - Default value mismatch.")
            cause.Major = 1D
            ' CObj selects the Object overload of AreEqual, where NUnit compares the Double
            ' expectation with the boxed Major by numeric value. Without it the overload chosen
            ' could differ.
            Assert.AreEqual(1.0, CObj(cause.Major), "Case 2 - New value mismatch.")
            ' 1.5D is the only non-whole case; a property that truncated or rounded to whole
            ' numbers would give 1 or 2 and fail Case 3.
            cause.Major = 1.5D
            Assert.AreEqual(1.5, CObj(cause.Major), "Case 3 - New value mismatch.")
            cause.Major = 3D
            Assert.AreEqual(3.0, CObj(cause.Major), "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Description()
            Dim cause As CauseMinor = New CauseMinor()
            ' A new instance must hold Nothing. Cases 3 and 4 tell Nothing from String.Empty,
            ' since NUnit does not count them equal, so the property must keep each as given
            ' rather than normalize one into the other.
            Assert.AreEqual(Nothing, cause.Description, "Case 1 - Default value mismatch.")
            cause.Description = "Test Description"
            Assert.AreEqual("Test Description", cause.Description, "Case 2 - New value mismatch.")
            cause.Description = Nothing
            Assert.AreEqual(Nothing, cause.Description, "Case 3 - New value mismatch.")
            cause.Description = String.Empty
            Assert.AreEqual(String.Empty, cause.Description, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Label()
            Dim cause As CauseMinor = New CauseMinor()
            ' Same Nothing versus String.Empty rule as Description, applied to Label.
            Assert.AreEqual(Nothing, cause.Label, "Case 1 - Default value mismatch.")
            cause.Label = "Test Label"
            Assert.AreEqual("Test Label", cause.Label, "Case 2 - New value mismatch.")
            cause.Label = Nothing
            Assert.AreEqual(Nothing, cause.Label, "Case 3 - New value mismatch.")
            cause.Label = String.Empty
            Assert.AreEqual(String.Empty, cause.Label, "Case 4 - New value mismatch.")
        End Sub

        ''' <summary>
        ''' ToString returns Description as is, so a new instance gives Nothing rather than an empty
        ''' string.
        ''' </summary>
        <Test()> Public Sub ToStringMethod()
            Dim cause As CauseMinor = New CauseMinor()
            ' For Case 1 to pass, ToString must return Nothing here instead of the type name that
            ' Object.ToString would give.
            Assert.AreEqual(Nothing, cause.ToString, "Case 1 - Default value mismatch.")
            cause.Description = "Test Description"
            Assert.AreEqual("Test Description", cause.ToString, "Case 2 - New value mismatch.")
            cause.Description = Nothing
            Assert.AreEqual(Nothing, cause.ToString, "Case 3 - New value mismatch.")
            ' An empty Description must give an empty ToString, so no fallback text may replace
            ' it.
            cause.Description = String.Empty
            Assert.AreEqual(String.Empty, cause.ToString, "Case 4 - New value mismatch.")
        End Sub

    End Class
End Namespace
