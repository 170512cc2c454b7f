''' <summary>
''' One wizard page is reused for every stratifier's category list. The parent StratifyWizard holds
''' the stratifiers in mStratCat, one category DataTable per stratifier in mCategories, and the
''' shown position in mCategoryIndex. Next and Back save the current table, move the index,
''' re-initialise this same page and return "CategoryForm" to stay on it; only past either end of
''' the list does navigation go to the base page or another page. For XL, XD and TSFE stratifiers
''' whose agent has a positive lag on the lag page, a 0.0 first category is forced. The example and
''' delete handlers keep that row first and uneditable.
''' </summary>
Public Class CategoryForm
    Inherits Utility.InteriorWizardPage

    Protected Overrides Function OnWizardNext() As String
        Dim wizard As StratifyWizard = Me.Parent

        ' Saving happens before the index moves, so edits are stored under the page being left.
        SaveCategoryPage(wizard.mCategoryIndex)

        ' With 3 stratifiers, Next at index 1 moves to index 2, while Next at index 2 falls
        ' through to the base class.
        If wizard.mCategoryIndex + 1 < wizard.mStratCat.Count Then
            wizard.mCategoryIndex += 1
            InitCategoryPage(wizard.mCategoryIndex)
            Return "CategoryForm"
        Else
            ' Last category page
            Return MyBase.OnWizardNext
        End If
    End Function

    Protected Overrides Function OnWizardBack() As String
        Dim wizard As StratifyWizard = Me.Parent
        ' Back walks the index down first, and only leaves this page from index 0.
        If wizard.mCategoryIndex > 0 Then
            wizard.mCategoryIndex -= 1
            InitCategoryPage(wizard.mCategoryIndex)
            Return "CategoryForm"
        ElseIf CType(wizard.mLagTime.gridLagTimes.DataSource, DataView).Table.Rows.Count = 0 Then
            ' First category page and no lag, so we skip the lag page entirely
            Return "StratifierForm"
        Else
            Return MyBase.OnWizardBack
        End If
    End Function

    Private Function GetLag(ByVal stratifier As Objects.TemporalStratifier) As Integer
        Dim wizard As StratifyWizard = Me.Parent
        ' The lag grid is bound through a DataView, so the underlying table is read to see all lag
        ' rows.
        Dim lagTable As DataTable = CType(wizard.mLagTime.gridLagTimes.DataSource, DataView).Table
        Dim agent As String = Nothing
        ' The stratifier holds only an agent Id, but lag rows name agents by display text, so the
        ' Id is turned into the agent's name first.
        For Each a As Objects.Agent In wizard.mAgents.Values
            If a.Id = stratifier.AgentId Then
                agent = a.Name
                Exit For
            End If
        Next

        ' If the lag was deleted on the lag page they might have selected a different
        ' stratifier, in which case the lag field will still show set unless we return -1
        Dim lagInt As Integer = -1
        If Not agent Is Nothing Then
            For Each lagRow As DataRow In lagTable.Rows
                Dim lagStr As String = CStr(lagRow.Item("Agent"))
                ' Lag rows show the agent as "Name (x)", and everything from " (" on is cut so
                ' that only "Name" is compared.
                lagStr = lagStr.Substring(0, lagStr.IndexOf(" ("))
                If lagStr = agent Then
                    ' The first matching lag row wins.
                    lagInt = CInt(lagRow.Item("Lag"))
                    Exit For
                End If
            Next
        End If

        ' -1 means no agent or no lag row was found. Callers only test for a value above 0, so a
        ' lag of 0 counts the same as no lag.
        Return lagInt
    End Function

    Friend Sub InitCategoryPage(ByVal index As Integer)
        Dim wizard As StratifyWizard = Me.Parent

        Dim cat As Objects.TemporalStratifier = CType(wizard.mStratCat(index), Objects.TemporalStratifier)
        Dim oneZero As Boolean = False

        Me.lblMin.Text = "<- Minimum"

        ' We need to add a zero to the categories for XL and XD (but only when lagging)

        If cat.StratifierType = "XL" Or cat.StratifierType = "XD" Or cat.StratifierType = "TSFE" Then
            ' Only a positive lag forces the zero category.
            If GetLag(cat) > 0 Then
                lblMin.Text = "<- Required for lagging"
                oneZero = True
            End If
            If oneZero Then
                Dim cTable As DataTable = CType(wizard.mCategories(index), DataTable)
                If cTable.Rows.Count > 0 Then
                    Dim row As DataRow = cTable.Rows(0)
                    Dim val As Double = CDbl(row.Item("Category"))
                    ' A zero already in row 0 is left alone, so re-initialising the page does not
                    ' add a second zero row.
                    If val <> 0 Then
                        row = cTable.NewRow
                        row.Item("Description") = "0"
                        row.Item("Category") = 0.0
                        cTable.Rows.InsertAt(row, 0)
                    End If
                Else
                    ' An empty table gets the zero row as its only category.
                    Dim row As DataRow = cTable.NewRow
                    row.Item("Description") = "0"
                    row.Item("Category") = 0.0
                    cTable.Rows.InsertAt(row, 0)
                End If
            End If
        End If

        Me.m_titleLabel.Text = "Edit Categories for " & cat.Name
        ' The grid is bound straight to the stored table, so edits go into
        ' wizard.mCategories(index) directly.
        Me.gridCategories.DataSource = wizard.mCategories(index)

        Me.cmboThreshUnits.Items.Clear()
        ' XL takes free-text units, GCAT has the single unit "Dates", and every other type chooses
        ' Days or Years.
        Select Case cat.StratifierType
            Case "XL"
                ' This is a weight stratifier on a condition ... create weight brackets
                Me.cmboThreshUnits.Visible = False
                Me.txtThreshUnits.Visible = True
                Me.txtThreshUnits.Text = cat.Units
                Me.lblMin.Visible = True
            Case "GCAT"
                ' This is a date stratifier on a condition ... create a list of date ranges
                Me.cmboThreshUnits.Items.Add("Dates")
                Me.cmboThreshUnits.SelectedIndex = 0
                Me.cmboThreshUnits.Visible = True
                Me.txtThreshUnits.Visible = False
                Me.lblMin.Visible = False
            Case Else
                ' This is a temporal stratifier.  Create time ranges (days, years)
                Me.cmboThreshUnits.Items.Add("Days")
                Me.cmboThreshUnits.Items.Add("Years")
                ' Saved units are restored only if they are "Days" or "Years"; otherwise Days is
                ' chosen.
                If Me.cmboThreshUnits.Items.Contains(cat.Units) Then
                    Me.cmboThreshUnits.SelectedIndex = Me.cmboThreshUnits.Items.IndexOf(cat.Units)
                Else
                    Me.cmboThreshUnits.SelectedIndex = 0
                End If
                Me.cmboThreshUnits.Visible = True
                Me.txtThreshUnits.Visible = False
                Me.lblMin.Visible = True
        End Select

        ' Sorting the bound grid by the Category column puts the zero row first, so row 0 is the
        ' one locked below. It also orders the table's DefaultView, which SaveCategoryPage copies
        ' out.
        Me.gridCategories.Sort(gridCategories.Columns(1), System.ComponentModel.ListSortDirection.Ascending)

        ' btnExample_Click assigns a new BindingContext in the same way before it addresses row
        ' 0's cells.
        Me.gridCategories.BindingContext = New BindingContext

        ' The same grid serves every stratifier, so row 0's Category cell is unlocked again when
        ' no zero is forced.
        If oneZero Then
            Me.gridCategories.Rows(0).Cells(1).ReadOnly = True
        Else
            ' Guards against an empty table, which has no row 0.
            If Me.gridCategories.Rows.Count > 0 Then
                Me.gridCategories.Rows(0).Cells(1).ReadOnly = False
            End If
        End If
    End Sub

    Private Sub SaveCategoryPage(ByVal index As Integer)
        Dim wizard As StratifyWizard = Me.Parent

        Dim cat As Objects.TemporalStratifier = CType(wizard.mStratCat(index), Objects.TemporalStratifier)

        Dim tb As DataTable = CType(wizard.mCategories(index), DataTable)
        ' ToTable stores a copy in the view's sorted order, so the next initialisation finds the
        ' lowest category, such as the zero, in row 0. The grid stays bound to the old table until
        ' InitCategoryPage binds again.
        wizard.mCategories(index) = tb.DefaultView.ToTable

        ' Units are read from whichever control InitCategoryPage showed, so GCAT stores "Dates".
        Select Case cat.StratifierType
            Case "XL"
                cat.Units = Me.txtThreshUnits.Text
            Case Else
                cat.Units = CStr(Me.cmboThreshUnits.SelectedItem)
        End Select
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' This also removes a forced zero row, which InitCategoryPage adds back the next time the
        ' page is shown.
        CType(Me.gridCategories.DataSource, DataTable).Clear()
    End Sub

    Private Sub btnExample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExample.Click
        Dim wizard As StratifyWizard = Me.Parent

        Dim cat As Objects.TemporalStratifier = CType(wizard.mStratCat(wizard.mCategoryIndex), Objects.TemporalStratifier)
        Dim oneZero As Boolean = False
        ' This is the same lag test as InitCategoryPage, so the example keeps the zero row when
        ' lagging.
        If cat.StratifierType = "XL" Or cat.StratifierType = "XD" Or cat.StratifierType = "TSFE" Then
            If GetLag(cat) > 0 Then
                oneZero = True
            End If
        End If

        Dim tb As DataTable = CType(wizard.mCategories(wizard.mCategoryIndex), DataTable)
        ' Example rows replace whatever the table held.
        tb.Clear()
        Select Case cat.StratifierType
            Case "GCAT"
                AddDateCategory(tb, "Before 1940", #1/1/1800#)
                AddDateCategory(tb, "1940 thru 1959", #1/1/1940#)
                AddDateCategory(tb, "1960's", #1/1/1960#)
                AddDateCategory(tb, "1970's", #1/1/1970#)
                AddDateCategory(tb, "1980's", #1/1/1980#)
                AddDateCategory(tb, "1990's", #1/1/1990#)
            Case "XL"
                If oneZero Then
                    AddWeightCategory(tb, "0 to < 10", 0.0)
                Else
                    ' Without a lag, the first weight bracket starts just above zero instead of at
                    ' 0.0.
                    AddWeightCategory(tb, "> 0 to < 10", 1E-5)
                End If
                AddWeightCategory(tb, "10.0+", 10)
            Case Else
                ' Index 1 is "Years" in the Days/Years list that InitCategoryPage builds for these
                ' types.
                Me.cmboThreshUnits.SelectedIndex = 1    'years
                AddTimeCategory(tb, "0 to < 5", 0)
                AddTimeCategory(tb, "5 to < 10", 5)
                AddTimeCategory(tb, "10 to < 15", 10)
                AddTimeCategory(tb, "15 to < 20", 15)
                AddTimeCategory(tb, "20 to < 25", 20)
                AddTimeCategory(tb, "25 to < 30", 25)
                AddTimeCategory(tb, "30+", 30)
        End Select

        ' Every example for XL, XD and TSFE starts at 0, so row 0 is the zero category that must
        ' stay fixed.
        If oneZero Then
            Me.gridCategories.BindingContext = New BindingContext
            Me.gridCategories.Rows(0).Cells(1).ReadOnly = True
        End If

    End Sub

    ''' <summary>
    ''' The three Add helpers differ only in the Category value's type: a Double for time and
    ''' weight, and a Date for GCAT.
    ''' </summary>
    Private Shared Sub AddTimeCategory(ByVal tb As DataTable, ByVal description As String, ByVal category As Double)
        Dim row As DataRow = tb.NewRow
        row.Item("Description") = description
        row.Item("Category") = category
        tb.Rows.Add(row)
    End Sub

    Private Shared Sub AddWeightCategory(ByVal tb As DataTable, ByVal description As String, ByVal category As Double)
        Dim row As DataRow = tb.NewRow
        row.Item("Description") = description
        row.Item("Category") = category
        tb.Rows.Add(row)
    End Sub

    Private Shared Sub AddDateCategory(ByVal tb As DataTable, ByVal description As String, ByVal category As Date)
        Dim row As DataRow = tb.NewRow
        row.Item("Description") = description
        row.Item("Category") = category
        tb.Rows.Add(row)
    End Sub

    Private Sub gridCategories_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles gridCategories.DataError
        ' This is raised whenever the grid cannot store a typed cell value in the bound column,
        ' for example text entered in Category.
        MsgBox("Threshold value is not valid. Please specify a numeric value.")
    End Sub

    Private Sub gridCategories_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles gridCategories.UserDeletingRow
        Dim wizard As StratifyWizard = Me.Parent
        Dim cat As Objects.TemporalStratifier = CType(wizard.mStratCat(wizard.mCategoryIndex), Objects.TemporalStratifier)

        Dim oneZero As Boolean = False
        If cat.StratifierType = "XL" Or cat.StratifierType = "XD" Or cat.StratifierType = "TSFE" Then
            If GetLag(cat) > 0 Then
                oneZero = True
            End If
        End If

        ' Only the first row is protected, and only when the lag forces the zero category.
        If oneZero And e.Row.Index = 0 Then
            e.Cancel = True
        End If
    End Sub

End Class
