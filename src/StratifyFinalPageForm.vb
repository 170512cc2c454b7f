''' <summary>
''' Acts as the last wizard page: it offers Back and Finish when shown, and Back goes to
''' StratifierForm if the parent wizard's mStratCat is empty.
''' </summary>
Public Class StratifyFinalPageForm
    Inherits Ltas.Utility.ExteriorWizardPage

    Protected Overrides Function OnWizardBack() As String

        ' DirectCast throws unless this page's Parent is a StratifyWizard.
        Dim parentWizard As StratifyWizard = DirectCast(Me.Parent, StratifyWizard)

        ' Enable Buttons
        Me.Wizard.SetWizardButtons(Utility.WizardButton.Back Or _
                                   Utility.WizardButton.Next)

        ' With mStratCat empty, the page name StratifierForm is returned instead of the base
        ' class's choice of previous page.
        If parentWizard.mStratCat.Count = 0 Then
            Return "StratifierForm"
        Else
            Return MyBase.OnWizardBack()
        End If


    End Function


    Protected Overrides Function OnSetActive() As Boolean
        'Enable and Disable Control Buttons if required
        Me.Wizard.SetWizardButtons(Utility.WizardButton.Back Or _
                                   Utility.WizardButton.Finish)
        Return MyBase.OnSetActive()
    End Function

   
End Class
