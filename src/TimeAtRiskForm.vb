''' <summary>
''' Wizard page for time-at-risk settings inside an ImportWizard, whose file-format page chooses
''' which page follows this one. Checkbox handlers show a warning, keep two boxes in the
''' indeterminate state, and let the global date picker show a date only while its box is checked.
''' AdjustForRateSet relabels the end-of-risk options depending on whether the rate set is
''' diagnosis-based.
''' </summary>
Public Class TimeAtRiskForm


    Protected Overrides Function OnWizardNext() As String
        ' The cast needs this page to be hosted directly by an ImportWizard; any other parent
        ' fails the conversion.
        Dim parentWizard As ImportWizard = CType(Me.Parent, ImportWizard)
        If parentWizard.mFileFormat.rbDelimitedASCII.Checked Then
            ' Delimited ASCII imports go straight to the delimited person page; every other format
            ' lets the base wizard pick.
            Return "PersonDelimitedForm"
        Else
            Return MyBase.OnWizardNext()
        End If
    End Function

    Private Sub cbFirstExpDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFirstExpDate.Click
        If (cbFirstExpDate.Checked) Then
            MsgBox("Warning: Checking this box will cause all imported exposures to be considered " & vbCrLf & _
                 "when determining the start of risk even if they are not included for " & vbCrLf & _
                 "stratification.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub cbQualifyingBirthday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbQualifyingBirthday.CheckedChanged
        ' Whichever way the user clicks, the box goes back to indeterminate; re-setting the same
        ' state raises no further change.
        cbQualifyingBirthday.CheckState = CheckState.Indeterminate
    End Sub

    Private Sub cbRiskBeginDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRiskBeginDate.CheckedChanged
        cbRiskBeginDate.CheckState = CheckState.Indeterminate
    End Sub

    Private Sub cbGlobalDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGlobalDate.CheckedChanged
        dtGlobal.Enabled = cbGlobalDate.Checked
        If (dtGlobal.Enabled) Then
            dtGlobal.Format = DateTimePickerFormat.Short
        Else
            ' A single-space custom format blanks the picker's text while it is disabled, so no
            ' date appears unused.
            dtGlobal.CustomFormat = " "
            dtGlobal.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        End If
    End Sub

    Public Sub AdjustForRateSet(ByVal rateSet As Ltas.Objects.RateSet)
        ' Diagnosis rate sets also stop risk at the occurrence date, so each option's wording adds
        ' it.
        If (rateSet.Diagnosis) Then
            mEndRiskLabel.Text = "End risk accumulation at:"
            rbEndOfStudy.Text = "Earlier of End of Study or Occurrence Date"
            rbDateLastObserved.Text = "Earliest of Date Last Observed, End of Study or Occurrence Date"
        Else
            mEndRiskLabel.Text = "End risk accumulation for Lost-To-Followup at:"
            rbEndOfStudy.Text = "End of Study"
            rbDateLastObserved.Text = "Earlier of Date Last Observed or End of Study"
        End If
    End Sub
End Class
