Imports NUnit.Framework
Imports Ltas.Objects
Imports Ltas.Database
Imports System.Data.SqlClient
Imports System.IO

Namespace Tests.Jobs

    ''' <summary>
    ''' The Manage Rates jobs through the calls their menu handlers make. Other fixtures import the
    ''' same test map and set, so these tests replace them and leave them in place.
    ''' </summary>
    <TestFixture()> Public Class RatesJobs

        Private mSystemConnection As SqlConnection

        ''' <summary>
        ''' Imports the test map and set (replacing them if there) as the viewer reads them.
        ''' </summary>
        <TestFixtureSetUp()> Public Sub Setup()
            mSystemConnection = DatabaseEngine.OpenSystemConnection()
            Dim engine As New RatesEngine()
            Assert.AreEqual("", Messages(Sub()
                                             engine.ImportCauseMap(DataPath("TestCauseMap.xml"), mSystemConnection, True)
                                             engine.ImportRateSet(DataPath("TestRateSet.xml"), mSystemConnection, True)
                                         End Sub))
        End Sub

        <TestFixtureTearDown()> Public Sub Teardown()
            mSystemConnection.Close()
        End Sub

        Private Shared Function DataPath(ByVal name As String) As String
            Return JobFixture.DataPath("Rates\" & name)
        End Function

        Private Shared Function Scalar(ByVal conn As SqlConnection, ByVal sql As String, ByVal id As Integer) As Object
            Dim cmd As New SqlCommand(sql, conn)
            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = id
            Dim reader As SqlDataReader = cmd.ExecuteReader()
            reader.Read()
            Scalar = reader.GetValue(0)
            reader.Close()
        End Function

        ''' <summary>
        ''' Runs a job step, closing each message box it shows (under Xvfb one would wait for ever;
        ''' closing answers Cancel), and returns their texts, each ended by "|".
        ''' </summary>
        Friend Shared Function Messages(ByVal jobStep As Action) As String
            Dim texts As String = ""
            Dim timer As New Timer()
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms
                                           If box.GetType().Name = "MessageBoxForm" Then
                                               texts &= box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box) & "|"
                                               box.Close()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Interval = 50
            timer.Start()
            Try
                jobStep()
            Finally
                timer.Dispose()
            End Try
            Return texts
        End Function

        ''' <summary>
        ''' A second import replaces the map under the same id, rows not doubled.
        ''' </summary>
        <Test()> Public Sub ImportCauseMap()
            Assert.AreEqual("", Messages(Sub() Call New RatesEngine().ImportCauseMap(DataPath("TestCauseMap.xml"), mSystemConnection, True)))
            Dim map As New CauseMapSet()
            map.Load(mSystemConnection, "TestMap")
            Assert.IsTrue(map.IsIcd)
            Assert.AreEqual(5, map.Residual)
            Assert.AreEqual(4, Scalar(mSystemConnection, "SELECT COUNT(*) FROM CauseMajor WHERE CauseMapSetID = @Id", map.Id))
            Assert.AreEqual(5, Scalar(mSystemConnection, "SELECT COUNT(*) FROM Cause WHERE CauseMapSetID = @Id", map.Id))
            Assert.AreEqual(51, Scalar(mSystemConnection, "SELECT COUNT(*) FROM CauseMap WHERE CauseMapSetID = @Id", map.Id))
            Assert.AreEqual(3, Scalar(mSystemConnection, "SELECT MinorCauseID FROM CauseMap WHERE IcdRevisionID = 9 AND Code = '4140' AND CauseMapSetID = @Id", map.Id))
        End Sub

        ''' <summary>
        ''' A second silent import replaces the set; the overflow period copies the last period's
        ''' rates. Not silent (as the menu runs it), a second import asks first; Cancel keeps it.
        ''' </summary>
        <Test()> Public Sub ImportRateSet()
            Dim engine As New RatesEngine()
            Assert.AreEqual("", Messages(Sub() engine.ImportRateSet(DataPath("TestRateSet.xml"), mSystemConnection, True)))
            Assert.AreEqual("Rate set already exists named Test. Would you like to replace it?|", _
                Messages(Sub() engine.ImportRateSet(DataPath("TestRateSet.xml"), mSystemConnection, False)))
            Dim rates As New RateSet()
            rates.Load(mSystemConnection, "LTAS_Test")
            Assert.AreEqual("Test rates (made up), per person-year", rates.Description)
            rates.LoadCategories()
            Assert.AreEqual(New Integer() {2, 2, 5, 3}, New Integer() {rates.Genders.Count, rates.Races.Count, rates.Ages.Count, rates.CalendarPeriods.Count})
            Dim overflow As CalendarPeriod = CType(rates.CalendarPeriods(2), CalendarPeriod)
            Assert.AreEqual("1995 - {StudyEndDate}", overflow.Description)
            Assert.AreEqual(New Date(1995, 1, 1), overflow.BeginDate)
            Dim conn As SqlConnection = DatabaseEngine.OpenRateSetConnection("LTAS_Test")
            Try
                Assert.AreEqual(300, Scalar(conn, "SELECT COUNT(*) FROM Rate WHERE MinorCauseID > @Id", 0))
                Assert.AreEqual(0.00216, Scalar(conn, "SELECT Rate FROM Rate WHERE GenCatID = 1 AND RaceCatID = 2 AND AgeCatID = 5 AND MinorCauseID = 4 AND CalPdID = @Id", 3))
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The file naming an undefined cause map is refused: its broken rule is shown and no set is
        ''' stored. Naming the test map but holding a rate that is no number, it fails on that line,
        ''' and neither its database nor its record stays.
        ''' </summary>
        <Test()> Public Sub ImportRateSetBrokenFile()
            Assert.AreEqual("Cause map set NoSuchMap has not yet been defined.|", _
                Messages(Sub() Call New RatesEngine().ImportRateSet(DataPath("TestRateSetBroken.xml"), mSystemConnection, False)))
            Dim badRate As String = Path.GetTempFileName()
            File.WriteAllText(badRate, File.ReadAllText(DataPath("TestRateSetBroken.xml")).Replace("NoSuchMap", "TestMap").Replace("1,1,1,1,3,0.0002", "1,1,1,1,3,x"))
            Assert.Throws(Of FormatException)(Sub() Call New RatesEngine().ImportRateSet(badRate, mSystemConnection, False))
            File.Delete(badRate)
            Dim rates As New RateSetCollection()
            rates.Load(mSystemConnection)
            Assert.IsFalse(rates.ContainsKey("ltas_testbroken"))
        End Sub

        ''' <summary>
        ''' The viewer lists the set and shows the rates its filters pick.
        ''' </summary>
        <Test()> Public Sub ViewRates()
            Dim form As New ViewRatesForm(mSystemConnection)
            Try
                For Each item As RateSet In form.ctlRateFile.Items
                    If item.DatabaseName = "LTAS_Test" Then form.ctlRateFile.SelectedItem = item
                Next
                form.ctlGender.SelectedIndex = 1
                form.ctlRace.SelectedIndex = 1
                form.ctlAge.SelectedIndex = 5
                form.ctlCalPd.SelectedIndex = 2
                Assert.AreEqual(5, CType(form.ctlRates.DataSource, DataTable).Rows.Count)
                form.ctlMinor.SelectedIndex = 3
                Dim shown As DataTable = CType(form.ctlRates.DataSource, DataTable)
                Assert.AreEqual(1, shown.Rows.Count)
                Assert.AreEqual(0.0063, shown.Rows(0)("Rate"))
            Finally
                form.Dispose()
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' The PC-LTAS tools (Ctrl+Shift+F11) on the stratified test cohort. The PC files are written
    ''' here from the hand-computed strata: a header, then per record a phase byte, gender, race,
    ''' age, period, exposure and TSFE categories (Int16) and either the person-days (Int32) or the
    ''' person id (9 chars), name (20 chars) and an Int16.
    ''' </summary>
    <TestFixture()> Public Class RatesPCJobs
        Inherits JobFixture

        Private Const Deaths As String = "1152,000000001,ADAMS JOHN;1253,000000003,CLARK ROBERT;2242,000000005,EVANS SUSAN;" & _
            "1153,000000006,FOSTER JAMES;1153,000000007,GREEN PAUL;1152,000000009,JONES DAVID"
        Private Const PersonDays As String = "1112,1826;1121,365;1123,1826;1131,2191;1132,365;1141,4017;1142,2191;" & _
            "1143,365;1151,731;1152,2845;1153,1733;1231,1826;1242,1826;1253,440;2111,2556;2121,1096;2122,2556;" & _
            "2132,1096;2133,2557;2143,1095;2211,1461;2221,1095;2222,1461;2231,731;2232,1461;2233,1461;2242,638;2243,365"
        Private mProject As String = Path.Combine(Path.GetTempPath(), "RatesPCJobs.ltp")

        <TestFixtureSetUp()> Public Sub StratifyStudy()
            Assert.IsTrue(Stratify())
        End Sub

        Private Sub WritePC(ByVal suffix As String, ByVal header As Integer, ByVal records As String)
            Dim writer As New BinaryWriter(File.Create(mProject.Replace(".ltp", suffix)))
            writer.Write(New Byte(header - 1) {})
            For Each record As String In records.Split(";"c)
                Dim fields() As String = record.Split(","c)
                writer.Write(CByte(0))
                For Each category As Char In fields(0) & "00"
                    writer.Write(CShort(Val(category)))
                Next
                If fields.Length = 2 Then
                    writer.Write(CInt(fields(1)))
                Else
                    writer.Write(fields(1).ToCharArray())
                    writer.Write(fields(2).PadRight(20).ToCharArray())
                    writer.Write(CShort(0))
                End If
            Next
            writer.Close()
        End Sub

        ''' <summary>
        ''' Compares one table as OK does for each checked one; returns the texts of its messages.
        ''' </summary>
        Private Function Compare(ByVal table As String) As String
            Dim form As New ComparePCForm(mStudyConnection)
            form.txtDatabaseDir.Text = mProject
            Compare = RatesJobs.Messages(Sub() form.CompareTable(table))
            form.Dispose()
        End Function

        <Test()> Public Sub ComparePC()
            WritePC("ob.dat", 132, Deaths)
            WritePC("py.dat", 136, PersonDays)
            Assert.AreEqual("", Compare("Observed Deaths"))
            Assert.AreEqual("", Compare("Person Years"))
        End Sub

        ''' <summary>
        ''' Person-days off by less than 0.5% pass and are counted; more is a mismatch.
        ''' </summary>
        <Test()> Public Sub ComparePCTolerance()
            WritePC("py.dat", 136, PersonDays.Replace("1112,1826", "1112,1825"))
            Assert.AreEqual("1 differences found within tolerance levels.|", Compare("Person Years"))
            WritePC("py.dat", 136, PersonDays.Replace("1121,365", "1121,363"))
            Assert.AreEqual("Data mismatch on Person Years 1 at field Denom|", Compare("Person Years"))
        End Sub

        ''' <summary>
        ''' Export writes each checked table beside the project file as CSV, as OK does.
        ''' </summary>
        <Test()> Public Sub ExportPC()
            WritePC("ob.dat", 132, Deaths)
            WritePC("py.dat", 136, PersonDays)
            Dim form As New ExportPCForm(mStudyConnection)
            form.txtDatabaseDir.Text = mProject
            For Each table As String In New String() {"ob", "py"}
                Dim reader As New BinaryReader(New FileStream(form.txtDatabaseDir.Text.Replace(".ltp", table & ".dat"), FileMode.Open))
                Dim writer As New StreamWriter(form.txtDatabaseDir.Text.Replace(".ltp", table & ".csv"))
                If table = "ob" Then ExportPCForm.ConvertObservedDeaths(reader, writer) Else ExportPCForm.ConvertPersonYears(reader, writer)
                reader.Close()
                writer.Close()
            Next
            form.Dispose()
            Dim lines() As String = File.ReadAllLines(mProject.Replace(".ltp", "ob.csv"))
            Assert.AreEqual(New String() {"1,1,5,2,0,0,000000001,ADAMS JOHN,0", "1,1,5,2,0,0,000000009,JONES DAVID,0"}, New String() {lines(0), lines(5)})
            lines = File.ReadAllLines(mProject.Replace(".ltp", "py.csv"))
            Assert.AreEqual(New String() {"1,1,1,2,0,0,1826", "2,2,4,3,0,0,365"}, New String() {lines(0), lines(27)})
        End Sub

    End Class

End Namespace
