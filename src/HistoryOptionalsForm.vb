' Collects the exposure agents and personal categoricals for a history import, checks them, and
' turns them into history columns before the history mapping page opens. The page works through
' its parent ImportWizard, which holds the shared state: mFileFormat chooses fixed or delimited
' handling, mHistoryColumns is the column collection that gets read and extended, and
' mHistoryFixed and mHistoryDelimited are the mapping pages that get filled. OnWizardNext checks
' the agent grid first, then the categorical grid, and stops at the first error. It then
' reconciles stratified columns and adds the new columns, and only then fills the next page's map
' and field list.
Imports Ltas.Import

Public Class HistoryOptionalsForm
    Inherits Ltas.Utility.InteriorWizardPage

    ''' <summary>
    ''' Fixed ASCII imports step back to "OutcomeFixedForm". Every other format uses the base page's
    ''' default back target.
    ''' </summary>
    Protected Overloads Overrides Function OnWizardBack() As String
        Dim form As ImportWizard = CType(Me.Parent, ImportWizard)
        If form.mFileFormat.rbFixedASCII.Checked Then
            Return "OutcomeFixedForm"
        Else
            Return MyBase.OnWizardBack()
        End If
    End Function

    Protected Overloads Overrides Function OnWizardNext() As String
        'Validate that each agent has a name and each categorical as well
        Dim form As ImportWizard = CType(Me.Parent, ImportWizard)
        Dim agentTable As DataTable = CType(Me.gridAgents.DataSource, DataTable)
        Dim catTable As DataTable
        ' Returning this page's own name keeps the wizard on this page. Every failed check below
        ' uses the same return, after it shows a message and moves the grid cursor to the cell at
        ' fault.
        If Me.cbIncludeAgents.Checked And agentTable.Rows.Count() = 0 Then
            MsgBox("At least one exposure agent must be defined when include checkbox is checked.")
            Me.gridAgents.CurrentCell() = New DataGridCell(0, 0)
            Return MyBase.Name()
        End If

        Dim name As String
        Dim i As Integer
        Dim j As Integer
        ' Set by the first row whose column 5 (employment status) is checked. A second checked row
        ' fails, so at most one agent carries a status variable.
        Dim hasStatus As Boolean = False
        For i = 0 To (agentTable.Rows.Count() - 1)
            ' DBNull is tested before CStr, because CStr cannot convert DBNull.Value and would
            ' throw.
            If Me.gridAgents.Item(i, 0) Is DBNull.Value Then
                MsgBox("Name of exposure agent cannot be blank.")
                Me.gridAgents.CurrentCell() = New DataGridCell(i, 0)
                Return MyBase.Name()
            Else
                name = CStr(Me.gridAgents.Item(i, 0))
            End If
            If name.Trim() = "" Then
                MsgBox("Name of exposure agent cannot be blank.")
                Me.gridAgents.CurrentCell() = New DataGridCell(i, 0)
                Return MyBase.Name()
            End If
            If Not Me.gridAgents.Item(i, 5) Is DBNull.Value AndAlso CBool(Me.gridAgents.Item(i, 5)) Then
                If hasStatus Then
                    MsgBox("Too many Employment Status checkboxes checked." + vbCrLf + "Only one agent may include an employment status variable.")
                    Me.gridAgents.CurrentCell() = New DataGridCell(i, 5)
                    Return MyBase.Name()
                End If
                hasStatus = True
            End If
            ' An agent may not take the name of a non-stratified history column. Names of
            ' stratified columns are allowed, because the loop below expects to find them among
            ' the grid names.
            For Each iCol As ImportColumn In form.mHistoryColumns.Values
                If iCol.Stratify = False And name = iCol.Name Then
                    MsgBox("The name " + name + " is reserved an cannot be used as the name of an exposure agent.")
                    Me.gridAgents.CurrentCell() = New DataGridCell(i, 0)
                    Return MyBase.Name()
                End If
            Next

            ' Each checkbox column after the name must be explicitly checked or unchecked. A
            ' DBNull cell is an unset checkbox and is rejected with that column's header text.
            For j = 1 To (agentTable.Columns.Count() - 1)
                If Me.gridAgents.Item(i, j) Is DBNull.Value Then
                    MsgBox("Please check or uncheck the " + Me.gridAgents.TableStyles(0).GridColumnStyles(j).HeaderText() + " variable.")
                    Me.gridAgents.CurrentCell() = New DataGridCell(i, j)
                    Return MyBase.Name()
                End If
            Next
        Next
        ' Categoricals get the same blank-name and reserved-name checks as agents. They have no
        ' checkbox or status checks.
        catTable = CType(Me.gridPersCats.DataSource, DataTable)
        For i = 0 To (catTable.Rows.Count() - 1)
            If Me.gridPersCats.Item(i, 0) Is DBNull.Value Then
                MsgBox("Name of personal categorical cannot be blank.")
                Me.gridPersCats.CurrentCell() = New DataGridCell(i, 0)
                Return MyBase.Name()
            Else
                name = CStr(Me.gridPersCats.Item(i, 0))
            End If
            If name.Trim() = "" Then
                MsgBox("Name of personal categorical cannot be blank.")
                Me.gridPersCats.CurrentCell() = New DataGridCell(i, 0)
                Return MyBase.Name()
            End If
            For Each iCol As ImportColumn In form.mHistoryColumns.Values
                If iCol.Stratify = False And name = iCol.Name Then
                    MsgBox("The name " + name + " is reserved an cannot be used as the name of a personal categorical")
                    Me.gridPersCats.CurrentCell() = New DataGridCell(i, 0)
                    Return MyBase.Name()
                End If
            Next

        Next

        Dim agents As DataTable = CType(Me.gridAgents.DataSource, DataTable)
        Dim cats As DataTable = CType(Me.gridPersCats.DataSource, DataTable)
        Dim found As Boolean = False
        Dim k As Integer

        ' Each pass looks for every stratified history column by name, first among the agents and
        ' then among the categoricals. When one is missing, ProcessConditionalColumn is called for
        ' it and the For Each is left at once, because that call receives mHistoryColumns and may
        ' change the collection being enumerated. The outer loop then rescans from the start and
        ' ends only after a full pass finds every stratified column named.
        While Not found
            found = True
            For Each iColumn As ImportColumn In form.mHistoryColumns.Values()
                If iColumn.Stratify Then
                    found = False
                    For k = 0 To agents.Rows.Count - 1
                        If Me.gridAgents.Item(k, 0) = iColumn.Name() Then
                            found = True
                            Exit For
                        End If
                    Next

                    If Not found Then
                        For k = 0 To cats.Rows.Count - 1
                            If Me.gridPersCats.Item(k, 0) = iColumn.Name() Then
                                found = True
                                Exit For
                            End If
                        Next
                    End If

                    If Not found Then
                        form.ProcessConditionalColumn(iColumn.Name, "", 0, 0, 15, False, iColumn.Type, True, form.mHistoryColumns)
                        Exit For
                    End If
                End If
            Next
        End While
        ' Agent rows not yet in mHistoryColumns are added with type "EXP" and with the name used
        ' as the label. Agents that are already present are left unchanged.
        For i = 0 To (agents.Rows.Count() - 1)
            If Not form.mHistoryColumns.ContainsKey(Me.gridAgents.Item(i, 0)) Then
                form.ProcessConditionalColumn(CStr(Me.gridAgents.Item(i, 0)), CStr(Me.gridAgents.Item(i, 0)), 0, 0, 15, True, "EXP", True, form.mHistoryColumns)
            End If
        Next

        ' New categoricals are added with type "CAT". Their label is the text in column 1, or the
        ' name when column 1 is DBNull.
        For j = 0 To (cats.Rows.Count() - 1)
            If Not form.mHistoryColumns.ContainsKey(Me.gridPersCats.Item(j, 0)) Then
                If Not Me.gridPersCats.Item(j, 1) Is DBNull.Value Then
                    form.ProcessConditionalColumn(CStr(Me.gridPersCats.Item(j, 0)), CStr(Me.gridPersCats.Item(j, 1)), 0, 0, 15, True, "CAT", True, form.mHistoryColumns)
                Else
                    form.ProcessConditionalColumn(CStr(Me.gridPersCats.Item(j, 0)), CStr(Me.gridPersCats.Item(j, 0)), 0, 0, 15, True, "CAT", True, form.mHistoryColumns)
                End If
            Else
                ' An existing categorical column is not added again. Only its label is refreshed
                ' by the same rule.
                Dim col As ImportColumn = CType(form.mHistoryColumns.Item(Me.gridPersCats.Item(j, 0)), ImportColumn)
                If Not Me.gridPersCats.Item(j, 1) Is DBNull.Value Then
                    col.Label = CStr(Me.gridPersCats.Item(j, 1))
                Else
                    col.Label = CStr(Me.gridPersCats.Item(j, 0))
                End If
            End If
        Next
        ' The column values are copied into an array so they can be sorted for the field combo
        ' box. Array.Sort orders them by ImportColumn's own comparison.
        Dim colArray(form.mHistoryColumns.Count - 1) As ImportColumn
        form.mHistoryColumns.Values.CopyTo(colArray, 0)
        ' The fixed mapping takes mRawHistory, and its raw-text box shows element 1 of that array.
        ' The delimited mapping gets Nothing for the raw data.
        If form.mFileFormat.rbFixedASCII.Checked Then
            form.SetColumnMap(form.mHistoryFixed.gridMapHF, form.mHistoryColumns, form.mFileFormat.txtHistoryFile.Text, form.mRawHistory)
            Array.Sort(colArray)
            form.mHistoryFixed.cmboFieldsHF.Items.Clear()
            For Each column As Ltas.Import.ImportColumn In colArray
                form.mHistoryFixed.cmboFieldsHF.Items.Add(column)
            Next
            form.mHistoryFixed.txtRawHF.Text = form.mRawHistory(1)
        Else
            form.SetColumnMap(form.mHistoryDelimited.gridMapHD, form.mHistoryColumns, form.mFileFormat.txtHistoryFile.Text, Nothing)
            Array.Sort(colArray)
            form.mHistoryDelimited.cmboFieldsHD.Items.Clear()
            For Each column As ImportColumn In colArray
                form.mHistoryDelimited.cmboFieldsHD.Items.Add(column)
            Next
        End If
        ' Delimited imports go straight to "HistoryDelimitedForm". Any other choice follows the
        ' base page's default next target.
        If form.mFileFormat.rbDelimitedASCII.Checked Then
            Return "HistoryDelimitedForm"
        Else
            Return MyBase.OnWizardNext()
        End If
    End Function


    ''' <summary>
    ''' Unchecking asks for confirmation first. If the answer is No, the box is set back to Checked,
    ''' which raises this handler again with Checked True, so the grid stays visible and focused.
    ''' </summary>
    Private Sub cbIncludeAgents_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIncludeAgents.CheckedChanged
        If Not cbIncludeAgents.Checked Then
            Dim result As DialogResult = MessageBox.Show("You must include at least one agent in order to stratify a person's history." + vbNewLine + _
                "Are you sure you do not want to include an agent?", "LTAS", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If result = DialogResult.No Then
                Me.cbIncludeAgents.Checked = True
                Exit Sub
            End If
        End If
        Me.gridAgents.Visible = cbIncludeAgents.Checked()
        Me.lblAgentDelete.Visible = cbIncludeAgents.Checked()
        If Not cbIncludeAgents.Checked Then
            ' Clearing the table removes every agent row, so OnWizardNext sees an empty agent
            ' list.
            CType(Me.gridAgents.DataSource, DataTable).Clear()
        Else
            Me.gridAgents.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Works like the agent handler but asks no confirmation. Unchecking clears the categorical
    ''' rows.
    ''' </summary>
    Private Sub cbIncludePersCats_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIncludePersCats.CheckedChanged
        Me.gridPersCats.Visible = cbIncludePersCats.Checked()
        Me.lblPersCatDelete.Visible = cbIncludePersCats.Checked()
        If Not cbIncludePersCats.Checked Then
            CType(Me.gridPersCats.DataSource, DataTable).Clear()
        Else
            Me.gridPersCats.Focus()
        End If
    End Sub


    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DataGridTextBoxColumn1.HeaderText = vbLf + Me.DataGridTextBoxColumn1.HeaderText
        ' Each of these headers is prefixed with a line feed so its text sits on the second header
        ' line. This matches DataGridBoolColumn5, whose spaces are turned into line breaks; for
        ' example, a two-word header is split onto two lines.
        Me.DataGridBoolColumn1.HeaderText = vbLf + Me.DataGridBoolColumn1.HeaderText
        Me.DataGridBoolColumn2.HeaderText = vbLf + Me.DataGridBoolColumn2.HeaderText
        Me.DataGridBoolColumn3.HeaderText = vbLf + Me.DataGridBoolColumn3.HeaderText
        Me.DataGridBoolColumn4.HeaderText = vbLf + Me.DataGridBoolColumn4.HeaderText
        Me.DataGridBoolColumn5.HeaderText = Me.DataGridBoolColumn5.HeaderText.Replace(" ", vbLf)
    End Sub

End Class
