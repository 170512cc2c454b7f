Imports Ltas.Utility
Imports Ltas.Import

Public Class PersonOptionalsForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Protected Overrides Function OnWizardNext() As String
        'check to see that a fixed stratifier name has been selected
        Dim wiz As ImportWizard = Me.Parent
        Dim colName As String
        Dim FixSource As DataTable = gridFixed.DataSource
        Dim r As Integer

        For r = 0 To FixSource.Rows.Count - 1
            ' Test for DBNull before anything else, because assigning DBNull to the String colName
            ' would throw.
            If gridFixed.Item(r, 0) Is System.DBNull.Value Then
                MsgBox("Name of fixed stratifier cannot be blank.")
                gridFixed.CurrentCell = New DataGridCell(r, 0)
                ' Returning before MyBase.OnWizardNext() leaves every column list and mapping
                ' unchanged until all rows pass.
                Return Me.Name
            Else
                colName = gridFixed.Item(r, 0)
                If colName.Trim = "" Then
                    MsgBox("Name of fixed stratifier cannot be blank.")
                    gridFixed.CurrentCell = New DataGridCell(r, 0)
                    Return Me.Name
                Else
                    'check to see if the specified name is an essential column. Check to make sure they didn't do it
                    Dim iCol As Import.ImportColumn

                    For Each iCol In wiz.mPersonColumns.Values
                        ' Only non-stratifier columns are reserved. A name that is already a fixed
                        ' stratifier passes, so returning to this page keeps earlier entries
                        ' valid.
                        If iCol.Stratify = False And colName = iCol.Name Then
                            MsgBox("The name " & colName & " is reserved an cannot be used as the name of a fixed stratifier")
                            gridFixed.CurrentCell = New DataGridCell(r, 0)
                            Return Me.Name
                        End If
                    Next
                End If
            End If
        Next

        'This stuff deals with the optional columns. It is sensitive to the state of the checkboxes.
        'If a box is unchecked, any columns that are activated by that checkbox will be disabled.
        ImportWizard.ProcessConditionalColumn("RiskBeginDate", "Risk Begin", 0, 0, 10, cbIncludeRiskBegin.Checked, "INT", False, wiz.mPersonColumns)
        ImportWizard.ProcessConditionalColumn("Name", "Name", 0, 0, 45, cbIncludeName.Checked, "INT", False, wiz.mPersonColumns)
        'Fixed stratifiers below

        ' The fixed columns. 
        ' First, delete all the old unused fixed columns from the master list
        Dim FixCol As Ltas.Import.ImportColumn
        Dim Tab As System.Data.DataTable = gridFixed.DataSource
        Dim f As Boolean = False

        ' Rescan from the start after each call, so enumeration of Values never continues after
        ' the collection may have changed. The loop ends only when a full pass finds every
        ' Stratify column still named in the grid, or finds none.
        While Not f
            f = True

            For Each FixCol In wiz.mPersonColumns.Values
                If FixCol.Stratify Then
                    f = False

                    Dim i As Integer

                    For i = 0 To Tab.Rows.Count - 1
                        If gridFixed.Item(i, 0) = FixCol.Name Then
                            f = True
                            Exit For
                        End If
                    Next

                    If f = False Then
                        ImportWizard.ProcessConditionalColumn(FixCol.Name, "", 0, 0, 15, False, FixCol.Type, True, wiz.mPersonColumns)
                        Exit For
                    End If
                End If
            Next
        End While

        'Then, add or update the columns in the mPersonColumn list no longer sensitive to state of checkbox.
        Dim i2 As Integer

        ' This runs after the removal pass. Grid names are then either added as new EXT
        ' stratifiers or have only their label refreshed.
        For i2 = 0 To Tab.Rows.Count - 1
            'if the name is not in the person stratify list, add it.
            If wiz.mPersonColumns.ContainsKey(gridFixed.Item(i2, 0)) = False Then 'Neither name is in the listing, add the column
                If Not gridFixed.Item(i2, 1) Is System.DBNull.Value Then
                    ImportWizard.ProcessConditionalColumn(gridFixed.Item(i2, 0), gridFixed.Item(i2, 1), 0, 0, 15, True, "EXT", True, wiz.mPersonColumns)
                Else 'label field was empty. 
                    ' A blank description makes the label the same as the name.
                    ImportWizard.ProcessConditionalColumn(gridFixed.Item(i2, 0), gridFixed.Item(i2, 0), 0, 0, 15, True, "EXT", True, wiz.mPersonColumns)
                End If
            Else
                Dim tmpIColumn As ImportColumn

                tmpIColumn = wiz.mPersonColumns(gridFixed.Item(i2, 0))

                If Not (gridFixed.Item(i2, 1) Is System.DBNull.Value) Then
                    tmpIColumn.Label = gridFixed.Item(i2, 1)
                Else 'label field was empty. 
                    tmpIColumn.Label = gridFixed.Item(i2, 0)
                End If
            End If
        Next

        'Refreshes the column choice 
        Dim ColArray() As ImportColumn

        ' With zero columns the upper bound is -1, which gives an empty array.
        ReDim ColArray(wiz.mPersonColumns.Count - 1)
        wiz.mPersonColumns.Values.CopyTo(ColArray, 0)

        If wiz.mFileFormat.rbFixedASCII.Checked Then
            wiz.SetColumnMap(wiz.mPersonFixed.gridMapPF, wiz.mPersonColumns, wiz.mFileFormat.txtPersonFile.Text, wiz.mRawPerson)
            wiz.mPersonFixed.cmboFieldsPF.Items.Clear()
            Array.Sort(ColArray)

            Dim piColumn As Ltas.Import.ImportColumn

            For Each piColumn In ColArray
                wiz.mPersonFixed.cmboFieldsPF.Items.Add(piColumn)
            Next

            wiz.mPersonFixed.txtRawPF.Text = wiz.mRawPerson(1)
        Else
            wiz.SetColumnMap(wiz.mPersonDelimited.gridMapPD, wiz.mPersonColumns, wiz.mFileFormat.txtPersonFile.Text, Nothing)
            wiz.mPersonDelimited.cmboFieldsPD.Items.Clear()
            Array.Sort(ColArray)

            Dim piColumn As Ltas.Import.ImportColumn

            For Each piColumn In ColArray
                wiz.mPersonDelimited.cmboFieldsPD.Items.Add(piColumn)
            Next
        End If

        If cbIncludeRiskBegin.Checked Then
            wiz.mTimeAtRisk.cbFromPersonData.Enabled = True
        Else
            ' Unchecking also clears the box, so the time-at-risk page cannot keep using a risk
            ' begin date that is no longer imported.
            wiz.mTimeAtRisk.cbFromPersonData.Enabled = False
            wiz.mTimeAtRisk.cbFromPersonData.Checked = False
        End If

        Return MyBase.OnWizardNext()
    End Function

    Private Sub cbIncludeFixed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIncludeFixed.CheckedChanged
        gridFixed.Visible = cbIncludeFixed.Checked
        lblFixedDelete.Visible = cbIncludeFixed.Checked

        If cbIncludeFixed.Checked = False Then
            Dim tab As System.Data.DataTable = gridFixed.DataSource

            ' Emptying the table here means the next Next removes every fixed stratifier from
            ' mPersonColumns.
            tab.Clear()
        Else
            gridFixed.Focus()
        End If
    End Sub
End Class
