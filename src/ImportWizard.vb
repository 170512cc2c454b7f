' Runs a multi-page import wizard that loads a study's import options into page controls, lets the
' user edit them, then writes them back and starts the import. The second constructor stores the
' connections and study and calls initWizardControls, which fills the pages and builds the person,
' outcome and history column tables. Those tables are hashtables keyed by column name that hold
' ImportColumn objects, and ProcessConditionalColumn, SetColumnMap and the two validators work on
' them. On Finish, updateOptions copies every page back into Study.ImportOptions, the options are
' saved through the study connection, the study is reloaded and an ImportProgressForm takes over.
Option Explicit On

Imports System.Data.SqlClient
Imports Ltas.Utility
Imports Ltas.Objects
Imports Ltas.Database
Imports Ltas.Import
Imports System.IO

''' <summary>
''' Page forms are created and owned here, and the Friend members below are visible to other code in
''' the same assembly.
''' </summary>
Public Class ImportWizard

    ''' <summary>
    ''' Read by the Study property only while the wizard has no parent form; once hosted, the parent
    ''' MainForm's study is used instead.
    ''' </summary>
    Private mStudy As Study

    Friend mSystemConnection As SqlConnection
    Friend mStudyConnection As SqlConnection
    ''' <summary>
    ''' Person, outcome and history columns, each keyed by column name and holding ImportColumn
    ''' values, are rebuilt from the stored lists in initWizardControls and flattened back to lists
    ''' in updateOptions.
    ''' </summary>
    Friend mPersonColumns As Hashtable
    Friend mOutcomeColumns As Hashtable
    Friend mHistoryColumns As New Hashtable
    Friend mAgents As New Hashtable
    ''' <summary>
    ''' Each raw buffer has indices 0 to 500; SetColumnMap fills only 1 to 500 with one padded file
    ''' line each, so index 0 is never written there.
    ''' </summary>
    Friend mRawHistory(500) As String
    Friend mRawPerson(500) As String
    Friend mRawOutcome(500) As String
	''' <summary>
	''' When True, the "current" choice on the import options page is hidden and the system default
	''' choice is preselected.
	''' </summary>
	Friend mFirstTime As Boolean

    ''' <summary>
    ''' Parameterless constructor: every page is created and added to this form's controls, but no
    ''' study data is loaded.
    ''' </summary>
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mImportOptions = New ImportOptionsForm()
        mProjectOptions = New ProjectOptionsForm()
		mPersonOptionals = New PersonOptionalsForm()
		mPersonRecoding = New PersonRecodingForm()
		mTimeAtRisk = New TimeAtRiskForm()
		mPersonFixed = New PersonFixedForm()
		mPersonDelimited = New PersonDelimitedForm()
		mOutcomeIcdRev = New OutcomeIcdRevForm()
		mOutcomeFixed = New OutcomeFixedForm()
		mOutcomeDelimited = New OutcomeDelimitedForm()
		mHistoryOptionals = New HistoryOptionalsForm()
		mHistoryFixed = New HistoryFixedForm()
		mHistoryDelimited = New HistoryDelimitedForm()
		mFileFormat = New FileFormatForm()
		mFinalPage = New ImportFinalPageForm()
		Me.Controls.Add(mImportOptions)
        Me.Controls.Add(mProjectOptions)
		Me.Controls.Add(mFileFormat)
		Me.Controls.Add(mPersonOptionals)
		Me.Controls.Add(mPersonRecoding)
		Me.Controls.Add(mTimeAtRisk)
		Me.Controls.Add(mPersonFixed)
		Me.Controls.Add(mPersonDelimited)
		Me.Controls.Add(mOutcomeIcdRev)
		Me.Controls.Add(mOutcomeFixed)
		Me.Controls.Add(mOutcomeDelimited)
		Me.Controls.Add(mHistoryOptionals)
		Me.Controls.Add(mHistoryFixed)
		Me.Controls.Add(mHistoryDelimited)
		Me.Controls.Add(mFinalPage)
		' Because the Click handlers below are bound to these fields with Handles, assigning the
		' base wizard's help and finish buttons is what connects mHelp_Click and
		' WizardForm1_Finish to them.
		mHelp = MyBase.m_helpButton
		mFinish = MyBase.m_finishButton

    End Sub

	''' <summary>
	''' Me.New must run first so the pages exist before initWizardControls fills them. mStudy is set
	''' before that call because the Study property falls back to it while the form has no parent.
	''' </summary>
	Public Sub New(ByVal systemConnection As SqlConnection, ByVal studyConnection As SqlConnection, ByVal study As Study, ByVal firstTime As Boolean)

		Me.New()
		mSystemConnection = systemConnection
		mStudyConnection = studyConnection
		mFirstTime = firstTime
		mStudy = study
		initWizardControls()

	End Sub

    ''' <summary>
    ''' Keeps Number as a 1-based order with no gaps across the table. An included new column is
    ''' appended. An existing one gets a new Number and swaps with its holder, or gets a new
    ''' Position and Width. An excluded one is removed and the numbers above it close the gap.
    ''' Label, type and stratify are applied only when the column is first added.
    ''' </summary>
    Friend Shared Sub ProcessConditionalColumn(ByVal name As String, ByVal label As String, ByVal number As Integer, _
				ByVal pos As Integer, ByVal width As Integer, ByVal included As Boolean, _
				ByVal type As String, ByVal stratify As Boolean, ByVal columns As Hashtable)

		Dim impColumn As ImportColumn

		If included Then
			If Not columns.ContainsKey(name) Then
				impColumn = New ImportColumn(name, label, pos, width)
				' Count is taken before the Add, so a table with three columns gives the new one
				' Number 4.
				impColumn.Number = columns.Count + 1
				impColumn.Stratify = stratify
				impColumn.Type = type
				columns.Add(name, impColumn)
			ElseIf number <> 0 Then
				impColumn = CType(columns.Item(name), ImportColumn)
				Dim oldNumber As Integer = impColumn.Number
				impColumn.Number = number
				' Positive numbers trade places. With A=1, B=2 and C=3, moving C to 1 leaves C=1
				' and A=3, and B is untouched. A negative number is stored without any swap.
				If number > 0 Then
					Dim adjColumn As ImportColumn
					For Each adjColumn In columns.Values
						If (adjColumn.Number = number) And (Not adjColumn Is impColumn) Then
							adjColumn.Number = oldNumber
							Exit For
						End If
					Next
				End If
			ElseIf pos <> 0 Then
				impColumn = CType(columns.Item(name), ImportColumn)
				impColumn.Width = width
				impColumn.Position = pos
			End If
		Else
			' Removal renumbers everything above the removed column. With A=1, B=2 and C=3,
			' dropping B leaves A=1 and C=2.
			If columns.ContainsKey(name) Then
				impColumn = CType(columns.Item(name), ImportColumn)
				columns.Remove(name)
				Dim adjColumn As ImportColumn
				For Each adjColumn In columns.Values()
					If adjColumn.Number > impColumn.Number Then
						adjColumn.Number = adjColumn.Number - 1
					End If
				Next
			End If
		End If

	End Sub

    ''' <summary>
    ''' importFile is only a label for the message text; fileName is the path that is checked. A
    ''' blank path and a missing file each show a message box and return False.
    ''' </summary>
    Public Shared Function ValidImportFile(ByVal importFile As String, ByVal fileName As String) As Boolean

        If fileName = "" Then
            MsgBox("The " & importFile & " import file path is blank.")
            Return False
        ElseIf Not File.Exists(fileName) Then
			MsgBox("The " & importFile & " import file does not exist:" & vbCrLf & vbCrLf & fileName)
			Return False
		End If

		Return True

	End Function

	''' <summary>
	''' Only study.RateSet being Nothing counts as failure; the stored rate set name is shown in the
	''' message.
	''' </summary>
	Public Shared Function ValidRateFile(ByVal study As Study) As Boolean

        If study.RateSet Is Nothing Then
            MsgBox("The rate set '" & study.ImportOptions.RateSet & "' could not be found.")
            Return False
        End If

        Return True

    End Function

	''' <summary>
	''' Every column needs a nonzero Position and Width. Overlap is tested by whether column1's
	''' start lies inside column2's inclusive span Position to Position + Width - 1. Each pair is
	''' checked in both orders, so an overlap is found whichever column starts first. The first
	''' problem found stops the check.
	''' </summary>
	Friend Shared Function ValidateFixedColumns(ByVal columns As Hashtable) As Boolean

		Dim column1, column2 As ImportColumn

		For Each column1 In columns.Values
			If (column1).Position = 0 Or column1.Width = 0 Then
				MsgBox("Field '" + column1.Label + "' has not yet been mapped.")
				Return False
			End If
			For Each column2 In columns.Values
				If Not column1 Is column2 And column1.Position <> 0 Then
					' With column2 at Position 5 and Width 3, the span is 5 to 7. A column1
					' starting at 7 overlaps it, and one starting at 8 does not.
					If column1.Position >= column2.Position And column1.Position <= column2.Position + column2.Width - 1 Then
						MsgBox("Field '" + column1.Label + "' overlaps with field '" + column2.Label + "'")
						Return False
					End If
				End If
			Next
		Next

		Return True

	End Function

	''' <summary>
	''' Only a Number of 0 counts as unmapped, so columns marked -1 pass this check.
	''' </summary>
	Friend Shared Function ValidateDelimitedColumns(ByVal columns As Hashtable) As Boolean

		Dim column As ImportColumn

		For Each column In columns.Values
			If column.Number = 0 Then
				MsgBox("Field '" + column.Label + "' has not yet been mapped.")
				Return False
			End If
		Next

		Return True

	End Function

    ''' <summary>
    ''' A rate set must already be selected in the project options combo, because its database
    ''' supplies the gender and race lists for the recoding grids. Those grids are what
    ''' updateOptions later reads back.
    ''' </summary>
    Friend Sub initRateControls()

        Dim ratesel As RateSet = CType(mProjectOptions.cmboRates.SelectedItem, RateSet)
        Dim ratecon As SqlConnection = DatabaseEngine.OpenRateSetConnection(ratesel.DatabaseName)
        Dim genders As New GenderCollection
        genders.Load(ratecon)
        mPersonRecoding.gridGenders.DataSource = GetGenders(genders)
        Dim races As New RaceCollection
        races.Load(ratecon)
        mPersonRecoding.gridRaces.DataSource = GetRaces(races)
        ratecon.Close()

	End Sub

	Friend Sub initWizardControls()

		' On a first run the "current" option is hidden and the system default is selected.
		' Otherwise the current option is shown and selected.
		mImportOptions.radioCurrent.Visible = Not mFirstTime
		mImportOptions.radioCurrent.Checked = Not mFirstTime
		mImportOptions.radioSystemDefault.Checked = mFirstTime

        Dim rates As New RateSetCollection
        rates.Load(mSystemConnection)
        mProjectOptions.cmboRates.Items.Clear()
		Dim rateSetName As String = Study.ImportOptions.RateSet
		Dim rateSetItem As RateSet
		' The rate set is selected by matching its DatabaseName to the stored name. If none
		' matches, nothing is selected, and initRateControls and updateOptions both need a
		' selection.
		For Each rateSetItem In rates.Values
            mProjectOptions.cmboRates.Items.Add(rateSetItem)
			If rateSetItem.DatabaseName = rateSetName Then
				mProjectOptions.cmboRates.SelectedItem = rateSetItem
			End If
		Next
		mProjectOptions.dtStudyStart.Text = Study.ImportOptions.StudyBeginDate
		mProjectOptions.dtStudyEnd.Text = Study.ImportOptions.StudyEndDate
		mProjectOptions.gridGlobalCats.DataSource = GetCategoricals(Study.ImportOptions)
		' The include checkbox reflects whether any global categoricals are stored, and the grid
		' and its delete label are shown only when it is checked.
		If Study.ImportOptions.Globals.Count > 0 Then
			mProjectOptions.cbIncludeGlobalCats.Checked = True
		Else
			mProjectOptions.cbIncludeGlobalCats.Checked = False
		End If
		mProjectOptions.gridGlobalCats.Visible = mProjectOptions.cbIncludeGlobalCats.Checked
		mProjectOptions.lblGlobalCatDelete.Visible = mProjectOptions.cbIncludeGlobalCats.Checked
		mFileFormat.txtPersonFile.Text = Objects.ImportOptions.FullyQualifyFile(Study.ImportOptions.PersonFile)
		mFileFormat.txtOutcomeFile.Text = Objects.ImportOptions.FullyQualifyFile(Study.ImportOptions.OutcomeFile)
		mFileFormat.txtHistoryFile.Text = Objects.ImportOptions.FullyQualifyFile(Study.ImportOptions.HistoryFile)
		' Any stored format other than "Fixed" is treated as delimited, and only then is the
		' delimiter restored.
		If Study.ImportOptions.FileFormat = "Fixed" Then
			mFileFormat.rbFixedASCII.Checked = True
		Else
			mFileFormat.rbDelimitedASCII.Checked = True
            mFileFormat.cmboDelimiter.Text = Study.ImportOptions.Delimiter
        End If

		' --- GATHER DATA FROM STUDY ----------------------------------------------------

		' Person.
		mPersonColumns = HashtableFromArrayList(Study.ImportOptions.PersonColumns)
		mPersonOptionals.cbIncludeName.Checked = Study.ImportOptions.IncludeName
		mPersonOptionals.cbIncludeRiskBegin.Checked = Study.ImportOptions.IncludeRiskBegin
		mPersonOptionals.gridFixed.DataSource = GetStratifiers(mPersonColumns)
		' The fixed stratifiers checkbox is checked when the stratifier table built from the
		' person columns has any rows.
		If CType(mPersonOptionals.gridFixed.DataSource, DataTable).Rows.Count > 0 Then
			mPersonOptionals.cbIncludeFixed.Checked = True
		Else
			mPersonOptionals.cbIncludeFixed.Checked = False
		End If
		mPersonOptionals.gridFixed.Visible = mPersonOptionals.cbIncludeFixed.Checked
		mPersonOptionals.lblFixedDelete.Visible = mPersonOptionals.cbIncludeFixed.Checked
		' VitalStatus and VitalStatusMappings are parallel lists, so each code is read from the
		' mapping at the index where "alive" or "deceased" sits in VitalStatus.
		If Study.ImportOptions.VitalStatusMappings.Count > 0 Then
			mPersonRecoding.txtAliveCode.Text = CStr(Study.ImportOptions.VitalStatusMappings(Study.ImportOptions.VitalStatus.IndexOf("alive")))
			mPersonRecoding.txtDeceasedCode.Text = CStr(Study.ImportOptions.VitalStatusMappings(Study.ImportOptions.VitalStatus.IndexOf("deceased")))
		End If
		mTimeAtRisk.cbFirstExpDate.Checked = Study.ImportOptions.BeginRiskAtFirstExposed
		mTimeAtRisk.cbGlobalDate.Checked = Study.ImportOptions.BeginRiskUsingGlobal
		' Without a global begin date, the picker is blanked by giving it a custom format of a
		' single space rather than clearing its value.
		If mTimeAtRisk.cbGlobalDate.Checked Then
			mTimeAtRisk.dtGlobal.Enabled = True
			mTimeAtRisk.dtGlobal.Value = Study.ImportOptions.BeginRiskGlobalDate
		Else
			mTimeAtRisk.dtGlobal.CustomFormat = " "
			mTimeAtRisk.dtGlobal.Format = DateTimePickerFormat.Custom
		End If
		mTimeAtRisk.cbStudyBeginDate.Checked = Study.ImportOptions.BeginRiskAtStudyBegin
		mTimeAtRisk.cbFromPersonData.Checked = Study.ImportOptions.BeginRiskFromPersonFile
		mTimeAtRisk.rbDateLastObserved.Checked = Study.ImportOptions.EndRiskAtDlo
		' The end-of-study choice is always set to the opposite of the date-last-observed choice,
		' so exactly one of the two is checked.
		mTimeAtRisk.rbEndOfStudy.Checked = Not mTimeAtRisk.rbDateLastObserved.Checked

		' --- OUTCOME ---------------------------------------------------------------

		mOutcomeIcdRev.cbIncludeTerminal.Checked = Study.ImportOptions.IncludeTerminal
		mOutcomeIcdRev.cbIncludeUnderlying.Checked = Study.ImportOptions.IncludeUnderlying
		mOutcomeIcdRev.rbGlobalICD.Checked = Study.ImportOptions.IcdRevisionUsingGlobal
		mOutcomeIcdRev.rbOutcomeFileICD.Checked = Study.ImportOptions.IcdRevisionFromFile
		mOutcomeIcdRev.rbComtempICD.Checked = Study.ImportOptions.IcdRevisionAtTimeOfDeath
		' The global ICD revision combo is enabled only when the global revision option is
		' selected.
		mOutcomeIcdRev.cbGlobalICD.Enabled = mOutcomeIcdRev.rbGlobalICD.Checked

		mOutcomeColumns = HashtableFromArrayList(Study.ImportOptions.OutcomeColumns)

		' --- HISTORY ---------------------------------------------------------------

		mHistoryColumns = HashtableFromArrayList(Study.ImportOptions.HistoryColumns)
		' The agents table must be loaded before GetStratifiers runs on the history columns,
		' because that call leaves out history columns whose names are agents.
		mAgents = HashtableFromArrayList(Study.ImportOptions.Agents)
		' The agents checkbox is also checked when no history file path is set, even if there are
		' no agents.
		If mAgents.Count > 0 Or mFileFormat.txtHistoryFile.Text.Length = 0 Then
			mHistoryOptionals.cbIncludeAgents.Checked = True
		Else
			mHistoryOptionals.cbIncludeAgents.Checked = False
		End If
		mHistoryOptionals.gridAgents.Visible = mHistoryOptionals.cbIncludeAgents.Checked
		mHistoryOptionals.lblAgentDelete.Visible = mHistoryOptionals.cbIncludeAgents.Checked
		mHistoryOptionals.gridAgents.DataSource = GetAgents(mAgents)
		mHistoryOptionals.gridPersCats.DataSource = GetStratifiers(mHistoryColumns)
        If CType(mHistoryOptionals.gridPersCats.DataSource, DataTable).Rows.Count > 0 Then
            mHistoryOptionals.cbIncludePersCats.Checked = True
        Else
            mHistoryOptionals.cbIncludePersCats.Checked = False
        End If
        mHistoryOptionals.gridPersCats.Visible = mHistoryOptionals.cbIncludePersCats.Checked
        mHistoryOptionals.lblPersCatDelete.Visible = mHistoryOptionals.cbIncludePersCats.Checked

    End Sub

	''' <summary>
	''' Each element is read late-bound through its Name property, which becomes the key. Two
	''' elements with the same Name make Hashtable.Add throw.
	''' </summary>
	Private Shared Function HashtableFromArrayList(ByVal list As ArrayList) As Hashtable

		Dim table As New Hashtable
		Dim obj As Object
		For Each obj In list
			table.Add(obj.Name, obj)
		Next

		Return table
	End Function

    ''' <summary>
    ''' The list follows the hashtable's enumeration order, not the order of the original list.
    ''' Column order survives only through each column's Number and Position.
    ''' </summary>
    Private Shared Function ArrayListFromHashtable(ByVal table As Hashtable) As ArrayList

        Dim list As New ArrayList
        Dim obj As Object
        For Each obj In table.Values
            list.Add(obj)
        Next

        Return list
    End Function

    ''' <summary>
    ''' Mirrors initWizardControls field for field, writing the page controls into
    ''' Study.ImportOptions.
    ''' </summary>
    Private Sub updateOptions()

        Dim options As ImportOptions = Study.ImportOptions

        ' The picker text is converted with CType, so it must parse as a date.
        options.StudyBeginDate = CType(mProjectOptions.dtStudyStart.Text, Date)
        options.StudyEndDate = CType(mProjectOptions.dtStudyEnd.Text, Date)
        Dim selectedRateSet As RateSet = CType(mProjectOptions.cmboRates.SelectedItem, RateSet)
        ' A rate set must be selected here, or reading DatabaseName fails.
        options.RateSet = selectedRateSet.DatabaseName
        SetCategoricals(options, CType(mProjectOptions.gridGlobalCats.DataSource, DataTable))

        options.PersonFile = mFileFormat.txtPersonFile.Text
        options.OutcomeFile = mFileFormat.txtOutcomeFile.Text
        options.HistoryFile = mFileFormat.txtHistoryFile.Text
        If mFileFormat.rbFixedASCII.Checked Then
            options.FileFormat = "Fixed"
        Else
            options.FileFormat = "Delimited"
            options.Delimiter = mFileFormat.cmboDelimiter.Text
        End If

		Dim icdrev As IcdRevision

        ' Person.
        If mPersonOptionals.cbIncludeName.Checked = True Then
            options.IncludeName = True
        Else
            options.IncludeName = False
        End If
        If mPersonOptionals.cbIncludeRiskBegin.Checked = True Then
            options.IncludeRiskBegin = True
        Else
            options.IncludeRiskBegin = False
        End If
        ' The recoding grids hold the DataViews made by GetGenders and GetRaces, so this relies on
        ' initRateControls having set those data sources. The underlying tables are what get
        ' written back.
        SetGenders(CType(mPersonRecoding.gridGenders.DataSource, DataView).Table)
        SetRaces(CType(mPersonRecoding.gridRaces.DataSource, DataView).Table)
		' Written back by the same index lookup as when the values were loaded. Empty lists first
		' get the two entries that the defaults hold.
		If options.VitalStatusMappings.Count = 0 Then
			options.VitalStatus = New ArrayList(New String() {"alive", "deceased"})
			options.VitalStatusMappings = New ArrayList(New String() {"", ""})
		End If
		options.VitalStatusMappings(options.VitalStatus.IndexOf("alive")) = mPersonRecoding.txtAliveCode.Text
		options.VitalStatusMappings(options.VitalStatus.IndexOf("deceased")) = mPersonRecoding.txtDeceasedCode.Text
		If mTimeAtRisk.cbFirstExpDate.Checked Then
			options.BeginRiskAtFirstExposed = True
		Else
			options.BeginRiskAtFirstExposed = False
		End If
		If mTimeAtRisk.cbGlobalDate.Checked Then
			options.BeginRiskUsingGlobal = True
			options.BeginRiskGlobalDate = mTimeAtRisk.dtGlobal.Value
		Else
			options.BeginRiskUsingGlobal = False
			options.BeginRiskGlobalDate = Nothing
		End If
		If mTimeAtRisk.cbStudyBeginDate.Checked Then
			options.BeginRiskAtStudyBegin = True
		Else
			options.BeginRiskAtStudyBegin = False
		End If
		If mTimeAtRisk.cbFromPersonData.Checked Then
			options.BeginRiskFromPersonFile = True
		Else
			options.BeginRiskFromPersonFile = False
		End If
		If mTimeAtRisk.rbDateLastObserved.Checked Then
			options.EndRiskAtDlo = True
		Else
			options.EndRiskAtDlo = False
		End If
		options.PersonColumns = ArrayListFromHashtable(mPersonColumns)

		' --- OUTCOME ---------------------------------------------------------------

        If mOutcomeIcdRev.cbIncludeTerminal.Checked Then
            options.IncludeTerminal = True
        Else
            options.IncludeTerminal = False
        End If
        If mOutcomeIcdRev.cbIncludeUnderlying.Checked Then
            options.IncludeUnderlying = True
        Else
            options.IncludeUnderlying = False
        End If
        ' When the time-of-death option is enabled, the global combo's items are read as
        ' IcdRevision objects. Otherwise the selected item is read as a plain integer revision.
        If mOutcomeIcdRev.rbGlobalICD.Checked Then
            options.IcdRevisionUsingGlobal = True
            If mOutcomeIcdRev.rbComtempICD.Enabled Then
				icdrev = CType(mOutcomeIcdRev.cbGlobalICD.SelectedItem, IcdRevision)
                options.IcdRevisionGlobalRev = icdrev.Id
            Else
                options.IcdRevisionGlobalRev = CType(mOutcomeIcdRev.cbGlobalICD.SelectedItem, Integer)
            End If
        Else
            ' With the global revision off, the stored global revision is reset to 0.
            options.IcdRevisionUsingGlobal = False
            options.IcdRevisionGlobalRev = 0
        End If
		If mOutcomeIcdRev.rbOutcomeFileICD.Checked Then
			options.IcdRevisionFromFile = True
		Else
			options.IcdRevisionFromFile = False
		End If
        If mOutcomeIcdRev.rbComtempICD.Checked Then
            options.IcdRevisionAtTimeOfDeath = True
        Else
            options.IcdRevisionAtTimeOfDeath = False
        End If
		options.OutcomeColumns = ArrayListFromHashtable(mOutcomeColumns)

		' --- HISTORY ---------------------------------------------------------------

		SetAgents(CType(mHistoryOptionals.gridAgents.DataSource, DataTable))
		options.HistoryColumns = ArrayListFromHashtable(mHistoryColumns)

	End Sub

    ''' <summary>
    ''' Globals and GlobalLabels are parallel lists, so row i pairs name i with label i.
    ''' </summary>
    Private Shared Function GetCategoricals(ByVal options As ImportOptions) As DataTable

        Dim table As New DataTable

        table.Columns.Add("Name", Type.GetType("System.String"))
        table.Columns.Add("Description", Type.GetType("System.String"))

        Dim i As Integer
        Dim row As DataRow
        For i = 0 To options.Globals.Count - 1
            row = table.NewRow()
            row("Name") = options.Globals(i)
            row("Description") = options.GlobalLabels(i)
            table.Rows.Add(row)
        Next

        Return table
    End Function

	''' <summary>
	''' One row is made for each gender in the rate set. A stored setting is matched by description,
	''' and an unmatched gender defaults to included with its first letter upper-cased as the code,
	''' so "female" gets "F". The returned view forbids adding and deleting, so the rows stay
	''' exactly the rate set's genders.
	''' </summary>
	Private Function GetGenders(ByVal genders As GenderCollection) As DataView
		Dim table As New DataTable
		table.Columns.Add("Name", Type.GetType("System.String"))
		table.Columns.Add("Code", Type.GetType("System.String"))
		table.Columns.Add("Include", Type.GetType("System.Boolean"))

		Dim genderItem As Gender
		Dim index As Integer
		Dim row As DataRow

		For Each genderItem In genders.Values
			row = table.NewRow()
			index = Study.ImportOptions.Genders.IndexOf(genderItem.Description)

			row.Item("Name") = genderItem.Description
			If index <> -1 Then
				row.Item("Include") = Study.ImportOptions.GenderSelects(index)
				row.Item("Code") = Study.ImportOptions.GenderMappings(index)
			Else
				row.Item("Include") = True
				row.Item("Code") = genderItem.Description.Substring(0, 1).ToUpper
			End If

			table.Rows.Add(row)
		Next

		Dim view As New DataView(table)
		view.AllowNew = False
		view.AllowDelete = False
		Return view
	End Function

	''' <summary>
	''' The three parallel gender lists are rebuilt in table row order. Stored genders that are not
	''' in the table are dropped.
	''' </summary>
	Private Sub SetGenders(ByVal table As DataTable)
		Study.ImportOptions.Genders.Clear()
		Study.ImportOptions.GenderMappings.Clear()
		Study.ImportOptions.GenderSelects.Clear()
		Dim genderName As String
		Dim row As DataRow
		For Each row In table.Rows
			genderName = CStr(row.Item("Name"))
			Study.ImportOptions.Genders.Add(genderName)
			If CBool(row.Item("Include")) Then Study.ImportOptions.GenderSelects.Add(True) Else Study.ImportOptions.GenderSelects.Add(False)
			Study.ImportOptions.GenderMappings.Add(row.Item("Code"))
		Next
	End Sub

	''' <summary>
	''' Race rows follow the same rules as GetGenders: stored settings are matched by description,
	''' and an unmatched race defaults to included with an upper-case first-letter code.
	''' </summary>
	Private Function GetRaces(ByVal races As RaceCollection) As DataView
		Dim table As New DataTable
		table.Columns.Add("Name", Type.GetType("System.String"))
		table.Columns.Add("Code", Type.GetType("System.String"))
		table.Columns.Add("Include", Type.GetType("System.Boolean"))

		Dim raceItem As Race
		Dim index As Integer
		Dim row As DataRow

		For Each raceItem In races.Values
			row = table.NewRow()
			index = Study.ImportOptions.Races.IndexOf(raceItem.Description)

			row.Item("Name") = raceItem.Description
			If index <> -1 Then
				row.Item("Include") = Study.ImportOptions.RaceSelects(index)
				row.Item("Code") = Study.ImportOptions.RaceMappings(index)
			Else
				row.Item("Include") = True
				row.Item("Code") = raceItem.Description.Substring(0, 1).ToUpper()
			End If

			table.Rows.Add(row)
		Next

		Dim view As New DataView(table)
		view.AllowNew = False
		view.AllowDelete = False
		Return view
	End Function

	''' <summary>
	''' The race name, include flag and code lists are cleared and rebuilt together, so they stay
	''' index-aligned.
	''' </summary>
	Private Sub SetRaces(ByVal table As DataTable)
		Study.ImportOptions.Races.Clear()
		Study.ImportOptions.RaceMappings.Clear()
		Study.ImportOptions.RaceSelects.Clear()
		Dim raceName As String
		Dim row As DataRow
		For Each row In table.Rows
			raceName = CStr(row.Item("Name"))
			Study.ImportOptions.Races.Add(raceName)
			If CBool(row.Item("Include")) Then Study.ImportOptions.RaceSelects.Add(True) Else Study.ImportOptions.RaceSelects.Add(False)
			Study.ImportOptions.RaceMappings.Add(row.Item("Code"))
		Next
	End Sub

	''' <summary>
	''' Each flag column defaults to False, so rows typed into the grid start unchecked. Rows built
	''' here from stored agents set every flag explicitly.
	''' </summary>
	Private Shared Function GetAgents(ByVal agents As Hashtable) As DataTable

		Dim table As New DataTable
		Dim col As DataColumn
		col = table.Columns.Add("Name", Type.GetType("System.String"))
		col = table.Columns.Add("Level", Type.GetType("System.Boolean"))
		col.DefaultValue = False
		col = table.Columns.Add("Duration", Type.GetType("System.Boolean"))
		col.DefaultValue = False
		col = table.Columns.Add("TSFE", Type.GetType("System.Boolean"))
		col.DefaultValue = False
		col = table.Columns.Add("TSLE", Type.GetType("System.Boolean"))
		col.DefaultValue = False
		col = table.Columns.Add("Status", Type.GetType("System.Boolean"))
		col.DefaultValue = False

		Dim agentItem As Agent
		Dim row As DataRow
		For Each agentItem In agents.Values
			row = table.NewRow()
			row("Name") = agentItem.Name
			row("Level") = agentItem.StratifyLevel
			row("Duration") = agentItem.StratifyDuration
			row("TSFE") = agentItem.StratifyTsfe
			row("TSLE") = agentItem.StratifyTsle
			row("Status") = agentItem.StratifyStatus
			table.Rows.Add(row)
		Next

		Return table

	End Function

	''' <summary>
	''' Builds a preview grid of up to 500 lines of the import file. Fields are ordered by Position
	''' for fixed width or by Number for delimited. Each mapped field gets a grid column at index
	''' Number - 1, and unmapped positions get "_column_n" placeholder columns. When txtRaw is not
	''' Nothing, each raw line is stored in it.
	''' </summary>
	Friend Sub SetColumnMap(ByVal grid As DataGrid, ByVal columns As Hashtable, ByVal importFile As String, ByRef txtRaw() As String)

		Dim table As New DataTable
		Dim delimiter As String
		Dim i As Integer
		Dim textLine As String
		Dim buff() As String
		Dim column As DataColumn
		Dim gridColumn As DataGridTextBoxColumn

		Dim tableStyle As New DataGridTableStyle
		grid.TableStyles.Clear()
		grid.TableStyles.Add(tableStyle)
		tableStyle.RowHeadersVisible = False
		tableStyle.AllowSorting = False

		' Put the fields in ascending order on position.
		Dim fields(columns.Count - 1) As ImportColumn
		Dim sortKeys(columns.Count - 1) As Integer
		Dim fieldIndex As Integer = 0
		Dim field As ImportColumn
		For Each field In columns.Values
			fields(fieldIndex) = field
			fieldIndex += 1
		Next

		'get the highest position so far if it is not fixed width start pos to count up
		Dim nextPos As Integer = 0
		Dim fieldIdx As Integer
		For fieldIdx = 0 To columns.Count - 1
			With fields(fieldIdx)
				If .Position >= nextPos Then nextPos = .Position + .Width + 1
			End With
		Next

		' If fixed width, assign starting positions to columns that start "pre positioned" 
		' User used the drag drop to move a column 
		For fieldIdx = 0 To columns.Count - 1
			With fields(fieldIdx)
				If mFileFormat.rbFixedASCII.Checked Then
					If .Position = 0 Then
						.Position = nextPos
						nextPos = nextPos + .Width + 1
					End If
					sortKeys(fieldIdx) = (.Position)
				Else
					sortKeys(fieldIdx) = (.Number)
				End If
			End With
		Next

		' Sorts fields by the matching keys, which are positions for fixed width and numbers for
		' delimited.
		Array.Sort(sortKeys, fields)
		fieldIndex = 0
		' In fixed mode, Number is reassigned 1, 2, 3 and so on in position order. Fields with
		' Position -1 get Number -1 and are left out of the grid.
		If mFileFormat.rbFixedASCII.Checked Then
			Dim ic As Integer
			For ic = 0 To columns.Count - 1
				With fields(ic)
					If .Position <> -1 Then
						fieldIndex = fieldIndex + 1
						.Number = (fieldIndex)
					Else
						.Number = -1
					End If
				End With
			Next
		End If

		If mFileFormat.rbDelimitedASCII.Checked Then
			delimiter = mFileFormat.cmboDelimiter.Text
		Else
			delimiter = ""
		End If

		tableStyle.GridColumnStyles.Clear()
		Dim curColNum As Integer = 0
		Dim idx As Integer
		For idx = 0 To columns.Count - 1
			With fields(idx)

				' Delimited gaps become placeholder columns, so fields numbered 1 and 4 produce
				' _column_2 and _column_3 between them. This keeps table column index equal to
				' Number - 1.
				While mFileFormat.rbDelimitedASCII.Checked And (.Number) > (curColNum + 1)
					curColNum += 1
					column = table.Columns.Add("_column_" + CStr(curColNum), Type.GetType("System.String"))
					gridColumn = New DataGridTextBoxColumn()
					gridColumn.MappingName = "_column_" + CStr(curColNum)
					gridColumn.NullText = ""
					tableStyle.GridColumnStyles.Add(gridColumn)
				End While

				If (mFileFormat.rbDelimitedASCII.Checked And (.Number <> -1)) Or (mFileFormat.rbFixedASCII.Checked And .Position <> -1) Then
					column = table.Columns.Add(.Name, Type.GetType("System.String"))
					column.Caption = .Label
					gridColumn = New DataGridTextBoxColumn()
					gridColumn.MappingName = .Name
					gridColumn.HeaderText = .Label

					' A colon in the label splits the header over two lines. A label without one
					' is pushed to the second line, so all headers take two lines.
					If gridColumn.HeaderText.IndexOf(":") > 0 Then
						gridColumn.HeaderText = gridColumn.HeaderText.Replace(":", vbCrLf)
					Else
						gridColumn.HeaderText = vbCrLf + gridColumn.HeaderText
					End If

					gridColumn.NullText = ""
					tableStyle.GridColumnStyles.Add(gridColumn)
					curColNum = .Number
				End If

			End With

		Next

        Dim sr As StreamReader = OpenImportFileStream(importFile)
        textLine = sr.ReadLine()
        ' Only the first line's split length decides how many trailing placeholder columns are
        ' added after the last mapped field.
        buff = ImportEngine.SplitLine(columns, textLine, delimiter)
        While curColNum < buff.Length
            curColNum += 1
            column = table.Columns.Add("_column_" + CStr(curColNum), Type.GetType("System.String"))
            gridColumn = New DataGridTextBoxColumn()
            gridColumn.MappingName = "_column_" + CStr(curColNum)
            gridColumn.NullText = ""
            tableStyle.GridColumnStyles.Add(gridColumn)
        End While

		' One line is read per pass. After the end of the file, ReadLine returns Nothing, and the
		' remaining raw entries are filled with 200 spaces instead of data rows.
		For i = 1 To 500
			If Not textLine Is Nothing Then
				If Not txtRaw Is Nothing Then
					' Raw lines are padded with 100 spaces.
					txtRaw(i) = textLine + New [String](" "c, 100)
				End If
				buff = ImportEngine.SplitLine(columns, textLine, delimiter)

				Dim newrow As DataRow = table.NewRow()
				curColNum = 0
				Dim idy As Integer
				For idy = 0 To columns.Count - 1
					' this column was a duplicate so do not insert it yet
					If (fields(idy).Number <> -1) Then
						If (mFileFormat.rbFixedASCII.Checked) Then
							newrow(fields(idy).Number - 1) = buff(fields(idy).Number - 1)
						Else
							' In delimited mode, split values for skipped numbers are copied into
							' their placeholder columns. Indexes past the end of the split line
							' are skipped, so short lines leave cells empty.
							While fields(idy).Number > (curColNum + 1)
								curColNum += 1
								If curColNum - 1 < buff.Length Then newrow(curColNum - 1) = buff(curColNum - 1)
							End While
							If fields(idy).Number - 1 < buff.Length Then newrow(fields(idy).Number - 1) = buff(fields(idy).Number - 1)
						End If
					End If
				Next

				' Any split values left after the last mapped field fill the trailing placeholder
				' columns. The loop stops at whichever runs out first, the values or the table
				' columns.
				While curColNum < buff.Length AndAlso curColNum < table.Columns.Count
					newrow(curColNum) = buff(curColNum)
					curColNum += 1
				End While
				table.Rows.Add(newrow)
			Else
				If Not txtRaw Is Nothing Then
					txtRaw(i) = New [String](" "c, 200)
				End If
			End If
			textLine = sr.ReadLine()
		Next
		sr.Close()

		grid.DataSource = table

	End Sub

    ''' <summary>
    ''' Returns an open reader that the caller must close, as SetColumnMap does.
    ''' </summary>
    Protected Shared Function OpenImportFileStream(ByVal importFile As String) As StreamReader

        Dim sr As New StreamReader(importFile)

        Return sr

    End Function

    ''' <summary>
    ''' Lists columns flagged Stratify. For the history table only, names that are also agent keys
    ''' are left out, and the table is recognised by reference rather than by content.
    ''' </summary>
    Private Function GetStratifiers(ByVal columns As Hashtable) As DataTable

        Dim table As New DataTable
        table.Columns.Add("Name", Type.GetType("System.String"))
        table.Columns.Add("Description", Type.GetType("System.String"))

        Dim col As ImportColumn
        Dim row As DataRow
        For Each col In columns.Values
            If col.Stratify And (Not (columns Is mHistoryColumns) Or Not mAgents.ContainsKey(col.Name)) Then
                row = table.NewRow()
                row("Name") = col.Name
                row("Description") = col.Label
                table.Rows.Add(row)
            End If
        Next

        Return table
    End Function

    ''' <summary>
    ''' The two parallel lists are rebuilt from the grid. Rows with a blank name are skipped, and a
    ''' missing description falls back to the name so both lists stay the same length.
    ''' </summary>
    Private Shared Sub SetCategoricals(ByVal options As ImportOptions, ByVal table As DataTable)

        options.Globals.Clear()
        options.GlobalLabels.Clear()

        Dim row As DataRow
        For Each row In table.Rows
            If row("Name") <> "" Then
                options.Globals.Add(row("Name"))
                If Not row("Description") Is DBNull.Value Then
                    options.GlobalLabels.Add(row("Description"))
                Else
                    options.GlobalLabels.Add(row("Name"))
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Agents are rebuilt from named rows only, with ids renumbered in row order. Rows "A", blank
    ''' and "B" give A id 1 and B id 2. AndAlso keeps the name comparison away from DBNull rows.
    ''' </summary>
    Private Sub SetAgents(ByVal table As DataTable)

        Dim row As DataRow
        Dim agentItem As Agent
        Dim agents As New ArrayList
        Dim id As Integer = 1
        For Each row In table.Rows
            If Not row("Name") Is DBNull.Value AndAlso row("Name") <> "" Then
                agentItem = New Agent
                agentItem.Name = row("Name")
                agentItem.StratifyLevel = row("Level")
                agentItem.StratifyDuration = row("Duration")
                agentItem.StratifyTsfe = row("TSFE")
                agentItem.StratifyTsle = row("TSLE")
                agentItem.StratifyStatus = row("Status")
                agentItem.Id = id
                id += 1
                agents.Add(agentItem)
            End If
        Next

        Study.ImportOptions.Agents = agents

    End Sub

	Private Sub WizardForm1_Finish(ByVal sender As Object, ByVal e As EventArgs) Handles mFinish.Click

		' updateOptions runs before the Try, so only SqlExceptions from the saving and loading
		' steps are caught and shown.
		updateOptions()

        Try

            ' Mark study not completed while it is being changed.
            Study.ImportOptions.Completed = False
            Study.StratifyOptions.Completed = False
            ' Each options record is updated if it already exists in the study database and
            ' inserted otherwise.
            If ImportOptions.Exists(mStudyConnection) Then
                Study.ImportOptions.Update(mStudyConnection)
            Else
                Study.ImportOptions.Insert(mStudyConnection)
            End If
            If StratifyOptions.Exists(mStudyConnection) Then
                Study.StratifyOptions.Update(mStudyConnection)
            Else
                Study.StratifyOptions.Insert(mStudyConnection)
            End If

			' --- SET UP OUTPUT -------------------------------------------------
			' Get updated study object and configure and open the importer form.

			Study.Load(mSystemConnection, mStudyConnection.Database, Study.DatabaseFile)
			Dim impFm As New ImportProgressForm(mSystemConnection, mStudyConnection, Study)
			impFm.MdiParent = Me.ParentForm
			Me.WindowState = FormWindowState.Normal
			Me.Close()
			impFm.Show()
			impFm.Import()

		Catch sqlEx As SqlException
			MsgBox(sqlEx.Message)
		End Try

	End Sub


#Region " Mapping Properties "

	''' <summary>
	''' While there is no parent form, the stored study is returned. Otherwise the parent must be a
	''' MainForm and its study is used. The setter writes only to the parent, so it needs one.
	''' </summary>
	Public Property Study() As Study
		Get
			If Me.ParentForm Is Nothing Then
				Return mStudy
			Else
				Return CType(Me.ParentForm, MainForm).Study
			End If
		End Get
		Set(ByVal Value As Study)
			CType(Me.ParentForm, MainForm).Study = Value
		End Set
	End Property

#End Region

	''' <summary>
	''' The help topic is the current page's name without a trailing "Form", so a page named
	''' "TimeAtRiskForm" opens "TimeAtRisk.htm". The help file is found relative to the
	''' application's startup folder.
	''' </summary>
	Private Sub mHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mHelp.Click
		' Display help according to bottom most form loaded on the tab.
		Dim formName As String = CurrentPage.Name
		If formName.EndsWith("Form") Then formName = formName.Substring(0, formName.Length - 4)
		Dim helpFile As String = Application.StartupPath + "\..\Doc\LTASUG.chm"
		Help.ShowHelp(Me, helpFile, HelpNavigator.Topic, formName + ".htm")
    End Sub

	Private Sub WizardForm1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Closing refreshes the menus of the parent, which must be a MainForm. MdiParent, as Mono has
		' already taken the closed child off its parent (ParentForm is Nothing) by now.
		CType(Me.MdiParent, MainForm).UpdateMenus()
	End Sub
End Class
