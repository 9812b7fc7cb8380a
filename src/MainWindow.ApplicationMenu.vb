' Manages the main window's ribbon, application menu and the shared docking panel (C1CommandDock1
' holding C1DockingTab1) that carries the boilerplates list and rule checker tabs, and routes
' ribbon clicks to file handling, help, activation and rule checking.
' ribbonMain_SelectedTabChanged is the hub: it accepts or reverts a tab switch, calls setContent
' to put the step's control into pnlMain, then calls the two update methods to re-host and show or
' hide the dock. Those update methods end by calling assessmentStepsTabChangedv2 with
' CurrentContent, so setContent must run before them. _tmpTab holds the last accepted ribbon tab;
' it is used to revert rejected switches and to tell whether step 2 is active for the Ctrl and
' Ctrl+Shift shortcuts.
Option Infer On
Imports System.IO
Imports System.Linq
Imports Torrelio.QuestTool.Constants.ImageNameConstants
Imports C1.Win.C1Command
Imports Torrelio.QuestTool.Contents
Imports Torrelio.QuestTool.RuleChecking
Imports Torrelio.QuestTool.Logging
Imports CoreAssessmentData
Imports Torrelio.QuestTool.Constants
Imports Torrelio.Activation

Partial Public Class MainWindow
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' When the feature flag and show are both True, the boilerplates list becomes the only child
    ''' of its docking page, filling it with its split panel and menu button hidden and its menu
    ''' marked fixed; in any other case the whole dock, the docking tab and the page's tab are
    ''' hidden.
    ''' </summary>
    Public Sub initializeNewToolBoxBoilerplates(show As Boolean)
        If ActivationFeatures.FeatureCanUseBoilerPlatesDocList And show Then
            ToolBoxDocListBoilerPlatesForC1DockingTab.fixMenuButton.Visible = False
            ToolBoxDocListBoilerPlatesForC1DockingTab.Visible = True
            ToolBoxDocListBoilerPlatesForC1DockingTab.Dock = DockStyle.Fill
            ToolBoxDocListBoilerPlatesForC1DockingTab.Enabled = True
            ToolBoxDocListBoilerPlatesForC1DockingTab.pnlEmulateSplitScreen.Visible = False
            ToolBoxDocListBoilerPlatesForC1DockingTab.pnlEmulateSplitScreen.Enabled = False
            ToolBoxDocListBoilerPlatesForC1DockingTab.IsMenuFixed = True
            ' Clearing first means repeated calls leave exactly one hosted copy on the page.
            C1DockingTabPageboilerplates.Controls.Clear()
            C1DockingTabPageboilerplates.Controls.Add(ToolBoxDocListBoilerPlatesForC1DockingTab)
            ' With no assessment tool or no user settings, AutoHiding keeps its current value;
            ' otherwise the tab auto-hides exactly when the saved setting says the list was not
            ' expanded.
            If (Not IsNothing(AssessmentTool)) AndAlso (Not IsNothing(AssessmentTool.UserSettings)) Then
                C1DockingTab1.AutoHiding = Not CType(AssessmentTool.UserSettings.BoilerPlatesDocListExpanded, Boolean)
            End If
        Else
            C1CommandDock1.Visible = False
            C1DockingTab1.Visible = False
            C1DockingTabPageboilerplates.TabVisible = False
        End If
    End Sub

    ''' <summary>
    ''' Re-hosts the shared dock for the current step. In auto-hide mode the dock sits on the right
    ''' edge of pnlMain with no tab selected, so it stays collapsed; when pinned, it is moved into
    ''' Panel2 of the step's split container and given that panel's width. Steps 3 and 4 leave the
    ''' dock where it is.
    ''' </summary>
    Public Sub updateNewToolBoxBoilerplates(show As Boolean)
        Try
            If ActivationFeatures.FeatureCanUseBoilerPlatesDocList And show Then
                If C1DockingTab1.AutoHiding Then
                    ' setContent clears pnlMain, which also removes the dock, so the dock must be
                    ' added back here; the Contains check keeps it from being added twice.
                    If Not pnlMain.Controls.Contains(C1CommandDock1) Then
                        C1CommandDock1.Dock = DockStyle.Right
                        pnlMain.Controls.Add(C1CommandDock1)
                    End If
                    If C1DockingTab1.SelectedTab IsNot Nothing Then
                        C1DockingTab1.SelectedTab = Nothing
                    End If
                Else
                    If ribbonTabStep1.Selected Then
                        ' Panel2 is cleared before the dock is added, so the dock ends up as that
                        ' panel's only child.
                        PrepareContent.splitContainerPrepare.Panel2.Controls.Clear()
                        PrepareContent.splitContainerPrepare.Panel2.Controls.Add(C1CommandDock1)
                        C1CommandDock1.Width = PrepareContent.splitContainerPrepare.Panel2.Width

                    ElseIf ribbonTabStep2.Selected Then
                        FillinContent.splitContainerFillin.Panel2.Controls.Clear()
                        FillinContent.splitContainerFillin.Panel2.Controls.Add(C1CommandDock1)
                        C1CommandDock1.Width = FillinContent.splitContainerFillin.Panel2.Width
                    End If
                End If
                C1DockingTabPageboilerplates.Visible = True
                C1DockingTabPageboilerplates.TabVisible = True
                If ribbonTabStep1.Selected Then
                    C1CommandDock1.Visible = True
                    C1DockingTab1.Visible = True
                    assessmentStepsTabChangedv2(CurrentContent)
                End If
                C1CommandDock1.Visible = True
                C1DockingTab1.Visible = True
                assessmentStepsTabChangedv2(CurrentContent)
            Else
                C1CommandDock1.Visible = False
                C1DockingTab1.Visible = False
                ' The dock is hidden either way, but the boilerplates page keeps its tab while it
                ' is the selected page.
                If C1DockingTabPageboilerplates IsNot Nothing And Not C1DockingTabPageboilerplates.IsSelected Then
                    C1DockingTabPageboilerplates.Visible = False
                    C1DockingTabPageboilerplates.TabVisible = False
                End If
            End If
        Catch ex As Exception
            ' Any exception ends the update at that point and is only logged, without its details,
            ' leaving the panels in whatever state they had reached.
            Logger.log(Me).Error("Failed to update ToolBoxDocListBoilerplates")
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the rule checker grids: both lose all rows and get 55-pixel default columns with
    ''' word wrap; rows in the all-rules grid default to 60 pixels, while rows in the details grid
    ''' default to the grid's client height, so one row fills the visible area. The clip separators
    ''' make clipboard text use a pipe between cells and a carriage return between rows.
    ''' </summary>
    Public Sub initializeNewRuleCheckerGui(show As Boolean)

        If ActivationFeatures.FeatureRuleChecking And show Then

            SplitContainer1.BackgroundImage = ImageNameConstants.getImage("splitBackground.png")
            SplitContainer1.BackgroundImageLayout = ImageLayout.Tile
            SplitContainer1.Panel1.BackColor = C1DockingTabPageRuleChecker.BackColor
            SplitContainer1.Panel2.BackColor = C1DockingTabPageRuleChecker.BackColor

            flexgridAllRules.Rows.RemoveRange(0, flexgridAllRules.Rows.Count)

            flexgridAllRules.Cols.DefaultSize = 55
            flexgridAllRules.Rows.DefaultSize = 60
            flexgridAllRules.Styles.Normal.WordWrap = True

            flexgridAllRules.ClipSeparators = "|" & vbCr

            flexgridRuleDetails.Rows.RemoveRange(0, flexgridRuleDetails.Rows.Count)

            flexgridRuleDetails.Cols.DefaultSize = 55
            flexgridRuleDetails.Rows.DefaultSize = flexgridRuleDetails.ClientSize.Height
            flexgridRuleDetails.Styles.Normal.WordWrap = True

            flexgridRuleDetails.ClipSeparators = "|" & vbCr
            btnRuleCheckerRefresh.Image = ImageNameConstants.getImage("RuleRecheck_20x20.png")
            ribbonButtonRuleCheckAllProcesses.SmallImage = ImageNameConstants.getImage("RuleCheckAll_16x16.png")
            ribbonButtonRuleCheckCurrentProcess.SmallImage = ImageNameConstants.getImage("RuleCheck_16x16.png")

            ' The copy button stays disabled until a check of all processes enables it; a
            ' single-process check disables it again.
            ribbonButtonCopyRuleCheckResultToClipboard.Enabled = False
            If (Not IsNothing(AssessmentTool)) AndAlso (Not IsNothing(AssessmentTool.UserSettings)) Then
                C1DockingTab1.AutoHiding = Not CType(AssessmentTool.UserSettings.BoilerPlatesDocListExpanded, Boolean)
            End If

            ' Under the IsPAM4 flag the all-rules context menu hides five items and renames one.
            ' Replace changes every "2.2" in the tooltip to "2.5".
            If QuestToolConstants.IsPAM4 Then
                With toolstripAllRules
                    .ToolStripMenuItemRecToIndet.Visible = False
                    .ToolStripMenuItemRecToRaised.Visible = False
                    .ToolStripMenuItemRecToSat.Visible = False
                    .ToolStripMenuItemPLS.Visible = False
                    .ToolStripMenuItemTPS.Visible = False
                    .ToolStripMenuItemDID.Text = "DEX External Development"
                    .ToolStripMenuItemSpecificEnvironments.ToolTipText = Replace(.ToolStripMenuItemSpecificEnvironments.ToolTipText, "2.2", "2.5")
                End With
            End If

        Else
            ' The dock is hidden only when the boilerplates feature is also unavailable, because
            ' the dock still carries the boilerplates tab.
            If Not ActivationFeatures.FeatureCanUseBoilerPlatesDocList Then
                C1CommandDock1.Visible = False
                C1DockingTab1.Visible = False
            End If
            C1DockingTabPageRuleChecker.Visible = False
            C1DockingTabPageRuleChecker.TabVisible = False
        End If
    End Sub

    ''' <summary>
    ''' Works like updateNewToolBoxBoilerplates, but also requires the rule checker ribbon group to
    ''' be visible. When the dock is pinned on step 1 it is not moved and stays where the
    ''' boilerplates update placed it.
    ''' </summary>
    Public Sub UpdateRuleCheckerGUI(show As Boolean)
        Try

            If ActivationFeatures.FeatureRuleChecking And show And ribbonGroupRuleChecker.Visible Then

                If C1DockingTab1.AutoHiding Then
                    If Not pnlMain.Controls.Contains(C1CommandDock1) Then
                        C1CommandDock1.Dock = DockStyle.Right
                        pnlMain.Controls.Add(C1CommandDock1)
                    End If
                    If C1DockingTab1.SelectedTab IsNot Nothing Then
                        C1DockingTab1.SelectedTab = Nothing
                    End If
                Else
                    If ribbonTabStep1.Selected Then
                        'This case can cover: step1 offened --> step 2 and switch back to step 1
                    ElseIf ribbonTabStep2.Selected Then
                        FillinContent.splitContainerFillin.Panel2.Controls.Clear()
                        FillinContent.splitContainerFillin.Panel2.Controls.Add(C1CommandDock1)
                        C1CommandDock1.Width = FillinContent.splitContainerFillin.Panel2.Width
                    End If


                End If

                ' The tab is made visible before the dock and docking tab are shown, and
                ' assessmentStepsTabChangedv2 then reacts to the current content.
                C1DockingTabPageRuleChecker.TabVisible = True
                C1DockingTabPageRuleChecker.Visible = True
                C1CommandDock1.Visible = True
                C1DockingTab1.Visible = True
                assessmentStepsTabChangedv2(CurrentContent)
            Else
                ' The whole dock is hidden only on step 1; on other steps only the rule checker
                ' page goes away, so the boilerplates tab stays reachable.
                If ribbonTabStep1.Selected Then
                    C1CommandDock1.Visible = False
                    C1DockingTab1.Visible = False
                End If
                C1DockingTabPageRuleChecker.Visible = False
                C1DockingTabPageRuleChecker.TabVisible = False
            End If
        Catch ex As Exception
            ' Failures are logged without the exception's details and are not rethrown.
            Logger.log(Me).Error("Failed to update RuleCheckerGUI")
        End Try

    End Sub

    Private Sub SetIconInRibbon()
        ' If the icon file is missing, the form keeps its current icon and no error is raised.
        If File.Exists(ImageNameConstants.getImagePath("Quest.ico")) Then
            Me.Icon = New Drawing.Icon(ImageNameConstants.getImagePath("Quest.ico"))
        End If
    End Sub

    ''' <summary>
    ''' Wraps a new MenuHeader control, 131 pixels high with 10 pixels of bottom padding and docked
    ''' at the top, in a ribbon control host named "headerHost"; a new host and header are created
    ''' on every call.
    ''' </summary>
    Private Function getHeaderHost() As C1.Win.C1Ribbon.RibbonControlHost
        Dim myMenuHeader As New MenuHeader
        With myMenuHeader
            .Dock = DockStyle.Top
            .Height = 131
            .Padding = New System.Windows.Forms.Padding(0, 0, 0, 10)
        End With
        Dim myHost As New C1.Win.C1Ribbon.RibbonControlHost(myMenuHeader)
        myHost.Name = "headerHost"
        Return myHost
    End Function

    Private Sub ribbonMenuLanguageSettings_DropDown(sender As Object, e As EventArgs)

    End Sub

    Private Sub ribbonMenuOptions_DropDown(sender As Object, e As EventArgs) Handles ribbonMenuOptions.DropDown
        _MenuOptionsContent.initSettings()
    End Sub

    Private Sub TimerBackUp_Tick(sender As Object, e As EventArgs) Handles TimerBackUp.Tick
        FileHandling.createAssessmentBackUp()
    End Sub


    ''' <summary>
    ''' The timer hides the pane once and then stops itself, so each Start produces exactly one
    ''' hide. The log records only the seconds and milliseconds of the current time.
    ''' </summary>
    Private Sub TimerHidePicInfoNotesPane_Tick(sender As Object, e As EventArgs) Handles TimerHidePicInfoNotesPane.Tick
        FillInGui.switchPicInfoNotesPane(False)
        Logger.log(Me).Debug("Timer Hide was called at: " & DateTime.Now.Second & ":" & DateTime.Now.Millisecond)
        TimerHidePicInfoNotesPane.Stop()
    End Sub

    Private Sub TimerHidePicPrepare_Tick(sender As Object, e As EventArgs) Handles TimerHidePicPrepare.Tick
        ' Same one-shot pattern for the picture description on the prepare step.
        PrepareGui.switchPicDescription(False)
        Logger.log(Me).Debug("Timer hide for prepare called at: " & DateTime.Now.Second & ":" & DateTime.Now.Millisecond)
        TimerHidePicPrepare.Stop()
    End Sub

    ''' <summary>
    ''' The note box uses the resource text as a placeholder. Focus clears it only when the text
    ''' equals the placeholder exactly, so real notes are kept.
    ''' </summary>
    Private Sub txtAssessmentNote_GotFocus(sender As Object, e As EventArgs)
        Dim curTextBox = DirectCast(sender, TextBox)
        If curTextBox.Text.Equals(My.Resources.guiEnterNotesHere) Then
            curTextBox.Text = ""
        End If
    End Sub

    Private Sub txtAssessmentNote_LostFocus(sender As Object, e As EventArgs)
        Dim curTextBox = DirectCast(sender, TextBox)
        ' An empty box gets the placeholder back and nothing is saved. Any other text, including
        ' whitespace only, is saved on each loss of focus.
        If String.IsNullOrEmpty(curTextBox.Text) Then
            curTextBox.Text = My.Resources.guiEnterNotesHere
        Else
            SaveAssessmentNote(curTextBox.Text)
        End If
    End Sub

    Private Sub MainWindowV2_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' ResizeEnd is raised after the user finishes moving or resizing the form, so other size
        ' changes do not recompute the menu width.
        resizeAppMenu()
    End Sub

    Private Sub resizeAppMenu()
        ' The menu is kept 15 pixels narrower than the form; for example, a 1200-pixel-wide window
        ' gives a 1185-pixel drop-down.
        ribbonApplicationMenu.DropDownWidth = Me.Width - 15
    End Sub

    Private Sub ribbonMain_Click(sender As Object, e As EventArgs) Handles ribbonMain.Click
        Logger.log(Me).Debug("Ribbon Main was clicked")
        ' The test options group appears only when step 2 is the last accepted tab and the click
        ' is made with exactly Ctrl+Shift held; adding Alt breaks the equality check.
        If ribbonTabStep2.Equals(_tmpTab) Then
            If Control.ModifierKeys.Equals(Keys.Control Or Keys.Shift) Then
                Me.ribbonGroupFillinTestOptions.Visible = True
            End If
        End If
    End Sub

    Private Sub ribbonMain_MouseLeave(sender As Object, e As EventArgs) Handles ribbonMain.MouseLeave
        ' The group disappears as soon as the pointer leaves the ribbon, so it is visible only
        ' while the pointer stays over the ribbon.
        ribbonGroupFillinTestOptions.Visible = False
    End Sub

    Private Sub ribbonMain_SelectedTabChanged(sender As Object, e As EventArgs) Handles ribbonMain.SelectedTabChanged
        ' While ContentShown is False, the first selected tab is remembered and any later
        ' different selection is forced back to it.
        If Not ContentShown Then
            ' if open or save as is initiated, blocking tabs represents the desired behavior
            ' this behavior (by purpose) is shared by every tab except 'appmenu' (which also represents a tab)
            If IsNothing(_tmpTab) Then
                _tmpTab = ribbonMain.SelectedTab
            ElseIf Not _tmpTab.Equals(ribbonMain.SelectedTab) Then
                ribbonMain.SelectedTab = _tmpTab
            End If
            Return
        End If

        ' Any step other than step 1 needs at least one process to assess; otherwise a message is
        ' shown and the ribbon returns to the last accepted tab.
        If ribbonMain.SelectedTab.Name <> ribbonTabStep1.Name AndAlso
            (IsNothing(AssessmentTool) OrElse AssessmentTool.AllProcessesToAssess.Count = 0) Then
            MessageBoxes.showInfoMessageBox(My.Resources.msgNoProcessToAssessSelected)
            ribbonMain.SelectedTab = _tmpTab
            Return
        End If


        ' Tabs are matched by name. Steps 1 and 2 also refresh the side panels: the rule checker
        ' and search tabs are shown only on step 2. Steps 3 and 4 leave the dock untouched, and
        ' any other tab empties the main panel.
        Select Case ribbonMain.SelectedTab.Name
            Case ribbonTabStep1.Name
                setContent(PrepareContent)
                UpdateRuleCheckerGUI(False)
                updateNewToolBoxBoilerplates(True)
                C1DockingTabPageSearch.TabVisible = False
            Case ribbonTabStep2.Name
                setContent(FillinContent)
                UpdateRuleCheckerGUI(True)
                updateNewToolBoxBoilerplates(True)
                C1DockingTabPageSearch.TabVisible = True
            Case ribbonTabStep3.Name
                setContent(AnalyzeContent)
            Case ribbonTabStep4.Name
                setContent(ReportsContent)
                ReportsContent.AdjustGenerateReportButtonPanel()
            Case Else
                setContent(Nothing)
        End Select
        ' _tmpTab is updated only after a switch is accepted, so the early returns above always
        ' revert to the last accepted tab.
        _tmpTab = ribbonMain.SelectedTab
    End Sub

    Public ReadOnly Property CurrentContent As Control
        Get
            Return _currentContent
        End Get
    End Property

    ''' <summary>
    ''' Returns early when the same control is already current, so pnlMain is not rebuilt and
    ''' assessmentStepsTabChangedv2 is not repeated. Clearing pnlMain removes every child, including
    ''' a dock hosted there in auto-hide mode. Passing Nothing leaves pnlMain empty but still
    ''' updates the help key.
    ''' </summary>
    Public Sub setContent(which As System.Windows.Forms.Control)
        If (Not IsNothing(_currentContent)) AndAlso _currentContent.Equals(which) Then
            Return
        End If
        pnlMain.Controls.Clear()
        _currentContent = which
        If Not IsNothing(which) Then
            pnlMain.Controls.Add(which)
            which.Dock = DockStyle.Fill
            ' The new content takes the focus: the removed step's control may hold it, and then a click
            ' into the new content gives no focus to the control it reaches.
            which.Focus()
            _currentContent = which
            assessmentStepsTabChangedv2(which)
        End If
        MainWindowGui.updateHelpProviderKeyv2(Me, which)
    End Sub


    Private Sub ruleCheckSingleProcess(sender As Object, e As EventArgs)
        ' The mode flag is set False before the check runs. Index 1 of the docking tab is selected
        ' and the rule checker page gets focus so the results are in view.
        RulesOperator.CheckAllProcessesToAssess = False
        C1DockingTab1.SelectedIndex = 1
        C1DockingTabPageRuleChecker.Focus()

        ' Ctrl held on step 2 runs the rule-file check on the questionnaire before the process is
        ' checked.
        If ribbonTabStep2.Equals(_tmpTab) Then
            If Control.ModifierKeys.Equals(Keys.Control) Then
                AssessmentTool.CheckIfQuestionnaireContainsValidRuleFile()
            End If
        End If

        Dim currentProcess As Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.Process = AssessmentTool.RuleCheckTestFunction(AssessmentTool.CurrentProcess.ProcessId())
        Dim highestCapabilityLevel As String = ""
        ' A combo box whose text is Nothing leaves the level as an empty string.
        If Not ribbonComboBoxPrepareHighestCapabilityLevel.Text Is Nothing Then highestCapabilityLevel = ribbonComboBoxPrepareHighestCapabilityLevel.Text()
        Dim processId As String = AssessmentTool.getProcessNameForProcessId(AssessmentTool.CurrentProcess.ProcessId, False)
        ' Only the text before the first space of the process name is passed on; for example,
        ' "ABC.1 Design" would pass "ABC.1", and a name with no space is passed whole.
        RulesOperator.CheckCurrentProcess(processId.Split(New Char() {" "c})(0), currentProcess, highestCapabilityLevel)
        ' RulesCheckRefreshed is True only while the grid's highlight and selection are cleared,
        ' and it is reset before the summary is shown.
        RulesOperator.RulesCheckRefreshed = True
        flexgridAllRules.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        flexgridAllRules.RowSel = -1
        If flexgridAllRules.Rows.Count > 0 Then
            flexgridAllRules.Rows(0).Selected = False
        End If
        RulesOperator.RulesCheckRefreshed = False
        RulesOperator.ShowRuleCheckSummary()
        RulesOperator.LastRuleCheckWasSingleProcess = True
        ' A single-process result cannot be copied, and it counts as not reflecting unchanged user
        ' values.
        ribbonButtonCopyRuleCheckResultToClipboard.Enabled = False
        RulesOperator.RulesCheckedAndNoUserValueHasChanged = False
    End Sub

    ''' <summary>
    ''' Unlike the single-process check, both grids are emptied first. The all-processes flag stays
    ''' True only for the duration of this run and is reset at the end.
    ''' </summary>
    Private Sub ruleCheckAllProcesses(sender As Object, e As EventArgs)
        RulesOperator.CheckAllProcessesToAssess = True
        C1DockingTab1.SelectedIndex = 1
        C1DockingTabPageRuleChecker.Focus()

        If ribbonTabStep2.Equals(_tmpTab) Then
            If Control.ModifierKeys.Equals(Keys.Control) Then
                AssessmentTool.CheckIfQuestionnaireContainsValidRuleFile()
            End If
        End If

        Dim highestCapabilityLevel As String = ""
        If Not ribbonComboBoxPrepareHighestCapabilityLevel.Text Is Nothing Then highestCapabilityLevel = ribbonComboBoxPrepareHighestCapabilityLevel.Text()
        flexgridAllRules.Rows.RemoveRange(0, flexgridAllRules.Rows.Count)
        flexgridRuleDetails.Rows.RemoveRange(0, flexgridRuleDetails.Rows.Count)
        RulesOperator.CheckAllProcesses(AssessmentTool.AllProcessesToAssess, highestCapabilityLevel)
        ' This flag is set before RulesCheckRefreshed and the grid reset, and the copy button is
        ' enabled before the summary is shown.
        RulesOperator.RulesCheckedAndNoUserValueHasChanged = True
        RulesOperator.RulesCheckRefreshed = True
        ribbonButtonCopyRuleCheckResultToClipboard.Enabled = True
        flexgridAllRules.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        flexgridAllRules.RowSel = -1
        If flexgridAllRules.Rows.Count > 0 Then
            flexgridAllRules.Rows(0).Selected = False
        End If
        RulesOperator.RulesCheckRefreshed = False
        RulesOperator.ShowRuleCheckSummaryAllProcesses()
        RulesOperator.CheckAllProcessesToAssess = False
        RulesOperator.LastRuleCheckWasSingleProcess = False
    End Sub

    Private Sub setBackgroundImage()
        ' The image is centred at its own size rather than scaled to the picture box.
        Dim backgroundImage As System.Drawing.Image = Nothing
        backgroundImage = ImageNameConstants.getImage("background.jpg")
        picBoxBackground.Image = backgroundImage
        picBoxBackground.SizeMode = PictureBoxSizeMode.CenterImage
    End Sub

    Private Sub ribbonApplicationMenu_DropDown(sender As Object, e As EventArgs) Handles ribbonApplicationMenu.DropDown
        ' Every opening starts with loading from file off. Only exactly Ctrl switches it on and
        ' relabels the New button; the close handler restores the label.
        LoadSelectedProcessesFromFile = False
        If Control.ModifierKeys.Equals(Keys.Control) Then
            ribbonButtonNew.Text = My.Resources.ribbonButtonNewLoadSelProcess
            LoadSelectedProcessesFromFile = True
        End If


        ' Exactly Ctrl+Shift in the demo version reveals the activation button, which the close
        ' handler hides again.
        If Control.ModifierKeys.Equals(Keys.Control Or Keys.Shift) Then
            If ActivationFeatures.isDemoVersion Then
                Logger.log(Me).Info("Alter Demo version activated ...")
                ribbonButtonActivatePlease.Visible = True
            End If
        End If
    End Sub

    Private Sub ribbonApplicationMenu_DropDownClosed(sender As Object, e As EventArgs) Handles ribbonApplicationMenu.DropDownClosed
        ribbonButtonActivatePlease.Visible = False
        ribbonButtonNew.Text = My.Resources.mainWindowToolStripBtnNewText
        ' While a language-change notice is pending, closing reopens the menu and shows the
        ' notice. The flag is cleared only when the result is OK, so any other result repeats this
        ' on the next close.
        If _MenuOptionsContent.ShowToolLanguagesMsgBox Then
            ribbonApplicationMenu.DroppedDown = True
            If MessageBox.Show(My.Resources.msgChangesAfterRestart) = DialogResult.OK Then
                _MenuOptionsContent.ShowToolLanguagesMsgBox = False
            End If
        End If
    End Sub

    Private Sub ribbonButtonNew_Click(sender As Object, e As EventArgs) Handles ribbonButtonNew.Click
        FileHandling.LoadNewAssessment()
    End Sub

    Private Sub ribbonButtonNewForShortCut_Click(sender As Object, e As EventArgs) Handles ribbonButtonNewForShortCut.Click
        FileHandling.LoadNewAssessment()
    End Sub

    Private Sub ribbonButtonOpen_Click(sender As Object, e As EventArgs) Handles ribbonButtonOpen.Click
        FileHandling.OpenExistingAssessment()
    End Sub

    Private Sub ribbonButtonOpenDemoFile_Click(sender As Object, e As EventArgs) Handles ribbonButtonOpenDemoFile.Click
        FileHandling.openDemoFile()
    End Sub

    Private Sub ribbonButtonSave_Click(sender As Object, e As EventArgs) Handles ribbonButtonSave.Click
        FileHandling.SaveAssessment()
    End Sub

    Private Sub ribbonButtonSaveAs_Click(sender As Object, e As EventArgs) Handles ribbonButtonSaveAs.Click
        FileHandling.SaveAsAssessment()
    End Sub

    Private Sub ribbonButtonSaveAsSpecial_Click(sender As Object, e As EventArgs) Handles ribbonButtonSaveAsSpecial.Click
        ' Does nothing unless an assessment is loaded and the Save button is enabled, so this
        ' action follows the same enabled state as Save.
        If Not IsNothing(AssessmentTool) Then
            Dim processAreAdd = False
            If Not IsNothing(AssessmentTool.Assessment) AndAlso ribbonButtonSave.Enabled Then
                FileHandling.SaveAssessmentAdvanced()
            End If
        End If
    End Sub

    Private Sub ribbonButtonClose_Click(sender As Object, e As EventArgs) Handles ribbonButtonClose.Click
        FileHandling.CloseAssessment()
    End Sub

    Private Sub ribbonButtonExit_Click(sender As Object, e As EventArgs) Handles ribbonButtonExit.Click
        Application.Exit()
    End Sub

    Private Sub ribbonButtonHomepageInfo_Click(sender As Object, e As EventArgs) Handles ribbonButtonHomepageInfo.Click
        ' The target passed to Process.Start is read from the button's Tag, which must hold a
        ' string.
        Process.Start(CType(Me.ribbonButtonHomepageInfo.Tag, String))
    End Sub

    Private Sub ribbonButtonHelp_Click(sender As Object, e As EventArgs) Handles ribbonButtonHelp.Click
        ' Both help actions use the help file named by the window's help provider; the second
        ' opens a fixed topic ID in it.
        Help.ShowHelpIndex(Me, HlpProviderMainWindow.HelpNamespace)
    End Sub

    Private Sub ribbonButtonTORRELIOInfo_Click(sender As Object, e As EventArgs) Handles ribbonButtonTORRELIOInfo.Click
        Help.ShowHelp(Me, HlpProviderMainWindow.HelpNamespace, HelpNavigator.TopicId, "500")
    End Sub

    Private Sub ribbonButtonRegistration_Click(sender As Object, e As EventArgs) Handles ribbonButtonRegistration.Click
        doTheActivation(True)
    End Sub

    Private Sub ribbonButtonActivatePlease_Click(sender As Object, e As EventArgs) Handles ribbonButtonActivatePlease.Click
        doTheActivationsHack()
    End Sub

    Private Sub ribbonButtonManual_Click(sender As Object, e As EventArgs) Handles ribbonButtonManual.Click
        ' Same pattern as the homepage button: the shell opens whatever string the Tag holds.
        Process.Start(CType(Me.ribbonButtonManual.Tag, String))
    End Sub

    Private Sub ribbonButtonFillinTestFillSliedersRare_Click(sender As Object, e As EventArgs) Handles ribbonButtonFillinTestFillSliedersRare.Click
        Logger.log(Me).Debug("for selected processes")
        ' Each of the three test buttons calls fillAllSliders for the selected processes with a
        ' different number (100, 5, 1), showing the wait cursor for the duration of the call.
        SetMouseWaiting()
        FillInGui.fillAllSliders(EnumFillAllSliders.Selected, 100)
        SetMouseNormal()
    End Sub

    Private Sub ribbonButtonFillinTestFillSliedersMedium_Click(sender As Object, e As EventArgs) Handles ribbonButtonFillinTestFillSliedersMedium.Click
        Logger.log(Me).Debug("for selected processes")
        SetMouseWaiting()
        FillInGui.fillAllSliders(EnumFillAllSliders.Selected, 5)
        SetMouseNormal()
    End Sub

    Private Sub ribbonButtonFillinTestFillSliedersProper_Click(sender As Object, e As EventArgs) Handles ribbonButtonFillinTestFillSliedersProper.Click
        Logger.log(Me).Debug("for selected processes")
        SetMouseWaiting()
        FillInGui.fillAllSliders(EnumFillAllSliders.Selected, 1)
        SetMouseNormal()
    End Sub

    Private Sub ribbonButtonFillinTestCreateDemoFile_Click(sender As Object, e As EventArgs) Handles ribbonButtonFillinTestCreateDemoFile.Click
        FileHandling.createDemoFile()
    End Sub

    Private Sub btnCancelReport_Click(sender As Object, e As EventArgs) Handles btnCancelReport.Click
        AssessmentTool.ReportGenerator.cancelReport()
    End Sub

    Private Sub ribbonToggleButtonPrepareDirectRating_Click(sender As Object, e As EventArgs) Handles ribbonToggleButtonPrepareDirectRating.Click
        ' A click can never leave the toggle unpressed: an unpressed state is turned straight back
        ' to pressed.
        If Not ribbonToggleButtonPrepareDirectRating.Pressed Then ribbonToggleButtonPrepareDirectRating.Pressed = True
    End Sub

    Private Sub ribbonToggleButtonPrepareDirectRating_PressedButtonChanged(sender As Object, e As EventArgs) Handles ribbonToggleButtonPrepareDirectRating.PressedButtonChanged
        ' Only the change to pressed saves the direct rating calculation and records it under the
        ' rating calculation key; a change to unpressed saves nothing.
        If ribbonToggleButtonPrepareDirectRating.Pressed Then
            SaveRatingCalculation(RegistryName.ValueDirectRating)
            ChangedUserSetting(RegistryName.KeyRatingCalculation, RegistryName.ValueDirectRating)
        End If
    End Sub

End Class
