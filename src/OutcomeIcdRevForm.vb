' Lets the user choose whether terminal and underlying flags go into the outcome import, and how
' the ICD or disease code revision is found for each record. On Next it checks the revision choice
' and updates the shared outcome column set. It then loads those columns into the fixed-width or
' delimited mapping page and picks the next page. AdjustForCauseMap must run first to fill the
' global revision combo box, whose items differ in type between the two cause map kinds. Back and
' Next routing follows the radio buttons on the file-format page.
Imports Ltas.Objects
Imports Ltas.Import
Imports System.Data.SqlClient

Public Class OutcomeIcdRevForm
    Inherits Ltas.Utility.InteriorWizardPage

    ''' <summary>
    ''' For fixed-width files, Back jumps to the person fixed-width page; otherwise the wizard's
    ''' default order applies.
    ''' </summary>
    Protected Overrides Function OnWizardBack() As String
        Dim iw As ImportWizard = CType(Me.Parent, ImportWizard)
        ' Return the name of the appropriate page to go to when the 'Back' button is clicked
        If iw.mFileFormat.rbFixedASCII.Checked Then
            Return "PersonFixedForm"
        Else
            Return MyBase.OnWizardBack()
        End If
    End Function

    Protected Overrides Function OnWizardNext() As String
        Dim iw As ImportWizard = CType(Me.Parent, ImportWizard)

        ' Enforce form related rules
        If rbGlobalICD.Checked = True And cbGlobalICD.SelectedIndex = -1 Then
            MsgBox("Please select the global revision.")
            Return Me.Name
        End If

        ' The contemporaneous option is unchecked and disabled for disease code maps, so one of
        ' the other two options must then be chosen.
        If rbComtempICD.Checked = False And rbGlobalICD.Checked = False And _
            rbOutcomeFileICD.Checked = False Then
            MsgBox("Please select a revision option.")
            Return Me.Name
        End If

        ' Compile a list of selected fields
        ImportWizard.ProcessConditionalColumn("TerminalFlag", "Terminal", _
            0, 0, 1, cbIncludeTerminal.Checked, "INT", False, iw.mOutcomeColumns)
        ImportWizard.ProcessConditionalColumn("UnderlyingFlag", "Underlying", _
            0, 0, 1, cbIncludeUnderlying.Checked, "INT", False, iw.mOutcomeColumns)

        ' The contemporaneous option is enabled only for ICD cause maps, so its Enabled state
        ' picks the "ICD Revision" or plain "Revision" column label.
        If rbComtempICD.Enabled Then
            ImportWizard.ProcessConditionalColumn("ICDRev", "ICD Revision", _
                0, 0, 2, rbOutcomeFileICD.Checked, "INT", False, iw.mOutcomeColumns)
        Else
            ImportWizard.ProcessConditionalColumn("ICDRev", "Revision", _
                0, 0, 2, rbOutcomeFileICD.Checked, "INT", False, iw.mOutcomeColumns)
        End If

        ' Set the columns on the relevant map grid...
        Dim parray(iw.mOutcomeColumns.Count - 1) As ImportColumn
        iw.mOutcomeColumns.Values.CopyTo(parray, 0)

        If iw.mFileFormat.rbFixedASCII.Checked Then
            iw.SetColumnMap( _
                iw.mOutcomeFixed.gridMapOF, _
                iw.mOutcomeColumns, _
                iw.mFileFormat.txtOutcomeFile.Text, _
                iw.mRawOutcome)
            ' Clear the listbox and repopulate it with columns...
            iw.mOutcomeFixed.cmboFieldsOF.Items.Clear()
            ' Sorting uses ImportColumn's own comparison.
            Array.Sort(parray)
            For Each col As ImportColumn In parray
                iw.mOutcomeFixed.cmboFieldsOF.Items.Add(col)
            Next
            ' Shows the raw outcome line at index 1, so mRawOutcome needs at least two entries.
            iw.mOutcomeFixed.txtRawOF.Text = iw.mRawOutcome(1)
        Else
            iw.SetColumnMap( _
                iw.mOutcomeDelimited.gridMapOD, _
                iw.mOutcomeColumns, _
                iw.mFileFormat.txtOutcomeFile.Text, _
                Nothing)
            ' Clear the listbox and repopulate it with columns...
            iw.mOutcomeDelimited.cmboFieldsOD.Items.Clear()
            Array.Sort(parray)
            For Each col As ImportColumn In parray
                iw.mOutcomeDelimited.cmboFieldsOD.Items.Add(col)
            Next
        End If

        ' Only the delimited format jumps by name; fixed-width falls through to the default next
        ' page.
        If iw.mFileFormat.rbDelimitedASCII.Checked Then
            Return "OutcomeDelimitedForm"
        Else
            Return MyBase.OnWizardNext()
        End If
    End Function

    Public Sub AdjustForCauseMap(ByVal causeMap As CauseMapSet)
        Const fmtSubtitleLabel As String = "Use these options to control what fields are included in the import file and select how {0} revisions should be determined."
        Const fmtRevisionLabel As String = "Use {0} Revision:"
        Dim iw As ImportWizard = CType(Parent, ImportWizard)

        ' Clear the global ICD combo box, just in case...
        cbGlobalICD.Items.Clear()

        If causeMap.IsIcd Then
            ' Adjust text to be accurate for ICD cause mappings...
            m_subtitleLabel.Text = String.Format(fmtSubtitleLabel, "ICD")
            mRevisionLabel.Text = String.Format(fmtRevisionLabel, "ICD")
            rbComtempICD.Enabled = True

            Dim rev As IcdRevision
            Dim revs As New IcdRevisionCollection
            revs.Load(iw.mSystemConnection)
            For Each rev In revs.Values
                cbGlobalICD.Items.Add(rev)
                ' Preselects the study's stored global revision when its Id matches.
                If rev.Id = iw.Study.ImportOptions.IcdRevisionGlobalRev Then
                    cbGlobalICD.SelectedItem = rev
                End If
            Next
        Else
            ' Adjust text to be accurate for disease code cause mappings...
            m_subtitleLabel.Text = String.Format(fmtSubtitleLabel, "Disease Code")
            mRevisionLabel.Text = String.Format(fmtRevisionLabel, "Disease Code")
            rbComtempICD.Enabled = False
            ' Clearing the check stops a hidden contemporaneous choice from satisfying the
            ' validation in OnWizardNext.
            rbComtempICD.Checked = False

            ' Load the available ICD Revisions...
            Dim cmd As New SqlCommand( _
                "SELECT DISTINCT ICDRevisionID " & _
                "FROM CauseMap " & _
                "WHERE CauseMapSetID = @CauseMapSetID" & _
                " ORDER BY ICDRevisionID", iw.mSystemConnection)
            cmd.Parameters.AddWithValue("@CauseMapSetID", causeMap.Id)
            Dim rdr As SqlDataReader = cmd.ExecuteReader()
            While rdr.Read()
                ' Items here are plain integers, unlike the IcdRevision objects in the ICD branch,
                ' so code reading SelectedItem must handle both types.
                cbGlobalICD.Items.Add(rdr.GetInt32(0))
                If rdr.GetInt32(0) = iw.Study.ImportOptions.IcdRevisionGlobalRev Then
                    cbGlobalICD.SelectedItem = rdr.GetInt32(0)
                End If
            End While
            ' Closing the reader frees the shared system connection for later commands.
            rdr.Close()
        End If
    End Sub

    Private Sub rbGlobalICD_CheckedChanged( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
      Handles rbGlobalICD.CheckedChanged
        ' The global revision combo box is usable only while the global option is selected.
        cbGlobalICD.Enabled = rbGlobalICD.Checked
    End Sub
End Class
