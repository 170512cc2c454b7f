' Lets the user choose where the study's import options come from: system defaults, PC LTAS
' defaults, the options saved in the open database, or an export XML file. The file route rebuilds
' a whole study from the XML, writes its import, stratify and report settings into the open
' database, and makes it the wizard's study.
Imports Ltas.Utility
Imports Ltas.Objects
Imports System.Windows.Forms.DialogResult

Public Class ImportOptionsForm
    Inherits Ltas.Utility.InteriorWizardPage


    Protected Overrides Function OnWizardNext() As String
        Dim oWizard As ImportWizard = CType(Me.Parent, ImportWizard)
        If Me.radioSystemDefault.Checked Then
            oWizard.Study.ImportOptions = ImportOptions.SystemDefaults()
        ElseIf Me.radioPCLTAS.Checked Then
            oWizard.Study.ImportOptions = ImportOptions.PCLtasDefaults()
        ElseIf Me.radioCurrent.Checked Then
            oWizard.Study.ImportOptions = ImportOptions.Load(oWizard.mStudyConnection)
        ElseIf Me.radioFromImportFile.Checked Then

            ' Returning this page's own name keeps the wizard on this page until a usable file
            ' path is given.
            If Me.txtImportFile.Text.Trim().Length = 0 Then
                MsgBox("Please select an export file.")
                Return Me.Name
            End If
            If Not IO.File.Exists(Me.txtImportFile.Text) Then
                MsgBox("Specified export file does not exist.")
                Return Me.Name
            End If

            Dim oReader As IO.TextReader = New System.IO.StreamReader( _
                        New System.IO.FileStream(Me.txtImportFile.Text, _
                        IO.FileMode.Open))
            Dim sXml As String = oReader.ReadToEnd()
            oReader.Close()

            Dim oStudy As Objects.Study = CType(Objects.Study.ImportXml(sXml), Objects.Study)
            ' The imported study takes the open database's name and file rather than whatever the
            ' XML carried.
            oStudy.DatabaseName = oWizard.Study.DatabaseName
            oStudy.DatabaseFile = oWizard.Study.DatabaseFile

            oStudy.ImportOptions.Update(oWizard.mStudyConnection)
            oStudy.StratifyOptions.Update(oWizard.mStudyConnection)

            Dim oReport As Objects.Report
            ' Reports are matched by name, so a report already in the database is updated and a
            ' new one is inserted.
            For Each oReport In oStudy.AnalyzeReports
                If Objects.Report.Exists(oWizard.mStudyConnection, oReport.Name) Then
                    oReport.Update(oWizard.mStudyConnection)
                Else
                    oReport.Insert(oWizard.mStudyConnection)
                End If
            Next

            oWizard.Study = oStudy

        End If
        ' Runs for every choice, including when no option is checked and the study's import
        ' options stay as they were.
        oWizard.initWizardControls()
        Me.Wizard.SetWizardButtons(WizardButton.Next Or WizardButton.Back)

        Return MyBase.OnWizardNext()
    End Function

    Protected Overrides Function OnSetActive() As Boolean
        Me.Wizard.SetWizardButtons(WizardButton.Next)
        Return MyBase.OnSetActive()
    End Function

    Private Sub btnBrowsePerson_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowsePerson.Click
        Me.OpenFileDialog1.Title = "Select the Project Export File"
        Me.OpenFileDialog1.DefaultExt = ".xml"
        Me.OpenFileDialog1.Filter = "XML file (*.xml)|*.xml"

        Dim diaResult As DialogResult = Me.OpenFileDialog1.ShowDialog()
        ' Picking a file also selects the file option, so the next step uses it.
        If diaResult = Windows.Forms.DialogResult.OK Then
            Me.txtImportFile.Text = Me.OpenFileDialog1.FileName
            Me.radioFromImportFile.Checked = True
        End If
        Return
    End Sub

End Class
