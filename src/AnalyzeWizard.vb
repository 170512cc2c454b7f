' Builds a report wizard that gathers category selections, a report style and output options,
' saves them as a report definition and then opens the finished report. The second constructor
' calls LoadReportDefinition, which builds the category and cause tree nodes and the Id-to-node
' maps, restores the page controls from the stored definition, and returns whether that definition
' was incomplete. LoadReportStyle, LoadHorizontalVertical and LoadReferenceGroup re-derive page
' options from the current selections. Finish calls Execute, which reads each node's checkbox
' image through the maps, writes a Report, runs AnalyzeEngine and shows a ReportForm. The maps
' must be built before any of those readers run.
Option Explicit On

Imports System.Collections
Imports System.Collections.SortedList
Imports System.Data.SqlClient
Imports Ltas.Analyze
Imports Ltas.Objects

Public Class AnalyzeWizard

#Region " Class Declarations "
    'Form controls
    Friend mReportStyle As ReportStyleForm
    ''' <summary>
    ''' The page forms are created in the parameterless constructor and added to this form's
    ''' Controls. The other methods read and set their radio buttons, combo boxes and tree views
    ''' directly, so these fields must be set before any Load routine runs.
    ''' </summary>
    Friend mCategorySelection As CategorySelectionForm
    Friend mReportOptions As ReportOptionsForm
    Private mFinalPage As AnalyzeFinalPageForm

    'Class declarations
    Private mStudy As Study                          'Pointer to current study
    ''' <summary>
    ''' Used to load the stored definition, as the report window title, and as the save name put
    ''' into the options page. Saving under this same name skips the replace prompt.
    ''' </summary>
    Private mReportName As String                    'Name of report to be run
    Private mStudyConnection As SqlConnection        'Connection to Study database
    ''' <summary>
    ''' The study connection serves report definitions, stratifiers, their categories and agents.
    ''' The system connection is used only for the cause list of the study's rate set.
    ''' </summary>
    Private mSystemConnection As SqlConnection       'Connection to System Database

    ''' <summary>
    ''' Keyed by gender Id, and each value is the child TreeNode made for that gender under
    ''' mGenderNode. Execute looks up a study gender here to read its checkbox image, so every Id in
    ''' mStudy.GenderCategories must have an entry.
    ''' </summary>
    Private mGenderMap As SortedList                   'Map exclusions to tree nodes
    ''' <summary>
    ''' The group node's image decides two things. Any state other than CHECK_NONE offers Gender as
    ''' a report axis. A state at or above CHECK_PARENT_AND_SOME_CHILDREN makes Execute treat Gender
    ''' as an experienced stratifier.
    ''' </summary>
    Private mGenderNode As TreeNode                    'Node for Gender
    Private mRaceMap As SortedList                     'Map exclusions to tree nodes
    Private mRaceNode As TreeNode                      'Node for Race
    Private mAgeMap As SortedList                      'Map exclusions to tree nodes
    Private mAgeNode As TreeNode                       'Node for Age
    Private mCalPdMap As SortedList                     'Map exclusions to tree nodes
    Private mCalPdNode As TreeNode                          'Node for Calendar Period
    ''' <summary>
    ''' Keyed by cause Id. Key 1 holds the root "Causes" node itself, and every other cause's node
    ''' hangs under the node stored for its ParentId.
    ''' </summary>
    Private mDiseaseMap As SortedList
    Private mDiseaseNode As TreeNode
    ''' <summary>
    ''' Keyed by fixed stratifier Id. Each value is a SortedList whose key 0 holds the stratifier's
    ''' group node and whose other keys are category Ids mapped to their child nodes.
    ''' </summary>
    Private mFixedMap As SortedList
    ''' <summary>
    ''' Keyed by stratifier name and holding the group node. Because a SortedList orders its keys,
    ''' LoadHorizontalVertical adds these names to the axis combos in sorted order, not load order.
    ''' </summary>
    Private mFixedNodes As SortedList
    Private mTemporalMap As SortedList
    ''' <summary>
    ''' Same layout as mFixedMap and mFixedNodes, built for temporal stratifiers.
    ''' </summary>
    Private mTemporalNodes As SortedList
    ''' <summary>
    ''' Loaded once from the system connection for the rate set's cause map set. Execute compares
    ''' the number of selected causes with its Count to decide whether to store "*".
    ''' </summary>
    Private mDiseases As CauseCollection
    Private mFixed As FixedStratifierCollection
    ''' <summary>
    ''' Only stratifiers whose Stratify flag is set get tree nodes. Every loop over these
    ''' collections skips the others, so the map lookups never meet a stratifier without nodes.
    ''' </summary>
    Private mTemporal As TemporalStratifierCollection
    ''' <summary>
    ''' Holds LoadReportDefinition's result. While it is True, Execute returns False at once. Finish
    ''' clears it before calling Execute.
    ''' </summary>
    Private mIncompleteDefinition As Boolean         'Report Definition Exists but incomplete


#End Region      ' Class Declarations

#Region " Method:  New - Constructor "
    ''' <summary>
    ''' Creates the four wizard pages and wires the designer's help and finish buttons. The second
    ''' constructor relies on this running first.
    ''' </summary>
    Sub New()

        InitializeComponent()

        mReportStyle = New ReportStyleForm
        mCategorySelection = New CategorySelectionForm
        mReportOptions = New ReportOptionsForm
        mFinalPage = New AnalyzeFinalPageForm

        ' Adding the pages to Controls makes them child controls of this wizard form, so the form
        ' can display them.
        Me.Controls.Add(mReportStyle)
        Me.Controls.Add(mCategorySelection)
        Me.Controls.Add(mReportOptions)
        Me.Controls.Add(mFinalPage)

        ' Assigning a WithEvents field hooks its Handles clauses, so the help and finish click
        ' handlers below only fire once these two assignments have run.
        mHelp = m_helpButton
        mFinish = m_finishButton

    End Sub

#Region " Controls Added By Designer "
    Private WithEvents mHelp As Button

    Private WithEvents mFinish As Button
#End Region

#End Region      ' Method:  New - Constructor

#Region " Method:  New Constructor "

    ''' <summary>
    ''' Stores the connections, study and report name, then loads the definition. After that it
    ''' adapts the style page to whether the study's rate set works in proportions.
    ''' </summary>
    Sub New(ByVal systemConnection As SqlConnection, _
            ByVal studyConnection As SqlConnection, _
            ByVal reportName As String, _
            ByVal study As Study)

        ' Must come first, so the page forms exist before LoadReportDefinition writes into them.
        Me.New()

        'Save connections
        'Save pointer to current study
        'Save pointer to Study Connection

        mSystemConnection = systemConnection
        mStudyConnection = studyConnection
        mStudy = study
        mReportName = reportName

        ' Runs before the proportions block below. In proportion mode, a stored person-years or
        ' direct-standardization style is therefore replaced by checking observed/expected.
        mIncompleteDefinition = LoadReportDefinition()

        ' A proportions rate set offers only the observed/expected style. The other two buttons
        ' are hidden and unchecked, and observed/expected is forced on.
        If mStudy.RateSet.Proportions Then
            mReportStyle.rbPersonYears.Visible = False
            mReportStyle.rbPersonYears.Checked = False
            mReportStyle.rbDirectStandardization.Visible = False
            mReportStyle.rbDirectStandardization.Checked = False
            mReportStyle.rbObservedExpected.Checked = True
            ' Swaps the word Standardized for Proportionate in the caption. The Else branch swaps
            ' it back, so the caption always matches the current rate set.
            mReportStyle.rbObservedExpected.Text = mReportStyle.rbObservedExpected.Text.Replace("Standardized", "Proportionate")
            ' Swaps vertical positions so observed/expected takes the upper slot. For example,
            ' with person-years at Top 20 and observed/expected at 50, they end at 50 and 20. The
            ' Else branch restores person-years above observed/expected the same way.
            Dim t As Int32 = mReportStyle.rbObservedExpected.Top
            If t > mReportStyle.rbPersonYears.Top Then
                mReportStyle.rbObservedExpected.Top = mReportStyle.rbPersonYears.Top
                mReportStyle.rbPersonYears.Top = t
            End If
        Else
            mReportStyle.rbPersonYears.Visible = True
            mReportStyle.rbDirectStandardization.Visible = True
            mReportStyle.rbObservedExpected.Text = mReportStyle.rbObservedExpected.Text.Replace("Proportionate", "Standardized")
            Dim t As Int32 = mReportStyle.rbPersonYears.Top
            If t > mReportStyle.rbObservedExpected.Top Then
                mReportStyle.rbPersonYears.Top = mReportStyle.rbObservedExpected.Top
                mReportStyle.rbObservedExpected.Top = t
            End If

        End If


    End Sub


