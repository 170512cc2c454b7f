' Stand-in for the report viewer control of Crystal Reports (CrystalDecisions.Windows.Forms), which
' can't be had here: only the members ReportForm and ReportSearchForm call. It shows a report's
' title, parameters and one table a page in a grid, with a tree of the pages and their groups at
' the left.
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Namespace Global.CrystalDecisions.Windows.Forms

    ''' <summary>
    ''' Shows a ReportDocument. Its views are the report (view 0) and one view for each group drilled
    ''' into, the last one shown. Every page move raises Navigate first, and every drill-down raises
    ''' Drill first; a handler that sets Handled stops the move.
    ''' </summary>
    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Public Event Navigate(ByVal source As Object, ByVal e As NavigateEventArgs)
        Public Event Drill(ByVal source As Object, ByVal e As DrillEventArgs)

        Private WithEvents mTree As New TreeView
        Private mHeader As New Label
        Private WithEvents mGrid As New DataGridView
        Private mReportSource As Object
        Private mViews As New List(Of List(Of Table))
        Private mPageNumbers As New List(Of Integer)
        Private mZoom As Integer = 100
        Private mFound As DataGridViewCell

        Public Sub New()
            mGrid.Dock = DockStyle.Fill
            mGrid.ReadOnly = True
            mGrid.AllowUserToAddRows = False
            mGrid.AllowUserToDeleteRows = False
            mGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            mHeader.Dock = DockStyle.Top
            mHeader.AutoSize = True
            mTree.Dock = DockStyle.Left
            mTree.Width = 180
            Controls.Add(mGrid)
            Controls.Add(mHeader)
            Controls.Add(mTree)
        End Sub

        ' The viewer has no toolbar of its own (ReportForm has one) and takes no formulas: these
        ' settings are kept only.
        Public Property DisplayToolbar As Boolean
        Public Property ShowCloseButton As Boolean
        Public Property ShowExportButton As Boolean
        Public Property ShowGotoPageButton As Boolean
        Public Property ShowGroupTreeButton As Boolean
        Public Property ShowPageNavigateButtons As Boolean
        Public Property ShowPrintButton As Boolean
        Public Property ShowRefreshButton As Boolean
        Public Property ShowTextSearchButton As Boolean
        Public Property ShowZoomButton As Boolean
        Public Property SelectionFormula As String
        Public Property ViewTimeSelectionFormula As String

        ''' <summary>The view shown; -1 before a report is shown.</summary>
        Public Property ActiveViewIndex As Integer = -1

        ''' <summary>
        ''' The report shown. Only a ReportDocument is shown; any other value (such as a file name set
        ''' at design time) is kept and shows nothing.
        ''' </summary>
        Public Property ReportSource() As Object
            Get
                Return mReportSource
            End Get
            Set(ByVal value As Object)
                mReportSource = value
                Dim report As ReportDocument = TryCast(value, ReportDocument)
                If report Is Nothing Then Return
                report.Fill()
                mViews.Clear()
                mPageNumbers.Clear()
                mViews.Add(report.Database.Tables)
                mPageNumbers.Add(1)
                ActiveViewIndex = 0
                mTree.Nodes.Clear()
                For page As Integer = 1 To report.Database.Tables.Count
                    Dim item As Table = report.Database.Tables(page - 1)
                    Dim node As TreeNode = mTree.Nodes.Add(item.Name)
                    node.Tag = New Integer() {page, -1}
                    If item.Group = "" Then Continue For
                    For row As Integer = 0 To item.Data.Rows.Count - 1
                        Dim group As String = item.Data.Rows(row)(item.Group).ToString
                        If row = 0 OrElse group <> item.Data.Rows(row - 1)(item.Group).ToString Then
                            node.Nodes.Add(group).Tag = New Integer() {page, row}
                        End If
                    Next
                Next
                ShowPage()
            End Set
        End Property

        Public Property DisplayGroupTree() As Boolean
            Get
                Return mTree.Visible
            End Get
            Set(ByVal value As Boolean)
                mTree.Visible = value
            End Set
        End Property

        Private ReadOnly Property Pages() As List(Of Table)
            Get
                Return mViews(ActiveViewIndex)
            End Get
        End Property

        Private ReadOnly Property CurrentPage() As Integer
            Get
                Return mPageNumbers(ActiveViewIndex)
            End Get
        End Property

        Private Sub ShowPage()
            Dim report As ReportDocument = CType(mReportSource, ReportDocument)
            Dim item As Table = Pages(CurrentPage - 1)
            mHeader.Text = report.Title & vbCrLf & String.Join(vbCrLf, report.Parameters.ToArray) & vbCrLf & _
                "Page " & CurrentPage & " of " & Pages.Count & ": " & item.Name
            mGrid.DataSource = item.Data
            Zoom(mZoom)
        End Sub

        ''' <summary>
        ''' Moves to page number (kept within the pages of the view) unless a Navigate handler stops
        ''' it.
        ''' </summary>
        Private Sub MoveTo(ByVal number As Integer)
            If ActiveViewIndex < 0 Then Return
            Dim e As New NavigateEventArgs(CurrentPage, Math.Max(1, Math.Min(number, Pages.Count)))
            RaiseEvent Navigate(Me, e)
            If e.Handled Then Return
            mPageNumbers(ActiveViewIndex) = e.NewPageNumber
            ShowPage()
        End Sub

        Public Sub ShowFirstPage()
            MoveTo(1)
        End Sub

        Public Sub ShowPreviousPage()
            MoveTo(CurrentPage - 1)
        End Sub

        Public Sub ShowNextPage()
            MoveTo(CurrentPage + 1)
        End Sub

        Public Sub ShowLastPage()
            MoveTo(Integer.MaxValue)
        End Sub

        Public Sub ShowNthPage(ByVal pageNumber As Integer)
            MoveTo(pageNumber)
        End Sub

        ''' <summary>
        ''' Sets the grid's size in percent; 1 fits the columns to the width, 2 fits the whole page.
        ''' </summary>
        Public Sub Zoom(ByVal zoomLevel As Integer)
            Dim size As Single = Font.Size * zoomLevel / 100
            mZoom = zoomLevel
            mGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            If zoomLevel <= 2 Then
                size = Font.Size
                mGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                If zoomLevel = 2 Then size = Math.Min(size, size * mGrid.Height / ((mGrid.RowCount + 1) * mGrid.RowTemplate.Height))
            End If
            mGrid.Font = New Font(Font.FontFamily, Math.Max(size, 2))
            ' Mono's grid gives its cell style a font of its own, which a new grid font leaves as is,
            ' and sizes its rows (too low for the text) and columns to the cells only when told.
            mGrid.DefaultCellStyle.Font = mGrid.Font
            For Each row As DataGridViewRow In mGrid.Rows
                row.Height = mGrid.Font.Height + 8
            Next
            If zoomLevel > 2 Then mGrid.AutoResizeColumns()
        End Sub

        ''' <summary>
        ''' Closes the view shown, unless it is the report's own view.
        ''' </summary>
        Public Sub CloseView(ByVal viewName As Object)
            If ActiveViewIndex < 1 Then Return
            mViews.RemoveAt(ActiveViewIndex)
            mPageNumbers.RemoveAt(ActiveViewIndex)
            ActiveViewIndex -= 1
            ShowPage()
        End Sub

        ''' <summary>
        ''' Opens a view of the rows of the page shown whose group column holds the node's group name,
        ''' unless a Drill handler stops it or drills itself.
        ''' </summary>
        Public Sub DrillDownOnGroup(ByVal groupNode As TotallerNodeID)
            Dim e As New DrillEventArgs(groupNode)
            Dim views As Integer = mViews.Count
            RaiseEvent Drill(Me, e)
            If e.Handled OrElse mViews.Count <> views Then Return
            Dim item As Table = Pages(CurrentPage - 1)
            Dim drilled As New Table(item.Name & ": " & groupNode.GroupName)
            drilled.Data = item.Data.Clone
            For Each row As DataRow In item.Data.Rows
                If row(item.Group).ToString = groupNode.GroupName Then drilled.Data.ImportRow(row)
            Next
            mViews.Add(New List(Of Table)(New Table() {drilled}))
            mPageNumbers.Add(1)
            ActiveViewIndex = mViews.Count - 1
            ShowPage()
        End Sub

        Private Sub mGrid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles mGrid.CellDoubleClick
            Dim item As Table = Pages(CurrentPage - 1)
            If e.RowIndex < 0 OrElse item.Group = "" Then Return
            Dim node As New TotallerNodeID
            node.GroupLevel = 1
            node.GroupName = mGrid.Rows(e.RowIndex).Cells(item.Group).Value.ToString
            node.GroupNamePath = node.GroupName
            node.GroupPath = New Integer() {e.RowIndex}
            DrillDownOnGroup(node)
        End Sub

        Private Sub mTree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles mTree.AfterSelect
            Dim place As Integer() = CType(e.Node.Tag, Integer())
            ShowNthPage(place(0))
            If place(1) >= 0 AndAlso place(1) < mGrid.RowCount Then mGrid.CurrentCell = mGrid(0, place(1))
        End Sub

        ''' <summary>
        ''' Finds text in the cells of the view, from the page shown on (after the last find, when that
        ''' is still the current cell), and moves to the page and cell holding it. False when it is not
        ''' found.
        ''' </summary>
        Public Function SearchForText(ByVal text As String) As Boolean
            If ActiveViewIndex < 0 Then Return False
            Dim start As Integer = 0
            If Not mFound Is Nothing AndAlso mFound Is mGrid.CurrentCell Then start = mFound.RowIndex * mGrid.ColumnCount + mFound.ColumnIndex + 1
            For page As Integer = CurrentPage To Pages.Count
                Dim view As DataView = Pages(page - 1).Data.DefaultView
                Dim columns As Integer = view.Table.Columns.Count
                For cell As Integer = start To view.Count * columns - 1
                    If view(cell \ columns)(cell Mod columns).ToString.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        If page <> CurrentPage Then ShowNthPage(page)
                        mGrid.CurrentCell = mGrid(cell Mod columns, cell \ columns)
                        mFound = mGrid.CurrentCell
                        Return True
                    End If
                Next
                start = 0
            Next
            Return False
        End Function

        ''' <summary>
        ''' Prints the report's text on the default printer. When there is none, the header says so.
        ''' </summary>
        Public Sub PrintReport()
            Dim report As ReportDocument = CType(mReportSource, ReportDocument)
            Dim lines As String() = report.ToText.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
            Dim line As Integer = 0
            Dim format As New StringFormat
            format.SetTabStops(0, New Single() {100})
            Dim document As New PrintDocument
            AddHandler document.PrintPage, _
                Sub(sender As Object, e As PrintPageEventArgs)
                    Dim y As Single = e.MarginBounds.Top
                    While line < lines.Length AndAlso y + Font.Height <= e.MarginBounds.Bottom
                        e.Graphics.DrawString(lines(line), Font, Brushes.Black, e.MarginBounds.Left, y, format)
                        y += Font.GetHeight(e.Graphics)
                        line += 1
                    End While
                    e.HasMorePages = line < lines.Length
                End Sub
            Try
                document.DefaultPageSettings.Landscape = report.PrintOptions.PaperOrientation = PaperOrientation.Landscape
                document.Print()
            Catch ex As InvalidPrinterException
                mHeader.Text &= vbCrLf & "Not printed: " & ex.Message
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' A page move: the page shown and the page moved to. Handled stops the move.
    ''' </summary>
    Public Class NavigateEventArgs
        Inherits EventArgs
        Public Handled As Boolean
        Public ReadOnly CurrentPageNumber As Integer
        Public ReadOnly NewPageNumber As Integer

        Friend Sub New(ByVal current As Integer, ByVal newPage As Integer)
            CurrentPageNumber = current
            NewPageNumber = newPage
        End Sub
    End Class

    ''' <summary>
    ''' A drill-down into a group; NewGroupPath is the row it was picked at. Handled stops it.
    ''' </summary>
    Public Class DrillEventArgs
        Inherits EventArgs
        Public Handled As Boolean
        Public ReadOnly NewGroupLevel As Integer
        Public ReadOnly NewGroupName As String
        Public ReadOnly NewGroupNamePath As String
        Public ReadOnly NewGroupPath As String

        Friend Sub New(ByVal node As TotallerNodeID)
            NewGroupLevel = node.GroupLevel
            NewGroupName = node.GroupName
            NewGroupNamePath = node.GroupNamePath
            NewGroupPath = CStr(node.GroupPath(0))
        End Sub
    End Class

End Namespace
