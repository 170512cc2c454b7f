' Unit tests for TemporalStratifier, run against the study database that the inherited fixture
' prepares and stratifies once per fixture. The property tests pin each default value and show
' that Nothing and String.Empty are stored exactly as given. The database tests either read a row
' into the object through a SqlDataReader, or write a row with id 99 through the prepared insert
' and update commands, read it back and delete it. Each tested member that takes a reference
' argument is also expected to throw ArgumentNullException when given Nothing.
Imports NUnit.Framework
Imports Ltas.Objects

Imports System.Collections
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace Tests.Unit
<TestFixture()> _
Public Class TemporalStratifierUnit
    Inherits UnitTestFixture 

    <Test()> _
    Public Sub TemporalStratifierConstruction()
        ' Parameterless construction must always succeed; the reader overload below is the one
        ' expected to reject Nothing.
        Dim stratifier As New TemporalStratifier()
        Assert.IsNotNull( stratifier, "Case 1 - null temporalStratifier returned." )

        Try
            stratifier = New TemporalStratifier( Nothing )
            Assert.Fail( "Case 2 - expected ArgumentNullException" )
        Catch ex As ArgumentNullException
        End Try

        ' The column list is the same one used by the Load test and the read-back queries below.
        Dim cmd As SqlCommand = mStudyConnection.CreateCommand
        cmd.CommandText = "SELECT StratifierID, AgentId, Name, StratifierType, Description, Stratify, Units FROM TemporalStratifier"
        cmd.CommandType = CommandType.Text

        Dim dr As SqlDataReader = cmd.ExecuteReader
        Try
            ' Only the first row is used; if the table is empty, the stratifier keeps its default
            ' Id of 0 and Case 3 fails.
            If dr.Read Then
                stratifier = New TemporalStratifier( dr )
            End If
        Finally
            ' Closing the reader in Finally frees the connection for later commands, because an
            ' open reader blocks other commands on the same connection unless MARS is enabled.
            dr.Close()
        End Try

        Assert.AreNotEqual( 0, stratifier.Id, "Case 3 - data did not load into temporalStratifier" )

    End Sub

    <Test()> _
    Public Sub Id() 
        Dim stratifier As New TemporalStratifier()
        ' A new stratifier starts with Id 0, which the database tests treat as the sign that
        ' nothing was loaded.
        Assert.AreEqual( 0, stratifier.Id, "Case 1 - Default value mismatch." )

        stratifier.Id = 1
        Assert.AreEqual( 1, stratifier.Id, "Case 2 - New value mismatch." )

        stratifier.Id = 2
        Assert.AreEqual( 2, stratifier.Id, "Case 3 - New value mismatch." )

        stratifier.Id = 3
        Assert.AreEqual( 3, stratifier.Id, "Case 4 - New value mismatch." )
    End Sub

    <Test()> _
    Public Sub Name() 
        Dim stratifier As New TemporalStratifier()
        ' String properties start as String.Empty, but assigning Nothing must keep Nothing rather
        ' than turn it back into an empty string; Description, StratifierType, Column and Units
        ' follow the same pattern.
        Assert.AreEqual( String.Empty, stratifier.Name, "Case 1 - Default value mismatch." )

        stratifier.Name = "Test Name"
        Assert.AreEqual( "Test Name", stratifier.Name, "Case 2 - New value mismatch." )

        stratifier.Name = Nothing
        Assert.AreEqual( Nothing, stratifier.Name, "Case 3 - New value mismatch." )

        stratifier.Name = String.Empty
        Assert.AreEqual( String.Empty, stratifier.Name, "Case 4 - New value mismatch." )
    End Sub

    <Test()> _
    Public Sub Description() 
        Dim stratifier As New TemporalStratifier()
        Assert.AreEqual( String.Empty, stratifier.Description, "Case 1 - Default value mismatch." )

        stratifier.Description = "Test Description"
        Assert.AreEqual( "Test Description", stratifier.Description, "Case 2 - New value mismatch." )

        stratifier.Description = Nothing
        Assert.AreEqual( Nothing, stratifier.Description, "Case 3 - New value mismatch." )

        stratifier.Description = String.Empty
        Assert.AreEqual( String.Empty, stratifier.Description, "Case 4 - New value mismatch." )
    End Sub

    <Test()> _
    Public Sub StratifierType() 
        Dim stratifier As New TemporalStratifier()
        Assert.AreEqual( String.Empty, stratifier.StratifierType, "Case 1 - Default value mismatch." )

        stratifier.StratifierType = "XL"
        Assert.AreEqual( "XL", stratifier.StratifierType, "Case 2 - New value mismatch." )

        stratifier.StratifierType = Nothing
        Assert.AreEqual( Nothing, stratifier.StratifierType, "Case 3 - New value mismatch." )

        stratifier.StratifierType = String.Empty
        Assert.AreEqual( String.Empty, stratifier.StratifierType, "Case 4 - New value mismatch." )
    End Sub

    <Test()> _
    Public Sub Column() 
        Dim stratifier As New TemporalStratifier()
        ' Column is not among the fields the SELECT statements in this file read, so this test
        ' covers only the in-memory property.
        Assert.AreEqual( String.Empty, stratifier.Column, "Case 1 - Default value mismatch." )

        stratifier.Column = "TestColumn"
        Assert.AreEqual( "TestColumn", stratifier.Column, "Case 2 - New value mismatch." )

        stratifier.Column = Nothing
        Assert.AreEqual( Nothing, stratifier.Column, "Case 3 - New value mismatch." )

        stratifier.Column = String.Empty
        Assert.AreEqual( String.Empty, stratifier.Column, "Case 4 - New value mismatch." )
    End Sub

    <Test()> _
    Public Sub Units() 
        Dim stratifier As New TemporalStratifier()
        Assert.AreEqual( String.Empty, stratifier.Units, "Case 1 - Default value mismatch." )

        stratifier.Units = "TestUnits"
        Assert.AreEqual( "TestUnits", stratifier.Units, "Case 2 - New value mismatch." )

        stratifier.Units = Nothing
        Assert.AreEqual( Nothing, stratifier.Units, "Case 3 - New value mismatch." )

        stratifier.Units = String.Empty
        Assert.AreEqual( String.Empty, stratifier.Units, "Case 4 - New value mismatch." )
    End Sub

    <Test()> _
    Public Sub Stratify() 
        Dim stratifier As New TemporalStratifier()
        ' Stratify defaults to False and must round-trip in both directions.
        Assert.AreEqual( False, stratifier.Stratify, "Case 1 - Default value mismatch." )

        stratifier.Stratify = True
        Assert.AreEqual( True, stratifier.Stratify, "Case 2 - New value mismatch." )

        stratifier.Stratify = False
        Assert.AreEqual( False, stratifier.Stratify, "Case 3 - New value mismatch." )
    End Sub

    <Test()> _
    Public Sub AgentId() 
        Dim stratifier As New TemporalStratifier()
        ' AgentId defaults to 0, like Id.
        Assert.AreEqual( 0, stratifier.AgentId, "Case 1 - Default value mismatch." )

        stratifier.AgentId = 1
        Assert.AreEqual( 1, stratifier.AgentId, "Case 2 - New value mismatch." )

        stratifier.AgentId = 2
        Assert.AreEqual( 2, stratifier.AgentId, "Case 3 - New value mismatch." )

        stratifier.AgentId = 3
        Assert.AreEqual( 3, stratifier.AgentId, "Case 4 - New value mismatch." )
    End Sub

    <Test()> _
    Public Sub Load()
        Dim stratifier As New TemporalStratifier()
        Try
            ' Load must reject a Nothing reader before it reads anything.
            stratifier.Load( Nothing )
            Assert.Fail( "Case 1 - expected ArgumentNullException" )
        Catch ex As ArgumentNullException
        End Try

        Dim cmd As SqlCommand = mStudyConnection.CreateCommand
        cmd.CommandText = "SELECT StratifierID, AgentId, Name, StratifierType, Description, Stratify, Units FROM TemporalStratifier"
        cmd.CommandType = CommandType.Text

        Dim dr As SqlDataReader = cmd.ExecuteReader
        Try
            ' Load fills an existing instance from the current row, whereas the construction test
            ' builds a new one; success is judged the same way, by a nonzero Id.
            If dr.Read Then
                stratifier.Load( dr )
            End If
        Finally
            dr.Close()
        End Try

        Assert.AreNotEqual( 0, stratifier.Id, "Case 2 - data did not load into temporalStratifier" )
    End Sub

    <Test()> _
    Public Sub PrepareInsertCommand()
        Try
            ' PrepareInsertCommand is Shared, so it is called on the class, and a Nothing
            ' connection must raise ArgumentNullException.
            TemporalStratifier.PrepareInsertCommand( Nothing )
            Assert.Fail( "Case 1 - ArgumentNullException expected." )
        Catch ex As ArgumentNullException
        End Try

        Dim cmd As SqlCommand = TemporalStratifier.PrepareInsertCommand( mStudyConnection )
        Assert.IsNotNull( cmd, "Case 2 - command null." )
    End Sub

    <Test()> _
    Public Sub Insert()
        Dim stratifier As New TemporalStratifier()
        ' Id 99 is a fixed test key, and the row is deleted again below; AgentId stays at its
        ' default of 0 and is not checked after the round trip.
        stratifier.Id = 99
        stratifier.Name = "TestName"
        stratifier.Description = "Test Description"
        stratifier.Stratify = True
        stratifier.StratifierType = "XL"
        stratifier.Units = "TestUnits"
        Try
            ' Insert takes a prepared command rather than a connection, and must reject Nothing.
            stratifier.Insert( Nothing )
            Assert.Fail( "Case 1 - ArgumentNullException expected." )
        Catch ex As ArgumentNullException
        End Try

        Dim cmd As SqlCommand = TemporalStratifier.PrepareInsertCommand( mStudyConnection )
        stratifier.Insert( cmd )

        ' Reading the row back into a fresh object shows that the values reached the table, not
        ' just the in-memory copy.
        cmd = New SqlCommand( "Select StratifierId,AgentId,Name,StratifierType,Description,Stratify,Units from TemporalStratifier where StratifierId = 99", mStudyConnection )
        Dim dr As SqlDataReader = cmd.ExecuteReader
        Try
            dr.Read()
            stratifier = New TemporalStratifier( dr )
        Finally
            dr.Close()

            ' The delete sits in Finally, so row 99 is removed even when the read or the reload
            ' throws, and the next run starts without it.
            cmd = New SqlCommand( "Delete from TemporalStratifier where StratifierId = 99", mStudyConnection )
            cmd.ExecuteNonQuery()
        End Try

        ' The assertions run after cleanup because they check the reloaded object, which no longer
        ' needs the row.
        Assert.AreEqual( 99, stratifier.Id, "Case 2 - Id not saved" )
        Assert.AreEqual( "TestName", stratifier.Name, "Case 2 - Name not saved" )
        Assert.AreEqual( "Test Description", stratifier.Description, "Case 2 - Description not saved" )
        Assert.AreEqual( True, stratifier.Stratify, "Case 2 - Stratify not saved" )
        Assert.AreEqual( "XL", stratifier.StratifierType, "Case 2 - StratifierType not saved" )
        Assert.AreEqual( "TestUnits", stratifier.Units, "Case 2 - Units not saved" )
    End Sub


    <Test()> _
    Public Sub PrepareUpdateCommand()
        Try
            TemporalStratifier.PrepareUpdateCommand( Nothing )
            Assert.Fail( "Case 1 - ArgumentNullException expected." )
        Catch ex As ArgumentNullException
        End Try

        Dim cmd As SqlCommand = TemporalStratifier.PrepareUpdateCommand( mStudyConnection )
        Assert.IsNotNull( cmd, "Case 2 - command null." )
    End Sub

    <Test()> _
    Public Sub Update()
        Dim stratifier As New TemporalStratifier()
        stratifier.Id = 99
        stratifier.Name = "TestName"
        stratifier.Description = "Test Description"
        stratifier.Stratify = True
        stratifier.StratifierType = "XL"
        stratifier.Units = "TestUnits"
        ' The row has to exist before Update can change it, so it is first inserted with the
        ' original values.
        Dim cmd As SqlCommand = TemporalStratifier.PrepareInsertCommand( mStudyConnection )
        stratifier.Insert( cmd )

        Try
            stratifier.Update( Nothing )
            Assert.Fail( "Case 1 - ArgumentNullException expected." )
        Catch ex As ArgumentNullException
        End Try

        ' Every field set before the insert changes except Id, which must stay 99 so the read-back
        ' and delete queries still find the row.
        stratifier.Name = "TestName2"
        stratifier.Description = "Test Description 2"
        stratifier.Stratify = False
        stratifier.StratifierType = "XD"
        stratifier.Units = "TestUnits2"

        ' A separate update command is prepared; the insert command is not reused.
        cmd = TemporalStratifier.PrepareUpdateCommand( mStudyConnection )
        stratifier.Update( cmd )

        cmd = New SqlCommand( "Select StratifierId,AgentId,Name,StratifierType,Description,Stratify,Units from TemporalStratifier where StratifierId = 99", mStudyConnection )
        Dim dr As SqlDataReader = cmd.ExecuteReader
        Try
            dr.Read()
            stratifier = New TemporalStratifier( dr )
        Finally
            dr.Close()

            cmd = New SqlCommand( "Delete from TemporalStratifier where StratifierId = 99", mStudyConnection )
            cmd.ExecuteNonQuery()
        End Try

        ' Id must still be 99 and each other checked field must hold the second set of values,
        ' which shows that Update overwrote the inserted ones.
        Assert.AreEqual( 99, stratifier.Id, "Case 2 - Id not saved" )
        Assert.AreEqual( "TestName2", stratifier.Name, "Case 2 - Name not saved" )
        Assert.AreEqual( "Test Description 2", stratifier.Description, "Case 2 - Description not saved" )
        Assert.AreEqual( False, stratifier.Stratify, "Case 2 - LagUnits not saved" )
        Assert.AreEqual( "XD", stratifier.StratifierType, "Case 2 - StratifierType not saved" )
        Assert.AreEqual( "TestUnits2", stratifier.Units, "Case 2 - Units not saved" )

    End Sub


    <Test()> _
    Public Sub ToStringMethod() 
        Dim stratifier As New TemporalStratifier()
        ' ToString is expected to return Name unchanged, including Nothing and String.Empty.
        Assert.AreEqual( String.Empty, stratifier.ToString(), "Case 1 - Default value mismatch." )

        stratifier.Name = "Test Name"
        Assert.AreEqual( "Test Name", stratifier.ToString(), "Case 2 - New value mismatch." )

        stratifier.Name = Nothing
        Assert.AreEqual( Nothing, stratifier.ToString(), "Case 3 - New value mismatch." )

        stratifier.Name = String.Empty
        Assert.AreEqual( String.Empty, stratifier.ToString(), "Case 4 - New value mismatch." )
    End Sub

    <Test()> _
    Public Sub GetDistinctCategories() 
        Dim stratifier As New TemporalStratifier
        ' Id 2 is the id the collection test finds under the name Smoking, so categories are read
        ' for that stratifier from the loaded test data.
        stratifier.Id = 2

        Try
            stratifier.GetDistinctCategories( Nothing )
            Assert.Fail( "Case 1 - ArgumentNullException expected." )
        Catch ex As ArgumentNullException
        End Try

        Dim temporalCategories As TemporalCategoryCollection = stratifier.GetDistinctCategories( mStudyConnection )
        Assert.IsNotNull( temporalCategories, "Case 2 - result null." )
        ' Three distinct categories are expected, but only positions 1 and 2 are checked, as High
        ' and Low, which also fixes their order within the collection.
        Assert.AreEqual( 3, temporalCategories.Count, "Case 2 - wrong number of categories." )
        Dim categoryItem As TemporalCategory = CType( temporalCategories( 1 ), TemporalCategory )
        Assert.AreEqual( "High", categoryItem.Category, "Case 2 - wrong category value." )

        categoryItem = CType( temporalCategories( 2 ), TemporalCategory )
        Assert.AreEqual( "Low", categoryItem.Category, "Case 2 - wrong category value." )
    End Sub

    <Test()> _
    Public Sub AddLag()
        ' The dates sit around 29 February 2004 to show how lags behave across a leap day.
        Dim leapDay As New DateTime( 2004, 2, 29 )
        Dim dayBeforeLeapDay As New DateTime( 2004, 2, 28 )
        Dim leapDayPlusYear As New DateTime( 2005, 3, 1 )
        Dim leapDayPlusDay As New DateTime( 2004, 3, 1 )

        ' The test expects one year after 29 February 2004 to be 1 March 2005, rather than the 28
        ' February that DateTime.AddYears would give.
        Dim lagged As DateTime = TemporalStratifier.AddLag( leapDay, 1, "Years" )
        Assert.AreEqual( leapDayPlusYear, lagged, "Case 1 - lagged date mismatch." )

        ' Day lags are plain calendar steps: 29 February plus one day is 1 March, and 28 February
        ' plus one day is 29 February in a leap year.
        lagged = TemporalStratifier.AddLag( leapDay, 1, "Days" )
        Assert.AreEqual( leapDayPlusDay, lagged, "Case 2 - lagged date mismatch." )

        lagged = TemporalStratifier.AddLag( dayBeforeLeapDay, 1, "Days" )
        Assert.AreEqual( leapDay, lagged, "Case 3 - lagged date mismatch." )

        ' Starting from 28 February 2004, a one-year lag gives 28 February 2005, so only a start
        ' on the leap day itself moves into March.
        lagged = TemporalStratifier.AddLag( dayBeforeLeapDay, 1, "Years" )
        Dim dayBeforePlusYear As New DateTime( 2005, 2, 28 )
        Assert.AreEqual( dayBeforePlusYear, lagged, "Case 4 - lagged date mismatch." )
    End Sub

    <Test()> _
    Public Sub UpdateTransitionDates() 
        Dim stratifier As New TemporalStratifier()
        stratifier.Id = 2
        Dim histories As New ArrayList()
        Dim categories As New ArrayList()
        Dim temporalCategories As TemporalCategoryCollection = stratifier.GetDistinctCategories( mStudyConnection )
        ' startDate and endDate keep the default Date value, because only the argument checks are
        ' exercised here.
        Dim startDate As Date
        Dim endDate As Date
        Dim agents As New AgentCollection()
        ' These options come from the study that the fixture set up with Smoking as the only
        ' temporal stratifier.
        Dim options As StratifyOptions = mStudy.StratifyOptions

        Try
            ' Each call passes Nothing in exactly one reference argument and valid objects in the
            ' others, so each case tests a single argument's guard.
            stratifier.UpdateTransitionDates( Nothing, categories, temporalCategories, agents, startDate, endDate, options )
            Assert.Fail( "Case 1 - ArgumentNullException expected." )
        Catch ex As ArgumentNullException
        End Try

        Try
            stratifier.UpdateTransitionDates( histories, Nothing, temporalCategories, agents, startDate, endDate, options )
            Assert.Fail( "Case 2 - ArgumentNullException expected." )
        Catch ex As ArgumentNullException
        End Try

        Try
            stratifier.UpdateTransitionDates( histories, categories, Nothing, agents, startDate, endDate, options )
            Assert.Fail( "Case 3 - ArgumentNullException expected." )
        Catch ex As ArgumentNullException
        End Try

        Try
            stratifier.UpdateTransitionDates( histories, categories, temporalCategories, Nothing, startDate, endDate, options )
            Assert.Fail( "Case 4 - ArgumentNullException expected." )
        Catch ex As ArgumentNullException
        End Try

        Try
            stratifier.UpdateTransitionDates( histories, categories, temporalCategories, agents, startDate, endDate, Nothing )
            Assert.Fail( "Case 5 - ArgumentNullException expected." )
        Catch ex As ArgumentNullException
        End Try
    End Sub
End Class
End Namespace
