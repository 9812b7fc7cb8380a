' Validates assessment files and loads them into the operator's shared state, then closes them
' again. checkAssessmentFile either builds a QuestAssessment from the configured template parts
' (for the new-questionnaire marker) or deserializes the whole file. It then runs the tool-name,
' minimum-version and master-key checks and may ask for a pass phrase, turning each failure into
' an error box and False. LoadAssessment and getAssessmentFromPath call it first and then
' deserialize the same file again as a CurrentQuestAssessment. LoadAssessment disposes the
' previous process objects and hands the work to loadAssessmentHelper, which fills QTOAssessment,
' the rules, the process order and the GUI. CloseAssessment undoes this in roughly the reverse
' order.
Imports Torrelio.Activation
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.AssessmentFilesInfo
Imports Torrelio.QuestTool.ChartingEngine
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Exceptions
Imports Torrelio.QuestTool.GuiCommons
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Interfaces
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.MainWindowDependent.LoadingQuestionnaire
Imports Torrelio.QuestTool.RuleChecking
Imports Torrelio.QuestTool.Tables
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.UserControls
Imports Torrelio.QuestTool.Utils
Imports log4net
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator

#Region "Fields"


#End Region

    ''' <summary>
    ''' Returns True only when every check passes; each exception raised inside is shown as an error
    ''' box and mapped to False, so callers only need to test the result. fileName is either a file
    ''' path or NEW_QUESTIONNAIRE_STRING; a Nothing name throws on the first Equals and ends in the
    ''' generic invalid-file message.
    ''' </summary>
    Private Function checkAssessmentFile(ByVal fileName As String) As Boolean

        ' Set only for the new-questionnaire marker and passed on to checkMasterKeys.
        Dim isNewQSelected As Boolean = False

        Dim assessmentInfo As New QuestAssessment
        Try
            ' The timing logs record only seconds and milliseconds, so a difference across a
            ' minute boundary wraps around.
            Logger.log(Me).Debug("vor: " + System.DateTime.Now.Second.ToString() + ":" + System.DateTime.Now.Millisecond.ToString())

            ' The marker has no single file behind it, so the assessment is assembled part by part
            ' from the configured template files. Each part is cast to its expected type, and a
            ' mismatch throws InvalidCastException, which reaches the generic catch below.
            If (fileName.Equals(NEW_QUESTIONNAIRE_STRING)) Then
                isNewQSelected = True
                assessmentInfo.GlobalAssessmentSettings = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileGlobalSettings, New GlobalSettings.GlobalAssessmentSettings, True), GlobalSettings.GlobalAssessmentSettings)
                assessmentInfo.LayoutAreasPD = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutAreasPD, New LayoutAreaDefinitions.LayoutAreas, True), LayoutAreaDefinitions.LayoutAreas)
                assessmentInfo.LayoutAreasCD = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutAreasCD, New LayoutAreaDefinitions.LayoutAreas, True), LayoutAreaDefinitions.LayoutAreas)
                assessmentInfo.LayoutAreasGQ = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutAreasGQ, New LayoutAreaDefinitions.LayoutAreas, True), LayoutAreaDefinitions.LayoutAreas)
                assessmentInfo.FixTexts = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileFixTexts, New FixTexts02.FixTexts, True), FixTexts02.FixTexts)
                assessmentInfo.SpecificTextFieldsPD = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileSpecificTextFieldsPD, New SpecificTextFieldDefinitions.SpecificTextFields, True), SpecificTextFieldDefinitions.SpecificTextFields)
                assessmentInfo.SpecificTextFieldsCD = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileSpecificTextFieldsCD, New SpecificTextFieldDefinitions.SpecificTextFields, True), SpecificTextFieldDefinitions.SpecificTextFields)
                assessmentInfo.UserFields = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileUserFields, New UserFieldDefinitions.UserFields, True), UserFieldDefinitions.UserFields)
                assessmentInfo.LayoutDefinitionPD = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutPD, New Layout.LayoutDefinition, True), Layout.LayoutDefinition)
                assessmentInfo.LayoutDefinitionCD = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutCD, New Layout.LayoutDefinition, True), Layout.LayoutDefinition)
                assessmentInfo.LayoutDefinitionGQ = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutGQ, New Layout.LayoutDefinition, True), Layout.LayoutDefinition)
                assessmentInfo.StandardTextsCD = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileStdTextsCD, New StandardTextsCapabilityDimension.StandardTextsCD, True), StandardTextsCapabilityDimension.StandardTextsCD)
                assessmentInfo.StandardTextsPD = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileStdTextsPD, New StandardTextsProcessDimension.StandardTextsPD, True), StandardTextsProcessDimension.StandardTextsPD)
                assessmentInfo.UserData = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileUserData, New UserInput.UserData, True), UserInput.UserData)
                assessmentInfo.AssessmentCharts = CType(deserializeFromXML(AssessmentConfiguration.QuestionnaireFileCharts, New Charting.AssessmentCharts, True), Charting.AssessmentCharts)
            Else
                ' Replaces the empty instance created above with the whole deserialized file.
                assessmentInfo = CType(deserializeFromXML(fileName, New QuestAssessment, True), QuestAssessment)
            End If
            Logger.log(Me).Debug("nach: " + System.DateTime.Now.Second.ToString() + ":" + System.DateTime.Now.Millisecond.ToString())
            ' Every part goes through checkToolName; only UserData is passed True as the second
            ' argument.
            checkToolName(assessmentInfo.GlobalAssessmentSettings, False)
            checkToolName(assessmentInfo.LayoutAreasPD, False)
            checkToolName(assessmentInfo.LayoutAreasCD, False)
            checkToolName(assessmentInfo.LayoutAreasGQ, False)
            checkToolName(assessmentInfo.FixTexts, False)
            checkToolName(assessmentInfo.SpecificTextFieldsPD, False)
            checkToolName(assessmentInfo.SpecificTextFieldsCD, False)
            checkToolName(assessmentInfo.UserFields, False)
            checkToolName(assessmentInfo.LayoutDefinitionPD, False)
            checkToolName(assessmentInfo.LayoutDefinitionCD, False)
            checkToolName(assessmentInfo.LayoutDefinitionGQ, False)
            checkToolName(assessmentInfo.StandardTextsPD, False)
            checkToolName(assessmentInfo.StandardTextsCD, False)
            checkToolName(assessmentInfo.UserData, True)
            checkToolName(assessmentInfo.AssessmentCharts, False)
            ' For a real file only the name part of the path is passed on, while the marker is
            ' passed unchanged.
            If (Not fileName.Equals(NEW_QUESTIONNAIRE_STRING)) Then
                checkMinToolVersion(assessmentInfo, Path.GetFileName(fileName))
            Else
                checkMinToolVersion(assessmentInfo, fileName)
            End If


            ' The demo path is the resource path plus "demo." and the configured extension. It is
            ' matched against fileName by exact string comparison.
            Dim demoQuestionnairePath As String = PathConstants.Instance().ResourcePath +
                                                  "demo." + ToolSettings.AssessmentFileExtension
            ' Master keys are checked only in the master tool and never for the demo file.
            If (demoQuestionnairePath.Equals(fileName)) Then
                'nothing
            ElseIf (QuestToolConstants.IsMasterTool) Then
                checkMasterKeys(assessmentInfo, isNewQSelected)
            End If

            ' A non-empty pass phrase opens the password dialog owned by the main window. OK
            ' continues loading. Cancel or Abort returns False without an error box. No throws,
            ' and the matching Catch below shows the message. No other dialog result has its own
            ' Case.
            If (Not String.IsNullOrEmpty(assessmentInfo.UserData.PassPhrase)) Then

                Dim f As PasswordForm = New PasswordForm()
                f.Owner = MainWindow
                f.PassPhrase = assessmentInfo.UserData.PassPhrase
                Select Case f.ShowDialog()
                    Case DialogResult.OK
                        ' The pass phrase is cleared on the form before it is disposed in every
                        ' handled branch.
                        f.PassPhrase = ""
                        f.Dispose()
                        MainWindow.Refresh()
                    Case DialogResult.Cancel, DialogResult.Abort
                        f.PassPhrase = ""
                        f.Dispose()
                        Return False
                    Case DialogResult.No
                        f.PassPhrase = ""
                        f.Dispose()
                        ' Thrown inside the Try, so the UnauthorizedAccessException handler below
                        ' shows this message and returns False.
                        Throw New UnauthorizedAccessException(
                            My.Resources.Resources.msgErrorPasswordNotValid)
                End Select
            End If

            ' The old-questionnaire notice is only considered for real files, not for the template
            ' marker.
            If (Not (fileName.Equals(NEW_QUESTIONNAIRE_STRING))) Then
                notifyUserConcerningVersions(assessmentInfo)
            End If
        Catch ex1 As UnauthorizedMasterException
            MessageBoxes.showErrorMessageBox(ex1.Message)
            Return False
        Catch authex As UnauthorizedAccessException
            MessageBoxes.showErrorMessageBox(authex.Message)
            Return False
        Catch ex2 As InvalidAssessmentException
            MessageBoxes.showErrorMessageBox(ex2.Message)
            Return False
        Catch ex3 As InvalidVersionException
            MessageBoxes.showErrorMessageBox(ex3.Message)
            Return False
        Catch ex As Exception
            MessageBoxes.showErrorMessageBox(My.Resources.Resources.exceptionInvalidFile)
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Shows the notice only when the assembly name is exactly "SPiCE121_Automotive" and the
    ''' process-dimension issue version is empty or lower than 1.4.0. "1.3.9" is lower, so the
    ''' notice appears. "1.4" also compares lower, because its undefined build component counts as
    ''' -1 against 0. A string that is not a version makes the Version constructor throw, and the
    ''' caller's generic catch reports this as an invalid file.
    ''' </summary>
    Private Sub notifyUserConcerningVersions(ByRef assInfo As QuestAssessment)
        If (My.Application.Info.AssemblyName.Equals("SPiCE121_Automotive")) Then
            If (String.IsNullOrEmpty(assInfo.StandardTextsPD.TORRELIOIssueVersion) OrElse
                            New Version(assInfo.StandardTextsPD.TORRELIOIssueVersion).CompareTo(New Version(1, 4, 0)) < 0) Then
                MessageBoxes.showInfoMessageBox(My.Resources.Resources.msgNotifyAboutOldQuestionnaire)
                MainWindow.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deserializes the assessment of the given file path
    ''' </summary>
    ''' <param name="path">the questionnaire assessment file path</param>
    ''' <returns>the deserialized assessment</returns>
    Public Function getAssessmentFromPath(ByVal path As String) As CurrentQuestAssessment _
        Implements IQuestToolOperator.getAssessmentFromPath
        ' Stays Nothing when the check fails, so callers must test the result for Nothing.
        Dim assessment As CurrentQuestAssessment = Nothing

        If (Not checkAssessmentFile(path)) Then
            Return assessment
        End If
        ' The file is read twice: once as a QuestAssessment inside the check, and again here as
        ' the CurrentQuestAssessment that is returned.
        assessment = CType(deserializeFromXML(path, New CurrentQuestAssessment, True),
                           CurrentQuestAssessment)

        Return assessment
    End Function

