Option Strict On
Option Explicit On

Imports Ltas.Objects
Public Class LagTimeForm
    Inherits Ltas.Utility.InteriorWizardPage

    Protected Overrides Function OnWizardNext() As String
        Dim parentWizard As StratifyWizard

        parentWizard = CType(Me.Parent, StratifyWizard)
        'mCategoryIndex should be initialized or this page could not have been called so
        'don't bother when changing the direction of the wizard
        parentWizard.mCategoryIndex = 0

        If parentWizard.mStratCat.Count > 0 Then
            'There are some non-intrinsic stratifiers/agents to define categories for so go to the first one
            parentWizard.mCategory.InitCategoryPage(parentWizard.mCategoryIndex)
        Else
            'There are no stratifiers/agents to define categories for so go directly to the final page
            Return "StratifyFinalPageForm"
        End If

        Return MyBase.OnWizardNext()
    End Function

    Friend Sub InitLagData()
        Dim v As DataView
        Dim parentWizard As StratifyWizard = CType(Me.Parent, StratifyWizard)
        Dim t As DataTable = New DataTable
        'Use a dataview which is what the datagridview uses
        t.Columns.Add("Agent", Type.GetType("System.String"))
        ' Lag is Int32, so a non-integer entry raises the grid's DataError.
        t.Columns.Add("Lag", Type.GetType("System.Int32"))
        t.Columns.Add("Units", Type.GetType("System.String"))
        For Each currentAgent As Ltas.Objects.Agent In parentWizard.mAgents.Values
            Dim row As DataRow
            Dim strat As String = ""
            ' This reads mStratCat, so it must run after the stratifier page has rebuilt it.
            For Each stratifier As TemporalStratifier In parentWizard.mStratCat
                If currentAgent.Id = stratifier.AgentId Then
                    If strat.Length > 0 Then
                        strat += ","
                    End If
                    ' The stratifier name must start with the agent name plus one separator
                    ' character. For example, agent "Dust" with "Dust-Peak" yields "Peak". A
                    ' shorter name throws.
                    strat += stratifier.Name.Substring(currentAgent.Name.Length + 1)
                End If
            Next
            'If there are stratifiers for the agent then add the data for the datagridview
            If strat.Length > 0 Then
                row = t.NewRow
                ' With two stratifiers the label looks like "Dust (Peak,Cumulative)".
                row.Item("Agent") = currentAgent.Name & " (" & strat & ")"
                row.Item("Lag") = currentAgent.LagValue
                row.Item("Units") = currentAgent.LagUnits
                t.Rows.Add(row)
            End If
        Next
        'Add a row for the status variable info
        Dim o As Object
        ' STAT rows come from the stratifier page's checked list. They get the study-wide status
        ' lag, not an agent's lag.
        For Each o In parentWizard.mStratifier.listStratifiers.CheckedItems
            Dim row As DataRow
            If o.GetType Is GetType(TemporalStratifier) Then
                If CType(o, TemporalStratifier).StratifierType = "STAT" Then
                    row = t.NewRow
                    row.Item("Agent") = CType(o, TemporalStratifier).Name & " (inactive)"
                    row.Item("Lag") = parentWizard.mStratifyOptions.StatusLagTimeValue
                    row.Item("Units") = parentWizard.mStratifyOptions.StatusLagTimeUnits
                    t.Rows.Add(row)
                End If
            End If
        Next
        v = New DataView(t)
        ' The grid rows are fixed. Users may only edit Lag and Units.
        v.AllowNew = False
        v.AllowDelete = False
        gridLagTimes.DataSource = v
    End Sub

    Private Sub gridLagTimes_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles gridLagTimes.DataError
        MsgBox("Lag value is not valid. Please specify a numeric value.")
    End Sub

End Class
