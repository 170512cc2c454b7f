''' <summary>
''' Wizard page for choosing a report style. Choosing direct standardization forces the grid layout
''' and disables the list option until it is cleared. Entering the page offers Back and Next. Moving
''' forward has the parent AnalyzeWizard load the chosen style before the buttons switch to Back and
''' Finish.
''' </summary>
Public Class ReportStyleForm

    Private Sub rbDirectStandardization_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDirectStandardization.CheckedChanged

        If rbDirectStandardization.Checked Then
            rbList.Checked = False
            rbGrid.Checked = True
            rbList.Enabled = False
        Else
            rbList.Enabled = True
        End If

    End Sub

    Protected Overrides Function OnSetActive() As Boolean

        Dim result As Boolean

        ' Set the selections on the wizard buttons.
        MyBase.Wizard.SetWizardButtons(Utility.WizardButton.Back Or Utility.WizardButton.Next)
        result = MyBase.OnSetActive()

        Return result

    End Function

    Protected Overrides Function OnWizardNext() As String

        Dim anaWizard As Ltas.AnalyzeWizard
        Dim result As String

        ' Me.Parent must be an AnalyzeWizard, or the cast throws.
        anaWizard = CType(Me.Parent, AnalyzeWizard)
        anaWizard.LoadReportStyle()

        ' Continue on to the next page in the Wizard.
        MyBase.Wizard.SetWizardButtons(Utility.WizardButton.Back Or Utility.WizardButton.Finish)
        result = MyBase.OnWizardNext()

        Return result

    End Function

End Class
