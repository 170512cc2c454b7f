Imports Ltas.Utility

''' <summary>
''' Import wizard page for recoding person file fields: the gender and race codes and which of
''' them to include, and the codes of the two vital statuses. ImportWizard fills and reads the
''' grids and text boxes. cbIncludeAlive is set by the project options page: unchecked and
''' disabled for a rate set of proportions, indeterminate otherwise.
''' </summary>
Public Class PersonRecodingForm

    ''' <summary>
    ''' A rate set of proportions has no time at risk, so its page is skipped and the person field
    ''' mapping page of the chosen file format follows.
    ''' </summary>
    Protected Overrides Function OnWizardNext() As String
        Dim wiz As ImportWizard = CType(Me.Parent, ImportWizard)
        If CType(wiz.mProjectOptions.cmboRates.SelectedItem, Ltas.Objects.RateSet).Proportions Then
            If wiz.mFileFormat.rbDelimitedASCII.Checked Then Return "PersonDelimitedForm"
            Return "PersonFixedForm"
        End If
        Return MyBase.OnWizardNext()
    End Function

End Class
