' Final wizard page that shows Back and Finish when active; going back restores Next and returns
' to the fixed-format history page if fixed ASCII was chosen, otherwise to the base class's
' default page.
Imports Ltas.Utility

Public Class ImportFinalPageForm
    Inherits Ltas.Utility.ExteriorWizardPage

    Protected Overrides Function OnWizardBack() As String
        Dim oWizard As ImportWizard = CType(Me.Parent, ImportWizard)
        Me.Wizard.SetWizardButtons(WizardButton.Back Or WizardButton.Next)
        If oWizard.mFileFormat.rbFixedASCII.Checked = True Then
            Return "HistoryFixedForm"
        End If
        Return MyBase.OnWizardBack()
    End Function

    Protected Overrides Function OnSetActive() As Boolean
        Me.Wizard.SetWizardButtons(WizardButton.Back Or WizardButton.Finish)
        Return MyBase.OnSetActive()
    End Function


End Class
