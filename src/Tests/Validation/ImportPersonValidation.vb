Imports System.IO
Imports NUnit.Framework

Namespace Tests.Validation

    ''' <summary>
    ''' Every test loads its named option set, applies any overrides, saves them, imports the test
    ''' data, then writes the import exceptions to an Actual file and compares it under an id.
    ''' </summary>
    <TestFixture()> _
    Public Class ImportPersonValidation
        Inherits BaseTestFixture

        ''' <summary>
        ''' Import exceptions for bad dates &amp; missing fields - from file
        ''' </summary>
        <Test()> Public Sub PF10t()

            'Force Dates to generate errors -- not in pure CSV
            LoadDefaultOptions("PF10t")
            ' Update must come after every option change and before LoadTestData; an override made
            ' after the load cannot affect an import that has already run.
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PF10tActualIE.xml")
            ' FileMode.Create truncates an existing file, so each run starts from an empty Actual
            ' file.
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            ' Close flushes buffered output; the file must be complete before CompareDiffAndScore
            ' is given its name.
            writer.Close()

            ' The first argument is the Actual file just written; the second is the test id, here
            ' the same one given to LoadDefaultOptions.
            CompareDiffAndScore(filename, "PF10t", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' Invalid JJJJMM dates in Dlo, Dob, and Dod
        ''' </summary>
        <Test()> Public Sub PP20r()

            'Force Dates to generate errors -- not in pure CSV
            LoadDefaultOptions("PP20r")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PP20rActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PP20r", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' Better start and exit risk dates (not from Person Trak file)
        ''' </summary>
        ''' <remarks>verify bet dates for DLO, METDIAG.txt</remarks>
        <Test()> Public Sub PR10r()

            'DLO not in import file but date missing
            LoadDefaultOptions("PR10r")
            ' Both risk-begin options are cleared and EndRiskAtDlo is set, so this run exercises
            ' the missing-DLO case named above.
            mStudy.ImportOptions.BeginRiskFromPersonFile = False
            mStudy.ImportOptions.IncludeRiskBegin = False
            mStudy.ImportOptions.EndRiskAtDlo = True
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PR10rActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PR10r", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' Better start and exit risk dates (from Person Traking file)
        ''' </summary>
        <Test()> Public Sub PR12w()

            'DLO and BRD in import file.
            LoadDefaultOptions("PR12w")
            'using default params.
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PR12wActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PR12w", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' If DLO missing expect exit risk date
        ''' </summary>
        <Test()> Public Sub PR20r()

            'DLO not in import file but date present as "missed".
            LoadDefaultOptions("PR20r")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PR20rActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PR20r", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' Better start and exit risk dates (from Person Traking file)
        '''  - verify bet start dates for DO, WDR, EODADJ, ENDCOH, ENDFU, CENSDT
        ''' </summary>
        <Test()> Public Sub PR30w()

            'DO, ENDCOH, and ENDFU not in import file, but dates present.
            LoadDefaultOptions("PR30w")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PR30wActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PR30w", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' import of person w/o DO.
        ''' </summary>
        <Test()> Public Sub PR40w()

            'DLO not in import file but date present as "missed".
            LoadDefaultOptions("PR40w")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PR40wActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PR40w", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' import of person w/ DO, but no ENDCOH or ENDFU.
        ''' </summary>
        <Test()> Public Sub PC10r()

            'DLO not in import file but date present as "missed".
            LoadDefaultOptions("PC10r")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC10rActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC10r", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        '''Test input with DOB&lt;1920
        ''' </summary>
        <Test()> Public Sub PC30r()

            'DLO not in import file but date present as "missed".
            LoadDefaultOptions("PC30r")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC30rActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC30r", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        '''Test input with 1000&lt;DOB&gt;2000
        ''' </summary>
        <Test()> Public Sub PC35r()

            'DLO not in import file but date present as "missed".
            LoadDefaultOptions("PC35r")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC35rActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC35r", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' use of bogus Sex and race codes in import file. Expect no demogs.
        ''' </summary>
        <Test()> Public Sub PC40x()

            'Test w/ genders and race off
            LoadDefaultOptions("PC40x")
            ' Only entry 0 of each selection array is cleared; the other entries keep their loaded
            ' values.
            mStudy.ImportOptions.GenderSelects(0) = False
            mStudy.ImportOptions.RaceSelects(0) = False
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC40xActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC40x", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' tests gender and race code translation.
        ''' </summary>
        <Test()> Public Sub PC50d()

            LoadDefaultOptions("PC50d")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC50dActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC50d", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' test custom rate set deconding from import file.
        ''' </summary>
        <Test()> Public Sub PC60x()

            LoadDefaultOptions("PC60x")
            ' This replaces the rate set from the loaded defaults; it has to be set before Update
            ' to be saved.
            mStudy.ImportOptions.RateSet = "LTAS_Us92up"
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC60xActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC60x", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' Test stratification - unknown/missing/undefined stratum
        ''' values for numeric columns.
        ''' </summary>
        <Test()> Public Sub PC70d()

            LoadDefaultOptions("PC70d")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC70dActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC70d", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' Unanticipated DOD - not known to be dead at ENDFU (or LASTCON)
        ''' </summary>
        <Test()> Public Sub PC80r()

            LoadDefaultOptions("PC80r")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC80rActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC80r", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' Unknown Vital status at ENDFU(or LASTCONTACT) - wrong DLO
        ''' </summary>
        <Test()> Public Sub PC90r()

            ' all alive at end fu
            LoadDefaultOptions("PC90r")
            ' First pass with EndRiskAtDlo off; the second pass turns it on, so the same data
            ' yields two exception sets.
            mStudy.ImportOptions.EndRiskAtDlo = False
            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC90rActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))

            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC90r", "IE", "Import Exceptions")

            ' dlos in all. expect no exception for known alive
            LoadDefaultOptions("PC90r")
            ' Second pass: the options are loaded again, EndRiskAtDlo is switched on, and the set
            ' is saved before the data is imported again.
            mStudy.ImportOptions.EndRiskAtDlo = True
            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            ' A separate file and the id PC90rDLO keep this pass's result apart from the first.
            filename = GetTestPath("Actual\PC90rDLOActualIE.xml")
            ' The first writer was closed above, so reassigning the variable leaves no stream
            ' open.
            writer = New StreamWriter( _
                New FileStream(filename, FileMode.Create))

            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            ' The result is compared under PC90rDLO even though the options were loaded as PC90r;
            ' the id names the result, not the option set.
            CompareDiffAndScore(filename, "PC90rDLO", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' no PY for an unknown vital status given ENDFU
        '''  - wrong DLO
        ''' </summary>
        <Test()> Public Sub PC120d()

            ' all alive to end fu. rerun with one person's ENDFU in the past.
            LoadDefaultOptions("PC120d")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC120dActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC120d", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' DO is reported as having occurred before "date at risk from"
        ''' </summary>
        <Test()> Public Sub PC140r()

            ' all alive at end fu.
            LoadDefaultOptions("PC140r")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC140rActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC140r", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' Vital status and DLO disagree
        ''' </summary>
        <Test()> Public Sub PC150x()

            ' all alive at end fu. VS reported as missing
            LoadDefaultOptions("PC150x")
            mStudy.ImportOptions.Update(mStudyConnection)
            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC150xActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC150x", "IE", "Import Exceptions")

        End Sub

        ''' <summary>
        ''' Add a duplicate tag
        ''' </summary>
        <Test()> Public Sub PC170r()

            ' all alive at end fu.
            LoadDefaultOptions("PC170r")

            ' add column col with tag duplicating ID
            ' formatted date.

            Dim areaImportColumn As Ltas.Import.ImportColumn
            areaImportColumn = New Ltas.Import.ImportColumn( _
                                                "test", _
                                                 "test", 71, 10)

            areaImportColumn.Stratify = True
            ' Number is one past the current count and must be set before Add. For example, with
            ' 12 columns the new one gets 13; after Add the count would already include it.
            areaImportColumn.Number = mStudy.ImportOptions.PersonColumns.Count + 1
            mStudy.ImportOptions.PersonColumns.Add(areaImportColumn)

            ' The column list changed after loading, so the options are saved again before
            ' LoadTestData.
            mStudy.ImportOptions.Update(mStudyConnection)

            LoadTestData()

            Dim filename As String = GetTestPath("Actual\PC170rActualIE.xml")
            Dim writer As TextWriter = New StreamWriter( _
                New FileStream(filename, FileMode.Create))
            Objects.ImportExceptionList.ExportXml(mStudyConnection, writer)
            writer.Close()

            CompareDiffAndScore(filename, "PC170r", "IE", "Import Exceptions")

        End Sub

    End Class

End Namespace