#Region "Load Assessment"

    ''' <summary>
    ''' Loads an assessment from a file
    ''' </summary>
    ''' <param name="fileName">the file path of the Assessment</param>
    Public Sub LoadAssessment(ByVal fileName As String) _
        Implements IQuestToolOperator.LoadAssessment

        ' A Nothing or empty name returns before any state or GUI is touched.
        If (String.IsNullOrEmpty(fileName)) Then
            Return
        End If

        Logger.log(Me).Info("Open Assessment called for : " & fileName)

        ' The check runs before any teardown, so a rejected file leaves the currently loaded
        ' assessment as it was.
        If (Not checkAssessmentFile(fileName)) Then
            Return
        End If

        ' Clears the changed-values and converted-message flags before the new assessment is
        ' deserialized.
        CurrentAssessmentUserValueChanged = False
        AssessmentVersionConverter.ShowConvertedMsg = False
        SetMouseWaiting()
        ' The status bar and wait cursor started here are reset in the Finally blocks below, so
        ' they are cleared even when the helper throws.
        UseStatusBar(0, 100, 10)
        IncreaseStatusBar(1)
        SetStatusBarText(My.Resources.Resources.statusDeserializingQuestionnaires)
        'Cleanup the Info Notes Pane if an assessment was loaded before
        With MainWindow
            .FillinContent.PicInfoNotesPane.Visible = False
            .PrepareContent.picDescription.Visible = False
            .FillinContent.PicInfoNotesPane.Controls.Clear()
        End With

        ' The previous assessment's process objects are disposed and QTOAssessment is cleared
        ' before the helper assigns the new one.
        If (QTOCurrentProcess IsNot Nothing) Then
            QTOCurrentProcess.Dispose()
        End If

        If (QTOPreviewProcess IsNot Nothing) Then
            QTOPreviewProcess.Dispose()
        End If

        QTOAssessment = Nothing
        IncreaseStatusBar(1)

        If (Not String.IsNullOrEmpty(fileName)) Then
            ' In debug mode exceptions from the helper propagate to the caller after cleanup.
            ' Otherwise only InvalidOperationException and NullReferenceException are caught and
            ' shown as error boxes; other types still propagate.
            If (IsDebugMode) Then
                Try
                    loadAssessmentHelper(fileName)
                Finally
                    ResetStatusBar()
                    SetStatusBarText("")
                    SetMouseNormal()
                End Try
            Else
                Try
                    loadAssessmentHelper(fileName)
                Catch iex As InvalidOperationException
                    MessageBoxes.showErrorMessageBox(iex.Message)
                Catch ex As NullReferenceException
                    ' The exception's own message is overwritten by the generic loading-error
                    ' text.
                    Dim exceptionText As String = ex.Message
                    exceptionText = My.Resources.Resources.msgErrorAnyErrorOnLoadingAssessment
                    MessageBoxes.showErrorMessageBox(exceptionText)
                Finally
                    ResetStatusBar()
                    SetStatusBarText("")
                    SetMouseNormal()
                End Try
            End If
        End If

        ' The rule checker group is shown and initialized only when a valid rule file exists and
        ' the feature is activated. If the file is valid but the feature is not activated, the
        ' group's visibility is left unchanged.
        If (CheckIfQuestionnaireContainsValidRuleFile()) Then
            If (ActivationFeatures.FeatureRuleChecking) Then
                With MainWindow
                    .ribbonGroupRuleChecker.Visible = True
                    .initializeNewRuleCheckerGui(True)
                    .UpdateRuleCheckerGUI(False)
                End With
            End If
        Else
            MainWindow.ribbonGroupRuleChecker.Visible = False
            MainWindow.UpdateRuleCheckerGUI(False)
        End If


        Dim flexGridPrepare As C1.Win.C1FlexGrid.C1FlexGrid = MainWindow.PrepareContent.FlexGridAllPrepare
        Dim flexGridCategory As C1.Win.C1FlexGrid.C1FlexGrid = MainWindow.PrepareContent.FlexGridCategoryPrepare

        ' The InstancesNumber column on both prepare grids is editable only when CheckForInstances
        ' returns True.
        If (Not CheckForInstances()) Then
            flexGridPrepare.Cols("InstancesNumber").AllowEditing = False
            flexGridCategory.Cols("InstancesNumber").AllowEditing = False
        Else
            flexGridPrepare.Cols("InstancesNumber").AllowEditing = True
            flexGridCategory.Cols("InstancesNumber").AllowEditing = True
        End If

        ' Boilerplate toolboxes are initialized only when the feature is activated; otherwise they
        ' are just updated with False.
        If (ActivationFeatures.FeatureCanUseBoilerPlatesDocList) Then
            MainWindow.initializeNewToolBoxBoilerplates(True)
            MainWindow.updateNewToolBoxBoilerplates(True)
        Else
            MainWindow.updateNewToolBoxBoilerplates(False)
        End If

        ' The search tab is hidden after every load.
        MainWindow.C1DockingTabPageSearch.TabVisible = False
        Logger.log(Me).Info("Open Assessment finished.")
    End Sub

    ''' <summary>
    ''' Helper method of loadAssessment for check if debug mode is enabled
    ''' </summary>
    ''' <param name="fileName">the file path of the questionnaire file</param>
    Private Sub loadAssessmentHelper(ByVal fileName As String)
        'load assessment from file
        QTOAssessment = CType(deserializeFromXML(fileName, New CurrentQuestAssessment, True),
                       CurrentQuestAssessment)
        IncreaseStatusBar(1)
        RulesOperator.RulesAvailableInXml = QTOAssessment.AssessmentRules
        RulesOperator.SpecificEnvironments = QTOAssessment.SpecificRuleEnvironments

        AssessmentVersionConverter.convertAssessment(Me) 'checks if converting is necessary
        ' The path is assigned only after convertAssessment has run.
        QTOAssessment.AssessmentPath = fileName

        MainWindowGui.setInitialAssessmentLanguage()
        setAssessmentFileNameAdvanced()

        Dim maxCapLevel As String = ""
        maxCapLevel = QTOAssessment.UserData.MaxCapabilityLevel
        Logger.log(Me).Debug("maxCapLevel from user data: " & maxCapLevel)
        ' The maximum capability level is saved only when the user data carries one.
        If (Not String.IsNullOrEmpty(maxCapLevel)) Then
            SaveMaxCL(maxCapLevel)
        End If
        initializeGlobalControls()
        ' Applies the font size identifier currently selected for Notes to all user fields of the
        ' new assessment.
        NotesDescFontSizes.replaceAllUserFieldsFontSize(
            NotesDescFontSizes.getFontSizeIdentifierByCurrentValue(
                MainWindowDependent.NotesDescFontSizes.FontSizeSelector.Notes,
                MainWindowDependent.NotesDescFontSizes.FontSizeIdentifier.Current), QTOAssessment)
        ' The original process and GQ orders are recorded before all processes are marked for
        ' assessment and counted.
        defineOriginalProcessOrder()
        defineOriginalGQOrder()
        setAllProcessesToAssess()
        IncreaseStatusBar(1)

        'Calculate amount processes in assessment
        CalculateAmountProcessesInAssessment()

        IncreaseStatusBar(1)
        addToRecentFileList(fileName)
        ' The first status bar phase ends here, and a second, shorter phase starts for the
        ' assessment settings.
        ResetStatusBar()
        SetStatusBarText("")

        DefineAssessmentGuiSettings()
        UseStatusBar(0, 40, 10)

        SetStatusBarText(My.Resources.Resources.statusSetAssessmentSettings)
        ProcessesInAssessmentChanged()

        FlexGridGui.resetFillInTrees()
        FlexGridGui.resetChartsTree()

        IncreaseStatusBar(1)
        Dim procNr As String = QTOSortedProcesses.Item(1)

        Dim procName As String
        ' The fill-in pane opens the first remembered process when one is stored and otherwise the
        ' first process to assess. The preview uses the first sorted process.
        If (String.IsNullOrEmpty(QTOUserSettings.LastProcesses(0))) Then
            procName = QTOAllProcessesToAssess.Item(1)
        Else
            procName = QTOUserSettings.LastProcesses(0)
        End If

        IncreaseStatusBar(1)
        LoadCurrentFillInProcess(procName)

        ' A linear scan selects the first fill-in row whose processId equals procName. If no row
        ' matches, the selection is unchanged. Any exception is only logged at debug level, so a
        ' failed selection does not stop loading.
        Try
            For i As Integer = 0 To MainWindow.FillinContent.FlexGridAllFillin.Rows.Count - 1
                If (CStr(MainWindow.FillinContent.FlexGridAllFillin.Item(i, "processId")) = procName) Then
                    MainWindow.FillinContent.FlexGridAllFillin.Row = i
                    MainWindow.FillinContent.FlexGridAllFillin.RowSel = i
                    Exit For
                End If
            Next
        Catch ex As Exception
            Logger.log(Me).Debug("Could not select right entry in the fillinpane")
        End Try


        IncreaseStatusBar(1)
        LoadCurrentPreviewProcess(procNr)

        IncreaseStatusBar(1)
        ' A stored tab index is converted with CInt. A non-numeric value throws, and that
        ' exception leaves the helper.
        If (String.IsNullOrEmpty(QTOUserSettings.LastTabs(0))) Then
            MainWindow.ribbonMain.SelectedTabIndex = 0
        Else
            MainWindow.ribbonMain.SelectedTabIndex = CInt(QTOUserSettings.LastTabs(0))
        End If


        ' A fresh charting engine is created for every loaded assessment.
        QTOChartingEngine = Nothing
        QTOChartingEngine = New QuestChartingEngine(Me)
        IncreaseStatusBar(1)
        MainWindowGui.hidePicBackGround()

        MainWindowGui.updateHelpProviderKeyv2(MainWindow, MainWindow.CurrentContent)

        ' The window title uses the file name without folder or extension; for example, a path
        ' ending in "audit.qst" gives "audit".
        MainWindowGui.setToolnameInWindow(Path.GetFileNameWithoutExtension(fileName), False)
        MainWindowGui.enableAssessmentSavingAndClosing(True)

        loadDocumentList(True)


        ' Loading always ends on the step 1 tab with the prepare content shown, and only then is
        ' the content enabled.
        MainWindow.ribbonMain.SelectedTab = MainWindow.ribbonTabStep1
        MainWindow.setContent(MainWindow.PrepareContent)
        assessmentStepsTabChangedv2(MainWindow.CurrentContent)
        MainWindow.EnableContent()

    End Sub

    ''' <summary>
    ''' Does nothing when no assessment is loaded. With the dialog, Yes saves first, and a cancelled
    ''' or aborted save stops the close. Cancel stops the close, while any other answer closes
    ''' without saving.
    ''' </summary>
    Public Sub CloseAssessment(ByVal showSaveAssessmentDialog As Boolean) _
        Implements IQuestToolOperator.CloseAssessment

        If (QTOAssessment Is Nothing) Then
            Return
        End If

        If (showSaveAssessmentDialog) Then
            Select Case showSaveFileMessageBox()
                Case DialogResult.Yes
                    Select Case SaveAssessment()
                        Case DialogResult.OK
                            Logger.log(Me).Debug("saved")
                        Case DialogResult.Cancel, DialogResult.Abort
                            Logger.log(Me).Debug("save cancelled")
                            Return
                    End Select
                Case DialogResult.Cancel
                    Return
            End Select
        End If

        CurrentAssessmentUserValueChanged = False
        AssessmentVersionConverter.ShowConvertedMsg = False


        ' Content is disabled before the teardown starts.
        MainWindow.DisableContent()
        MainWindow.ribbonMain.SelectedTab = MainWindow.ribbonTabStep1

        'Cleanup the Info Notes Pane if an assessment was loaded before
        With MainWindow
            .FillinContent.PicInfoNotesPane.Visible = False
            .PrepareContent.picDescription.Visible = False
            .FillinContent.PicInfoNotesPane.Controls.Clear()
        End With

        'Dispose the sliders in the Fillin tab...
        Dim numOfSliders As Integer = QTOAssessment.GlobalAssessmentSettings.Sliders.Slider.Count
        ' Each slider control is looked up by its SliderId in the fill-in panel. A missing key
        ' gives Nothing, and that slider is skipped.
        For i As Integer = 0 To numOfSliders - 1

            'Try getting the reference of an instance of the control
            Dim sliderProperty As Torrelio.QuestTool.Assessment.GlobalSettings.ISlider = QTOAssessment.GlobalAssessmentSettings.Sliders.Slider(i)
            Dim sender As SliderControl = CType(MainWindow.FillinContent.pnlFillin.Controls(sliderProperty.SliderId), SliderControl)
            'Dispose the instance
            If (sender IsNot Nothing) Then
                sender.Visible = False
                sender.Dispose()
            End If
        Next

        'Wait for a running backup...
        If (Not IsNothing(BackupAssessmentThread)) Then
            ' Busy-waits on the calling thread until the backup thread ends, so a running backup
            ' finishes before the assessment reference is cleared.
            While BackupAssessmentThread.IsAlive()
                'nothing, just wait...
            End While
        End If

        QTOAssessment = Nothing

        ' Only QTOCurrentProcess is disposed and set to Nothing here.
        If (QTOCurrentProcess IsNot Nothing) Then
            QTOCurrentProcess.Dispose()
            QTOCurrentProcess = Nothing
        End If

        ' Collection is forced only when useTheGCCollectorCall is set; the two timestamps bracket
        ' the call.
        If (useTheGCCollectorCall) Then
            Logger.log(Me).Debug("vor GC: " + System.DateTime.Now.Second.ToString() + ":" + System.DateTime.Now.Millisecond.ToString())
            GC.Collect()
            Logger.log(Me).Debug("nach GC: " & System.DateTime.Now.Second.ToString() + ":" + System.DateTime.Now.Millisecond.ToString())
        End If

        ' The navigation trees, help key and window title are reset to the no-assessment state.
        FlexGridGui.initializeNavigationTrees()

        MainWindowGui.updateHelpProviderKeyv2(MainWindow, Nothing)
        MainWindowGui.setToolnameInWindow("", False)
        MainWindow.ribbonMain.SelectedTab = MainWindow.ribbonTabStep1

        FillInGui.FillInExpanded = False

        'Disable the combo box for assessment language.
        MainWindow.ribbonComboBoxPrepareAssessmentLanguage.Enabled = False
        ' The assessment language combo boxes on both ribbons stay disabled until another
        ' assessment is loaded.
        MainWindow.ribbonComboBoxFillinAssessmentLanguage.Enabled = False

        ' The doc link check runs for each boilerplate toolbox instance that exists.
        If (Not (IsNothing(ToolBoxDocListBoilerPlates))) Then
            ToolBoxDocListBoilerPlates.checkDocLinksThread()
        End If
        If (Not (IsNothing(ToolBoxDocListBoilerPlatesForC1DockingTab))) Then
            ToolBoxDocListBoilerPlatesForC1DockingTab.checkDocLinksThread()
        End If

        ' The background picture is shown again and saving and closing are disabled, the reverse
        ' of what the load helper does.
        MainWindowGui.showPicBackGround()
        MainWindowGui.enableAssessmentSavingAndClosing(False)

    End Sub

#End Region

End Class
