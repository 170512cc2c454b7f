' A wizard page for mapping fixed-width history columns: the user picks a field, marks a span of a
' raw history line, and saves its start and width. Choosing a grid cell loads that row of raw
' history text and highlights the field whose Number matches the cell's column. Choosing a field
' in the combo highlights its saved span. The Column and Width boxes take the text box selection,
' adding one to turn its 0-based start into a 1-based column, and Redefine stores them in the
' parent wizard's history columns.
Imports Ltas.Utility
Imports Ltas.Import

Public Class HistoryFixedForm
    Inherits InteriorWizardPage

#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Moves to the final page only when the parent wizard accepts the fixed column definitions;
    ''' otherwise it returns this page's own name, so the wizard stays here.
    ''' </summary>
    Protected Overrides Function OnWizardNext() As String
        Dim importform As ImportWizard = Me.Parent

        If ImportWizard.ValidateFixedColumns(importform.mHistoryColumns) Then
            Return "ImportFinalPageForm"
        End If

        Return Me.Name

    End Function

    ''' <summary>
    ''' Resets the whole text to the box colors first so only one field is highlighted at a time.
    ''' Position is 1-based, so Position 5 with Width 3 selects indices 4 to 6.
    ''' </summary>
    Private Sub HighlightColumn(ByVal col As ImportColumn)

        txtRawHF.Select(0, txtRawHF.TextLength)
        txtRawHF.SelectionBackColor = txtRawHF.BackColor
        txtRawHF.SelectionColor = txtRawHF.ForeColor

        txtRawHF.Select(col.Position - 1, col.Width)

        txtRawHF.SelectionColor = System.Drawing.Color.White
        txtRawHF.SelectionBackColor = System.Drawing.Color.Navy

    End Sub

    Private Sub txtRawHF_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtRawHF.MouseUp

        ' Only a drag selection updates the boxes; a plain click leaves them unchanged. Selecting
        ' 4 characters from index 9 gives column 10, width 4.
        If txtRawHF.SelectionLength > 0 Then
            txtColumnHF.Text = txtRawHF.SelectionStart + 1
            txtWidthHF.Text = txtRawHF.SelectionLength
        End If
    End Sub

    Private Sub cmboFieldsHF_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmboFieldsHF.SelectedIndexChanged
        Dim col As ImportColumn
        col = cmboFieldsHF.SelectedItem

        ' A Position of zero or less means the field is not yet mapped, so nothing is highlighted.
        If col.Position > 0 Then
            HighlightColumn(col)
            ' Set the values in the detail fields
            txtColumnHF.Text = txtRawHF.SelectionStart + 1
            txtWidthHF.Text = txtRawHF.SelectionLength
        End If
    End Sub

    Private Sub gridMapHF_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridMapHF.CurrentCellChanged
        Dim importform As ImportWizard = Me.Parent
        ' Grid cells are 0-based, so one is added for both the column Number match and the
        ' mRawHistory index.
        Dim col As Integer = gridMapHF.CurrentCell.ColumnNumber + 1
        txtRawHF.Text = importform.mRawHistory(gridMapHF.CurrentCell.RowNumber + 1)

        For Each importfield As ImportColumn In importform.mHistoryColumns.Values
            If importfield.Number = col Then
                HighlightColumn(importfield)
                txtColumnHF.Text = txtRawHF.SelectionStart + 1
                txtWidthHF.Text = txtRawHF.SelectionLength
                Exit For
            End If

        Next
    End Sub

    Private Sub btnRedefineHF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRedefineHF.Click

        Dim importform As ImportWizard = Me.Parent
        Dim col As ImportColumn = cmboFieldsHF.SelectedItem

        If Not (col Is Nothing) Then
            ' An empty column for a Stratify field is checked against the history optionals' agent
            ' grid. A Level agent is rejected; otherwise the field is stored with column and width
            ' -1 as unmapped.
            If col.Stratify And txtColumnHF.Text = "" Then
                Dim tblAgentFields As DataTable = CType(importform.mHistoryOptionals.gridAgents.DataSource, DataTable)
                Dim i As Integer
                For i = 0 To tblAgentFields.Rows.Count - 1
                    If importform.mHistoryOptionals.gridAgents.Item(i, 0) = col.Name Then
                        If tblAgentFields.Rows(i)("Level") = True Then
                            MsgBox("Invalid column value.")
                            txtColumnHF.Focus()
                            Exit Sub
                        Else
                            MsgBox("Column unmapped. Duration will be accumulated for each history record.")
                            ImportWizard.ProcessConditionalColumn(col.Name, col.Label, 0, -1, -1, True, col.Type, col.Stratify, importform.mHistoryColumns)
                            importform.SetColumnMap(gridMapHF, importform.mHistoryColumns, importform.mFileFormat.txtHistoryFile.Text, Nothing)
                            Exit Sub
                        End If
                    End If
                Next
            End If

            Dim colVal As Integer
            Dim widthVal As Integer
            ' Assigning text to an Integer uses implicit conversion, which throws
            ' InvalidCastException for non-numeric text such as "abc".
            Try
                colVal = txtColumnHF.Text
            Catch ex As InvalidCastException
                MsgBox("Invalid column value.")
                txtColumnHF.Focus()
                Exit Sub
            End Try
            Try
                widthVal = txtWidthHF.Text
            Catch ex As InvalidCastException
                MsgBox("Invalid width value.")
                txtWidthHF.Focus()
                Exit Sub
            End Try
            ' Stores the field, then redraws its highlight and rebuilds the grid from the updated
            ' columns.
            ImportWizard.ProcessConditionalColumn(col.Name, col.Label, 0, colVal, widthVal, True, col.Type, col.Stratify, importform.mHistoryColumns)
            HighlightColumn(col)
            importform.SetColumnMap(gridMapHF, importform.mHistoryColumns, importform.mFileFormat.txtHistoryFile.Text, Nothing)
        Else
            MsgBox("You must first select a field to map.")
        End If
    End Sub

#End Region

End Class
