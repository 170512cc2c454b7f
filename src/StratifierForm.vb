Option Explicit On

Imports Ltas.Objects

Public Class StratifierForm
    Inherits Ltas.Utility.InteriorWizardPage

    Protected Overrides Function OnWizardNext() As String
        Dim categoryIndex As Integer = 0
        Dim parentWizard As StratifyWizard

        parentWizard = CType(Me.Parent, StratifyWizard)

        '.mStratCat & .mCategories should be initialized or a new 
        '   list of stratifiers was selected so reset their values
        parentWizard.mStratCat = New ArrayList
        ' Both lists are rebuilt on every Next, so going back and changing the selection never
        ' leaves stale entries behind.
        parentWizard.mCategories = New ArrayList

        'Set the list of checked stratifiers as the stratified categories
        '  of interest.  Also put the list of all the stratifiers in an
        '  arraylist.
        For Each item As Object In Me.listStratifiers.CheckedItems
            ' Only TemporalStratifier items are considered. Items of any other type in the list
            ' are skipped.
            If item.GetType Is GetType(TemporalStratifier) Then
                ' The counter is only tested against zero below. STAT stratifiers are counted here
                ' even though they get no category table.
                If CType(item, TemporalStratifier).StratifierType <> "CAT" Then
                    'Working on assuming that all intrinsic are not categorical
                    categoryIndex += 1
                End If
                'Put all the stratifiers in the list except for categorical and status stratifiers.
                If CType(item, TemporalStratifier).StratifierType <> "CAT" And _
                   CType(item, TemporalStratifier).StratifierType <> "STAT" Then
                    Dim c As New TemporalCategoryCollection()
                    Dim catIndex As Integer
                    ' mStratCat and mCategories are filled in the same branch, so entry N of one
                    ' always belongs to entry N of the other.
                    parentWizard.mStratCat.Add(item)

                    If parentWizard.mStratifyOptions.TemporalCategoryLabels Is Nothing Then
                        c.Load(parentWizard.mStudyConnection, item.Id)
                    Else
                        ' Saved options are matched by stratifier name. The label and value lists
                        ' at that index are parallel, so the value list must hold at least as many
                        ' items as the label list.
                        catIndex = parentWizard.mStratifyOptions.TemporalStratifiers.IndexOf(DirectCast(item, TemporalStratifier).Name)
                        If catIndex <> -1 Then
                            Dim l As ArrayList = DirectCast(parentWizard.mStratifyOptions.TemporalCategoryLabels.Item(catIndex), ArrayList)
                            Dim v As ArrayList = DirectCast(parentWizard.mStratifyOptions.TemporalCategoryValues.Item(catIndex), ArrayList)
                            ' catIndex is reused as the loop counter. This is fine because l and v
                            ' were already fetched with the found index.
                            For catIndex = 0 To l.Count - 1
                                Dim tc As New TemporalCategory()
                                ' Ids follow list position starting at 1, so the third saved label
                                ' gets Id 3.
                                tc.Id = catIndex + 1
                                tc.Description = CType(l.Item(catIndex), String)
                                tc.Category = v.Item(catIndex)
                                c.Add(tc.Id, tc)
                            Next
                        Else
                            ' A stratifier missing from the saved options falls back to the
                            ' database, the same as when there are no saved options.
                            c.Load(parentWizard.mStudyConnection, item.Id)
                        End If
                    End If

                    parentWizard.mCategories.Add(GetCategoryData(c, CType(item, TemporalStratifier)))
                End If
            End If
        Next

        'Initialize lag time information.
        'InitLagData must be done before the page is set because the datagridview is not
        '  filled until the control is drawn and this page, since it is not the active page,
        '  does not draw the control.
        parentWizard.mLagTime.InitLagData()

        ' Zero means no non-CAT stratifier was checked, so the lag and category pages are both
        ' skipped. InitLagData has still run.
        If categoryIndex = 0 Then
            'There are no stratifiers/agents to define categories for so go directly to the 
            '  final page.
            Return "StratifyFinalPageForm"
        ElseIf DirectCast(parentWizard.mLagTime.gridLagTimes.DataSource, DataView).Table.Rows.Count = 0 Then
            'There are no agents with lags  so go directly to the category page.  Don't 
            '  have to call Setwizardbuttons b/c the current index will always be 2 in this case
            parentWizard.mCategoryIndex = 0
            parentWizard.mCategory.InitCategoryPage(0)
            ' An empty lag table means no checked stratifier belongs to an agent and no STAT
            ' stratifier was checked.
            Return "CategoryForm"
        Else
            Wizard.SetWizardButtons(Ltas.Utility.WizardButton.Back Or Ltas.Utility.WizardButton.Next)
        End If

        Return MyBase.OnWizardNext()
    End Function

    Private Shared Function GetCategoryData(ByVal categories As TemporalCategoryCollection, ByVal stratifier As TemporalStratifier) As DataTable
        Dim dt As New DataTable
        Dim row As DataRow

        dt.Columns.Add("Description", Type.GetType("System.String"))
        'Get column data type for the dataview created in the category page.
        'This does not allow the status stratifier data to be edited which is ok.
        Select Case stratifier.StratifierType
            Case "CAT", "STAT"
                dt.Columns.Add("Category", Type.GetType("System.String"))
            Case "GCAT"
                dt.Columns.Add("Category", Type.GetType("System.DateTime"))
            Case Else
                dt.Columns.Add("Category", Type.GetType("System.Double"))
        End Select

        For Each tc As TemporalCategory In categories.Values
            Dim include As Boolean
            If stratifier.StratifierType = "CAT" OrElse stratifier.StratifierType = "STAT" Then
                include = True
            ElseIf stratifier.StratifierType = "GCAT" Then
                include = True
            ElseIf tc.Category <> -1D Then
                include = True
            Else
                include = False
            End If
            If include Then
                row = dt.NewRow
                row.Item("Description") = tc.Description
                row.Item("Category") = tc.Category
                dt.Rows.Add(row)
            End If
        Next

        Return dt
    End Function

    Protected Overrides Function OnSetActive() As Boolean
        Wizard.SetWizardButtons(Ltas.Utility.WizardButton.Next)
        Return MyBase.OnSetActive
    End Function

    Private Sub listStratifiers_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles listStratifiers.ItemCheck
        ' Disable the check box auto state transition and set the state to the NewValue since 
        ' it is known to be correct at this point if it is indeterminate.
        If e.CurrentValue = CheckState.Indeterminate Then
            ' Indeterminate items cannot be toggled by the user. Intrinsic stratifiers stay
            ' selected this way.
            e.NewValue = e.CurrentValue
        End If
    End Sub

End Class
