' Lets the user map outcome fields onto fixed-width spans of a raw text line. Picking a field in
' the combo or a cell in the map grid highlights that field's span in the raw text box and shows
' its 1-based start and width. Dragging a selection in the raw text also fills those boxes.
' Redefine writes the boxes into the parent wizard's shared outcome column collection and rebuilds
' the grid, and Next proceeds only when those columns validate.
Imports Ltas.Utility

Public Class OutcomeFixedForm
    Inherits InteriorWizardPage

    Protected Overrides Function OnWizardNext() As String
        Dim p As ImportWizard = CType(Me.Parent, ImportWizard)

        If ImportWizard.ValidateFixedColumns(p.mOutcomeColumns) Then
            Return "HistoryOptionalsForm"
        Else
            ' Returning this page's own name keeps the wizard here until the fixed columns
            ' validate.
            Return Me.Name
        End If
    End Function


    Private Sub HighlightColumn(ByVal col As Import.ImportColumn)

        ' Unhighlight everything
        Me.txtRawOF.Select(0, Me.txtRawOF.TextLength)
        ' Every character's colours are reset first, so only one column is ever highlighted.
        Me.txtRawOF.SelectionBackColor = Me.txtRawOF.BackColor
        Me.txtRawOF.SelectionColor = Me.txtRawOF.ForeColor

        ' Highlight this column
        Me.txtRawOF.Select(Math.Max(col.Position - 1, 0), col.Width)
        Me.txtRawOF.SelectionColor = System.Drawing.Color.White
        Me.txtRawOF.SelectionBackColor = System.Drawing.Color.Navy

    End Sub

    Private Sub txtRawOF_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtRawOF.MouseUp
        ' A plain click with no dragged selection leaves the column and width boxes untouched.
        If Not (Me.txtRawOF.SelectionLength > 0) Then
            Exit Sub
        End If
        ' Adding one converts back to 1-based, so a selection at index 0 shows column 1.
        Me.txtColumnOF.Text = CStr(Me.txtRawOF.SelectionStart + 1)
        Me.txtWidthOF.Text = CStr(Me.txtRawOF.SelectionLength)
    End Sub


    Private Sub cmboFieldsOF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboFieldsOF.SelectedIndexChanged
        Dim ic As Import.ImportColumn
        ic = CType(Me.cmboFieldsOF.SelectedItem, Import.ImportColumn)

        Me.HighlightColumn(ic)

        ' The boxes are filled from the actual selection, so they show the span the text box
        ' really highlighted.
        Me.txtColumnOF.Text = CStr(Me.txtRawOF.SelectionStart + 1)
        Me.txtWidthOF.Text = CStr(Me.txtRawOF.SelectionLength)

    End Sub

    Private Sub gridMapOF_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridMapOF.CurrentCellChanged
        Dim p As ImportWizard = CType(Me.Parent, ImportWizard)
        Dim iCol As Integer

        ' Grid columns are 0-based while ImportColumn.Number is matched as 1-based.
        iCol = Me.gridMapOF.CurrentCell.ColumnNumber + 1
        Me.txtRawOF.Text = p.mRawOutcome(Me.gridMapOF.CurrentCell.RowNumber + 1)

        Dim ic As Import.ImportColumn
        For Each ic In p.mOutcomeColumns.Values
            If ic.Number = iCol Then
                Me.HighlightColumn(ic)
                Me.txtColumnOF.Text = CStr(Me.txtRawOF.SelectionStart + 1)
                Me.txtWidthOF.Text = CStr(Me.txtRawOF.SelectionLength)
                Exit For
            End If
        Next
    End Sub

    Private Sub btnRedefineOF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRedefineOF.Click
        Dim p As ImportWizard = CType(Me.Parent, ImportWizard)
        Dim ic As Import.ImportColumn

        ic = CType(Me.cmboFieldsOF.SelectedItem, Import.ImportColumn)

        If Not ic Is Nothing Then

            Dim iColumn As Integer
            Dim iWidth As Integer
            Try
                ' Non-numeric text makes CType throw, so the user is told and the offending box
                ' regains focus.
                iColumn = CType(Me.txtColumnOF.Text, Integer)
            Catch ex As System.InvalidCastException
                MsgBox("Invalid column value.")
                Me.txtColumnOF.Focus()
                Exit Sub
            End Try
            Try
                iWidth = CType(Me.txtWidthOF.Text, Integer)
            Catch ex As System.InvalidCastException
                MsgBox("Invalid width value.")
                Me.txtWidthOF.Focus()
                Exit Sub
            End Try

            ' The field keeps its name, label, type and stratify setting; only its start column
            ' and width come from the boxes.
            ImportWizard.ProcessConditionalColumn( _
                ic.Name, _
                ic.Label, _
                0, _
                iColumn, _
                iWidth, _
                True, _
                ic.Type, _
                ic.Stratify, _
                p.mOutcomeColumns)

            Me.HighlightColumn(ic)
            ' The grid is rebuilt from the updated collection so it reflects the new span.
            p.SetColumnMap(Me.gridMapOF, p.mOutcomeColumns, p.mFileFormat.txtOutcomeFile.Text, Nothing)
        Else
            MsgBox("You must first select a field to map.")
        End If

    End Sub
End Class
