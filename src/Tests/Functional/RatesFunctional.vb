' Functional tests that run the rates engine's XML imports against the system database and read
' the results back through the object model. RF010 imports a cause map and reloads it by name to
' check its header fields. RF020 imports a rate set, reloads it, loads its gender, race, age and
' calendar-period categories, then opens the rate set's own database and checks each stored rate
' row. Both tests use the inherited system connection and find their data files through
' GetTestPath.
Imports Ltas.Objects
Imports Ltas.Database.DatabaseEngine
Imports System.Data.SqlClient
Imports NUnit.Framework

Namespace Tests.Functional
<TestFixture()> _
Public Class RatesFunctional
    Inherits BaseTestFixture

#Region "Functional Tests"

    <Test()> Public Sub RF010()
        Dim engine As New RatesEngine()
        Dim path As String = GetTestPath("Data\RatesTestCauseMap.xml")

        'Import the cause map
        engine.ImportCauseMap(path, mSystemConnection, True)

        'Verify that the data loaded correctly
        Dim cms As New CauseMapSet()
        ' Loading through mSystemConnection reads back what the import stored, so the asserts
        ' below check persisted values rather than anything held by the engine.
        cms.Load(mSystemConnection, "RatesTest")

        Assert.AreEqual("RatesTest", cms.Name)
        Assert.AreEqual("Cause Map for Rates Test", cms.Description)
        Assert.AreEqual(True, cms.IsIcd)
        Assert.AreEqual(2, cms.Residual)
    End Sub

    <Test()> Public Sub RF020()

        Dim engine As New RatesEngine()
        Dim path As String = GetTestPath("Data\RatesTestRateSet.xml")

        'Import the rate set
        engine.ImportRateSet(path, mSystemConnection, True)

        'Verify that the data loaded correctly
        Dim rs As New RateSet()
        ' The set is loaded with the key "LTAS_RatesTest", while its Name is asserted below as
        ' "RatesTest", so the Load argument is not the Name value.
        rs.Load(mSystemConnection, "LTAS_RatesTest")

        'Compare some general properties
        Assert.AreEqual("RatesTest", rs.Name, "RF020 - Names not equal")
        Assert.AreEqual("Rate Set for Rates Test", rs.Description, _
            "RF020 - Descriptions not equal")
        Assert.AreEqual(False, rs.Diagnosis, "RF020 - Diagnosis values not equal")
        Assert.AreEqual(False, rs.Proportions, "RF020 - Proportions values not equal")
        Assert.AreEqual(False, rs.Multicause, "RF020 - Multicause values not equal")

        ' LoadCategories is called before any of the Genders, Races, Ages or CalendarPeriods
        ' collections is read.
        rs.LoadCategories()

        Dim currentGender As Gender
        Dim currentRace As Race
        Dim currentAge As Age
        Dim calPd As CalendarPeriod

        'Verify that the genders loaded correctly
        Assert.AreEqual(2, rs.Genders.Count, "RF020 - Wrong number of genders in collection")

        'Test the first and last genders
        currentGender = rs.Genders.Item(0)
        Assert.AreEqual("GEN1", currentGender.Description, _
            "RF020 - Gender 1 descriptions are not equal")
        Assert.AreEqual(1, currentGender.Id, "RF020 - Gender 1 IDs are not equal")

        currentGender = rs.Genders.Item(1)
        Assert.AreEqual("GEN2", currentGender.Description, _
            "RF020 - Gender 2 descriptions are not equal")
        Assert.AreEqual(2, currentGender.Id, "RF020 - Gender 2 IDs are not equal")

        'Verify that the races loaded correctly
        Assert.AreEqual(2, rs.Races.Count, "RF020 - Wrong number of races in collection")

        'Test the first and last race
        currentRace = rs.Races.Item(0)
        Assert.AreEqual("RAC1", currentRace.Description, _
            "RF020 - Race 1 descriptions are not equal")
        Assert.AreEqual(1, currentRace.Id, "RF020 - Race 1 IDs are not equal")

        currentRace = rs.Races.Item(1)
        Assert.AreEqual("RAC2", currentRace.Description, _
            "RF020 - Race 2 descriptions are not equal")
        Assert.AreEqual(2, currentRace.Id, "RF020 - Race 2 IDs are not equal")

        'Verify that the ages loaded correctly
        Assert.AreEqual(2, rs.Ages.Count, "RF020 - Wrong number of ages in collection")

        'Test the first and last ages
        currentAge = rs.Ages.Item(0)
        Assert.AreEqual("AGE1", currentAge.Description, _
            "RF020 - Age 1 descriptions are not equal")
        Assert.AreEqual(1, currentAge.Id, "RF020 - Age 1 IDs are not equal")
        ' Ages are checked as offsets from the entry point: the first category starts at 0 years
        ' and the second at 10.
        Assert.AreEqual(0, currentAge.EntryPointYears, _
            "RF020 - Age 1 years since entry point values are not equal")

        currentAge = rs.Ages.Item(1)
        Assert.AreEqual("AGE2", currentAge.Description, _
            "RF020 - Age 2 descriptions are not equal")
        Assert.AreEqual(2, currentAge.Id, "RF020 - Age 2 IDs are not equal")
        Assert.AreEqual(10, currentAge.EntryPointYears, _
            "RF020 - Age 2 years since entry point values are not equal")

        'Verify that the calendar periods loaded correctly
        Assert.AreEqual(3, rs.CalendarPeriods.Count, _
            "RF020 - Wrong number of calendar periods in collection")

        'Test the first and last calPds
        calPd = rs.CalendarPeriods.Item(0)
        Assert.AreEqual("CAL1", calPd.Description, _
            "RF020 - CalPd 1 descriptions are not equal")
        Assert.AreEqual(1, calPd.Id, "RF020 - CalPd 1 IDs are not equal")

        ' The three periods are contiguous, since each BeginDate is the day after the previous
        ' EndDate.
        Dim tempDate As New Date(1950, 1, 1)
        Assert.AreEqual(tempDate, calPd.BeginDate, _
            "RF020 - CalPd 1 BeginDates are not equal")

        tempDate = New Date(1959, 12, 31)
        Assert.AreEqual(tempDate, calPd.EndDate, _
            "RF020 - CalPd 1 EndDates are not equal")

        calPd = rs.CalendarPeriods.Item(1)
        Assert.AreEqual("CAL2", calPd.Description, _
            "RF020 - CalPd 2 descriptions are not equal")
        Assert.AreEqual(2, calPd.Id, "RF020 - CalPd 2 IDs are not equal")

        tempDate = New Date(1960, 1, 1)
        Assert.AreEqual(tempDate, calPd.BeginDate, _
            "RF020 - CalPd 2 BeginDates are not equal")

        tempDate = New Date(1969, 12, 31)
        Assert.AreEqual(tempDate, calPd.EndDate, _
            "RF020 - CalPd 2 EndDates are not equal")

        calPd = rs.CalendarPeriods.Item(2)
        ' The last description keeps the {StudyEndDate} placeholder as literal text, while its
        ' EndDate is already a concrete date.
        Assert.AreEqual("1970 - {StudyEndDate}", calPd.Description, _
            "RF020 - CalPd 3 descriptions are not equal")
        Assert.AreEqual(3, calPd.Id, "RF020 - CalPd 3 IDs are not equal")

        tempDate = New Date(1970, 1, 1)
        Assert.AreEqual(tempDate, calPd.BeginDate, _
            "RF020 - CalPd 3 BeginDates are not equal")

        tempDate = New Date(1974, 12, 31)
        Assert.AreEqual(tempDate, calPd.EndDate, _
            "RF020 - CalPd 3 EndDates are not equal")

        'Verify the rate values
        Dim conn As SqlConnection = Nothing
        Dim cmd As SqlCommand = Nothing
        Dim rdr As SqlDataReader = Nothing
        Dim key As String
        Dim rate As Double

        Try
            ' Rates are read straight from the Rate table in the database named by the rate set,
            ' not through RateSet, so this checks the rows the import actually wrote.
            conn = OpenRateSetConnection(rs.DatabaseName)
            cmd = conn.CreateCommand()
            cmd.CommandText = "select GenCatID, RaceCatID, AgeCatID, CalPdID, " & _
                "MinorCauseID, Rate from Rate"
            cmd.CommandType = CommandType.Text
            rdr = cmd.ExecuteReader()

            While rdr.Read()
                ' Each row is keyed by its gender, race, age, calendar-period and minor-cause IDs,
                ' joined with commas in the query's column order. GetInt32 and GetDouble need
                ' those columns to hold SQL int and float values, or the reader throws.
                key = String.Format("{0},{1},{2},{3},{4}", rdr.GetInt32(0), _
                    rdr.GetInt32(1), rdr.GetInt32(2), rdr.GetInt32(3), rdr.GetInt32(4))
                rate = rdr.GetDouble(5)

                ' Expected rates are per-million figures scaled down, e.g. 713.012 / 1000000 =
                ' 0.000713012. Every listed key has minor cause 2, and calendar periods 2 and 3
                ' share a value. Both races carry the same values for each gender and age pair.
                ' Gender 2 is listed only for age 1.
                Select Case key
                    Case "1,1,1,1,2"
                        Assert.AreEqual(713.012 / 1000000, rate)
                    Case "1,1,1,2,2", "1,1,1,3,2"
                        Assert.AreEqual(513.852 / 1000000, rate)
                    Case "1,1,2,1,2"
                        Assert.AreEqual(105.955 / 1000000, rate)
                    Case "1,1,2,2,2", "1,1,2,3,2"
                        Assert.AreEqual(31.813 / 1000000, rate)
                    Case "1,2,1,1,2"
                        Assert.AreEqual(713.012 / 1000000, rate)
                    Case "1,2,1,2,2", "1,2,1,3,2"
                        Assert.AreEqual(513.852 / 1000000, rate)
                    Case "1,2,2,1,2"
                        Assert.AreEqual(105.955 / 1000000, rate)
                    Case "1,2,2,2,2", "1,2,2,3,2"
                        Assert.AreEqual(31.813 / 1000000, rate)
                    Case "2,1,1,1,2"
                        Assert.AreEqual(577.483 / 1000000, rate)
                    Case "2,1,1,2,2", "2,1,1,3,2"
                        Assert.AreEqual(384.989 / 1000000, rate)
                    Case "2,2,1,1,2"
                        Assert.AreEqual(577.483 / 1000000, rate)
                    Case "2,2,1,2,2", "2,2,1,3,2"
                        Assert.AreEqual(384.989 / 1000000, rate)
                    ' Any combination not listed must store zero. For example, row 2,1,2,1,2
                    ' (gender 2, age 2) lands here. The key is passed as the message, so a failure
                    ' names the row.
                    Case Else
                        Assert.AreEqual(0, rate, key)
                End Select
            End While
        Finally
            ' The Nothing checks cover a failure before the reader or the connection was assigned.
            ' The reader is closed before its connection.
            If rdr IsNot Nothing Then
                rdr.Close()
            End If

            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try

    End Sub

#End Region

End Class
End Namespace
