' Hosts the application's main MDI window and its command-line entry point. Main reads the first
' argument and does one of three things: runs install steps (attach the shipped databases, copy
' the sample project, merge existing cause map sets and rate sets back into the new system
' database), runs uninstall deletions, or starts the UI, restoring an already running process
' window instead of opening a second one. The form holds a system connection for its whole life,
' plus a study connection and Study object that are replaced together whenever a project is
' opened, created or closed. UpdateMenus recomputes menu enablement from the study's import and
' stratify completion flags and rebuilds the recent-projects tail of the File menu from
' SystemOptions. Most menu handlers pass both connections and mStudy on to wizards, report forms
' or export routines.
Imports System.IO
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Imports Ltas.CrossCutting
Imports Ltas.MainApp
Imports Ltas.Database
Imports Ltas.Objects

''' <summary>
''' MDI form for parent application.
''' </summary>
Public Class MainForm

    ''' <summary>
    ''' Passed to ShowWindow so the earlier instance's window is restored to its normal size and
    ''' position before it is brought forward.
    ''' </summary>
    Private Const SW_SHOWNORMAL As Integer = 1
    ''' <summary>
    ''' Opened in the constructor and passed to every wizard, report and tool form; closed only by
    ''' the exit and closing handlers.
    ''' </summary>
    Private mSystemConnection As SqlConnection
    ''' <summary>
    ''' Nothing whenever no project is open; OpenStudy, miFile_New_Click and miFile_Close_Click
    ''' replace or clear it together with mStudy.
    ''' </summary>
    Private mStudyConnection As SqlConnection
    ''' <summary>
    ''' Set when the constructor cannot open the system connection; MainForm_Load then goes straight
    ''' to the exit prompt, and the file-taking constructor skips OpenStudy.
    ''' </summary>
    Private mNewFailed As Boolean
    ''' <summary>
    ''' Rate sets from the system database, keyed by lowercase database name; a project whose name
    ''' matches one is refused, since both would use the same database name.
    ''' </summary>
    Private mRateSets As Objects.RateSetCollection
    ''' <summary>
    ''' Lowercase names of databases a project may not take; filled in the constructor and checked
    ''' by OpenStudy and miFile_New_Click.
    ''' </summary>
    Private mReserved As Hashtable
    ''' <summary>
    ''' The open project; Nothing means none, which is the case UpdateMenus uses to disable every
    ''' project menu.
    ''' </summary>
    Private mStudy As Study

    ''' <summary>
    ''' Win32 ShowWindow, called with a handle narrowed to Integer from
    ''' Process.MainWindowHandle.ToInt32.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True)> _
    Public Shared Function ShowWindow(ByVal hwnd As Integer, ByVal commandShow As Integer) As Integer

    End Function

    ''' <summary>
    ''' Win32 call that brings the other instance's window to the front after ShowWindow has
    ''' restored it.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True)> _
    Public Shared Function SetForegroundWindow(ByVal hwnd As Integer) As Integer

    End Function

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Entry point. Accepts these command-line options:
    ''' Install - set up the SQL Server databases
    ''' Commit, Rollback - no action
    ''' Uninstall - remove the databases
    ''' Any other argument is a project file to open.
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread()> _
    Public Shared Sub Main()
        ' GetCommandLineArgs puts the executable path at index 0, so commands(1) is the first real
        ' argument and UBound > 0 means at least one was given.
        Dim commands As String() = Environment.GetCommandLineArgs()

        If UBound(commands) > 0 Then
            ' Matching is exact and case-sensitive: an argument of "install" in lowercase falls
            ' through to Case Else and is treated as a project file path.
            Select Case commands(1)
                Case "Install"
                    Try
                        ' Load locations of necessary files
                        Dim dataPath As String
                        Dim appPath As String = Application.StartupPath
                        ' LTAS_Study is handled apart from the others below: it becomes the sample
                        ' project file, while the rest are attached as system data.
                        Dim databases As String() = New String() _
                            {"LTAS_Study", "LTAS_Us92ur", "LTAS_Us92up", _
                            "LTAS_Us119ur", "LTAS_Us119up", "LTAS_System"}

                        ' Grant access to application users group
                        If DatabaseEngine.CheckAndStartMsde() Then
                            ' Every install step below runs only when CheckAndStartMsde returns
                            ' True; server access is granted before any database is copied or
                            ' attached.
                            DatabaseEngine.GrantServerAccess("BUILTIN\Users")

                            ' Both collections are read from the system database in place before
                            ' it is replaced below, so entries already present there can be merged
                            ' into the newly attached copy afterwards.
                            Dim rateSets As RateSetCollection = New RateSetCollection
                            Dim maps As CauseMapSetCollection = New CauseMapSetCollection
                            Dim conn As SqlConnection = Nothing
                            Try
                                ' Load cause maps
                                conn = DatabaseEngine.OpenSystemConnection
                                rateSets.Load(conn)
                                maps.Load(conn)
                                ' Maps each cause map set Id to its name. Ids from the old
                                ' database need not match those in the new one, so each rate set
                                ' is later relinked by name rather than by Id.
                                Dim causemapFromId As Hashtable = New Hashtable
                                For Each map As CauseMapSet In maps.Values
                                    causemapFromId.Add(map.Id, map.Name)
                                    ' Each map pulls in its cause map and its full cause list now,
                                    ' while the old database is still attached, so it can be
                                    ' re-inserted in full later.
                                    map.LoadCauseMap(conn)
                                    Dim causes As CauseCollection = New CauseCollection
                                    causes.Load(conn, map.Id)
                                    map.Causes = New ArrayList(causes.Values)
                                Next
                                For Each rs As RateSet In rateSets.Values
                                    ' Stores the rate set's cause map set name, looked up through
                                    ' its old Id; the second block below turns this name back into
                                    ' an Id in the new database.
                                    rs.CauseMapSet = CStr(causemapFromId(rs.CauseMapSetId))
                                Next
                                conn.Close()
                            Catch ex As Exception
                                ' A failure while reading is not rethrown: install continues, and
                                ' the merge below works with whatever entries were loaded before
                                ' the failure.
                                If Not conn Is Nothing Then
                                    conn.Close()
                                End If
                            End Try

                            ' create sample cohorts directory
                            Dim projectsPath As String = GetLtasProjectRoot() + "\My LTAS Projects"
                            ' The projects folder sits under GetLtasProjectRoot and receives the
                            ' sample project file copied below.
                            If Not Directory.Exists(projectsPath) Then
                                Directory.CreateDirectory(projectsPath)
                            End If

                            ' Copy database files to LTAS system data (own it regardless)
                            dataPath = appPath.Substring(0, appPath.LastIndexOf("\") + 1) + "Data\"
                            ' dataPath is the parent of the startup folder plus "Data\"; for a
                            ' startup path of C:\App\bin, LastIndexOf finds the slash before
                            ' "bin", giving C:\App\Data\.
                            For Each dbName As String In databases
                                ' The study template is copied into the projects folder as "Sample
                                ' Cohort.ltas", after any database named "Sample Cohort" is
                                ' deleted; it is not attached here.
                                If dbName = "LTAS_Study" Then ' sample cohort
                                    DatabaseEngine.DeleteDatabase("Sample Cohort")
                                    DatabaseEngine.CopyDatabase(dbName, projectsPath + "\Sample Cohort.ltas")
                                Else
                                    ' Every other database is deleted, its old log file removed,
                                    ' then copied to DataName_Data.LDF, attached from that same
                                    ' path and opened to the Users group, in that order.
                                    DatabaseEngine.DeleteDatabase(dbName)
                                    File.Delete(dataPath + dbName + "_log.LDF")
                                    DatabaseEngine.CopyDatabase(dbName, dataPath + dbName + "_Data.LDF")
                                    DatabaseEngine.AttachDatabase(dbName, dataPath + dbName + "_Data.LDF")
                                    DatabaseEngine.GrantDatabaseAccess(dbName, "BUILTIN\Users")
                                End If
                            Next

                            ' Update LTAS_System to have new legacy rate sets and causemap sets
                            Try
                                ' Reconnects, so this connection now points at the freshly
                                ' attached system database rather than the one read earlier.
                                conn = DatabaseEngine.OpenSystemConnection

                                ' Populate causemap sets findings, rate sets potentially from 1.0 databases
                                Dim oldMaps As New CauseMapSetCollection
                                oldMaps.Load(conn)

                                For Each newMap As CauseMapSet In maps.Values
                                    ' oldMaps is keyed by lowercase name. A map already present in
                                    ' the new database under that name is left alone; only missing
                                    ' ones are inserted along with their causes.
                                    If Not oldMaps.ContainsKey(newMap.Name.ToLower()) Then
                                        newMap.Insert(conn)
                                        ' Reads the map back by name after inserting it, so the
                                        ' newMap.Id passed to ToMajor and ToMinor below belongs to
                                        ' the row just inserted.
                                        newMap.Load(conn, newMap.Name)
                                        For Each mapCause As Cause In newMap.Causes
                                            ' A Minor value of -1 marks a major cause: it is
                                            ' written as a CauseMajor row, and every other cause
                                            ' as a CauseMinor row, both tied to the new map Id.
                                            If mapCause.Minor = -1 Then
                                                Dim major As CauseMajor = mapCause.ToMajor(newMap.Id)
                                                major.Insert(conn)
                                            Else
                                                Dim minor As CauseMinor = mapCause.ToMinor(newMap.Id)
                                                minor.Insert(conn)
                                            End If
                                        Next
                                        ' The cause map is saved last, after the map set and all
                                        ' of its causes exist in the new database.
                                        newMap.SaveCauseMap(conn)
                                    End If
                                Next

                                ' Add any new rate sets whose database does not exist
                                Dim oldRateSets As New RateSetCollection
                                oldRateSets.Load(conn)

                                For Each rs As RateSet In rateSets.Values
                                    ' Rate sets are matched by lowercase database name; only those
                                    ' missing from the new system database are inserted.
                                    If Not oldRateSets.ContainsKey(rs.DatabaseName.ToLower()) Then
                                        Dim rateMapSet As New CauseMapSet()
                                        ' Relinks by name: finds the map set in the new database
                                        ' under the name stored earlier and copies its current Id
                                        ' into the rate set before inserting it.
                                        rateMapSet.Load(conn, rs.CauseMapSet)
                                        rs.CauseMapSetId = rateMapSet.Id
                                        rs.Insert(conn)
                                    End If
                                Next
                                conn.Close()

                            Catch ex As Exception
                                If Not conn Is Nothing Then
                                    conn.Close()
                                End If
                                ' Unlike the first read, failures here are rethrown, so they reach
                                ' the outer handler, which shows the error dialog and exits with
                                ' 1603.
                                Throw
                            End Try

                        End If
                    Catch ex As Exception
                        ' Any exception escaping the install steps ends here: it is shown with its
                        ' stack trace, then the process exits with a nonzero code.
                        Dim dlg As ExceptionDialogForm = New ExceptionDialogForm( _
                            "The following unexpected exception occurred:" + vbCrLf + vbCrLf + _
                            ex.Message, ex.StackTrace)
                        dlg.Text = "LTAS.NET installation failed."
                        dlg.ShowDialog()
                        Environment.Exit(1603) ' Generic Wix install error
                    End Try
                ' Commit and Rollback do nothing, and Main returns without showing any window.
                Case "Commit"
                Case "Rollback"
                Case "Uninstall"
                    Try
                        ' Deletes the listed databases only when the engine check succeeds; any
                        ' exception ends the uninstall quietly with a normal return.
                        If DatabaseEngine.CheckAndStartMsde Then
                            DatabaseEngine.DeleteDatabase("LTAS_Study")
                            DatabaseEngine.DeleteDatabase("LTAS_Us92ur")
                            DatabaseEngine.DeleteDatabase("LTAS_Us92ur99")
                            DatabaseEngine.DeleteDatabase("LTAS_Us92up")
                            DatabaseEngine.DeleteDatabase("LTAS_Us92mr")
                            DatabaseEngine.DeleteDatabase("LTAS_Us92mp")
                        End If
                    Catch ex As Exception
                        Return
                    End Try
                ' Any other first argument is taken as a project file and handed to the
                ' MainForm(String) constructor.
                Case Else
                    ' Determine if we are already running ...
                    Dim instances() As Process = Process.GetProcessesByName( _
                        Process.GetCurrentProcess.ProcessName)

                    ' The process list includes this process, so more than one entry means another
                    ' copy is running; the window of the first process returned is restored
                    ' instead of a new form being started.
                    If instances.Length > 1 Then
                        ' We are already running: restore the previous instance.

                        ShowWindow(instances(0).MainWindowHandle.ToInt32, SW_SHOWNORMAL)
                        SetForegroundWindow(instances(0).MainWindowHandle.ToInt32)
                    Else
                        ' Visual styles are enabled before the form is created; New(String) runs
                        ' the base constructor and then opens the given project.
                        Application.EnableVisualStyles()
                        Application.DoEvents()
                        Application.Run(New MainForm(commands(1)))
                    End If
            End Select
        Else
            ' With no argument, the same single-instance check runs, and the engine is confirmed
            ' to be running before the form tries to connect.
            Dim instances() As Process = Process.GetProcessesByName( _
                Process.GetCurrentProcess.ProcessName)
            If instances.Length > 1 Then
                ShowWindow(instances(0).MainWindowHandle.ToInt32, SW_SHOWNORMAL)
                SetForegroundWindow(instances(0).MainWindowHandle.ToInt32)
            Else
                ' Make sure SQL server is running
                If Not DatabaseEngine.CheckAndStartMsde Then
                    MessageBox.Show( _
                        "Unabled to connect to LTAS System Database:" + vbCrLf + vbCrLf + _
                        "SQL Server Desktop Edition not available", _
                        "LTAS.NET Startup Error", MessageBoxButtons.OK)
                    ' Returning from Main here ends the process without creating the form.
                    Return
                End If
                Application.EnableVisualStyles()
                Application.DoEvents()
                Application.Run(New MainForm)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the form, opens the system connection, loads rate sets, fills the reserved names and
    ''' points the three file dialogs at the projects folder. A SqlException only sets mNewFailed;
    ''' the form is still built so that MainForm_Load can close it, while other exception types
    ''' propagate to the caller.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            mSystemConnection = DatabaseEngine.OpenSystemConnection
        Catch ex As SqlException
            MessageBox.Show( _
                "Unabled to connect to LTAS System Database:" + vbCrLf + vbCrLf + ex.Message, _
                "LTAS.NET Startup Error", MessageBoxButtons.OK)
            mNewFailed = True
        End Try

        Me.IsMdiContainer = True
        mRateSets = New Objects.RateSetCollection
        ' Rate sets are loaded only when the connection opened; otherwise mRateSets stays empty.
        If Not mNewFailed Then mRateSets.Load(mSystemConnection)
        ' Keys are lowercase so lookups with ToLower match any spelling; for example, a project
        ' file named "TempDB.ltas" yields "tempdb" and is refused.
        mReserved = New Hashtable
        mReserved.Add("master", "master")
        mReserved.Add("model", "model")
        mReserved.Add("msdb", "msdb")
        mReserved.Add("tempdb", "tempdb")
        mReserved.Add("ltas_system", "ltas_system")
        ' All three dialogs start in the same projects folder that the install step creates.
        mOpenStudyDialog.InitialDirectory = GetLtasProjectRoot() + "\My LTAS Projects"
        mNewStudyDialog.InitialDirectory = GetLtasProjectRoot() + "\My LTAS Projects"
        mExportSettingsDialog.InitialDirectory = GetLtasProjectRoot() + "\My LTAS Projects"
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first, so the system connection and rate sets are
    ''' ready before OpenStudy checks the name and loads the project.
    ''' </summary>
    Public Sub New(ByVal databaseFile As String)
        Me.New()

        If Not mNewFailed Then OpenStudy(databaseFile)
    End Sub

