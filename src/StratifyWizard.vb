' Runs a multi-page wizard where the user picks the stratifiers for a study, sets agent lag times
' and temporal categories, and then saves those choices and starts stratification. The constructor
' fills the pages from the study's saved StratifyOptions and from the agent and stratifier tables
' in the study database. The Finish handler reads the pages back into the options and writes them
' to the database. It then passes them to ApplyOptions, which pushes them into the agent,
' stratifier and category tables. ApplyOptions is shared, so it needs only options and a
' connection. Finishing closes the wizard and opens a StratifyProgressForm that runs the
' stratification.
Imports System.Data.SqlClient
Imports Ltas.Objects
Imports Ltas.Database

Public Class StratifyWizard

    Friend mStratifier As StratifierForm
    Friend mCategory As CategoryForm
    Friend mLagTime As LagTimeForm
    Friend mFinalPage As StratifyFinalPageForm
    ''' <summary>
    ''' mCategories and mStratCat are parallel: the DataTable at position k of mCategories holds the
    ''' category rows for the TemporalStratifier at position k of mStratCat. The Finish handler
    ''' writes wizard categories only for stratifiers found in mStratCat.
    ''' </summary>
    Friend mCategories As ArrayList
    Friend mStratCat As ArrayList
    Friend mCategoryIndex As Integer
    Friend mStudyConnection As SqlConnection
    Friend mSystemConnection As SqlConnection
    Friend mAgents As AgentCollection
    Friend mStudy As Study
    Friend mStratifyOptions As StratifyOptions

    ''' <summary>
    ''' Builds the four wizard pages and adds them to Controls in the order stratifier, lag time,
    ''' category, final page. The other constructor depends on these pages existing before it fills
    ''' them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        mStratifier = New StratifierForm
        mCategory = New CategoryForm
        mLagTime = New LagTimeForm
        mFinalPage = New StratifyFinalPageForm

        Controls.Add(mStratifier)
        Controls.Add(mLagTime)
        Controls.Add(mCategory)
        Controls.Add(mFinalPage)

        ' Binding the base class buttons to WithEvents fields lets the Handles clauses below hook
        ' their Click events.
        mHelp = MyBase.m_helpButton
        mFinish = MyBase.m_finishButton
    End Sub

    Private WithEvents mHelp As Button
    Private WithEvents mFinish As Button

    Public Sub New( _
        ByVal systemConnection As SqlConnection, _
        ByVal studyConnection As SqlConnection, _
        ByVal study As Ltas.Objects.Study)
        ' MyClass.New runs this class's parameterless constructor, so the pages exist before their
        ' lists are filled.
        MyClass.new()

        mSystemConnection = systemConnection
        mStudyConnection = studyConnection

        mStudy = study
        mStratifyOptions = mStudy.StratifyOptions

        ' Set up the initial stratifiers
        mStratifier.listStratifiers.Items.Add("Gender", CheckState.Indeterminate)
        ' These four plain strings start Indeterminate. They are neither FixedStratifier nor
        ' TemporalStratifier, so the Finish handler never writes them back.
        mStratifier.listStratifiers.Items.Add("Race", CheckState.Indeterminate)
        mStratifier.listStratifiers.Items.Add("Age", CheckState.Indeterminate)
        mStratifier.listStratifiers.Items.Add("Calendar Period", CheckState.Indeterminate)

        ' Set the lag time options
        mLagTime.cbSeparateLag.Checked = mStratifyOptions.SeparateLag

        ' Load the agents and load the lag times. Use the study database for the lag
        ' times since we are using the property to compare against agent/studies.
        mAgents = New AgentCollection
        ' Agents come from the study database, but their lag fields are then overwritten from the
        ' saved options rather than kept from what Load read.
        mAgents.Load(studyConnection)

        ' Load agents' lag times and smush in the units.
        If (Not mStratifyOptions.Agents Is Nothing) Then
            ' The saved options keep agent names, lag values and lag units as parallel lists
            ' matched by position. If a list is shorter, the missing value defaults to 0 and the
            ' missing unit to "Days". For example, Agents of A and B with LagTimeValues holding
            ' only 30 give B a lag of 0. Agents not named in the options keep what Load gave them.
            For Each lagAgent As Agent In mAgents.Values
                If (mStratifyOptions.Agents.Contains(lagAgent.Name)) Then
                    Dim index As Integer = mStratifyOptions.Agents.IndexOf(lagAgent.Name)
                    If (index < mStratifyOptions.LagTimeValues.Count) Then
                        lagAgent.LagValue = CType(mStratifyOptions.LagTimeValues.Item(index), Integer)
                    Else
                        lagAgent.LagValue = 0
                    End If

                    If (index < mStratifyOptions.LagTimeUnits.Count) Then
                        lagAgent.LagUnits = mStratifyOptions.LagTimeUnits.Item(index)
                    Else
                        lagAgent.LagUnits = "Days"
                    End If
                End If
            Next
        End If

        ' Load the fixed stratifiers.
        Dim fixedStratifiers As New FixedStratifierCollection
        fixedStratifiers.Load(studyConnection)

        ' When no fixed stratifiers were saved, every one starts checked; otherwise only those
        ' named in the options are checked.
        For Each stratifier As FixedStratifier In fixedStratifiers.Values

            If (mStratifyOptions.FixedStratifiers Is Nothing) Then
                mStratifier.listStratifiers.Items.Add(stratifier, True)
            ElseIf (mStratifyOptions.FixedStratifiers.Contains(stratifier.Name)) Then
                mStratifier.listStratifiers.Items.Add(stratifier, True)
            Else
                mStratifier.listStratifiers.Items.Add(stratifier, False)
            End If

        Next

        ' Load the temporal stratifiers.
        Dim temporalStratifiers As New TemporalStratifierCollection
        temporalStratifiers.Load(studyConnection)

        For Each stratifier As TemporalStratifier In temporalStratifiers.Values

            If (mStratifyOptions.TemporalStratifiers Is Nothing) Then
                mStratifier.listStratifiers.Items.Add(stratifier, True)
            ElseIf (mStratifyOptions.TemporalStratifiers.Contains(stratifier.Name)) Then
                mStratifier.listStratifiers.Items.Add(stratifier, True)
            Else
                mStratifier.listStratifiers.Items.Add(stratifier, False)
            End If

            ' Pull the unit out for the category.
            If (Not mStratifyOptions.TemporalCategoryUnits Is Nothing) Then
                Dim index As Integer = mStratifyOptions.TemporalStratifiers.IndexOf(stratifier.Name)
                If (index <> -1 And index < mStratifyOptions.TemporalCategoryUnits.Count) Then
                    stratifier.Units = mStratifyOptions.TemporalCategoryUnits(index)
                End If
            End If
        Next

    End Sub

    Private Sub WizardForm1_WizardClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The wizard must be hosted under MainForm, or the CType fails. The menus are refreshed
        ' after it closes. MdiParent, as Mono has already taken the closed child off its parent.
        Dim ownerForm As MainForm = CType(MdiParent, MainForm)
        ownerForm.UpdateMenus()
    End Sub

    ''' <summary>
    ''' Rebuilds the study's StratifyOptions from the pages in a fixed order. Lag times come first,
    ''' because the lagged-category step further down looks up each agent's lag in the freshly
    ''' rebuilt Agents and LagTimeValues lists. The stratifier choices follow. It then stores the
    ''' options, applies them to the study tables and opens the progress form. Only SqlException is
    ''' caught; it reports the message and closes the wizard, while other exceptions propagate.
    ''' </summary>
    Private Sub WizardForm1_Finish(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFinish.Click
        Dim options As StratifyOptions
        Dim lagTimeTable As DataTable
        Dim row As DataRow
        Dim agentName As String
        Try


            ' Load the lag times.
            options = mStudy.StratifyOptions
            options.Agents.Clear()
            options.LagTimeUnits.Clear()
            options.LagTimeValues.Clear()
            ' The grid's DataSource must be a DataView. Taking its Table reads every row of the
            ' underlying table, whatever filter or sort the view applies.
            lagTimeTable = CType(mLagTime.gridLagTimes.DataSource, DataView).Table
            For Each row In lagTimeTable.Rows

                ' Get the agent's name.
                agentName = CType(row("Agent"), String)
                ' The Agent cell holds the name followed by a parenthesised suffix, which is cut
                ' off at " ("; for example "X (mg)" becomes "X". A cell without " (" makes IndexOf
                ' return -1, and Substring then throws.
                agentName = agentName.Substring(0, agentName.IndexOf(" ("))
                ' Rows whose cut name ends in " status" do not join the agent lists; they set the
                ' single status lag instead. In both branches a blank Lag cell is stored as 0.
                If (Not agentName.EndsWith(" status")) Then
                    options.Agents.Add(agentName)
                    options.LagTimeUnits.Add(row("Units"))

                    If (Not row("Lag") Is DBNull.Value) Then
                        options.LagTimeValues.Add(row("Lag"))
                    Else
                        options.LagTimeValues.Add(0)
                    End If
                Else
                    options.StatusLagTimeUnits = CType(row("Units"), String)
                    If (Not row("Lag") Is DBNull.Value) Then
                        options.StatusLagTimeValue = CType(row("Lag"), Integer)
                    Else
                        options.StatusLagTimeValue = 0
                    End If
                End If
            Next

            ' Set the lag time configuration.
            options.SeparateLag = mLagTime.cbSeparateLag.Checked

            ' Clear the old values.
            options.FixedStratifiers.Clear()
            ' All five lists are emptied together so that the parallel lists rebuilt below stay
            ' aligned by position.
            options.TemporalStratifiers.Clear()
            options.TemporalCategoryLabels.Clear()
            options.TemporalCategoryValues.Clear()
            options.TemporalCategoryUnits.Clear()

            ' Walk through the stratifiers to set up which should be done, and
            ' to set up the lagged stratifier.
            Dim i As Integer
            ' Only FixedStratifier and TemporalStratifier items are saved; the exact-type test
            ' skips the plain string items added in the constructor. This first pass saves only
            ' checked temporal stratifiers that have category tables. Their positions in
            ' TemporalStratifiers therefore match their positions in TemporalCategoryLabels,
            ' TemporalCategoryValues and TemporalCategoryUnits.
            For i = 0 To mStratifier.listStratifiers.Items.Count - 1

                ' See if we need to save this stratifier.
                Dim item As Object = mStratifier.listStratifiers.Items(i)
                If (item.GetType Is GetType(FixedStratifier)) Then

                    ' See if we really plan on stratifying this fixed stratifier.
                    If (mStratifier.listStratifiers.CheckedItems.Contains(item)) Then
                        options.FixedStratifiers.Add(item.Name)
                    End If
                ElseIf (item.GetType Is GetType(TemporalStratifier)) Then

                    ' See if we really plan on stratifying this temporal stratifier.
                    Dim selectedStratifier As TemporalStratifier = CType(item, TemporalStratifier)
                    If (mStratifier.listStratifiers.CheckedItems.Contains(item)) Then
                        If (mStratCat.Contains(selectedStratifier)) Then

                            Dim categoryTable As DataTable
                            Dim categoryList As New ArrayList
                            Dim valueList As New ArrayList

                            ' Add the lagged stratifier.
                            If (options.SeparateLag) Then

                                ' The lag time is a special category that applies when the
                                ' stratifier or category is either at the suspect or lot level.
                                If (selectedStratifier.StratifierType = "XD" Or selectedStratifier.StratifierType = "XL") Then

                                    ' First, retrieve the agent's name.
                                    Dim lagAgentName As String = Nothing
                                    ' The stratifier carries only an agent id. Its name is found
                                    ' among the import agents first and then matched against the
                                    ' agent names just saved from the grid. If no import agent has
                                    ' that id, lagAgentName stays Nothing.
                                    Dim j As Integer
                                    For j = 0 To mStudy.ImportOptions.Agents.Count - 1
                                        Dim importAgent As Agent = CType(mStudy.ImportOptions.Agents.Item(j), Agent)
                                        If (importAgent.Id = selectedStratifier.AgentId) Then
                                            lagAgentName = importAgent.Name
                                            Exit For
                                        End If
                                    Next

                                    ' Now, find the agent's lag.
                                    For j = 0 To options.Agents.Count - 1
                                        If (options.Agents(j) = lagAgentName) Then
                                            Dim lagValue As Int64 = Convert.ToInt64(options.LagTimeValues(j))
                                            ' A Lagged Time category goes first in the lists only
                                            ' when the lag is positive. A lag of 0, including a
                                            ' blank Lag cell saved as 0, adds none. Its value is a
                                            ' Decimal, while the values added below are strings.
                                            If (lagValue > 0) Then
                                                categoryList.Add("Lagged Time")
                                                ' Use -1 as the placeholder value of the lagged category.
                                                valueList.Add(-1D)
                                            End If
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                            ' Add the other values to the list.
                            categoryTable = CType(mCategories.Item(mStratCat.IndexOf(selectedStratifier)), DataTable)
                            For Each row In categoryTable.Rows
                                ' Rows with a null Category are skipped entirely, so labels and
                                ' values grow together. The label is the Description when present,
                                ' otherwise the Category text.
                                If (Not row("Category") Is DBNull.Value) Then
                                    If (Not row("Description") Is DBNull.Value) Then
                                        categoryList.Add(row("Description"))
                                    Else
                                        categoryList.Add(CType(row("Category"), String))
                                    End If
                                    valueList.Add(CType(row("Category"), String))
                                End If
                            Next

                            ' Add the labels and values.
                            options.TemporalCategoryLabels.Add(categoryList)
                            options.TemporalCategoryValues.Add(valueList)
                            options.TemporalStratifiers.Add(item.Name)
                            options.TemporalCategoryUnits.Add(item.Units)
                        End If
                    End If
                End If
            Next

            ' Walk through the rest of the temporal categories that we aren't stratifying.
            For i = 0 To mStratifier.listStratifiers.Items.Count - 1

                ' See if we need to save this stratifier.
                Dim item As Object = mStratifier.listStratifiers.Items(i)
                ' This second pass appends checked temporal stratifiers that have no category
                ' tables after those saved above. They therefore have no entries in the category
                ' lists, so ApplyOptions keeps their stored units and writes no wizard categories
                ' for them.
                If (item.GetType Is GetType(TemporalStratifier)) Then

                    Dim displayStratifier As TemporalStratifier = CType(item, TemporalStratifier)
                    If (mStratifier.listStratifiers.CheckedItems.Contains(item)) Then
                        If (Not mStratCat.Contains(displayStratifier)) Then
                            options.TemporalStratifiers.Add(displayStratifier.Name)
                        End If
                    End If
                End If
            Next

            ' Store the options in the database and be done.
            If (StratifyOptions.Exists(mStudyConnection)) Then
                ' The options row is updated when one already exists and inserted otherwise,
                ' before ApplyOptions reads the same options.
                options.Update(mStudyConnection)
            Else
                options.Insert(mStudyConnection)
            End If
            ApplyOptions(options, mStudyConnection)

            ' Now open the stratifyForm and close this form.
            Dim stratifyForm As New StratifyProgressForm(mSystemConnection, mStudyConnection, mStudy)
            ' The new form takes this wizard's ParentForm as its MDI parent. The wizard closes,
            ' which triggers the menu refresh, before the progress form is shown and Stratify is
            ' called.
            stratifyForm.MdiParent = ParentForm
            WindowState = FormWindowState.Normal
            Close()
            stratifyForm.Show()
            stratifyForm.Stratify()
        Catch ex As SqlException
            ' The empty second argument leaves MsgBox with its default buttons.
            MsgBox(ex.Message, )
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes saved options into the study tables in stages. First come the agent lag fields, then
    ''' the Stratify flag and units of every fixed and temporal stratifier. It then clears the group
    ''' and category tables and rebuilds the categories. Each table is written through its own
    ''' prepared update or insert command, reused across rows.
    ''' </summary>
    Public Shared Sub ApplyOptions(ByVal options As Ltas.Objects.StratifyOptions, ByVal studyConnection As SqlConnection)
        Dim i As Integer

        ' Then save the study options.
        Dim agents As New Ltas.Objects.AgentCollection
        agents.Load(studyConnection)

        Dim updateCommand As SqlCommand = Agent.PrepareUpdateCommand(studyConnection)
        For i = 0 To options.Agents.Count - 1
            Dim agentName As String = CType(options.Agents(i), String)
            ' A name that Lookup does not resolve to an agent, or a position past the end of the
            ' unit or value lists, leaves that agent unchanged.
            Dim studyAgent As Ltas.Objects.Agent = CType(agents(agents.Lookup(agentName)), Ltas.Objects.Agent)
            If (Not studyAgent Is Nothing And i < options.LagTimeUnits.Count And i < options.LagTimeValues.Count) Then
                studyAgent.LagUnits = CType(options.LagTimeUnits(i), String)
                studyAgent.LagValue = CType(options.LagTimeValues(i), Integer)
                studyAgent.Update(updateCommand)
            End If
        Next

        Dim fixedStratifiers As New Ltas.Objects.FixedStratifierCollection
        fixedStratifiers.Load(studyConnection)
        ' Every fixed stratifier is first reset to not stratify, then switched on only if named in
        ' the options. All of them are written back, so stratifiers dropped from the options are
        ' switched off in the table.
        For Each stratifier As FixedStratifier In fixedStratifiers.Values
            stratifier.Stratify = False
        Next
        For i = 0 To options.FixedStratifiers.Count - 1
            Dim stratifierName As String = CType(options.FixedStratifiers(i), String)
            Dim stratifier As Object = fixedStratifiers(fixedStratifiers.Lookup(stratifierName))
            If (Not stratifier Is Nothing) Then
                CType(stratifier, FixedStratifier).Stratify = True
            End If
        Next
        updateCommand = FixedStratifier.PrepareUpdateCommand(studyConnection)
        For Each stratifier As FixedStratifier In fixedStratifiers.Values
            stratifier.Update(updateCommand)
        Next

        Dim temporalStratifiers As New Ltas.Objects.TemporalStratifierCollection
        temporalStratifiers.Load(studyConnection)
        For Each stratifier As TemporalStratifier In temporalStratifiers.Values
            stratifier.Stratify = False
        Next
        ' Units are copied only for positions that have a TemporalCategoryUnits entry, which are
        ' the stratifiers with wizard categories; the rest keep their stored units.
        For i = 0 To options.TemporalStratifiers.Count - 1
            Dim stratifierName As String = CType(options.TemporalStratifiers(i), String)
            Dim stratifier As Object = temporalStratifiers(temporalStratifiers.Lookup(stratifierName))
            If (Not stratifier Is Nothing) Then
                CType(stratifier, TemporalStratifier).Stratify = True
                If (i < options.TemporalCategoryUnits.Count) Then
                    CType(stratifier, TemporalStratifier).Units = CType(options.TemporalCategoryUnits(i), String)
                End If
            End If
        Next
        updateCommand = TemporalStratifier.PrepareUpdateCommand(studyConnection)
        For Each stratifier As TemporalStratifier In temporalStratifiers.Values
            stratifier.Update(updateCommand)
        Next

        ' Need to clear the temporal categories.
        ' Scratch that.  We'll clear the entire categories since we don't want 
        ' any lingering categories in either.

        DatabaseEngine.ClearTable(studyConnection, "FixedGroup", True, False)
        DatabaseEngine.ClearTable(studyConnection, "TemporalGroup", True, False)
        DatabaseEngine.ClearTable(studyConnection, "FixedCategory", False, False)
        DatabaseEngine.ClearTable(studyConnection, "TemporalCategory", False, False)

        ' Add temporal categories for the temporal stratifiers.
        Dim insertCommand As SqlCommand = TemporalCategory.PrepareInsertCommand(studyConnection)
        ' The category lists line up with the first entries of TemporalStratifiers, so position i
        ' names the stratifier these labels and values belong to. Ids restart at 1 for each
        ' stratifier. For example, a list of Lagged Time, P1, P2 is inserted as ids 1, 2, 3, with
        ' Category values -1 and then the two strings.
        For i = 0 To options.TemporalCategoryLabels.Count - 1
            Dim temporalCategoryLabels As ArrayList = CType(options.TemporalCategoryLabels(i), ArrayList)
            Dim temporalCategoryValues As ArrayList = CType(options.TemporalCategoryValues(i), ArrayList)
            Dim temporalStratifierName As String = CType(options.TemporalStratifiers(i), String)
            Dim categoryStratifier As TemporalStratifier = CType(temporalStratifiers(temporalStratifiers.Lookup(temporalStratifierName)), TemporalStratifier)
            If (Not categoryStratifier Is Nothing) Then
                Dim id As Integer = 1
                For j As Integer = 0 To temporalCategoryLabels.Count - 1
                    Dim categoryInstance As New TemporalCategory
                    categoryInstance.Id = id
                    id += 1
                    categoryInstance.StratifierId = categoryStratifier.Id
                    categoryInstance.Description = CType(temporalCategoryLabels.Item(j), String)
                    categoryInstance.Category = temporalCategoryValues.Item(j)
                    categoryInstance.Insert(insertCommand)
                Next
            End If
        Next

        ' Temporal stratifiers of type CAT or STAT that are switched on also get their distinct
        ' categories from the study data. These are inserted with the same prepared command, after
        ' all the wizard categories.
        For Each stratifier As TemporalStratifier In temporalStratifiers.Values
            If (stratifier.Stratify _
                    And (stratifier.StratifierType = "CAT" Or stratifier.StratifierType = "STAT")) Then
                For Each categoryInstance As TemporalCategory In stratifier.GetDistinctCategories(studyConnection).Values
                    categoryInstance.Insert(insertCommand)
                Next
            End If
        Next

        ' Now do the same for the fixed stratifiers.
        insertCommand = FixedCategory.PrepareInsertCommand(studyConnection)
        ' Every fixed stratifier that is switched on gets its distinct categories inserted; fixed
        ' stratifiers receive no wizard-defined categories.
        For Each stratifier As FixedStratifier In fixedStratifiers.Values
            If (stratifier.Stratify) Then
                For Each category As FixedCategory In stratifier.GetDistinctCategories(studyConnection).Values
                    category.Insert(insertCommand)
                Next
            End If
        Next
    End Sub

    Private Sub m_helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mHelp.Click
        ' The help topic is the current page's name with "Form" replaced by ".htm", so a page
        ' named LagTimeForm opens LagTime.htm. The help file is looked up in a Doc folder beside
        ' the application's startup folder.
        Help.ShowHelp(Me, Application.StartupPath & "\..\Doc\LTASUG.chm", HelpNavigator.Topic, Replace(Me.CurrentPage.Name, "Form", ".htm"))
    End Sub

End Class
