' Runs one study import through ImportEngine and shows its progress, record counts and elapsed
' time. Import clears and stores the completed flags, sets mStartTime and calls Execute, which
' blocks until the import ends. While it runs, OnProgress events fill the progress bar and count
' labels, and Timer1 ticks read mStartTime and the person total to show elapsed time and rate. The
' Cancel button's caption also serves as run state: "Cancel" while running, "Close" after a cancel
' or failure, "Finished!" after success. The button and closing handlers both test that caption.
Imports Ltas.Utility.Utils
Imports Ltas.Objects
Imports Ltas.Utility.FileSystem
Imports Ltas.Import
Imports Ltas.Database

Public Class ImportProgressForm

#Region " Constructors "

  ''' <summary>
  ''' Import needs this constructor, because the parameterless one leaves the study and both
  ''' connections as Nothing.
  ''' </summary>
  Public Sub New(ByVal systemConnection As SqlClient.SqlConnection, ByVal studyConnection As SqlClient.SqlConnection, ByVal study As Ltas.Objects.Study)
    Me.New()
    mSystemConnection = systemConnection
    mStudyConnection = studyConnection
    mStudy = study
    mStartTime = Date.MinValue
  End Sub

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
  End Sub

#End Region

#Region " Member variables "
  Private mStudy As Study
  Private mSystemConnection As SqlClient.SqlConnection
  Private mStudyConnection As SqlClient.SqlConnection
  ''' <summary>
  ''' Date.MinValue means no import is running, and Timer1_Tick skips its updates while it holds
  ''' that value.
  ''' </summary>
  Private mStartTime As Date
#End Region

