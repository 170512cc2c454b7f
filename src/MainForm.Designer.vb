Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents mOpenStudyDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mNewStudyDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents miTools_ViewRateSet As System.Windows.Forms.MenuItem
    Friend WithEvents miTools_Separator As System.Windows.Forms.MenuItem
    Friend WithEvents miExport_ObservedDiagnosis As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents miFile_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents miFile_Open As System.Windows.Forms.MenuItem
    Friend WithEvents miFile_New As System.Windows.Forms.MenuItem
    Friend WithEvents miImport As System.Windows.Forms.MenuItem
    Friend WithEvents miReport_ImportSpecs As System.Windows.Forms.MenuItem
    Friend WithEvents miReport_CohortSumm As System.Windows.Forms.MenuItem
    Friend WithEvents miReport_FileSumm As System.Windows.Forms.MenuItem
    Friend WithEvents miReport_Exceptions As System.Windows.Forms.MenuItem
    Friend WithEvents miImport_Wizard As System.Windows.Forms.MenuItem
    Friend WithEvents miImportData As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents miHelp_Index As System.Windows.Forms.MenuItem
    Friend WithEvents miHelp_Search As System.Windows.Forms.MenuItem
    Friend WithEvents miHelp_Contents As System.Windows.Forms.MenuItem
    Friend WithEvents miHelp_About As System.Windows.Forms.MenuItem
    Friend WithEvents miFile As System.Windows.Forms.MenuItem
    Friend WithEvents miReport_ExceptionsByType As System.Windows.Forms.MenuItem
    Friend WithEvents miStratifyData As System.Windows.Forms.MenuItem
    Friend WithEvents miStratify_Wizard As System.Windows.Forms.MenuItem
    Friend WithEvents miStratify As System.Windows.Forms.MenuItem
    Friend WithEvents miStratify_Reports As System.Windows.Forms.MenuItem
    Friend WithEvents miReports_PCD As System.Windows.Forms.MenuItem
    Friend WithEvents miReports_StratifyOptions As System.Windows.Forms.MenuItem
    Friend WithEvents miReports_StratifySummary As System.Windows.Forms.MenuItem
    Friend WithEvents miAnalyze As System.Windows.Forms.MenuItem
    Friend WithEvents miAnalyze_Wizard As System.Windows.Forms.MenuItem
    Friend WithEvents miAnalyze_Reports As System.Windows.Forms.MenuItem
    Friend WithEvents miAnalyze_Modify As System.Windows.Forms.MenuItem
    Friend WithEvents miFile_Export As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mExportSettingsDialog As SaveFileDialog
    Friend WithEvents miStratify_Rejects As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents miExport_Exceptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents miExport_Numerator As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents miExport_Rejects As System.Windows.Forms.MenuItem
    Friend WithEvents miExport_PersonalCumulative As System.Windows.Forms.MenuItem
    Friend WithEvents miFile_Close As System.Windows.Forms.MenuItem
    Friend WithEvents miExport_ObservedDeaths As System.Windows.Forms.MenuItem
    Friend WithEvents miTools As System.Windows.Forms.MenuItem
    Friend WithEvents miTools_ComparePC As System.Windows.Forms.MenuItem
    Friend WithEvents miTools_ExportPC As System.Windows.Forms.MenuItem
    Friend WithEvents miTools_ImportCauseMapSet As System.Windows.Forms.MenuItem
    Friend WithEvents miTools_ImportRateSet As System.Windows.Forms.MenuItem
    Friend WithEvents miFile_LastSeparator As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.mMainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.miFile = New System.Windows.Forms.MenuItem()
        Me.miFile_New = New System.Windows.Forms.MenuItem()
        Me.miFile_Open = New System.Windows.Forms.MenuItem()
        Me.miFile_Close = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.miFile_Export = New System.Windows.Forms.MenuItem()
        Me.miFile_LastSeparator = New System.Windows.Forms.MenuItem()
        Me.miFile_Exit = New System.Windows.Forms.MenuItem()
        Me.miImportData = New System.Windows.Forms.MenuItem()
        Me.miImport_Wizard = New System.Windows.Forms.MenuItem()
        Me.miImport = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.miReport_ImportSpecs = New System.Windows.Forms.MenuItem()
        Me.miReport_CohortSumm = New System.Windows.Forms.MenuItem()
        Me.miReport_FileSumm = New System.Windows.Forms.MenuItem()
        Me.miReport_Exceptions = New System.Windows.Forms.MenuItem()
        Me.miReport_ExceptionsByType = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.miExport_Exceptions = New System.Windows.Forms.MenuItem()
        Me.miExport_ObservedDeaths = New System.Windows.Forms.MenuItem()
        Me.miStratifyData = New System.Windows.Forms.MenuItem()
        Me.miStratify_Wizard = New System.Windows.Forms.MenuItem()
        Me.miStratify = New System.Windows.Forms.MenuItem()
        Me.miStratify_Reports = New System.Windows.Forms.MenuItem()
        Me.miReports_StratifyOptions = New System.Windows.Forms.MenuItem()
        Me.miReports_StratifySummary = New System.Windows.Forms.MenuItem()
        Me.miReports_PCD = New System.Windows.Forms.MenuItem()
        Me.miStratify_Rejects = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.miExport_Numerator = New System.Windows.Forms.MenuItem()
        Me.miExport_PersonalCumulative = New System.Windows.Forms.MenuItem()
        Me.miExport_Rejects = New System.Windows.Forms.MenuItem()
        Me.miAnalyze = New System.Windows.Forms.MenuItem()
        Me.miAnalyze_Wizard = New System.Windows.Forms.MenuItem()
        Me.miAnalyze_Reports = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.miAnalyze_Modify = New System.Windows.Forms.MenuItem()
        Me.miTools = New System.Windows.Forms.MenuItem()
        Me.miTools_ComparePC = New System.Windows.Forms.MenuItem()
        Me.miTools_ExportPC = New System.Windows.Forms.MenuItem()
        Me.miTools_ViewRateSet = New System.Windows.Forms.MenuItem()
        Me.miTools_Separator = New System.Windows.Forms.MenuItem()
        Me.miTools_ImportRateSet = New System.Windows.Forms.MenuItem()
        Me.miTools_ImportCauseMapSet = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.miHelp_Contents = New System.Windows.Forms.MenuItem()
        Me.miHelp_Index = New System.Windows.Forms.MenuItem()
        Me.miHelp_Search = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.miHelp_About = New System.Windows.Forms.MenuItem()
        Me.mExportSettingsDialog = New System.Windows.Forms.SaveFileDialog()
        Me.mOpenStudyDialog = New System.Windows.Forms.OpenFileDialog()
        Me.mNewStudyDialog = New System.Windows.Forms.SaveFileDialog()
        Me.miExport_ObservedDiagnosis = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        '
        'mMainMenu
        '
        Me.mMainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miFile, Me.miImportData, Me.miStratifyData, Me.miAnalyze, Me.miTools, Me.MenuItem5})
        '
        'miFile
        '
        Me.miFile.Index = 0
        Me.miFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miFile_New, Me.miFile_Open, Me.miFile_Close, Me.MenuItem1, Me.miFile_Export, Me.miFile_LastSeparator, Me.miFile_Exit})
        Me.miFile.Text = "&File"
        '
        'miFile_New
        '
        Me.miFile_New.Index = 0
        Me.miFile_New.Text = "&New Project..."
        '
        'miFile_Open
        '
        Me.miFile_Open.Index = 1
        Me.miFile_Open.Text = "&Open Project..."
        '
        'miFile_Close
        '
        Me.miFile_Close.Enabled = False
        Me.miFile_Close.Index = 2
        Me.miFile_Close.Text = "&Close Project"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.Text = "-"
        '
        'miFile_Export
        '
        Me.miFile_Export.Index = 4
        Me.miFile_Export.Text = "Export Project Settings..."
        '
        'miFile_LastSeparator
        '
        Me.miFile_LastSeparator.Index = 5
        Me.miFile_LastSeparator.Text = "-"
        '
        'miFile_Exit
        '
        Me.miFile_Exit.Index = 6
        Me.miFile_Exit.Text = "E&xit"
        '
        'miImportData
        '
        Me.miImportData.Enabled = False
        Me.miImportData.Index = 1
        Me.miImportData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miImport_Wizard, Me.miImport, Me.MenuItem13, Me.MenuItem4, Me.MenuItem3})
        Me.miImportData.Text = "&Import Data"
        '
        'miImport_Wizard
        '
        Me.miImport_Wizard.Index = 0
        Me.miImport_Wizard.Text = "Import Wizard..."
        '
        'miImport
        '
        Me.miImport.Index = 1
        Me.miImport.Text = "Import with recent options"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 2
        Me.MenuItem13.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miReport_ImportSpecs, Me.miReport_CohortSumm, Me.miReport_FileSumm, Me.miReport_Exceptions, Me.miReport_ExceptionsByType})
        Me.MenuItem13.Text = "Reports"
        '
        'miReport_ImportSpecs
        '
        Me.miReport_ImportSpecs.Index = 0
        Me.miReport_ImportSpecs.Text = "Import Options"
        '
        'miReport_CohortSumm
        '
        Me.miReport_CohortSumm.Index = 1
        Me.miReport_CohortSumm.Text = "Cohort Summary"
        '
        'miReport_FileSumm
        '
        Me.miReport_FileSumm.Index = 2
        Me.miReport_FileSumm.Text = "Exceptions Summary"
        '
        'miReport_Exceptions
        '
        Me.miReport_Exceptions.Index = 3
        Me.miReport_Exceptions.Text = "Exceptions by Person"
        '
        'miReport_ExceptionsByType
        '
        Me.miReport_ExceptionsByType.Index = 4
        Me.miReport_ExceptionsByType.Text = "Exceptions by Type"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "-"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 4
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miExport_Exceptions, Me.miExport_ObservedDeaths, Me.miExport_ObservedDiagnosis})
        Me.MenuItem3.Text = "Export"
        '
        'miExport_Exceptions
        '
        Me.miExport_Exceptions.Index = 0
        Me.miExport_Exceptions.Text = "Exceptions"
        '
        'miExport_ObservedDeaths
        '
        Me.miExport_ObservedDeaths.Index = 1
        Me.miExport_ObservedDeaths.Text = "Observed Deaths"
        '
        'miStratifyData
        '
        Me.miStratifyData.Enabled = False
        Me.miStratifyData.Index = 2
        Me.miStratifyData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miStratify_Wizard, Me.miStratify, Me.miStratify_Reports, Me.MenuItem10, Me.MenuItem6})
        Me.miStratifyData.Text = "&Stratify Data"
        '
        'miStratify_Wizard
        '
        Me.miStratify_Wizard.Index = 0
        Me.miStratify_Wizard.Text = "Stratify Wizard..."
        '
        'miStratify
        '
        Me.miStratify.Index = 1
        Me.miStratify.Text = "Stratify with recent options"
        '
        'miStratify_Reports
        '
        Me.miStratify_Reports.Index = 2
        Me.miStratify_Reports.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miReports_StratifyOptions, Me.miReports_StratifySummary, Me.miReports_PCD, Me.miStratify_Rejects})
        Me.miStratify_Reports.Text = "Reports"
        '
        'miReports_StratifyOptions
        '
        Me.miReports_StratifyOptions.Index = 0
        Me.miReports_StratifyOptions.Text = "Stratify Options"
        '
        'miReports_StratifySummary
        '
        Me.miReports_StratifySummary.Index = 1
        Me.miReports_StratifySummary.Text = "Stratify Summary"
        '
        'miReports_PCD
        '
        Me.miReports_PCD.Index = 2
        Me.miReports_PCD.Text = "Personal Cumulative Dose"
        '
        'miStratify_Rejects
        '
        Me.miStratify_Rejects.Index = 3
        Me.miStratify_Rejects.Text = "Rejects"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 3
        Me.MenuItem10.Text = "-"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 4
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miExport_Numerator, Me.miExport_PersonalCumulative, Me.miExport_Rejects})
        Me.MenuItem6.Text = "Export"
        '
        'miExport_Numerator
        '
        Me.miExport_Numerator.Index = 0
        Me.miExport_Numerator.Text = "Cohort"
        '
        'miExport_PersonalCumulative
        '
        Me.miExport_PersonalCumulative.Index = 1
        Me.miExport_PersonalCumulative.Text = "Personal Cumulative Dose"
        '
        'miExport_Rejects
        '
        Me.miExport_Rejects.Index = 2
        Me.miExport_Rejects.Text = "Rejects"
        '
        'miAnalyze
        '
        Me.miAnalyze.Enabled = False
        Me.miAnalyze.Index = 3
        Me.miAnalyze.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miAnalyze_Wizard, Me.miAnalyze_Reports, Me.MenuItem2, Me.miAnalyze_Modify})
        Me.miAnalyze.Text = "&Analyze Data"
        '
        'miAnalyze_Wizard
        '
        Me.miAnalyze_Wizard.Index = 0
        Me.miAnalyze_Wizard.Text = "Analyze Wizard..."
        '
        'miAnalyze_Reports
        '
        Me.miAnalyze_Reports.Index = 1
        Me.miAnalyze_Reports.Text = "Reports"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Text = "-"
        '
        'miAnalyze_Modify
        '
        Me.miAnalyze_Modify.Index = 3
        Me.miAnalyze_Modify.Text = "Manage Reports..."
        '
        'miTools
        '
        Me.miTools.Index = 4
        Me.miTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miTools_ComparePC, Me.miTools_ExportPC, Me.miTools_ViewRateSet, Me.miTools_Separator, Me.miTools_ImportRateSet, Me.miTools_ImportCauseMapSet})
        Me.miTools.Text = "Manage &Rates"
        '
        'miTools_ComparePC
        '
        Me.miTools_ComparePC.Index = 0
        Me.miTools_ComparePC.Text = "Compare to PC-LTAS..."
        Me.miTools_ComparePC.Visible = False
        '
        'miTools_ExportPC
        '
        Me.miTools_ExportPC.Index = 1
        Me.miTools_ExportPC.Text = "Export PC-LTAS data..."
        Me.miTools_ExportPC.Visible = False
        '
        'miTools_ViewRateSet
        '
        Me.miTools_ViewRateSet.Index = 2
        Me.miTools_ViewRateSet.Text = "&View Rates..."
        '
        'miTools_Separator
        '
        Me.miTools_Separator.Index = 3
        Me.miTools_Separator.Text = "-"
        '
        'miTools_ImportRateSet
        '
        Me.miTools_ImportRateSet.Index = 4
        Me.miTools_ImportRateSet.Text = "Import Rate Set..."
        '
        'miTools_ImportCauseMapSet
        '
        Me.miTools_ImportCauseMapSet.Index = 5
        Me.miTools_ImportCauseMapSet.Text = "Import Cause Map..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 5
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miHelp_Contents, Me.miHelp_Index, Me.miHelp_Search, Me.MenuItem9, Me.miHelp_About})
        Me.MenuItem5.Text = "&Help"
        '
        'miHelp_Contents
        '
        Me.miHelp_Contents.Index = 0
        Me.miHelp_Contents.Text = "Contents..."
        '
        'miHelp_Index
        '
        Me.miHelp_Index.Index = 1
        Me.miHelp_Index.Text = "Index..."
        '
        'miHelp_Search
        '
        Me.miHelp_Search.Index = 2
        Me.miHelp_Search.Text = "Search..."
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 3
        Me.MenuItem9.Text = "-"
        '
        'miHelp_About
        '
        Me.miHelp_About.Index = 4
        Me.miHelp_About.Text = "About LTAS..."
        '
        'mOpenStudyDialog
        '
        Me.mOpenStudyDialog.Filter = "LTAS projects|*.ltas"
        Me.mOpenStudyDialog.Title = "Open LTAS Study"
        '
        'mNewStudyDialog
        '
        Me.mNewStudyDialog.Filter = "LTAS projects|*.ltas"
        Me.mNewStudyDialog.Title = "Create New LTAS Project As"
        '
        'miExport_ObservedDiagnosis
        '
        Me.miExport_ObservedDiagnosis.Index = 2
        Me.miExport_ObservedDiagnosis.Text = "Observed Diagnosis"
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(710, 417)
        Me.KeyPreview = True
        Me.Menu = Me.mMainMenu
        Me.Name = "MainForm"
        Me.Text = "LTAS.NET - Life Table Analysis System"
        Me.ResumeLayout(False)

    End Sub

End Class
