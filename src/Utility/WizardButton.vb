Namespace Utility

    ''' <summary>
    ''' The wizard buttons a page asks for through WizardForm.SetWizardButtons, combined with Or.
    ''' </summary>
    <Flags()> Public Enum WizardButton
        Back = 1
        [Next] = 2
        Finish = 4
    End Enum

End Namespace
