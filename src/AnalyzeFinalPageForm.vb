Imports Ltas.Utility

Public Class AnalyzeFinalPageForm

    Protected Overrides Function OnWizardBack() As String
        ' Restores Back and Next before leaving, since the previous page is not the last one.
        MyBase.Wizard.SetWizardButtons(WizardButton.Back + WizardButton.Next)
        Return MyBase.OnWizardBack()
    End Function

    Protected Overrides Function OnSetActive() As Boolean
        ' Shows Finish instead of Next whenever this final page becomes active.
        MyBase.Wizard.SetWizardButtons(WizardButton.Back + WizardButton.Finish)
        Return MyBase.OnSetActive()
    End Function

End Class