#Region " Import test "

  Public Sub Import()

    Me.Cursor = Cursors.WaitCursor
    ' DoEvents lets the wait cursor paint before Execute ties up the UI thread.
    Application.DoEvents()

    'reset options
    mStudy.ImportOptions.Completed = False
    ' Both flags are stored as False before the import starts, so an interrupted run leaves them
    ' unset.
    mStudy.ImportOptions.Update(mStudyConnection)
    mStudy.StratifyOptions.Completed = False
    mStudy.StratifyOptions.Update(mStudyConnection)

    'initialize statistics
    ImpEngine = New ImportEngine

    'initialize timer
    mStartTime = Date.Now

    Dim completed As Boolean = False

    'begin import
    Try
      ' If Execute throws, completed stays False and the failure branch below runs.
      completed = ImpEngine.Execute(mSystemConnection, mStudyConnection, mStudy)
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try

    If Not completed Then
      MsgBox("Import abnormally terminated. See Exceptions report for details.")
      btnCancel.Text = "Close"
      StatusBar1.Text = "Import abnormally terminated."
      ImpEngine.Cancel()
    Else
      Beep()
      ' Execute can return True after a cancel. The "Close" caption or IsCanceled tells a cancel
      ' apart from a success, so Completed is set only for a success.
      If btnCancel.Text = "Close" Or ImpEngine.IsCanceled Then
        StatusBar1.Text = "Import canceled!"
      Else
        btnCancel.Text = "Finished!"
        StatusBar1.Text = "Import completed successfully"
        mStudy.ImportOptions.Completed = True
      End If
    End If

    'reset timer
    mStartTime = Date.MinValue

    'update import options
    Try
      ' The options are saved whatever the outcome, so the stored Completed flag matches this run.
      mStudy.ImportOptions.Update(mStudyConnection)
    Catch ex As Exception
      MsgBox("Unable to save import options:" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
    End Try

    Me.Cursor = Cursors.Default

  End Sub

  Private WithEvents ImpEngine As ImportEngine
  Private Sub ImpEngine_OnProgress(ByVal inFile As String, ByVal progressDescription As String, ByVal percentComplete As Integer) Handles ImpEngine.OnProgress

    ' Values above 100 are capped at 100 before they go to the progress bar.
    If percentComplete > 100 Then
      percentComplete = 100
    End If
    ProgressBar1.Value = percentComplete
    StatusBar1.Text = progressDescription

    'Determine total number of histories, outcomes, persons and gap-fills
    'and the number of each that have been eliminated.

    Dim totalHistories, totalOutcomes, totalPersons, _
        eliminatedHistories, eliminatedOutcomes, eliminatedPersons As Integer

    totalHistories = 0
    totalOutcomes = 0
    totalPersons = 0
    eliminatedHistories = 0
    eliminatedOutcomes = 0
    eliminatedPersons = 0

    ' Each key is split on colons and its record type is taken from part 3. For example,
    ' "a:b:c:Person" adds its count to the person total. Other record types are ignored, and a key
    ' with fewer than four parts throws.
    For Each key As String In ImpEngine.TotalStats.Keys
      Dim parts() As String = key.Split(":"c)
      Dim recordType As String = parts(3)
      If recordType = "History" Then
        totalHistories += ImpEngine.TotalStats(key)
      ElseIf recordType = "Outcome" Then
        totalOutcomes += ImpEngine.TotalStats(key)
      ElseIf recordType = "Person" Then
        totalPersons += ImpEngine.TotalStats(key)
      End If
    Next
    For Each key As String In ImpEngine.EliminationStats.Keys
      Dim parts() As String = key.Split(":"c)
      Dim recordType As String = parts(3)
      If recordType = "History" Then
        eliminatedHistories += ImpEngine.EliminationStats(key)
      ElseIf recordType = "Outcome" Then
        eliminatedOutcomes += ImpEngine.EliminationStats(key)
      ElseIf recordType = "Person" Then
        eliminatedPersons += ImpEngine.EliminationStats(key)
      End If
    Next

    ' The history total includes gap-fills, but the available-history figure subtracts
    ' eliminations from the total without them.
    lblHistoryTotal.Text = totalHistories + ImpEngine.GapFills
    lblOutcomeTotal.Text = totalOutcomes
    lblPersonTotal.Text = totalPersons
    lblHistoryElim.Text = eliminatedHistories
    lblOutcomeElim.Text = eliminatedOutcomes
    lblPersonElim.Text = eliminatedPersons

    lblHistoryAvail.Text = totalHistories - eliminatedHistories
    lblOutcomeAvail.Text = totalOutcomes - eliminatedOutcomes
    lblPersonAvail.Text = totalPersons - eliminatedPersons

    lblGapFills.Text = ImpEngine.GapFills

    Application.DoEvents()

  End Sub

  Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    If mStartTime <> Date.MinValue Then
      ' figure out time
      Dim diff As TimeSpan
      Dim newDate As Date = Date.Now
      diff = newDate.Subtract(mStartTime)
      ' TimeSpan.ToString adds a fraction after a dot when there is one, so "00:01:05.1234567" is
      ' cut to "00:01:05".
      If Not (diff.ToString.IndexOf(".") = -1) Then
        lblTimer.Text = diff.ToString.Substring(0, diff.ToString.IndexOf("."))
      Else
        lblTimer.Text = diff.ToString()
      End If
      ' figure our rate
      lblStatus.Text = FormatNumber(CType(lblPersonTotal.Text, Single) / diff.TotalSeconds, 2) & " persons/second"
      Application.DoEvents()
    End If
  End Sub

  Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    ' While running, the first click cancels the engine and turns the button into Close, and the
    ' next click closes the form.
    If btnCancel.Text = "Cancel" Then
      btnCancel.Text = "Close"
      ImpEngine.Cancel()
    Else
      CType(Me.ParentForm, MainForm).UpdateMenus()
      Me.Close()
    End If
  End Sub

  Private Sub ImportProgressForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    ' Closing during a run cancels the engine and refreshes the parent menus. Once the caption is
    ' no longer "Cancel", this handler does nothing and the form closes normally.
    If btnCancel.Text = "Cancel" Then
      btnCancel.Text = "Close"
      ImpEngine.Cancel()
      CType(Me.ParentForm, MainForm).UpdateMenus()
      Me.Close()
    End If
  End Sub

#End Region

End Class
