''' <summary>
''' Wizard page where the user picks the person, outcome and history import files and the file
''' format. The three browse handlers share one OpenFileDialog, so each sets its own title and
''' filter before showing it, then copies the chosen path into the matching text box. The view
''' handlers open a file only after ImportWizard.ValidImportFile accepts its path. Advancing checks
''' the files in the order person, outcome, history, and returning this page's Name keeps the wizard
''' here.
''' </summary>
Public Class FileFormatForm
    Inherits Ltas.Utility.InteriorWizardPage

    Protected Overrides Function OnWizardNext() As String
        ' The checks stop at the first rejected file, so a bad person file means outcome and
        ' history are not checked on this attempt.
        If Not ImportWizard.ValidImportFile("Person", txtPersonFile.Text) Then Return Me.Name
        If Not ImportWizard.ValidImportFile("Outcome", txtOutcomeFile.Text) Then Return Me.Name
        If Not ImportWizard.ValidImportFile("History", txtHistoryFile.Text) Then Return Me.Name

        ' Only when all three files pass does the base class decide the next page.
        Return MyBase.OnWizardNext()
    End Function

    Private Sub rbDelimitedASCII_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDelimitedASCII.CheckedChanged
        cmboDelimiter.Enabled = rbDelimitedASCII.Checked
        ' This runs whenever the button's checked state changes, so turning delimited ASCII on or
        ' off resets the delimiter to the first entry.
        cmboDelimiter.SelectedIndex = 0
    End Sub

    Private Sub btnBrowsePerson_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowsePerson.Click
        OpenFileDialog1.Title = "Select a Person Import File"
        OpenFileDialog1.Filter = "Person Data Files (*.txt,*.csv,*.dos,*.per)|*.per;*.dos;*.csv;*.txt|All Files (*.*)|*.*"
        ' Cancelling the dialog leaves the text box unchanged.
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            txtPersonFile.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub btnBrowseHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseHistory.Click
        OpenFileDialog1.Title = "Select a History Import File"
        OpenFileDialog1.Filter = "History Data Files (*.txt,*.csv,*.dos,*.exp)|*.exp;*.dos;*.csv;*.txt|All Files (*.*)|*.*"
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            txtHistoryFile.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub btnBrowseOutcome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseOutcome.Click
        OpenFileDialog1.Title = "Select an Outcome Import File"
        OpenFileDialog1.Filter = "Outcome Data Files (*.txt,*.csv,*.dos,*.out)|*.out;*.dos;*.csv;*.txt|All Files (*.*)|*.*"
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            txtOutcomeFile.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub btnViewPerson_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewPerson.Click
        If ImportWizard.ValidImportFile("Person", Me.txtPersonFile.Text) Then
            ' Each click shows a new modeless viewer, and viewers opened earlier stay open
            ' alongside it.
            Dim viewFile As Form = New ViewImportFileForm(Me.txtPersonFile.Text)
            viewFile.Text = "Person File - " & Me.txtPersonFile.Text
            viewFile.Show()
        End If
    End Sub

    Private Sub btnViewOutcome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewOutcome.Click
        If ImportWizard.ValidImportFile("Outcome", Me.txtOutcomeFile.Text) Then
            Dim viewFile As Form = New ViewImportFileForm(Me.txtOutcomeFile.Text)
            viewFile.Text = "Output File - " & Me.txtOutcomeFile.Text
            viewFile.Show()
        End If
    End Sub

    Private Sub btnViewHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewHistory.Click
        If ImportWizard.ValidImportFile("History", Me.txtHistoryFile.Text) Then
            Dim viewFile As Form = New ViewImportFileForm(Me.txtHistoryFile.Text)
            viewFile.Text = "History File - " & Me.txtHistoryFile.Text
            viewFile.Show()
        End If
    End Sub
End Class