#End Region

    '*******************************************************************
    '
    ' Procedure:  LoadHorizontalVertical
    '
    ' Description:  This routine initializes the reporting options.
    '                This procedure is called when the user finishes
    '                data selection and moves to define report options.
    '
    '*******************************************************************
#Region " Procedure:  LoadHorizontalVertical"
    ''' <summary>
    ''' Rebuilds the horizontal and vertical axis combos from the group nodes that have any check,
    ''' and keeps earlier selections when they are still offered. When there are none, it picks
    ''' defaults.
    ''' </summary>
    Friend Sub LoadHorizontalVertical()

        ' Saved before clearing, because Items.Clear drops the current selection. A Nothing here
        ' means no prior choice and triggers the defaults below.
        Dim saveHoriz As String = CStr(mReportOptions.cmboHorizontal.SelectedItem)
        Dim saveVert As String = CStr(mReportOptions.cmboVertical.SelectedItem)

        mReportOptions.cmboHorizontal.Items.Clear()
        mReportOptions.cmboVertical.Items.Clear()

        ' Any state other than CHECK_NONE means some part of the group is selected, so that
        ' stratifier can become a report axis.
        If mGenderNode.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
            mReportOptions.cmboHorizontal.Items.Add("Gender")
            mReportOptions.cmboVertical.Items.Add("Gender")
        End If

        If mRaceNode.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
            mReportOptions.cmboHorizontal.Items.Add("Race")
            mReportOptions.cmboVertical.Items.Add("Race")
        End If

        If mAgeNode.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
            mReportOptions.cmboHorizontal.Items.Add("Age")
            mReportOptions.cmboVertical.Items.Add("Age")
        End If

        If mCalPdNode.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
            mReportOptions.cmboHorizontal.Items.Add("Calendar Period")
            mReportOptions.cmboVertical.Items.Add("Calendar Period")
        End If


        ' Cause is offered only as the row variable of a list report that is not person-years.
        ' This is why the vertical combo can hold one item more than the horizontal.
        If Not mReportStyle.rbPersonYears.Checked And mDiseaseNode.ImageIndex <> CategorySelectionForm.CHECK_NONE _
            And mReportStyle.rbList.Checked Then
            mReportOptions.cmboVertical.Items.Add("Cause")
        End If

        Dim strat As String
        Dim node As TreeNode

        ' Fixed stratifiers come after the four built-in groups and Cause, in the sorted-name
        ' order of mFixedNodes, then the temporal ones the same way.
        For Each strat In mFixedNodes.Keys
            node = DirectCast(mFixedNodes.Item(strat), TreeNode)
            If node.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
                mReportOptions.cmboHorizontal.Items.Add(strat)
                mReportOptions.cmboVertical.Items.Add(strat)
            End If
        Next

        Dim t As String
        For Each t In mTemporalNodes.Keys
            node = DirectCast(mTemporalNodes.Item(t), TreeNode)
            If node.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
                mReportOptions.cmboHorizontal.Items.Add(t)
                mReportOptions.cmboVertical.Items.Add(t)
            End If
        Next


        ' A list report has only rows, so the horizontal combo and its label are hidden and the
        ' vertical label is reworded.
        If mReportStyle.rbList.Checked Then
            mReportOptions.cmboHorizontal.Visible = False
            mReportOptions.lblHorizontal.Visible = False
            mReportOptions.lblVertical.Text = "Variable for Each Row"
        Else
            mReportOptions.lblVertical.Text = "Variable for Vertical Axis"
            mReportOptions.cmboHorizontal.Visible = True
            mReportOptions.lblHorizontal.Visible = True
            ' With no prior horizontal choice, the second-to-last item becomes the candidate. For
            ' example, items Gender, Age and Calendar Period (Count 3) give index 1, "Age", which
            ' differs from the default vertical below.
            If (saveHoriz Is Nothing) And (mReportOptions.cmboHorizontal.Items.Count > 1) Then
                saveHoriz = CStr(mReportOptions.cmboHorizontal.Items(mReportOptions.cmboHorizontal.Items.Count - 2))
            End If
        End If

        ' With no prior vertical choice, the last item is the candidate. In the example above that
        ' is "Calendar Period".
        If (saveVert Is Nothing) And (mReportOptions.cmboVertical.Items.Count > 0) Then
            saveVert = CStr(mReportOptions.cmboVertical.Items(mReportOptions.cmboVertical.Items.Count - 1))
        End If

        ' Set the defaults for the next page
        If mReportStyle.rbGrid.Checked Then
            ' Grid reports start at index 1 when there are at least two items. A saved or
            ' defaulted horizontal name found in the list then overrides it.
            If mReportOptions.cmboHorizontal.Items.Count > 1 Then
                mReportOptions.cmboHorizontal.SelectedIndex = 1
            End If
            If Not (saveHoriz Is Nothing) Then
                If mReportOptions.cmboHorizontal.Items.Contains(saveHoriz) Then
                    mReportOptions.cmboHorizontal.SelectedIndex = mReportOptions.cmboHorizontal.Items.IndexOf(saveHoriz)
                End If
            End If
        End If


        ' Index 0 is a fallback. The saved or defaulted name, when still present, replaces it, so
        ' the example ends with Calendar Period selected.
        If mReportOptions.cmboVertical.Items.Count > 0 Then
            mReportOptions.cmboVertical.SelectedIndex = 0
        End If

        If Not (saveVert Is Nothing) Then
            If mReportOptions.cmboVertical.Items.Contains(saveVert) Then
                mReportOptions.cmboVertical.SelectedIndex = mReportOptions.cmboVertical.Items.IndexOf(saveVert)
            End If
        End If

    End Sub '  LoadHorizontalVertical
#End Region


    '*******************************************************************
    '
    ' Procedure:  LoadReportStyle
    '
    ' Description:  This routine initializes the report style.
    '                This procedure is called when the user finishes
    '                data selection and moves to define report style.
    '
    '*******************************************************************
#Region " Procedure:  LoadReportStyle "
    ''' <summary>
    ''' Shows or hides the option controls that depend on the chosen report style. The
    ''' reference-group combo is cleared whenever the style is not direct standardization.
    ''' </summary>
    Friend Sub LoadReportStyle()

        If mReportStyle.rbPersonYears.Checked Then

        ElseIf mReportStyle.rbObservedExpected.Checked Then
            If mStudy.RateSet.Proportions Then
            Else
            End If
        Else

        End If

        ' A person-years report has no outcomes, so the confidence-interval choice and the
        ' outcomes tree are hidden for it. Execute also skips causes in that case.
        mReportOptions.cmboCI.Visible = Not mReportStyle.rbPersonYears.Checked
        mReportOptions.lblCI.Visible = Not mReportStyle.rbPersonYears.Checked
        mCategorySelection.lblOutcomes.Visible = Not mReportStyle.rbPersonYears.Checked
        mCategorySelection.tvOutcomes.Visible = Not mReportStyle.rbPersonYears.Checked

        If mReportStyle.rbDirectStandardization.Checked Then
            mReportOptions.cmboReferenceGroup.Visible = True
            mReportOptions.lblReferenceGroup.Visible = True
        Else
            ' Cleared so that items built for an earlier axis do not linger. LoadReferenceGroup
            ' refills the combo when direct standardization is chosen again.
            mReportOptions.cmboReferenceGroup.Items.Clear()
            mReportOptions.cmboReferenceGroup.Visible = False
            mReportOptions.lblReferenceGroup.Visible = False
        End If

        'If we are displaying a grid, then let the user selected the width
        If mReportStyle.rbGrid.Checked Then
            ' Column width only applies to grids. Execute writes ColumnWidth, and uses it in the
            ' report template name, only for the Grid layout.
            mReportOptions.cmboColumnWidth.Visible = True
            mReportOptions.lblColumnWidth.Visible = True
        Else
            mReportOptions.cmboColumnWidth.Visible = False
            mReportOptions.lblColumnWidth.Visible = False
        End If

    End Sub ' LoadReportStyle
#End Region

    '*******************************************************************
    '
    ' Procedure:  AnalyzeWizard_FormClosed
    '
    ' Description:  If the user clicks the X. Need to disable Analyze menu 
    '                item in parent
    '
    '*******************************************************************
#Region " Procedure:  AnalyzeWizard_FormClosed"
    Private Sub AnalyzeWizard_FormClosed(ByVal sender As Object, _
       ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Requires MdiParent to be a MainForm. MdiParent, as Mono has already taken the closed
        ' child off its parent (ParentForm is Nothing) by now.
        DirectCast(Me.MdiParent, MainForm).UpdateMenus()
    End Sub
#End Region


    '*******************************************************************
    '
    ' Procedure:  Finish
    '
    ' Description:   This routine define on click event for the
    '                  Finish button.
    '
    '*******************************************************************
#Region " Procedure:  WizardForm1_Finish "
    ''' <summary>
    ''' Runs the report and closes the wizard. The wait cursor stays on while Execute works.
    ''' </summary>
    Private Sub WizardForm1_Finish(ByVal sender As Object, _
                                    ByVal e As EventArgs) Handles mFinish.Click

        Me.Cursor = Cursors.WaitCursor
        ' Clearing the flag first means a definition that loaded incomplete still runs, using
        ' whatever the user has now selected.
        mIncompleteDefinition = False
        Execute()
        ' Only updates menus when this form has a parent form. The FormClosed handler also updates
        ' them through MdiParent.
        If Not (Me.ParentForm Is Nothing) Then DirectCast(Me.ParentForm, MainForm).UpdateMenus()
        Me.WindowState = FormWindowState.Normal
        ' Closing raises FormClosed, so its menu update runs before the cursor is reset.
        Me.Close()
        Me.Cursor = Cursors.Default

    End Sub 'Finish
