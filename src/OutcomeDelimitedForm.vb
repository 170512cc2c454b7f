Imports Ltas.Import
Imports Ltas.Utility

''' <summary>
''' 	Set up the mapping for delimited outcome files.
''' </summary>
''' <remarks>
'''		There is significant differences in the handling of outcome files and 
'''		case data files in the final migration schema.  Specifically:
'''		<list type="bullet">
'''			<item>Case data is attached as movetos and enters as a valid move with corresponsing incidents/offenses/charges associated with it.</item>
'''			<item>Outcome data must be attached to already existing enterin movetos and inserted into corresponding incidents/offenses/charges.</item>
'''		</list>
'''		However, the screens for case data and outcome files are similar and this 
'''		screen has long gone and visual studios has ceased to support its old Visual Basic
'''		format.  As such, we are going to use more code to make this form work with how it
'''		is currently set up rather than mess with b0rked screen files.
'''		<br/><br/>
'''		For all purposes, this screen is SPECIFIC TO OUTCOME FILES AND IN SOME SENSE ITS EXISTENCE
'''		IS A ROAD KILL UPON THE CODEBASE.  THIS SCREEN SHOULD NEVER BE USED, CHANGED OR EVEN LOOKED
'''		UPON AFTER IT HAS BEEN RUN OVER ONCE BY THE NEW CLIENT.
'''	</remarks>
Public Class OutcomeDelimitedForm
    Inherits Ltas.Utility.InteriorWizardPage

#Region " Wizard Methods"

    Protected Overrides Function OnWizardBack() As String

        ' Back always returns to the ICD revision page, regardless of how this page was reached.
        Return "OutcomeIcdRevForm"

    End Function

    Protected Overrides Function OnWizardNext() As String
        ' This page must be hosted directly in an ImportWizard; any other parent makes this cast
        ' throw.
        Dim wiz As ImportWizard = CType(Me.Parent, ImportWizard)

        If ImportWizard.ValidateDelimitedColumns(wiz.mOutcomeColumns) Then
            Return MyBase.OnWizardNext()
        Else
            ' Returning this page's own name keeps the wizard here until the outcome mapping
            ' validates.
            Return MyBase.Name
        End If

    End Function

#End Region

#Region " Routed Event Handlers"

    ''' <summary>
    ''' 	Redo mapping of field.
    ''' </summary>
    ''' <remarks>
    ''' 	Called when the redefine button is clicked.  The column being mapped
    ''' 	to (textbox) is read to double check the combo box selected item (field).
    '''         Then, the ProcessConditionalColumn method is called.  It will verify
    '''         the ImportColumn object, if found, get's updated to the mapping
    '''         information that was specified.
    ''' </remarks>
    Private Sub btnRedefineOD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRedefineOD.Click

        Dim wiz As ImportWizard = CType(Me.Parent, ImportWizard)
        Dim column As ImportColumn = CType(cmboFieldsOD.SelectedItem, ImportColumn)

        If Not column Is Nothing Then
            Dim InputColumn As Int32
            Try
                ' Non-numeric or empty text throws InvalidCastException here. The catch reports it
                ' and leaves the mapping unchanged.
                InputColumn = CType(txtColumnOD.Text, Int32)
            Catch ex As InvalidCastException
                MsgBox("Invalid column value.")
                txtColumnOD.Focus()
                Exit Sub
            End Try

            ' The mapping in mOutcomeColumns must be updated before the grid is rebuilt, or the
            ' preview shows the old layout.
            ImportWizard.ProcessConditionalColumn(column.Name, column.Label, InputColumn, 0, 0, True, column.Type, column.Stratify, wiz.mOutcomeColumns)

            ' The grid is rebuilt from the outcome file after every applied change so the preview
            ' matches the current mapping.
            wiz.SetColumnMap(gridMapOD, wiz.mOutcomeColumns, wiz.mFileFormat.txtOutcomeFile.Text, Nothing)

        Else
            MsgBox("You must first select a field to map.")
        End If

    End Sub

    Private Sub cmboFieldsOD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboFieldsOD.SelectedIndexChanged

        'Update the column number so that they match when a new selection is made
        Dim column As ImportColumn = CType(cmboFieldsOD.SelectedItem, ImportColumn)
        ' The textbox follows the field's current column so Apply starts from its existing
        ' mapping.
        txtColumnOD.Text = column.Number

    End Sub

    ''' <summary>
    '''     Handle changes to the selected cell
    ''' </summary>
    ''' <remarks>
    '''     This method responds to the selected cell changes.  When
    '''     the user selects a new cell within the grid this event handler
    '''     updates the column textbox just above the grid.  Changing this value
    '''     is important so that use can make accurate changes
    '''     </remarks>
    Private Sub gridMapOD_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gridMapOD.CurrentCellChanged
        Dim columnPosition As Int32
        ' Grid column numbers are zero-based, but the textbox shows them one-based. For example,
        ' the third grid column (ColumnNumber 2) shows as 3.
        columnPosition = gridMapOD.CurrentCell.ColumnNumber + 1
        txtColumnOD.Text = columnPosition
    End Sub

#End Region


End Class
