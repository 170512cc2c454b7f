' Shows a Crystal Reports document in a viewer window, with paging, zoom, drill-down, search,
' print and export around it. Each constructor finds the report file under a Reports folder, loads
' it, fills its parameters and hands it to the viewer. One constructor binds the report to a
' DataSet. Another also keeps stratifier settings that the HTML export reuses later. A third
' points the report's own tables and subreports at the study database. The viewer gives no direct
' page number or count, so the form probes it by navigating while a state flag tells the Navigate
' handler to record the number. The toolbar handler, the drill handler and a polling timer all
' call one routine that enables the page buttons from those probes.
#Region " Imports "

Imports System.Reflection
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports System.IO

#End Region

Public Class ReportForm
#Region " Windows Form Designer generated code "

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    Dim lAssemblyVersion As Version = Assembly.GetExecutingAssembly.GetName.Version

    mProductVersion = lAssemblyVersion.Major.ToString & "." & lAssemblyVersion.Minor.ToString & "." & lAssemblyVersion.Revision.ToString() & " Build " & lAssemblyVersion.Build.ToString()

  End Sub

  ''' <summary>
  ''' Reads and sets the viewer's group tree. Setting it also updates the toggle button's pushed
  ''' state so the button matches the viewer.
  ''' </summary>
  Public Property DisplayGroupTree() As Boolean
    Get
      Return CrystalReportViewer1.DisplayGroupTree
    End Get
    Set(ByVal Value As Boolean)
      CrystalReportViewer1.DisplayGroupTree = Value
      btnToggle.Pushed = Value
    End Set
  End Property

  ''' <summary>
  ''' Opens a report whose data comes entirely from ds. The studyConnection and systemConnection
  ''' arguments are not read here.
  ''' </summary>
  Sub New(ByVal report As String, ByVal studyConnection As SqlConnection, ByVal systemConnection As SqlConnection, ByVal study As Objects.Study, ByVal ds As DataSet)
    Me.New()

    Dim lPath As String
    Dim lFolder As String
    Dim lReportFile As String
    Dim lReport As ReportDocument

    lPath = System.Windows.Forms.Application.StartupPath

    ' Keeps the startup path up to and including its last backslash: startup path C:\App\bin gives
    ' C:\App\ and then C:\App\Reports\ plus the report name. A path with no backslash gives an
    ' empty folder, leaving a relative Reports\ path.
    lFolder = lPath.Substring(0, lPath.LastIndexOf("\") + 1)
    lReportFile = lFolder & "Reports\" & report

    lReport = New ReportDocument
    ' The file must be loaded before the data source and parameters are set. Each parameter name
    ' must match one defined in the report file.
    lReport.Load(lReportFile)
    lReport.SetDataSource(ds)
    lReport.SetParameterValue("SoftwareVersion", mProductVersion)
    lReport.SetParameterValue("StudyDescription", study.DatabaseName)
    lReport.SetParameterValue("ImportDate", study.ImportOptions.LastModifiedDate)
    CrystalReportViewer1.ReportSource = lReport
    ' Probes the viewer once to set the page buttons for the first page, then sets the two state
    ' flags. ChangePage makes the Navigate handler ignore ordinary page moves, and Capture lets
    ' the Drill handler take over the next drill.
    UpdateNavigationButtons()

    mNavigateState = NavigateState.ChangePage
    mDrillState = DrillState.Capture
  End Sub
  ''' <summary>
  ''' Opens a stratified analysis report from ds and copies the stratifier, study and rate details
  ''' into fields, because the HTML export rebuilds its tables from mDataSet and these fields rather
  ''' than from the Crystal report. This constructor neither probes the page buttons nor sets the
  ''' state flags, so they keep their first enum values, ChangePage and Normal, and the Drill
  ''' handler does nothing for reports opened this way.
  ''' </summary>
  Sub New(ByVal report As String, ByVal studyConnection As SqlConnection, ByVal systemConnection As SqlConnection, ByVal study As Objects.Study, ByVal ds As DataSet, ByVal horizontal As String, ByVal vertical As String, ByVal horizontalUnits As String, ByVal verticalUnits As String, ByVal confidence As String, ByVal orientation As String, ByVal reportType As String, ByVal fontSize As Integer)
    Me.New()

    Dim lPath As String
    Dim lFolder As String
    Dim lReportFile As String
    Dim lReport As ReportDocument

    lPath = System.Windows.Forms.Application.StartupPath

    lFolder = lPath.Substring(0, lPath.LastIndexOf("\") + 1)
    lReportFile = lFolder & "Reports\" & report

    lReport = New ReportDocument
    lReport.Load(lReportFile)
    lReport.SetDataSource(ds)
    ' Any orientation text other than exactly "Landscape" gives portrait.
    If orientation = "Landscape" Then
      lReport.PrintOptions.PaperOrientation = PaperOrientation.Landscape
    Else
      lReport.PrintOptions.PaperOrientation = PaperOrientation.Portrait
    End If
    lReport.SetParameterValue("SoftwareVersion", mProductVersion)
    lReport.SetParameterValue("ImportDate", study.ImportOptions.LastModifiedDate)
    lReport.SetParameterValue("StudyDescription", study.DatabaseName)
    lReport.SetParameterValue("VerticalStratifier", vertical)
    lReport.SetParameterValue("VerticalUnits", verticalUnits)
    lReport.SetParameterValue("HorizontalStratifier", horizontal)
    lReport.SetParameterValue("HorizontalUnits", horizontalUnits)
    lReport.SetParameterValue("ConfidenceLimit", confidence)
    lReport.SetParameterValue("FontSize", fontSize)
    lReport.SetParameterValue("ReportType", reportType)
    ' Uses the same "Description (DatabaseName)" label that is stored in mRates for the HTML
    ' header.
    lReport.SetParameterValue("RateSet", study.RateSet.Description & " (" & study.RateSet.DatabaseName & ")")
    ' Adds an HTML choice to the export dialog only for this kind of report. The toolbar handler
    ' writes HTML when FilterIndex is 5.
    dlgExportFile.Filter &= "|HTML (*.htm)|*.htm"
    mDataSet = ds
    mVerticalStratifier = vertical
    ' Units are appended only when they are not the literal "()", so "Age" with "(years)" becomes
    ' "Age (years)", while units given as "()" leave just "Age". A blank horizontal stratifier
    ' later selects the list export instead of the grid.
    If verticalUnits <> "()" Then
      mVerticalStratifier &= " " & verticalUnits
    End If
    mHorizontalStratifier = horizontal
    If horizontalUnits <> "()" Then
      mHorizontalStratifier &= " " & horizontalUnits
    End If
    mStudy = study.DatabaseName
    mReportType = reportType
    mImportDate = study.ImportOptions.LastModifiedDate
    mRates = study.RateSet.Description & " (" & study.RateSet.DatabaseName & ")"
    mConfidence = confidence

    CrystalReportViewer1.ReportSource = lReport
  End Sub
  ''' <summary>
  ''' Writes the cross-tabulated HTML form of the report: one table per page header and disease
  ''' header, one row per vertical category and one column per horizontal category. It walks
  ''' mDataSet's first table strictly in order, so rows must be sorted by page, disease and vertical
  ''' index, and each vertical category must carry the horizontal categories in the same order.
  ''' </summary>
  Private Sub ExportGridHTML(ByVal writer As TextWriter)
    Dim lCol As Integer
    Dim lRow As Integer
    Dim lVerticalIndex As Integer
    Dim lPageHeader As String
    Dim lDiseaseHeader As String
    Dim lPreviousDisease As String
    Dim lTable As DataTable

    ' Row 0 is read before any count check, so the table must hold at least one row.
    lTable = mDataSet.Tables(0)

    ' Counts the leading rows that share the first row's VerticalIndex to get the column count. If
    ' rows 0 to 2 have index 1 and row 3 has index 2, the loop stops at lRow 3 and lCol becomes 3.
    lRow = 0
    lVerticalIndex = CType(lTable.Rows(lRow).Item("VerticalIndex"), Integer)
    While lRow < lTable.Rows.Count
      If lTable.Rows(lRow).Item("VerticalIndex") <> lVerticalIndex Then
        Exit While
      End If
      lVerticalIndex = CType(lTable.Rows(lRow).Item("VerticalIndex"), Integer)
      lRow += 1
    End While
    lCol = lRow
    writer.Write("<html><head><title>NORBETOR Life Table Analysis System</title></head><body>")
    writer.Write("<p align=center>NORBETOR Life Table Analysis System</p>")
    writer.Write("<center>LTAS.NET Version ")
    writer.Write(mProductVersion)
    writer.Write("</center>")

    ' Report types other than these four get no title line.
    Select Case mReportType
      Case "PY"
        writer.Write("<p align=center>Distribution of Person Years</p>")
      Case "SMR"
        writer.Write("<p align=center>Standardized Mortality Ratio</p>")
      Case "PMR"
        writer.Write("<p align=center>Proportionate Mortality Ratio</p>")
      Case "SRR"
        writer.Write("<p align=center>Standardized Rate Ratio</p>")
    End Select
    writer.Write("<center>Reference Rate Set: ")
    writer.Write(mRates)
    writer.Write("</center>")
    writer.Write("<center>Study: ")
    writer.Write(mStudy)
    writer.Write("</center>")
    writer.Write("<center>Report Generated: ")
    writer.Write(DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString)
    writer.Write("</center>")
    writer.Write("<center>Cohort Imported: ")
    writer.Write(mImportDate.ToShortDateString & " " & mImportDate.ToShortTimeString)
    writer.Write("</center>")
    lRow = 0
    ' Each pass writes one table for a run of rows with the same page header and, except for PY,
    ' the same disease header. PY reports have no disease column, so both disease strings stay
    ' empty and only the page header splits tables.
    While lRow < lTable.Rows.Count
      lPageHeader = CType(lTable.Rows(lRow).Item("PageHeader"), String)
      lDiseaseHeader = ""
      lPreviousDisease = ""
      If mReportType <> "PY" Then
        lDiseaseHeader = CType(lTable.Rows(lRow).Item("DiseaseHeader"), String)
        lPreviousDisease = lDiseaseHeader
      End If
      writer.Write("<p align=center>&nbsp;")
      writer.Write(lPageHeader)
      writer.Write("<br>")
      writer.Write(lDiseaseHeader)
      writer.WriteLine("</p>")
      writer.WriteLine("<table border=1 cellspacing=0 cellpadding=1 align=center>")
      writer.Write("<tr><th>")
      writer.Write(mVerticalStratifier)
      ' The horizontal stratifier heading spans all lCol data columns.
      writer.Write("</th><th colspan=""")
      writer.Write(lCol)
      writer.Write(""">")
      writer.Write(mHorizontalStratifier)
      writer.WriteLine("</th></tr>")
      writer.Write("<tr>")
      writer.Write("<td align=right>")
      ' This first header cell labels the lines stacked inside each data cell, in the same order
      ' the value cases below write them.
      Select Case mReportType
        Case "PY"
          writer.Write("&nbsp;")
        Case "SMR"
          writer.Write("Observed<br>Expected<br>SMR<br>")
          writer.Write(mConfidence)
        Case "PMR"
          writer.Write("Observed<br>Expected<br>PMR<br>")
          writer.Write(mConfidence)
        Case "SRR"
          writer.Write("Observed<br>Person Years<br>SRR<br>")
          writer.Write(mConfidence)
      End Select
      writer.Write("</td>")
      ' Reuses lCol as the loop counter. The upper bound lCol - 1 is taken once at loop start, and
      ' on exit lCol is back at the column count, so later tables still span the same width. The
      ' headings come from rows lRow to lRow + lCol - 1, the current vertical category's rows.
      For lCol = 0 To lCol - 1
        writer.Write("<th>")
        writer.Write(lTable.Rows(lCol + lRow).Item("HorizontalCategory"))
        writer.Write("</th>")
      Next
      writer.WriteLine("</tr>")
      ' Writes one table row per vertical category until the page header changes or the disease
      ' header read after the previous row differs.
      While (lTable.Rows(lRow).Item("PageHeader") = lPageHeader) And (lPreviousDisease = lDiseaseHeader)
        Dim lPersonYears As Double
        Dim lObserved As Long
        Dim lExpected As Double
        Dim lRatio As Double
        Dim lLowerCI As Double
        Dim lUpperCI As Double
        Dim lSignificance As String
        Dim lSRR As Long
        Dim lNotes As String
        Dim lLCLPct As Double
        Dim lUCLPct As Double

        lVerticalIndex = CType(lTable.Rows(lRow).Item("VerticalIndex"), Integer)
        writer.Write("<tr>")
        writer.Write("<th>")
        writer.Write(lTable.Rows(lRow).Item("VerticalCategory"))
        writer.Write("</th>")
        ' Consumes every consecutive row with this VerticalIndex, writing one cell per row.
        While lTable.Rows(lRow).Item("VerticalIndex") = lVerticalIndex
          writer.Write("<td align=""right"">")
          Select Case mReportType
            Case "PY"
              lPersonYears = CType(lTable.Rows(lRow).Item("PersonYears"), Double)
              writer.Write(FormatNumber(lPersonYears, 2))
            Case "SMR", "PMR"
              lObserved = CType(lTable.Rows(lRow).Item("Observed"), Long)
              writer.Write(lObserved)
              writer.Write("<br>")
              lExpected = CType(lTable.Rows(lRow).Item("Expected"), Double)
              writer.Write(FormatNumber(lExpected, 4))
              writer.Write("<br>")
              lSignificance = CType(lTable.Rows(lRow).Item("Significance"), String)
              lRatio = CType(lTable.Rows(lRow).Item("Ratio"), Double)
              ' An observed count with zero expected prints infinity instead of the ratio, and
              ' zero observed with zero expected leaves the line blank. The same test decides the
              ' confidence interval line below.
              If lObserved > 0 And lExpected = 0 Then
                writer.Write("infinity")
              ElseIf lObserved = 0 And lExpected = 0 Then
                writer.Write("&nbsp;")
              Else
                writer.Write((FormatNumber(lRatio, 2) & lSignificance))
              End If
              writer.Write("<br>")
              lLowerCI = CType(lTable.Rows(lRow).Item("LowerCI"), Double)
              lUpperCI = CType(lTable.Rows(lRow).Item("UpperCI"), Double)
              If lObserved > 0 And lExpected = 0 Then
                writer.Write("infinity")
              ElseIf lObserved = 0 And lExpected = 0 Then
                writer.Write("&nbsp;")
              Else
                writer.Write("(")
                writer.Write(FormatNumber(lLowerCI, 2))
                writer.Write(",")
                writer.Write(FormatNumber(lUpperCI, 2))
                writer.Write(")")
              End If
            Case "SRR"
              ' For SRR, a negative Observed value means blank. PersonYears and Ratio are read as
              ' preformatted text rather than numbers.
              lSRR = CType(lTable.Rows(lRow).Item("Observed"), Long)
              If lSRR < 0 Then
                writer.Write("&nbsp;")
              Else
                writer.Write(lSRR)
              End If
              writer.Write("<br>")
              lNotes = CType(lTable.Rows(lRow).Item("PersonYears"), String)
              writer.Write(lNotes)
              writer.Write("<br>")
              lNotes = CType(lTable.Rows(lRow).Item("Ratio"), String)
              writer.Write(lNotes)
              writer.Write("<br>")
              lLCLPct = CType(lTable.Rows(lRow).Item("LowerCI"), Double)
              lUCLPct = CType(lTable.Rows(lRow).Item("UpperCI"), Double)
              If lLCLPct = -3 Then ' Some divide by zero
                writer.Write("&plusmn;")
                ' In the -3 case, the Significance column supplies the text after the plus-minus
                ' sign.
                writer.Write(lTable.Rows(lRow).Item("Significance"))
              ElseIf lLCLPct = -2 Then ' Not a number
                writer.Write("NR")
              ElseIf lLCLPct = -1 Then ' blank
                writer.Write("&nbsp;")
              Else
                writer.Write("(")
                writer.Write(FormatNumber(lLCLPct, 2))
                writer.Write(",")
                writer.Write(FormatNumber(lUCLPct, 2))
                writer.Write(")")
              End If
          End Select
          writer.Write("</td>")
          lRow += 1
          ' Stops at the last row so the VerticalIndex test never reads past the table. The
          ' enclosing loops check the same count and end too.
          If lRow = lTable.Rows.Count Then
            Exit While
          End If
        End While
        writer.WriteLine("</tr>")
        If lRow = lTable.Rows.Count Then
          Exit While
        End If
        ' Reads the next row's disease header so the enclosing loop ends the table when it
        ' changes.
        If mReportType <> "PY" Then
          lPreviousDisease = CType(lTable.Rows(lRow).Item("DiseaseHeader"), String)
        End If
      End While
      writer.WriteLine("</table>")
    End While
    ' This footnote explains the * and ** markers that arrive in the Significance column after SMR
    ' and PMR ratios.
    If mReportType = "SMR" Or mReportType = "PMR" Then
      writer.Write("<p align=center>* Two-Sided P < 0.05&nbsp;&nbsp;&nbsp;&nbsp;** Two-Sided P < 0.01</p>")
    End If
    writer.Write("</body></html>")
  End Sub
  ''' <summary>
  ''' Writes the one-dimensional HTML form used when there is no horizontal stratifier: one table
  ''' per page and disease header, with one table row per data row. PY rows show category and person
  ''' years. SMR and PMR rows show identifiers, category, observed, expected, ratio with marker, and
  ''' confidence limits, with no special case for zero expected values. Other report types get only
  ''' headers and empty tables.
  ''' </summary>
  Private Sub ExportListHTML(ByVal writer As TextWriter)
    Dim lRow As Integer
    Dim lPageHeader As String
    Dim lDiseaseHeader As String
    Dim lPreviousDisease As String
    Dim lTable As DataTable

    lTable = mDataSet.Tables(0)

    lRow = 0
    writer.Write("<html><head><title>NORBETOR Life Table Analysis System</title></head><body>")
    writer.Write("<p align=center>NORBETOR Life Table Analysis System</p>")
    writer.Write("<center>LTAS.NET Version ")
    writer.Write(mProductVersion)
    writer.Write("</center>")

    Select Case mReportType
      Case "PY"
        writer.Write("<p align=center>Distribution of Person Years</p>")
      Case "SMR"
        writer.Write("<p align=center>Standardized Mortality Ratio</p>")
      Case "PMR"
        writer.Write("<p align=center>Proportionate Mortality Ratio</p>")
    End Select
    writer.Write("<center>Reference Rate Set: ")
    writer.Write(mRates)
    writer.Write("</center>")
    writer.Write("<center>Study: ")
    writer.Write(mStudy)
    writer.Write("</center>")
    writer.Write("<center>Report Generated: ")
    writer.Write(DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString)
    writer.Write("</center>")
    writer.Write("<center>Cohort Imported: ")
    writer.Write(mImportDate.ToShortDateString & " " & mImportDate.ToShortTimeString)
    writer.Write("</center>")
    lRow = 0
    ' The count is checked before any row is read, so an empty table gives a page with headers and
    ' footer only.
    While lRow < lTable.Rows.Count()
      Dim lPersonYears As Double
      Dim lObserved As Long
      Dim lExpected As Double
      Dim lRatio As Double
      Dim lLowerCI As Double
      Dim lUpperCI As Double
      Dim lSignificance As String

      lPageHeader = CType(lTable.Rows(lRow).Item("PageHeader"), String)
      lDiseaseHeader = ""
      lPreviousDisease = ""
      If mReportType <> "PY" Then
        lDiseaseHeader = CType(lTable.Rows(lRow).Item("DiseaseHeader"), String)
        lPreviousDisease = lDiseaseHeader
      End If
      writer.Write("<p align=center>&nbsp;")
      writer.Write(lPageHeader)
      writer.Write("<br>")
      writer.Write(lDiseaseHeader)
      writer.WriteLine("</p>")
      writer.WriteLine("<table border=1 cellspacing=0 cellpadding=1 align=center>")
      Select Case mReportType
        Case "PY"
          writer.Write("<tr><th>")
          writer.Write(mVerticalStratifier)
          writer.Write("</th><th>Person Years</th></tr>")
        Case "SMR", "PMR"
          writer.Write("<tr>")
          ' A "Cause" stratifier gets separate Major and Minor columns, filled from VerticalID and
          ' HorizontalID. Header cells and row cells must stay in step.
          If mVerticalStratifier.Trim = "Cause" Then
            writer.Write("<th>Major</th><th>Minor</th><th>")
          Else
            writer.Write("<th>Category</th><th>")
          End If
          writer.Write(mVerticalStratifier)
          writer.Write("</th><th>Observed</th><th>Expected</th><th>")
          writer.Write(mReportType)
          writer.Write("</th><th colspan=2>")
          writer.Write(mConfidence)
          writer.Write("<br>Lower&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Upper</th></tr>")
      End Select
      ' Rows stay in the current table while both the page header and the disease header read
      ' after the previous row are unchanged.
      While (lTable.Rows(lRow).Item("PageHeader") = lPageHeader) And (lPreviousDisease = lDiseaseHeader)
        Select Case mReportType
          Case "PY"
            writer.Write("<tr><td>")
            writer.Write(lTable.Rows(lRow).Item("VerticalCategory"))
            writer.Write("</td><td align=right>")
            lPersonYears = CType(lTable.Rows(lRow).Item("PersonYears"), Double)
            writer.Write(FormatNumber(lPersonYears, 2))
            writer.Write("</td></tr>")
          Case "SMR", "PMR"
            writer.Write("<tr>")
            If mVerticalStratifier.Trim <> "Cause" Then
              writer.Write("<td>&nbsp;")
              ' A zero identifier leaves the cell empty. Non-Cause stratifiers show only
              ' VerticalID in the single Category column.
              If lTable.Rows(lRow).Item("VerticalID") <> 0 Then
                writer.Write(lTable.Rows(lRow).Item("VerticalID"))
              End If
            Else
              writer.Write("<td align=right>&nbsp;")
              If lTable.Rows(lRow).Item("VerticalID") <> 0 Then
                writer.Write(lTable.Rows(lRow).Item("VerticalID"))
              End If
              writer.Write("</td><td align=right>&nbsp;")
              If lTable.Rows(lRow).Item("HorizontalID") <> 0 Then
                writer.Write(lTable.Rows(lRow).Item("HorizontalID"))
              End If
            End If
            writer.Write("</td><td>")
            writer.Write(lTable.Rows(lRow).Item("VerticalCategory"))
            writer.Write("</td><td align=right>")
            lObserved = CType(lTable.Rows(lRow).Item("Observed"), Long)
            writer.Write(lObserved)
            writer.Write("</td><td align=right>")
            lExpected = CType(lTable.Rows(lRow).Item("Expected"), Double)
            writer.Write(FormatNumber(lExpected, 4))
            writer.Write("</td><td align=right>")
            lSignificance = CType(lTable.Rows(lRow).Item("Significance"), String)
            lRatio = CType(lTable.Rows(lRow).Item("Ratio"), Double)
            writer.Write((FormatNumber(lRatio, 2) & lSignificance))
            writer.Write("</td><td align=right>")
            lLowerCI = CType(lTable.Rows(lRow).Item("LowerCI"), Double)
            lUpperCI = CType(lTable.Rows(lRow).Item("UpperCI"), Double)
            writer.Write(FormatNumber(lLowerCI, 2))
            writer.Write("</td><td align=right>")
            writer.Write(FormatNumber(lUpperCI, 2))
            writer.Write("</td></tr>")
        End Select

        ' Moves on one data row per table row and stops at the end, so the loop condition never
        ' reads past the table.
        lRow += 1
        If lRow = lTable.Rows.Count Then
          Exit While
        End If
        If mReportType <> "PY" Then
          lPreviousDisease = CType(lTable.Rows(lRow).Item("DiseaseHeader"), String)
        End If
      End While
      writer.WriteLine("</table>")
    End While

    If mReportType = "SMR" Or mReportType = "PMR" Then
      writer.Write("<p align=center>* Two-Sided P < 0.05&nbsp;&nbsp;&nbsp;&nbsp;** Two-Sided P < 0.01</p>")
    End If
    writer.Write("</body></html>")
  End Sub
  ''' <summary>
  ''' Opens a report that queries the database itself rather than a DataSet. Each table in the main
  ''' report, and in each subreport found in its sections, is pointed at studyConnection's database
  ''' on the .\LTASServer instance, keeping the table's other logon details. The systemConnection
  ''' argument is not read.
  ''' </summary>
  Sub New(ByVal report As String, ByVal studyConnection As SqlConnection, ByVal systemConnection As SqlConnection, ByVal study As Objects.Study)
    Me.New()

    Dim lPath As String
    Dim lFolder As String
    Dim lReportFile As String
    Dim lReport As ReportDocument

    lPath = System.Windows.Forms.Application.StartupPath

    lFolder = lPath.Substring(0, lPath.LastIndexOf("\") + 1)
    lReportFile = lFolder & "Reports\" & report

    lReport = New ReportDocument
    lReport.Load(lReportFile)
    lReport.SetParameterValue("SoftwareVersion", mProductVersion)
    lReport.SetParameterValue("ImportDate", study.ImportOptions.LastModifiedDate)
    lReport.SetParameterValue("StudyDescription", study.DatabaseName)
    Dim Table As CrystalDecisions.CrystalReports.Engine.Table
    For Each Table In lReport.Database.Tables
      Dim logonInfo As CrystalDecisions.Shared.TableLogOnInfo = Table.LogOnInfo
      logonInfo.ConnectionInfo.DatabaseName = studyConnection.Database
      logonInfo.ConnectionInfo.ServerName = ".\LTASServer"
      Table.ApplyLogOnInfo(logonInfo)

      ' Strips everything up to and including ".dbo." from the table location so the table is
      ' named without the database stored in the file. "OldStudy.dbo.Person" becomes "Person", and
      ' a location without ".dbo." is left as it is.
      If Not Table.Location.IndexOf(".dbo.") = -1 Then
        Table.Location = Table.Location.Substring(Table.Location.IndexOf(".dbo.") + 5)
      End If
    Next

    Dim lSections As Sections
    lSections = lReport.ReportDefinition.Sections
    Dim lSection As CrystalDecisions.CrystalReports.Engine.Section
    ' Subreports carry their own table lists, so each subreport object in every section is opened
    ' and rebound the same way as the main report's tables.
    For Each lSection In lSections
      Dim lObjects As ReportObjects
      lObjects = lSection.ReportObjects
      Dim lObject As ReportObject
      For Each lObject In lObjects
        If lObject.Kind = ReportObjectKind.SubreportObject Then
          Dim ASubreport As SubreportObject
          ASubreport = CType(lObject, SubreportObject)
          Dim lNewReport As ReportDocument
          lNewReport = ASubreport.OpenSubreport(ASubreport.SubreportName)
          Dim Table1 As CrystalDecisions.CrystalReports.Engine.Table
          For Each Table1 In lNewReport.Database.Tables
            Dim logonInfo As CrystalDecisions.Shared.TableLogOnInfo = Table1.LogOnInfo
            logonInfo.ConnectionInfo.DatabaseName = studyConnection.Database
            logonInfo.ConnectionInfo.ServerName = ".\LTASServer"
            Table1.ApplyLogOnInfo(logonInfo)
            Dim dbo As Integer
            dbo = Table1.Location.IndexOf(".dbo.")
            If Not dbo = -1 Then
              Table1.Location = Table1.Location.Substring(dbo + 5)
            End If
          Next
        End If
      Next
    Next

    CrystalReportViewer1.ReportSource = lReport
    UpdateNavigationButtons()

    mNavigateState = NavigateState.ChangePage
    mDrillState = DrillState.Capture
  End Sub
#End Region

  ''' <summary>
  ''' Tells the Navigate handler whether a page move is a probe for the current page, a probe for
  ''' the page count, or a real change.
  ''' </summary>
  Private mNavigateState As NavigateState
  ''' <summary>
  ''' When set to Capture, the Drill handler performs the drill itself. It is switched to Normal
  ''' while that drill runs.
  ''' </summary>
  Private mDrillState As DrillState
  ''' <summary>
  ''' Filled by the Navigate handler during GetCurrentPageNumber and GetPageCount, and read right
  ''' after those probes.
  ''' </summary>
  Private mCurrentPage As Integer
  Private mPageCount As Integer
  ''' <summary>
  ''' Holds the view index seen at the last button update. The timer compares against it to notice
  ''' view switches.
  ''' </summary>
  Private mCurrentView As Integer
  ''' <summary>
  ''' These fields hold the data, labels and report type for the HTML exports. Only the
  ''' stratified-report constructor fills them.
  ''' </summary>
  Private mDataSet As DataSet
  Private mVerticalStratifier As String
  Private mHorizontalStratifier As String
  Private mRates As String
  Private mStudy As String
  Private mImportDate As DateTime
  Private mReportType As String
  Private mConfidence As String
  Private mProductVersion As String

  Private Sub mi100Pct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mi100Pct.Click
    CrystalReportViewer1.Zoom(100)
  End Sub
  Private Sub miPageWidth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miPageWidth.Click
    ' The viewer treats 1 as fit page width and 2 as fit whole page, not as percentages.
    CrystalReportViewer1.Zoom(1)
  End Sub
  Private Sub miWholePage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miWholePage.Click
    CrystalReportViewer1.Zoom(2)
  End Sub
  Private Sub miCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miCustomize.Click
    Dim lForm As New ReportZoomForm
    Dim lResult As DialogResult

    lResult = lForm.ShowDialog()
    ' Cancelling the dialog leaves the zoom unchanged.
    If lResult = DialogResult.Cancel Then Return

    CrystalReportViewer1.Zoom(lForm.ZoomFactor)
  End Sub
  Private Sub mi150Pct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mi150Pct.Click
    CrystalReportViewer1.Zoom(150)
  End Sub
  Private Sub mi200Pct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mi200Pct.Click
    CrystalReportViewer1.Zoom(200)
  End Sub
  Private Sub mi25Pct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mi25Pct.Click
    CrystalReportViewer1.Zoom(25)
  End Sub
  Private Sub mi300Pct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mi300Pct.Click
    CrystalReportViewer1.Zoom(300)
  End Sub
  Private Sub mi400Pct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mi400Pct.Click
    CrystalReportViewer1.Zoom(400)
  End Sub
  Private Sub mi50Pct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mi50Pct.Click
    CrystalReportViewer1.Zoom(50)
  End Sub
  Private Sub mi75Pct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mi75Pct.Click
    CrystalReportViewer1.Zoom(75)
  End Sub
  ''' <summary>
  ''' Only the two probe states act here; in ChangePage the navigation passes through. A probe
  ''' records the page number and sets Handled, which cancels the probe move so the visible page
  ''' stays where it was.
  ''' </summary>
  Private Sub CrystalReportViewer1_Navigate(ByVal source As Object, ByVal e As NavigateEventArgs) Handles CrystalReportViewer1.Navigate
    If mNavigateState = NavigateState.GetCurrentPage Then
      mCurrentPage = e.CurrentPageNumber
      e.Handled = True
    ElseIf mNavigateState = NavigateState.GetPageCount Then
      mPageCount = e.NewPageNumber
      e.Handled = True
    End If
  End Sub
  ''' <summary>
  ''' Performs the drill itself so the page buttons can be updated for the new view. The state
  ''' becomes Normal first, so any Drill event raised while drilling falls through instead of
  ''' drilling again. Capture is restored afterwards.
  ''' </summary>
  Private Sub CrystalReportViewer1_Drill(ByVal source As Object, ByVal e As DrillEventArgs) Handles CrystalReportViewer1.Drill
    If mDrillState = DrillState.Capture Then
      mDrillState = DrillState.Normal
      Dim lNodeID As TotallerNodeID
      ' The group path has a single element, converted from e.NewGroupPath.
      Dim lPath(0) As Integer
      lNodeID = New TotallerNodeID
      lNodeID.GroupLevel = e.NewGroupLevel
      lNodeID.GroupName = e.NewGroupName
      lNodeID.GroupNamePath = e.NewGroupNamePath
      lNodeID.GroupPath = lPath
      lNodeID.GroupPath(0) = CInt(e.NewGroupPath)
      CrystalReportViewer1.DrillDownOnGroup(lNodeID)
      UpdateNavigationButtons()
      mDrillState = DrillState.Capture
    End If
  End Sub

  ''' <summary>
  ''' Enables First and Prior only above page 1, and Next and Last only below the page count. Close
  ''' is enabled only when a view after the main report view, index 0, is active. Each call probes
  ''' the viewer twice by navigation.
  ''' </summary>
  Private Sub UpdateNavigationButtons()
    Dim iCurPage As Integer

    mCurrentView = CrystalReportViewer1.ActiveViewIndex
    iCurPage = GetCurrentPageNumber()

    If iCurPage > 1 Then
      btnPriorPage.Enabled = True
    Else
      btnPriorPage.Enabled = False
    End If
    btnFirstPage.Enabled = btnPriorPage.Enabled
    If iCurPage < GetPageCount() Then
      btnNextPage.Enabled = True
    Else
      btnNextPage.Enabled = False
    End If
    btnLastPage.Enabled = btnNextPage.Enabled

    ' Enable or disable the Close button
    If CrystalReportViewer1.ActiveViewIndex > 0 Then
      btnClose.Enabled = True
    Else
      btnClose.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Asks the viewer for the next page while the state is GetCurrentPage, so the Navigate handler
  ''' records the page being left and cancels the move. The state is reset to ChangePage before
  ''' returning so later user navigation is not swallowed. mCurrentPage is read right after the
  ''' call, so the handler must have run by then.
  ''' </summary>
  Private Function GetCurrentPageNumber() As Integer
    mNavigateState = NavigateState.GetCurrentPage
    CrystalReportViewer1.ShowNextPage()
    mNavigateState = NavigateState.ChangePage
    Return mCurrentPage
  End Function

  ''' <summary>
  ''' Runs the same probe with ShowLastPage. The target page number of that move is the last page,
  ''' which is taken as the page count.
  ''' </summary>
  Private Function GetPageCount() As Integer
    mNavigateState = NavigateState.GetPageCount
    CrystalReportViewer1.ShowLastPage()
    mNavigateState = NavigateState.ChangePage
    Return mPageCount
  End Function

  Private Sub tbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
    If e.Button Is btnFirstPage Then
      CrystalReportViewer1.ShowFirstPage()
      UpdateNavigationButtons()
    ElseIf e.Button Is btnPriorPage Then
      CrystalReportViewer1.ShowPreviousPage()
      UpdateNavigationButtons()
    ElseIf e.Button Is btnNextPage Then
      CrystalReportViewer1.ShowNextPage()
      UpdateNavigationButtons()
    ElseIf e.Button Is btnLastPage Then
      CrystalReportViewer1.ShowLastPage()
      UpdateNavigationButtons()
    ElseIf e.Button Is btnGotoPage Then
      Dim form As ReportGotoForm
      Dim result As DialogResult

      form = New ReportGotoForm
      result = form.ShowDialog
      ' Any result other than Cancel jumps to the page chosen in the dialog.
      If Not result = DialogResult.Cancel Then
        CrystalReportViewer1.ShowNthPage(form.GotoPage)
        UpdateNavigationButtons()
      End If
    ElseIf e.Button Is btnClose Then
      ' Closes the active view. This button is enabled only for views after the main one.
      CrystalReportViewer1.CloseView(Nothing)
      UpdateNavigationButtons()
    ElseIf e.Button Is btnPrintReport Then
      CrystalReportViewer1.PrintReport()
    ElseIf e.Button Is btnExport Then
      Dim result As DialogResult
      Dim lReport As ReportDocument

      dlgExportFile.FileName = String.Empty
      result = dlgExportFile.ShowDialog
      ' FilterIndex starts at 1 and follows the order of the dialog's filter entries.
      If result = DialogResult.OK Then
        lReport = CType(CrystalReportViewer1.ReportSource, ReportDocument)
        Select Case dlgExportFile.FilterIndex
          ' Entries 1 to 4 use the Crystal exporter. Entry 5 is the HTML choice appended by the
          ' stratified-report constructor.
          Case 1 : lReport.ExportToDisk(ExportFormatType.PortableDocFormat, dlgExportFile.FileName)
          Case 2 : lReport.ExportToDisk(ExportFormatType.Excel, dlgExportFile.FileName)
          Case 3 : lReport.ExportToDisk(ExportFormatType.WordForWindows, dlgExportFile.FileName)
          Case 4 : lReport.ExportToDisk(ExportFormatType.RichText, dlgExportFile.FileName)
          Case 5
            Dim lWriter As TextWriter

            lWriter = New StreamWriter(dlgExportFile.FileName)
            Try
              ' A non-blank horizontal stratifier selects the grid layout; otherwise the list
              ' layout is used.
              If mHorizontalStratifier.Trim.Length > 0 Then
                ExportGridHTML(lWriter)
              Else
                ExportListHTML(lWriter)
              End If
            Finally
              ' Closing in Finally flushes and releases the file even when an export step throws.
              lWriter.Close()
            End Try
        End Select
      End If
    ElseIf e.Button Is btnToggle Then
      CrystalReportViewer1.DisplayGroupTree = Not CrystalReportViewer1.DisplayGroupTree
    ElseIf e.Button Is btnSearch Then
      Dim form As ReportSearchForm

      form = New ReportSearchForm(CrystalReportViewer1)
      form.ShowDialog()
    End If
  End Sub

  ''' <summary>
  ''' Polls for view switches made in the viewer itself, which no other handler here sees. Buttons
  ''' are refreshed only when the active view index differs from the one last recorded.
  ''' </summary>
  Private Sub timerMonitor_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerMonitor.Tick
    If Not CrystalReportViewer1.ActiveViewIndex = mCurrentView Then
      UpdateNavigationButtons()
    End If
  End Sub

  ''' <summary>
  ''' ChangePage is the resting state. The other two are set only for the span of one probe call.
  ''' </summary>
  Private Enum NavigateState
    ChangePage
    GetCurrentPage
    GetPageCount
  End Enum

  'This can be used to track how the report is being drilled down.
  Private Enum DrillState
    Normal
    ''' <summary>
    ''' Capture is the state the DataSet and database constructors set after loading.
    ''' </summary>
    Capture
  End Enum
End Class