#End Region



#Region " Method Execute - Run the Life Tables 2000 Report Wizard "

    '*******************************************************************
    '
    ' Function:  Execute
    '
    ' Description:  This function is called when the user clicks
    '                the Finish button. It collects the selections,
    '                saves the report definition and shows the report.
    '*******************************************************************

    ' Execute the Report
    Public Function Execute() As Boolean

        ' Does nothing while the loaded definition is marked incomplete. Otherwise it gathers
        ' selections, saves the definition, runs the engine and shows the report, returning True
        ' even when it stops at the replace prompt or on a report error.
        If mIncompleteDefinition Then
            Return False
        End If

        Dim genders As GenderCollection
        Dim gendernode As TreeNode
        Dim genderItem As Gender
        Dim races As RaceCollection
        Dim racenode As TreeNode
        Dim raceItem As Race
        Dim ages As AgeCollection
        Dim agenode As TreeNode
        Dim ageItem As Age
        Dim calendarPeriods As CalendarPeriodCollection
        Dim calendarPeriodNode As TreeNode
        Dim periodItem As CalendarPeriod
        Dim causes As Objects.CauseCollection
        Dim causeNode As TreeNode
        Dim causeItem As Cause
        Dim node As TreeNode
        Dim categories As FixedCategoryCollection
        Dim fixedStrat As FixedStratifier
        Dim fixedMap As SortedList
        Dim fixedNode As TreeNode
        Dim fixedCategories As FixedCategoryCollection
        Dim fixedItem As FixedCategory
        Dim temporalStrat As TemporalStratifier
        Dim allTemporal As TemporalCategoryCollection
        Dim tempCategories As TemporalCategoryCollection
        Dim tempCategory As TemporalCategory
        Dim temporalMap As SortedList
        Dim temporalNode As TreeNode
        Dim c As ICategory
        Dim experiencedStratifiers As Hashtable = New Hashtable
        Dim confidence_Interval As Integer
        Dim firstLineText As String
        Dim agents As AgentCollection
        Dim referenceGroup As ICategory
        Dim newReport As Report
        Dim engine As AnalyzeEngine
        Dim fixedStratifiers As SortedList
        Dim fixedCategoryCollections As SortedList
        Dim fixedCategorySet As FixedCategoryCollection
        Dim temporalStratifiers As SortedList
        Dim temporalCategories As SortedList
        Dim stratCategories As TemporalCategoryCollection
        Dim reportWindow As ReportForm

        ' Walks the study's own genders and looks each up in mGenderMap, keeping those whose node
        ' has any check. The map was built from the same collection, so every lookup finds a node.
        genders = New GenderCollection
        For Each genderItem In mStudy.GenderCategories.Values
            gendernode = DirectCast(mGenderMap.Item(genderItem.Id), TreeNode)
            If gendernode.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
                genders.Add(genderItem.Id, genderItem)
            End If
        Next
        ' Group states at or above CHECK_PARENT_AND_SOME_CHILDREN mark the stratifier as
        ' experienced. Its category list then gets a "" entry further down, and the same table
        ' goes to AnalyzeEngine.
        If mGenderNode.ImageIndex >= CategorySelectionForm.CHECK_PARENT_AND_SOME_CHILDREN Then
            experiencedStratifiers.Add("Gender", "Gender")
        End If

        races = New RaceCollection
        For Each raceItem In mStudy.RaceCategories.Values
            racenode = DirectCast(mRaceMap.Item(raceItem.Id), TreeNode)
            If racenode.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
                races.Add(raceItem.Id, raceItem)
            End If
        Next
        If mRaceNode.ImageIndex >= CategorySelectionForm.CHECK_PARENT_AND_SOME_CHILDREN Then
            experiencedStratifiers.Add("Race", "Race")
        End If

        ages = New AgeCollection
        For Each ageItem In mStudy.AgeCategories.Values
            agenode = DirectCast(mAgeMap.Item(ageItem.Id), TreeNode)
            If agenode.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
                ages.Add(ageItem.Id, ageItem)
            End If
        Next
        If mAgeNode.ImageIndex >= CategorySelectionForm.CHECK_PARENT_AND_SOME_CHILDREN Then
            experiencedStratifiers.Add("Age", "Age")
        End If

        calendarPeriods = New CalendarPeriodCollection
        For Each periodItem In mStudy.CalendarPeriods.Values
            calendarPeriodNode = DirectCast(mCalPdMap.Item(periodItem.Id), TreeNode)
            If calendarPeriodNode.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
                calendarPeriods.Add(periodItem.Id, periodItem)
            End If
        Next
        If mCalPdNode.ImageIndex >= CategorySelectionForm.CHECK_PARENT_AND_SOME_CHILDREN Then
            experiencedStratifiers.Add("Calendar Period", "Calendar Period")
        End If

        causes = New Objects.CauseCollection
        ' Person-years reports carry no causes, so the collection stays empty and "Cause" is never
        ' marked experienced.
        If Not mReportStyle.rbPersonYears.Checked Then
            For Each causeItem In mDiseases.Values
                causeNode = DirectCast(mDiseaseMap.Item(causeItem.Id), TreeNode)
                ' Causes shown with CHECK_NO_PARENT are left out as well as unchecked ones. Cause
                ' Id 1 maps to the root node, so the root's state decides whether that cause is
                ' included.
                If causeNode.ImageIndex <> CategorySelectionForm.CHECK_NONE And causeNode.ImageIndex <> CategorySelectionForm.CHECK_NO_PARENT Then
                    causes.Add(causeItem.Id, causeItem)
                End If
            Next
            If mDiseaseNode.ImageIndex >= CategorySelectionForm.CHECK_PARENT_AND_SOME_CHILDREN Then
                experiencedStratifiers.Add("Cause", "Cause")
            End If
        End If

        fixedStratifiers = New SortedList
        fixedCategoryCollections = New SortedList
        ' Category lists are loaded again from the study database. Their Ids must match those used
        ' when LoadReportDefinition filled mFixedMap, or the node lookup below fails.
        For Each fixedStrat In mFixed.Values
            If fixedStrat.Stratify Then
                fixedMap = DirectCast(mFixedMap.Item(fixedStrat.Id), SortedList)
                node = DirectCast(mFixedNodes.Item(fixedStrat.Name), TreeNode)
                If node.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
                    categories = New FixedCategoryCollection
                    fixedCategories = New FixedCategoryCollection
                    fixedCategories.Load(mStudyConnection, fixedStrat.Id)
                    For Each fixedItem In fixedCategories.Values
                        ' Finds the category's mapped node by its position among the group node's
                        ' children, then reads that node's checkbox image.
                        fixedNode = node.Nodes(node.Nodes.IndexOf(DirectCast(fixedMap.Item(fixedItem.Id), TreeNode)))
                        If fixedNode.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
                            categories.Add(fixedItem.Id, fixedItem)
                        End If
                    Next
                    ' Keyed by stratifier name. SortedList.Add throws on a duplicate key, so two
                    ' stratifiers sharing a name would stop Execute here.
                    fixedStratifiers.Add(fixedStrat.Name, fixedStrat)
                    fixedCategoryCollections.Add(fixedStrat.Name, categories)
                    If node.ImageIndex >= CategorySelectionForm.CHECK_PARENT_AND_SOME_CHILDREN Then
                        experiencedStratifiers.Add(fixedStrat.Name, fixedStrat.Name)
                    End If
                End If
            End If
        Next

        temporalStratifiers = New SortedList
        temporalCategories = New SortedList
        ' Mirrors the fixed-stratifier loop, building name-keyed stratifier and category lists for
        ' the engine.
        For Each temporalStrat In mTemporal.Values
            If temporalStrat.Stratify Then
                temporalMap = DirectCast(mTemporalMap.Item(temporalStrat.Id), SortedList)
                node = DirectCast(mTemporalNodes.Item(temporalStrat.Name), TreeNode)
                If node.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
                    tempCategories = New TemporalCategoryCollection
                    allTemporal = New TemporalCategoryCollection
                    allTemporal.Load(mStudyConnection, temporalStrat.Id)
                    For Each tempCategory In allTemporal.Values
                        temporalNode = node.Nodes(node.Nodes.IndexOf(DirectCast(temporalMap.Item(tempCategory.Id), TreeNode)))
                        If temporalNode.ImageIndex <> CategorySelectionForm.CHECK_NONE Then
                            tempCategories.Add(tempCategory.Id, tempCategory)
                        End If
                    Next
                    temporalStratifiers.Add(temporalStrat.Name, temporalStrat)
                    temporalCategories.Add(temporalStrat.Name, tempCategories)
                    If node.ImageIndex >= CategorySelectionForm.CHECK_PARENT_AND_SOME_CHILDREN Then
                        experiencedStratifiers.Add(temporalStrat.Name, temporalStrat.Name)
                    End If
                End If
            End If
        Next

        Dim ci As String
        ' The combo's index (0, 1 or 2) is both the stored ConfidenceInterval and the value passed
        ' to AnalyzeEngine.
        confidence_Interval = mReportOptions.cmboCI.SelectedIndex
        firstLineText = mReportOptions.cmboHorizontal.Text
        If mReportStyle.rbList.Checked Then firstLineText = ""

        ' Builds the heading text. For example, index 1 gives "95% CI" in a grid and "95%
        ' Confidence Limits" in a list. Any other index shows "??%".
        Select Case confidence_Interval
            Case 0
                ci = "90%"
            Case 1
                ci = "95%"
            Case 2
                ci = "99%"
            Case Else
                ci = "??%"
        End Select

        If mReportStyle.rbGrid.Checked Then
            ci &= " CI"
        Else
            ci &= " Confidence Limits"
        End If

        ' The reference group is only meaningful for direct standardization. Other styles pass
        ' Nothing to the engine.
        If mReportStyle.rbDirectStandardization.Checked Then
            referenceGroup = DirectCast(mReportOptions.cmboReferenceGroup.SelectedItem, ICategory)
        Else
            referenceGroup = Nothing
        End If


        newReport = New Report
        ' Stored as the index text, for example "1". LoadReportDefinition turns it back into the
        ' combo index with CInt.
        newReport.ConfidenceInterval = CType(confidence_Interval, String)
        newReport.HorizontalStratifier = mReportOptions.cmboHorizontal.Text
        newReport.VerticalStratifier = mReportOptions.cmboVertical.Text


        If mReportStyle.rbGrid.Checked Then
            newReport.Layout = "Grid"
        Else
            newReport.Layout = "List"
        End If

        ' Style codes SMR, SRR and PY are the same values LoadReportDefinition tests when
        ' restoring the radio buttons.
        If mReportStyle.rbObservedExpected.Checked Then
            newReport.Style = "SMR"
            newReport.ReferenceGroup = ""
        Else
            If mReportStyle.rbDirectStandardization.Checked Then
                newReport.Style = "SRR"
                If Not (mReportOptions.cmboReferenceGroup.SelectedItem Is Nothing) Then
                    newReport.ReferenceGroup = DirectCast(mReportOptions.cmboReferenceGroup.SelectedItem, _
                        ICategory).Description
                End If
            Else
                newReport.Style = "PY"
                newReport.ReferenceGroup = ""
            End If
        End If

        If mReportOptions.rbLandscape.Checked Then
            newReport.PageOrientation = "Landscape"
        Else
            newReport.PageOrientation = "Portrait"
        End If

        If newReport.Layout = "Grid" Then
            newReport.ColumnWidth = CStr(mReportOptions.cmboColumnWidth.SelectedItem)
        End If

        ' The font combo holds text items such as "9", converted here to an Integer.
        newReport.FontSize = CType(mReportOptions.cmboFontSize.SelectedItem, Integer)

        ' Each category is stored by Description, which is how LoadReportDefinition matches it
        ' back to a node. A trailing "" records that the group node itself was checked.
        For Each c In genders.Values
            newReport.Genders.Add(c.Description)
        Next
        If experiencedStratifiers.ContainsKey("Gender") Then
            newReport.Genders.Add("")
        End If

        For Each c In races.Values
            newReport.Races.Add(c.Description)
        Next
        If experiencedStratifiers.ContainsKey("Race") Then
            newReport.Races.Add("")
        End If

        For Each c In ages.Values
            newReport.Ages.Add(c.Description)
        Next
        ' When all ages are chosen and the group is not experienced, the list collapses to "*".
        ' For example, 6 of 6 ages selected gives ["*"], and on reload "*" checks every age node,
        ' including ages added later.
        If experiencedStratifiers.ContainsKey("Age") Then
            newReport.Ages.Add("")
        ElseIf newReport.Ages.Count = mStudy.AgeCategories.Count Then
            newReport.Ages.Clear()
            newReport.Ages.Add("*")
        End If

        For Each c In calendarPeriods.Values
            newReport.CalendarPeriods.Add(c.Description)
        Next
        If experiencedStratifiers.ContainsKey("Calendar Period") Then
            newReport.CalendarPeriods.Add("")
        ElseIf newReport.CalendarPeriods.Count = mStudy.CalendarPeriods.Count Then
            newReport.CalendarPeriods.Clear()
            newReport.CalendarPeriods.Add("*")
        End If

        For Each c In causes.Values
            newReport.Diseases.Add(c.Description)
        Next
        ' Causes have no "" marker. Selecting every cause, including the one at Id 1, stores "*",
        ' and LoadReportDefinition reads "*" as selecting the root and every child.
        If newReport.Diseases.Count = mDiseases.Count Then
            newReport.Diseases.Clear()
            newReport.Diseases.Add("*")
        End If

        ' TemporalStratifiers and TemporalCategories are parallel lists, with each name's category
        ' list at the same index. LoadReportDefinition pairs them back with IndexOf.
        For Each temporalStrat In temporalStratifiers.Values
            stratCategories = DirectCast(temporalCategories(temporalStrat.Name), _
                        TemporalCategoryCollection)
            newReport.TemporalStratifiers.Add(temporalStrat.Name)
            Dim categoryList As New ArrayList
            For Each c In stratCategories.Values
                categoryList.Add(c.Description)
            Next

            If experiencedStratifiers.ContainsKey(temporalStrat.Name) Then
                categoryList.Add("")
            End If
            newReport.TemporalCategories.Add(categoryList)
        Next

        ' Fixed stratifiers are written the same way, into the parallel FixedStratifiers and
        ' FixedCategories lists.
        For Each fixedStrat In fixedStratifiers.Values

            fixedCategorySet = DirectCast(fixedCategoryCollections(fixedStrat.Name), _
                   FixedCategoryCollection)
            newReport.FixedStratifiers.Add(fixedStrat.Name)
            Dim categoryList As New ArrayList
            For Each c In fixedCategorySet.Values
                categoryList.Add(c.Description)
            Next

            If experiencedStratifiers.ContainsKey(fixedStrat.Name) Then
                categoryList.Add("")
            End If
            newReport.FixedCategories.Add(categoryList)
        Next
        ' The unnamed copy is written every run, updated when one already exists and inserted
        ' otherwise, before any named save.
        newReport.Name = ""
        Try
            If Report.Exists(mStudyConnection, "") Then
                newReport.Update(mStudyConnection)
            Else
                newReport.Insert(mStudyConnection)
            End If


            ' The named save reuses the same Report object after renaming it, so both stored
            ' copies hold identical selections.
            If mReportOptions.cbSaveReport.Checked Then
                newReport.Name = mReportOptions.txtReportName.Text
                If Report.Exists(mStudyConnection, newReport.Name) Then
                    ' The prompt appears only when the chosen name belongs to a different existing
                    ' report. Re-saving the report that was opened updates it silently.
                    If newReport.Name <> mReportName Then
                        If MsgBox("Report already exists with the same name." & vbCrLf & vbCrLf & _
                        "Do you want to replace it?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            ' Declining the replacement ends Execute before the engine runs, so no
                            ' report window opens.
                            Return True
                        End If
                    End If
                    newReport.Update(mStudyConnection)
                Else
                    newReport.Insert(mStudyConnection)
                End If

            End If

        Catch sqlex As SqlException
            ' A database error while saving is written to the console only, and the report is
            ' still built and shown below.
            Console.WriteLine(sqlex.Message)
        End Try

        'Build a Life Table Engine object and return the Data Set to caller. 
        'First, build contents of first and second line of report headings.

        engine = New AnalyzeEngine(mStudyConnection, mStudy, genders, races, ages, calendarPeriods, causes, mDiseases, _
         fixedStratifiers, fixedCategoryCollections, _
         temporalStratifiers, temporalCategories, mReportOptions.cmboVertical.Text, firstLineText, _
         confidence_Interval, experiencedStratifiers)

        ' Suffixes are appended to the axis headings, and each stays empty unless a temporal
        ' stratifier or Age is on that axis.
        Dim firstLineSuffix As String = ""
        Dim secondLineSuffix As String = ""

        ' Agents supply lag details. A temporal stratifier's AgentId is looked up here, and a
        ' missing agent simply adds no lag text.
        agents = New AgentCollection
        agents.Load(mStudyConnection)

        For Each temporalStrat In mTemporal.Values

            ' For example, Units "Years" with a lag of 5 Years gives "(Years, lagged 5 Years)".
            ' Blank units with a lag of 2 Months give "(lagged 2 Months)", since the comma is
            ' added only after non-blank units.
            If temporalStrat.Name = firstLineText Then
                firstLineSuffix = "(" + temporalStrat.Units
                Dim t As String = ""
                If temporalStrat.Units.Length > 0 Then
                    t = ", "
                End If
                Dim firstAgent As Agent
                firstAgent = DirectCast(agents.Item(temporalStrat.AgentId), Agent)
                If Not (firstAgent Is Nothing) AndAlso firstAgent.LagValue > 0 Then
                    firstLineSuffix = firstLineSuffix + t + "lagged " + firstAgent.LagValue.ToString + " " + firstAgent.LagUnits
                End If
                firstLineSuffix = firstLineSuffix + ")"
                ' Blank units and no lag leave just the parentheses, which are dropped so the
                ' heading has no empty suffix.
                If firstLineSuffix = "()" Then
                    firstLineSuffix = ""
                End If
            End If

            If temporalStrat.Name = mReportOptions.cmboVertical.Text Then
                secondLineSuffix = "(" + temporalStrat.Units
                Dim t As String = ""
                If temporalStrat.Units.Length > 0 Then
                    t = ", "
                End If
                Dim secondAgent As Agent
                secondAgent = DirectCast(agents.Item(temporalStrat.AgentId), Agent)
                If Not (secondAgent Is Nothing) AndAlso secondAgent.LagValue > 0 Then
                    secondLineSuffix = secondLineSuffix + t + "lagged " + secondAgent.LagValue.ToString + " " + secondAgent.LagUnits
                End If
                secondLineSuffix = secondLineSuffix + ")"
                If secondLineSuffix = "()" Then
                    secondLineSuffix = ""
                End If
            End If

        Next

        ' Age axes always show "(Years)", set after the loop so it overrides any suffix from the
        ' loop.
        If newReport.VerticalStratifier = "Age" Then
            secondLineSuffix = "(Years)"
        End If
        If newReport.HorizontalStratifier = "Age" Then
            firstLineSuffix = "(Years)"
        End If

        Try
            ' The same observed/expected templates serve both rate-set kinds, and the ratio label
            ' passed in tells them apart.
            If mReportStyle.rbObservedExpected.Checked Then
                Dim ratioType As String
                If mStudy.RateSet.Proportions Then
                    ratioType = "PMR"
                Else
                    ratioType = "SMR"
                End If

                If mReportStyle.rbGrid.Checked Then
                    ' Grid templates are chosen by column width, for example "Medium" gives
                    ' "AnalyzeObservedExpectedGridMedium.rpt". List templates have a single file.
                    reportWindow = New ReportForm("AnalyzeObservedExpectedGrid" & newReport.ColumnWidth & ".rpt", mStudyConnection, mSystemConnection, _
                       mStudy, engine.ObservedExpectedDataSet(), _
                       firstLineText, mReportOptions.cmboVertical.Text, firstLineSuffix, _
                       secondLineSuffix, ci, _
                       newReport.PageOrientation, ratioType, newReport.FontSize)
                Else
                    reportWindow = New ReportForm("AnalyzeObservedExpectedList.rpt", _
                        mStudyConnection, mSystemConnection, mStudy, engine.ObservedExpectedDataSet(), _
                        firstLineText, mReportOptions.cmboVertical.Text, firstLineSuffix, _
                        secondLineSuffix, ci, _
                        newReport.PageOrientation, ratioType, newReport.FontSize)
                End If

            ElseIf mReportStyle.rbDirectStandardization.Checked Then

                If mReportStyle.rbGrid.Checked Then
                    ' The direct-standardization data set is built relative to the chosen
                    ' reference group, which is Nothing if the combo had no selection.
                    reportWindow = New ReportForm("AnalyzeSRRGrid" & newReport.ColumnWidth & ".rpt", _
                        mStudyConnection, mSystemConnection, mStudy, engine.SrrDataSet(referenceGroup), _
                        firstLineText, mReportOptions.cmboVertical.Text, firstLineSuffix, secondLineSuffix, _
                        ci, newReport.PageOrientation, "SRR", newReport.FontSize)
                Else
                    reportWindow = New ReportForm("AnalyzeSRRList.rpt", _
                        mStudyConnection, mSystemConnection, mStudy, engine.SrrDataSet(referenceGroup), _
                        firstLineText, mReportOptions.cmboVertical.Text, firstLineSuffix, secondLineSuffix, _
                        ci, newReport.PageOrientation, "SRR", newReport.FontSize)
                End If

            Else

                If mReportStyle.rbGrid.Checked Then
                    reportWindow = New ReportForm("AnalyzePersonYearsGrid" & newReport.ColumnWidth & ".rpt", _
                       mStudyConnection, mSystemConnection, mStudy, engine.PersonYearsDataSet(), _
                       firstLineText, mReportOptions.cmboVertical.Text, firstLineSuffix, _
                      secondLineSuffix, _
                       ci, newReport.PageOrientation, "PY", newReport.FontSize)
                Else
                    reportWindow = New ReportForm("AnalyzePersonYearsList.rpt", _
                       mStudyConnection, mSystemConnection, mStudy, engine.PersonYearsDataSet(), _
                       firstLineText, mReportOptions.cmboVertical.Text, firstLineSuffix, _
                      secondLineSuffix, _
                       ci, newReport.PageOrientation, "PY", newReport.FontSize)
                End If
            End If

            ' The window takes the stored report name as its title, so an unnamed report gets a
            ' blank title.
            reportWindow.Text = mReportName
            reportWindow.Show()
        Catch ioex As System.InvalidOperationException
            ' An InvalidOperationException from building the data set or the report window is
            ' shown to the user instead of being raised.
            MsgBox(ioex.Message)
            Return True
        End Try

        Return True

    End Function ' END Execute()

    ''' <summary>
    ''' Left-pads a number with zeros to exactly four characters. For example, 7 gives "0007" and
    ''' 12345 gives "2345", since only the last four characters are kept.
    ''' </summary>
    Private Shared Function FormatSuffix(ByVal n As Integer) As String
        Dim temp As String = "0000" & n
        FormatSuffix = temp.Substring(temp.Length - 4, 4)
    End Function

#End Region   ' END LOCAL FUNCTIONS

    ''' <summary>
    ''' Fills the reference-group combo with the categories of whichever stratifier the given axis
    ''' combo names. It keeps the previous choice when a category with the same Description exists.
    ''' </summary>
    Friend Sub LoadReferenceGroup(ByVal cmbo As ComboBox)

        Dim categories As SortedList = Nothing
        ' Captured before Items.Clear, because clearing discards the selection that is matched
        ' again at the end.
        Dim selectedReference As ICategory = DirectCast(mReportOptions.cmboReferenceGroup.SelectedItem, ICategory)

        mReportOptions.cmboReferenceGroup.Items.Clear()

        Select Case cmbo.Text
            Case "Gender"
                categories = mStudy.GenderCategories
            Case "Race"
                categories = mStudy.RaceCategories
            Case "Age"
                categories = mStudy.AgeCategories
            Case "Calendar Period"
                categories = mStudy.CalendarPeriods
            Case "Cause"
                ' Cause categories are loaded fresh from the system connection, not taken from
                ' mDiseases.
                Dim diseases As New CauseCollection
                diseases.Load(mSystemConnection, mStudy.RateSet.CauseMapSetId)
                categories = diseases
            Case Else

                Dim temporalStrat As TemporalStratifier
                ' Names that are not built-in groups are tried as temporal stratifiers first. Exit
                ' For stops at the first stratifying match.
                For Each temporalStrat In mTemporal.Values()
                    If temporalStrat.Stratify And temporalStrat.Name = cmbo.Text Then
                        Dim tempCategories As New TemporalCategoryCollection
                        tempCategories.Load(mStudyConnection, temporalStrat.Id)

                        categories = tempCategories

                        Dim i As Integer
                        Dim tempCategory As TemporalCategory
                        ' Walks backward so RemoveAt never shifts an entry that has not been
                        ' checked yet. For XL and XD stratifiers, categories whose Category is -1
                        ' are dropped from the choices.
                        For i = categories.Count - 1 To 0 Step -1
                            tempCategory = DirectCast(categories.GetByIndex(i), TemporalCategory)
                            If (temporalStrat.StratifierType = "XL" Or temporalStrat.StratifierType = "XD") _
                                And tempCategory.Category = -1 Then
                                categories.RemoveAt(i)
                            End If
                        Next

                        Exit For
                    End If
                Next

                'Check if fixed stratifier (only if we didn't find a temporal strat)
                If categories Is Nothing Then
                    Dim fixedStrat As FixedStratifier
                    ' This loop has no Exit For, so if several stratifying fixed stratifiers
                    ' shared the name, the last one loaded would win.
                    For Each fixedStrat In mFixed.Values
                        If fixedStrat.Stratify And fixedStrat.Name = cmbo.Text Then
                            Dim fixedCategories As New FixedCategoryCollection
                            fixedCategories.Load(mStudyConnection, fixedStrat.Id)
                            categories = fixedCategories
                        End If
                    Next
                End If
        End Select

        'Load combobox if we found a strat to load
        If Not categories Is Nothing Then
            ' The combo holds the category objects themselves, so Execute can cast SelectedItem
            ' back to ICategory.
            For Each c As ICategory In categories.Values
                mReportOptions.cmboReferenceGroup.Items.Add(c)
            Next
            ' Index 0 needs at least one category; an empty collection selects none.
            If categories.Count > 0 Then mReportOptions.cmboReferenceGroup.SelectedIndex = 0
        End If

        ' Matching is by Description, not by object, because the items were just reloaded and are
        ' new instances.
        If Not (selectedReference Is Nothing) Then
            For Each r As ICategory In mReportOptions.cmboReferenceGroup.Items
                If r.Description = selectedReference.Description Then
                    mReportOptions.cmboReferenceGroup.SelectedIndex = mReportOptions.cmboReferenceGroup.Items.IndexOf(r)
                    Exit For
                End If
            Next
        End If
    End Sub


