' Exercises CauseMapSet with NUnit. It checks property round-trips on new instances, construction
' and Load from a SqlDataReader, Load by ID and by name, XML export and import, Insert and Update
' against the database, and Validate with BrokenRules. Database tests share the connection
' inherited from UnitTestFixture. Each reader they open is closed in a Finally block before the
' next command uses that connection. Insert and Update write rows whose names start with UnitTest,
' reload them by name, then delete every such row before asserting.
Imports NUnit.Framework
Imports Ltas.Objects
Imports System.Data.SqlClient
Imports System.IO

Namespace Tests.Unit
    ''' <summary>
    ''' Tests for CauseMapSet. Several tests use mSystemConnection to read and write the database.
    ''' They expect a CauseMapSet row with ID 1 and a row named "Norbetor92" to exist.
    ''' </summary>
    <TestFixture()> Public Class CauseMapSetUnit
        Inherits UnitTestFixture

        ''' <summary>
        ''' Covers three ways to build a CauseMapSet: the parameterless constructor, the reader
        ''' constructor given Nothing (which must throw ArgumentNullException), and the reader
        ''' constructor fed the row with ID 1.
        ''' </summary>
        <Test()> Public Sub CauseMapSetConstruction()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Assert.IsNotNull(causeMapSet, "Case 1 - null causeMapSet returned.")
            Try
                causeMapSet = New CauseMapSet(Nothing)
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            Dim cm As SqlCommand = mSystemConnection.CreateCommand
            ' The reader constructor reads from this column list; CauseMapData is not selected, so
            ' only these five fields can come from the row.
            cm.CommandText = "SELECT CauseMapSetID, Name, Description, IsICD, Residual FROM CauseMapSet WHERE CauseMapSetID = 1"
            cm.CommandType = CommandType.Text
            Dim reader As SqlDataReader = cm.ExecuteReader
            Try
                ' If no row comes back, causeMapSet stays the parameterless instance with Id 0 and
                ' Case 3 fails, which is how a missing seed row shows up.
                If reader.Read Then causeMapSet = New CauseMapSet(reader)
            Finally
                ' Closing the reader frees the shared connection, since an open SqlDataReader
                ' blocks further commands on it unless multiple active result sets are enabled.
                reader.Close()
            End Try
            Assert.AreNotEqual(0, causeMapSet.Id, "Case 3 - data did not load into causeMapSet")
        End Sub

        ''' <summary>
        ''' Each scalar property test checks the default on a new instance, then sets and reads back
        ''' several values.
        ''' </summary>
        <Test()> Public Sub Id()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Assert.AreEqual(0, causeMapSet.Id, "Case 1 - Default value mismatch.")
            causeMapSet.Id = 1
            Assert.AreEqual(1, causeMapSet.Id, "Case 2 - New value mismatch.")
            causeMapSet.Id = 2
            Assert.AreEqual(2, causeMapSet.Id, "Case 3 - New value mismatch.")
            causeMapSet.Id = 3
            Assert.AreEqual(3, causeMapSet.Id, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Residual()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Assert.AreEqual(0, causeMapSet.Residual, "Case 1 - Default value mismatch.")
            causeMapSet.Residual = 1
            Assert.AreEqual(1, causeMapSet.Residual, "Case 2 - New value mismatch.")
            causeMapSet.Residual = 2
            Assert.AreEqual(2, causeMapSet.Residual, "Case 3 - New value mismatch.")
            causeMapSet.Residual = 3
            Assert.AreEqual(3, causeMapSet.Residual, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Description()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            ' Nothing and String.Empty are checked separately, so the property must keep them
            ' distinct rather than turn one into the other.
            Assert.AreEqual(Nothing, causeMapSet.Description, "Case 1 - Default value mismatch.")
            causeMapSet.Description = "Test Description"
            Assert.AreEqual("Test Description", causeMapSet.Description, "Case 2 - New value mismatch.")
            causeMapSet.Description = Nothing
            Assert.AreEqual(Nothing, causeMapSet.Description, "Case 3 - New value mismatch.")
            causeMapSet.Description = String.Empty
            Assert.AreEqual(String.Empty, causeMapSet.Description, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub Name()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Assert.AreEqual(Nothing, causeMapSet.Name, "Case 1 - Default value mismatch.")
            causeMapSet.Name = "Test Name"
            Assert.AreEqual("Test Name", causeMapSet.Name, "Case 2 - New value mismatch.")
            causeMapSet.Name = Nothing
            Assert.AreEqual(Nothing, causeMapSet.Name, "Case 3 - New value mismatch.")
            causeMapSet.Name = String.Empty
            Assert.AreEqual(String.Empty, causeMapSet.Name, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub CauseMapData()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Assert.AreEqual(Nothing, causeMapSet.CauseMapData, "Case 1 - Default value mismatch.")
            causeMapSet.CauseMapData = "Test CauseMapData"
            Assert.AreEqual("Test CauseMapData", causeMapSet.CauseMapData, "Case 2 - New value mismatch.")
            causeMapSet.CauseMapData = Nothing
            Assert.AreEqual(Nothing, causeMapSet.CauseMapData, "Case 3 - New value mismatch.")
            causeMapSet.CauseMapData = String.Empty
            Assert.AreEqual(String.Empty, causeMapSet.CauseMapData, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub IsIcd()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Assert.AreEqual(False, causeMapSet.IsIcd, "Case 1 - Default value mismatch.")
            causeMapSet.IsIcd = True
            Assert.AreEqual(True, causeMapSet.IsIcd, "Case 2 - New value mismatch.")
            causeMapSet.IsIcd = False
            Assert.AreEqual(False, causeMapSet.IsIcd, "Case 3 - New value mismatch.")
        End Sub

        <Test()> Public Sub Causes()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            ' Causes starts as Nothing rather than an empty collection.
            Assert.IsNull(causeMapSet.Causes, "Case 1 - Default value mismatch.")
        End Sub

        ''' <summary>
        ''' Load(reader) must fill an existing instance from the same five-column query the reader
        ''' constructor uses.
        ''' </summary>
        <Test()> Public Sub Load()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Try
                causeMapSet.Load(Nothing)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            Dim cm As SqlCommand = mSystemConnection.CreateCommand
            cm.CommandText = "SELECT CauseMapSetID, Name, Description, IsICD, Residual FROM CauseMapSet WHERE CauseMapSetID = 1"
            cm.CommandType = CommandType.Text
            Dim reader As SqlDataReader = cm.ExecuteReader
            Try
                If reader.Read Then causeMapSet.Load(reader)
            Finally
                reader.Close()
            End Try
            Assert.AreNotEqual(0, causeMapSet.Id, "Case 2 - data did not load into causeMapSet")
        End Sub

        <Test()> Public Sub LoadById()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Try
                ' The integer overload takes a connection and an ID, and a Nothing connection must
                ' raise ArgumentNullException.
                causeMapSet.Load(Nothing, 1)
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            causeMapSet.Load(mSystemConnection, 1)
            Assert.AreNotEqual(0, causeMapSet.Id, "Case 2 - data did not load into causeMapSet")
        End Sub

        <Test()> Public Sub LoadByName()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Try
                causeMapSet.Load(Nothing, "Norbetor92")
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            Try
                ' CStr(Nothing) makes the call bind to the String overload; a bare Nothing
                ' converts to both Integer and String, so the overload would not be chosen by the
                ' name argument.
                causeMapSet.Load(mSystemConnection, CStr(Nothing))
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            causeMapSet.Load(mSystemConnection, "Norbetor92")
            Assert.AreNotEqual(0, causeMapSet.Id, "Case 3 - data did not load into causeMapSet")
        End Sub

        ''' <summary>
        ''' ToString mirrors Description, Nothing and the empty string included, so a new instance
        ''' returns Nothing.
        ''' </summary>
        <Test()> Public Sub ToStringMethod()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Assert.AreEqual(Nothing, causeMapSet.ToString, "Case 1 - Default value mismatch.")
            causeMapSet.Description = "Test Description"
            Assert.AreEqual("Test Description", causeMapSet.ToString, "Case 2 - New value mismatch.")
            causeMapSet.Description = Nothing
            Assert.AreEqual(Nothing, causeMapSet.ToString, "Case 3 - New value mismatch.")
            causeMapSet.Description = String.Empty
            Assert.AreEqual(String.Empty, causeMapSet.ToString, "Case 4 - New value mismatch.")
        End Sub

        <Test()> Public Sub ExportXml()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            ' Even a default instance with no name or description must produce non-empty XML.
            Dim xml As String = causeMapSet.ExportXml()
            Assert.IsNotNull(xml, "Case 1 - null result.")
            Assert.AreNotEqual(0, xml.Length, "Case 1 - empty result.")
        End Sub

        <Test()> Public Sub ImportXml()
            ' Only Id, Name and Description are supplied, and only those three are checked after
            ' import.
            Const Xml As String = "<CauseMapSet>" & _
                "<Id>3</Id>" & _
                "<Name>MySet</Name>" & _
                "<Description>My Set</Description>" & _
                "</CauseMapSet>"
            Dim stream As StringReader = New StringReader(Xml)
            ' ImportXml is called on the type rather than an instance and reads the document from
            ' the StringReader; the result is cast back to CauseMapSet.
            Dim result As CauseMapSet = CType(CauseMapSet.ImportXml(stream), CauseMapSet)
            Assert.IsNotNull(result, "Case 1 - null result.")
            Assert.AreEqual(3, result.Id, "Case 1 - Id mismatch.")
            Assert.AreEqual("MySet", result.Name, "Case 1 - Name mismatch.")
            Assert.AreEqual("My Set", result.Description, "Case 1 - Description mismatch.")
        End Sub

        <Test()> Public Sub Insert()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            causeMapSet.Name = "UnitTestSet"
            causeMapSet.Description = "Test Set"
            Try
                causeMapSet.Insert(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
            End Try
            ' After Insert the instance is replaced, so the assertions check what came back from
            ' the database, not the values still held in memory.
            causeMapSet.Insert(mSystemConnection)
            causeMapSet = New CauseMapSet()
            causeMapSet.Load(mSystemConnection, "UnitTestSet")
            ' The LIKE pattern removes this row and any other UnitTest-prefixed rows; it runs
            ' before the asserts so the row is gone even when an assertion fails.
            Dim deleteCommand As SqlCommand = New SqlCommand("Delete from CauseMapSet where Name like 'UnitTest%'", mSystemConnection)
            deleteCommand.ExecuteNonQuery()
            Assert.AreEqual("UnitTestSet", causeMapSet.Name, "Case 2 - Name not saved")
            Assert.AreEqual("Test Set", causeMapSet.Description, "Case 2 - Description not saved")
        End Sub

        <Test()> Public Sub Update()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Try
                causeMapSet.Update(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
            End Try
            causeMapSet.Name = "UnitTestName"
            causeMapSet.Description = "Test Description"
            ' Update is called on the same instance Insert just wrote, so it works from whatever
            ' state Insert left; only Description changes, and the unchanged name is what the
            ' reload finds.
            causeMapSet.Insert(mSystemConnection)
            causeMapSet.Name = "UnitTestName"
            causeMapSet.Description = "Test Description 2"
            causeMapSet.Update(mSystemConnection)
            causeMapSet = New CauseMapSet()
            causeMapSet.Load(mSystemConnection, "UnitTestName")
            Dim deleteCommand As SqlCommand = New SqlCommand("Delete from CauseMapSet where Name like 'UnitTest%'", mSystemConnection)
            deleteCommand.ExecuteNonQuery()
            Assert.AreEqual("Test Description 2", causeMapSet.Description, "Case 2 - Description not saved")
        End Sub

        <Test()> Public Sub Validate()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            ' Validate is checked one field at a time: Description stays valid while Name goes
            ' through Nothing, empty and too long, then Name stays "Test" while Description goes
            ' through the same cases.
            causeMapSet.Name = "MyTest"
            causeMapSet.Description = "My Test"
            causeMapSet.Name = Nothing
            Dim valid As Boolean = causeMapSet.Validate(mSystemConnection)
            Assert.IsFalse(valid, "Case 1 - expected validation to fail")
            causeMapSet.Name = ""
            valid = causeMapSet.Validate(mSystemConnection)
            Assert.IsFalse(valid, "Case 2 - expected validation to fail")
            ' X plus 50 digits is 51 characters and fails, while the 4-character "Test" passes, so
            ' the Name length limit lies between 4 and 50.
            causeMapSet.Name = "X01234567890123456789012345678901234567890123456789"
            valid = causeMapSet.Validate(mSystemConnection)
            Assert.IsFalse(valid, "Case 3 - expected validation to fail")
            causeMapSet.Name = "Test"
            valid = causeMapSet.Validate(mSystemConnection)
            Assert.IsTrue(valid, "Case 4 - expected validation to pass")
            causeMapSet.Description = Nothing
            valid = causeMapSet.Validate(mSystemConnection)
            Assert.IsFalse(valid, "Case 5 - expected validation to fail")
            causeMapSet.Description = ""
            valid = causeMapSet.Validate(mSystemConnection)
            Assert.IsFalse(valid, "Case 6 - expected validation to fail")
            ' X plus 80 digits is 81 characters and must fail, so Description's length limit is
            ' below 81.
            causeMapSet.Description = "X01234567890123456789012345678901234567890123456789012345678901234567890123456789"
            valid = causeMapSet.Validate(mSystemConnection)
            Assert.IsFalse(valid, "Case 7 - expected validation to fail")
            causeMapSet.Description = "Test"
            valid = causeMapSet.Validate(mSystemConnection)
            Assert.IsTrue(valid, "Case 8 - expected validation to pass")
        End Sub

        ''' <summary>
        ''' BrokenRules is Nothing until Validate runs, is set when the blank instance fails, and
        ''' returns to Nothing after a passing Validate, so each call replaces the previous result.
        ''' </summary>
        <Test()> Public Sub BrokenRules()
            Dim causeMapSet As CauseMapSet = New CauseMapSet()
            Assert.IsNull(causeMapSet.BrokenRules, "Case 1 - Default value mismatch")
            causeMapSet.Validate(mSystemConnection)
            Assert.IsNotNull(causeMapSet.BrokenRules, "Case 2 - New value mismatch")
            causeMapSet.Name = "MyTest"
            causeMapSet.Description = "My Test"
            Dim valid As Boolean = causeMapSet.Validate(mSystemConnection)
            Assert.IsNull(causeMapSet.BrokenRules, "Case 3 - New value mismatch")
        End Sub

    End Class
End Namespace
