' Wizard page that collects a rate set, a study end date and optional global categorical names,
' and checks them before moving on. Going forward, it validates the rate choice and end date, then
' changes sibling pages held by the parent ImportWizard to suit the chosen rate set, then checks
' the grid names. Returning this page's own name keeps the wizard here.
Imports Ltas.Utility
Imports Ltas.Objects

Public Class ProjectOptionsForm
    Inherits Ltas.Utility.InteriorWizardPage

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Protected Overrides Function OnWizardBack() As String

        If MsgBox("The next page back will reload import settings and overwrite any changes you have made." + vbCrLf + vbCrLf + "Are you sure you want to go back?", _
                     MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, _
                     Nothing) = MsgBoxResult.No Then
            ' Returning this page's name instead of the base result cancels the move back.
            Return Me.Name
        End If

        Return MyBase.OnWizardBack()

    End Function

    Protected Overrides Function OnWizardNext() As String

        Dim list As DataTable
        Dim causeMaps As CauseMapSet
        Dim last As CalendarPeriod
        ' The page must be parented by an ImportWizard, whose other pages are changed below.
        Dim wiz As ImportWizard = CType(Me.Parent, ImportWizard)

        If cmboRates.SelectedItem Is Nothing Then
            MsgBox("Please select the rates you wish to use for this study.")
            Return Me.Name
        End If

        Dim rates As RateSet = CType(cmboRates.SelectedItem, RateSet)
        ' Categories are loaded before calendar periods are read; the last period is taken as the
        ' one ending latest, so its EndDate caps the study end.
        rates.LoadCategories()
        last = rates.CalendarPeriods(rates.CalendarPeriods.Count - 1)
        If dtStudyEnd.Value > last.EndDate Then
            MsgBox(String.Format("The selected rate set requires that the study end date be no later than {0}", last.EndDate.ToShortDateString))
            Return Me.Name
        End If

        'If rate set denotes proportions of population and not actual rates,
        'disable 'includes people who die on study start' checkbox and set to unchecked
        If rates.Proportions Then
            ' For proportion rate sets, this option and the risk-begin option are forced off and
            ' locked, and every time-at-risk start option is cleared.
            wiz.mPersonRecoding.cbIncludeAlive.CheckState = CheckState.Unchecked
            wiz.mPersonRecoding.cbIncludeAlive.Enabled = False

            wiz.mPersonOptionals.cbIncludeRiskBegin.Enabled = False
            wiz.mPersonOptionals.cbIncludeRiskBegin.Checked = False
            'if rate set denotes proportions of population and not actual rates
            wiz.mTimeAtRisk.cbFromPersonData.Checked = False
            wiz.mTimeAtRisk.cbFirstExpDate.Checked = False
            wiz.mTimeAtRisk.cbGlobalDate.Checked = False
            wiz.mTimeAtRisk.cbStudyBeginDate.Checked = False
        Else
            ' Indeterminate restores the tri-state default; the risk-begin box is re-enabled but
            ' its checked state is left alone.
            wiz.mPersonRecoding.cbIncludeAlive.CheckState = CheckState.Indeterminate
            wiz.mPersonRecoding.cbIncludeAlive.Enabled = True
            wiz.mPersonOptionals.cbIncludeRiskBegin.Enabled = True
        End If

        ' Loads the cause map set named by the rate set, so the ICD page matches the rates.
        causeMaps = New CauseMapSet
        causeMaps.Load(wiz.mSystemConnection, rates.CauseMapSetId)
        wiz.mOutcomeIcdRev.AdjustForCauseMap(causeMaps)
        wiz.mTimeAtRisk.AdjustForRateSet(rates)

        list = DirectCast(gridGlobalCats.DataSource, DataTable)
        Dim r As Integer
        For r = 0 To list.Rows.Count - 1

            ' DBNull is tested first because converting it to String would fail; whitespace-only
            ' names are then rejected, and CurrentCell moves to the bad row.
            If gridGlobalCats.Item(r, 0) Is DBNull.Value Then
                MsgBox("Name of global categorical cannot be blank.")
                gridGlobalCats.CurrentCell = New DataGridCell(r, 0)
                Return Me.Name
            End If
            Dim s As String
            s = CType(gridGlobalCats.Item(r, 0), String)
            If s.Trim = "" Then
                MsgBox("Name of global categorical cannot be blank.")
                gridGlobalCats.CurrentCell = New DataGridCell(r, 0)
                Return Me.Name
            End If
        Next

        ' Runs only once every check above has passed.
        wiz.initRateControls()

        Return MyBase.OnWizardNext()

    End Function

    Private Sub cbIncludeGlobalCats_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIncludeGlobalCats.CheckedChanged
        gridGlobalCats.Visible = cbIncludeGlobalCats.Checked
        lblGlobalCatDelete.Visible = cbIncludeGlobalCats.Checked
        If cbIncludeGlobalCats.Checked = False Then
            ' Emptying the table means unchecked global categoricals leave zero rows for
            ' OnWizardNext to check.
            CType(gridGlobalCats.DataSource, DataTable).Clear()
        Else
            gridGlobalCats.Focus()
        End If
    End Sub

End Class
