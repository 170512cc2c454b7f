' Maps history-file fields to column numbers in a delimited file, as one page of the parent import
' wizard. Picking a field fills the column box with its stored number, and clicking a preview grid
' cell fills it with that cell's one-based column. The redefine button writes the mapping into the
' wizard's shared history column list and redraws the preview grid. Next stays on this page until
' those columns validate, and Back returns to the history optionals page.
Imports Ltas.Import
Public Class HistoryDelimitedForm
    Inherits Ltas.Utility.InteriorWizardPage

    Protected Overrides Function OnWizardBack() As String
        Return "HistoryOptionalsForm"
    End Function

    Protected Overrides Function OnWizardNext() As String
        Dim oWizard As ImportWizard = CType(Me.Parent, ImportWizard)
        ' Returning this page's own name keeps the wizard here when validation fails.
        If Not (ImportWizard.ValidateDelimitedColumns(oWizard.mHistoryColumns)) Then
            Return Me.Name
        Else
            Return MyBase.OnWizardNext()
        End If
    End Function

    Private Sub btnRedefineHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRedefineHD.Click
        Dim oWizard As ImportWizard = CType(Me.Parent, ImportWizard)
        Dim column As ImportColumn = CType(cmboFieldsHD.SelectedItem, ImportColumn)
        Dim columnNumber As Integer, dt As DataTable

        If (column IsNot Nothing) Then
            ' A stratified field with a blank column box is looked up by name in the optionals
            ' page's agents grid; the first matching row decides the outcome and the method
            ' returns.
            If (column.Stratify And txtColumnHD.Text = "") Then
                dt = CType(oWizard.mHistoryOptionals.gridAgents.DataSource, DataTable)
                For nRow As Integer = 0 To dt.Rows.Count - 1
                    If (Not CBool(oWizard.mHistoryOptionals.gridAgents(nRow, 0) = column.Name)) Then Continue For
                    ' A row marked Level rejects the blank entry; otherwise the field is stored
                    ' with -1 positions, which the message reports as unmapped.
                    If (dt.Rows(nRow).Item("Level") = True) Then
                        MsgBox("Invalid column value.")
                        txtColumnHD.Focus()
                    Else
                        MsgBox("Column unmapped. Duration will be accumulated for each history record.")
                        ImportWizard.ProcessConditionalColumn(column.Name, column.Label, -1, -1, -1, True, column.Type, column.Stratify, oWizard.mHistoryColumns)
                        oWizard.SetColumnMap(gridMapHD, oWizard.mHistoryColumns, oWizard.mFileFormat.txtHistoryFile.Text, Nothing)
                    End If
                    Return
                Next
            End If

            ' Text such as "abc" raises InvalidCastException and is rejected; "3" maps the field
            ' to column 3.
            Try
                columnNumber = CInt(txtColumnHD.Text)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                MsgBox("Invalid column value.")
                txtColumnHD.Focus()
                Return
            End Try

            ImportWizard.ProcessConditionalColumn(column.Name, column.Label, columnNumber, 0, 0, True, column.Type, column.Stratify, oWizard.mHistoryColumns)
            oWizard.SetColumnMap(gridMapHD, oWizard.mHistoryColumns, oWizard.mFileFormat.txtHistoryFile.Text, Nothing)
        Else
            MsgBox("You must first select a field to map.")
        End If
    End Sub

    Private Sub cmboFieldsHD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboFieldsHD.SelectedIndexChanged
        Dim column As ImportColumn = CType(cmboFieldsHD.SelectedItem, ImportColumn)
        ' A stored number of -1 leaves the box's current text unchanged.
        If (column.Number <> -1) Then
            txtColumnHD.Text = CStr(column.Number)
        End If
    End Sub

    Private Sub gridMapHD_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gridMapHD.CurrentCellChanged
        ' Grid columns count from zero, so a click on column index 2 shows 3.
        txtColumnHD.Text = CStr(gridMapHD.CurrentCell.ColumnNumber + 1)
    End Sub

End Class
