' Grid text column that, instead of opening a cell editor, highlights the whole row being edited
' and clears the highlight on the row it highlighted before.
Imports System.Drawing
Imports System.Windows.Forms

Public class DataGridNoActiveCellColumn
	Inherits DataGridTextBoxColumn

	''' <summary>
	''' Row highlighted by the previous Edit call; starts at 0.
	''' </summary>
	Private SelectedRow As Integer
	Protected Overrides Sub Edit( _
        ByVal source As System.Windows.Forms.CurrencyManager, _
        ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, _
        ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)

		If SelectedRow > -1 And SelectedRow < source.List.Count + 1 Then
			Me.DataGridTableStyle.DataGrid.UnSelect(SelectedRow)
		End If
		SelectedRow = rowNum
		Me.DataGridTableStyle.DataGrid.Select(SelectedRow)
	End Sub
End Class
