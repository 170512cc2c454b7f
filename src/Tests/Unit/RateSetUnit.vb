Imports System.Data.SqlClient
Imports System.Xml
Imports Ltas.Database
Imports Ltas.Objects
Imports NUnit.Framework
#If Not net11 Then
Imports System.Data.SqlTypes
#End If

Namespace Tests.Unit

    <TestFixture()> _
    Public Class RateSetUnit
        Inherits UnitTestFixture

        '''Checks that BrokenRules is empty by default
        '''Validates and checks to ensure broken rules is now populated
        '''Sets all rateSet fields with valid data and checks to ensure BrokenRules is empty 
        <TestAttribute()> _
        Public Sub BrokenRules()

            Dim testRateSet As New RateSet
            ' Check to ensure the default value is correct
            Assert.IsNull(testRateSet.BrokenRules, "Case 1 - Default value mismatch")
            'Validates and checks to ensure broken rules is now populated
            testRateSet.Validate(mSystemConnection)
            ' Validate fills BrokenRules when a rule fails. A bare object with no name,
            ' description, cause map set or lists must come out non-null here.
            Assert.IsNotNull(testRateSet.BrokenRules, "Case 2 - New value mismatch")
            ' Sets all rateSet fields with valid data and checks to ensure BrokenRules is empty 
            testRateSet.Name = "MyTest"
            testRateSet.Description = "My Test"
            testRateSet.CauseMapSet = "TestCauseMap"
            testRateSet.Ages = New ArrayList
            testRateSet.Ages.Add(New Age)
            testRateSet.Genders = New ArrayList
            testRateSet.Genders.Add(New Gender)
            testRateSet.Races = New ArrayList
            testRateSet.Races.Add(New Race)
            testRateSet.CalendarPeriods = New ArrayList
            testRateSet.CalendarPeriods.Add(New CalendarPeriod)
            Dim success As Boolean = testRateSet.Validate(mSystemConnection)
            ' After a passing validation BrokenRules returns to Nothing, not to an empty list, so
            ' this test would not match a version that clears the list instead.
            Assert.AreEqual(Nothing, testRateSet.BrokenRules, "Case 3 - New value mismatch")

        End Sub

        '''Creates a new RateSet object and checks that it is not null
        '''Creates a new RateSet object from a null reader and expects an exception
        '''Creates a new RateSet object using SqlDataReader 
        <TestAttribute()> _
        Public Sub RateSetConstruction()

            Dim testRateSet As New RateSet
            ' Creates a new RateSet object and checks that it is not null
            Assert.IsNotNull(testRateSet, "Case 1 - null rateSet returned.")
            ' Creates a new RateSet object from a null reader
            Try
                ' The cast binds the call to the SqlDataReader overload. A null reader must raise
                ' ArgumentNullException.
                testRateSet = New RateSet(CType(Nothing, SqlDataReader))
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            ' Creates a new RateSet object using SqlDataReader 
            Dim command As SqlCommand = mSystemConnection.CreateCommand
            ' These are the columns the reader constructor reads. The set name comes from
            ' DatabaseName.
            command.CommandText = "SELECT DatabaseName, Description, Multicause, Proportions, Diagnosis, CauseMapSetID FROM RateSet"
            command.CommandType = CommandType.Text
            Dim reader As SqlDataReader = command.ExecuteReader
            Try
                ' When RateSet holds no rows, Read returns False, Name keeps its default Nothing
                ' and Case 3 fails. The test needs at least one rate set in the system database.
                If reader.Read Then
                    testRateSet = New RateSet(reader)
                End If
            Finally
                ' Closed in Finally because, by default, a SqlConnection cannot run another
                ' command while a reader on it is open, and later tests share this connection.
                reader.Close()
            End Try
            Assert.IsNotNull(testRateSet.Name, "Case 3 - data did not load into rateSet")

        End Sub

        '''Tests the default value of CauseMapSetId
        '''Tests setting CauseMapSetId to 1, 2 and 3
        <TestAttribute()> _
        Public Sub CauseMapSetId()

            Dim testRateSet As New RateSet
            ' Tests the default value 
            Assert.AreEqual(0, testRateSet.CauseMapSetId, "Case 1 - Default value mismatch.")
            ' Tests setting CauseMapSetId to 1
            testRateSet.CauseMapSetId = 1
            Assert.AreEqual(1, testRateSet.CauseMapSetId, "Case 2 - New value mismatch.")
            ' Tests setting CauseMapSetId to 2
            testRateSet.CauseMapSetId = 2
            Assert.AreEqual(2, testRateSet.CauseMapSetId, "Case 3 - New value mismatch.")
            ' Tests setting CauseMapSetId to 3
            testRateSet.CauseMapSetId = 3
            Assert.AreEqual(3, testRateSet.CauseMapSetId, "Case 4 - New value mismatch.")

        End Sub

        '''Tests the default value of Description
        '''Tests setting Description to a value, to null and to an empty string
        <TestAttribute()> _
        Public Sub Description()

            Dim testRateSet As New RateSet
            ' Tests the default value
            Assert.AreEqual(Nothing, testRateSet.Description, "Case 1 - Default value mismatch.")
            ' Tests setting description to a value, to null and to an empty string
            testRateSet.Description = "Test Description"
            Assert.AreEqual("Test Description", testRateSet.Description, "Case 2 - New value mismatch.")
            ' Nothing and String.Empty are stored as given and kept apart. The same holds for
            ' Name, CauseMapSet and RateData below.
            testRateSet.Description = Nothing
            Assert.AreEqual(Nothing, testRateSet.Description, "Case 3 - New value mismatch.")
            testRateSet.Description = String.Empty
            Assert.AreEqual(String.Empty, testRateSet.Description, "Case 4 - New value mismatch.")

        End Sub

        '''Tests the default value of Name
        '''Tests setting Name to a value, to null and to an empty string
        <TestAttribute()> _
        Public Sub Name()

            Dim testRateSet As New RateSet
            ' Tests the default value
            Assert.AreEqual(Nothing, testRateSet.Name, "Case 1 - Default value mismatch.")
            ' Tests setting name to a value, to null and to an empty string
            testRateSet.Name = "Test Name"
            Assert.AreEqual("Test Name", testRateSet.Name, "Case 2 - New value mismatch.")
            testRateSet.Name = Nothing
            Assert.AreEqual(Nothing, testRateSet.Name, "Case 3 - New value mismatch.")
            testRateSet.Name = String.Empty
            Assert.AreEqual(String.Empty, testRateSet.Name, "Case 4 - New value mismatch.")

        End Sub

        '''Tests the default value of CauseMapSet
        '''Tests setting CauseMapSet to a value, to null and to an empty string
        <TestAttribute()> _
        Public Sub CauseMapSet()

            Dim testRateSet As New RateSet
            ' Tests the default value
            Assert.AreEqual(Nothing, testRateSet.CauseMapSet, "Case 1 - Default value mismatch.")
            ' Tests setting CauseMapSet to a value, to null and to an empty string
            testRateSet.CauseMapSet = "Test Name"
            Assert.AreEqual("Test Name", testRateSet.CauseMapSet, "Case 2 - New value mismatch.")
            testRateSet.CauseMapSet = Nothing
            Assert.AreEqual(Nothing, testRateSet.CauseMapSet, "Case 3 - New value mismatch.")
            testRateSet.CauseMapSet = String.Empty
            Assert.AreEqual(String.Empty, testRateSet.CauseMapSet, "Case 4 - New value mismatch.")

        End Sub

        '''Tests the default value of RateData
        '''Tests setting RateData to a value
        '''Tests setting RateData to a null value and to an empty string
        <TestAttribute()> _
        Public Sub RateData()

            Dim testRateSet As New RateSet
            ' Tests the default value
            Assert.AreEqual(Nothing, testRateSet.RateData, "Case 1 - Default value mismatch.")
            ' Tests setting RateData to a value
            testRateSet.RateData = "Test Data"
            Assert.AreEqual("Test Data", testRateSet.RateData, "Case 2 - New value mismatch.")
            ' Tests setting RateData to a null value and to an empty string
            testRateSet.RateData = Nothing
            Assert.AreEqual(Nothing, testRateSet.RateData, "Case 3 - New value mismatch.")
            testRateSet.RateData = String.Empty
            Assert.AreEqual(String.Empty, testRateSet.RateData, "Case 4 - New value mismatch.")

        End Sub

        '''Tests the default value of Multicause
        '''Tests setting Multicause to True and to False
        <TestAttribute()> _
        Public Sub Multicause()

            Dim testRateSet As New RateSet
            'Tests the default value
            Assert.AreEqual(False, testRateSet.Multicause, "Case 1 - Default value mismatch.")
            'Tests setting multicause to True.
            testRateSet.Multicause = True
            Assert.AreEqual(True, testRateSet.Multicause, "Case 2 - New value mismatch.")
            'Tests setting multicause to False.
            testRateSet.Multicause = False
            Assert.AreEqual(False, testRateSet.Multicause, "Case 3 - New value mismatch.")

        End Sub

        '''Tests the default value of Proportions
        '''Tests setting Proportions to True and to False
        <TestAttribute()> _
        Public Sub Proportions()

            Dim testRateSet As New RateSet
            ' Tests the default value
            Assert.AreEqual(False, testRateSet.Proportions, "Case 1 - Default value mismatch.")
            ' Tests setting proportions to True and to False
            testRateSet.Proportions = True
            Assert.AreEqual(True, testRateSet.Proportions, "Case 2 - New value mismatch.")
            testRateSet.Proportions = False
            Assert.AreEqual(False, testRateSet.Proportions, "Case 3 - New value mismatch.")

        End Sub

        '''Tests the default value of Diagnosis
        '''Tests setting Diagnosis to True
        '''Tests setting Diagnosis to False.
        <TestAttribute()> _
        Public Sub Diagnosis()

            Dim testRateSet As New RateSet
            ' Tests the default value
            Assert.AreEqual(False, testRateSet.Diagnosis, "Case 1 - Default value mismatch.")
            ' Tests setting Diagnosis to True
            testRateSet.Diagnosis = True
            Assert.AreEqual(True, testRateSet.Diagnosis, "Case 2 - New value mismatch.")
            ' Tests setting Diagnosis to False.
            testRateSet.Diagnosis = False
            Assert.AreEqual(False, testRateSet.Diagnosis, "Case 3 - New value mismatch.")

        End Sub

        '''Tests that Ages is null by default
        <TestAttribute()> _
        Public Sub Ages()

            Dim testRateSet As New RateSet
            ' Tests that Ages is null by default
            Assert.IsNull(testRateSet.Ages, "Case 1 - Default value mismatch.")

        End Sub

        '''Tests that CalendarPeriods is null by default
        <TestAttribute()> _
        Public Sub CalendarPeriods()

            Dim testRateSet As New RateSet
            ' Tests that CalendarPeriods is null by default
            Assert.IsNull(testRateSet.CalendarPeriods, "Case 1 - Default value mismatch.")

        End Sub

        '''Tests that Genders is null by default
        <TestAttribute()> _
        Public Sub Genders()

            Dim testRateSet As New RateSet
            ' Tests that Genders is null by default
            Assert.IsNull(testRateSet.Genders, "Case 1 - Default value mismatch.")

        End Sub

        '''Tests that Races is null by default
        <TestAttribute()> _
        Public Sub Races()

            Dim testRateSet As New RateSet
            ' Tests that Races is null by default
            Assert.IsNull(testRateSet.Races, "Case 1 - Default value mismatch.")

        End Sub

        ''' <summary>
        ''' Load(reader) fills an existing object in place. It needs the same query and a non-empty
        ''' table as RateSetConstruction.
        ''' </summary>
        <TestAttribute()> _
        Public Sub Load()

            Dim testRateSet As New RateSet

            'Tests loading from a null reader
            Try
                ' The cast selects the reader overload over Load(connection, name).
                testRateSet.Load(CType(Nothing, SqlDataReader))
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try

            'Tests loading the rate set from a reader
            Dim command As SqlCommand = mSystemConnection.CreateCommand
            command.CommandText = "SELECT DatabaseName, Description, Multicause, Proportions, Diagnosis, CauseMapSetID FROM RateSet"
            command.CommandType = CommandType.Text
            Dim reader As SqlDataReader = command.ExecuteReader
            Try
                If reader.Read Then
                    testRateSet.Load(reader)
                End If
            Finally
                reader.Close()
            End Try
            Assert.IsNotNull(testRateSet.Name, "Case 2 - data did not load into rateSet")

        End Sub

        '''Tests load of rate set with connection null
        '''Tests name null                      
        '''Tests loading record with a name 'LTAS_TestRateSet'
        <TestAttribute()> _
        Public Sub LoadByName()

            Dim testRateSet As New RateSet
            ' Tests load of rate set with connection null
            Try
                testRateSet.Load(CType(Nothing, SqlConnection), "LTAS_TestRateSet")
                Assert.Fail("Case 1 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            '  Tests name null
            Try
                ' The typed local keeps the call on the (connection, name) overload.
                Dim setName As String = Nothing
                testRateSet.Load(mSystemConnection, setName)
                Assert.Fail("Case 2 - expected ArgumentNullException")
            Catch ex As ArgumentNullException
            End Try
            '  Tests loading record with a name 'LTAS_TestRateSet'
            testRateSet.Load(mSystemConnection, "LTAS_TestRateSet")
            Assert.IsNotNull(testRateSet.Name, "Case 3 - data did not load into rateSet")

        End Sub

        '''Tests ToString() with no description set
        '''Tests ToString() with a description set
        '''Tests ToString() with a null and an empty description
        <TestAttribute()> _
        Public Sub ToStringMethod()

            Dim testRateSet As New RateSet
            ' Tests ToString() with no description set
            Assert.AreEqual(Nothing, testRateSet.ToString, "Case 1 - Default value mismatch.")
            ' Tests ToString() with a description set
            testRateSet.Description = "Test Description"
            Assert.AreEqual("Test Description", testRateSet.ToString, "Case 2 - New value mismatch.")
            ' Tests ToString() with a null and an empty description
            testRateSet.Description = Nothing
            Assert.AreEqual(Nothing, testRateSet.ToString, "Case 3 - New value mismatch.")
            testRateSet.Description = String.Empty
            Assert.AreEqual(String.Empty, testRateSet.ToString, "Case 4 - New value mismatch.")

        End Sub

        '''Tests importing a rate set from XML
        <TestAttribute()> _
        Public Sub ImportXml()

            Dim testRateSet As RateSet
            Dim xmlText As String = _
            "<RateSet><Name>MySet</Name><Description>My Set</Description></RateSet>"

            Dim input As New System.IO.StringReader(xmlText)
            ' Tests importing name and description from XML
            testRateSet = CType(RateSet.ImportXml(input), RateSet)
            Assert.IsNotNull(testRateSet, "Case 1 - null result.")
            Assert.AreEqual("MySet", testRateSet.Name, "Case 1 - Name mismatch.")
            Assert.AreEqual("My Set", testRateSet.Description, "Case 1 - Description mismatch.")

        End Sub

        '''Creates a new RateSet and sets its values
        '''Tests insert with a null connection
        '''Tests loading the inserted record LTAS_UnitTestSet
        '''Deletes the unit test rate sets using connection mSystemConnection
        <TestAttribute()> _
        Public Sub Insert()

            Dim testRateSet As New RateSet
            'Creates a new RateSet and sets its values
            testRateSet.Name = "UnitTestSet"
            testRateSet.Description = "Test Set"
            testRateSet.CauseMapSetId = 1
            ' Tests insert with a null connection
            Try
                ' Name is set without the LTAS_ prefix, yet the row is found below as
                ' "LTAS_UnitTestSet" while Name still reads "UnitTestSet". The prefix goes only on
                ' the stored database name. Keep new test names starting with "UnitTest" so the
                ' cleanup pattern removes them.
                testRateSet.Insert(CType(Nothing, SqlConnection))
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
            End Try
            ' Inserting rateSet Information 
            testRateSet.Insert(mSystemConnection)

            ' Tests loading the inserted record LTAS_UnitTestSet
            testRateSet = New RateSet
            ' A fresh object makes the asserts read what the database returned, not values left
            ' over from the insert.
            testRateSet.Load(mSystemConnection, "LTAS_UnitTestSet")

            ' Deletes the unit test rate sets using connection mSystemConnection
            Dim command As SqlCommand = New SqlCommand("Delete from RateSet" & _
                  " where DatabaseName like 'LTAS_UnitTest%'", mSystemConnection)
            ' The delete runs before the asserts so a failed assert does not leave the row behind.
            ' The LIKE pattern also clears rows from the Update test and from any earlier run that
            ' stopped early.
            command.ExecuteNonQuery()

            Assert.AreEqual("UnitTestSet", testRateSet.Name, "Case 2 - Name not saved")
            Assert.AreEqual("Test Set", testRateSet.Description, "Case 2 - Description not saved")

        End Sub

        '''Tests update with a null connection
        '''Inserts a new RateSet and updates its description
        '''Loads values for name LTAS_UnitTestName from connection mSystemConnection
        '''Deletes the unit test rate sets from table RateSet.
        <TestAttribute()> _
        Public Sub Update()

            Dim testRateSet As New RateSet
            ' Tests update with a null connection
            Try
                testRateSet.Update(Nothing)
                Assert.Fail("Case 1 - ArgumentNullException expected.")
            Catch ex As ArgumentNullException
            End Try
            ' Creates and inserts a new RateSet
            testRateSet.Name = "UnitTestName"
            testRateSet.Description = "Test Description"
            testRateSet.CauseMapSetId = 1
            ' Update changes a row that already exists, so the rate set is inserted first. Name is
            ' kept the same below so the update reaches the row that is then loaded as
            ' LTAS_UnitTestName.
            testRateSet.Insert(mSystemConnection)
            'Changes the description and updates the rate set
            testRateSet.Name = "UnitTestName"
            testRateSet.Description = "Test Description 2"
            testRateSet.Update(mSystemConnection)
            'Loads values for name LTAS_UnitTestName from connection mSystemConnection
            testRateSet = New RateSet
            testRateSet.Load(mSystemConnection, "LTAS_UnitTestName")
            ' Deletes the unit test rate sets from table RateSet.
            Dim command As SqlCommand = New SqlCommand("Delete from RateSet" & _
                " where DatabaseName like 'LTAS_UnitTest%'", mSystemConnection)
            ' The delete runs before the assert, so a failed assert does not leave the row behind.
            command.ExecuteNonQuery()

            Assert.AreEqual("Test Description 2", testRateSet.Description, "Case 2 - Description not saved")

        End Sub

        '''Tests validation of the rateSet information
        '''Tests with valid values for name, description, cause map set, age, gender, race and calendar period
        '''Tests a missing, empty or too long Name
        '''Tests a missing, empty or too long Description
        '''Tests a missing or empty CauseMapSet
        '''Tests empty and missing Genders, Races, Ages and CalendarPeriods
        <TestAttribute()> _
        Public Sub Validate()

            Dim testRateSet As New RateSet
            'Tests validation of the rateSet information (with valid values for age, gender, race and calendar period)
            testRateSet.Name = "MyTest"
            testRateSet.Description = "My Test"
            testRateSet.CauseMapSet = "TestCauseMap"
            testRateSet.Ages = New ArrayList
            testRateSet.Ages.Add(New Age)
            testRateSet.Genders = New ArrayList
            testRateSet.Genders.Add(New Gender)
            testRateSet.Races = New ArrayList
            testRateSet.Races.Add(New Race)
            testRateSet.CalendarPeriods = New ArrayList
            testRateSet.CalendarPeriods.Add(New CalendarPeriod)
            ' Case 1 starts from an object that passes every rule. Each later case breaks one
            ' field, checks the failure, then restores a valid value, so only one rule fails at
            ' each assertion. Keep that order when adding cases.
            Dim success As Boolean = testRateSet.Validate(mSystemConnection)
            Assert.IsTrue(success, "Case 1 - expected validation to pass")

            ' Tests if Name is Nothing
            testRateSet.Name = Nothing
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 2 - expected validation to fail") ' Name must be > 0 char

            ' Tests if Name is empty
            testRateSet.Name = ""
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 3 - expected validation to fail") ' Name must be > 0 char

            ' Tests if Name is longer than 50
            testRateSet.Name = "X" & _
                "01234567890123456789012345678901234567890123456789"
            ' "X" plus 50 digits is 51 characters, one over the 50-character limit on Name.
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 4 - expected validation to fail") ' Name must be <= 50 char

            ' Tests if Name length is valid 
            testRateSet.Name = "Test"
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsTrue(success, "Case 5 - expected validation to pass")

            ' Tests if Description is Nothing
            testRateSet.Description = Nothing
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 6 - expected validation to fail") ' Description must be > 0 char

            ' Tests if Description is empty
            testRateSet.Description = ""
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 7 - expected validation to fail") ' Description must be > 0 char

            ' Tests if Description is too long
            testRateSet.Description = "X" & _
                "01234567890123456789012345678901234567890123456789" & _
                "012345678901234567890123456789"
            ' "X" plus 50 and 30 digits is 81 characters, which Description must reject. The exact
            ' upper limit is not pinned down here.
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 8 - expected validation to fail")

            ' Tests if Description length is valid
            testRateSet.Description = "Test"
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsTrue(success, "Case 9 - expected validation to pass")

            ' Tests if CauseMapSet is Nothing
            testRateSet.CauseMapSet = Nothing
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 10 - expected validation to fail") ' CauseMapSet must be > 0 char

            ' Tests if CauseMapSet length is 0
            testRateSet.CauseMapSet = ""
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 11 - expected validation to fail") ' CauseMapSet must be > 0 char

            ' test if CauseMapSet is valid
            testRateSet.CauseMapSet = "TestCauseMap"
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsTrue(success, "Case 12 - expected validation to pass")

            ' test if Gender Table is empty
            testRateSet.Genders.Clear()
            ' An empty list fails just as Nothing does, so each of Genders, Races, Ages and
            ' CalendarPeriods needs at least one entry. A default-constructed entry is enough to
            ' pass.
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 13 - expected validation to fail")

            'test if Gender Table  is Nothing
            testRateSet.Genders = Nothing
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 14 - expected validation to fail") 'Gender Table must be specified

            'test if Gender Table is Valid
            testRateSet.Genders = New ArrayList
            testRateSet.Genders.Add(New Gender)
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsTrue(success, "Case 15 - expected validation to pass")

            'test if Race Table is empty
            testRateSet.Races.Clear()
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 16 - expected validation to fail")

            'test if Race Table  is Nothing
            testRateSet.Races = Nothing
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 17 - expected validation to fail") 'Race Table must be specified

            'test if Race Table is Valid
            testRateSet.Races = New ArrayList
            testRateSet.Races.Add(New Race)
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsTrue(success, "Case 18 - expected validation to pass")

            'test if Age Table is empty
            testRateSet.Ages.Clear()
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 19 - expected validation to fail")

            ' test if Age Table  is Nothing
            testRateSet.Ages = Nothing
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 20 - expected validation to fail") 'Age Table must be specified

            'test if Age Table is Valid
            testRateSet.Ages = New ArrayList
            testRateSet.Ages.Add(New Age)
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsTrue(success, "Case 21 - expected validation to pass")

            'test if calendar Table is empty
            testRateSet.CalendarPeriods.Clear()
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 22 - expected validation to fail")

            ' test if calendar Table  is Nothing
            testRateSet.CalendarPeriods = Nothing
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsFalse(success, "Case 23 - expected validation to fail")

            'test if calendar Table is Valid
            testRateSet.CalendarPeriods = New ArrayList
            testRateSet.CalendarPeriods.Add(New CalendarPeriod)
            success = testRateSet.Validate(mSystemConnection)
            Assert.IsTrue(success, "Case 24 - expected validation to pass")

        End Sub

    End Class

End Namespace