#End Region

#Region " Event Procedures "

    ''' <summary>
    ''' If the constructor failed, the form goes through the exit handler; otherwise it reads or
    ''' creates the system options, may show the welcome form, then sets up the menus.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mNewFailed Then
            ' Reuses the exit handler, so the user is asked to confirm, and a Yes ends the
            ' application through Application.Exit.
            miFile_Exit_Click(Nothing, Nothing)
            Return
        End If
        Try
            Dim options As Objects.SystemOptions
            ' On the first run there is no options row, so one is inserted with the welcome form
            ' enabled.
            If SystemOptions.Exists(mSystemConnection) Then
                options = SystemOptions.Load(mSystemConnection)
            Else
                options = New SystemOptions()
                options.ShowWelcome = True
                options.Insert(mSystemConnection)
            End If
            ' The welcome form opens as an MDI child of this window and gets the system
            ' connection.
            If options.ShowWelcome Then
                Dim frmWelcome As WelcomeForm = New WelcomeForm(mSystemConnection)
                frmWelcome.MdiParent = Me
                frmWelcome.Show()
            End If
        Catch ex As SqlException
        End Try
        ' SQL errors while reading options are swallowed above, so menus are set up on every path
        ' that reaches this point.
        Me.UpdateMenus()
    End Sub

    ''' <summary>
    ''' Attached by UpdateMenus to each recent-project item, whose Tag holds the full file path. The
    ''' current project is closed first and its fields are cleared, so OpenStudy finds no connection
    ''' to close.
    ''' </summary>
    Private Sub miRecentStudy_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs)
        Dim item As MenuItem = CType(sender, MenuItem)
        Dim pathname As String = CStr(item.Tag)

        If Not mStudyConnection Is Nothing Then
            ' The database name is read before Close because it is needed afterwards to close the
            ' study database.
            Dim studyDatabase As String = mStudyConnection.Database
            mStudyConnection.Close()
            mStudyConnection = Nothing
            mStudy = Nothing
            DatabaseEngine.CloseStudyDatabase(studyDatabase)
        End If
        OpenStudy(pathname)
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then closes the system connection, closes the study connection,
    ''' closes the study database and ends the application.
    ''' </summary>
    Private Sub miFile_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFile_Exit.Click
        Dim response As MsgBoxResult = MsgBox("Are you sure you wish to exit LTAS?", MsgBoxStyle.YesNo)
        If response = MsgBoxResult.Yes Then
            If Not mSystemConnection Is Nothing Then
                mSystemConnection.Close()
                mSystemConnection = Nothing
            End If
            If Not mStudyConnection Is Nothing Then
                Dim studyDatabase As String = mStudyConnection.Database
                mStudyConnection.Close()
                mStudyConnection = Nothing
                mStudy = Nothing
                DatabaseEngine.CloseStudyDatabase(studyDatabase)
            End If
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Handler for each item under Analyze &gt; Reports. The clicked item's Text is the report name
    ''' given to the wizard. Import, Stratify and File are disabled while the report runs.
    ''' </summary>
    Private Sub RunAnalyzeReport(ByVal sender As Object, ByVal e As System.EventArgs)
        miImportData.Enabled = False
        miStratifyData.Enabled = False
        miFile.Enabled = False

        Cursor = Cursors.WaitCursor
        Dim wizard As AnalyzeWizard = New AnalyzeWizard(mSystemConnection, mStudyConnection, CType(sender, MenuItem).Text, mStudy)
        ' When Execute returns False, the saved definition no longer fits the project, so the
        ' wizard is shown for editing and the menus are left disabled on this path.
        If Not wizard.Execute Then
            Cursor = Cursors.Default
            wizard.MdiParent = Me
            wizard.WindowState = FormWindowState.Maximized
            wizard.Show()
            MsgBox("One or more report options is no longer valid due to project changes. Please review and revise your report.", _
                MsgBoxStyle.Information, _
                "Incomplete Report Definition")
        Else
            Cursor = Cursors.Default
            miImportData.Enabled = True
            miFile.Enabled = True
            miStratifyData.Enabled = True
            ' Re-enables all four menus once the report ran; miAnalyze is set here although it was
            ' not disabled above.
            miAnalyze.Enabled = True
        End If
    End Sub

