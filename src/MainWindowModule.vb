' Holds the main window's shared state and connects its areas: it creates the operator object
' (AssTool) and the GUI helper objects, exposes them through read-only properties, and sends user
' actions such as tab switches, intensity changes, rating checkboxes, activation and process or
' chart navigation to them. LoadQuestToolOperator must run first, because almost every member
' reads AssTool or a helper property, and these are Nothing until loadQuestToolOperatorHelper
' assigns them. Activation writes its results into ActivationFeatures and RegistrationInformation.
' updateGuiAfterActivationCheck then shows, hides or enables ribbon items from those flags and
' rebuilds the questionnaire menu. Setting changes go into AssTool.UserSettings in memory and are
' persisted through ChangedUserSetting. Questionnaire paths and the file-extension association are
' written straight to the Windows registry.
Imports Torrelio.QuestTool.UserControls
Imports C1.Win.C1Chart
Imports Torrelio.QuestTool.TorrelioTextbox
Imports C1.Win.C1Command
Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.QuestPopups
Imports Torrelio.QuestTool.Contents
Imports Torrelio.QuestTool.SupportingControls
Imports Torrelio.QuestTool.Assessment
Imports C1.Win.C1SpellChecker
Imports C1.Win.C1FlexGrid
Imports Torrelio.QuestTool.Assessment.ReportValidation
Imports Torrelio.QuestTool.MainWindowDependent
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.Activation
Imports Torrelio.QuestTool.Logging

Public Module MainWindowModule

#Region "Global Variables"
    Public t As hmsspelltools
    ''' <summary>
    ''' Starts True and is set to False only during startup, when the hmsinit call returns False. It
    ''' controls whether the fill-in spell-check button and status labels are shown, and whether
    ''' checkSpelling runs or shows a message instead.
    ''' </summary>
    Dim MWMWordIsInstalled As Boolean = True

    ''' <summary>
    ''' Created when the module loads. initializeC1Speller then sets its dialog language, user
    ''' dictionary and main dictionary file.
    ''' </summary>
    Public c1spellv4 As New C1.Win.C1SpellChecker.C1SpellChecker
    Public useTheGCCollectorCall As Boolean = True
    Public torrelioSpellEditTop As Integer = 0
    Public torrelioSpellEditLeft As Integer = 0
    ''' <summary>
    ''' Read when switching to the fill-in content. If it is True and the capability level is
    ''' unchanged, the current process is reloaded once and the flag is cleared again.
    ''' </summary>
    Public fillInHasToBeReloaded As Boolean = False

    ''' <summary>
    ''' Both toolboxes are recreated by initializeRightMenu. Only the second one gets the save
    ''' handlers and is filled by loadBoilerPlates and loadDocumentList. The first one only has to
    ''' be non-Nothing for assessmentStepsTabChangedv2 to update the fill-in toolbox.
    ''' </summary>
    Public ToolBoxDocListBoilerPlates As ToolBoxDocListBoilerPlates = Nothing
    Public ToolBoxDocListBoilerPlatesForC1DockingTab As ToolBoxDocListBoilerPlates = Nothing

    Public pTabAssessmentStepsFixed As Boolean = False


#End Region

#Region "Properties used by this module"
    ''' <summary>
    ''' Assigned in loadQuestToolOperatorHelper and Nothing before that. This is why
    ''' assessmentStepsTabChangedv2 and showSaveFileMessageBox test it before use.
    ''' </summary>
    Dim AssTool As IQuestToolOperator
    Public ReadOnly Property AssessmentTool As IQuestToolOperator
        Get
            Return AssTool
        End Get
    End Property

    Public ReadOnly Property WordIsInstalled() As Boolean
        Get
            Return MWMWordIsInstalled
        End Get
    End Property

