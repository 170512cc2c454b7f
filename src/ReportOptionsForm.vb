' Wizard page that gathers report options and asks its parent AnalyzeWizard to load reference
' groups when an axis choice changes. On Next it blocks leaving the page if grid axes match or a
' save name is missing.
Option Explicit On 

Public Class ReportOptionsForm

    Private Sub cbSaveReport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSaveReport.CheckedChanged
        ' The name box is enabled only while saving is checked; focus moves to it even when
        ' unchecking.
        txtReportName.Enabled = cbSaveReport.Checked
        txtReportName.Focus()
    End Sub

    Private Sub cmboHorizontal_SelectedIndexChanged( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cmboHorizontal.SelectedIndexChanged
        Dim parent As AnalyzeWizard = Me.Parent
        parent.LoadReferenceGroup(cmboHorizontal)
    End Sub

    Private Sub cmboVertical_SelectedIndexChanged( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cmboVertical.SelectedIndexChanged
        Dim parent As AnalyzeWizard = Me.Parent
        ' The vertical choice reloads reference groups only in list style.
        If parent.mReportStyle.rbList.Checked = True Then
            parent.LoadReferenceGroup(cmboVertical)
        End If
    End Sub

    Protected Overrides Function OnWizardNext() As String
        Dim parent As AnalyzeWizard = Me.Parent
        ' In grid style, both axes may not hold the same stratifier.
        If parent.mReportStyle.rbGrid.Checked And parent.mReportOptions.cmboVertical.SelectedItem = parent.mReportOptions.cmboHorizontal.SelectedItem Then
            MsgBox("The same stratifier can not be used for both the horizontal and vertical axes.")
            ' Returning this page's own name keeps the wizard here.
            Return Me.Name
        End If

        If (parent.mReportOptions.cbSaveReport.Checked And _
        parent.mReportOptions.txtReportName.Text.Trim.Length = 0) Then
            MsgBox("Please specify the name to use to save this report.")
            Return Me.Name
        End If
        ' Both checks passed, so the base class chooses the next page.
        Return MyBase.OnWizardNext()
    End Function

End Class
