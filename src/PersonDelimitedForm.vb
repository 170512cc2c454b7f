' Maps fields to columns of the delimited person file. Choosing a field or clicking a grid column
' fills the column box, and the redefine button writes the mapping into the parent wizard's shared
' person column list and redraws the grid. Next is blocked until that list passes validation.
#Region " Namespaces "

Imports Ltas.Import

#End Region

Public Class PersonDelimitedForm
    Inherits Ltas.Utility.InteriorWizardPage

    Protected Overrides Function OnWizardBack() As String
        Dim parent As ImportWizard = CType(Me.Parent, ImportWizard)
        ' The Back target depends on whether the rate set chosen on the project options page uses
        ' proportions.
        If CType(parent.mProjectOptions.cmboRates.SelectedItem, Ltas.Objects.RateSet).Proportions Then
            Return "PersonRecodingForm"
        Else
            Return "TimeAtRiskForm"
        End If
    End Function

    Protected Overrides Function OnWizardNext() As String
        Dim parent As ImportWizard = CType(Me.Parent, ImportWizard)
        If Not ImportWizard.ValidateDelimitedColumns(parent.mPersonColumns) Then
            ' Returning this page's own name keeps the wizard here.
            Return Me.Name
        Else
            Return MyBase.OnWizardNext()
        End If
    End Function

    Private Sub btnRedefinePD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRedefinePD.Click
        Dim parent As ImportWizard = CType(Me.Parent, ImportWizard)
        Dim field As ImportColumn = CType(cmboFieldsPD.SelectedItem, ImportColumn)
        If Not field Is Nothing Then
            Dim column As Integer
            Try
                ' Text that is not a number, including empty text, throws here, so the message is
                ' shown and nothing is remapped.
                column = CType(txtColumnPD.Text, Integer)
            Catch ex As InvalidCastException
                MsgBox("Invalid column value.")
                txtColumnPD.Focus()
                Exit Sub
            End Try
            ImportWizard.ProcessConditionalColumn(field.Name, field.Label, column, 0, 0, _
                True, field.Type, field.Stratify, parent.mPersonColumns)
            ' The grid is rebuilt from the person file so it shows the new mapping.
            parent.SetColumnMap(gridMapPD, parent.mPersonColumns, parent.mFileFormat.txtPersonFile.Text, Nothing)
        Else
            MsgBox("You must first select a field to map.")
        End If
    End Sub

    Private Sub cmboFieldsPD_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmboFieldsPD.SelectedIndexChanged
        Dim field As ImportColumn = CType(cmboFieldsPD.SelectedItem, ImportColumn)
        txtColumnPD.Text = field.Number
    End Sub

    Private Sub gridMapPD_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridMapPD.CurrentCellChanged
        ' Grid column numbers start at 0 but mapped columns start at 1, so grid index 0 shows as
        ' 1.
        Dim column As Integer = gridMapPD.CurrentCell.ColumnNumber + 1
        txtColumnPD.Text = column
        ' We do not change the combobox because we want it to remain with _
        ' whatever the user chose to do to LTAS.
    End Sub

End Class
