<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportForm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportForm))
        Me.CrystalReportViewer1 = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.tbMain = New System.Windows.Forms.ToolBar
        Me.btnFirstPage = New System.Windows.Forms.ToolBarButton
        Me.btnPriorPage = New System.Windows.Forms.ToolBarButton
        Me.btnNextPage = New System.Windows.Forms.ToolBarButton
        Me.btnLastPage = New System.Windows.Forms.ToolBarButton
        Me.btnGotoPage = New System.Windows.Forms.ToolBarButton
        Me.btnClose = New System.Windows.Forms.ToolBarButton
        Me.btnPrintReport = New System.Windows.Forms.ToolBarButton
        Me.btnExport = New System.Windows.Forms.ToolBarButton
        Me.btnToggle = New System.Windows.Forms.ToolBarButton
        Me.btnZoom = New System.Windows.Forms.ToolBarButton
        Me.mnuZoom = New System.Windows.Forms.ContextMenu
        Me.miPageWidth = New System.Windows.Forms.MenuItem
        Me.miWholePage = New System.Windows.Forms.MenuItem
        Me.mi400Pct = New System.Windows.Forms.MenuItem
        Me.mi300Pct = New System.Windows.Forms.MenuItem
        Me.mi200Pct = New System.Windows.Forms.MenuItem
        Me.mi150Pct = New System.Windows.Forms.MenuItem
        Me.mi100Pct = New System.Windows.Forms.MenuItem
        Me.mi75Pct = New System.Windows.Forms.MenuItem
        Me.mi50Pct = New System.Windows.Forms.MenuItem
        Me.mi25Pct = New System.Windows.Forms.MenuItem
        Me.miCustomize = New System.Windows.Forms.MenuItem
        Me.btnSearch = New System.Windows.Forms.ToolBarButton
        Me.ilToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.timerMonitor = New System.Windows.Forms.Timer(Me.components)
        Me.dlgExportFile = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'CrystalReportViewer1
        '
        Me.CrystalReportViewer1.ActiveViewIndex = -1
        Me.CrystalReportViewer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CrystalReportViewer1.DisplayToolbar = False
        Me.CrystalReportViewer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrystalReportViewer1.Location = New System.Drawing.Point(0, 66)
        Me.CrystalReportViewer1.Name = "CrystalReportViewer1"
        Me.CrystalReportViewer1.ReportSource = "C:\LTAS.NET\Source\rptImportOptions.rpt"
        Me.CrystalReportViewer1.SelectionFormula = ""
        Me.CrystalReportViewer1.ShowCloseButton = False
        Me.CrystalReportViewer1.ShowExportButton = False
        Me.CrystalReportViewer1.ShowGotoPageButton = False
        Me.CrystalReportViewer1.ShowGroupTreeButton = False
        Me.CrystalReportViewer1.ShowPageNavigateButtons = False
        Me.CrystalReportViewer1.ShowPrintButton = False
        Me.CrystalReportViewer1.ShowRefreshButton = False
        Me.CrystalReportViewer1.ShowTextSearchButton = False
        Me.CrystalReportViewer1.ShowZoomButton = False
        Me.CrystalReportViewer1.Size = New System.Drawing.Size(864, 548)
        Me.CrystalReportViewer1.TabIndex = 0
        Me.CrystalReportViewer1.ViewTimeSelectionFormula = ""
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnFirstPage, Me.btnPriorPage, Me.btnNextPage, Me.btnLastPage, Me.btnGotoPage, Me.btnClose, Me.btnPrintReport, Me.btnExport, Me.btnToggle, Me.btnZoom, Me.btnSearch})
        Me.tbMain.DropDownArrows = True
        Me.tbMain.ImageList = Me.ilToolbar
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(864, 66)
        Me.tbMain.TabIndex = 5
        '
        'btnFirstPage
        '
        Me.btnFirstPage.ImageIndex = 2
        Me.btnFirstPage.Name = "btnFirstPage"
        Me.btnFirstPage.Text = "First Page"
        Me.btnFirstPage.ToolTipText = "Show first page of report"
        '
        'btnPriorPage
        '
        Me.btnPriorPage.ImageIndex = 6
        Me.btnPriorPage.Name = "btnPriorPage"
        Me.btnPriorPage.Text = "Prior Page"
        Me.btnPriorPage.ToolTipText = "Show previous page of report."
        '
        'btnNextPage
        '
        Me.btnNextPage.ImageIndex = 5
        Me.btnNextPage.Name = "btnNextPage"
        Me.btnNextPage.Text = "Next Page"
        Me.btnNextPage.ToolTipText = "Show next page of report"
        '
        'btnLastPage
        '
        Me.btnLastPage.ImageIndex = 4
        Me.btnLastPage.Name = "btnLastPage"
        Me.btnLastPage.Text = "Last Page"
        Me.btnLastPage.ToolTipText = "Show last page of report"
        '
        'btnGotoPage
        '
        Me.btnGotoPage.ImageIndex = 3
        Me.btnGotoPage.Name = "btnGotoPage"
        Me.btnGotoPage.Text = "Goto Page"
        Me.btnGotoPage.ToolTipText = "Go to page of report"
        '
        'btnClose
        '
        Me.btnClose.ImageIndex = 0
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Text = "Close View"
        '
        'btnPrintReport
        '
        Me.btnPrintReport.ImageIndex = 7
        Me.btnPrintReport.Name = "btnPrintReport"
        Me.btnPrintReport.Text = "Print"
        Me.btnPrintReport.ToolTipText = "Print report"
        '
        'btnExport
        '
        Me.btnExport.ImageIndex = 1
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Text = "Export"
        Me.btnExport.ToolTipText = "Export report"
        '
        'btnToggle
        '
        Me.btnToggle.ImageIndex = 9
        Me.btnToggle.Name = "btnToggle"
        Me.btnToggle.Text = "Tree View"
        Me.btnToggle.ToolTipText = "Toggle tree view"
        '
        'btnZoom
        '
        Me.btnZoom.DropDownMenu = Me.mnuZoom
        Me.btnZoom.ImageIndex = 10
        Me.btnZoom.Name = "btnZoom"
        Me.btnZoom.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnZoom.Text = "Zoom"
        Me.btnZoom.ToolTipText = "Zoom report "
        '
        'mnuZoom
        '
        Me.mnuZoom.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miPageWidth, Me.miWholePage, Me.mi400Pct, Me.mi300Pct, Me.mi200Pct, Me.mi150Pct, Me.mi100Pct, Me.mi75Pct, Me.mi50Pct, Me.mi25Pct, Me.miCustomize})
        '
        'miPageWidth
        '
        Me.miPageWidth.Index = 0
        Me.miPageWidth.Text = "Page Width"
        '
        'miWholePage
        '
        Me.miWholePage.Index = 1
        Me.miWholePage.Text = "Whole Page"
        '
        'mi400Pct
        '
        Me.mi400Pct.Index = 2
        Me.mi400Pct.Text = "400%"
        '
        'mi300Pct
        '
        Me.mi300Pct.Index = 3
        Me.mi300Pct.Text = "300%"
        '
        'mi200Pct
        '
        Me.mi200Pct.Index = 4
        Me.mi200Pct.Text = "200%"
        '
        'mi150Pct
        '
        Me.mi150Pct.Index = 5
        Me.mi150Pct.Text = "150%"
        '
        'mi100Pct
        '
        Me.mi100Pct.Index = 6
        Me.mi100Pct.Text = "100%"
        '
        'mi75Pct
        '
        Me.mi75Pct.Index = 7
        Me.mi75Pct.Text = "75%"
        '
        'mi50Pct
        '
        Me.mi50Pct.Index = 8
        Me.mi50Pct.Text = "50%"
        '
        'mi25Pct
        '
        Me.mi25Pct.Index = 9
        Me.mi25Pct.Text = "25%"
        '
        'miCustomize
        '
        Me.miCustomize.Index = 10
        Me.miCustomize.Text = "Customize..."
        '
        'btnSearch
        '
        Me.btnSearch.ImageIndex = 8
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Text = "Search"
        Me.btnSearch.ToolTipText = "Search report"
        '
        'ilToolbar
        '
        Me.ilToolbar.ImageStream = CType(resources.GetObject("ilToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolbar.TransparentColor = System.Drawing.Color.Transparent
        Me.ilToolbar.Images.SetKeyName(0, "")
        Me.ilToolbar.Images.SetKeyName(1, "")
        Me.ilToolbar.Images.SetKeyName(2, "")
        Me.ilToolbar.Images.SetKeyName(3, "")
        Me.ilToolbar.Images.SetKeyName(4, "")
        Me.ilToolbar.Images.SetKeyName(5, "")
        Me.ilToolbar.Images.SetKeyName(6, "")
        Me.ilToolbar.Images.SetKeyName(7, "")
        Me.ilToolbar.Images.SetKeyName(8, "")
        Me.ilToolbar.Images.SetKeyName(9, "")
        Me.ilToolbar.Images.SetKeyName(10, "")
        '
        'timerMonitor
        '
        Me.timerMonitor.Enabled = True
        '
        'dlgExportFile
        '
        Me.dlgExportFile.DefaultExt = "pdf"
        Me.dlgExportFile.Filter = "Adobe Acrobat (*.pdf)|*.pdf|Microsoft Excel (*.xls)|*.xls|Microsoft Word (*.doc)|" & _
            "*.doc|Rich Text Format (*.rtf)|*.rtf"
        Me.dlgExportFile.Title = "Export File"
        '
        'ReportForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(864, 614)
        Me.Controls.Add(Me.CrystalReportViewer1)
        Me.Controls.Add(Me.tbMain)
        Me.Name = "ReportForm"
        Me.Text = "Import Report"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CrystalReportViewer1 As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    Friend WithEvents btnFirstPage As System.Windows.Forms.ToolBarButton
    Friend WithEvents ilToolbar As System.Windows.Forms.ImageList
    Friend WithEvents btnPriorPage As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNextPage As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnLastPage As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnGotoPage As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPrintReport As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnExport As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnToggle As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnZoom As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSearch As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuZoom As System.Windows.Forms.ContextMenu
    Friend WithEvents miPageWidth As System.Windows.Forms.MenuItem
    Friend WithEvents miWholePage As System.Windows.Forms.MenuItem
    Friend WithEvents mi400Pct As System.Windows.Forms.MenuItem
    Friend WithEvents mi300Pct As System.Windows.Forms.MenuItem
    Friend WithEvents mi200Pct As System.Windows.Forms.MenuItem
    Friend WithEvents mi150Pct As System.Windows.Forms.MenuItem
    Friend WithEvents mi100Pct As System.Windows.Forms.MenuItem
    Friend WithEvents mi75Pct As System.Windows.Forms.MenuItem
    Friend WithEvents mi50Pct As System.Windows.Forms.MenuItem
    Friend WithEvents mi25Pct As System.Windows.Forms.MenuItem
    Friend WithEvents miCustomize As System.Windows.Forms.MenuItem
    Friend WithEvents timerMonitor As System.Windows.Forms.Timer
    Friend WithEvents dlgExportFile As System.Windows.Forms.SaveFileDialog

End Class