#End Region

#Region " Properties "

    Public Property Study() As Study
        Get
            Return mStudy
        End Get
        Set(ByVal Value As Study)
            mStudy = Value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Enables menus from the project state: with no study, all project menus are off. For example,
    ''' when import is done but stratify is not, Import Data and Stratify Data are on and Analyze is
    ''' off. The File menu tail is then rebuilt from the stored recent projects.
    ''' </summary>
    Public Sub UpdateMenus()
        miFile.Enabled = True
        If mStudy Is Nothing Then
            miImportData.Enabled = False
            miStratifyData.Enabled = False
            miAnalyze.Enabled = False
            miFile_Close.Enabled = False
            miFile_Export.Enabled = False
        Else
            miFile_Close.Enabled = True
            miFile_Export.Enabled = True
            miImportData.Enabled = True
            ' Both branches enable miImport; only miStratifyData depends on the import completion
            ' flag.
            If mStudy.ImportOptions.Completed Then
                miStratifyData.Enabled = True
                miImport.Enabled = True
            Else
                miStratifyData.Enabled = False
                miImport.Enabled = True
            End If
            ' Stratify completion enables Analyze and rebuilds the Reports submenu from the study
            ' database.
            If mStudy.StratifyOptions.Completed Then
                miStratify.Enabled = True
                miAnalyze.Enabled = True
                Me.RefreshReportsMenu()
            Else
                miAnalyze.Enabled = False
            End If
        End If
        Try
            If Not mSystemConnection Is Nothing Then
                Dim options As Objects.SystemOptions = SystemOptions.Load(mSystemConnection)
                ' Removes every item after miFile_LastSeparator, counting down so indexes stay
                ' valid; with 10 items and the separator at index 5, items 9 down to 6 go.
                For i As Integer = miFile.MenuItems.Count - 1 To miFile.MenuItems.IndexOf(miFile_LastSeparator) + 1 Step -1
                    miFile.MenuItems.RemoveAt(i)
                Next
                ' Entries are stored as "name|path". The extra "|" guarantees Split gives at least
                ' two parts: "Demo|C:\a.ltas" becomes {"Demo","C:\a.ltas",""}, while a bare "Old"
                ' becomes {"Old",""}, whose empty path fails File.Exists.
                For Each pathname As String In options.RecentStudies
                    pathname = pathname + "|"
                    Dim entry As String() = pathname.Split("|"c)
                    ' Entries whose file no longer exists are hidden from the menu but stay in the
                    ' stored list.
                    If File.Exists(entry(1)) Then
                        Dim item As MenuItem = miFile.MenuItems.Add(entry(0), New EventHandler(AddressOf miRecentStudy_Click))
                        item.Tag = entry(1)
                    End If
                Next
                ' The separator depends on the stored count, so it is added even when every entry
                ' was hidden above.
                If options.RecentStudies.Count > 0 Then
                    miFile.MenuItems.Add("-")
                End If
                ' Exit was removed by the loop above, so it is added back as the last item.
                miFile.MenuItems.Add(miFile_Exit)
            End If
        Catch ex As SqlException
        End Try
    End Sub

    ''' <summary>
    ''' Resets the title before opening; OpenStudy sets the project title on success.
    ''' </summary>
    Private Sub miFile_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFile_Open.Click
        Dim result As DialogResult = mOpenStudyDialog.ShowDialog()
        If result = DialogResult.OK Then
            Me.Text = "LTAS.NET - Life Table Analysis System"
            OpenStudy(mOpenStudyDialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Closes any open project, then derives the database name from the file name minus its
    ''' extension, so "C:\P\Cohort A.ltas" gives "Cohort A". Names that match a rate set database or
    ''' a reserved name are refused before anything is opened. The method then opens the database,
    ''' loads the Study, sets the title and updates the recent list and menus.
    ''' </summary>
    Private Sub OpenStudy(ByVal databaseFile As String)
        If Not mStudyConnection Is Nothing Then
            mStudyConnection.Close()
            mStudyConnection = Nothing

            If Not mStudy Is Nothing Then
                DatabaseEngine.CloseStudyDatabase(mStudy.DatabaseName)
                mStudy = Nothing
            End If
            UpdateMenus()
        End If

        Dim databaseName As String = Nothing
        Try
            Dim fi As FileInfo = New FileInfo(databaseFile)
            databaseName = fi.Name.Substring(0, fi.Name.Length - fi.Extension.Length)
            If mRateSets.Contains(databaseName.ToLower()) Then
                MessageBox.Show("A rate set with the same database name exists. Please choose another name.", _
                   "LTAS.NET", MessageBoxButtons.OK)
                Return
            ElseIf mReserved.Contains(databaseName.ToLower()) Then
                MessageBox.Show("The database name is reserved and can not be used. Please choose another name.", _
                   "LTAS.NET", MessageBoxButtons.OK)
                Return
            End If
            ' DatabaseEngine opens the study from its file and returns the connection that every
            ' later study call uses.
            mStudyConnection = DatabaseEngine.OpenStudyDatabase(databaseFile)
            Dim displayPath As String = databaseFile
            Dim rootPath As String = GetLtasProjectRoot()
            ' Shows the path relative to the project root: with root C:\Docs and file C:\Docs\My
            ' LTAS Projects\A.ltas, the title gets "My LTAS Projects\A.ltas", where the +1 drops
            ' the backslash.
            If displayPath.StartsWith(rootPath) Then
                displayPath = displayPath.Substring(rootPath.Length + 1)
            End If
            mStudy = New Study
            ' The Study is loaded under the database name the connection reports, together with
            ' the file path it came from.
            mStudy.Load(mSystemConnection, mStudyConnection.Database, databaseFile)
            Me.Text = "LTAS.NET - " + mStudy.DatabaseName + " [" + displayPath + "]"
            MsgBox("Project '" + mStudy.DatabaseName + "' opened.")
            ' Puts this project first in the stored recent list, before UpdateMenus rebuilds the
            ' File menu from that list.
            UpdateRecentStudies(mStudy.DatabaseName, mStudy.DatabaseFile)
            UpdateMenus()
        Catch ex As InvalidOperationException
            MessageBox.Show("Unabled to open the selected LTAS Project:" + vbCrLf + vbCrLf + ex.Message, _
                "LTAS.NET Open Project Error", MessageBoxButtons.OK)
            If Not mStudyConnection Is Nothing Then
                mStudyConnection.Close()
                mStudyConnection = Nothing
                mStudy = Nothing
            End If
            If Not databaseName Is Nothing Then
                DatabaseEngine.CloseStudyDatabase(databaseName)
            End If
        Catch ex As SqlException
            MessageBox.Show("Unabled to open the selected LTAS Project:" + vbCrLf + vbCrLf + ex.Message, _
                "LTAS.NET Open Project Error", MessageBoxButtons.OK)
            If Not mStudyConnection Is Nothing Then
                mStudyConnection.Close()
                mStudyConnection = Nothing
                mStudy = Nothing
            End If
            DatabaseEngine.CloseStudyDatabase(databaseName)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps at most five "name|path" entries, most recent first and one per database name. For
    ''' example, [B|pb, A|pa, C|pc] followed by opening A gives [A|newpath, B|pb, C|pc].
    ''' </summary>
    Private Sub UpdateRecentStudies(ByVal studyDatabase As String, _
            ByVal studyPath As String)
        Dim options As SystemOptions = SystemOptions.Load(mSystemConnection)
        ' The prefix includes "|" so that opening "A" removes "A|..." but not "AB|...".
        studyDatabase = studyDatabase + "|"
        For i As Integer = options.RecentStudies.Count - 1 To 0 Step -1
            If CStr(options.RecentStudies(i)).StartsWith(studyDatabase) Then
                options.RecentStudies.RemoveAt(i)
            End If
        Next
        options.RecentStudies.Insert(0, studyDatabase + studyPath)

        ' Repeatedly removing index 5 trims the list down to its first five entries.
        While options.RecentStudies.Count > 5
            options.RecentStudies.RemoveAt(5)
        End While

        ' Saved to the system database; UpdateMenus reads this stored list back rather than any
        ' copy held here.
        options.Update(mSystemConnection)
    End Sub

    ''' <summary>
    ''' Rebuilds Analyze &gt; Reports from the report names in the study database, each item running
    ''' RunAnalyzeReport; with no study connection, the submenu is left as it is.
    ''' </summary>
    Public Sub RefreshReportsMenu()
        Dim reports As ReportList = New ReportList
        If Not mStudyConnection Is Nothing Then
            reports.Load(mStudyConnection)
            miAnalyze_Reports.MenuItems.Clear()
            For Each reportName As String In reports
                miAnalyze_Reports.MenuItems.Add(reportName, _
                    New EventHandler(AddressOf RunAnalyzeReport))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+Shift+F11 toggles the two PC tool items, which are reached only this way.
    ''' </summary>
    Private Sub MainForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If (e.Shift And e.Control) And _
            e.KeyCode = Keys.F11 Then
            miTools_ComparePC.Visible = Not miTools_ComparePC.Visible
            miTools_ExportPC.Visible = Not miTools_ExportPC.Visible
        End If
    End Sub

    ''' <summary>
    ''' Closes any open project, then loops on the new-project dialog until the name passes every
    ''' check or the user cancels. A refusal is shown with OK and Cancel: OK reopens the dialog,
    ''' Cancel ends the command.
    ''' </summary>
    Private Sub miFile_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFile_New.Click
        If Not mStudyConnection Is Nothing Then
            miFile_Close_Click(sender, e)
        End If

        Dim pathname As String = Nothing, newDatabase As FileInfo = Nothing
        While True
            Dim result As DialogResult = mNewStudyDialog.ShowDialog()
            If result = DialogResult.Cancel Then
                Return
            End If

            pathname = mNewStudyDialog.FileName.Trim()
            newDatabase = New FileInfo(pathname)

            ' Projects on a network drive, names equal to a rate set database and reserved names
            ' are refused, all compared in lowercase without the extension.
            If DatabaseEngine.IsOnNetworkDrive(pathname) Then
                result = MessageBox.Show("LTAS projects can not be opened from a network drive. Please copy the project to your local drive before opening.", _
                   "LTAS.NET", MessageBoxButtons.OKCancel)
            ElseIf mRateSets.Contains(Path.GetFileNameWithoutExtension(pathname).ToLower) Then
                result = MessageBox.Show("A rate set with the same database name exists. Please choose another name.", _
                   "LTAS.NET", MessageBoxButtons.OKCancel)
            ElseIf mReserved.Contains(Path.GetFileNameWithoutExtension(pathname).ToLower) Then
                result = MessageBox.Show("The database name is reserved and can not be used. Please choose another name.", _
                   "LTAS.NET", MessageBoxButtons.OKCancel)
            Else
                Exit While
            End If

            If result = DialogResult.Cancel Then
                Return
            End If
        End While

        Cursor = Cursors.WaitCursor
        mStudy = New Study
        ' The database name is the file name minus its extension, the same rule OpenStudy applies.
        mStudy.DatabaseName = newDatabase.Name.Substring(0, newDatabase.Name.Length - newDatabase.Extension.Length)
        mStudy.DatabaseFile = pathname
        ' A new project starts from system default import options and empty stratify options, both
        ' marked incomplete, so UpdateMenus enables import but not stratify or analyze.
        mStudy.ImportOptions = Objects.ImportOptions.SystemDefaults
        mStudy.StratifyOptions = New StratifyOptions
        mStudy.ImportOptions.Completed = False
        mStudy.StratifyOptions.Completed = False
        ' The rest runs only when creation reports success; otherwise the command only restores
        ' the cursor.
        If DatabaseEngine.CreateNewStudyDatabase(mSystemConnection, mStudy.DatabaseName, mStudy.DatabaseFile, True) Then
            ' Unlike OpenStudy, which opens from the file, the database was just created here, so
            ' it is opened by name.
            mStudyConnection = DatabaseEngine.OpenStudyConnection(mStudy.DatabaseName)
            mStudy.ImportOptions.Insert(mStudyConnection)
            mStudy.StratifyOptions.Insert(mStudyConnection)
            ' Any reports the new Study already carries are written to the new database.
            For Each analyzeReport As Report In mStudy.AnalyzeReports
                analyzeReport.Insert(mStudyConnection)
            Next
            Me.Text = "LTAS.NET - " + mStudy.DatabaseFile + " [" + mStudy.DatabaseName + "]"
            UpdateMenus()

            ' The True argument marks a new project; miImport_Wizard_Click passes False for an
            ' existing one.
            Dim wizard As ImportWizard = _
                New ImportWizard(mSystemConnection, mStudyConnection, mStudy, True)
            wizard.MdiParent = Me
            wizard.WindowState = FormWindowState.Maximized
            wizard.Show()

            UpdateRecentStudies(mStudy.DatabaseName, mStudy.DatabaseFile)
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reruns import with the saved options when the Person, Outcome and History files and the rate
    ''' file all pass the checks, in that order; the first failure opens the import wizard instead.
    ''' </summary>
    Private Sub miImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miImport.Click
        If Not ImportWizard.ValidImportFile("Person", Objects.ImportOptions.FullyQualifyFile(mStudy.ImportOptions.PersonFile)) Then
            miImport_Wizard_Click(sender, e)
        ElseIf Not ImportWizard.ValidImportFile("Outcome", Objects.ImportOptions.FullyQualifyFile(mStudy.ImportOptions.OutcomeFile)) Then
            miImport_Wizard_Click(sender, e)
        ElseIf Not ImportWizard.ValidImportFile("History", Objects.ImportOptions.FullyQualifyFile(mStudy.ImportOptions.HistoryFile)) Then
            miImport_Wizard_Click(sender, e)
        ElseIf Not ImportWizard.ValidRateFile(mStudy) Then
            miImport_Wizard_Click(sender, e)
        Else
            UpdateMenus()
            Dim progress As ImportProgressForm = New ImportProgressForm(mSystemConnection, mStudyConnection, mStudy)
            progress.MdiParent = Me
            progress.Show()
            ' Import is called after Show so the progress form is visible while the import runs.
            progress.Import()
        End If
    End Sub

    ''' <summary>
    ''' The wait cursor plus DoEvents lets the cursor repaint before the report data is built; the
    ''' report form is not given an MDI parent.
    ''' </summary>
    Private Sub miReport_ImportSpecs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miReport_ImportSpecs.Click
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim frm As ReportForm = New ReportForm("ImportOptions.rpt", _
            mStudyConnection, _
            mSystemConnection, _
            mStudy, _
            mStudy.ImportOptions.GenerateReportDataSet(mStudy))
        frm.Text = "Import Options"
        frm.Show()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the detailed import exceptions report; the report form gets no separate data set here,
    ''' unlike the import options report.
    ''' </summary>
    Private Sub miReport_Exceptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miReport_Exceptions.Click
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim frm As ReportForm = New ReportForm("ImportExceptionsDetail.rpt", _
            mStudyConnection, _
            mSystemConnection, _
            mStudy)
        frm.Text = "Import Exceptions"
        frm.Show()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same report flow with the group tree hidden, for the import file summary.
    ''' </summary>
    Private Sub miReport_FileSumm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miReport_FileSumm.Click
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim frm As ReportForm = New ReportForm("ImportExceptionsSummary.rpt", _
            mStudyConnection, _
            mSystemConnection, _
            mStudy)
        frm.Text = "File Summary"
        frm.DisplayGroupTree = False
        frm.Show()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Cohort summary report, also with the group tree hidden.
    ''' </summary>
    Private Sub miReport_CohortSumm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miReport_CohortSumm.Click
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim frm As ReportForm = New ReportForm("ImportSummaryReport.rpt", _
            mStudyConnection, _
            mSystemConnection, _
            mStudy)
        frm.Text = "Cohort Summary"
        frm.DisplayGroupTree = False
        frm.Show()
        Cursor = Cursors.Default
    End Sub

    Private Sub miImport_Wizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miImport_Wizard.Click
        UpdateMenus()
        Dim wizard As ImportWizard = New ImportWizard(mSystemConnection, mStudyConnection, mStudy, False)
        wizard.MdiParent = Me
        wizard.WindowState = FormWindowState.Maximized
        wizard.Show()
    End Sub

    ''' <summary>
    ''' The help file is found relative to the startup folder; from C:\App\bin it resolves to
    ''' C:\App\Doc\LTASUG.chm.
    ''' </summary>
    Private Sub miHelp_Contents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHelp_Contents.Click
        Help.ShowHelp(Me, Application.StartupPath + "\..\Doc\LTASUG.chm", HelpNavigator.TableOfContents)
    End Sub

    Private Sub miHelp_Index_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHelp_Index.Click
        Help.ShowHelp(Me, Application.StartupPath + "\..\Doc\LTASUG.chm", HelpNavigator.Index)
    End Sub

    Private Sub miHelp_Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHelp_Search.Click
        ' Find with an empty keyword opens the help search tab.
        Help.ShowHelp(Me, Application.StartupPath + "\..\Doc\LTASUG.chm", HelpNavigator.Find, "")
    End Sub

    ''' <summary>
    ''' Menus are refreshed, then the stratify wizard opens maximized as an MDI child.
    ''' </summary>
    Private Sub miStratify_Wizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miStratify_Wizard.Click
        UpdateMenus()
        Dim wizard As StratifyWizard = New StratifyWizard(mSystemConnection, mStudyConnection, mStudy)
        wizard.MdiParent = Me
        wizard.WindowState = FormWindowState.Maximized
        wizard.Show()
    End Sub

    Private Sub miHelp_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHelp_About.Click
        Dim dlg As AboutForm = New AboutForm
        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Import exceptions grouped by type, shown through the same report form.
    ''' </summary>
    Private Sub miReport_ExceptionsByType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miReport_ExceptionsByType.Click
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim frm As ReportForm = New ReportForm("ImportExceptionsByType.rpt", _
            mStudyConnection, _
            mSystemConnection, _
            mStudy)
        frm.Text = "Import Exceptions by Type"
        frm.Show()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Applies the saved stratify options to the study database before the progress form starts
    ''' stratifying, and calls Stratify after Show so progress is visible.
    ''' </summary>
    Private Sub miStratify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miStratify.Click
        UpdateMenus()
        StratifyWizard.ApplyOptions(mStudy.StratifyOptions, mStudyConnection)
        Dim frmStratify As StratifyProgressForm = _
            New StratifyProgressForm(mSystemConnection, mStudyConnection, mStudy)
        frmStratify.MdiParent = Me
        frmStratify.Show()
        frmStratify.Stratify()
    End Sub

    ''' <summary>
    ''' Unlike most reports, the data set is built here from the study connection and the Diagnosis
    ''' value of the study's rate set.
    ''' </summary>
    Private Sub miReports_PCD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miReports_PCD.Click
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim reportData As DataSet = PersonalCumulativeList.GenerateReportDataSet(mStudyConnection, mStudy.RateSet.Diagnosis)
        Dim frm As ReportForm = New ReportForm("PersonalCumulative.rpt", _
           mStudyConnection, _
           mSystemConnection, _
           mStudy, _
            reportData)
        frm.DisplayGroupTree = False
        frm.Text = "Personal Cumulative Dose"
        frm.Show()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The stratify options report takes its data set from the study's StratifyOptions.
    ''' </summary>
    Private Sub miReports_StratifyOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miReports_StratifyOptions.Click
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim frm As ReportForm = New ReportForm("StratifyOptions.rpt", _
           mStudyConnection, _
           mSystemConnection, _
           mStudy, _
           mStudy.StratifyOptions.GenerateReportDataSet())
        frm.DisplayGroupTree = False
        frm.Text = "Stratify Options"
        frm.Show()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The stratify summary report uses a summary data set also built from StratifyOptions.
    ''' </summary>
    Private Sub miReports_StratifySummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miReports_StratifySummary.Click
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim frm As ReportForm = New ReportForm("StratifySummary.rpt", _
           mStudyConnection, _
           mSystemConnection, _
           mStudy, _
           mStudy.StratifyOptions.GenerateSummaryDataSet())
        frm.DisplayGroupTree = False
        frm.Text = "Stratify Summary"
        frm.Show()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' An empty report name opens the analyze wizard for a new report definition.
    ''' </summary>
    Private Sub miAnalyze_Wizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAnalyze_Wizard.Click
        UpdateMenus()
        Dim wizard As AnalyzeWizard = New AnalyzeWizard(mSystemConnection, mStudyConnection, "", mStudy)
        wizard.MdiParent = Me
        wizard.WindowState = FormWindowState.Maximized
        wizard.Show()
    End Sub

    ''' <summary>
    ''' A non-empty CustomizeReport from the dialog opens that report in the wizard; otherwise
    ''' reports may have been renamed or removed, so the Reports submenu is rebuilt.
    ''' </summary>
    Private Sub miAnalyze_Modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAnalyze_Modify.Click
        Dim dlg As ManageReportForm = New ManageReportForm(mStudyConnection)
        dlg.ShowDialog()
        If dlg.CustomizeReport <> "" Then
            UpdateMenus()
            Dim wizard As AnalyzeWizard = New AnalyzeWizard(mSystemConnection, mStudyConnection, dlg.CustomizeReport, mStudy)
            wizard.MdiParent = Me
            wizard.WindowState = FormWindowState.Maximized
            wizard.Show()
        Else
            RefreshReportsMenu()
        End If
    End Sub

    ''' <summary>
    ''' Suggests "database name.xml" and writes the study's exported XML with its declaration
    ''' stripped, as the existing comment describes.
    ''' </summary>
    Private Sub miFile_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFile_Export.Click
        Cursor = Cursors.WaitCursor
        mExportSettingsDialog.Title = "Export LTAS Project Settings To File"
        mExportSettingsDialog.DefaultExt = ".xml"
        mExportSettingsDialog.Filter = "XML file (*.xml)|*.xml"
        mExportSettingsDialog.FileName = mStudyConnection.Database + ".xml"
        Dim result As DialogResult = mExportSettingsDialog.ShowDialog()
        If result = DialogResult.OK Then
            ' FileMode.Create overwrites any file already at the chosen path.
            Dim writer As TextWriter = New StreamWriter(New FileStream(mExportSettingsDialog.FileName, FileMode.Create))
            Dim xml As String = mStudy.ExportXml
            ' Drops everything through the "?>" of the XML declaration and the line end after it.
            writer.Write(xml.Substring(xml.IndexOf("?>") + 2).TrimStart())
            writer.Close()
            Cursor = Cursors.Default
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Answering No cancels the close; Yes releases the system connection, then the study
    ''' connection, and closes the study database.
    ''' </summary>
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim response As MsgBoxResult = MsgBox("Are you sure you wish to exit LTAS?", MsgBoxStyle.YesNo)
        If response = MsgBoxResult.No Then
            e.Cancel = True
        Else
            If Not mSystemConnection Is Nothing Then
                mSystemConnection.Close()
                mSystemConnection = Nothing
            End If
            If Not mStudyConnection Is Nothing Then
                Dim studyDatabase As String = mStudyConnection.Database
                mStudyConnection.Close()
                mStudyConnection = Nothing
                mStudy = Nothing
                DatabaseEngine.CloseStudyDatabase(studyDatabase)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stratify rejects report, shown with the group tree hidden.
    ''' </summary>
    Private Sub miStratify_Rejects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miStratify_Rejects.Click
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim frm As ReportForm = New ReportForm("StratifyRejects.rpt", _
           mStudyConnection, _
           mSystemConnection, _
           mStudy)
        frm.DisplayGroupTree = False
        frm.Text = "Stratify Rejects"
        frm.Show()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The export format follows the file name: a name ending in ".xml" gets XML and every other
    ''' name gets CSV. EndsWith is case-sensitive, so "out.XML" is written as CSV. The dialog is
    ''' shared, so title, filter and extension are reset on each use.
    ''' </summary>
    Private Sub miExport_Exceptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExport_Exceptions.Click
        Cursor = Cursors.WaitCursor
        mExportSettingsDialog.Title = "Export Import Exceptions To File"
        mExportSettingsDialog.DefaultExt = ".csv"
        mExportSettingsDialog.Filter = "Comma-delimited Text (*.csv)|*.csv|XML file (*.xml)|*.xml"
        Dim result As DialogResult = mExportSettingsDialog.ShowDialog()
        If result = DialogResult.OK Then
            Dim writer As TextWriter = New StreamWriter(New FileStream(mExportSettingsDialog.FileName, FileMode.Create))
            If mExportSettingsDialog.FileName.EndsWith(".xml") Then
                ImportExceptionList.ExportXml(mStudyConnection, writer)
            Else
                ImportExceptionList.ExportCsv(mStudyConnection, writer)
            End If
            writer.Close()
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Minor causes are chosen first; Cancel there ends the command before the file dialog appears,
    ''' and the selection is passed on as a single string.
    ''' </summary>
    Private Sub miExport_Numerator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExport_Numerator.Click
        Dim dlg As MinorSelectionForm = New MinorSelectionForm(mSystemConnection, mStudy)
        Dim result As DialogResult = dlg.ShowDialog()
        If result = DialogResult.Cancel Then
            Return
        End If

        Dim selected As String = dlg.GetMinors()
        Cursor = Cursors.WaitCursor
        mExportSettingsDialog.Title = "Export Cohort To File"
        mExportSettingsDialog.DefaultExt = ".csv"
        mExportSettingsDialog.Filter = "Comma-delimited Text (*.csv)|*.csv|XML file (*.xml)|*.xml"
        result = mExportSettingsDialog.ShowDialog()
        If result = DialogResult.OK Then
            Dim writer As TextWriter = New StreamWriter(New FileStream(mExportSettingsDialog.FileName, FileMode.Create))
            If mExportSettingsDialog.FileName.EndsWith(".xml") Then
                CohortSummaryList.ExportXml(mStudy, mStudyConnection, selected, writer)
            Else
                CohortSummaryList.ExportCsv(mStudy, mStudyConnection, selected, writer)
            End If
            writer.Close()
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Stratify rejects exported from the study database, with the format chosen by extension.
    ''' </summary>
    Private Sub miExport_Rejects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExport_Rejects.Click
        Cursor = Cursors.WaitCursor
        mExportSettingsDialog.Title = "Export Stratify Rejects To File"
        mExportSettingsDialog.DefaultExt = ".csv"
        mExportSettingsDialog.Filter = "Comma-delimited Text (*.csv)|*.csv|XML file (*.xml)|*.xml"
        Dim result As DialogResult = mExportSettingsDialog.ShowDialog()
        If result = DialogResult.OK Then
            Dim writer As TextWriter = New StreamWriter(New FileStream(mExportSettingsDialog.FileName, FileMode.Create))
            If mExportSettingsDialog.FileName.EndsWith(".xml") Then
                StratifyRejectList.ExportXml(mStudyConnection, writer)
            Else
                StratifyRejectList.ExportCsv(mStudyConnection, writer)
            End If
            writer.Close()
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The export is filtered by the Diagnosis value of the study's rate set, like the personal
    ''' cumulative report.
    ''' </summary>
    Private Sub miExport_PersonalCumulative_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExport_PersonalCumulative.Click
        Cursor = Cursors.WaitCursor
        mExportSettingsDialog.Title = "Export Personal Cumulative To File"
        mExportSettingsDialog.DefaultExt = ".csv"
        mExportSettingsDialog.Filter = "Comma-delimited Text (*.csv)|*.csv|XML file (*.xml)|*.xml"
        Dim result As DialogResult = mExportSettingsDialog.ShowDialog()
        If result = DialogResult.OK Then
            Dim writer As TextWriter = New StreamWriter(New FileStream(mExportSettingsDialog.FileName, FileMode.Create))
            If mExportSettingsDialog.FileName.EndsWith(".xml") Then
                PersonalCumulativeList.ExportXml(mStudyConnection, writer, mStudy.RateSet.Diagnosis)
            Else
                PersonalCumulativeList.ExportCsv(mStudyConnection, writer, mStudy.RateSet.Diagnosis)
            End If
            writer.Close()
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Closes the connection first, then the study database by the name read beforehand, then
    ''' clears the study and resets menus and title.
    ''' </summary>
    Private Sub miFile_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFile_Close.Click
        Dim studyDatabase As String = mStudyConnection.Database
        mStudyConnection.Close()
        mStudyConnection = Nothing
        DatabaseEngine.CloseStudyDatabase(studyDatabase)
        mStudy = Nothing
        UpdateMenus()
        Me.Text = "LTAS.NET - Life Table Analysis System"
    End Sub

    ''' <summary>
    ''' Observed deaths need both connections and the Study, unlike the exports that read only the
    ''' study database.
    ''' </summary>
    Private Sub miExport_ObservedDeaths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExport_ObservedDeaths.Click
        Cursor = Cursors.WaitCursor
        mExportSettingsDialog.Title = "Export Observed Deaths To File"
        mExportSettingsDialog.DefaultExt = ".csv"
        mExportSettingsDialog.Filter = "Comma-delimited Text (*.csv)|*.csv|XML file (*.xml)|*.xml"
        Dim result As DialogResult = mExportSettingsDialog.ShowDialog()
        If result = DialogResult.OK Then
            Dim writer As TextWriter = New StreamWriter(New FileStream(mExportSettingsDialog.FileName, FileMode.Create))
            If mExportSettingsDialog.FileName.EndsWith(".xml") Then
                ObservedDeathList.ExportXml(mStudyConnection, mSystemConnection, mStudy, writer)
            Else
                ObservedDeathList.ExportCsv(mStudyConnection, mSystemConnection, mStudy, writer)
            End If
            writer.Close()
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same export flow for observed diagnoses, also using both connections.
    ''' </summary>
    Private Sub miExport_ObservedDiagnosis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExport_ObservedDiagnosis.Click
        Cursor = Cursors.WaitCursor
        mExportSettingsDialog.Title = "Export Observed Diagnosis To File"
        mExportSettingsDialog.DefaultExt = ".csv"
        mExportSettingsDialog.Filter = "Comma-delimited Text (*.csv)|*.csv|XML file (*.xml)|*.xml"
        Dim result As DialogResult = mExportSettingsDialog.ShowDialog()
        If result = DialogResult.OK Then
            Dim writer As TextWriter = New StreamWriter(New FileStream(mExportSettingsDialog.FileName, FileMode.Create))
            If mExportSettingsDialog.FileName.EndsWith(".xml") Then
                ObservedDiagnosisList.ExportXml(mStudyConnection, mSystemConnection, mStudy, writer)
            Else
                ObservedDiagnosisList.ExportCsv(mStudyConnection, mSystemConnection, mStudy, writer)
            End If
            writer.Close()
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Modal tool on the study connection; its menu item is hidden until Ctrl+Shift+F11.
    ''' </summary>
    Private Sub miTools_ComparePC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miTools_ComparePC.Click
        Dim dlg As ComparePCForm = New ComparePCForm(mStudyConnection)
        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Second hidden tool, also modal and also on the study connection.
    ''' </summary>
    Private Sub miTools_ExportPC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miTools_ExportPC.Click
        Dim dlg As ExportPCForm = New ExportPCForm(mStudyConnection)
        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Cause map sets are imported into the system database through a modal dialog.
    ''' </summary>
    Private Sub miTools_ImportCauseMapSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miTools_ImportCauseMapSet.Click
        Dim dlg As ImportIcdMappingForm = New ImportIcdMappingForm(mSystemConnection)
        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Rate sets are imported into the system database the same way.
    ''' </summary>
    Private Sub miTools_ImportRateSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miTools_ImportRateSet.Click
        Dim dlg As ImportRateSetForm = New ImportRateSetForm(mSystemConnection)
        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Returns the user's Documents folder, or "C:" when that path is empty or on a network drive.
    ''' The result has no trailing backslash, so callers append "\My LTAS Projects". It is Shared
    ''' because Main calls it during install, before any form exists.
    ''' </summary>
    Public Shared Function GetLtasProjectRoot() As String
        Dim rootPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        If rootPath.Length = 0 OrElse _
                DatabaseEngine.IsOnNetworkDrive(rootPath) Then
            rootPath = "C:"
        End If
        Return rootPath
    End Function

    ''' <summary>
    ''' The rate viewer opens as a non-modal MDI child and reads from the system connection.
    ''' </summary>
    Private Sub miTools_ViewRateSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miTools_ViewRateSet.Click
        Dim ratesForm As ViewRatesForm = New ViewRatesForm(mSystemConnection)
        ratesForm.MdiParent = Me
        ratesForm.Show()
    End Sub


#End Region

End Class
