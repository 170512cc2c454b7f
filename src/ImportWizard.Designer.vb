<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportWizard
    Inherits Utility.WizardForm

#Region " Windows Form Designer generated code "

	Friend mImportOptions As ImportOptionsForm
	Friend mProjectOptions As ProjectOptionsForm
	Friend mFileFormat As FileFormatForm
    Friend mPersonOptionals As PersonOptionalsForm
    Friend mPersonRecoding As PersonRecodingForm
    Friend mPersonFixed As PersonFixedForm
    Friend mPersonDelimited As PersonDelimitedForm
    Friend mTimeAtRisk As TimeAtRiskForm
    Friend mOutcomeIcdRev As OutcomeIcdRevForm
    Friend mOutcomeFixed As OutcomeFixedForm
    Friend mOutcomeDelimited As OutcomeDelimitedForm
	Friend mHistoryOptionals As HistoryOptionalsForm
	Friend mHistoryFixed As HistoryFixedForm
	Friend mHistoryDelimited As HistoryDelimitedForm
	Private mFinalPage As ImportFinalPageForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents mHelp As System.Windows.Forms.Button
	Private WithEvents mFinish As System.Windows.Forms.Button

	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'm_backButton
        '
        Me.m_backButton.Location = New System.Drawing.Point(260, 10)
        '
        'm_nextButton
        '
        Me.m_nextButton.Location = New System.Drawing.Point(335, 10)
        '
        'm_cancelButton
        '
        Me.m_cancelButton.Location = New System.Drawing.Point(420, 10)
        '
        'm_finishButton
        '
        Me.m_finishButton.Location = New System.Drawing.Point(335, 10)
        '
        'm_separator
        '
        Me.m_separator.Size = New System.Drawing.Size(503, 2)
        '
        'ImportWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(497, 360)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "ImportWizard"
        Me.Text = "Import Wizard"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
