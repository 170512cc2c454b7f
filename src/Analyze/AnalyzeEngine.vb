' Turns a cohort study's summary tables into report grids: observed versus expected counts with
' ratios, confidence limits and significance marks; standardized rate ratios with an optional
' trend row; and person-years. Each public method sizes a grid from the horizontal and vertical
' label lists plus one total row and column. It then reads a GROUP BY ... WITH CUBE query built by
' AnalyzeReader, which also records in shared fields which result column feeds each axis, the page
' header and the disease header. Consecutive rows with the same page header fill one grid, which
' is written to the output table and cleared before the next group.
Imports Ltas.Objects
Imports System.Text

Namespace Analyze
    ''' <summary>
    ''' Holds one analysis configuration. The collections passed in are stored by reference, so when
    ''' SrrDataSet adds a placeholder cause because none is selected, the caller's collection
    ''' changes too, and later calls on this instance see it.
    ''' </summary>
    Public Class AnalyzeEngine
        ''' <summary>
        ''' Supplies the connection for the first reader of each query and the connection string
        ''' from which ObservedExpectedDataSet opens its second connection; this class never closes
        ''' it.
        ''' </summary>
        Private mStudyConnection As SqlClient.SqlConnection
        Private mStudy As Study
        Private mGenders As GenderCollection
        Private mRaces As RaceCollection
        Private mAges As AgeCollection
        Private mCalPds As CalendarPeriodCollection
        Private mCauses As CauseCollection
        Private mAllCauses As CauseCollection
        ''' <summary>
        ''' Keyed by stratifier name. AnalyzeReader walks this list by index and takes the category
        ''' collection at the same index from mFixedCategories, so both lists must hold the same
        ''' names.
        ''' </summary>
        Private mFixedStratifiers As SortedList
        Private mFixedCategories As SortedList
        ''' <summary>
        ''' Keyed by stratifier name and paired by index with mTemporalCategories, the same way as
        ''' the fixed lists.
        ''' </summary>
        Private mTemporalStratifiers As SortedList
        Private mTemporalCategories As SortedList
        ''' <summary>
        ''' Stratifier names shown across rows and columns of the grid. An empty name means no axis,
        ''' and "Cause" makes several methods roll minor causes up into their selected parents.
        ''' </summary>
        Private mVerticalStratifier As String
        Private mHorizontalStratifier As String
        ''' <summary>
        ''' Row index 0 to 2 into mCILowerBound, mCIUpperBound, mCIZeroBound and mCIPercentile, so
        ''' it picks one confidence level for every limit computed.
        ''' </summary>
        Private mConfidenceInterval As Integer
        ''' <summary>
        ''' Names of stratifiers whose CUBE subtotal ("all combined") rows are kept. A group in
        ''' which any other page column is a subtotal is read but not written.
        ''' </summary>
        Private mAllCombined As Hashtable
        ''' <summary>
        ''' Set by SrrDataSet before rows are read; CopySRRToTable uses it to find the reference
        ''' column in each grid row.
        ''' </summary>
        Private mReferenceGroup As ICategory

        ''' <summary>
        ''' Result-column ordinals of selected stratifiers that are neither axis; their values make
        ''' up the page header. Rebuilt on every AnalyzeReader call.
        ''' </summary>
        Private mPageOrdinals As ArrayList
        ''' <summary>
        ''' Ordinal of the cause column when cause is selected but is not an axis; otherwise -1, and
        ''' disease headers are then empty.
        ''' </summary>
        Private mDiseaseOrdinal As Integer
        ''' <summary>
        ''' Set by AnalyzeReader to the result column that carries the vertical axis.
        ''' </summary>
        Private mVerticalOrdinal As Integer
        ''' <summary>
        ''' Reset to -1 on every AnalyzeReader call, so with no horizontal stratifier GetGridIndex
        ''' puts every row in column 0.
        ''' </summary>
        Private mHorizontalOrdinal As Integer
        ''' <summary>
        ''' Second output of CalculateRothmanTrend besides the slope. CopySRRToTable reads it when
        ''' writing the trend row, so the trend must be computed first for the same grid row.
        ''' </summary>
        Private mRothmanStandardError As Double

        ''' <summary>
        ''' True when the horizontal axis is an XL or XD temporal stratifier whose first category
        ''' has the value -1. That column is then kept out of totals and shown without an SRR.
        ''' </summary>
        Private mFirstCatIsLagTime As Boolean
        ''' <summary>
        ''' Three rows, one per mConfidenceInterval value, and ten columns for observed counts 1 to
        ''' 10. CalculateLowerCI divides the ratio by the entry in column observed - 1.
        ''' </summary>
        Private mCILowerBound(,) As Double = _
            {{19.49572575, 5.62807153, 3.66886557, 2.92757531, 2.53787838, _
              2.29619829, 2.13069326, 2.0096348, 1.91684001, 1.84318013}, _
             {39.49789021, 8.25732198, 4.84909517, 3.67017808, 3.07979176, _
              2.7249265, 2.48724129, 2.31626773, 2.18692201, 2.08533669}, _
             {199.49958229, 19.3246869, 8.87932845, 5.95055201, 4.6385277, _
              3.9039325, 3.43585688, 3.1115054, 2.87319412, 2.69039804}}
        ''' <summary>
        ''' Same layout as mCILowerBound; CalculateUpperCI divides the ratio by these entries for
        ''' observed counts 1 to 10.
        ''' </summary>
        Private mCIUpperBound(,) As Double = _
            {{0.2107986, 0.31767242, 0.38691422, 0.43699041, 0.47560006, _
              0.50665424, 0.53239576, 0.55422197, 0.57305801, 0.5895455}, _
             {0.17948026, 0.27682858, 0.34218165, 0.39056441, 0.42851026, _
              0.45943657, 0.48534685, 0.50751151, 0.52678394, 0.54376326}, _
             {0.13458716, 0.21566151, 0.27328683, 0.3176093, 0.3533629, _
              0.38314972, 0.40855411, 0.43061163, 0.45003548, 0.46733716}}
        ''' <summary>
        ''' Two rows of eleven columns, indexed by observed counts 0 to 10. CalculateSignificance
        ''' marks "*" when the expected count falls outside the row 0 pair of bounds and "**" when
        ''' it falls outside the row 1 pair.
        ''' </summary>
        Private mCSLowerBound(,) As Double = _
            {{0, 0.02531781, 0.24220928, 0.61867212, 1.08986537, _
              1.62348639, 2.20189425, 2.81436305, 3.45383218, 4.1153731, _
              4.7953887}, _
             {0, 0.00501254, 0.10349455, 0.33786339, 0.67220654, _
              1.07792824, 1.53691182, 2.03733748, 2.57110272, 3.13240234, _
              3.71692213}}
        ''' <summary>
        ''' Upper partner of mCSLowerBound, with the same indexing.
        ''' </summary>
        Private mCSUpperBound(,) As Double = _
            {{3.6887945, 5.57164339, 7.22468767, 8.76727307, 10.24158868, _
              11.66833208, 13.059474, 14.4226754, 15.7631892, 17.0848035, _
              18.390356}, _
             {5.29831737, 7.4301295, 9.27379209, 10.9774775, 12.59408979, _
              14.14975941, 15.6596748, 17.1335933, 18.5782257, 19.9984232, _
              21.3978275}}
        ''' <summary>
        ''' Used when nothing was observed: CalculateUpperCI divides the entry for the chosen level
        ''' by the expected count.
        ''' </summary>
        Private mCIZeroBound() As Double = {2.995732, 3.688879, 5.2983174}
        ''' <summary>
        ''' Z multiplier per confidence level for the large-count limits, the reference-group error
        ''' and the SRR limits. Its second and third entries equal the thresholds written into
        ''' CalculateSignificance.
        ''' </summary>
        Private mCIPercentile() As Double = {1.645, 1.96, 2.576}

        ''' <summary>
        ''' Only stores the arguments; no query runs until one of the public methods is called.
        ''' </summary>
        Public Sub New(ByVal studyConnection As SqlClient.SqlConnection, ByVal study As Study, ByVal genders As GenderCollection, ByVal races As RaceCollection, ByVal ages As AgeCollection, ByVal calendarPeriods As CalendarPeriodCollection, ByVal causes As CauseCollection, ByVal allCauses As CauseCollection, ByVal fixedStratifiers As SortedList, ByVal fixedCategories As SortedList, ByVal temporalStratifiers As SortedList, ByVal temporalCategories As SortedList, ByVal verticalStratifier As String, ByVal horizontalStratifier As String, ByVal confidenceInterval As Integer, ByVal allCombined As Hashtable)
            mStudyConnection = studyConnection
            mStudy = study
            mGenders = genders
            mRaces = races
            mAges = ages
            mCalPds = calendarPeriods
            mCauses = causes
            mAllCauses = allCauses
            mFixedStratifiers = fixedStratifiers
            mFixedCategories = fixedCategories
            mTemporalStratifiers = temporalStratifiers
            mTemporalCategories = temporalCategories
            mVerticalStratifier = verticalStratifier
            mHorizontalStratifier = horizontalStratifier
            mConfidenceInterval = confidenceInterval
            mAllCombined = allCombined
        End Sub

        ''' <summary>
        ''' Builds one table of observed count, expected count, ratio, limits and significance per
        ''' page group, reading a numerator query and an expected query in step. When cause is
        ''' selected but is not an axis, each minor-cause grid is also added into grids for its
        ''' selected major-cause ancestors, which are written after the last minor cause.
        ''' </summary>
        Public Function ObservedExpectedDataSet() As DataSet
            Dim hLabels As SortedList = GetCategoryLabels(mHorizontalStratifier)
            Dim vLabels As SortedList = GetCategoryLabels(mVerticalStratifier)
            ' VB array bounds are upper indexes, so this is (vLabels.Count + 1) by (hLabels.Count
            ' + 1) cells. Index Count on either side is the Total row or column.
            Dim grid(vLabels.Count, hLabels.Count) As ObservedExpectedCell
            Dim c As ICategory
            Dim oeCauses As New Hashtable
            For v As Integer = 0 To vLabels.Count
                For h As Integer = 0 To hLabels.Count
                    If h = hLabels.Count Then
                        grid(v, h).HorizontalCategory = "Total"
                    Else
                        c = hLabels.GetByIndex(h)
                        grid(v, h).HorizontalCategory = c.Description
                        grid(v, h).HorizontalCatId = c.Id
                    End If
                    If v = vLabels.Count Then
                        grid(v, h).VerticalCategory = "Total"
                    Else
                        c = vLabels.GetByIndex(v)
                        ' With only a vertical Cause axis, each label is indented by two
                        ' non-breaking spaces per Level (Level 2 gives four). VerticalCatId holds
                        ' a whole Major, and HorizontalCatId carries the Minor number instead of a
                        ' horizontal category.
                        If hLabels.Count = 0 And mVerticalStratifier = "Cause" Then
                            Dim cause As Cause = c
                            grid(v, h).VerticalCategory = New String(Chr(160), cause.Level * 2) & cause.Description
                            ' A Major of -1 or with a fraction, such as 3.5, gives 0; a Major of 3
                            ' gives 3.
                            If cause.Major = -1 Or (cause.Major - Convert.ToInt32(cause.Major)) <> 0 Then
                                grid(v, h).VerticalCatId = 0
                            Else
                                grid(v, h).VerticalCatId = Convert.ToInt32(cause.Major)
                            End If
                            If cause.Minor = -1 Then
                                grid(v, h).HorizontalCatId = 0
                            Else
                                grid(v, h).HorizontalCatId = cause.Minor
                            End If
                        Else
                            grid(v, h).VerticalCategory = c.Description
                            grid(v, h).VerticalCatId = c.Id
                        End If
                    End If
                Next
            Next

            ' One copy of the labelled grid per selected cause with a positive Major, keyed by
            ' cause Id. Minor-cause grids are summed into these when the cause is neither axis.
            If mCauses.Count > 0 And mHorizontalStratifier <> "Cause" And mVerticalStratifier <> "Cause" Then
                For Each cause As Cause In mCauses.Values
                    If cause.Major > 0 Then oeCauses.Add(cause.Id, grid.Clone)
                Next
            End If

            Dim ds As DataSet = New Data.ObservedExpectedGridDataSet
            ' The numerator and expected readers stay open together, so the expected query runs on
            ' its own connection opened from the same connection string.
            Dim conn As New SqlClient.SqlConnection(mStudyConnection.ConnectionString)
            Dim nReader As SqlClient.SqlDataReader = Nothing
            Dim expReader As SqlClient.SqlDataReader = Nothing
            Try
                conn.Open()
                nReader = AnalyzeReader(mStudyConnection, "CohortNumerator", "N", False)
                ' With proportion rates, the expected count is rate times N from the numerator
                ' table. Otherwise it is days times rate over 365.25 from the denominator table.
                If mStudy.RateSet.Proportions Then
                    expReader = AnalyzeReader(conn, "CohortNumerator", "Expected", False)
                Else
                    expReader = AnalyzeReader(conn, "CohortDenominator", "Expected", False)
                End If
                Dim table As DataTable = ds.Tables(0)
                Dim lastPageHeader As String = Nothing
                Dim lastDiseaseHeader As String
                Dim lastDiseaseId As Integer
                ' An empty result closes its reader at once; IsClosed is the end-of-data test for
                ' every loop below.
                If Not nReader.Read Then nReader.Close()
                If Not expReader.Read Then expReader.Close()
                Dim moveToTotalColumn As Boolean = False
                ' Each pass handles one page-and-disease group: first its expected rows, then the
                ' numerator rows with the same headers, then roll-up and output. Both queries
                ' share one column layout, so the ordinals from the last AnalyzeReader call fit
                ' both readers.
                Do While Not expReader.IsClosed
                    ' With a Cause axis, the roll-up below adds into parent cells, so the grid is
                    ' zeroed for each group rather than overwritten.
                    If mHorizontalStratifier = "Cause" Or mVerticalStratifier = "Cause" Then
                        For v As Integer = 0 To vLabels.Count
                            For h As Integer = 0 To hLabels.Count
                                grid(v, h).Expected = 0
                                grid(v, h).Observed = 0
                            Next
                        Next
                    End If
                    Dim pageHeader As String = GeneratePageHeader(expReader, hLabels, vLabels)
                    Dim diseaseHeader As String = GenerateDiseaseHeader(expReader, hLabels, vLabels)
                    Dim diseaseId As Integer = GenerateDiseaseId(expReader, hLabels, vLabels)
                    Dim horizIndex As Integer = GetGridIndex(expReader, mHorizontalOrdinal, hLabels)
                    Dim vertIndex As Integer = GetGridIndex(expReader, mVerticalOrdinal, vLabels)
                    Dim copyTotalColumn As Boolean = False
                    Dim copyOECauses As Boolean = False
                    moveToTotalColumn = False
                    Dim parentCause As Cause = Nothing
                    ' A specific minor cause is rolled up into its parents, and the last minor in
                    ' mAllCauses.Minors triggers output of the major grids. A minor whose cause is
                    ' not selected is rolled up but not written. The CUBE total over causes is
                    ' written only when Cause is in mAllCombined.
                    If mDiseaseOrdinal <> -1 Then
                        If Not IsTotalColumn(expReader, mDiseaseOrdinal) Then
                            copyOECauses = True
                            parentCause = mAllCauses.Minors.Item(expReader.GetValue(mDiseaseOrdinal))
                            If mAllCauses.Minors.IndexOfKey(
                                    expReader.GetValue(mDiseaseOrdinal)) = mAllCauses.Minors.Count - 1 Then
                                moveToTotalColumn = True
                            End If
                            If Not mCauses.Contains(parentCause.Id) Then copyTotalColumn = True
                        ElseIf Not mAllCombined.ContainsKey("Cause") Then
                            copyTotalColumn = True
                        End If
                    End If
                    ' A subtotal in any page column not listed in mAllCombined cancels writing,
                    ' roll-up and major-grid output for this group.
                    For Each ordinal As Integer In mPageOrdinals
                        Dim name As String = expReader.GetName(ordinal)
                        If IsTotalColumn(expReader, ordinal) Then
                            If Not mAllCombined.Contains(name) Then
                                copyTotalColumn = True
                                moveToTotalColumn = False
                                copyOECauses = False
                            End If
                        End If
                    Next
                    lastPageHeader = pageHeader
                    lastDiseaseHeader = diseaseHeader
                    lastDiseaseId = diseaseId
                    ' The current row is always one read ahead. When its headers differ, the loop
                    ' ends and that row starts the next group.
                    Do While pageHeader = lastPageHeader And diseaseHeader = lastDiseaseHeader
                        ' With an axis, only detail cells are taken from the query, and
                        ' CopyObservedExpectedToTable recomputes the totals. Without a horizontal
                        ' axis, every row lands in column 0, which is also the Total column, so
                        ' the CUBE total row is kept as read.
                        If mHorizontalStratifier = "" Or (vertIndex < vLabels.Count And horizIndex < hLabels.Count) Then
                            ' GetGridIndex returns -1 for a cause that is not selected; such rows
                            ' feed only the parent roll-up below.
                            If vertIndex > -1 And horizIndex > -1 Then
                                If Not expReader.IsDBNull(0) Then
                                    If mStudy.RateSet.Proportions Then
                                        grid(vertIndex, horizIndex).Expected = expReader.GetDouble(0)
                                    Else
                                        grid(vertIndex, horizIndex).Expected = expReader.GetDouble(0)
                                    End If
                                End If
                                ' Observed is cleared here because the numerator pass sets it only
                                ' for rows it finds.
                                grid(vertIndex, horizIndex).Observed = 0
                            End If
                        End If
                        ' Walks from the row's minor cause up through each ancestor until one with
                        ' no positive ParentId. It adds the value into the column of every
                        ' ancestor that is selected.
                        If mHorizontalStratifier = "Cause" Then
                            If Not expReader.IsDBNull(mHorizontalOrdinal) Then
                                Dim hCause As Cause = mAllCauses.Minors.Item(expReader.GetValue(mHorizontalOrdinal))
                                Do While hCause.ParentId > 0
                                    hCause = mAllCauses(hCause.ParentId)
                                    If mCauses.Contains(hCause.Id) Then
                                        grid(vertIndex, mCauses.IndexOfKey(hCause.Id)).Expected = grid(vertIndex, mCauses.IndexOfKey(hCause.Id)).Expected + expReader.GetDouble(0)
                                    End If
                                Loop
                            End If
                        ElseIf mVerticalStratifier = "Cause" Then
                            If Not expReader.IsDBNull(mVerticalOrdinal) Then
                                Dim vCause As Cause = mAllCauses.Minors.Item(expReader.GetValue(mVerticalOrdinal))
                                Do While vCause.ParentId > 0
                                    vCause = mAllCauses(vCause.ParentId)
                                    If mCauses.Contains(vCause.Id) Then
                                        grid(mCauses.IndexOfKey(vCause.Id), horizIndex).Expected = grid(mCauses.IndexOfKey(vCause.Id), horizIndex).Expected + expReader.GetDouble(0)
                                    End If
                                Loop
                            End If
                        End If
                        ' Reads ahead before the headers are recomputed; the row left current
                        ' opens the next group.
                        If Not expReader.Read Then
                            expReader.Close()
                            Exit Do
                        End If
                        pageHeader = GeneratePageHeader(expReader, hLabels, vLabels)
                        diseaseHeader = GenerateDiseaseHeader(expReader, hLabels, vLabels)
                        diseaseId = GenerateDiseaseId(expReader, hLabels, vLabels)
                        horizIndex = GetGridIndex(expReader, mHorizontalOrdinal, hLabels)
                        vertIndex = GetGridIndex(expReader, mVerticalOrdinal, vLabels)
                    Loop
                    ' Both queries sort the same way, so the numerator rows for this group come
                    ' next; they are consumed while their headers match the group just read.
                    If Not nReader.IsClosed Then
                        pageHeader = GeneratePageHeader(nReader, hLabels, vLabels)
                        diseaseHeader = GenerateDiseaseHeader(nReader, hLabels, vLabels)
                        diseaseId = GenerateDiseaseId(nReader, hLabels, vLabels)
                        horizIndex = GetGridIndex(nReader, mHorizontalOrdinal, hLabels)
                        vertIndex = GetGridIndex(nReader, mVerticalOrdinal, vLabels)
                        Do While pageHeader = lastPageHeader And diseaseHeader = lastDiseaseHeader
                            If mHorizontalStratifier = "" Or (vertIndex < vLabels.Count And horizIndex < hLabels.Count) Then
                                If vertIndex > -1 And horizIndex > -1 Then
                                    ' SUM(d.N) is read as an integer count.
                                    grid(vertIndex, horizIndex).Observed = nReader.GetInt32(0)
                                End If
                            End If
                            Dim hCause As Cause
                            If mHorizontalStratifier = "Cause" Then
                                If Not nReader.IsDBNull(mHorizontalOrdinal) Then
                                    hCause = mAllCauses.Minors.Item(nReader.GetValue(mHorizontalOrdinal))
                                    Do While hCause.ParentId > 0
                                        hCause = mAllCauses(hCause.ParentId)
                                        If mCauses.Contains(hCause.Id) Then
                                            grid(vertIndex, mCauses.IndexOfKey(hCause.Id)).Observed = grid(vertIndex, mCauses.IndexOfKey(hCause.Id)).Observed + nReader.GetInt32(0)
                                        End If
                                    Loop
                                End If
                            ElseIf mVerticalStratifier = "Cause" Then
                                If Not nReader.IsDBNull(mVerticalOrdinal) Then
                                    Dim vCause As Cause = mAllCauses.Minors.Item(nReader.GetValue(mVerticalOrdinal))
                                    Do While vCause.ParentId > 0
                                        vCause = mAllCauses(vCause.ParentId)
                                        If mCauses.Contains(vCause.Id) Then
                                            grid(mCauses.IndexOfKey(vCause.Id), horizIndex).Observed = grid(mCauses.IndexOfKey(vCause.Id), horizIndex).Observed + nReader.GetInt32(0)
                                        End If
                                    Loop
                                End If
                            End If
                            If Not nReader.Read Then
                                nReader.Close()
                                Exit Do
                            End If
                            pageHeader = GeneratePageHeader(nReader, hLabels, vLabels)
                            diseaseHeader = GenerateDiseaseHeader(nReader, hLabels, vLabels)
                            diseaseId = GenerateDiseaseId(nReader, hLabels, vLabels)
                            horizIndex = GetGridIndex(nReader, mHorizontalOrdinal, hLabels)
                            vertIndex = GetGridIndex(nReader, mVerticalOrdinal, vLabels)
                        Loop
                    End If
                    ' Adds this group's grid into the grid of each selected ancestor cause. With a
                    ' horizontal axis, only detail cells are added, since totals are computed when
                    ' writing.
                    If copyOECauses Then
                        Do While parentCause.ParentId > 0
                            parentCause = mAllCauses(parentCause.ParentId)
                            If oeCauses.Contains(parentCause.Id) Then
                                Dim oeGrid(,) As ObservedExpectedCell = oeCauses(parentCause.Id)
                                For v As Integer = 0 To vLabels.Count
                                    For h As Integer = 0 To hLabels.Count
                                        If mHorizontalStratifier = "" Or (v < vLabels.Count And h < hLabels.Count) Then
                                            oeGrid(v, h).Expected = oeGrid(v, h).Expected + grid(v, h).Expected
                                            oeGrid(v, h).Observed = oeGrid(v, h).Observed + grid(v, h).Observed
                                        End If
                                    Next
                                Next
                            End If
                        Loop
                    End If
                    ' Groups that are not written are still cleared, so the next group starts from
                    ' zero.
                    If Not copyTotalColumn Then
                        CopyObservedExpectedToTable(grid, hLabels, vLabels, table, lastPageHeader, lastDiseaseHeader, lastDiseaseId)
                    Else
                        For v As Integer = 0 To vLabels.Count
                            For h As Integer = 0 To hLabels.Count
                                grid(v, h).Observed = 0
                                grid(v, h).Expected = 0
                            Next
                        Next
                    End If
                    ' After the last minor cause, the major grids are written in ascending Id
                    ' order. A whole Major is shown as "MAJOR nn - ", so 3 becomes "MAJOR 03 - ".
                    ' Writing zeroes each grid, so the next page accumulates afresh.
                    If moveToTotalColumn Then
                        Dim sortedOeCauses As New SortedList(oeCauses)
                        For Each index As Integer In sortedOeCauses.Keys
                            Dim oeGrid(,) As ObservedExpectedCell = oeCauses(index)
                            Dim cause As Cause = mCauses(index)
                            If cause.Major > 0 And (Convert.ToInt32(cause.Major) - cause.Major) = 0 Then
                                lastDiseaseHeader = "MAJOR " & Convert.ToInt32(cause.Major).ToString("D2") & " - " & cause.Description
                            Else
                                lastDiseaseHeader = cause.Description
                            End If
                            CopyObservedExpectedToTable(oeGrid, hLabels, vLabels, table, lastPageHeader, lastDiseaseHeader, index)
                        Next
                    End If
                Loop
                ' If the final group was not the last minor cause, the major grids are written
                ' once after the loop; with no major grids nothing is written.
                If Not moveToTotalColumn Then
                    Dim sortedOeCauses As New SortedList(oeCauses)
                    For Each index As Integer In sortedOeCauses.Keys
                        Dim oeGrid(,) As ObservedExpectedCell = oeCauses(index)
                        Dim cause As Cause = mCauses(index)
                        If cause.Major > 0 And (Convert.ToInt32(cause.Major) - cause.Major) = 0 Then
                            lastDiseaseHeader = "MAJOR " & Convert.ToInt32(cause.Major).ToString("D2") & " - " & cause.Description
                        Else
                            lastDiseaseHeader = cause.Description
                        End If
                        CopyObservedExpectedToTable(oeGrid, hLabels, vLabels, table, lastPageHeader, lastDiseaseHeader, index)
                    Next
                End If
            Finally
                ' Closing a reader that is already closed is harmless, so every reader that was
                ' opened is closed.
                If Not nReader Is Nothing Then nReader.Close()
                If Not expReader Is Nothing Then expReader.Close()
                ' Only the connection created here is closed; mStudyConnection stays open for its
                ' owner.
                conn.Close()
            End Try
            Return ds
        End Function


        ''' <summary>
        ''' WITH CUBE puts NULL in each grouped column that a row sums over, so any NULL there is
        ''' read as a subtotal or total row.
        ''' </summary>
        Private Shared Function IsTotalColumn(ByVal reader As SqlClient.SqlDataReader, ByVal ordinal As Integer) As Boolean
            Return reader.IsDBNull(ordinal)
        End Function

        ''' <summary>
        ''' Produces rate ratios for each horizontal category against the reference group, with each
        ''' cell's rate weighted by person-years. One query runs per selected cause and also groups
        ''' by gender, race, age and calendar period, so each such stratum is folded into the
        ''' weighted sums when its grand-total row arrives.
        ''' </summary>
        Public Function SrrDataSet(ByVal referenceGroup As ICategory) As DataSet
            Dim hLabels As SortedList = GetCategoryLabels(mHorizontalStratifier)
            Dim vLabels As SortedList = GetCategoryLabels(mVerticalStratifier)
            ' The bounds leave one spare row and column beyond the Total ones. The loops reach
            ' only index Count, and the trend row uses Count + 1 only as a position number.
            Dim grid(vLabels.Count + 1, hLabels.Count + 1) As SrrCell

            'Validate that the first reference group is not marked as a lag time
            Dim stratifier As TemporalStratifier
            ' The SortedList indexer returns Nothing for a missing name, so a horizontal axis that
            ' is not temporal, or no axis at all, skips the lag check.
            stratifier = mTemporalStratifiers(mHorizontalStratifier)
            mFirstCatIsLagTime = False
            If Not stratifier Is Nothing Then
                If stratifier.StratifierType = "XL" Or stratifier.StratifierType = "XD" Then
                    Dim categories As TemporalCategoryCollection
                    categories = mTemporalCategories(mHorizontalStratifier)
                    Dim firstCat As TemporalCategory = categories.GetByIndex(0)
                    ' A first category value of -1 marks a lag time. That category is kept out of
                    ' totals, the SRR column and the trend fit.
                    If firstCat.Category = -1 Then
                        mFirstCatIsLagTime = True
                    End If
                End If
            End If

            ' Position of the reference group on the axis that carries the categories; IndexOfKey
            ' gives -1 when the Id is not there.
            Dim refIndex As Integer
            If hLabels.Count = 0 Then
                refIndex = vLabels.IndexOfKey(referenceGroup.Id)
            Else
                refIndex = hLabels.IndexOfKey(referenceGroup.Id)
            End If
            ' Only these four temporal types add the trend row, which is fitted against category
            ' midpoints.
            Dim stratifierIsContinuous As Boolean = False
            If mTemporalStratifiers.Contains(mHorizontalStratifier) Then
                stratifier = mTemporalStratifiers(mHorizontalStratifier)
                If stratifier.StratifierType = "XL" Or stratifier.StratifierType = "XD" Or stratifier.StratifierType = "TSFE" Or stratifier.StratifierType = "TSLE" Then stratifierIsContinuous = True
            End If
            mReferenceGroup = referenceGroup
            For v As Integer = 0 To vLabels.Count
                For h As Integer = 0 To hLabels.Count
                    If h = hLabels.Count Then
                        grid(v, h).HorizontalCategory = "Total"
                    Else
                        Dim c As ICategory = hLabels.GetByIndex(h)
                        grid(v, h).HorizontalCategory = c.Description
                        grid(v, h).HorizontalCatId = c.Id
                    End If
                    If v = vLabels.Count Then
                        grid(v, h).VerticalCategory = "Total"
                    Else
                        Dim c As ICategory = vLabels.GetByIndex(v)
                        If hLabels.Count = 0 And mVerticalStratifier = "Cause" Then
                            Dim cause As Cause = c
                            grid(v, h).VerticalCategory = New String(Chr(160), cause.Level * 2) & cause.Description
                        Else
                            grid(v, h).VerticalCategory = c.Description
                        End If
                        grid(v, h).VerticalCatId = c.Id
                    End If
                Next
            Next

            Dim ds As DataSet = New Data.SrrGridDataSet
            Dim table As DataTable = ds.Tables(0)
            Dim lastPageHeader As String = Nothing
            Dim lastDiseaseHeader As String

            ' With no selected cause, the first of all causes is added under key "x" so the loop
            ' runs once. It stays in mCauses for later calls.
            If mCauses.Count = 0 Then mCauses.Add("x", mAllCauses.GetByIndex(0))
            For Each cause As Cause In mCauses.Values
                'Calculate WHERE clause for cause list
                Dim causeList As String
                ' A negative Major gives one minor code, and Major 0 gives an empty list, meaning
                ' no cause filter. A positive Major gives every minor code under it, gathered by
                ' GetCauses.
                If cause.Major < 0 Then
                    causeList = cause.Minor.ToString
                ElseIf cause.Major = 0 Then
                    causeList = ""
                Else
                    causeList = GetCauses(cause.Major)
                End If
                'Obtain connection and read first row
                Dim nReader As SqlClient.SqlDataReader = _
                    AnalyzeReader(mStudyConnection, "CohortDenominator", "SRR", True, causeList)
                If Not nReader.Read Then nReader.Close()
                Dim count As Integer = 0
                ' One pass per page group. The disease header depends only on the cause, so only
                ' the page header changes within this reader.
                Do While Not nReader.IsClosed
                    'Generate page header
                    Dim pageHeader As String = GeneratePageHeader(nReader, hLabels, vLabels)
                    Dim diseaseHeader As String
                    If cause.Major < 0 Then
                        diseaseHeader = "MINOR " & Convert.ToInt32(cause.Minor).ToString("D2") & " - " & cause.Description
                    ElseIf cause.Major > 0 And (Convert.ToInt32(cause.Major) - cause.Major) = 0 Then
                        diseaseHeader = "MAJOR " & Convert.ToInt32(cause.Major).ToString("D2") & " - " & cause.Description
                    Else
                        diseaseHeader = cause.Description
                    End If
                    Dim horizIndex As Integer = GetGridIndex(nReader, mHorizontalOrdinal, hLabels)
                    Dim vertIndex As Integer = GetGridIndex(nReader, mVerticalOrdinal, vLabels)
                    Dim copyTotalColumn As Boolean = False
                    For Each ordinal As Integer In mPageOrdinals
                        Dim name As String = nReader.GetName(ordinal)
                        If IsTotalColumn(nReader, ordinal) Then
                            If Not mAllCombined.Contains(name) Then
                                copyTotalColumn = True
                            End If
                        End If
                    Next
                    lastPageHeader = pageHeader
                    lastDiseaseHeader = diseaseHeader
                    Dim standardRatio As Double = 0
                    Do While pageHeader = lastPageHeader And diseaseHeader = lastDiseaseHeader
                        ' GenerateGRAC yields ",g,r,a,p,". A 0 means an unselected demographic
                        ' column is a CUBE subtotal, so only rows at full stratum detail are used.
                        Dim grac As String = GenerateGRAC(nReader)
                        If grac.IndexOf(",0,") = -1 And (mHorizontalStratifier = "" Or (vertIndex < vLabels.Count And horizIndex < hLabels.Count)) Then
                            'Copy current row into working data structure.
                            Dim strataPY As Double = CType(nReader.GetValue(0), Double)
                            Dim strataObs As Integer = nReader.GetInt32(5)
                            standardRatio += strataPY

                            If vertIndex > -1 And horizIndex > -1 Then
                                'Add current strata N and Py to working data structures
                                grid(vertIndex, horizIndex).StratumYears = strataPY
                                grid(vertIndex, horizIndex).StratumObserved = strataObs

                                'Add current strata to total column, except when the first reference group is a Lag Time.
                                If horizIndex > 0 Or Not mFirstCatIsLagTime Then
                                    grid(vertIndex, hLabels.Count).StratumYears = grid(vertIndex, hLabels.Count).StratumYears + strataPY
                                    grid(vertIndex, hLabels.Count).StratumObserved = grid(vertIndex, hLabels.Count).StratumObserved + strataObs
                                End If

                                'Add current strata to total row
                                grid(vLabels.Count, horizIndex).StratumYears = grid(vLabels.Count, horizIndex).StratumYears + strataPY
                                grid(vLabels.Count, horizIndex).StratumObserved = grid(vLabels.Count, horizIndex).StratumObserved + strataObs

                                'Add current strata to total row and column, except when the first reference group is a Lag Time.
                                If horizIndex > 0 Or Not mFirstCatIsLagTime Then
                                    grid(vLabels.Count, hLabels.Count).StratumYears = grid(vLabels.Count, hLabels.Count).StratumYears + strataPY
                                    grid(vLabels.Count, hLabels.Count).StratumObserved = grid(vLabels.Count, hLabels.Count).StratumObserved + strataObs

                                End If
                            End If
                        End If

                        ' Rows come sorted with the axis columns descending, so the row with both
                        ' axes at Total closes a stratum after all its detail rows. The stratum is
                        ' folded in at that point.
                        If grac.IndexOf(",0,") = -1 And (vertIndex = vLabels.Count And horizIndex = hLabels.Count) Then
                            For v As Integer = 0 To vLabels.Count
                                For h As Integer = 0 To hLabels.Count - 1
                                    ' For each detail cell, W is the stratum's person-years in
                                    ' that grid row: StandardRatio += O/PY*W, SumD += O/PY^2*W^2
                                    ' and SumW += W. For example, O 4, PY 200 and W 1000 add 20,
                                    ' 100 and 1000.
                                    If grid(v, h).StratumYears <> 0 Then
                                        Dim strataN As Double
                                        strataN = grid(v, hLabels.Count).StratumYears
                                        grid(v, h).StandardRatio = grid(v, h).StandardRatio + grid(v, h).StratumObserved / grid(v, h).StratumYears * strataN
                                        grid(v, h).SumD = grid(v, h).SumD + grid(v, h).StratumObserved / grid(v, h).StratumYears ^ 2 * strataN ^ 2
                                        grid(v, h).SumW = grid(v, h).SumW + strataN

                                    End If
                                Next

                                'Adjust total column by subtracting reference strata from total row/column in order to
                                'compute standard ratio/disease
                                Dim strataObs As Integer = grid(v, hLabels.Count).StratumObserved - grid(v, refIndex).StratumObserved
                                Dim strataPY As Double = grid(v, hLabels.Count).StratumYears - grid(v, refIndex).StratumYears
                                ' Skips the update when the reference cell holds all of the row's
                                ' person-years, which would otherwise divide by zero.
                                If strataPY <> 0 Then
                                    Dim strataN As Double
                                    strataN = grid(v, hLabels.Count).StratumYears
                                    grid(v, hLabels.Count).StandardRatio = grid(v, hLabels.Count).StandardRatio + strataObs / strataPY * strataN
                                    grid(v, hLabels.Count).SumD = grid(v, hLabels.Count).SumD + strataObs / strataPY ^ 2 * strataN ^ 2
                                End If

                                ' Added for every stratum, so this SumW becomes the divisor
                                ' CopySRRToTable uses for every cell in the row.
                                grid(v, hLabels.Count).SumW = grid(v, hLabels.Count).SumW + grid(v, hLabels.Count).StratumYears
                            Next

                            'Move total row information to PY/Observed cells
                            For v As Integer = 0 To vLabels.Count
                                For h As Integer = 0 To hLabels.Count
                                    grid(v, h).PersonYears = grid(v, h).PersonYears + grid(v, h).StratumYears
                                    grid(v, h).Observed = grid(v, h).Observed + grid(v, h).StratumObserved
                                    ' Stratum fields are cleared so the next stratum starts from
                                    ' zero, while PersonYears and Observed keep the running sums.
                                    grid(v, h).StratumYears = 0
                                    grid(v, h).StratumObserved = 0
                                Next
                            Next
                        End If

                        count = count + 1
                        ' Same read-ahead as in ObservedExpectedDataSet. End of data closes the
                        ' reader, which also ends the page loop.
                        If nReader.Read Then
                            pageHeader = GeneratePageHeader(nReader, hLabels, vLabels)
                            If cause.Major < 0 Then
                                diseaseHeader = "MINOR " & Convert.ToInt32(cause.Minor).ToString("D2") & " - " & cause.Description
                            ElseIf cause.Major > 0 And (Convert.ToInt32(cause.Major) - cause.Major) = 0 Then
                                diseaseHeader = "MAJOR " & Convert.ToInt32(cause.Major).ToString("D2") & " - " & cause.Description
                            Else
                                diseaseHeader = cause.Description
                            End If
                            horizIndex = GetGridIndex(nReader, mHorizontalOrdinal, hLabels)
                            vertIndex = GetGridIndex(nReader, mVerticalOrdinal, vLabels)
                        Else
                            nReader.Close()
                            Exit Do
                        End If
                    Loop
                    ' A page with a subtotal in a column not listed in mAllCombined is discarded
                    ' by clearing its sums.
                    If Not copyTotalColumn Then
                        CopySRRToTable(grid, hLabels, vLabels, table, lastPageHeader, lastDiseaseHeader, stratifierIsContinuous)
                    Else
                        ResetSRRGrid(grid, hLabels, vLabels)
                    End If
                Loop 'cause
            Next 'cause
            Return ds
        End Function

        ''' <summary>
        ''' Maps a row's value in one column to a grid index. An absent column gives 0 and a CUBE
        ''' total gives Count. On a Cause axis it is the position in mCauses of the selected cause
        ''' that owns the minor code. Otherwise it is the position of the category Id, and -1 means
        ''' the row is not shown.
        ''' </summary>
        Private Function GetGridIndex(ByVal reader As SqlClient.SqlDataReader, ByVal ordinal As Integer, ByVal labels As SortedList) As Integer
            If ordinal = -1 Then Return 0
            If IsTotalColumn(reader, ordinal) Then Return labels.Count
            If ordinal = mVerticalOrdinal And mVerticalStratifier = "Cause" Then
                Dim cause As Cause = mCauses.Minors.Item(CInt(reader.GetValue(ordinal)))
                If cause Is Nothing Then
                    Return -1
                Else
                    Return mCauses.IndexOfKey(cause.Id)
                End If
            ElseIf ordinal = mHorizontalOrdinal And mHorizontalStratifier = "Cause" Then
                Dim cause As Cause = mCauses.Minors.Item(CInt(reader.GetValue(ordinal)))
                If cause Is Nothing Then Return -1
                Return mCauses.IndexOfKey(cause.Id)
            End If
            ' IndexOfKey returns -1 for an Id not in the list, and callers skip such rows.
            Return labels.IndexOfKey(CInt(reader.GetValue(ordinal)))
        End Function

        ''' <summary>
        ''' Reads columns 1 to 4, which are gender, race, age and period only in queries built with
        ''' GroupByGRAC, as SrrDataSet's are.
        ''' </summary>
        Private Function GenerateGRAC(ByVal reader As SqlClient.SqlDataReader) As String
            'Initialize variables
            Dim gen As Integer = 0
            Dim race As Integer = 0
            Dim age As Integer = 0
            Dim pd As Integer = 0
            'Populate RGAC variables depending on selected stratifiers.
            'Only populated when analysis code scheme is defined and analysis code
            'is not null (unpopulated).
            If mGenders.Count > 0 Then
                ' A selected dimension is marked -1 so its CUBE subtotals do not trip the ",0,"
                ' check. An unselected one shows its value, or 0 when it is a subtotal; for
                ' example, an unselected NULL gender with selected races gives ",0,-1,...".
                gen = -1
            ElseIf Not IsTotalColumn(reader, 1) Then
                gen = reader.GetInt32(1)
            End If
            If mRaces.Count > 0 Then
                race = -1
            ElseIf Not IsTotalColumn(reader, 2) Then
                race = reader.GetInt32(2)
            End If
            If mAges.Count > 0 Then
                age = -1
            ElseIf Not IsTotalColumn(reader, 3) Then
                age = reader.GetInt32(3)
            End If
            If mCalPds.Count > 0 Then
                pd = -1
            ElseIf Not IsTotalColumn(reader, 4) Then
                pd = reader.GetInt32(4)
            End If
            Return "," & gen & "," & race & "," & age & "," & pd & ","
        End Function

        ''' <summary>
        ''' Builds a "Name=Label" list joined by ", " from the page columns, adding a temporal
        ''' stratifier's Units, for example "Age=40-44, Exposure=5-10 years". Callers compare this
        ''' string to split groups, so any change in a page value starts a new page.
        ''' </summary>
        Private Function GeneratePageHeader(ByVal reader As SqlClient.SqlDataReader, ByVal hLabels As SortedList, ByVal vLabels As SortedList) As String
            Dim header As String = ""
            Dim delim As String = ""
            For Each ordinal As Integer In mPageOrdinals
                Dim name As String = reader.GetName(ordinal)
                Dim label As String = MapCategoryToLabel(name, reader.GetValue(ordinal))
                ' Names that map to Nothing are left out, and CUBE subtotals show as "All
                ' Selected".
                If name <> mHorizontalStratifier And name <> mVerticalStratifier And Not label Is Nothing Then
                    header = header & delim & name & "=" & label
                    If mTemporalStratifiers.Contains(name) Then
                        Dim stratifier As TemporalStratifier = mTemporalStratifiers(name)
                        header = header & " " & stratifier.Units
                    End If
                    delim = ", "
                End If
            Next
            Return header
        End Function

        ''' <summary>
        ''' Empty when there is no disease column, and a CUBE total over causes is labelled with the
        ''' first cause in mAllCauses. A positive Minor gives "MINOR nn - ", so 7 becomes "MINOR 07
        ''' - ".
        ''' </summary>
        Private Function GenerateDiseaseHeader(ByVal reader As SqlClient.SqlDataReader, ByVal hLabels As SortedList, ByVal vLabels As SortedList) As String
            If mDiseaseOrdinal = -1 Then Return ""
            If IsTotalColumn(reader, mDiseaseOrdinal) Then
                Dim cause As Cause = mAllCauses.GetByIndex(0)
                If cause.Minor > 0 Then
                    Return "MINOR " & cause.Minor.ToString("D2") & " - " & cause.Description
                Else
                    Return cause.Description
                End If
            Else
                Dim cause As Cause = mAllCauses.Minors.Item(reader.GetValue(mDiseaseOrdinal))
                If cause.Minor > 0 Then
                    Return "MINOR " & cause.Minor.ToString("D2") & " - " & cause.Description
                Else
                    Return cause.Description
                End If
            End If

        End Function

        ''' <summary>
        ''' Returns the Id of the same cause that GenerateDiseaseHeader labels, or 0 when there is
        ''' no disease column.
        ''' </summary>
        Private Function GenerateDiseaseId(ByVal reader As SqlClient.SqlDataReader, ByVal hLabels As SortedList, ByVal vLabels As SortedList) As Integer
            If mDiseaseOrdinal = -1 Then Return 0
            If IsTotalColumn(reader, mDiseaseOrdinal) Then
                Dim cause As Cause = mAllCauses.GetByIndex(0)
                Return cause.Id
            Else
                Dim cause As Cause = mAllCauses.Minors.Item(reader.GetValue(mDiseaseOrdinal))
                Return cause.Id
            End If

        End Function

        ''' <summary>
        ''' Writes one table row per grid cell and computes totals in the same pass. It then zeroes
        ''' the grid, which also clears a major-cause grid passed in from oeCauses.
        ''' </summary>
        Private Sub CopyObservedExpectedToTable(ByVal grid(,) As ObservedExpectedCell, ByVal hLabels As SortedList, ByVal vLabels As SortedList, ByVal table As DataTable, ByVal lastPageHeader As String, ByVal lastDiseaseHeader As String, ByVal lastDiseaseId As Integer)
            Dim Expcnt As Double = 0
            Dim Obscnt As Integer = 0
            For v As Integer = 0 To vLabels.Count
                For h As Integer = 0 To hLabels.Count
                    ' Row-major order makes this work. A row's detail cells are added to its Total
                    ' column before h reaches it, and all detail rows are added to the Total row
                    ' before v reaches it, so each Total cell is complete when written, the corner
                    ' included.
                    If h < hLabels.Count Then
                        grid(v, hLabels.Count).Observed = grid(v, hLabels.Count).Observed + grid(v, h).Observed
                        grid(v, hLabels.Count).Expected = grid(v, hLabels.Count).Expected + grid(v, h).Expected
                        If v < vLabels.Count Then
                            grid(vLabels.Count, h).Observed = grid(vLabels.Count, h).Observed + grid(v, h).Observed
                            grid(vLabels.Count, h).Expected = grid(vLabels.Count, h).Expected + grid(v, h).Expected
                        End If
                    End If
                    ' With no horizontal axis, the Total row comes straight from the query, so the
                    ' detail rows are summed separately to check it.
                    If v < vLabels.Count And hLabels.Count = 0 Then
                        Expcnt = Expcnt + grid(v, h).Expected
                        Obscnt = Obscnt + grid(v, h).Observed
                    End If
                    Dim row As DataRow = table.NewRow
                    row(0) = grid(v, h).Observed
                    row(1) = grid(v, h).Expected
                    ' The ratio is 0 when the expected count is not positive.
                    Dim Ratio As Double = CalculateRatio(CType(row(0), Integer), grid(v, h).Expected)
                    row(2) = Ratio
                    row(3) = CalculateLowerCI(CType(row(0), Integer), grid(v, h).Expected, Ratio)
                    row(4) = CalculateUpperCI(CType(row(0), Integer), grid(v, h).Expected, Ratio)
                    row(5) = CalculateSignificance(CType(row(0), Integer), grid(v, h).Expected)
                    row(6) = lastPageHeader
                    row(7) = grid(v, h).VerticalCategory
                    row(8) = grid(v, h).HorizontalCategory
                    row(9) = v
                    row(10) = h
                    row(11) = grid(v, h).VerticalCatId
                    row(12) = grid(v, h).HorizontalCatId
                    row(13) = lastDiseaseHeader
                    row(14) = lastDiseaseId
                    ' Total rows or columns along a Cause axis are not written.
                    If (mHorizontalStratifier = "Cause" And h = hLabels.Count) Or (mVerticalStratifier = "Cause" And v = vLabels.Count) Then
                        'Do nothing - don't add this information to the table.
                    Else
                        table.Rows.Add(row)
                    End If
                Next h
            Next v
            ' Checks the query's total against the detail sum. Expected may differ by at most
            ' 0.0001 relative and observed must match exactly; otherwise an
            ' InvalidOperationException stops the analysis.
            If hLabels.Count = 0 And mVerticalStratifier <> "Cause" Then
                Dim Difference As Double = Math.Abs(grid(vLabels.Count, hLabels.Count).Expected - Expcnt) / Expcnt
                If Difference > 0.0001 Then
                    Throw New System.InvalidOperationException("Inconsistent calculation detected for expected total. Contact LTAS support.")
                End If
                If grid(vLabels.Count, hLabels.Count).Observed <> Obscnt Then
                    Throw New System.InvalidOperationException("Inconsistent calculation detected for observed total. Contact LTAS support.")
                End If
            End If
            ' Zeroing here lets the same grid, or a major-cause grid, be reused for the next
            ' group.
            For vIndex As Integer = 0 To vLabels.Count
                For hIndex As Integer = 0 To hLabels.Count
                    grid(vIndex, hIndex).Observed = 0
                    grid(vIndex, hIndex).Expected = 0
                Next
            Next
        End Sub

        ''' <summary>
        ''' Turns the sums into output rows. It normalizes each standard ratio by the row's total
        ''' weight, divides by the reference cell's ratio, fills limits or status codes, and may add
        ''' a trend row per grid row. Columns 3 and 4 use -2 for no limits and -3 for the reference
        ''' cell, and column 5 carries text such as "NR" or "NP".
        ''' </summary>
        Private Sub CopySRRToTable(ByVal grid(,) As SrrCell, ByVal hLabels As SortedList, ByVal vLabels As SortedList, ByVal table As DataTable, ByVal lastPageHeader As String, ByVal lastDiseaseHeader As String, ByVal includeRothmanTrend As Boolean)
            'For each vertical index
            For vIndex As Integer = 0 To vLabels.Count
                'Calculate standard ratio for each cell as person years in 
                'one cell divided by person years in all rows for the given col
                Dim colSumW As Double
                colSumW = grid(vIndex, hLabels.Count).SumW
                For hIndex As Integer = 0 To hLabels.Count
                    ' For example, a StandardRatio of 20 with a total SumW of 1000 becomes 0.02.
                    grid(vIndex, hIndex).StandardRatio = grid(vIndex, hIndex).StandardRatio / colSumW
                Next
                'Compute SRR for each cell as standard ratio for the cell divided by the
                'standard ratio for the reference group for the given row.
                Dim refIndex As Integer
                refIndex = hLabels.IndexOfKey(mReferenceGroup.Id)
                Dim trend As Double
                If includeRothmanTrend Then
                    ' Computed before the cells are written, because the trend row after the loop
                    ' needs both the slope and mRothmanStandardError.
                    trend = CalculateRothmanTrend(grid, vIndex, hLabels.Count, mTemporalCategories(mHorizontalStratifier))
                    ' Converting through a four-significant-digit string rounds the slope, so
                    ' 0.0123456 becomes 0.01235.
                    trend = trend.ToString("g4")
                End If

                Dim rowRefSR, rowRefD, rowRefN As Double
                rowRefSR = grid(vIndex, refIndex).StandardRatio
                rowRefD = grid(vIndex, refIndex).SumD
                rowRefN = grid(vIndex, refIndex).Observed
                Dim hasZeroCell As Boolean = False
                For hIndex As Integer = 0 To hLabels.Count
                    Dim row As DataRow = table.NewRow
                    row(0) = grid(vIndex, hIndex).Observed
                    ' A zero observed count in any column except a lag column, the Total column
                    ' included, replaces the trend and its error with "NR".
                    If row(0) = 0 And Not (hIndex = 0 And mFirstCatIsLagTime) Then hasZeroCell = True
                    row(1) = grid(vIndex, hIndex).PersonYears.ToString("N")
                    If hIndex = 0 And mFirstCatIsLagTime Then
                        row(2) = "" 'Don't display SRR for reference first cell when it represents a lag time.
                    ElseIf rowRefN = 0 And hIndex <> refIndex Then
                        row(2) = "NR"
                    ElseIf hIndex = refIndex Then
                        row(2) = rowRefSR.ToString("g4")
                    ElseIf grid(vIndex, hIndex).StandardRatio > 0 And rowRefSR > 0 Then
                        'If both standard ratio and reference SR are non-zero, compute/display SRR
                        Dim SRR As Double
                        ' For example, a cell at 0.03 over a reference at 0.02 shows 1.50.
                        SRR = grid(vIndex, hIndex).StandardRatio / rowRefSR
                        row(2) = SRR.ToString("N")
                    Else
                        'If one of standard ratio is zero , display 0.00 for SRR
                        row(2) = "0.00"
                    End If

                    If hIndex = 0 And mFirstCatIsLagTime Then
                        row(3) = -2.0
                        row(4) = -2.0
                        row(5) = ""
                    ElseIf hIndex = refIndex Then
                        row(3) = -3.0
                        row(4) = -3.0
                        ' The reference cell's error is shown only when at least 5 were observed.
                        ' Fewer shows "NP", and none shows "NR".
                        If rowRefN >= 5 Then
                            Dim refSE As Double
                            refSE = CalculateStandardError(grid, vIndex, refIndex, hLabels.Count)
                            row(5) = (mCIPercentile(mConfidenceInterval) * Math.Abs(refSE)).ToString("g4")
                        Else
                            row(3) = -2.0
                            row(4) = -2.0
                            If rowRefN <> 0 Then
                                row(5) = "NP"
                            Else
                                row(5) = "NR"
                            End If
                        End If
                    ElseIf row(2) = "NR" Or row(2) = "0.00" Then
                        row(3) = -2.0
                        row(4) = -2.0
                        row(5) = "NR"
                    Else
                        ' Limits are computed only when both standard ratios are positive and the
                        ' reference has observations.
                        row(3) = ApproximateSRRCI(grid(vIndex, hIndex).StandardRatio, rowRefSR, grid(vIndex, hIndex).SumD, rowRefD, mCIPercentile(mConfidenceInterval), -1, colSumW)
                        row(4) = ApproximateSRRCI(grid(vIndex, hIndex).StandardRatio, rowRefSR, grid(vIndex, hIndex).SumD, rowRefD, mCIPercentile(mConfidenceInterval), 1, colSumW)
                        row(5) = ""
                    End If

                    row(6) = lastPageHeader
                    row(7) = grid(vIndex, hIndex).VerticalCategory
                    row(8) = grid(vIndex, hIndex).HorizontalCategory
                    row(9) = vIndex
                    row(10) = hIndex
                    row(11) = grid(vIndex, hIndex).VerticalCatId
                    row(12) = grid(vIndex, hIndex).HorizontalCatId
                    row(13) = lastDiseaseHeader
                    If (mHorizontalStratifier = "Cause" And hIndex = hLabels.Count) Or (mVerticalStratifier = "Cause" And vIndex = vLabels.Count) Then
                        'Do nothing - don't add this information to the table.
                    Else
                        table.Rows.Add(row)
                    End If
                    grid(vIndex, hIndex).StandardRatio = grid(vIndex, hIndex).StandardRatio / grid(vIndex, hLabels.Count).PersonYears
                Next
                ' One extra row, placed after the Total column, holds the slope in column 1 and
                ' its standard error in column 2, and is marked by -1 in column 0.
                If includeRothmanTrend Then
                    'Rothman's Trend
                    Dim row As DataRow = table.NewRow
                    row(0) = -1
                    If hasZeroCell Then
                        row(1) = "NR"
                        row(2) = "NR"
                    Else
                        row(1) = trend
                        row(2) = mRothmanStandardError.ToString("g4")
                    End If
                    row(3) = -1
                    row(4) = -1
                    row(5) = ""
                    row(6) = lastPageHeader
                    row(7) = grid(vIndex, hLabels.Count).VerticalCategory
                    row(8) = "Trend Slope" & vbCrLf & "Standard Error"
                    row(9) = vIndex
                    row(10) = hLabels.Count + 1
                    row(11) = grid(vIndex, hLabels.Count).VerticalCatId
                    row(12) = grid(vIndex, hLabels.Count).HorizontalCatId
                    row(13) = lastDiseaseHeader
                    table.Rows.Add(row)
                End If
            Next
            ' Clears the grid so the next page or cause starts from zero.
            ResetSRRGrid(grid, hLabels, vLabels)
        End Sub

        ''' <summary>
        ''' Clears only the accumulated fields; labels and category Ids stay for reuse.
        ''' </summary>
        Private Shared Sub ResetSRRGrid(ByVal grid(,) As SrrCell, ByVal hLabels As SortedList, ByVal vLabels As SortedList)
            For vIndex As Integer = 0 To vLabels.Count
                For hIndex As Integer = 0 To hLabels.Count
                    grid(vIndex, hIndex).Observed = 0
                    grid(vIndex, hIndex).PersonYears = 0
                    grid(vIndex, hIndex).StandardRatio = 0
                    grid(vIndex, hIndex).SumW = 0
                    grid(vIndex, hIndex).SumD = 0
                Next
            Next
        End Sub

        ''' <summary>
        ''' For example, 6 observed over 4 expected gives 1.5; an expected count of 0 or less gives
        ''' 0.
        ''' </summary>
        Private Shared Function CalculateRatio(ByVal observed As Integer, ByVal expected As Double) As Double
            Dim sir As Double = 0
            If expected > 0 Then sir = observed / expected
            Return sir
        End Function

        ''' <summary>
        ''' Zero observed gives 0. Counts of 1 to 10 use the table row for the chosen level, so 3
        ''' observed divides the ratio by mCILowerBound(level, 2). Counts above 10 use
        ''' ApproximateCI.
        ''' </summary>
        Private Function CalculateLowerCI(ByVal observed As Integer, ByVal expected As Double, ByVal ratio As Double) As Double
            Dim low As Double
            If observed = 0 Then
                low = 0
            ElseIf observed <= 10 Then
                low = ratio / mCILowerBound(mConfidenceInterval, observed - 1)
            Else
                low = ApproximateCI(observed, expected, mCIPercentile(mConfidenceInterval), -1)
            End If
            Return low
        End Function

        ''' <summary>
        ''' Zero observed uses mCIZeroBound over the expected count, or 0 if expected is not
        ''' positive. Counts above 10 call ApproximateCI with observed + 1 and a positive sign.
        ''' </summary>
        Private Function CalculateUpperCI(ByVal observed As Integer, ByVal expected As Double, ByVal ratio As Double) As Double
            Dim up As Double
            If observed = 0 Then
                If expected > 0 Then
                    up = mCIZeroBound(mConfidenceInterval) / expected
                Else
                    up = 0
                End If
            ElseIf observed <= 10 Then
                up = ratio / mCIUpperBound(mConfidenceInterval, observed - 1)
            Else
                up = ApproximateCI(observed + 1, expected, mCIPercentile(mConfidenceInterval), 1)
            End If
            Return up
        End Function

        ''' <summary>
        ''' Returns obs * (1 - 1/(9 obs) + sign * Z/(3 sqrt obs))^3 / expected. For example, obs 16,
        ''' Z 1.96, sign -1 and expected 10 give about 0.914.
        ''' </summary>
        Private Shared Function ApproximateCI(ByVal observed As Integer, ByVal expected As Double, ByVal Z As Double, ByVal sign As Integer) As Double
            Dim obs As Double = observed
            Dim c As Double = 1 / (obs * 9)
            Dim x As Double = sign * (Z / 3 * Math.Sqrt(1 / obs))
            Dim y As Double = ((1 - c + x) ^ 3)
            Return obs * y / expected
        End Function

        ''' <summary>
        ''' Counts up to 10 compare the expected count with the tabulated bounds, and larger counts
        ''' test ApproximatePoisson against 1.96 and 2.576. "**" overrides "*", and a non-positive
        ''' expected count gives no mark.
        ''' </summary>
        Private Function CalculateSignificance(ByVal Obs As Integer, ByVal Exp As Double) As String
            Dim strSignificance As String = ""
            If Obs < 11 Then
                If Exp > 0 Then
                    If Exp < Me.mCSLowerBound(0, Obs) Or Exp > Me.mCSUpperBound(0, Obs) Then strSignificance = "*"
                    If Exp < Me.mCSLowerBound(1, Obs) Or Exp > Me.mCSUpperBound(1, Obs) Then strSignificance = "**"
                End If
            Else
                If Exp > 0 Then
                    Dim c As Double = Obs
                    If c > Exp Then c = c + 1
                    Dim Z As Double = ApproximatePoisson(Obs, Exp)
                    If Z > 1.96 Then strSignificance = "*"
                    If Z > 2.576 Then strSignificance = "**"
                End If
            End If
            Return strSignificance
        End Function

        ''' <summary>
        ''' With c equal to observed, or observed + 1 when it is below expected, returns |sqrt(9c) *
        ''' (1 - 1/(9c) - (expected/c)^(1/3))|. For example, 20 observed and 10 expected give about
        ''' 2.69, which is marked "**".
        ''' </summary>
        Private Shared Function ApproximatePoisson(ByVal Obs As Integer, ByVal Exp As Double) As Double
            Dim c As Double = Obs
            If Obs < Exp Then c = c + 1
            Return Math.Abs((Math.Sqrt(9 * c) * (1 - 1 / (9 * c) - (Exp / c) ^ (1 / 3))))
        End Function

        ''' <summary>
        ''' Each entry is halfway from a category value to the next one. For example, categories 0,
        ''' 10 and 20 give 5, 15 and 30.
        ''' </summary>
        Private Shared Function CalculateMidpoints(ByVal categories As TemporalCategoryCollection) As Double()
            Dim midpoints(categories.Count - 1) As Double
            For c As Integer = 0 To categories.Count - 2
                midpoints(c) = (CDbl(CType(categories.GetByIndex(c), TemporalCategory).Category) + CDbl(CType(categories.GetByIndex(c + 1), TemporalCategory).Category)) / 2
            Next
            'Last category may be "open-ended", so the midpoint δ is set to 1.5 * L,
            'where L is the last non-missing value (limit) for the variable under investigation.
            midpoints(categories.Count - 1) = CType(categories.GetByIndex(categories.Count - 1), TemporalCategory).Category * 1.5
            Return midpoints
        End Function

        ''' <summary>
        ''' Square root of the cell's SumD over the squared total SumW of its row; SumD 100 and SumW
        ''' 1000 give 0.01. Returns NaN when SumD is 0.
        ''' </summary>
        Private Function CalculateStandardError(ByRef grid(,) As SrrCell, ByVal i As Integer, ByVal g As Integer, ByVal hCount As Integer) As Double
            If grid(i, g).SumD <> 0 Then
                Dim refD As Double = grid(i, g).SumD / grid(i, hCount).SumW ^ 2
                Return Math.Sqrt(refD)
            Else
                Return Double.NaN
            End If
        End Function

        ''' <summary>
        ''' Fits the standard ratios to the category midpoints by weighted least squares, weighting
        ''' each cell by D, the squared row SumW over the cell's SumD, and returns the slope B. Lag
        ''' categories (value -1) and cells with SumD 0 keep D = 0 and add nothing.
        ''' </summary>
        Private Function CalculateRothmanTrend(ByRef grid(,) As SrrCell, ByVal I As Integer, ByVal hCount As Integer, ByVal categories As TemporalCategoryCollection) As Double
            Dim midpoints() As Double = CalculateMidpoints(categories)
            Dim N As Integer
            Dim M, SiD, SiDSR, SiDSRD, SiDD, SiDDSR2, B, A, STE As Double
            Dim SiDSR2_AvgSR, SiD_AvgSR As Double
            Dim D(hCount - 1) As Double
            SiD = 0
            SiDSR = 0
            SiDSRD = 0
            SiDD = 0
            SiDDSR2 = 0
            N = 0
            For G As Integer = 0 To hCount - 1
                Dim category As TemporalCategory = categories.GetByIndex(G)
                If category.Category <> -1 Then
                    Dim SR As Double = grid(I, G).StandardRatio
                    If grid(I, G).SumD <> 0 Then D(G) = grid(I, hCount).SumW ^ 2 / grid(I, G).SumD
                    ' With x the midpoint: SiD sums D, SiDSR sums D*SR, SiDSRD sums D*x, SiDD sums
                    ' D*x*SR and SiDDSR2 sums D*x^2. N counts included cells with a nonzero SR.
                    SiD = SiD + D(G)
                    SiDSR = SiDSR + D(G) * SR
                    SiDSRD = SiDSRD + D(G) * midpoints(G)
                    SiDD = SiDD + D(G) * midpoints(G) * SR
                    SiDDSR2 = SiDDSR2 + D(G) * midpoints(G) ^ 2
                    If SR <> 0 Then N = N + 1
                End If
            Next
            B = 0
            SiD_AvgSR = 0
            STE = 0
            ' The slope is (sum D*x*SR - sum D*x * sum D*SR / sum D) divided by (sum D*x^2 - (sum
            ' D*x)^2 / sum D). For example, D 1 each, x 5, 15, 30 and SR 1, 2, 3 give 25 / 316.67,
            ' about 0.079. With no weight or no spread, slope and error stay 0.
            If SiD > 0 And SiDDSR2 > 0 Then
                A = SiDD - SiDSRD * (SiDSR / SiD)
                M = SiDDSR2 - SiDSRD ^ 2 / SiD
                If M <> 0 Then
                    B = A / M
                    SiD_AvgSR = (SiDSR - B * SiDSRD) / SiD
                    SiDSR2_AvgSR = SiDSRD / SiD
                    Dim SiDSR1, SiDSR2 As Double
                    SiDSR1 = 0
                    SiDSR2 = 0
                    For G As Integer = 0 To hCount - 1
                        Dim SR As Double = grid(I, G).StandardRatio
                        SiDSR1 = SiDSR1 + D(G) * (SR - SiD_AvgSR - B * midpoints(G)) ^ 2
                        SiDSR2 = SiDSR2 + D(G) * (midpoints(G) - SiDSR2_AvgSR) ^ 2
                    Next
                    ' The error is the square root of the weighted squared residuals divided by
                    ' the weighted spread of x times (N - 2).
                    STE = Math.Sqrt(SiDSR1 / (SiDSR2 * (N - 2)))
                End If
            End If
            mRothmanStandardError = STE
            Return B
        End Function

        ''' <summary>
        ''' Returns exp(ln(GroupSR/RefSR) + Sign*Z*se), where se^2 = GroupD/(GroupSR*SumW)^2 +
        ''' RefD/(RefSR*SumW)^2, and 0 when either ratio is 0. For example, ratio 2, se 0.1 and Z
        ''' 1.96 give 1.64 for Sign -1 and 2.43 for Sign 1.
        ''' </summary>
        Private Shared Function ApproximateSRRCI(ByVal GroupSR As Double, ByVal RefSR As Double, ByVal GroupD As Double, ByVal RefD As Double, ByVal Z As Double, ByVal Sign As Double, ByVal SumW As Double) As Double
            If GroupSR = 0 Or RefSR = 0 Then Return 0
            Dim d_group, d_ref, ste As Double
            d_group = GroupD / (GroupSR * SumW) ^ 2
            d_ref = RefD / (RefSR * SumW) ^ 2
            If d_group + d_ref > 0 Then
                ste = Math.Sqrt(d_group + d_ref)
            Else
                ste = 0
            End If
            Return Math.Exp(Math.Log(GroupSR / RefSR) + Sign * Z * ste)
        End Function

        ''' <summary>
        ''' Writes person-years per cell, rounded to 4 decimals, one grid per page group. Totals are
        ''' computed while writing, as in CopyObservedExpectedToTable.
        ''' </summary>
        Public Function PersonYearsDataSet() As DataSet
            Dim hLabels As SortedList = GetCategoryLabels(mHorizontalStratifier)
            Dim vLabels As SortedList = GetCategoryLabels(mVerticalStratifier)
            Dim grid(vLabels.Count + 1, hLabels.Count + 1) As PersonYearsCell
            Dim c As ICategory
            For v As Integer = 0 To vLabels.Count
                For h As Integer = 0 To hLabels.Count
                    If h = hLabels.Count Then
                        grid(v, h).HorizontalCategory = "Total"
                    Else
                        c = hLabels.GetByIndex(h)
                        grid(v, h).HorizontalCategory = c.Description
                        grid(v, h).HorizontalCatId = c.Id
                    End If
                    If v = vLabels.Count Then
                        grid(v, h).VerticalCategory = "Total"
                    Else
                        c = vLabels.GetByIndex(v)
                        grid(v, h).VerticalCategory = c.Description
                        grid(v, h).VerticalCatId = c.Id
                    End If
                Next
            Next
            Dim ds As DataSet = New Data.PersonYearsGridDataSet
            ' The "Denom" query has no cause column, so its rows are not split by cause.
            Dim reader As SqlClient.SqlDataReader = AnalyzeReader(mStudyConnection, "CohortDenominator", "Denom", False)
            Try
            Dim table As DataTable = ds.Tables(0)
            If Not reader.Read Then reader.Close()
            Dim lastPageHeader As String
            Dim hIndex, vIndex As Integer
            Do While Not reader.IsClosed
                Dim pageHeader As String = GeneratePageHeader(reader, hLabels, vLabels)
                hIndex = GetGridIndex(reader, mHorizontalOrdinal, hLabels)
                vIndex = GetGridIndex(reader, mVerticalOrdinal, vLabels)
                Dim moved As Boolean = False
                ' Checks every column except the first and the two axes, not just the page
                ' columns, for a subtotal in a stratifier not listed in mAllCombined. Such a page
                ' is read but not written.
                For col As Integer = 2 To reader.FieldCount
                    Dim name As String = reader.GetName(col - 1)
                    If name <> mHorizontalStratifier And name <> mVerticalStratifier Then
                        If IsTotalColumn(reader, col - 1) And Not mAllCombined.Contains(name) Then
                            moved = True
                            Exit For
                        End If
                    End If
                Next
                lastPageHeader = pageHeader
                Do While pageHeader = lastPageHeader
                    If mHorizontalStratifier = "" Or (vIndex < vLabels.Count And hIndex < hLabels.Count) Then
                        ' Without a horizontal axis, column 0 is also the Total column, so the
                        ' query's total row is kept as read.
                        grid(vIndex, hIndex).PersonYears = Math.Round(CDbl(reader.GetValue(0)), 4)
                    End If
                    If Not reader.Read Then
                        reader.Close()
                        Exit Do
                    End If
                    pageHeader = GeneratePageHeader(reader, hLabels, vLabels)
                    hIndex = GetGridIndex(reader, mHorizontalOrdinal, hLabels)
                    vIndex = GetGridIndex(reader, mVerticalOrdinal, vLabels)
                Loop
                If Not moved Then
                    For v As Integer = 0 To vLabels.Count
                        For h As Integer = 0 To hLabels.Count
                            If mHorizontalStratifier = "" And h = 1 Then Exit For
                            If h < hLabels.Count Then
                                ' Totals are summed before each cell is zeroed a few lines below,
                                ' so each Total cell is complete when reached.
                                grid(v, hLabels.Count).PersonYears = grid(v, hLabels.Count).PersonYears + grid(v, h).PersonYears
                                If v < vLabels.Count Then
                                    grid(vLabels.Count, h).PersonYears = grid(vLabels.Count, h).PersonYears + grid(v, h).PersonYears
                                End If
                            End If
                            Dim row As DataRow = table.NewRow
                            row(0) = grid(v, h).PersonYears
                            grid(v, h).PersonYears = 0
                            row(1) = lastPageHeader
                            row(2) = grid(v, h).VerticalCategory
                            row(3) = grid(v, h).HorizontalCategory
                            row(4) = v
                            row(5) = h
                            row(6) = grid(v, h).VerticalCatId
                            row(7) = grid(v, h).HorizontalCatId
                            table.Rows.Add(row)
                        Next
                    Next
                End If
                ' Clears the grid again, which matters for pages that were not written.
                For v As Integer = 0 To vLabels.Count
                    For h As Integer = 0 To hLabels.Count
                        grid(v, h).PersonYears = 0
                    Next
                Next
            Loop
            Finally
                ' Closing the reader leaves mStudyConnection open.
                reader.Close()
            End Try
            Return ds
        End Function

        ''' <summary>
        ''' Turns a column name and value into a display label. DBNull, which marks a CUBE subtotal,
        ''' becomes "All Selected", and an unknown name gives Nothing. Gender and race are looked up
        ''' by Integer key, and age and calendar period by the value as read.
        ''' </summary>
        Private Function MapCategoryToLabel(ByVal Name As String, ByVal Id As Object) As String
            If Id Is DBNull.Value Then
                Return "All Selected"
            ElseIf Name = "Gender" Then
                Return CType(mGenders.Item(CType(Id, Integer)), Gender).Description
            ElseIf Name = "Age" Then
                Return CType(mAges.Item(Id), Age).Description
            ElseIf Name = "Race" Then
                Return CType(mRaces.Item(CType(Id, Integer)), Race).Description
            ElseIf Name = "Calendar Period" Then
                Return CType(mCalPds.Item(Id), CalendarPeriod).Description
            ElseIf Name = "Cause" Then
                If CType(mCauses.Minors.Item(Id), Cause).Description = "" Then
                    Return CType(mCauses.Minors.Item(Id), Cause).Description
                Else
                    Return CType(mCauses.Minors.Item(Id), Cause).Description
                End If
            ElseIf mFixedStratifiers.Contains(Name) Then
                Dim categories As FixedCategoryCollection = mFixedCategories(Name)
                Return CType(categories.Item(Id), FixedCategory).Description
            ElseIf mTemporalStratifiers.Contains(Name) Then
                Dim categories As TemporalCategoryCollection = mTemporalCategories(Name)
                Return CType(categories.Item(Id), TemporalCategory).Description
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Returns the selected collection itself. An empty or unknown name gives a new empty list,
        ''' so that axis has only its Total.
        ''' </summary>
        Private Function GetCategoryLabels(ByVal Name As String) As SortedList
            If Name = "Gender" Then
                Return mGenders
            ElseIf Name = "Age" Then
                Return mAges
            ElseIf Name = "Race" Then
                Return mRaces
            ElseIf Name = "Calendar Period" Then
                Return mCalPds
            ElseIf Name = "Cause" Then
                Return mCauses
            ElseIf mFixedStratifiers.Contains(Name) Then
                Dim categories As FixedCategoryCollection = mFixedCategories(Name)
                Return categories
            ElseIf mTemporalStratifiers.Contains(Name) Then
                Dim categories As TemporalCategoryCollection = mTemporalCategories(Name)
                Return categories
            Else
                Return New SortedList
            End If
        End Function

        ''' <summary>
        ''' Builds and runs one aggregate query and, as a side effect, records the page, axis and
        ''' disease ordinals for its column layout. The columns are the sum; gender, race, age and
        ''' calendar period when selected or when GroupByGRAC; the observed count for "SRR"; fixed
        ''' stratifiers; temporal stratifiers; and cause. The caller closes the returned reader.
        ''' </summary>
        Private Function AnalyzeReader(ByVal conn As SqlClient.SqlConnection, ByVal SumTable As String, ByVal SumValue As String, ByVal GroupByGRAC As Boolean, Optional ByVal CauseList As String = Nothing) As SqlClient.SqlDataReader
            Dim sql As New StringBuilder
            'Perform SELECT and build FROM clause
            Dim fld, causeCol, grouping, GroupFld, OrderFld As String
            Dim Delim As String
            Dim FldToAdd As String = ""
            GroupFld = ""
            Dim FldOrd As Integer = -1
            mPageOrdinals = New ArrayList
            mHorizontalOrdinal = -1
            If SumTable = "CohortDenominator" Then
                If SumValue = "Denom" Or SumValue = "SRR" Then
                    ' Converting to bigint keeps the day total from overflowing int in SUM, and
                    ' dividing by 365.25 turns days into years.
                    sql.Append("SELECT SUM(CONVERT(bigint,d.Denom)) / 365.25")
                    If SumValue = "SRR" Then
                        ' Divides by the number of minor codes in the cause filter, so "12,13,14"
                        ' gives 3, or by the number of all minor causes when the list is empty.
                        If CauseList.Length > 0 Then
                            sql.Append(String.Format(" / {0}", CauseList.Split(",").Length))
                        Else
                            sql.Append(String.Format(" / {0}", mAllCauses.Minors.Count))
                        End If
                    End If
                Else
                    sql.Append("SELECT SUM(d.Denom * r.Rate / 365.25)")
                End If
                FldOrd = FldOrd + 1
                causeCol = " r.MinorCauseId"
            Else
                If SumValue = "Expected" Then
                    sql.Append("SELECT SUM(r.Rate * d.N)")
                    causeCol = " r.MinorCauseId"
                Else
                    sql.Append("SELECT SUM(d.N)")
                    causeCol = " d.MinorCauseId"
                End If
                FldOrd = FldOrd + 1
            End If

            'Include columns for the GRAC for any 'dimensionalized' stratifiers
            If mGenders.Count > 0 Or GroupByGRAC Then
                sql.Append(", d.GenCatId As Gender")
                FldOrd = FldOrd + 1
                ' Columns forced by GroupByGRAC but not selected get no role, so they never reach
                ' the page header or the axes.
                If mGenders.Count > 0 Then
                    If mHorizontalStratifier = "Gender" Then
                        mHorizontalOrdinal = FldOrd
                    ElseIf mVerticalStratifier = "Gender" Then
                        mVerticalOrdinal = FldOrd
                    Else
                        mPageOrdinals.Add(FldOrd)
                    End If
                End If
            End If
            If mRaces.Count > 0 Or GroupByGRAC Then
                sql.Append(", d.RaceCatId As Race")
                FldOrd = FldOrd + 1
                If mRaces.Count > 0 Then
                    If mHorizontalStratifier = "Race" Then
                        mHorizontalOrdinal = FldOrd
                    ElseIf mVerticalStratifier = "Race" Then
                        mVerticalOrdinal = FldOrd
                    Else
                        mPageOrdinals.Add(FldOrd)
                    End If
                End If
            End If
            If mAges.Count > 0 Or GroupByGRAC Then
                sql.Append(", d.AgeCatId As Age")
                FldOrd = FldOrd + 1
                If mAges.Count > 0 Then
                    If mHorizontalStratifier = "Age" Then
                        mHorizontalOrdinal = FldOrd
                    ElseIf mVerticalStratifier = "Age" Then
                        mVerticalOrdinal = FldOrd
                    Else
                        mPageOrdinals.Add(FldOrd)
                    End If
                End If
            End If
            If mCalPds.Count > 0 Or GroupByGRAC Then
                sql.Append(", d.CalPdId As [Calendar Period]")
                FldOrd = FldOrd + 1
                If mCalPds.Count > 0 Then
                    If mHorizontalStratifier = "Calendar Period" Then
                        mHorizontalOrdinal = FldOrd
                    ElseIf mVerticalStratifier = "Calendar Period" Then
                        mVerticalOrdinal = FldOrd
                    Else
                        mPageOrdinals.Add(FldOrd)
                    End If
                End If
            End If
            'Add N for Standard Rate Ratios
            If SumValue = "SRR" Then
                ' The only SRR call comes from SrrDataSet with GroupByGRAC set, so the four
                ' demographic columns come first and this lands at ordinal 5.
                sql.Append(", ISNULL(SUM(n.N),0)")
                FldOrd = FldOrd + 1
            End If
            'Add columns for Fixed Stratifiers
            For s As Integer = 1 To mFixedStratifiers.Count
                Dim stratifier As FixedStratifier = mFixedStratifiers.GetByIndex(s - 1)
                ' Names are bracket-quoted with ] doubled, so A]B becomes [A]]B].
                sql.Append(", f" & s & ".CategoryId As [" & Replace(stratifier.Name, "]", "]]") & "]")
                FldOrd = FldOrd + 1
                If mHorizontalStratifier = stratifier.Name Then
                    mHorizontalOrdinal = FldOrd
                ElseIf mVerticalStratifier = stratifier.Name Then
                    mVerticalOrdinal = FldOrd
                Else
                    mPageOrdinals.Add(FldOrd)
                End If
            Next
            'Add columns for Temporal Stratifiers
            For s As Integer = 1 To mTemporalStratifiers.Count
                Dim stratifier As TemporalStratifier = mTemporalStratifiers.GetByIndex(s - 1)
                sql.Append(", t" & s & ".CategoryId As [" & Replace(stratifier.Name, "]", "]]") & "]")
                FldOrd = FldOrd + 1
                If mHorizontalStratifier = stratifier.Name Then
                    mHorizontalOrdinal = FldOrd
                ElseIf mVerticalStratifier = stratifier.Name Then
                    mVerticalOrdinal = FldOrd
                Else
                    mPageOrdinals.Add(FldOrd)
                End If
            Next
            'Add column for minor cause if in cause list
            mDiseaseOrdinal = -1
            ' The plain person-years query has no cause column. With a cause list, the column is a
            ' constant -1 so rows are not split by cause.
            If mCauses.Count > 0 And (SumTable <> "CohortDenominator" Or SumValue <> "Denom") Then
                sql.Append(", ")
                If CauseList Is Nothing Then
                    sql.Append(causeCol)
                Else
                    sql.Append("-1")
                End If
                sql.Append(" As Cause")
                FldOrd = FldOrd + 1
                If mHorizontalStratifier = "Cause" Then
                    mHorizontalOrdinal = FldOrd
                ElseIf mVerticalStratifier = "Cause" Then
                    mVerticalOrdinal = FldOrd
                Else
                    mDiseaseOrdinal = FldOrd
                End If
            End If
            'Perform FROM clause
            sql.Append(" FROM ")
            sql.Append(SumTable)
            sql.Append(" d ")
            ' Expected and SRR queries join the rate table of the study's rate set, a table in
            ' another database on the same server, matched on all four demographic columns.
            If SumTable = "CohortDenominator" And (SumValue = "Expected" Or SumValue = "SRR") Or _
                SumTable = "CohortNumerator" And SumValue = "Expected" Then
                'Perform JOIN for all stratifiers, including the added cause stratifier
                sql.Append("LEFT JOIN [")
                sql.Append(Replace(mStudy.RateSet.DatabaseName, "]", "]]"))
                sql.Append("]..Rate r ON d.GenCatId = r.GenCatId And d.RaceCatId = r.RaceCatId And d.AgeCatId = r.AgeCatId And d.CalPdId = r.CalPdId ")
                If SumValue = "SRR" Then
                    ' The SRR cause filter goes into the join condition. It uses the selected
                    ' minor codes when only some are selected, and otherwise the list passed in.
                    If CauseList Is Nothing And mCauses.Count > 0 And (mCauses.Minors.Count < mAllCauses.Minors.Count) Then
                        sql.Append(" And ")
                        sql.Append(causeCol)
                        sql.Append(" IN (")
                        Dim delim2 As String = ""
                        For Each cause As Cause In mCauses.Minors.Values
                            sql.Append(delim2)
                            sql.Append(cause.Minor.ToString)
                            delim2 = ","
                        Next
                        sql.Append(") ")
                    ElseIf CauseList.Length > 0 Then
                        sql.Append(" And ")
                        sql.Append(causeCol)
                        sql.Append(" IN (")
                        sql.Append(CauseList)
                        sql.Append(") ")
                    End If
                End If
                If SumValue = "SRR" Then
                    ' Numerator rows match on cause, on the four demographic columns, and on fixed
                    ' and temporal group Ids that are either equal or both NULL.
                    sql.Append("LEFT JOIN CohortNumerator n")
                    sql.Append(" ON n.MinorCauseId = r.MinorCauseId And d.GenCatId = n.GenCatId And d.RaceCatId = n.RaceCatId And d.AgeCatId = n.AgeCatId And d.CalPdId = n.CalPdId And (d.FixedGroupId IS NULL AND n.FixedGroupId IS NULL Or d.FixedGroupId = n.FixedGroupId) And (d.TemporalGroupId IS NULL AND n.TemporalGroupId IS NULL Or d.TemporalGroupId = n.TemporalGroupId) ")
                End If
            End If
            For s As Integer = 1 To mFixedStratifiers.Count
                Dim stratifier As FixedStratifier = mFixedStratifiers.GetByIndex(s - 1)
                ' Adds one aliased join per stratifier (f1, f2 and so on), matching the aliases in
                ' the SELECT list. Categories with Id 0 are left out of the filter, and the filter
                ' is dropped when the first category has Id 0.
                sql.Append("INNER JOIN FixedGroup f" & s & " ON d.FixedGroupId = f" & s & ".GroupId And f" & s & ".StratifierId = " & stratifier.Id)
                'Add category values to WHERE clause if categories are specified.
                Dim Categories As FixedCategoryCollection = mFixedCategories.GetByIndex(s - 1)
                If Categories.Count > 0 AndAlso Not (CType(Categories.GetByIndex(0), FixedCategory).Id = 0) Then
                    sql.Append(" AND f" & s & ".CategoryId IN (")
                    Dim delim2 As String = ""
                    For c As Integer = 1 To Categories.Count
                        Dim Category As FixedCategory = Categories.GetByIndex(c - 1)
                        If Category.Id <> 0 Then
                            sql.Append(delim2)
                            sql.Append(Category.Id.ToString)
                            delim2 = ","
                        End If
                    Next
                    sql.Append(")")
                End If
            Next
            For s As Integer = 1 To mTemporalStratifiers.Count
                Dim stratifier As TemporalStratifier = mTemporalStratifiers.GetByIndex(s - 1)
                ' Same pattern as the fixed stratifiers, with aliases t1, t2 and so on.
                sql.Append("INNER JOIN TemporalGroup t" & s & " ON d.TemporalGroupId = t" & s & ".GroupId And t" & s & ".StratifierId = " & stratifier.Id)
                'Add category values to WHERE clause if categories are specified.
                Dim Categories As TemporalCategoryCollection = mTemporalCategories.GetByIndex(s - 1)
                If Categories.Count > 0 AndAlso Not (CType(Categories.GetByIndex(0), TemporalCategory).Id = 0) Then
                    sql.Append(" AND t" & s & ".CategoryId IN (")
                    Dim delim2 As String = ""
                    For c As Integer = 1 To Categories.Count
                        Dim Category As TemporalCategory = Categories.GetByIndex(c - 1)
                        If Category.Id <> 0 Then
                            sql.Append(delim2)
                            sql.Append(Category.Id.ToString)
                            delim2 = ","
                        End If
                    Next
                    sql.Append(")")
                End If
            Next

            'Perform WHERE clause
            Delim = " WHERE "
            ' Each call adds a condition only for a partial selection and returns " AND " after
            ' the first condition, so WHERE appears only once.
            Delim = AddToWhereClause(mGenders, mStudy.GenderCategories.Count, "d.GenCatId", " WHERE ", sql)
            Delim = AddToWhereClause(mRaces, mStudy.RaceCategories.Count, "d.RaceCatId", Delim, sql)
            Delim = AddToWhereClause(mAges, mStudy.AgeCategories.Count, "d.AgeCatId", Delim, sql)
            Delim = AddToWhereClause(mCalPds, mStudy.CalendarPeriods.Count, "d.CalPdId", Delim, sql)
            'Setup the GROUP BY clause.
            sql.Append(" GROUP BY ")
            Delim = ""
            grouping = ""
            Dim HorzFld As String
            For s As Integer = 1 To mFixedStratifiers.Count
                Dim stratifier As FixedStratifier = mFixedStratifiers.GetByIndex(s - 1)
                fld = "f" & s & ".CategoryId"
                If stratifier.Name = mHorizontalStratifier Then
                    GroupFld = fld
                    If grouping.Length = 0 Then grouping = ",f" & s & ".GroupId"
                ElseIf stratifier.Name = mVerticalStratifier Then
                    FldToAdd = fld
                    If grouping.Length = 0 Then grouping = ",f" & s & ".GroupId"
                Else
                    sql.Append(Delim)
                    sql.Append(fld)
                    Delim = ", "
                End If
            Next
            HorzFld = ""
            For s As Integer = 1 To mTemporalStratifiers.Count
                Dim stratifier As TemporalStratifier = mTemporalStratifiers.GetByIndex(s - 1)
                fld = "t" & s & ".CategoryId"
                If stratifier.Name = mHorizontalStratifier Then
                    GroupFld = fld
                    If HorzFld.Length = 0 Then HorzFld = ",t" & s & ".GroupId"
                ElseIf stratifier.Name = mVerticalStratifier Then
                    FldToAdd = fld
                    If HorzFld.Length = 0 Then HorzFld = ",t" & s & ".GroupId"
                Else
                    sql.Append(Delim)
                    sql.Append(fld)
                    Delim = ", "
                End If
            Next
            If mGenders.Count > 0 Then
                If mHorizontalStratifier = "Gender" Then
                    GroupFld = "d.GenCatId"
                ElseIf mVerticalStratifier = "Gender" Then
                    FldToAdd = "d.GenCatId"
                Else
                    sql.Append(Delim)
                    sql.Append("d.GenCatId")
                    Delim = ", "
                End If
            End If
            If mRaces.Count > 0 Then
                If mHorizontalStratifier = "Race" Then
                    GroupFld = "d.RaceCatId"
                ElseIf mVerticalStratifier = "Race" Then
                    FldToAdd = "d.RaceCatId"
                Else
                    sql.Append(Delim)
                    sql.Append("d.RaceCatId")
                    Delim = ", "
                End If
            End If
            If mAges.Count > 0 Then
                If mHorizontalStratifier = "Age" Then
                    GroupFld = "d.AgeCatId"
                ElseIf mVerticalStratifier = "Age" Then
                    FldToAdd = "d.AgeCatId"
                Else
                    sql.Append(Delim)
                    sql.Append("d.AgeCatId")
                    Delim = ", "
                End If
            End If
            If mCalPds.Count > 0 Then
                If mHorizontalStratifier = "Calendar Period" Then
                    GroupFld = "d.CalPdId"
                ElseIf mVerticalStratifier = "Calendar Period" Then
                    FldToAdd = "d.CalPdId"
                Else
                    sql.Append(Delim)
                    sql.Append("d.CalPdId")
                    Delim = ", "
                End If
            End If
            If mCauses.Count > 0 And (SumTable <> "CohortDenominator" Or SumValue <> "Denom") Then
                If mHorizontalStratifier = "Cause" Then
                    GroupFld = causeCol
                ElseIf mVerticalStratifier = "Cause" Then
                    FldToAdd = causeCol
                Else
                    If CauseList Is Nothing Then
                        sql.Append(Delim)
                        sql.Append(causeCol)
                        Delim = ", "
                    End If
                End If
            End If

            ' Forces grouping by all four demographic columns for SRR queries, so each detail row
            ' is one stratum.
            If GroupByGRAC Then
                If mGenders.Count = 0 Then
                    sql.Append(Delim)
                    sql.Append("d.GenCatId")
                    Delim = ", "
                End If
                If mRaces.Count = 0 Then
                    sql.Append(Delim)
                    sql.Append("d.RaceCatId")
                    Delim = ", "
                End If
                If mAges.Count = 0 Then
                    sql.Append(Delim)
                    sql.Append("d.AgeCatId")
                    Delim = ", "
                End If
                If mCalPds.Count = 0 Then
                    sql.Append(Delim)
                    sql.Append("d.CalPdId")
                    Delim = ", "
                End If
            End If

            ' Reuses the GROUP BY list for ORDER BY: skipping the first six characters of " GROUP
            ' BY " leaves " BY ...", so " GROUP BY d.AgeCatId" becomes " ORDER BY d.AgeCatId". The
            ' axis fields are then sorted descending, which puts their NULL totals after the
            ' detail rows.
            OrderFld = " ORDER" & sql.ToString.Substring(sql.ToString.LastIndexOf(" GROUP BY ") + 6)
            If FldToAdd <> "" Then
                sql.Append(Delim)
                sql.Append(FldToAdd)
                OrderFld = OrderFld & Delim & FldToAdd & " DESC"
                Delim = ", "
            End If
            If GroupFld <> "" Then
                sql.Append(Delim)
                sql.Append(GroupFld)
                OrderFld = OrderFld & Delim & GroupFld & " DESC"
            End If
            ' WITH CUBE adds subtotal rows for every combination of the grouped columns, with NULL
            ' in the columns summed over.
            sql.Append(" WITH CUBE")
            sql.Append(OrderFld)
            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand
            cmd.CommandText = sql.ToString
            ' The timeout is 2400 seconds, forty minutes.
            cmd.CommandTimeout = 2400
            Dim ObservedReader As SqlClient.SqlDataReader = cmd.ExecuteReader
            Return ObservedReader
        End Function

        ''' <summary>
        ''' Appends a filter only when some but not all of the study's categories are selected: ids
        ''' 1 and 2 give "d.GenCatId IN (1,2)", and a single id gives "d.GenCatId = 1". Returns "
        ''' AND " after adding, otherwise the delimiter it was given.
        ''' </summary>
        Private Shared Function AddToWhereClause(ByVal Categories As SortedList, ByVal Max As Integer, ByVal Column As String, ByVal Delim As String, ByVal Clause As StringBuilder) As String
            If Categories.Count > 0 And Categories.Count < Max Then
                Clause.Append(Delim)
                Clause.Append(" ")
                Clause.Append(Column)
                If Categories.Count > 1 Then
                    Clause.Append(" IN (")
                Else
                    Clause.Append(" = ")
                End If
                Dim idDelim As String = ""
                For Each category As ICategory In Categories.Values
                    Clause.Append(idDelim)
                    Clause.Append(category.Id.ToString)
                    idDelim = ","
                Next
                If Categories.Count > 1 Then
                    Clause.Append(")")
                End If
                Delim = " AND "
            End If
            Return Delim
        End Function


        '========== PRIVATE

        Private Function GetCauses(ByVal ParentMajor As System.Decimal) As String
            ' Collects minor codes under a major cause recursively, in mAllCauses order. Causes
            ' with a negative Major and this ParentMajor add their Minor, and other causes with
            ' this ParentMajor add the codes under their own Major. For example, minors 31 and 32
            ' plus a subgroup holding 33 give "31,32,33".
            Dim minorCodes As New System.Text.StringBuilder()
            Dim delim As String = ""
            For Each cause As Cause In mAllCauses.Values
                If cause.Major < 0 And ParentMajor = cause.ParentMajor Then
                    minorCodes.Append(delim)
                    minorCodes.Append(cause.Minor)
                    delim = ","
                ElseIf ParentMajor = cause.ParentMajor Then
                    Dim subCauses As String = GetCauses(cause.Major)
                    If subCauses.Length > 0 Then
                        minorCodes.Append(delim)
                        minorCodes.Append(subCauses)
                        delim = ","
                    End If
                End If
            Next
            Return minorCodes.ToString
        End Function
    End Class
End Namespace
