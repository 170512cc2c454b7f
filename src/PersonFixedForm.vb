Public Class PersonFixedForm
    Inherits Ltas.Utility.InteriorWizardPage

#Region "Wizard Page Navigation Overrides"

#Region "Page Navigation Methods"

    Protected Overrides Function OnWizardBack() As String

        Dim parentWizard As ImportWizard = CType(Parent, ImportWizard)

        ' The recoding page is the Back target only when the chosen rate set uses proportions.
        If CType(parentWizard.mProjectOptions.cmboRates.SelectedItem, Ltas.Objects.RateSet).Proportions Then
            Return "PersonRecodingForm"
        Else
            Return MyBase.OnWizardBack()
        End If

    End Function

    Protected Overrides Function OnWizardNext() As String

        'Validate the mapping for PERSON columns and continue
        Dim parentWizard As ImportWizard = CType(Parent, ImportWizard)
        ' Returning this page's own Name keeps the wizard here until the person columns pass
        ' validation.
        If parentWizard.ValidateFixedColumns(parentWizard.mPersonColumns) Then
            Return "OutcomeIcdRevForm"
        End If

        Return Name

    End Function

#End Region

#End Region

#Region "PersonEventHandlers"

    Private Sub HighlightColumn(ByVal col As Import.ImportColumn)
        '-------------------------------------------------------------------------------
        ' Description:  Highlights the specified column in the text box and gives the
        '               user feedback as to what text the col wraps in the
        '               text box.
        '-------------------------------------------------------------------------------

        'Set default back color
        txtRawPF.Select(0, txtRawPF.TextLength)


        ' Reset the whole text to default colours first, so the highlight from a previously chosen
        ' field is cleared before the new one is drawn.
        txtRawPF.SelectionBackColor = txtRawPF.BackColor
        txtRawPF.SelectionColor = txtRawPF.ForeColor

        'Highlight the selected column
        txtRawPF.Select(col.Position - 1, col.Width)
        txtRawPF.SelectionColor = Color.White
        txtRawPF.SelectionBackColor = Color.Navy

    End Sub

    Private Sub txtRawPF_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtRawPF.MouseUp

        'when mouse is released, update the column number and width
        'from the raw text with a row selected
        If txtRawPF.SelectionLength > 0 Then
            ' SelectionStart is 0-based but columns are 1-based. Selecting the first five
            ' characters gives column 1, width 5.
            txtColumnPF.Text = txtRawPF.SelectionStart + 1
            txtWidthPF.Text = txtRawPF.SelectionLength
        End If

    End Sub

    Private Sub cmboFieldsPF_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmboFieldsPF.SelectedIndexChanged

        Dim col As Import.ImportColumn = cmboFieldsPF.SelectedItem
        HighlightColumn(col)

        'when a dropdown item is selected, update the column number and width
        txtColumnPF.Text = txtRawPF.SelectionStart + 1
        ' HighlightColumn has just selected the field's range, so these boxes read back that
        ' selection rather than the user's last mouse selection.
        txtWidthPF.Text = txtRawPF.SelectionLength

    End Sub

    Private Sub gridMapPF_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridMapPF.CurrentCellChanged

        Dim parentWizard As ImportWizard = CType(Parent, ImportWizard)
        ' Grid columns are 0-based while ImportColumn.Number is 1-based. Grid column 0 matches
        ' field number 1.
        Dim columnNumber As Integer = gridMapPF.CurrentCell.ColumnNumber + 1
        ' Grid row 0 shows the raw record at index 1.
        txtRawPF.Text = parentWizard.mRawPerson(gridMapPF.CurrentCell.RowNumber + 1)

        Dim impCol As Import.ImportColumn
        For Each impCol In parentWizard.mPersonColumns.Values
            If impCol.Number = columnNumber Then
                'Highlight column in raw data
                HighlightColumn(impCol)

                'when the map grid's current cell is changed, update the column number and width
                txtColumnPF.Text = txtRawPF.SelectionStart + 1
                txtWidthPF.Text = txtRawPF.SelectionLength
                ' Only the first field with a matching number is highlighted.
                Exit For
            End If
        Next

    End Sub

    Private Sub btnRedefinePF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRedefinePF.Click

        'Get the wizard
        Dim parentWizard As ImportWizard = CType(Parent, ImportWizard)

        'Get Selected ImportColumn
        Dim col As Import.ImportColumn = cmboFieldsPF.SelectedItem
        If (Not (col Is Nothing)) Then
            'Set the Column and Width
            Dim ColNum As Integer
            Try
                ' Empty or non-numeric text fails the implicit Integer conversion. The handler
                ' then leaves without changing the mapping.
                ColNum = txtColumnPF.Text
            Catch ex As InvalidCastException
                MsgBox("Invalid column value.")
                txtColumnPF.Focus()
                Exit Sub
            End Try
            Dim ColWidth As Integer
            Try
                ColWidth = txtWidthPF.Text
            Catch ex As InvalidCastException
                MsgBox("Invalid width value.")
                txtWidthPF.Focus()
                Exit Sub
            End Try

            parentWizard.ProcessConditionalColumn(col.Name, col.Label, 0, ColNum, ColWidth, True, col.Type, col.Stratify, parentWizard.mPersonColumns)

            '----------------------------------
            '  Highlight the Column
            '----------------------------------
            HighlightColumn(col)

            'Display it
            parentWizard.SetColumnMap(gridMapPF, parentWizard.mPersonColumns, parentWizard.mFileFormat.txtPersonFile.Text, Nothing)
        Else
            MsgBox("You must first select a field to map.")
        End If

    End Sub

#End Region

End Class