#Region " Method:  LoadReportDefinition - Load The Options of the Report "
    '*******************************************************************
    '
    ' Routine:   LoadReportDefinition
    '
    ' Description:  
    '         This routine initializes various elements on the Command Page
    '         of the Report Wizard based upon the contents of report
    '         definition.
    '*******************************************************************
    Private Function LoadReportDefinition() As Boolean
        'Status variable -- returns True if the report definition was incomplete

        Dim defDoesContainStratifier As Integer
        ' True means the stored definition is incomplete. It is set whenever a saved entry cannot
        ' be matched to a current category, stratifier or axis choice.
        Dim dataOK As Boolean = False
        Dim reportDefinition As New Report
        Try
            ' If loading raises a SqlException, the blank Report made above is kept and the
            ' definition counts as incomplete. The trees are still built, which later readers
            ' depend on.
            reportDefinition = Report.Load(mStudyConnection, mReportName)
        Catch sqlex As SqlException
            ' A database error counts as an incomplete definition. The blank definition still
            ' builds the tree nodes below, which LoadHorizontalVertical and Execute need.
            dataOK = True
        End Try

        ' Fills a blank column width and a zero font size with defaults, so the restore steps
        ' below always have a value to select.
        If reportDefinition.ColumnWidth = "" Then
            reportDefinition.ColumnWidth = "Medium"
        End If

        If reportDefinition.FontSize = 0 Then
            reportDefinition.FontSize = 9
        End If

        'Set up Gender category selection--use checkboxes
        mGenderMap = New SortedList
        ' Each group node starts unchecked. Child nodes are checked only when the stored list
        ' names them.
        mGenderNode = mCategorySelection.tvCategories.Nodes.Add("Gender")
        mGenderNode.ImageIndex = CategorySelectionForm.CHECK_NONE

        Dim nodeName As TreeNode
        Dim genderItem As Gender
        defDoesContainStratifier = 0
        For Each genderItem In mStudy.GenderCategories.Values
            nodeName = mGenderNode.Nodes.Add(genderItem.Description)
            nodeName.ImageIndex = CategorySelectionForm.CHECK_NONE
            mGenderMap.Add(genderItem.Id, nodeName)
            ' Stored lists hold descriptions. A renamed category is no longer found, so its node
            ' stays unchecked and the count falls short below.
            If reportDefinition.Genders.Contains(genderItem.Description) Then
                mCategorySelection.ChangeNodeState(nodeName, True)
                defDoesContainStratifier = defDoesContainStratifier + 1
            End If
        Next
        ' A "" entry means the group node itself was checked when saved. It is restored through
        ' ChangeNodeState on the group node.
        If reportDefinition.Genders.Contains("") Then
            mCategorySelection.ChangeNodeState(mGenderNode, True)
            defDoesContainStratifier = defDoesContainStratifier + 1
        End If
        ' Every stored entry should match something. For example, ["Male","Female",""] against a
        ' study with both genders counts 3 of 3. If "Female" were renamed, it would count 2 of 3
        ' and mark the definition incomplete.
        If reportDefinition.Genders.Count > defDoesContainStratifier Then
            dataOK = True
        End If

        'Set up Race category selection--use checkboxes
        mRaceMap = New SortedList
        mRaceNode = mCategorySelection.tvCategories.Nodes.Add("Race")
        mRaceNode.ImageIndex = CategorySelectionForm.CHECK_NONE

        Dim raceItem As Race
        defDoesContainStratifier = 0
        For Each raceItem In mStudy.RaceCategories.Values
            nodeName = mRaceNode.Nodes.Add(raceItem.Description)
            nodeName.ImageIndex = CategorySelectionForm.CHECK_NONE
            mRaceMap.Add(raceItem.Id, nodeName)
            If reportDefinition.Races.Contains(raceItem.Description) Then
                mCategorySelection.ChangeNodeState(nodeName, True)
                defDoesContainStratifier = defDoesContainStratifier + 1
            End If
        Next
        If reportDefinition.Races.Contains("") Then
            mCategorySelection.ChangeNodeState(mRaceNode, True)
            defDoesContainStratifier = defDoesContainStratifier + 1
        End If
        If reportDefinition.Races.Count > defDoesContainStratifier Then
            dataOK = True
        End If


        'Set up Age category selection--use checkboxes
        mAgeMap = New SortedList
        mAgeNode = mCategorySelection.tvCategories.Nodes.Add("Age")
        mAgeNode.ImageIndex = CategorySelectionForm.CHECK_NONE

        Dim ageItem As Age
        defDoesContainStratifier = 0
        For Each ageItem In mStudy.AgeCategories.Values
            nodeName = mAgeNode.Nodes.Add(ageItem.Description)
            nodeName.ImageIndex = CategorySelectionForm.CHECK_NONE
            mAgeMap.Add(ageItem.Id, nodeName)
            ' "*" checks every age node. Each one adds to the count, so a stored ["*"] never reads
            ' as incomplete while the study has any ages.
            If reportDefinition.Ages.Contains(ageItem.Description) Or _
              reportDefinition.Ages.Contains("*") Then
                mCategorySelection.ChangeNodeState(nodeName, True)
                defDoesContainStratifier = defDoesContainStratifier + 1
            End If
        Next
        If reportDefinition.Ages.Contains("") Then
            mCategorySelection.ChangeNodeState(mAgeNode, True)
            defDoesContainStratifier = defDoesContainStratifier + 1
        End If

        If reportDefinition.Ages.Count > defDoesContainStratifier Then
            dataOK = True
        End If


        'Set up Calendar Period category selection--use checkboxes
        mCalPdMap = New SortedList
        mCalPdNode = mCategorySelection.tvCategories.Nodes.Add("Calendar Period")
        mCalPdNode.ImageIndex = CategorySelectionForm.CHECK_NONE

        Dim periodItem As CalendarPeriod
        defDoesContainStratifier = 0
        For Each periodItem In mStudy.CalendarPeriods.Values
            nodeName = mCalPdNode.Nodes.Add(periodItem.Description)
            nodeName.ImageIndex = CategorySelectionForm.CHECK_NONE
            mCalPdMap.Add(periodItem.Id, nodeName)

            If reportDefinition.CalendarPeriods.Contains(periodItem.Description) Or _
              reportDefinition.CalendarPeriods.Contains("*") Then
                mCategorySelection.ChangeNodeState(nodeName, True)
                defDoesContainStratifier = defDoesContainStratifier + 1
            End If
        Next
        If reportDefinition.CalendarPeriods.Contains("") Then
            mCategorySelection.ChangeNodeState(mCalPdNode, True)
            defDoesContainStratifier = defDoesContainStratifier + 1
        End If
        If reportDefinition.CalendarPeriods.Count > defDoesContainStratifier Then
            dataOK = True
        End If

        'Set up the Diseases
        mDiseaseNode = mCategorySelection.tvOutcomes.Nodes.Add("Causes")
        mDiseaseNode.ImageIndex = CategorySelectionForm.CHECK_NONE
        mDiseaseMap = New SortedList
        ' Key 1 is reserved for the root so that causes whose ParentId is 1 attach directly under
        ' "Causes".
        mDiseaseMap.Add(1, mDiseaseNode)

        mDiseases = New Ltas.Objects.CauseCollection
        ' Needs at least one cause, because the check below reads the first entry's Label to
        ' decide whether the root was selected.
        mDiseases.Load(mSystemConnection, mStudy.RateSet.CauseMapSetId)

        defDoesContainStratifier = 0

        ' Check to see if report has TOTAL as its cause
        If reportDefinition.Diseases.Contains(mDiseases.GetByIndex(0).Label) _
         Or reportDefinition.Diseases.Contains("*") Then
            ' Either the first cause's label or "*" in the stored list checks the root, which
            ' stands for the cause at Id 1.
            mCategorySelection.ChangeNodeState(mDiseaseNode, True)
            defDoesContainStratifier = defDoesContainStratifier + 1
        End If

        Dim disease As Cause
        For Each disease In mDiseases.Values
            ' Id 1 is represented by the root node, so only higher Ids get their own nodes.
            If disease.Id > 1 Then

                Dim diseaseName As New TreeNode(disease.Description.Trim)
                ' The parent's node must already be in the map when a cause is reached, so each
                ' parent has to come before its children in mDiseases.
                Dim parentGroup As TreeNode = DirectCast(mDiseaseMap.Item(disease.ParentId), TreeNode)
                parentGroup.Nodes.Add(diseaseName)

                diseaseName.ImageIndex = CategorySelectionForm.CHECK_NONE
                mDiseaseMap.Add(disease.Id, diseaseName)

                If reportDefinition.Diseases.Contains(disease.Description) Or _
                  reportDefinition.Diseases.Contains("*") Then
                    mCategorySelection.ChangeNodeState(diseaseName, True)
                    defDoesContainStratifier = defDoesContainStratifier + 1
                End If
            End If
        Next
        ' Any stored cause description that no longer appears leaves the count short and marks the
        ' definition incomplete.
        If reportDefinition.Diseases.Count > defDoesContainStratifier Then
            dataOK = True
        End If

        'Set up fixed stratifier category selection--use checkboxes
        mFixed = New FixedStratifierCollection
        mFixed.Load(mStudyConnection)
        mFixedMap = New SortedList
        mFixedNodes = New SortedList
        Dim fixedStrat As FixedStratifier
        Dim fixedCount As Integer = 0

        For Each fixedStrat In mFixed.Values
            If fixedStrat.Stratify Then

                Dim exclusions As ArrayList
                ' FixedStratifiers and FixedCategories are parallel lists, so IndexOf on the name
                ' finds that stratifier's stored category list. Stratifiers not in the definition
                ' get Nothing and start unchecked.
                If reportDefinition.FixedStratifiers.Contains(fixedStrat.Name) Then
                    exclusions = CType(reportDefinition.FixedCategories( _
                       reportDefinition.FixedStratifiers.IndexOf(fixedStrat.Name)), ArrayList)
                    fixedCount = fixedCount + 1
                Else
                    exclusions = Nothing
                End If

                'Fixed exclusions are grouped by stratifiers.
                'Set up group name 
                Dim levelNodes As New SortedList
                Dim levelOneName As TreeNode = mCategorySelection.tvCategories.Nodes.Add(fixedStrat.Name)
                levelOneName.ImageIndex = CategorySelectionForm.CHECK_NONE
                ' Key 0 keeps the group node alongside the category nodes. Category Ids are
                ' expected to be non-zero, or SortedList.Add would throw on the duplicate key.
                levelNodes.Add(0, levelOneName)
                mFixedNodes.Add(fixedStrat.Name, levelOneName)
                Dim categories As New FixedCategoryCollection
                categories.Load(mStudyConnection, fixedStrat.Id)
                Dim selectCount As Integer = 0

                Dim fixedItem As FixedCategory
                For Each fixedItem In categories.Values
                    Dim childName As TreeNode = levelOneName.Nodes.Add(fixedItem.Description)
                    childName.ImageIndex = CategorySelectionForm.CHECK_NONE
                    levelNodes.Add(fixedItem.Id, childName)

                    If Not (exclusions Is Nothing) Then
                        If exclusions.Contains(fixedItem.Description) Then
                            mCategorySelection.ChangeNodeState(childName, True)
                            selectCount = selectCount + 1
                        End If
                    End If
                Next
                mFixedMap.Add(fixedStrat.Id, levelNodes)

                If Not (exclusions Is Nothing) Then

                    ' Check for the case were there is no exclusion
                    If exclusions.Count > 0 And Not exclusions.Contains("") Then
                        ' A non-empty list without "" means categories were chosen but not the
                        ' group itself, so the group shows CHECK_NO_PARENT. The extra count stands
                        ' in for that state in the completeness test below.
                        levelOneName.ImageIndex = CategorySelectionForm.CHECK_NO_PARENT
                        levelOneName.SelectedImageIndex = CategorySelectionForm.CHECK_NO_PARENT
                        selectCount = selectCount + 1
                    End If

                    ' Fewer matches than stored entries means a stored category description was
                    ' not found among the current categories.
                    If exclusions.Count > selectCount Then
                        dataOK = True
                    End If

                End If
            End If
        Next
        ' The stored definition names more fixed stratifiers than were found among current
        ' stratifying ones, so at least one was dropped or renamed.
        If reportDefinition.FixedStratifiers.Count > fixedCount Then
            dataOK = True
        End If

        'Set up temporal stratifier category selection--use checkboxes
        mTemporal = New TemporalStratifierCollection
        mTemporal.Load(mStudyConnection)

        mTemporalMap = New SortedList
        mTemporalNodes = New SortedList
        Dim temporalStrat As TemporalStratifier
        Dim temporalCount As Integer = 0

        ' Same restore as the fixed stratifiers, using the parallel TemporalStratifiers and
        ' TemporalCategories lists.
        For Each temporalStrat In mTemporal.Values
            If temporalStrat.Stratify Then

                Dim exclusions As ArrayList
                If reportDefinition.TemporalStratifiers.Contains(temporalStrat.Name) Then
                    exclusions = CType(reportDefinition.TemporalCategories( _
                       reportDefinition.TemporalStratifiers.IndexOf(temporalStrat.Name)), ArrayList)
                    temporalCount = temporalCount + 1
                Else
                    exclusions = Nothing
                End If

                ' temporal exclusions are grouped by stratifiers.
                ' Set up group name 
                Dim levelNodes As New SortedList
                Dim levelOneName As TreeNode = mCategorySelection.tvCategories.Nodes.Add(temporalStrat.Name)
                levelOneName.ImageIndex = CategorySelectionForm.CHECK_NONE
                levelNodes.Add(0, levelOneName)
                mTemporalNodes.Add(temporalStrat.Name, levelOneName)
                Dim categories As New TemporalCategoryCollection
                categories.Load(mStudyConnection, temporalStrat.Id)
                Dim selectCount As Integer = 0

                Dim temporalItem As TemporalCategory
                For Each temporalItem In categories.Values
                    Dim childName As TreeNode = levelOneName.Nodes.Add(temporalItem.Description)
                    childName.ImageIndex = CategorySelectionForm.CHECK_NONE
                    levelNodes.Add(temporalItem.Id, childName)
                    If Not (exclusions Is Nothing) Then
                        If exclusions.Contains(temporalItem.Description) Then
                            mCategorySelection.ChangeNodeState(childName, True)
                            selectCount = selectCount + 1
                        End If
                    End If
                Next
                mTemporalMap.Add(temporalStrat.Id, levelNodes)

                If Not (exclusions Is Nothing) Then

                    ' Check for the case were there is no exclusion
                    If exclusions.Count > 0 And Not exclusions.Contains("") Then
                        levelOneName.ImageIndex = CategorySelectionForm.CHECK_NO_PARENT
                        levelOneName.SelectedImageIndex = CategorySelectionForm.CHECK_NO_PARENT
                        selectCount = selectCount + 1
                    End If

                    If exclusions.Count > selectCount Then
                        dataOK = True
                    End If

                End If
            End If
        Next
        ' Counts stored temporal stratifiers that could not be matched, the same way as for fixed
        ' ones.
        If reportDefinition.TemporalStratifiers.Count > temporalCount Then
            dataOK = True
        End If

        If reportDefinition.FontSize = 0 Then
            mReportOptions.cmboFontSize.SelectedItem = "8"
        Else
            mReportOptions.cmboFontSize.SelectedItem = CStr(reportDefinition.FontSize)
        End If

        ' Layout drives the Grid and List radio buttons. Column width is restored only for grids,
        ' matching how Execute saves it.
        If reportDefinition.Layout = "Grid" Then
            mReportStyle.rbGrid.Checked = True
            mReportStyle.rbList.Checked = False
            mReportOptions.lblColumnWidth.Visible = True
            mReportOptions.cmboColumnWidth.Visible = True
            mReportOptions.cmboColumnWidth.SelectedItem = reportDefinition.ColumnWidth
        Else
            mReportStyle.rbList.Checked = True
            mReportStyle.rbGrid.Checked = False
            mReportOptions.lblColumnWidth.Visible = False
            mReportOptions.cmboColumnWidth.Visible = False
        End If

        ' Style codes written by Execute: SMR selects observed/expected, SRR selects direct
        ' standardization, and anything else falls back to person-years.
        If reportDefinition.Style = "SMR" Then
            mReportStyle.rbObservedExpected.Checked = True
        Else
            If reportDefinition.Style = "SRR" Then
                mReportStyle.rbDirectStandardization.Checked = True
            Else
                mReportStyle.rbPersonYears.Checked = True
            End If
        End If

        ' Visibility must follow the restored style before the axis combos are filled. It also
        ' clears the reference group unless the style is SRR.
        LoadReportStyle()

        'Set up reporting options
        mReportOptions.cmboCI.SelectedIndex = CInt(reportDefinition.ConfidenceInterval)
        ' Runs after every tree node exists, because it reads the group nodes. The stored axis
        ' names below then replace its defaults.
        LoadHorizontalVertical()

        ' The horizontal axis is restored only for grids. A stored name that is not offered,
        ' because its group is unchecked or gone, marks the definition incomplete.
        If Not (reportDefinition.HorizontalStratifier Is Nothing) And reportDefinition.Layout = "Grid" Then
            If mReportOptions.cmboHorizontal.Items.Contains(reportDefinition.HorizontalStratifier) Then
                mReportOptions.cmboHorizontal.SelectedIndex = mReportOptions.cmboHorizontal.Items.IndexOf(reportDefinition.HorizontalStratifier)
            Else
                dataOK = True
            End If

        End If

        ' The same check for the vertical axis, which every layout uses.
        If Not (reportDefinition.VerticalStratifier Is Nothing) Then
            If mReportOptions.cmboVertical.Items.Contains(reportDefinition.VerticalStratifier) Then
                mReportOptions.cmboVertical.SelectedIndex = mReportOptions.cmboVertical.Items.IndexOf(reportDefinition.VerticalStratifier)
            Else
                dataOK = True
            End If
        End If
        ' The reference group's categories come from the column axis: the vertical combo for a
        ' list, the horizontal one for a grid. The stored Description then selects the matching
        ' category.
        If reportDefinition.Style = "SRR" Then
            If mReportStyle.rbList.Checked Then
                LoadReferenceGroup(mReportOptions.cmboVertical)
            Else
                LoadReferenceGroup(mReportOptions.cmboHorizontal)
            End If
            Dim c As ICategory
            For Each c In mReportOptions.cmboReferenceGroup.Items
                If c.Description = reportDefinition.ReferenceGroup Then
                    mReportOptions.cmboReferenceGroup.SelectedIndex = mReportOptions.cmboReferenceGroup.Items.IndexOf(c)
                    Exit For
                End If
            Next
        End If

        ' Orientation defaults to portrait for anything other than "Landscape", including a blank
        ' definition.
        If reportDefinition.PageOrientation = "Landscape" Then
            mReportOptions.rbLandscape.Checked = True
        Else
            mReportOptions.rbPortrait.Checked = True
        End If

        ' An opened named report starts with saving enabled and its name filled in, so Finish
        ' re-saves under the same name without prompting.
        If mReportName <> "" Then
            mReportOptions.cbSaveReport.Checked = True
            mReportOptions.txtReportName.Enabled = True
            mReportOptions.txtReportName.Text = mReportName
        End If

        ' Returned to the constructor, which stores it in mIncompleteDefinition.
        Return dataOK

    End Function ' END LoadReportDefinition()
#End Region
    ''' <summary>
    ''' Opens the help file from a Doc folder next to the program folder, on the topic for the
    ''' current page. For example, a page named ReportOptionsForm opens ReportOptions.htm.
    ''' </summary>
    Private Sub m_helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mHelp.Click
        Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & _
        "\..\Doc\LTASUG.chm", System.Windows.Forms.HelpNavigator.Topic, _
        Replace(CurrentPage.Name, "Form", ".htm"))
    End Sub
End Class
