' Runs a stratify job on the UI thread and shows its counts, elapsed time and throughput while it
' runs. Stratify creates the engine, sets the start time the timer reads, then blocks in Execute
' while progress events fill the labels and pump messages so the button and timer still respond.
' The button's caption doubles as run state, and the click and closing handlers test for Cancel.
Imports Ltas.Objects
Imports System.Data.SqlClient
Imports Ltas.Stratify

Partial Public Class StratifyProgressForm

#Region " Private Members "

    Private mStudy As Study
    Private mSystemConnection As SqlConnection
    Private mStudyConnection As SqlConnection
#End Region

    ''' <summary>
    ''' Chains to the parameterless constructor first so the designer controls exist before the
    ''' fields are set.
    ''' </summary>
    Public Sub New(ByVal systemConnection As SqlConnection, ByVal studyConnection As SqlConnection, ByVal study As Study)

        MyClass.New()

        mSystemConnection = systemConnection
        mStudyConnection = studyConnection
        mStudy = study
        ' MinValue means no run is active, so Timer1_Tick does nothing.
        mStartTime = DateTime.MinValue

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private WithEvents StratEngine As StratifyEngine

#Region " Implementation "

#Region " Public Interface "

    Public Sub Stratify()

        Cursor = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents() ' This ensures that an attempted menu click does not go through after this is finished

        ' Create the Stratify Engine
        StratEngine = New StratifyEngine()

        mStartTime = DateTime.Now
        mStudy.StratifyOptions.Completed = False

        ' Execute returns False on abnormal termination.
        If Not StratEngine.Execute(mSystemConnection, mStudyConnection, mStudy) Then
            MsgBox("Stratify abnormally terminated. See Rejections report for details.")
            btnCancel.Text = "Close"
            StatusBar1.Text = "Stratify abnormally terminated."
            StratEngine.Cancel()
        Else
            Beep()
            ' Close here means Cancel was pressed during the run, so Execute returned True after a
            ' cancel.
            If btnCancel.Text = "Close" Then
                StatusBar1.Text = "Stratify canceled!"
            Else
                btnCancel.Text = "Finished!"
                StatusBar1.Text = "Stratify completed successfully"

                If lblNumerator.Text <> CStr(mStudy.StratifyOptions.Numerator) Then
                    StatusBar1.Text = "Calculated numerator: " & CStr(mStudy.StratifyOptions.Numerator)
                End If
                ' Only for non-proportion rate sets; if the numerator message was already set it
                ' is kept, giving e.g. "Calculated numerator: 12; Calculated denominator: 3.50".
                If Not mStudy.RateSet.Proportions And lblDenominator.Text <> FormatNumber(mStudy.StratifyOptions.Denominator, 2) Then
                    StatusBar1.Text = CStr(IIf(StatusBar1.Text.StartsWith("Calculated numerator: "), StatusBar1.Text & "; ", "")) & "Calculated denominator: " & FormatNumber(mStudy.StratifyOptions.Denominator, 2)
                End If
            End If
        End If

        ' Resetting the sentinel stops the timer from updating elapsed time and rate.
        mStartTime = DateTime.MinValue

        Cursor = Cursors.Default

    End Sub

#End Region

#Region " Routines "

#End Region

#Region " Events "

    Private Sub StratEngine_OnProgress(ByVal progressDescription As String, ByVal percentComplete As Integer, ByVal personCount As Integer, ByVal personReject As Integer, ByVal historyCount As Integer, ByVal historyReject As Integer, ByVal numeratorCount As Integer, ByVal denominatorCount As Long) Handles StratEngine.OnProgress

        ProgressBar1.Value = percentComplete

        ' Set status bar text
        StatusBar1.Text = progressDescription

        lblHistoryTotal.Text = CStr(historyCount)
        lblPersonTotal.Text = CStr(personCount)

        lblHistoryElim.Text = CStr(historyReject)
        lblPersonElim.Text = CStr(personReject)

        lblHistoryAvail.Text = CStr(historyCount - historyReject)
        lblPersonAvail.Text = CStr(personCount - personReject)

        lblNumerator.Text = CStr(numeratorCount)
        If mStudy.RateSet.Proportions Then
            ' Proportion denominators are shown as whole counts.
            lblDenominator.Text = FormatNumber(denominatorCount, 0)
        Else
            ' Other denominators are divided by 365.25, so 730.5 shows as 2.00.
            lblDenominator.Text = FormatNumber(denominatorCount / 365.25, 2)
        End If

        ' Lets the labels repaint and queued clicks and ticks run while Execute holds the UI
        ' thread.
        Application.DoEvents()

    End Sub

    Private mStartTime As DateTime

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If mStartTime <> DateTime.MinValue Then
            Dim mEndTime As DateTime = DateTime.Now
            Dim mElapsedTime As TimeSpan = mEndTime.Subtract(mStartTime)
            ' A TimeSpan with fractional seconds prints as 00:01:05.1234567; cutting at the dot
            ' shows 00:01:05.
            If mElapsedTime.ToString.IndexOf(".") <> -1 Then
                lblTimer.Text = mElapsedTime.ToString.Substring(0, mElapsedTime.ToString.IndexOf("."))
            Else
                lblTimer.Text = mElapsedTime.ToString
            End If

            ' The "0" prefix makes an empty label parse as zero; 500 persons over 4 seconds shows
            ' 125.00.
            lblStatus.Text = FormatNumber(CSng("0" & lblPersonTotal.Text) / mElapsedTime.TotalSeconds, 2) & " persons/second"

            Application.DoEvents()
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Clicks before Stratify has created the engine are ignored.
        If Not StratEngine Is Nothing Then
            If btnCancel.Text = "Cancel" Then
                btnCancel.Text = "Close"
                ' The engine is asked to stop and Stratify reports the cancel once Execute
                ' returns.
                StratEngine.Cancel()
            Else
                ' Assumes the form's ParentForm is a MainForm.
                CType(Me.ParentForm, MainForm).UpdateMenus()
                Me.Close()
            End If
        End If

    End Sub

    Private Sub StratifyProgressForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Closing mid-run cancels the engine and refreshes the menus; otherwise the close goes
        ' ahead unchanged.
        If btnCancel.Text = "Cancel" Then
            btnCancel.Text = "Close"
            StratEngine.Cancel()
            CType(Me.ParentForm, MainForm).UpdateMenus()
            Me.Close()
        End If

    End Sub

#End Region

#End Region

End Class
