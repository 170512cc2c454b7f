' Shared one-time setup for the unit test fixtures. It runs the base setup, loads the UnitTest
' default options, registers an Exposure agent and three stratified import columns, and saves the
' import options. It then loads the test data, makes Region the fixed stratifier and Smoking the
' only temporal stratifier, saves those options and stratifies the data. Test classes inherit it
' so that each of their tests starts from the same stratified study.
Imports Ltas.Import

Imports Ltas.Objects

Imports NUnit.Framework

Namespace Tests.Unit
Public Class UnitTestFixture
    Inherits BaseTestFixture
    <TestFixtureSetUp()> _
    Public Sub Setup()
        MyBase.Setup()

        LoadDefaultOptions( "UnitTest" )
        'Create agents for exposure data
        Dim importAgent As New Agent()
        importAgent.Name = "Exposure"
        importAgent.Description = "Exposure"
        importAgent.Id = 1
        importAgent.StratifyDuration = True
        mStudy.ImportOptions.Agents.Add( importAgent )

        Dim column As New Ltas.Import.ImportColumn( "Smoking", "Smoking", 37, 10 )
        column.Type = "CAT"
        column.Stratify = True
        ' Number is one past the current count, so columns are numbered from 1 within each list;
        ' Region is counted among the person columns, not the history columns.
        column.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
        mStudy.ImportOptions.HistoryColumns.Add( column )

        column = New Ltas.Import.ImportColumn( "Exposure", "Exposure", 33, 4 )
        column.Stratify = True
        column.Number = mStudy.ImportOptions.HistoryColumns.Count + 1
        mStudy.ImportOptions.HistoryColumns.Add( column )

        column = New Ltas.Import.ImportColumn( "Region", "Region", 95, 10 )
        column.Stratify = True
        column.Number = mStudy.ImportOptions.PersonColumns.Count + 1
        mStudy.ImportOptions.PersonColumns.Add( column )

        mStudy.ImportOptions.Update( mStudyConnection )

        LoadTestData()

        mStudy.StratifyOptions.FixedStratifiers.Clear()
        mStudy.StratifyOptions.FixedStratifiers.Add( "Region" )

        mStudy.StratifyOptions.TemporalCategoryLabels.Clear()
        mStudy.StratifyOptions.TemporalCategoryUnits.Clear()
        mStudy.StratifyOptions.TemporalCategoryValues.Clear()
        mStudy.StratifyOptions.TemporalStratifiers.Clear()
        mStudy.StratifyOptions.TemporalStratifiers.Add( "Smoking" )

        mStudy.StratifyOptions.Agents.Clear()

        mStudy.StratifyOptions.Update( mStudyConnection )

        StratifyTestData()
    End Sub
End Class
End Namespace