#Region "FileHandling"
    ''' <summary>
    ''' Each helper field in the regions below is assigned only in loadQuestToolOperatorHelper, and
    ''' all but ToolStripGui receive the same AssTool instance. The properties return the field as
    ''' it is, so they return Nothing before startup has run.
    ''' </summary>
    Dim MWMFileHandling As FileHandling
    Public ReadOnly Property FileHandling() As FileHandling
        Get
            Return MWMFileHandling
        End Get
    End Property
#End Region

#Region "ToolStripGui"
    Dim MWMToolStripGui As ToolStripGui
    Public ReadOnly Property ToolStripGui() As ToolStripGui
        Get
            Return MWMToolStripGui
        End Get
    End Property
#End Region

#Region "FlexGridGui"
    Dim MWMFlexGridGui As FlexGridGui
    Public ReadOnly Property FlexGridGui() As FlexGridGui
        Get
            Return MWMFlexGridGui
        End Get
    End Property
#End Region

#Region "MainWindowGui"
    Dim MWMMainWindowGui As MainWindowGui
    Public ReadOnly Property MainWindowGui() As MainWindowGui
        Get
            Return MWMMainWindowGui
        End Get
    End Property
#End Region

#Region "NotesDescFontSizes"
    Dim MWMNotesDescFontSizes As NotesDescFontSizes
    Public ReadOnly Property NotesDescFontSizes() As NotesDescFontSizes
        Get
            Return MWMNotesDescFontSizes
        End Get
    End Property
#End Region

#Region "PrepareGui"
    Dim MWMPrepareGui As PrepareGui
    Public ReadOnly Property PrepareGui() As PrepareGui
        Get
            Return MWMPrepareGui
        End Get
    End Property
#End Region

#Region "FillInGui"
    Dim MWMFillInGui As FillInGui
    Public ReadOnly Property FillInGui() As FillInGui
        Get
            Return MWMFillInGui
        End Get
    End Property
#End Region

#Region "AnalyzeGui"
    Dim MWMAnalyzeGui As AnalyzeGui
    Public ReadOnly Property AnalyzeGui() As AnalyzeGui
        Get
            Return MWMAnalyzeGui
        End Get
    End Property
#End Region

#Region "ReportGui"
    Dim MWMReportGui As ReportGui
    Public ReadOnly Property ReportGui() As ReportGui
        Get
            Return MWMReportGui
        End Get
    End Property
#End Region

#Region "SearchGui"
    Dim MWMSearchGui As SearchGui
    Public ReadOnly Property SearchGui() As SearchGui
        Get
            Return MWMSearchGui
        End Get
    End Property
#End Region

#Region "PicBoxDrawing"
    Dim MWMPicBoxDrawing As PicBoxDrawing
    Public ReadOnly Property PicBoxDrawing() As PicBoxDrawing
        Get
            Return MWMPicBoxDrawing
        End Get
    End Property
#End Region

#Region "ToolTipHandling"
    Dim MWMToolTipHandling As ToolTipHandling
    Public ReadOnly Property ToolTipHandling() As ToolTipHandling
        Get
            Return MWMToolTipHandling
        End Get
    End Property
#End Region

#End Region

#Region "WHY?"
    ''' <summary>
    ''' Builds the ordered list of chart navigation entries in this order: a PAC group node, one FQD
    ''' entry per hierarchy level, PAC.ALL, then a PAC.HIE entry for each hierarchy of each level.
    ''' The same block follows for CLC. An ML section is added only when equivalent staging
    ''' definitions exist, and last comes one PRC entry per sorted process whose id does not end in
    ''' ".GQ". Hierarchy and process entries are included only when reallyAll is True or the item
    ''' has been assessed. "Node" entries carry empty ids and act as group headers.
    ''' </summary>
    Public Function getAllChartIds(ByVal reallyAll As Boolean) As ArrayList
        Dim chartIds As New ArrayList()

        ' The charting format is probed at most once per call, on the first hierarchy that matches
        ' a level. The result is reused for every later PAC and CLC hierarchy entry.
        Dim chartingVersionChecked As Boolean = False
        Dim isNewChartingVersion As Boolean = False

        chartIds.Add(New ChartNavListEntry(My.Resources.charttreePAC, "Node", ""))
        For j = 0 To AssTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel.Count - 1
            Dim standardTextHierarchyLevel As HierarchyLevel = AssTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel(j)
            Dim standardTextHierarchyLevelName As String = AssTool.GetHierarchyLevelText(standardTextHierarchyLevel, "Name")
            ' The id joins the section key and the level id, so level id "L1" yields "PAC.FQD.L1".
            ' The display text is the resource prefix followed by the level's name.
            chartIds.Add(New ChartNavListEntry(My.Resources.charttree_PACFQDentryprefix & standardTextHierarchyLevelName, "PAC.FQD", "PAC.FQD." & standardTextHierarchyLevel.HierarchyLevelId))
        Next
        chartIds.Add(New ChartNavListEntry(My.Resources.charttree_PACALLprefix, "PAC.ALL", "PAC.ALL"))

        For j = 0 To AssTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel.Count - 1
            Dim standardTextHierarchyLevel As HierarchyLevel = AssTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel(j)
            Dim standardTextHierarchyLevelName As String = AssTool.GetHierarchyLevelText(standardTextHierarchyLevel, "Name")
            For i = 0 To AssTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy.Count - 1
                Dim standardTextHierarchy As Hierarchy = AssTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy(i)
                ' Hierarchies sit in one flat list and are grouped here by their HierarchyLevel
                ' value. Output therefore follows level-list order first and hierarchy-list order
                ' within each level.
                If standardTextHierarchy.HierarchyLevel.Equals(standardTextHierarchyLevel.HierarchyLevelId) Then
                    Dim standardTextHierarchyName As String = AssTool.GetHierarchyText(standardTextHierarchy, "Name")
                    Dim standardTextHierarchyAcronym As String = AssTool.GetHierarchyText(standardTextHierarchy, "Acronym")
                    Dim containsAssessedHierElements As Boolean = False
                    ' A hierarchy counts as assessed if any contained element has a true
                    ' "assessed" user value; the loop keeps scanning after the first hit without
                    ' changing the result. A hierarchy without ContainedElements counts as not
                    ' assessed.
                    If Not IsNothing(standardTextHierarchy.ContainedElements) Then
                        For Each standardTextHierarchyElement As HierarchyElement In standardTextHierarchy.ContainedElements.HierarchyElements
                            If CBool(AssTool.GetProcessUserValue("assessed", standardTextHierarchyElement.ElementId)) Then
                                containsAssessedHierElements = True
                            End If
                        Next
                    End If

                    If Not chartingVersionChecked Then
                        Logger.log(GetType(MainWindowModule)).Debug("Checking charting version")
                        Dim userFieldId As String = "PAC.HIE"
                        Dim dataObjectId As String = "PAC." + standardTextHierarchyLevel.HierarchyLevelId + "." + standardTextHierarchyAcronym
                        Dim annotationuserValue As String
                        ' Asks for the "Annotation" chart user value under the acronym-based id.
                        ' If that call throws, the assessment is taken to use the newer format,
                        ' whose hierarchy ids are built from HierarchieId instead of the acronym.
                        Try
                            annotationuserValue = AssTool.GetChartUservalue("Annotation", dataObjectId)
                            isNewChartingVersion = False
                        Catch ex As Exception
                            isNewChartingVersion = True
                        End Try
                        chartingVersionChecked = True

                        Logger.log(GetType(MainWindowModule)).Debug("Charting version new is: " + isNewChartingVersion.ToString())
                    End If

                    Dim entryToAdd As New ChartNavListEntry("", "", "")
                    If containsAssessedHierElements Or reallyAll Then
                        ' Example with level id "L2", acronym "ENG" and HierarchieId "H7": the
                        ' newer format gives "PAC.L2.H7" and the older one gives "PAC.L2.ENG". The
                        ' display text is the same for both.
                        If isNewChartingVersion Then
                            chartIds.Add(New ChartNavListEntry(My.Resources.charttree_PACHIERprefix & standardTextHierarchyLevelName & " " & standardTextHierarchyAcronym, "PAC.HIE", "PAC." & standardTextHierarchyLevel.HierarchyLevelId & "." & standardTextHierarchy.HierarchieId))
                        Else
                            chartIds.Add(New ChartNavListEntry(My.Resources.charttree_PACHIERprefix & standardTextHierarchyLevelName & " " & standardTextHierarchyAcronym, "PAC.HIE", "PAC." & standardTextHierarchyLevel.HierarchyLevelId & "." & standardTextHierarchyAcronym))
                        End If

                    End If
                End If
            Next
        Next
        ' The CLC section repeats the PAC structure with CLC prefixes and resource texts. It
        ' reuses the format result already found above.
        chartIds.Add(New ChartNavListEntry(My.Resources.charttreeCLC, "Node", ""))
        For j = 0 To AssTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel.Count - 1
            Dim standardTextHierarchyLevel As HierarchyLevel = AssTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel(j)
            Dim standardTextHierarchyLevelName As String = AssTool.GetHierarchyLevelText(standardTextHierarchyLevel, "Name")
            chartIds.Add(New ChartNavListEntry(My.Resources.charttree_CLCFQDentryprefix & standardTextHierarchyLevelName, "CLC.FQD", "CLC.FQD." & standardTextHierarchyLevel.HierarchyLevelId))
        Next
        chartIds.Add(New ChartNavListEntry(My.Resources.charttree_CLCALLprefix, "CLC.ALL", "CLC.ALL"))

        For j = 0 To AssTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel.Count - 1
            Dim standardTextHierarchyLevel As HierarchyLevel = AssTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel(j)
            Dim standardTextHierarchyLevelName As String = AssTool.GetHierarchyLevelText(standardTextHierarchyLevel, "Name")
            For i = 0 To AssTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy.Count - 1
                Dim standardTextHierarchy As Hierarchy = AssTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy(i)
                If standardTextHierarchy.HierarchyLevel.Equals(standardTextHierarchyLevel.HierarchyLevelId) Then
                    Dim standardTextHierarchyName As String = AssTool.GetHierarchyText(standardTextHierarchy, "Name")
                    Dim standardTextHierarchyAcronym As String = AssTool.GetHierarchyText(standardTextHierarchy, "Acronym")
                    Dim containsAssessedHierElements As Boolean = False
                    If Not IsNothing(standardTextHierarchy.ContainedElements) Then
                        For Each standardTextHierarchyElement As HierarchyElement In standardTextHierarchy.ContainedElements.HierarchyElements
                            If CBool(AssTool.GetProcessUserValue("assessed", standardTextHierarchyElement.ElementId)) Then
                                containsAssessedHierElements = True
                            End If
                        Next
                    End If

                    If Not chartingVersionChecked Then
                        Logger.log(GetType(MainWindowModule)).Debug("Checking Chart version")
                        Dim userFieldId As String = "PAC.HIE"
                        Dim dataObjectId As String = "PAC." + standardTextHierarchyLevel.HierarchyLevelId + "." + standardTextHierarchyAcronym
                        Dim annotationuserValue As String
                        Try
                            annotationuserValue = AssTool.GetChartUservalue("Annotation", dataObjectId)
                            isNewChartingVersion = False
                        Catch ex As Exception
                            isNewChartingVersion = True
                        End Try
                        chartingVersionChecked = True

                        Logger.log(GetType(MainWindowModule)).Debug("Charting version new is: " + isNewChartingVersion.ToString())
                    End If

                    If containsAssessedHierElements Or reallyAll Then
                        If isNewChartingVersion Then
                            chartIds.Add(New ChartNavListEntry(My.Resources.charttree_CLCHIERprefix & standardTextHierarchyLevelName & " " & standardTextHierarchyAcronym, "CLC.HIE", "CLC." & standardTextHierarchyLevel.HierarchyLevelId & "." & standardTextHierarchy.HierarchieId))
                        Else
                            chartIds.Add(New ChartNavListEntry(My.Resources.charttree_CLCHIERprefix & standardTextHierarchyLevelName & " " & standardTextHierarchyAcronym, "CLC.HIE", "CLC." & standardTextHierarchyLevel.HierarchyLevelId & "." & standardTextHierarchyAcronym))
                        End If

                    End If
                End If
            Next
        Next

        ' The ML section needs both a staging list and at least one definition in it. It then has
        ' one group node and a single ML.ALL entry.
        If Not IsNothing(AssTool.Assessment.StandardTextsPD.EquivalentStagingList) Then
            If AssTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions.Count > 0 Then
                Dim serviceML As Boolean = False
                chartIds.Add(New ChartNavListEntry(My.Resources.charttreeML, "Node", ""))
                chartIds.Add(New ChartNavListEntry(My.Resources.chartTreeMLName, "ML.ALL", "ML.ALL"))
            End If
        End If

        chartIds.Add(New ChartNavListEntry(My.Resources.charttreePROC, "Node", ""))
        ' SortedProcesses is indexed from 1 here, so j runs from 1 to Count. Ids ending in ".GQ"
        ' never appear in the chart list, even when reallyAll is True.
        For j = 1 To AssTool.SortedProcesses.Count
            Dim processID As String = AssTool.SortedProcesses(j)
            If Not processID.EndsWith(".GQ") Then


                If CBool(AssTool.GetProcessUserValue("assessed", processID)) Or reallyAll Then
                    Dim processName As String = AssTool.getProcessNameForProcessId(processID, False)
                    chartIds.Add(New ChartNavListEntry(My.Resources.charttree_PRCprefix & processName, "PRC", "PRC." & processID))
                End If
            End If
        Next

        Return chartIds

    End Function
#End Region

#Region "New Managed Functions"
    ''' <summary>
    ''' Applies the loaded assessment's settings to the GUI in a fixed order: tab visibility, note
    ''' text, step texts, prepare settings, navigation trees, intensity values, sliders, fill-in
    ''' settings and contained languages. The progress bar runs from 0 to 70 with a step of 10. The
    ''' seven IncreaseStatusBar(1) calls below therefore fill it exactly, after which it is hidden
    ''' and its text cleared.
    ''' </summary>
    Public Sub DefineAssessmentGuiSettings()
        Dim valueSetForScrollBar As Integer
        Dim assessmentNotes As String
        Dim fillinBackColor As Color

        UseStatusBar(0, 70, 10)
        SetStatusBarText(My.Resources.statusAdjustingAssessmentGUI)

        ' Hiding a tab removes only that tab. Showing a missing tab clears the ribbon and
        ' re-adds the tabs to display in step order, so the re-added tab lands at its step position
        ' instead of at the end.
        If Not CBool(AssTool.Assessment.GlobalAssessmentSettings.DisplayAnalyzeTab) Then
            ' The Analyze tab is handled first. The Prepare block below may clear and rebuild the
            ' tabs again, and when it does it re-adds step 3 only if DisplayAnalyzeTab is set.
            MainWindow.ribbonMain.Tabs.Remove(MainWindow.ribbonTabStep3)
        ElseIf Not MainWindow.ribbonMain.Tabs.Contains(MainWindow.ribbonTabStep3) Then
            MainWindow.ribbonMain.Tabs.Clear()
            MainWindow.ribbonMain.Tabs.Add(MainWindow.ribbonTabStep1)
            MainWindow.ribbonMain.Tabs.Add(MainWindow.ribbonTabStep2)
            MainWindow.ribbonMain.Tabs.Add(MainWindow.ribbonTabStep3)
            MainWindow.ribbonMain.Tabs.Add(MainWindow.ribbonTabStep4)
        End If

        If Not CBool(AssTool.Assessment.GlobalAssessmentSettings.DisplayPrepareTab) Then
            MainWindow.ribbonMain.Tabs.Remove(MainWindow.ribbonTabStep1)
        ElseIf Not MainWindow.ribbonMain.Tabs.Contains(MainWindow.ribbonTabStep1) Then
            MainWindow.ribbonMain.Tabs.Clear()
            MainWindow.ribbonMain.Tabs.Add(MainWindow.ribbonTabStep1)
            MainWindow.ribbonMain.Tabs.Add(MainWindow.ribbonTabStep2)
            If CBool(AssTool.Assessment.GlobalAssessmentSettings.DisplayAnalyzeTab) Then
                MainWindow.ribbonMain.Tabs.Add(MainWindow.ribbonTabStep3)
            End If
            MainWindow.ribbonMain.Tabs.Add(MainWindow.ribbonTabStep4)
        End If

        assessmentNotes = AssTool.Assessment.UserData.AssessmentNote
        ' A missing or empty note is shown as the resource prompt text, so the note box is never
        ' left blank.
        If String.IsNullOrEmpty(assessmentNotes) Then
            assessmentNotes = My.Resources.guiEnterNotesHere
        End If

        ' The design setting is an HTML color string that ColorTranslator converts, and it is
        ' applied as the note box's text color.
        fillinBackColor = System.Drawing.ColorTranslator.FromHtml(AssTool.ToolSettings.DesignSettings.StandardUserFieldsTextColor)

        MainWindow.txtAssessmentNote.ForeColor = fillinBackColor
        ' Line breaks are normalized in three passes: CRLF becomes CR, a lone LF becomes CR, then
        ' every CR becomes CRLF. For example "a" LF "b" CRLF "c" ends as "a" CRLF "b" CRLF "c",
        ' with no doubled breaks. The IndexOf test only guards the first pass.
        If assessmentNotes.IndexOf(Environment.NewLine) > -1 Then
            assessmentNotes = assessmentNotes.Replace(Environment.NewLine, Chr(13))
        End If
        assessmentNotes = assessmentNotes.Replace(Chr(10), Chr(13))
        assessmentNotes = assessmentNotes.Replace(Chr(13), Environment.NewLine)
        MainWindow.txtAssessmentNote.Text = ""
        MainWindow.txtAssessmentNote.AppendText(assessmentNotes)

        IncreaseStatusBar(1)

        MainWindowGui.setAssessmentStepTextsOnTabs()
        IncreaseStatusBar(1)

        PrepareGui.setPrepareWindowSettings()
        IncreaseStatusBar(1)

        ' The trees are built before the operator is told that the process set changed. The
        ' fill-in and chart trees are reset only after that notification.
        FlexGridGui.buildNavigationTrees()
        AssTool.ProcessesInAssessmentChanged()
        FlexGridGui.resetFillInTrees()
        FlexGridGui.resetChartsTree()

        IncreaseStatusBar(1)
        FillInGui.setIntensityValues()
        ReportGui.setIntensityValuesForReport()
        MainWindowGui.setIntensityValuesForMenu()
        IncreaseStatusBar(1)

        ' setSliders returns the value that the slider-dependent layout needs, so these two calls
        ' must keep their order.
        valueSetForScrollBar = FillInGui.setSliders()
        FillInGui.setSliderDependendGui(valueSetForScrollBar)
        IncreaseStatusBar(1)

        FillInGui.setFillInWindowSettings()
        IncreaseStatusBar(1)
        ResetStatusBar()
        SetStatusBarText("")

        MainWindowGui.setContainedLanguages()

    End Sub

    ''' <summary>
    ''' Stores the maximum capability level in memory and persists it under KeyMaxCL. It is also
    ''' copied into the open assessment's user data, but only when an assessment is loaded.
    ''' assessmentStepsTabChangedv2 falls back to this value when a process has no "CLmax" user
    ''' value of its own.
    ''' </summary>
    Public Sub SaveMaxCL(ByVal value As String)
        AssTool.UserSettings.MaxAssessedCapabilityLevel = value
        ChangedUserSetting(RegistryName.KeyMaxCL, value)
        If Not IsNothing(AssTool.Assessment) Then
            Logger.log(GetType(MainWindowModule)).Debug("saving in userdata: " + value)
            AssTool.Assessment.UserData.MaxCapabilityLevel = value
        End If
    End Sub

    Public Sub setAssessmentOrderToOriginalValues()
        'Do the reset process order
        AssTool.ResetAssessmentOrder()

        ' The three trees that show the process order are reset after the operator's reset so they
        ' display the restored order.
        FlexGridGui.resetFillInTrees()
        FlexGridGui.resetChartsTree()
        FlexGridGui.resetUnsortedPrepareTree()
    End Sub

    ''' <summary>
    ''' Recomputes the current process's "answered" flag from the first GQ user-value set. Any entry
    ''' for this process whose field is not a bookkeeping field and whose text is neither "" nor "0"
    ''' makes it "1"; otherwise "0" is saved. Example: {assessed="1", Q1="0", Q2="yes"} gives "1",
    ''' while {assessed="1", Q1=""} gives "0". The fill-in navigation trees are then refreshed to
    ''' show the new state.
    ''' </summary>
    Public Sub updateGQCurrentProcessIsAnswered()
        Dim isAnswered As String = "0"


        Dim userfieldsToConsider() As String = {"answered", "assessed", "assessedOrder"}

        Dim gqAssessmentSpecUserValuesEntry As Assessment.UserInput.UserValueListEntry
        ' Only index 0 of GQuserValues is examined. Entries belonging to other processes are
        ' skipped by the id comparison below.
        Dim gqAssessmentSpecUserValues As Assessment.UserInput.GQuserValues = AssTool.Assessment.UserData.UserDataListGQ.GQuserValues(0)

        For i = 0 To gqAssessmentSpecUserValues.UserValueListEntry.Count - 1
            gqAssessmentSpecUserValuesEntry = gqAssessmentSpecUserValues.UserValueListEntry(i)
            Dim userValue As UserInput.UserValue = gqAssessmentSpecUserValuesEntry.Value
            If userValue.DataObjectId.Equals(AssTool.CurrentProcess.ProcessId) Then
                Dim userfieldToLookAt As String = userValue.UserFieldId
                Select Case userfieldToLookAt
                    ' The empty cases exclude the bookkeeping fields, including "answered" itself,
                    ' so a previously saved flag cannot keep the process marked as answered.
                    Case "answered"
                    Case "assessed"
                    Case "assessedOrder"
                    Case Else
                        If userValue.TextValue = "" Or userValue.TextValue = "0" Then
                            'nothing to do
                        Else
                            isAnswered = "1"
                        End If
                End Select
            End If
        Next

        AssTool.SaveProcessUserValue(AssTool.CurrentProcess.ProcessId, "answered", isAnswered)

        FlexGridGui.updateFillInNavigationTrees()

        Logger.log(GetType(MainWindowModule)).Debug("isAnswered: " + isAnswered)

    End Sub

    ''' <summary>
    ''' Returns True when the drawn pane no longer matches the root node's stored format size. The
    ''' width must equal FormatWidth exactly. The height is rebuilt as scrollbar Maximum minus 9
    ''' (undoing the +9 from setScrollBarValuesFor) plus the visible pane height. Example: a pane
    ''' 1200 high gives Maximum 1209, and with PicFillIn 300 high the value 1500 is compared with
    ''' FormatHeight. Unknown node names and any exception give False. updateSelectedBar runs in
    ''' every case.
    ''' </summary>
    Public Function SizeChanged(ByVal whichNode As String) As Boolean
        Dim ChangeOcurred As Boolean = False
        Try
            Select Case whichNode
                Case "fillin"
                    If MainWindow.FillinContent.PicInfoNotesPane.Width = AssTool.CurrentProcess.RootNode.FormatWidth Then
                        If MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum - 9 + MainWindow.FillinContent.PicFillIn.Height = AssTool.CurrentProcess.RootNode.FormatHeight Then
                        Else
                            ChangeOcurred = True
                        End If
                    Else
                        ChangeOcurred = True
                    End If
                Case "prepare"
                    If MainWindow.PrepareContent.picDescription.Width = AssTool.CurrentPreviewProcess.RootNode.FormatWidth Then
                        If MainWindow.PrepareContent.ScrollBarPrepareWindow.Maximum - 9 + MainWindow.PrepareContent.PicDescriptionPane.Height = AssTool.CurrentPreviewProcess.RootNode.FormatHeight Then
                        Else
                            ChangeOcurred = True
                        End If
                    Else
                        ChangeOcurred = True
                    End If
            End Select
        Catch ex As Exception
        End Try

        PrepareGui.updateSelectedBar()

        Return ChangeOcurred

    End Function

    Public Sub ResetProcessRating()
        Dim sliderObject As SliderControl
        Dim sliderId As String
        Dim entry As DictionaryEntry

        ' For each slider id key in SliderPositions, the stored practice ratings are cleared
        ' through the operator. The fill-in control with the same name as the key then gets an
        ' empty Percentage. A control with that exact name must exist in pnlFillin.
        For Each sliderPosition As DictionaryEntry In AssessmentConfiguration.SliderPositions
            entry = sliderPosition
            sliderId = entry.Key
            AssTool.ResetPracticeRatings(sliderId)
            sliderObject = CType(MainWindow.FillinContent.pnlFillin.Controls(sliderId), SliderControl)
            sliderObject.Percentage = ""
        Next

    End Sub

    ''' <summary>
    ''' Only the three listed answers are saved, each under a user field of the same name. Any other
    ''' answer is ignored.
    ''' </summary>
    Public Sub UserValueChanged(ByVal answer As String, ByVal value As String)
        Select Case answer
            Case "NotClear"
                AssTool.SaveCurrentProcessUserValue("NotClear", value)

            Case "NotRateable"
                AssTool.SaveCurrentProcessUserValue("NotRateable", value)

            Case "NotApplicable"
                AssTool.SaveCurrentProcessUserValue("NotApplicable", value)
        End Select

    End Sub

    ''' <summary>
    ''' Maps a field name to its fill-in checkbox. Names outside the three cases are ignored.
    ''' </summary>
    Public Sub UpdateCheckBoxes(ByVal checkBoxName As String, ByVal checked As Boolean)

        Select Case checkBoxName

            Case "NotClear"
                MainWindow.FillinContent.CheckBoxNotClear.Checked = checked

            Case "NotRateable"
                MainWindow.FillinContent.CheckBoxNotRateable.Checked = checked

            Case "NotApplicable"
                MainWindow.FillinContent.CheckBoxNotApplicable.Checked = checked

        End Select

    End Sub

    ''' <summary>
    ''' The caller's save flag holds only for this one Percentage assignment. It is set back to True
    ''' before checkForSuggestedInfo, so later changes to the slider save again.
    ''' </summary>
    Public Sub SetSliderValue(ByVal sliderId As String, ByVal value As String, ByVal userValueShouldBeSaved As Boolean)
        Dim selectedSlider As SliderControl = CType(MainWindow.FillinContent.pnlFillin.Controls(sliderId), SliderControl)
        selectedSlider.UserValueShouldBeSaved = userValueShouldBeSaved
        selectedSlider.Percentage = value
        selectedSlider.UserValueShouldBeSaved = True
        selectedSlider.checkForSuggestedInfo()
    End Sub

    ''' <summary>
    ''' These setters change only the in-memory user settings. Persisting them is a separate call to
    ''' ChangedUserSetting, as checkDescriptionIntensityChanged and checkNotesIntensityChanged do.
    ''' </summary>
    Public Sub SaveNoticeIntensity(ByVal value As String)
        AssTool.UserSettings.NotesIntensity = value
    End Sub

    Public Sub SaveDescriptionIntensity(ByVal value As String)
        AssTool.UserSettings.DescriptionIntensity = value
    End Sub

    Public Sub SaveRatingType(ByVal value As String)
        AssTool.UserSettings.RatingType = value
    End Sub

    Public Sub SaveRatingCalculation(ByVal value As String)
        AssTool.UserSettings.RatingCalculation = value
    End Sub

    ''' <summary>
    ''' The note is dropped when no assessment is open.
    ''' </summary>
    Public Sub SaveAssessmentNote(ByVal value As String)
        If AssTool.Assessment IsNot Nothing Then
            AssTool.Assessment.UserData.AssessmentNote = value
        End If
    End Sub

    ''' <summary>
    ''' The three overloads save all settings, one key, or one key under a sub path, all through the
    ''' operator.
    ''' </summary>
    Public Sub ChangedUserSetting()
        AssTool.SaveAllUserSettings()
    End Sub

    Public Sub ChangedUserSetting(ByVal keyName As String, ByVal value As String)
        AssTool.SaveUserSetting(keyName, value)
    End Sub

    Public Sub ChangedUserSetting(ByVal subPath As String, ByVal keyName As String, ByVal value As String)
        AssTool.SaveUserSetting(subPath, keyName, value)
    End Sub

    ''' <summary>
    ''' Applies the same sizing rules to the four scrolling pane and scrollbar pairs.
    ''' </summary>
    Public Sub SetScrollBarValues()
        setScrollBarValuesFor(MainWindow.PrepareContent.ScrollBarPrepareWindow, MainWindow.PrepareContent.picDescription)
        setScrollBarValuesFor(MainWindow.FillinContent.ScrollbarInfoNotesPane, MainWindow.FillinContent.PicInfoNotesPane)
        setScrollBarValuesFor(MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond, MainWindow.FillinContent.PicInfoNotesPaneSecond)
        setScrollBarValuesFor(MainWindow.FillinContent.ScrollBarPurposeField, MainWindow.FillinContent.PicProcessPurpose)
    End Sub


    ''' <summary>
    ''' Sets the scroll range from the picture's height and the height of its parent, which is the
    ''' visible area. SmallChange is fixed at 10 pixels.
    ''' </summary>
    Public Sub setScrollBarValuesFor(ByVal scrollBar As VScrollBar, ByVal picBox As PictureBox)
        Dim pictureBoxHeight, piftureBoxParentHeight As Integer

        pictureBoxHeight = 0
        pictureBoxHeight = picBox.Height
        piftureBoxParentHeight = picBox.Parent.Height

        scrollBar.Minimum = 0

        ' Maximum is the picture height plus 9, floored at 0. SizeChanged and
        ' assessmentStepsTabChangedv2 subtract this 9 again to recover the picture height.
        If pictureBoxHeight + 9 > 0 Then
            scrollBar.Maximum = pictureBoxHeight + 9
        Else
            scrollBar.Maximum = 0
        End If

        scrollBar.SmallChange = 10
        ' When the parent is taller than Maximum the whole picture fits, so the bar is hidden.
        ' Otherwise LargeChange is one visible page. Example: picture 1500 and parent 800 give
        ' Maximum 1509 and LargeChange 800. Since a scrollbar's reachable Value ends at Maximum
        ' minus LargeChange plus 1, the user can scroll to 710, which is 10 pixels past the 700
        ' needed to show the bottom.
        If piftureBoxParentHeight > scrollBar.Maximum Then
            scrollBar.LargeChange = scrollBar.Maximum
            scrollBar.Visible = False
        Else
            scrollBar.LargeChange = piftureBoxParentHeight
            scrollBar.Visible = True
        End If

    End Sub


    ''' <summary>
    ''' Adjusts menus, status labels and panes after the visible content changes. It does
    ''' nothing without an open assessment. newIndex is the content's step position, 0 to 3 for
    ''' Prepare, Fill-in, Analyze and Report, and it is compared with these fixed step
    ''' positions.
    ''' </summary>
    Public Sub assessmentStepsTabChangedv2(ByVal content As Control)

        Dim analyzeTabIndex As Integer
        Dim reportTabIndex As Integer
        Dim prepareTabIndex As Integer
        Dim fillinTabIndex As Integer
        Dim newIndex As String


        ' Nothing happens before the operator exists, and the method returns at once when no
        ' assessment is open.
        If Not IsNothing(AssTool) Then

            If IsNothing(AssTool.Assessment) Then
                Return
            End If
            'check which tab content is to be shown

            newIndex = "-1"


            ' The content is matched by control Name. Unknown content leaves "-1", which none of
            ' the step positions below equals.
            Select Case content.Name
                Case MainWindow.PrepareContent.Name
                    newIndex = "0"
                Case MainWindow.FillinContent.Name
                    newIndex = "1"
                Case MainWindow.AnalyzeContent.Name
                    newIndex = "2"
                Case MainWindow.ReportsContent.Name
                    newIndex = "3"
            End Select

            If Not IsNothing(AssTool) Then
                If Not IsNothing(AssTool.Assessment) Then
                    ' The tab is remembered only for assessments that have a file path, and "-1"
                    ' is stored as "0". The recent-files list is saved only when this assessment
                    ' is the first recent entry, the same slot 0 used for LastTabs.
                    If Not String.IsNullOrEmpty(AssTool.Assessment.AssessmentPath) Then
                        If CInt(newIndex) < 0 Then
                            newIndex = "0"
                        End If
                        AssTool.UserSettings.LastTabs(0) = newIndex

                        If AssTool.UserSettings.RecentFiles(0).Equals(AssTool.Assessment.AssessmentPath) Then
                            AssTool.SaveRecentFilesList()
                        End If

                    End If
                End If
            End If

            ' These fixed step positions must match the numbers assigned from content.Name above.
            fillinTabIndex = 1
            analyzeTabIndex = 2
            prepareTabIndex = 0
            reportTabIndex = 3


            ' When leaving the fill-in step, the second-screen toggle is released, the
            ' suggested-info form is closed and focus moves to the fill-in panel. Spell checking
            ' and the description and notes intensity menus are also disabled.
            If CInt(newIndex) <> fillinTabIndex Then

                If MainWindow.ribbonToggleButtonShowSecondScreen.Pressed Then
                    MainWindow.ribbonToggleButtonShowSecondScreen.Pressed = False
                End If


                ToolTipHandling.closeSuggestedForm(True)


                MainWindow.FillinContent.pnlFillin.Focus()
                MainWindow.ribbonButtonFillinSpellCheck.Enabled = False
                MainWindow.StatusLabelFillInSpellChecker.Visible = False
                MainWindow.StatusLabelFillInSpellCheckerCurrentLanguageKey.Visible = False

                MainWindow.DescDisplayToolStripMenuItem.Enabled = False
                For Each v As ToolStripMenuItem In MainWindow.DescDisplayToolStripMenuItem.DropDownItems
                    v.Enabled = False
                Next

                MainWindow.NotesDisplayToolStripMenuItem.Enabled = False
                For Each v As ToolStripMenuItem In MainWindow.NotesDisplayToolStripMenuItem.DropDownItems
                    v.Enabled = False
                Next

            End If

            ' When entering the fill-in step, the intensity menus are enabled. Spell checking is
            ' shown only if Word was found at startup.
            If CInt(newIndex) = fillinTabIndex Then
                If Not IsNothing(ToolBoxDocListBoilerPlates) Then
                    MainWindow.FillinContent.updateToolBox()
                End If

                MainWindow.DescDisplayToolStripMenuItem.Enabled = True


                For Each v As ToolStripMenuItem In MainWindow.DescDisplayToolStripMenuItem.DropDownItems
                    v.Enabled = True
                Next

                MainWindow.NotesDisplayToolStripMenuItem.Enabled = True
                For Each v As ToolStripMenuItem In MainWindow.NotesDisplayToolStripMenuItem.DropDownItems
                    v.Enabled = True
                Next

                If MWMWordIsInstalled Then
                    MainWindow.ribbonButtonFillinSpellCheck.Enabled = True
                    MainWindow.StatusLabelFillInSpellChecker.Visible = True
                    MainWindow.StatusLabelFillInSpellCheckerCurrentLanguageKey.Visible = True
                End If


                ' When there are no processes to assess, the fill-in pictures are hidden instead
                ' of loading anything.
                AssTool.ResetChart()
                If AssTool.AllProcessesToAssess.Count > 0 Then


                    If Not IsNothing(AssTool.CurrentProcess) Then
                        ' If the current process is no longer among the processes to assess, the
                        ' navigation grid of the selected tab decides what is shown.
                        If Not AssTool.AllProcessesToAssess.ContainsValue(AssTool.CurrentProcess.ProcessId) Then
                            FlexGridGui.fillInTabChanged(MainWindow.FillinContent.TabNavigation.SelectedIndex)
                        Else

                            'check if processid is contained in process order

                            Dim processidSizeChanged As Boolean = False

                            ' The effective maximum capability level is the process's own "CLmax"
                            ' value, or the global user setting when that value is empty. Example:
                            ' CLmax empty, global "3" and process loaded at "5" means a full
                            ' reload, as a GQ process or a normal one depending on the ".GQ"
                            ' suffix.
                            Dim usv As String = AssTool.GetProcessUserValue("CLmax", AssTool.CurrentProcess.ProcessId)
                            Dim maxCapabilityLevel As String
                            If String.IsNullOrEmpty(usv) Then
                                maxCapabilityLevel = AssTool.UserSettings.MaxAssessedCapabilityLevel
                            Else
                                maxCapabilityLevel = usv
                            End If

                            If Not AssTool.CurrentProcess.LoadedCapabilityLevel.Equals(maxCapabilityLevel) Then
                                If AssTool.CurrentProcess.ProcessId.EndsWith(".GQ") Then
                                    AssTool.LoadCurrentFillGQ(AssTool.CurrentProcess.ProcessId)
                                Else
                                    AssTool.LoadCurrentFillInProcess(AssTool.CurrentProcess.ProcessId)
                                End If

                            Else

                                ' Otherwise the drawn size is checked. The height compares Maximum
                                ' minus 9 with FormatHeight, and the width compares with
                                ' FormatMaxWidth. Either mismatch hides both notes panes and
                                ' refreshes the panel, and redefineFillIn then runs once, even if
                                ' both sizes differ.
                                If MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum - 9 = AssTool.CurrentProcess.RootNode.FormatHeight Then
                                Else
                                    MainWindow.FillinContent.PicInfoNotesPane.Visible = False
                                    MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = False
                                    MainWindow.FillinContent.pnlFillin.Refresh()
                                    processidSizeChanged = True
                                End If
                                If MainWindow.FillinContent.PicInfoNotesPane.Width = AssTool.CurrentProcess.RootNode.FormatMaxWidth Then
                                Else
                                    MainWindow.FillinContent.PicInfoNotesPane.Visible = False
                                    MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = False
                                    MainWindow.FillinContent.pnlFillin.Refresh()
                                    processidSizeChanged = True
                                End If

                                If processidSizeChanged Then

                                    FillInGui.redefineFillIn()

                                End If

                                ' A reload requested elsewhere through fillInHasToBeReloaded runs
                                ' here and is then cleared.
                                If fillInHasToBeReloaded Then
                                    AssTool.LoadCurrentFillInProcess(AssTool.CurrentProcess.ProcessId)
                                    fillInHasToBeReloaded = False
                                End If


                                FlexGridGui.fillInTabChanged(MainWindow.FillinContent.TabNavigation.SelectedIndex)
                            End If
                        End If
                    Else
                        FlexGridGui.fillInTabChanged(MainWindow.FillinContent.TabNavigation.SelectedIndex)
                    End If
                Else
                    MainWindow.FillinContent.PicInfoNotesPane.Visible = False
                    MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = False
                    MainWindow.FillinContent.PicProcessPurpose.Visible = False
                    MainWindow.FillinContent.PicProcessName.Visible = False
                End If
            ElseIf CInt(newIndex) = prepareTabIndex Then
                ' On the prepare step the toolbox is updated and the preview redrawn.
                MainWindow.PrepareContent.updateToolBox()

                PrepareGui.redefinePreview()
            End If

            ' Every step other than Analyze resets the chart and hides the analyze status labels.
            ' On the fill-in path this is a second ResetChart after the one above.
            If CInt(newIndex) <> analyzeTabIndex Then
                AssTool.ResetChart()
                MainWindow.StatusLabelAnalyzeFontSizeText.Visible = False
                MainWindow.StatusLabelAnalyzeFontSize.Visible = False
                MainWindow.StatusLabelAnalyzeCurrentChartId.Visible = False
                MainWindow.StatusLabelAnalyzeCurrentChartId.Text = ""
            Else

                MainWindow.StatusLabelAnalyzeFontSizeText.Visible = True
                MainWindow.StatusLabelAnalyzeFontSize.Visible = True
                MainWindow.StatusLabelAnalyzeCurrentChartId.Visible = True

                ' The font-size label and chart selection are refreshed only when a charting
                ' engine exists. The labels become visible either way.
                If Not IsNothing(AssTool.ChartingEngine) Then
                    MainWindow.StatusLabelAnalyzeFontSize.Text = AssTool.ChartingEngine.CurrentMainFontSize
                    FlexGridGui.flexGridChartsSelected(MainWindow.AnalyzeContent.FlexGridCharts)

                End If

            End If

            If CInt(newIndex) <> reportTabIndex Then

            End If


        End If

    End Sub


    ''' <summary>
    ''' Shared handler for labels, menu items and combo box items. Each source name has the form
    ''' "&lt;caller&gt;.&lt;index&gt;", so "NotesIntensityMenuItem.2" gives caller
    ''' "NotesIntensityMenuItem" and index 2. Any sender that is not a Label or a ToolStripMenuItem
    ''' is treated as a ComboBoxItem, whose name sits in Properties("labelName"). A name without a
    ''' dot has no index part.
    ''' </summary>
    Public Sub checkIntensityChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim source As String
        source = ""
        If GetType(Label).Equals(sender.GetType) Then
            Dim label As Label = CType(sender, Label)
            source = label.Name
        ElseIf GetType(ToolStripMenuItem).Equals(sender.GetType) Then
            Dim tsMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            source = tsMenuItem.Name
        Else
            Dim comboboxItem As ComboBoxItem = CType(sender, ComboBoxItem)
            source = comboboxItem.Properties("labelName")
        End If

        Dim selectedIntensityPart() As String = source.Split(".")

        Dim Calleradresse As String = CType(selectedIntensityPart.GetValue(0), String)
        Dim selectedIndex As Integer = CInt(selectedIntensityPart.GetValue(1))

        Select Case Calleradresse
            ' A description change is applied, then mirrored in both ribbon combo boxes when the
            ' index is within range. Notes mirror only the fill-in combo box. The report-only
            ' description changes the report combo box and saves no setting.
            Case "DescriptionIntensity", "DescriptionIntensityMenuItem"
                checkDescriptionIntensityChanged(selectedIndex)

                If Not IsNothing(MainWindow.ribbonComboBoxFillinDescription) Then
                    If MainWindow.ribbonComboBoxFillinDescription.Items.Count > selectedIndex Then
                        MainWindow.ribbonComboBoxFillinDescription.SelectedIndex = selectedIndex
                    End If

                End If

                If Not IsNothing(MainWindow.ribbonComboBoxReportsDescription) Then
                    If MainWindow.ribbonComboBoxReportsDescription.Items.Count > selectedIndex Then
                        MainWindow.ribbonComboBoxReportsDescription.SelectedIndex = selectedIndex
                    End If

                End If

            Case "NotesIntensity", "NotesIntensityMenuItem"

                checkNotesIntensityChanged(selectedIndex)
                If Not IsNothing(MainWindow.ribbonComboBoxFillinNotes) Then
                    If MainWindow.ribbonComboBoxFillinNotes.Items.Count > selectedIndex Then
                        MainWindow.ribbonComboBoxFillinNotes.SelectedIndex = selectedIndex
                    End If
                End If

            Case "DescriptionIntensityForReport"
                If Not IsNothing(MainWindow.ribbonComboBoxReportsDescription) Then
                    If MainWindow.ribbonComboBoxReportsDescription.Items.Count > selectedIndex Then
                        MainWindow.ribbonComboBoxReportsDescription.SelectedIndex = selectedIndex
                    End If

                End If

        End Select

    End Sub


    ''' <summary>
    ''' The search lists are cleared on every call. The rest runs only when the index differs from
    ''' the stored setting: it saves and persists the setting, closes the suggestion form, repaints
    ''' and refocuses the fill-in pane, syncs the report combo box and checks exactly the menu item
    ''' named "DescriptionIntensityMenuItem.&lt;n&gt;". Because the setting is stored first,
    ''' repeating the same index does nothing more.
    ''' </summary>
    Public Sub checkDescriptionIntensityChanged(ByVal clickedVal As Integer)

        SearchGui.clearAllLists()

        Dim val As Integer = CInt(AssTool.UserSettings.DescriptionIntensity)

        If clickedVal <> val Then
            SaveDescriptionIntensity(CStr(clickedVal))
            ChangedUserSetting(RegistryName.KeyDescriptionIntensity, CStr(clickedVal))
            ToolTipHandling.closeSuggestedForm(False)
            FillInGui.repaintFillInPane()
            FillInGui.ActivePicInfoNotesPane.Focus()
            Dim reportsDescriptionComboBox As C1.Win.C1Ribbon.RibbonComboBox = MainWindow.ribbonComboBoxReportsDescription
            If Not IsNothing(reportsDescriptionComboBox) Then
                If reportsDescriptionComboBox.Items.Count > clickedVal Then
                    reportsDescriptionComboBox.SelectedIndex = clickedVal
                End If

            End If

            For Each v As ToolStripMenuItem In MainWindow.DescDisplayToolStripMenuItem.DropDownItems
                If v.Name.Equals("DescriptionIntensityMenuItem." & clickedVal) Then
                    v.Checked = True
                Else
                    v.Checked = False
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Same flow as the description variant, for notes, with the menu items named
    ''' "NotesIntensityMenuItem.&lt;n&gt;". The fill-in notes combo box is synced by
    ''' checkIntensityChanged, not here.
    ''' </summary>
    Public Sub checkNotesIntensityChanged(ByVal clickedVal As Integer)

        SearchGui.clearAllLists()

        Dim val As Integer = CInt(AssTool.UserSettings.NotesIntensity)

        If clickedVal <> val Then
            SaveNoticeIntensity(CStr(clickedVal))
            ChangedUserSetting(RegistryName.KeyNoticeIntensity, CStr(clickedVal))
            ToolTipHandling.closeSuggestedForm(False)
            FillInGui.repaintFillInPane()
            FillInGui.ActivePicInfoNotesPane.Focus()

            For Each v As ToolStripMenuItem In MainWindow.NotesDisplayToolStripMenuItem.DropDownItems
                If v.Name.Equals("NotesIntensityMenuItem." & clickedVal) Then
                    v.Checked = True
                Else
                    v.Checked = False
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Passes the assembly name and a "Major.Minor.Build" version, such as "4.2.117", to the
    ''' activation component. It then reads rights and registration data and writes them to
    ''' RegistrationInformation, sets feature flags from the rights and builds the feature text.
    ''' Finally it disposes the form, marks activation as checked and updates the GUI for a
    ''' non-initial run.
    ''' </summary>
    Public Sub doTheActivation(ByVal showTheFormOnValid As Boolean)
        Dim toolName As String = My.Application.Info.AssemblyName
        Dim toolVersion As String

        toolVersion = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build

        ActivationForm.Text = MainWindow.Text
        ActivationForm.cActivation.Toolname = toolName
        ActivationForm.cActivation.Version = toolVersion

        'check if valid

        Dim rights() As String
        rights = {}
        Dim companyName As String = ""
        Dim userName As String = ""
        Dim scope As ActivationScope = ActivationScope.None
        Dim activationTime As String = ""

        ' When already activated, the values are read before any dialog. If the form is then shown
        ' and closed with OK, rights, scope and names are read again, but the activation time is
        ' kept from the first read.
        If ActivationForm.cActivation.checkActivation Then
            Logger.log(GetType(MainWindowModule)).Debug("already activated")
            rights = ActivationForm.cActivation.Rights
            companyName = ActivationForm.cActivation.CompanyNameToDisplay
            userName = ActivationForm.cActivation.UserNameToDisplay
            scope = ActivationForm.cActivation.ActivationScopeToDisplay
            activationTime = ActivationForm.cActivation.ActivationTimeToDisplay

            If showTheFormOnValid Then

                ActivationForm.cActivation.ShowIfValid = showTheFormOnValid
                Dim dialogResult As System.Windows.Forms.DialogResult
                dialogResult = ActivationForm.ShowDialog
                ' Cancel, Abort, No and Ignore keep whatever was read before. On the not-activated
                ' path below that means the empty defaults, so no rights are granted.
                Select Case dialogResult
                    Case System.Windows.Forms.DialogResult.Cancel
                    Case System.Windows.Forms.DialogResult.Abort
                    Case System.Windows.Forms.DialogResult.No
                    Case System.Windows.Forms.DialogResult.Ignore
                    Case System.Windows.Forms.DialogResult.OK
                        rights = ActivationForm.cActivation.Rights
                        scope = ActivationForm.cActivation.ActivationScopeToDisplay
                        companyName = ActivationForm.cActivation.CompanyNameToDisplay
                        userName = ActivationForm.cActivation.UserNameToDisplay
                End Select
            End If

        Else

            Dim dialogResult As System.Windows.Forms.DialogResult
            dialogResult = ActivationForm.ShowDialog
            Select Case dialogResult
                Case System.Windows.Forms.DialogResult.Cancel
                Case System.Windows.Forms.DialogResult.Abort
                Case System.Windows.Forms.DialogResult.No
                Case System.Windows.Forms.DialogResult.Ignore
                Case System.Windows.Forms.DialogResult.OK
                    rights = ActivationForm.cActivation.Rights
                    activationTime = ActivationForm.cActivation.ActivationTimeToDisplay
                    scope = ActivationForm.cActivation.ActivationScopeToDisplay
                    companyName = ActivationForm.cActivation.CompanyNameToDisplay
                    userName = ActivationForm.cActivation.UserNameToDisplay
            End Select
        End If


        'set rights
        RegistrationInformation.Instance().CompanyName = companyName
        RegistrationInformation.Instance().UserName = userName
        RegistrationInformation.Instance().ActivationScope = scope
        RegistrationInformation.Instance().ActivationTime = activationTime

        Dim featuresForDisplay As String = ""
        Dim featuresForInstallation As New List(Of String)
        ' initFeatures is called before any flag is set from this rights list.
        ActivationFeatures.initFeatures()
        ' Each right is lower-cased and trimmed, so " AllowSaveFiles " matches "allowsavefiles".
        ' Unknown rights are ignored. The "synedit2006:" and "syneval2006:" prefix checks run in
        ' addition to the Select.
        For Each Right As String In rights
            Right = Right.ToLower
            Right = Right.Trim
            Select Case Right
                Case "allowhtmlreporting"
                    ActivationFeatures.FeatureGenerateHTMLReport = True

                Case "allowwordreporting"
                    ActivationFeatures.FeatureGenerateWordReport = True

                Case "allowcustomwordreporting"
                    ActivationFeatures.FeatureReportCustomWordTemplates = True
                    ' "CustomTemplates" is listed once, even when both the Word and PowerPoint
                    ' custom-template rights are present.
                    If Not featuresForInstallation.Contains("CustomTemplates") Then
                        featuresForInstallation.Add("CustomTemplates")
                    End If

                Case "allowpowerpointreporting"
                    ActivationFeatures.FeatureGeneratePowerPointReport = True

                Case "allowcustompowerpointreporting"
                    ActivationFeatures.FeatureReportCustomPowerPointTemplates = True
                    If Not featuresForInstallation.Contains("CustomTemplates") Then
                        featuresForInstallation.Add("CustomTemplates")
                    End If

                Case "allowsavefiles"
                    ActivationFeatures.FeatureCanSaveFiles = True

                Case "allowboilerplatesdoclist"
                    ActivationFeatures.FeatureCanUseBoilerPlatesDocList = True

                Case "allowmerging"
                    ActivationFeatures.FeatureCanMergeFiles = True
                    featuresForInstallation.Add("Merge")
                Case "allowpassword"
                    ActivationFeatures.FeatureCanSaveFilesWithPassword = True
                Case "allowviewallprocesses"
                    ActivationFeatures.FeatureViewAllProcesses = True
                Case "allowrulechecker"
                    ActivationFeatures.FeatureRuleChecking = True
                    If Not featuresForInstallation.Contains("Rule-Checker") Then
                        featuresForInstallation.Add("Rule-Checker")
                    End If
                Case "alloweditingofprocessselection"
                    ActivationFeatures.FeatureCanEditProcessSelection = True
                Case "alloweditingofratings"
                    ActivationFeatures.FeatureCanEditRatings = True

            End Select

            If Right.StartsWith("synedit2006:") Then
                ActivationFeatures.FeatureHasSynEdit = True
                featuresForInstallation.Add("SynEdit")
            End If

            If Right.StartsWith("syneval2006:") Then
                ActivationFeatures.FeatureHasSynEval = True
                featuresForInstallation.Add("SynEval")
            End If

        Next

        ' Example: the list {"CustomTemplates", "Merge"} builds "Features: CustomTemplates, Merge,
        ' ", and the Substring removes the final ", ". An empty list leaves the text empty.
        If featuresForInstallation.Count > 0 Then

            featuresForDisplay = "Features: "
            For Each feature As String In featuresForInstallation
                featuresForDisplay = featuresForDisplay + feature + ", "
            Next
            featuresForDisplay = featuresForDisplay.Substring(0, featuresForDisplay.Length - 2)
        End If
        'Kill the activation form

        RegistrationInformation.Instance().FeatureString = featuresForDisplay

        ' ActivationForm is used as a default form instance, so a later reference to it creates a
        ' fresh form.
        ActivationForm.Dispose()

        ActivationFeatures.ActivationChecked = True

        updateGuiAfterActivationCheck(False)
    End Sub

    ''' <summary>
    ''' Shows a password dialog in hash-only mode. Cancel and Abort return quietly, and No reports
    ''' an invalid password and returns. After OK the pass phrase is cleared and the dialog disposed
    ''' before the flags below are set.
    ''' </summary>
    Public Sub doTheActivationsHack()
        Dim passwordForm As New PasswordForm
        passwordForm.Owner = MainWindow
        passwordForm.PassPhrase = "<PASSPHRASE_HASH>"
        passwordForm.HashOnly = True
        Dim dialogResult As System.Windows.Forms.DialogResult
        dialogResult = passwordForm.ShowDialog
        Select Case dialogResult
            Case System.Windows.Forms.DialogResult.Cancel
                passwordForm.PassPhrase = ""
                passwordForm.Dispose()
                Return
            Case System.Windows.Forms.DialogResult.Abort
                passwordForm.PassPhrase = ""
                passwordForm.Dispose()
                Return
            Case System.Windows.Forms.DialogResult.No
                passwordForm.PassPhrase = ""
                passwordForm.Dispose()
                MessageBoxes.showErrorMessageBox(My.Resources.msgErrorPasswordNotValid)
                Return
            Case System.Windows.Forms.DialogResult.OK
                passwordForm.PassPhrase = ""
                passwordForm.Dispose()
        End Select

        'set rights
        ActivationFeatures.FeatureGenerateHTMLReport = True
        ActivationFeatures.FeatureGenerateWordReport = True
        ActivationFeatures.FeatureGeneratePowerPointReport = True
        ActivationFeatures.FeatureReportCustomWordTemplates = True
        ActivationFeatures.FeatureReportCustomPowerPointTemplates = True
        ActivationFeatures.FeatureCanSaveFiles = True
        ActivationFeatures.FeatureCanSaveFilesWithPassword = True
        ActivationFeatures.FeatureViewAllProcesses = True
        ActivationFeatures.FeatureCanMergeFiles = True
        ActivationFeatures.FeatureCanUseBoilerPlatesDocList = True
        ActivationFeatures.FeatureCanEditProcessSelection = True
        ActivationFeatures.FeatureCanEditRatings = True
        ActivationFeatures.FeatureRuleChecking = True
        ActivationFeatures.FeatureHasSynEdit = True
        ActivationFeatures.FeatureHasSynEval = True

        ActivationFeatures.ActivationChecked = True


        RegistrationInformation.Instance.CompanyName = "Just seems to be registered"
        RegistrationInformation.Instance.UserName = "Max Mustermann"
        RegistrationInformation.Instance.ActivationTime = "Never"
        RegistrationInformation.Instance.ActivationScope = ActivationScope.None
        RegistrationInformation.Instance.FeatureString = "Features: All and everything."
        updateGuiAfterActivationCheck(False)
    End Sub

    ''' <summary>
    ''' Click handler for popup labels. The label table is chosen by the label's parent picture box
    ''' (prepare preview, one of the two fill-in panes, or the second-screen boxes), and the entry
    ''' is looked up by label name. The popup text depends on the language. A parent outside these
    ''' cases leaves the table empty, so the lookup throws, and like any other failure this is
    ''' caught and only logged.
    ''' </summary>
    Public Sub showPopupText(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim label As Windows.Forms.Label = CType(sender, Windows.Forms.Label)

            Dim referringToPopUpId As String
            Dim popupWindow As PopupForm
            Dim processSpecTextname As String


            Dim processSpecTexts As New SortedList(Of String, ProcessSpecText)

            Select Case label.Parent.Name
                Case MainWindow.PrepareContent.picDescription.Name
                    processSpecTexts = AssTool.CurrentPreviewProcess.PopupLabels
                Case MainWindow.FillinContent.PicInfoNotesPane.Name, MainWindow.FillinContent.PicInfoNotesPaneSecond.Name
                    processSpecTexts = AssTool.CurrentProcess.PopupLabels
                Case SecondScreenWindow.picBoxScreenOne.Name, SecondScreenWindow.picBoxScreenTwo.Name
                    processSpecTexts = AssTool.CurrentSecondScreenProcess.PopupLabels
            End Select

            Dim processSpecText As ProcessSpecText = processSpecTexts.Item(label.Name)
            Dim popup As PopupLangDependentContent = AssTool.GetPopUpText(processSpecText.PopUpId)

            Select Case popup.PopupType

                Case "hyperlinks"
                    Dim linkUri As Uri = Nothing
                    ' Only absolute http or https addresses are opened through the shell. A
                    ' relative path or any other scheme, such as file or mailto, is only logged.
                    If Uri.TryCreate(popup.ContentText, UriKind.Absolute, linkUri) AndAlso
                       (linkUri.Scheme = Uri.UriSchemeHttp OrElse linkUri.Scheme = Uri.UriSchemeHttps) Then
                        System.Diagnostics.Process.Start(linkUri.AbsoluteUri)
                    Else
                        Logger.log(GetType(MainWindowModule)).Debug("Popup hyperlink is not a web address")
                    End If
                Case Else
                    ' Other popup types open a PopupForm in the fill-in pane's font family. The
                    ' font size is taken from the design settings and rounded to whole points by
                    ' CInt.
                    Dim font As System.Drawing.Font = New System.Drawing.Font(
                       New Drawing.FontFamily(AssTool.ToolSettings.DesignSettings.FillInPaneFontType),
                       CInt(AssTool.ToolSettings.DesignSettings.FillInPaneFontSize), FontStyle.Regular)
                    popupWindow = New PopupForm(popup.CaptionText, popup.ContentText, font)
                    popupWindow.Show()

            End Select


        Catch ex As Exception
            Logger.log(GetType(MainWindowModule)).Debug("Could not find Popup")
        End Try
    End Sub

    ''' <summary>
    ''' Paired hover handlers for any Control sender. Other sender types fail the cast.
    ''' </summary>
    Public Sub changeCursorToHand(ByVal sender As Object, ByVal e As EventArgs)
        Dim Control As Control = CType(sender, Control)
        Control.Cursor = Cursors.Hand
    End Sub

    Public Sub changeCursorToNormal(ByVal sender As Object, ByVal e As EventArgs)
        Dim Control As Control = CType(sender, Control)
        Control.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Maps the checkbox to its warning text and user field. Checking a box on a process that
    ''' already has ratings asks for confirmation. OK clears all slider ratings and, in split-screen
    ''' mode, copies the controls again, while Cancel unchecks the box. The final checked state is
    ''' then saved as "1", or as "" when unchecked. Example: checking NotRateable and cancelling
    ''' saves "" for NotRateable. The assessment is then marked as changed.
    ''' </summary>
    Public Sub notRatedClearApplicableChanged(ByRef chkBox As CheckBox)


        'analyzing the current assessment process whether there is a not-relevant account retrieved or not

        Dim msg As String = ""
        Dim checkboxValue As String = ""

        Select Case chkBox.Name
            Case MainWindow.FillinContent.CheckBoxNotApplicable.Name
                msg = My.Resources.msgNotApplicable
                checkboxValue = "NotApplicable"
            Case MainWindow.FillinContent.CheckBoxNotClear.Name
                msg = My.Resources.msgNotClearDeletingRating
                checkboxValue = "NotClear"
            Case MainWindow.FillinContent.CheckBoxNotRateable.Name
                msg = My.Resources.msgNotRateableDeletingRating
                checkboxValue = "NotRateable"
        End Select

        ' The continue question goes on its own line after the field-specific message.
        msg = msg & Environment.NewLine & My.Resources.msgContinue

        If chkBox.Checked Then
            'click true

            If AssTool.CheckIfProcessIsRated(AssTool.CurrentProcess.ProcessId) Then

                Dim mResult As System.Windows.Forms.DialogResult = MessageBoxes.showQuestionMessageBox(msg, My.Resources.msgQuestionContinue, System.Windows.Forms.MessageBoxButtons.OKCancel)

                Select Case mResult
                    Case Windows.Forms.DialogResult.OK
                        'delete slider values before changing the value
                        ResetProcessRating()
                        'store the changed rating in the rating objects
                        If CBool(AssTool.UserSettings.ShowSplitScreen) Then
                            FillInGui.copyControlsForSplitScreen(AssTool.CurrentProcess)
                        End If

                    Case Windows.Forms.DialogResult.Cancel
                        'Do nothing, but change the checkboxvalue to false
                        chkBox.Checked = False
                End Select
            End If

        End If

        If chkBox.Checked Then
            UserValueChanged(checkboxValue, CStr(1))
        Else
            UserValueChanged(checkboxValue, "")
        End If

        If Not IsNothing(AssessmentTool) Then
            AssessmentTool.CurrentAssessmentUserValueChanged = True
        End If

    End Sub

    ''' <summary>
    ''' A question is asked only when the operator exists, there are unsaved user changes and saving
    ''' is licensed. In every other case No is returned, so callers go on without saving.
    ''' </summary>
    Public Function showSaveFileMessageBox() As System.Windows.Forms.DialogResult
        Dim result As New Windows.Forms.DialogResult
        If Not IsNothing(AssTool) Then
            If AssTool.CurrentAssessmentUserValueChanged Then
                If Torrelio.Activation.ActivationFeatures.FeatureCanSaveFiles Then
                    result = MessageBoxes.showQuestionMessageBox(My.Resources.msgQuestionSaveAssessment, My.Resources.msgCaptionSaveAssessment)
                    Return result
                End If
            End If
        End If
        result = Windows.Forms.DialogResult.No
        Return result
    End Function

    Public Sub changeQuestListFromParam(ByVal configName As String)
        'Alle sollen auch nicht default sein und nur der eine default
        Try
            Dim configToBeDefault As QuestPathItem = Nothing

            ' The first entry whose name matches decides. If it is already the default, nothing
            ' changes and nothing is written. An unknown name also changes nothing.
            For Each item As QuestPathItem In AssessmentTool.UserSettings.QuestionnairePaths
                If item.Name = configName Then
                    If item.IsDefault Then
                    Else
                        configToBeDefault = item
                    End If
                    Exit For
                End If
            Next
            If Not IsNothing(configToBeDefault) Then


                ' The matched entry becomes the only default. The registry list is rewritten and
                ' the New menu rebuilt, and any exception on the way is only logged.
                For Each item As QuestPathItem In AssessmentTool.UserSettings.QuestionnairePaths
                    If item.Equals(configToBeDefault) Then
                        item.IsDefault = True
                    Else
                        item.IsDefault = False
                    End If
                Next
                saveQuestionnairePathList()
                updateDefaultQuestPath()
            End If
        Catch ex As Exception
            Logger.log(GetType(MainWindowModule)).Debug("could not set defaultQuestPath from param!")
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the questionnaire list under the current user's key: every existing subkey is
    ''' deleted, then one subkey per entry is written, numbered from "001". Example: three entries
    ''' give 001, 002 and 003, each holding a name, a path and IsDefault as "True" or "False". The
    ''' "000" format only pads, so a 1000th entry would be named "1000". When UserSettings is
    ''' Nothing, the old entries are still removed.
    ''' </summary>
    Public Sub saveQuestionnairePathList()
        Dim keyName As String = RegistryName.PathQuestionnaires
        Dim regkey As Microsoft.Win32.RegistryKey
        Dim subKeyNames As String
        Dim paramIdx As Integer

        regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName)
        If regkey Is Nothing Then
            regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName)
        End If
        Dim subKey As Microsoft.Win32.RegistryKey
        ' The opened key is used only to list names. Deleting and creating go through
        ' Registry.CurrentUser with full paths. DeleteSubKey throws if a subkey has children of
        ' its own.
        For Each subKeyNames In regkey.GetSubKeyNames()
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(keyName & "\" & subKeyNames)
        Next

        'set the databasepaths
        paramIdx = 1
        If AssessmentTool.UserSettings IsNot Nothing Then
            For Each questPathItem As QuestPathItem In AssessmentTool.UserSettings.QuestionnairePaths
                subKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName & "\" & paramIdx.ToString("000"))
                subKey.SetValue(RegistryName.KeyQuestPathName, questPathItem.Name)
                subKey.SetValue(RegistryName.KeyQuestPathPath, questPathItem.Path)
                subKey.SetValue(RegistryName.KeyQuestPathIsDefault, questPathItem.IsDefault.ToString)
                subKey.Close()
                paramIdx = paramIdx + 1
            Next
        End If

        regkey.Close()


    End Sub

    ''' <summary>
    ''' Recreates both toolboxes; the first is hidden and disposed before it is replaced. Its width
    ''' comes from the user setting, capped at the main panel width minus 100. Example: stored 900
    ''' with a panel of 800 gives 700, which is written back and persisted.
    ''' </summary>
    Private Sub initializeRightMenu()
        If Not IsNothing(ToolBoxDocListBoilerPlates) Then
            ToolBoxDocListBoilerPlates.Visible = False
            ToolBoxDocListBoilerPlates.Dispose()
            ToolBoxDocListBoilerPlates = Nothing
        End If
        ToolBoxDocListBoilerPlates = New ToolBoxDocListBoilerPlates
        ToolBoxDocListBoilerPlatesForC1DockingTab = New ToolBoxDocListBoilerPlates
        If Not IsNothing(AssessmentTool) Then
            If Not IsNothing(AssessmentTool.UserSettings) Then
                ToolBoxDocListBoilerPlates.Width = CInt(AssessmentTool.UserSettings.BoilerPlatesDocListWidth)
                Dim maxWidth As Integer = MainWindow.pnlMain.Width - 100
                If maxWidth < ToolBoxDocListBoilerPlates.Width Then
                    ToolBoxDocListBoilerPlates.Width = maxWidth
                    AssessmentTool.UserSettings.BoilerPlatesDocListWidth = maxWidth.ToString
                    ChangedUserSetting(RegistryName.KeyBoilerPlatesDocLinkWidth, maxWidth.ToString)
                End If
                ToolBoxDocListBoilerPlates.IsMenuFixed = CBool(AssessmentTool.UserSettings.BoilerPlatesDocListExpanded)
            End If
        End If

        ' The save handlers go onto the newly created second toolbox, so repeated calls do not add
        ' them twice to the same instance.
        AddHandler ToolBoxDocListBoilerPlatesForC1DockingTab.boilerPlatesChanged, AddressOf AssTool.saveBoilerPlates
        AddHandler ToolBoxDocListBoilerPlatesForC1DockingTab.documentListChanged, AddressOf AssTool.saveDocumentList

    End Sub

    ''' <summary>
    ''' Needs the operator, the docking-tab toolbox and loaded boiler plates. Otherwise the toolbox
    ''' is left as it is.
    ''' </summary>
    Public Sub loadBoilerPlates()
        If Not IsNothing(AssTool) _
        AndAlso Not IsNothing(ToolBoxDocListBoilerPlatesForC1DockingTab) Then
            If Not IsNothing(AssTool.BoilerPlates) _
            AndAlso Not IsNothing(ToolBoxDocListBoilerPlatesForC1DockingTab) Then
                ToolBoxDocListBoilerPlatesForC1DockingTab.BoilerPlateList = AssTool.BoilerPlates.BoilerPlatesList
                ToolBoxDocListBoilerPlatesForC1DockingTab.loadBoilerPlates()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Hands the assessment's document list to the docking-tab toolbox, sorted by process order in
    ''' descending order. List.Sort works in place, so the assessment's own list is reordered too.
    ''' Without an assessment or document list, an empty list is passed, which clears the toolbox.
    ''' </summary>
    Public Sub loadDocumentList(ByVal checkDocLinks As Boolean)
        If Not IsNothing(ToolBoxDocListBoilerPlatesForC1DockingTab) Then
            Dim List As New List(Of Assessment.DocumentList.DocumentListEntry)
            If Not IsNothing(AssTool) _
                AndAlso Not IsNothing(AssTool.Assessment) _
                AndAlso Not IsNothing(AssTool.Assessment.UserData) _
                AndAlso Not IsNothing(AssTool.Assessment.UserData.DocumentList) Then
                Dim aList As List(Of Assessment.DocumentList.DocumentListEntry) = AssTool.Assessment.UserData.DocumentList.DocumentListEntries
                If Not IsNothing(List) Then
                    aList.Sort(New Assessment.DocumentList.DocumentListEntryComparer(Assessment.DocumentList.DocumentListEntryComparer.PropToSort.ProcessOrder, Assessment.DocumentList.DocumentListEntryComparer.SortOrder.Descending))
                    List = aList
                End If
            End If
            ToolBoxDocListBoilerPlatesForC1DockingTab.DocumentList = List
            ToolBoxDocListBoilerPlatesForC1DockingTab.loadDocumentList(checkDocLinks)
        End If
    End Sub

    ''' <summary>
    ''' The fixed state is not used. The tab-change handling simply runs again for the current
    ''' content, refreshing menus, toolbox and panes.
    ''' </summary>
    Public Sub dropDownFixMenuClicked(ByVal fixed As Boolean)
        assessmentStepsTabChangedv2(MainWindow.CurrentContent)
    End Sub
#End Region

    ''' <summary>
    ''' Redraws the fill-in pane or the prepare preview when the selected ribbon step's pane has a
    ''' nonzero size and SizeChanged reports a mismatch. Zero-sized panes are skipped. SizeChanged
    ''' also updates the selected bar.
    ''' </summary>
    Public Sub updatePreviewFillinPane()
        If MainWindow.ContentShown Then
            Select Case MainWindow.ribbonMain.SelectedTab.Name
                Case MainWindow.ribbonTabStep2.Name
                    If MainWindow.FillinContent.PicFillIn.Width > 0 And MainWindow.FillinContent.PicFillIn.Height > 0 Then
                        If SizeChanged("fillin") Then
                            FillInGui.redefineFillIn()
                        End If
                    End If

                Case MainWindow.ribbonTabStep1.Name
                    If MainWindow.PrepareContent.PicDescriptionPane.Width > 0 And MainWindow.PrepareContent.PicDescriptionPane.Height > 0 Then
                        If SizeChanged("prepare") Then
                            PrepareGui.redefinePreview()
                        End If
                    End If
            End Select
        End If
    End Sub

    Public Sub showAdditionalInformationDialog(ByVal text As String)
        ToolTipHandling.showInfoForm(text)
    End Sub
    Public Function measureStringSize(ByVal textToMeasure As String, ByVal textFont As Font, ByVal bufferedBitmap As Image, ByVal bitmapGraphics As Graphics) As SizeF
        Dim textSize As SizeF
        textSize = New SizeF(0, 0)
        ' The rendering hints stay set on the caller's Graphics after the call. The measured size
        ' depends on them and on the font.
        bitmapGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
        bitmapGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        textSize = bitmapGraphics.MeasureString(textToMeasure, textFont)
        Return textSize
    End Function

    Public Sub printTime(ByVal textToWrite As String, ByVal timeStarted As DateTime)
        ' Logs the Seconds and Milliseconds components, not totals, so 65.25 seconds appears as
        ' "5:250". Now is read twice, so the two parts come from slightly different instants.
        Logger.log(GetType(MainWindowModule)).Debug(textToWrite & ": " & System.DateTime.Now.Subtract(timeStarted).Seconds & ":" & System.DateTime.Now.Subtract(timeStarted).Milliseconds)
    End Sub
#Region "Test Environment"

    Public Sub testAfterLoadNewQuestionnaires()
        Dim paramater As Boolean = False

        Dim rcReturnValue As Boolean = True

    End Sub

#End Region

#Region "Loading and quitting the mainwindow"
    ''' <summary>
    ''' Any exception during setup shows the missing design or language settings message, naming the
    ''' assembly, and then exits the application.
    ''' </summary>
    Public Sub LoadQuestToolOperator()
        Try
            loadQuestToolOperatorHelper()
        Catch ex As Exception
            Dim msgErrorNoDesignOrLanguageSettings As String =
               My.Resources.msgErrorNoDesignOrLanguageSettings01 &
               System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName) & Environment.NewLine &
               My.Resources.msgErrorNoDesignOrLanguageSettings02
            MessageBoxes.showErrorMessageBox(msgErrorNoDesignOrLanguageSettings)
            Application.Exit()
        End Try
    End Sub

    Private Sub loadQuestToolOperatorHelper()

        ' The operator must exist before the helpers, since all of them except ToolStripGui
        ' receive this instance.
        AssTool = New QuestToolOperator()

        'initialize MainWindowDependent classes
        MWMFileHandling = New FileHandling(AssTool)
        MWMToolStripGui = New ToolStripGui()
        MWMFlexGridGui = New FlexGridGui(AssTool)
        MWMMainWindowGui = New MainWindowGui(AssTool, MainWindow)
        MWMNotesDescFontSizes = New NotesDescFontSizes(AssTool)
        MWMToolTipHandling = New ToolTipHandling(AssTool)
        MWMPrepareGui = New PrepareGui(AssTool)
        MWMFillInGui = New FillInGui(AssTool)
        MWMAnalyzeGui = New AnalyzeGui(AssTool)
        MWMReportGui = New ReportGui(AssTool)
        MWMSearchGui = New SearchGui(AssTool)
        MWMPicBoxDrawing = New PicBoxDrawing(AssTool)

        ' Activieren der GUI-Elemente
        Logger.log(GetType(MainWindowModule)).Debug("updateGui for initial activation ...")
        ' This call runs before the settings are loaded. It copes with that because its
        ' questionnaire scan sits inside a Try and updateDefaultQuestPath checks UserSettings for
        ' Nothing. With initial set to True, the report and right-menu setup is left to later
        ' calls.
        updateGuiAfterActivationCheck(True)

        Logger.log(GetType(MainWindowModule)).Info("Load settings from registry ...")
        Logger.log(GetType(MainWindowModule)).Debug("Load the tool settings ...")
        AssTool.ToolSettings = AssTool.LoadToolSettings()

        Logger.log(GetType(MainWindowModule)).Debug("Load the user settings ...")
        AssTool.UserSettings = AssTool.LoadUserSettings()

        Logger.log(GetType(MainWindowModule)).Debug("Load the boiler plates ...")
        AssTool.loadBoilerPlates()

        Logger.log(GetType(MainWindowModule)).Debug("Load report mapping data ...")
        AssTool.ReportMappingData = AssTool.LoadReportMappingData()

        Logger.log(GetType(MainWindowModule)).Debug("initialize font sizes ...")
        NotesDescFontSizes.initializeFontSizes(False)

        Logger.log(GetType(MainWindowModule)).Debug("init gui ...")
        MainWindowGui.initializeGui()
        ' Only the exact string "False" switches the notes toolbar menu to left alignment.
        If AssTool.UserSettings.NotesToolBarMenuAlignment = "False" Then
            hmstextbox.myMenuAlignment = hmstextbox.MenuAlignment.Left
        End If

        MainWindow.ribbonToggleButtonReportsIncludeNotesInReport.Pressed = CBool(AssTool.UserSettings.ReportIncludeNotes)
        MainWindow.ribbonToggleButtonReportsIncludeCharts.Pressed = CBool(AssTool.UserSettings.ReportIncludeChartsLegend)
        Dim userValueShowCharts As String = AssTool.UserSettings.ReportingShowValues
        ' The stored value selects one of the two report value toggles. Any other value leaves
        ' both unpressed.
        Select Case userValueShowCharts
            Case RegistryName.ValueChartsShowValuesPercent
                MainWindow.ribbonToggleButtonReportingValuesPercent.Pressed = True
            Case RegistryName.ValueChartsShowValuesRating
                MainWindow.ribbonToggleButtonReportingValuesRating.Pressed = True
            Case Else
                MainWindow.ribbonToggleButtonReportingValuesPercent.Pressed = False
                MainWindow.ribbonToggleButtonReportingValuesRating.Pressed = False
        End Select

        ' Only the exact string "True" selects the reference-model order; anything else selects
        ' the own order.
        If AssTool.UserSettings.ReportUseStandardSequence = "True" Then
            MainWindow.ribbonToggleButtonReportsSequenceRefModel.Pressed = True
        Else
            MainWindow.ribbonToggleButtonReportsSequenceOwn.Pressed = True
        End If

        'Build Navigation Trees
        FlexGridGui.initializeNavigationTrees()

        Logger.log(GetType(MainWindowModule)).Debug("Set recent files list ...")

        FileHandling.setRecentFilesList()
        ToolStripGui.setToolStripButtons()

        'Spell Tools init
        Logger.log(GetType(MainWindowModule)).Info("Initialize Spelling with word ...")

        Try
            t = New hmsspelltools
            ' When hmsinit returns False, spell checking is disabled and the user is told, but the
            ' rest of this block still sets the user dictionary path and the C1 speller. Any
            ' exception here is logged as a warning, and startup continues.
            If Not t.hmsinit() Then
                Dim infoMessage As String
                infoMessage = My.Resources.msgErrorWordnotFound & " " & My.Resources.msgErrorSpellCheckDisabled & Environment.NewLine
                MessageBoxes.showInfoMessageBox(infoMessage)
                MWMWordIsInstalled = False
            End If
            Logger.log(GetType(MainWindowModule)).Debug("Speller initialized. Setting userdict path ...")
            AssTool.UserDictionaryPath = t.getuserdict()
            Logger.log(GetType(MainWindowModule)).Debug("Init c1 speller ...")
            initializeC1Speller()
            t.hmsshutdown()
            Logger.log(GetType(MainWindowModule)).Debug("c1 speller initialized.")
        Catch ex As Exception
            Logger.log(GetType(MainWindowModule)).Warn("Error at initializing the Speller.", ex)
        End Try

        Logger.log(GetType(MainWindowModule)).Debug("Init report content ...")
        ReportGui.initializeReportContent()

        FlexGridGui.initializeReportFlexGrids()

        Logger.log(GetType(MainWindowModule)).Debug("Associate file ext with tool ...")
        associateFileExtWithTool()

    End Sub

    ''' <summary>
    ''' Updates paths, then branches on demo mode. In demo mode the demo-file button is shown and
    ''' saving disabled. Otherwise the demo-file button is hidden, backups start if saving is
    ''' licensed, and saving is enabled only with an open assessment. Later steps run in every case:
    ''' the New menu is rebuilt, the merge button follows its flag and the rule-checker group is
    ''' enabled when licensed, but never disabled here.
    ''' </summary>
    Public Sub updateGuiAfterActivationCheck(ByVal initial As Boolean)
        Constants.PathConstants.Instance().updatePaths()
        If ActivationFeatures.isDemoVersion() Then
            MainWindow.ribbonButtonOpenDemoFile.Visible = True

            If IsNothing(AssTool.Assessment) Then
                MainWindowGui.setToolnameInWindow("", False)
            End If
            'disable savebutton and so on
            MainWindowGui.enableAssessmentSavingAndClosing(False)
        Else
            MainWindow.ribbonButtonOpenDemoFile.Visible = False

            If ActivationFeatures.FeatureCanSaveFiles Then
                ' 300000 ms means a backup tick every five minutes.
                MainWindow.TimerBackUp.Interval = 300000
                MainWindow.TimerBackUp.Start()
            End If

            If Not IsNothing(AssTool.Assessment) Then
                'enable savebuttons
                MainWindowGui.enableAssessmentSavingAndClosing(True)
                ' Example: "Tool - Demo version" is cut at the index of "- Demo version", leaving
                ' "Tool " with its trailing space.
                If MainWindow.Text.EndsWith("Demo version") Then
                    MainWindow.Text = MainWindow.Text.Substring(0, MainWindow.Text.IndexOf("- Demo version"))
                End If
            Else
                MainWindowGui.setToolnameInWindow("", False)
                MainWindowGui.enableAssessmentSavingAndClosing(False)
            End If
            'Initialize the report content
            If Not initial Then

                ReportGui.initializeReportContent()
                FlexGridGui.initializeReportFlexGrids()

                If Not ActivationFeatures.FeatureReportCustomWordTemplates Then
                    MainWindow.ribbonButtonReportsCreateIdentifiers.Visible = False
                End If
            End If

            Try
                ' Runs only when no questionnaire paths are configured. It scans startup
                ' subfolders whose names match "*Q*" and that contain a Questionnaires folder
                ' holding a .txt file. For an administrator the name is read from the first .txt
                ' file, which is then deleted. Otherwise "Questionnaires_" folders are named after
                ' their last character, so "Questionnaires_B" gives "B". A missing Questionnaires
                ' folder throws, which ends the scan silently and skips the registry save.
                If AssTool.UserSettings.QuestionnairePaths.Count.Equals(0) Then
                    Dim subdirectories() As String = System.IO.Directory.GetDirectories(Application.StartupPath & "\", "*Q*")
                    For Each subDir As String In subdirectories
                        Dim newQuestPathItem As New QuestPathItem
                        If subDir.Contains("Questionnaires_") Then
                            newQuestPathItem.Path = subDir & "\Questionnaires"
                            If Not System.IO.Directory.GetFiles(newQuestPathItem.Path & "\", "*.txt").Length.Equals(0) Then
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                                    Dim nameOfQuestInstallation As String
                                    nameOfQuestInstallation = System.IO.Directory.GetFiles(newQuestPathItem.Path & "\", "*.txt")(0)
                                    newQuestPathItem.Name = System.IO.File.ReadAllText(nameOfQuestInstallation)
                                    System.IO.File.Delete(nameOfQuestInstallation)
                                Else
                                    newQuestPathItem.Name = subDir.Substring(subDir.Length - 1, 1)
                                End If
                                AssTool.UserSettings.QuestionnairePaths.Add(newQuestPathItem)
                            End If
                        End If

                        ' Folders containing "SecondQuestionnaires" fall back to the name
                        ' "Second". Unlike the branch above, this entry is added even when no .txt
                        ' file was found, and then it has no name set.
                        If subDir.Contains("SecondQuestionnaires") Then
                            newQuestPathItem.Path = subDir & "\Questionnaires"
                            If Not System.IO.Directory.GetFiles(newQuestPathItem.Path & "\", "*.txt").Length.Equals(0) Then
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                                    Dim nameOfQuestInstallation As String
                                    nameOfQuestInstallation = System.IO.Directory.GetFiles(newQuestPathItem.Path & "\", "*.txt")(0)
                                    newQuestPathItem.Name = System.IO.File.ReadAllText(nameOfQuestInstallation)
                                    System.IO.File.Delete(nameOfQuestInstallation)
                                Else
                                    newQuestPathItem.Name = "Second"
                                End If
                            End If
                            AssTool.UserSettings.QuestionnairePaths.Add(newQuestPathItem)
                        End If
                    Next
                    saveQuestionnairePathList()
                End If
            Catch ex As Exception

            End Try
        End If
        updateDefaultQuestPath()

        If ActivationFeatures.FeatureCanMergeFiles Then
            MainWindow.ribbonButtonFillinMerge.Enabled = True
        Else
            MainWindow.ribbonButtonFillinMerge.Enabled = False
        End If
        If ActivationFeatures.FeatureRuleChecking Then
            MainWindow.ribbonGroupRuleChecker.Enabled = True
        End If

        If Not initial Then

            initializeRightMenu()
            loadBoilerPlates()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the New-assessment menu. The first menu item is captured before Clear and put back
    ''' first. With no configured paths, only the plain New button is shown. For non-master tools,
    ''' an entry for the default folder comes next, named from QuestName.txt or "Standard", and
    ''' marked as default only when no configured entry is. Each configured entry follows, and every
    ''' default one calls setQuestPath, so the last default wins.
    ''' </summary>
    Public Sub updateDefaultQuestPath()
        AssessmentConfiguration.CurrentQuestionnaireFolder = Constants.PathConstants.Instance.DefaultQuestionnairePath

        Dim ribbonItemCollection As C1.Win.C1Ribbon.RibbonItemCollection = MainWindow.ribbonMenuNewList.Items

        ' Item(0) requires the menu to hold at least one item when this runs.
        Dim ribbonButton As C1.Win.C1Ribbon.RibbonItem = ribbonItemCollection.Item(0)

        MainWindow.ribbonButtonNew.Visible = True
        MainWindow.ribbonMenuNewList.Visible = False
        If AssTool.UserSettings IsNot Nothing Then
            If AssTool.UserSettings.QuestionnairePaths.Count > 0 Then
                MainWindow.ribbonButtonNew.Visible = False
                MainWindow.ribbonMenuNewList.Visible = True
                ribbonItemCollection.Clear()
                ribbonItemCollection.Add(ribbonButton)

                Dim foundDefaultInList As Boolean = False

                For Each item As QuestPathItem In AssTool.UserSettings.QuestionnairePaths
                    If item.IsDefault Then
                        foundDefaultInList = True
                    End If
                Next
                If Not Constants.QuestToolConstants.IsMasterTool Then
                    If System.IO.File.Exists(Constants.PathConstants.Instance.DefaultQuestionnairePath & "\QuestName.txt") Then
                        ribbonItemCollection.Add(getRibbonButton(System.IO.File.ReadAllText(Constants.PathConstants.Instance.DefaultQuestionnairePath & "\QuestName.txt"), Constants.PathConstants.Instance.DefaultQuestionnairePath, Not foundDefaultInList))
                    Else
                        ribbonItemCollection.Add(getRibbonButton("Standard", Constants.PathConstants.Instance.DefaultQuestionnairePath, Not foundDefaultInList))
                        MessageBoxes.showInfoMessageBox(String.Format(My.Resources.msgInfoQuestNameNotFound, Constants.PathConstants.Instance.DefaultQuestionnairePath, vbCrLf), My.Resources.msgInfoQuestNameNotFoundHeader)
                    End If
                    ' For non-master tools the tooltip always reads "Standard" here, even when
                    ' QuestName.txt supplied another name. A configured default below overrides
                    ' it.
                    setQuestPath("Standard", Constants.PathConstants.Instance.DefaultQuestionnairePath)
                End If
                For Each item As QuestPathItem In AssTool.UserSettings.QuestionnairePaths
                    Dim newRibbonButton As C1.Win.C1Ribbon.RibbonButton = getRibbonButton(item.Name, item.Path, item.IsDefault)

                    ribbonItemCollection.Add(newRibbonButton)
                    If item.IsDefault Then
                        setQuestPath(item.Name, item.Path)
                        foundDefaultInList = True
                    End If
                Next
                ' A master tool without any default entry falls back to the first configured path.
                If Constants.QuestToolConstants.IsMasterTool AndAlso Not foundDefaultInList AndAlso AssTool.UserSettings.QuestionnairePaths.Count > 0 Then
                    Dim newItem As QuestPathItem = AssTool.UserSettings.QuestionnairePaths(0)
                    setQuestPath(newItem.Name, newItem.Path)
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Default entries get the "newStd.png" image. Description holds the path, which the click
    ''' handler reads back. Every button gets the same click handler.
    ''' </summary>
    Private Function getRibbonButton(ByVal name As String, ByVal path As String, ByVal isDefault As Boolean) As C1.Win.C1Ribbon.RibbonButton
        Dim newRibbonButton As New C1.Win.C1Ribbon.RibbonButton
        If isDefault Then
            newRibbonButton.LargeImage = Constants.ImageNameConstants.getImage("newStd.png")
        Else
            newRibbonButton.LargeImage = Constants.ImageNameConstants.getImage("new.png")
        End If
        newRibbonButton.Text = name
        newRibbonButton.Description = path
        newRibbonButton.SelectableInListItem = True
        AddHandler newRibbonButton.Click, AddressOf ribbonButton_Clicked
        Return newRibbonButton
    End Function
    ''' <summary>
    ''' Closes the application menu, takes the folder from the clicked button's Description and
    ''' starts a new assessment from it.
    ''' </summary>
    Private Sub ribbonButton_Clicked(sender As Object, e As System.EventArgs)
        Dim ribbonButton As C1.Win.C1Ribbon.RibbonButton = DirectCast(sender, C1.Win.C1Ribbon.RibbonButton)
        MainWindow.ribbonApplicationMenu.DroppedDown = False
        setQuestPath(ribbonButton.Text, ribbonButton.Description)
        FileHandling.LoadNewAssessment()
    End Sub

    ''' <summary>
    ''' The folder set here is the one new assessments load from. The shortcut tooltip reads
    ''' "Questionnaire: &lt;name&gt;".
    ''' </summary>
    Public Sub setQuestPath(ByVal name As String, ByVal path As String)
        Dim questPath As String = "Questionnaire: "
        AssessmentConfiguration.CurrentQuestionnaireFolder = path
        MainWindow.ribbonButtonNewForShortCut.ToolTip = questPath & name
    End Sub


    Public Sub ExitQuestTool()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Registers the assessment extension, with a dot added when missing so "qst" becomes ".qst",
    ''' under a file-type key named after the window title. It first removes the old machine-wide
    ''' keys. If that works, it writes there, and otherwise it writes under the current user's
    ''' Software\Classes. DeleteSubKeyTree throws when a key does not exist, so a first run, or
    ''' missing rights, takes the per-user branch.
    ''' </summary>
    Private Sub associateFileExtWithTool()

        Try
            Logger.log(GetType(MainWindowModule)).Debug("Try to set the file extension ...")
            Dim newExt As String = AssTool.ToolSettings.AssessmentFileExtension
            Dim newDescription As String = MainWindow.Text

            Dim deleteRoot As Boolean = True
            If Not newExt.StartsWith(".") Then
                newExt = "." & newExt
            End If
            Try
                Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(newExt)
                Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(newDescription)
            Catch ex As Exception
                Logger.log(GetType(MainWindowModule)).Debug("Error in deleting file extension key in the registry: " & ex.Message)
                deleteRoot = False
            End Try
            If Not deleteRoot Then
                Try
                    Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(newDescription)
                    Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(newExt)
                Catch ex As Exception
                    Logger.log(GetType(MainWindowModule)).Debug("Error in deleting file extension key in the registry: " & ex.Message)
                End Try

                Try

                    Dim regkey As Microsoft.Win32.RegistryKey
                    regkey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\Classes\" & newExt)
                    regkey.SetValue("", newDescription)
                    regkey.Close()

                    regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Classes\" & newDescription)
                    regkey.SetValue("", newDescription)
                    regkey.Close()

                    ' A failure while setting the icon is logged and does not stop the
                    ' open-command registration that follows.
                    Try
                        Dim defaultIcoPath As String = ""

                        'only the identifyerfiles get the identifyer icon
                        defaultIcoPath = Application.StartupPath & "\Quest.ico"

                        regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Classes\" & newDescription & "\DefaultIcon")
                        regkey.SetValue("", defaultIcoPath)
                        regkey.Close()

                    Catch ex As Exception
                        Logger.log(GetType(MainWindowModule)).Debug("Error in setting icon for the tool in the registry")
                    End Try

                    regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Classes\" & newDescription & "\Shell\Open\Command")
                    ' The shell replaces "%1" with the path of the opened file, so the tool starts
                    ' as: executable /f "file path".
                    regkey.SetValue("", Application.ExecutablePath & " /f ""%1""")
                    regkey.Close()

                Catch ex As Exception

                End Try
            Else
                Dim regkey As Microsoft.Win32.RegistryKey
                regkey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(newExt)
                regkey.SetValue("", newDescription)
                regkey.Close()
                regkey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(newDescription)
                regkey.SetValue("", newDescription)
                regkey.Close()


                Try
                    Dim defaultIcoPath As String = ""

                    'only the identifyerfiles get the identifyer icon
                    defaultIcoPath = Application.StartupPath & "\Quest.ico"

                    regkey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(newDescription & "\DefaultIcon")
                    regkey.SetValue("", defaultIcoPath)
                    regkey.Close()

                Catch ex As Exception
                    Logger.log(GetType(MainWindowModule)).Debug("Error in setting icon for the tool in the registry")
                End Try

                regkey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(newDescription & "\Shell\Open\Command")
                regkey.SetValue("", Application.ExecutablePath & " /f ""%1""")
                regkey.Close()

            End If

        Catch ex As Exception
            Logger.log(GetType(MainWindowModule)).Debug("Could not associate file extension with tool")
        End Try
    End Sub

    ''' <summary>
    ''' The user dictionary comes from the path found during startup, and Nothing clears it. The
    ''' main dictionary is SpellDictEN.dct in the resource path. The spelling language from the user
    ''' settings is then switched on.
    ''' </summary>
    Public Sub initializeC1Speller()

        c1spellv4.Options.DialogLanguage = C1.Win.C1SpellChecker.DialogLanguage.English

        If Not IsNothing(AssTool.UserDictionaryPath) Then
            Dim userDictionaryPathList(0) As String
            userDictionaryPathList(0) = AssTool.UserDictionaryPath
            c1spellv4.UserDictionary.FileName = AssTool.UserDictionaryPath
        Else
            c1spellv4.UserDictionary.FileName = Nothing
        End If
        c1spellv4.MainDictionary.FileName = Constants.PathConstants.Instance.ResourcePath & "SpellDictEN.dct"

        FillInGui.switchSpellingLanguage(AssTool.UserSettings.SpellingLanguage)

    End Sub

    ''' <summary>
    ''' Runs only when Word was found, t exists and t.started is False. The scroll value is saved
    ''' before the three calls on t and written back afterwards. The pane is then moved up by that
    ''' value, so 120 gives Top -120, and the current slider is highlighted again, with any failure
    ''' there logged.
    ''' </summary>
    Public Sub checkSpelling()
        If MWMWordIsInstalled Then
            If Not IsNothing(t) Then
                If Not t.started Then
                    Dim aktivePos As Integer = MainWindow.FillinContent.ScrollbarInfoNotesPane.Value
                    t.hmsinit()
                    t.hmsspellcheckcollection(AssTool.CurrentProcess.RichTextTextBoxes)
                    t.hmsshutdown()
                    MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = aktivePos
                    MainWindow.FillinContent.PicInfoNotesPane.Top = -MainWindow.FillinContent.ScrollbarInfoNotesPane.Value
                    Try
                        MainWindowGui.hiliteCurrentSlider(MainWindow.FillinContent.ScrollbarInfoNotesPane.Value, MainWindow.FillinContent.PicInfoNotesPane)
                    Catch ex As Exception
                        Logger.log(GetType(MainWindowModule)).Debug("Exception in checkspelling --> hiliteCurrentSlider does not work")
                    End Try

                End If
            End If
        Else
            MessageBoxes.showInfoMessageBox(My.Resources.msgErrorWordnotFound & " " & My.Resources.msgErrorSpellCheckDisabled)
        End If

    End Sub

    ''' <summary>
    ''' Column 4 of every fill-in grid holds the process id. On the All tab the row number itself
    ''' becomes CurrentProcessNumber. On the Sorted tab the number is looked up from the row's id.
    ''' On the GQ tab the row is stored as CurrentfillinGQrow. A return value of -1 means there is
    ''' no next row, and nothing changes.
    ''' </summary>
    Public Sub goToNextProcess()
        Dim processIdCoulumnIndex As Integer = 4
        Dim fillinFlexGrid As C1FlexGrid = MainWindow.FillinContent.FlexGridAllFillin
        Dim newRowNumber As Integer
        Dim newProcessNumber As Integer


        Select Case MainWindow.FillinContent.TabNavigation.SelectedTab.Name
            Case MainWindow.FillinContent.TabNavigationAll.Name
                'die gilt unabhängig von Tag
                fillinFlexGrid = MainWindow.FillinContent.FlexGridAllFillin
                newRowNumber = FlexGridGui.getNextRowNumber(fillinFlexGrid)
                If newRowNumber = -1 Then
                    Return
                Else
                    'here we could have a problem if the processid is ambiguous. then we should choose the first processorder to be shown.

                    AssessmentConfiguration.CurrentProcessNumber = newRowNumber

                End If
            Case MainWindow.FillinContent.TabNavigationSorted.Name
                fillinFlexGrid = MainWindow.FillinContent.FlexGridCategoryFillin
                newRowNumber = FlexGridGui.getNextRowNumber(fillinFlexGrid)
                If newRowNumber = -1 Then
                    Return
                End If

                newProcessNumber = AssTool.GetProcessNumberFromProcessId(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
                AssessmentConfiguration.CurrentProcessNumber = newProcessNumber
            Case MainWindow.FillinContent.TabNavigationGQ.Name
                fillinFlexGrid = MainWindow.FillinContent.FlexGridGQFillin
                newRowNumber = FlexGridGui.getNextRowNumber(fillinFlexGrid)
                If newRowNumber = -1 Then
                    Return
                Else
                    AssTool.CurrentfillinGQrow = newRowNumber
                End If
        End Select

        fillinFlexGrid.SelectionMode = SelectionModeEnum.Row
        fillinFlexGrid.Row = newRowNumber
        fillinFlexGrid.RowSel = newRowNumber

        ' The selected row is loaded as a GQ process when its id ends in ".GQ", and as a normal
        ' process otherwise.
        If CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)).EndsWith(".GQ") Then
            AssTool.LoadCurrentFillGQ(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
        Else
            AssTool.LoadCurrentFillInProcess(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
        End If

    End Sub

    ''' <summary>
    ''' Mirror of goToNextProcess, moving one row up. A return value of -1 means there is no earlier
    ''' row.
    ''' </summary>
    Public Sub goToPreviousProcess()
        Dim processIdCoulumnIndex As Integer = 4
        Dim fillinFlexGrid As C1FlexGrid = MainWindow.FillinContent.FlexGridAllFillin
        Dim newRowNumber As Integer
        Dim newProcessNumber As Integer


        Select Case MainWindow.FillinContent.TabNavigation.SelectedTab.Name
            Case MainWindow.FillinContent.TabNavigationAll.Name
                'die gilt unabhängig von Tag
                fillinFlexGrid = MainWindow.FillinContent.FlexGridAllFillin
                newRowNumber = FlexGridGui.getPreviousRowNumber(fillinFlexGrid)
                If newRowNumber = -1 Then
                    Return
                Else
                    'here we could have a problem if the processid is ambiguous. then we should choose the first processorder to be shown.

                    AssessmentConfiguration.CurrentProcessNumber = newRowNumber

                End If
            Case MainWindow.FillinContent.TabNavigationSorted.Name
                fillinFlexGrid = MainWindow.FillinContent.FlexGridCategoryFillin
                newRowNumber = FlexGridGui.getPreviousRowNumber(fillinFlexGrid)
                If newRowNumber = -1 Then
                    Return
                Else
                    newProcessNumber = AssTool.GetProcessNumberFromProcessId(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
                    AssessmentConfiguration.CurrentProcessNumber = newProcessNumber
                End If
            Case MainWindow.FillinContent.TabNavigationGQ.Name
                fillinFlexGrid = MainWindow.FillinContent.FlexGridGQFillin
                newRowNumber = FlexGridGui.getPreviousRowNumber(fillinFlexGrid)
                If newRowNumber = -1 Then
                    Return
                Else
                    AssTool.CurrentfillinGQrow = newRowNumber
                End If

        End Select

        fillinFlexGrid.SelectionMode = SelectionModeEnum.Row
        fillinFlexGrid.Row = newRowNumber
        fillinFlexGrid.RowSel = newRowNumber

        If CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)).EndsWith(".GQ") Then
            AssTool.LoadCurrentFillGQ(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
        Else
            AssTool.LoadCurrentFillInProcess(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
        End If

    End Sub

    Public Sub goToFirstProcess()
        Dim processId, newProcessID As String
        Dim processIdCoulumnIndex As Integer = 4
        Dim fillinFlexGrid As C1FlexGrid = MainWindow.FillinContent.FlexGridAllFillin
        Dim newRowNumber As Integer
        Dim newProcessNumber As Integer

        Select Case MainWindow.FillinContent.TabNavigation.SelectedTab.Name
            ' The All and GQ grids take row 1 as their first process, and the Sorted grid takes
            ' row 2. If the grid has fewer rows than that, nothing happens.
            Case MainWindow.FillinContent.TabNavigationAll.Name

                fillinFlexGrid = MainWindow.FillinContent.FlexGridAllFillin
                newRowNumber = 1
                If newRowNumber > fillinFlexGrid.Rows.Count - 1 Then
                    Return
                Else
                    ' A failed Row assignment is ignored. The common code below selects the row
                    ' again anyway.
                    If AssessmentConfiguration.CurrentProcessNumber <> 1 Then

                        AssessmentConfiguration.CurrentProcessNumber = 1

                        newProcessID = AssTool.AllProcessesToAssess.Item(AssessmentConfiguration.CurrentProcessNumber)

                        Try
                            MainWindow.FillinContent.FlexGridAllFillin.Row = AssessmentConfiguration.CurrentProcessNumber
                        Catch ex As Exception
                        End Try
                    End If

                End If
            Case MainWindow.FillinContent.TabNavigationSorted.Name
                fillinFlexGrid = MainWindow.FillinContent.FlexGridCategoryFillin
                newRowNumber = 2

                If newRowNumber > fillinFlexGrid.Rows.Count - 1 Then
                    Return
                Else
                    processId = CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex))

                    ' The Sorted case loads the process here. The id check below then finds it is
                    ' already current and does not load it twice.
                    If Not AssTool.CurrentProcess.ProcessId = processId Then

                        AssTool.LoadCurrentFillInProcess(processId)

                        newProcessNumber = AssTool.GetProcessNumberFromProcessId(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
                        AssessmentConfiguration.CurrentProcessNumber = newProcessNumber

                    End If
                End If
            Case MainWindow.FillinContent.TabNavigationGQ.Name
                fillinFlexGrid = MainWindow.FillinContent.FlexGridGQFillin
                newRowNumber = 1
                If newRowNumber > fillinFlexGrid.Rows.Count - 1 Then
                    Return
                Else
                    AssTool.CurrentfillinGQrow = 1
                End If
        End Select

        fillinFlexGrid.SelectionMode = SelectionModeEnum.Row
        fillinFlexGrid.Row = newRowNumber
        fillinFlexGrid.RowSel = newRowNumber

        newProcessID = CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex))


        ' Loading is skipped when the target row's process is already current. This requires
        ' CurrentProcess to be set.
        If Not AssTool.CurrentProcess.ProcessId = newProcessID Then
            If CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)).EndsWith(".GQ") Then
                AssTool.LoadCurrentFillGQ(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
            Else
                AssTool.LoadCurrentFillInProcess(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
            End If
        End If
    End Sub

    Public Sub goToLastProcess()
        Dim processId As String
        Dim processIdCoulumnIndex As Integer = 4
        Dim fillinFlexGrid As C1FlexGrid = MainWindow.FillinContent.FlexGridAllFillin
        Dim newRowNumber As Integer
        Dim newProcessNumber As Integer
        Dim newProcessID As String

        Select Case MainWindow.FillinContent.TabNavigation.SelectedTab.Name
            Case MainWindow.FillinContent.TabNavigationAll.Name


                'die gilt unabhängig von Tag
                fillinFlexGrid = MainWindow.FillinContent.FlexGridAllFillin
                ' On the All tab the last process number equals the count of processes to assess.
                ' The row is then read back from the grid, and 0 or less means there is no data
                ' row.
                If AssessmentConfiguration.CurrentProcessNumber <> AssTool.AllProcessesToAssess.Count Then
                    AssessmentConfiguration.CurrentProcessNumber = AssTool.AllProcessesToAssess.Count

                    newProcessID = AssTool.AllProcessesToAssess.Item(AssessmentConfiguration.CurrentProcessNumber)

                    Try
                        fillinFlexGrid.Row = AssessmentConfiguration.CurrentProcessNumber
                    Catch ex As Exception

                    End Try
                End If

                newRowNumber = fillinFlexGrid.Row
                If newRowNumber <= 0 Then
                    Return
                End If
            Case MainWindow.FillinContent.TabNavigationSorted.Name
                fillinFlexGrid = MainWindow.FillinContent.FlexGridCategoryFillin
                'For common sorting
                Dim i As Integer
                ' Scans upward from the last row to the first row that is not a node. If every row
                ' is a node, the loop ends with i at -1. Example: data in row 5 and nodes in rows
                ' 6 and 7 gives row 5. A result of 1 or less returns without change.
                For i = fillinFlexGrid.Rows.Count - 1 To 0 Step -1
                    If Not fillinFlexGrid.Rows(i).IsNode Then
                        Exit For
                    End If
                Next
                newRowNumber = i
                If newRowNumber <= 1 Then
                    Return
                Else
                    processId = CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex))
                    If Not AssTool.CurrentProcess.ProcessId = processId Then

                        AssTool.LoadCurrentFillInProcess(processId)

                        newProcessNumber = AssTool.GetProcessNumberFromProcessId(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
                        AssessmentConfiguration.CurrentProcessNumber = newProcessNumber

                    End If
                End If
            Case MainWindow.FillinContent.TabNavigationGQ.Name
                fillinFlexGrid = MainWindow.FillinContent.FlexGridGQFillin
                ' On the GQ tab the last row is Count minus 1. A value of 0 or less means only the
                ' header row exists.
                newRowNumber = MainWindow.FillinContent.FlexGridGQFillin.Rows.Count - 1
                If newRowNumber <= 0 Then
                    Return
                Else
                    AssTool.CurrentfillinGQrow = newRowNumber
                End If

        End Select

        fillinFlexGrid.SelectionMode = SelectionModeEnum.Row
        fillinFlexGrid.Row = newRowNumber
        fillinFlexGrid.RowSel = newRowNumber

        newProcessID = CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex))

        If Not AssTool.CurrentProcess.ProcessId = newProcessID Then
            If CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)).EndsWith(".GQ") Then
                AssTool.LoadCurrentFillGQ(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
            Else
                AssTool.LoadCurrentFillInProcess(CStr(fillinFlexGrid(newRowNumber, processIdCoulumnIndex)))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Moves the chart grid selection by "next", "previous", "first" or "last". Any other value, or
    ''' -1 from the FlexGridGui helpers, leaves the selection unchanged. After the row is selected,
    ''' flexGridChartsSelected acts on it.
    ''' </summary>
    Public Sub goToChart(ByVal chart As C1Chart, ByVal whereTo As String)

        Dim chartFlexGrid As C1FlexGrid = MainWindow.AnalyzeContent.FlexGridCharts
        Dim newChartRowNumber As Integer = -1

        Select Case whereTo

            Case "next"
                newChartRowNumber = FlexGridGui.getNextRowNumber(chartFlexGrid)
            Case "previous"
                newChartRowNumber = FlexGridGui.getPreviousRowNumber(chartFlexGrid)
            Case "first"
                newChartRowNumber = FlexGridGui.getFirstRowNumber(chartFlexGrid)
            Case "last"
                newChartRowNumber = FlexGridGui.getLastRowNumber(chartFlexGrid)
        End Select
        If newChartRowNumber = -1 Then
            Return
        End If

        chartFlexGrid.SelectionMode = SelectionModeEnum.Row
        chartFlexGrid.Row = newChartRowNumber
        chartFlexGrid.RowSel = newChartRowNumber

        Dim newChartCol As Integer = 1
        Dim sighCol As Integer = 2

        FlexGridGui.flexGridChartsSelected(chartFlexGrid)

    End Sub


    Public Sub IncreaseStatusBar(ByVal stepAmount As Integer)
        ' Each PerformStep adds the Step set in UseStatusBar, and ProgressBar stops at Maximum.
        ' With step 10, three calls add 30.
        For i = 1 To stepAmount
            MainWindow.StatusBarProgress.PerformStep()
        Next

    End Sub

    ''' <summary>
    ''' Maximum is set before Minimum, and Value is not reset here. ResetStatusBar returns Value to
    ''' 0 for the next use.
    ''' </summary>
    Public Sub UseStatusBar(ByVal minimumValue As Integer, ByVal maximumValue As Integer, ByVal stepLength As Integer)
        MainWindow.StatusBarProgress.Visible = True
        MainWindow.StatusBarProgress.Step = stepLength
        MainWindow.StatusBarProgress.Maximum = maximumValue
        MainWindow.StatusBarProgress.Minimum = minimumValue

    End Sub

    Public Sub ResetStatusBar()
        MainWindow.StatusBarProgress.Visible = False
        MainWindow.StatusBarProgress.Value = 0
    End Sub

    Public Sub SetStatusBarText(ByVal statusText As String)
        MainWindow.StatusBarLabel.Visible = True
        MainWindow.StatusBarLabel.Text = statusText
        ' Refreshing the strip repaints the text at once, so it shows during long synchronous work
        ' that would otherwise delay painting.
        MainWindow.StatusStrip.Refresh()
    End Sub

    Public Sub SetMouseWaiting()
        MainWindow.Cursor = Cursors.WaitCursor
    End Sub

    Public Sub SetMouseNormal()
        MainWindow.Cursor = Cursors.Arrow
    End Sub
#End Region

#Region "THE BOTTOM ENum and Structures"
    Public Enum FormatState
        Yes
        No
        Undefined
    End Enum
#End Region

End Module
