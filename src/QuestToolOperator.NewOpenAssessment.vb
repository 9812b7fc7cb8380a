' Manages the start of a new assessment and the opening of a saved one, along with the checks and
' calculations those flows rely on. The shared state is QTOAssessment, the current and preview
' processes, the sorted process lists and MainWindow. A new assessment is built by
' newAssessmentHelper, which must run only after the old assessment is closed and its process
' views disposed. Process ratings average the percent entries of the capability dimension's
' process attributes from the user data, and the rated check reads the same entries. Before a file
' is accepted, the version, master-key and tool-name checks compare its parts with the running
' application and the registration data, throwing when they fail.
Imports System.IO
Imports System.IO.File
Imports System.Reflection
Imports Torrelio.QuestTool.Logging.Logger
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.AssessmentFilesInfo
Imports Torrelio.QuestTool.Assessment.AssessmentCharts
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Exceptions
Imports Torrelio.QuestTool.FileImportExport
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Utils
Imports Torrelio.QuestTool.RuleChecking
Imports System.Diagnostics
Imports Torrelio.QuestTool.ChartingEngine
Imports Torrelio.QuestTool.Print
Imports Torrelio.Activation
Imports Torrelio.TicketSender
Partial Public Class QuestToolOperator
    Implements IQuestToolOperator

#Region " Constants"
#End Region

#Region " Member fields for QuestToolOperator object"

#End Region

#Region "Calculate process percent rating"

    'Calucate the percent rating of a process and the number of rated processes with entries and save them in the user data
    Private Sub calulateProcessPercentRating()

        ' Averages only the process attributes with a non-empty percent entry, so unrated
        ' attributes neither count nor pull the result down. For example, entries "50", "" and
        ' "100" give a sum of 150 over 2 entries, and "75" is saved as RatingPercentP.
        Dim nrProWithEntry As Integer = 0
        Dim sumAllPercents As Double = 0

        'Collect all PA in the current process and their entries
        Dim processToWorkWith As Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.Process
        processToWorkWith = CType(QTOAssessment.StandardTextsPD.Processes.Item(QTOCurrentProcess.ProcessId), StandardTextsProcessDimension.Process)

        Dim allPaEntriesInProcess As Torrelio.QuestTool.Assessment.UserInput.AssessedProcessEntry
        ' Each process attribute is looked up in this entry under "ratingPercentPractice;" plus
        ' its id, so the entry must hold a user value for every attribute; a missing one gives
        ' Nothing and the TextValue read fails.
        allPaEntriesInProcess = CType(QTOAssessment.UserData.UserDataListProcesses.Item(processToWorkWith.ProcessId), UserInput.AssessedProcessEntry)

        Dim dePaPair As DictionaryEntry
        For Each dePaPair In QTOAssessment.StandardTextsCD.ProcessAttributes

            '1. Process
            Dim currentProcessAttribute As StandardTextsCapabilityDimension.ProcessAttrib = CType(dePaPair.Value, StandardTextsCapabilityDimension.ProcessAttrib)
            Dim strPaIdPercentP As String = "ratingPercentPractice;" + currentProcessAttribute.ProcessAttribId
            Dim currentPaAreaEntryPercentP As UserInput.UserValue = CType(allPaEntriesInProcess.ProcessUserValues _
                .Item(strPaIdPercentP), UserInput.UserValue)

            '2. Calculation
            If Not String.IsNullOrEmpty(currentPaAreaEntryPercentP.TextValue) Then
                'Set the number of rated processes and give the result to a user value
                sumAllPercents += CType(currentPaAreaEntryPercentP.TextValue, Double)
                nrProWithEntry += 1
            End If
        Next

        ' With no rated attribute, the rating is emptied and answered is set to "0", so clearing
        ' every entry also erases a previously saved average.
        If nrProWithEntry = 0 Then
            SaveCurrentProcessUserValue("RatingPercentP", "")
            SaveCurrentProcessUserValue("answered", "0")
        Else
            'Calculate the percent rating and give the result to a user value
            Dim resulatPP As Double = sumAllPercents / nrProWithEntry
            ' CStr and the CType parse above both follow the current culture, so the stored text
            ' round-trips only under the same culture.
            SaveCurrentProcessUserValue("RatingPercentP", CStr(resulatPP))
            SaveCurrentProcessUserValue("answered", "1")
        End If

    End Sub

    ''' <summary>
    ''' Does the same averaging for any process given by id and writes through SaveProcessUserValue,
    ''' so the result goes to that process rather than to the one currently loaded.
    ''' </summary>
    Private Sub calulateProcessPercentRating(processId As String)

        Dim nrProWithEntry As Integer = 0
        Dim sumAllPercents As Double = 0

        'Collect all PA in the current process and their entries
        Dim processToWorkWith As Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.Process
        processToWorkWith = CType(QTOAssessment.StandardTextsPD.Processes.Item(processId), StandardTextsProcessDimension.Process)

        Dim allPaEntriesInProcess As Torrelio.QuestTool.Assessment.UserInput.AssessedProcessEntry
        allPaEntriesInProcess = CType(QTOAssessment.UserData.UserDataListProcesses.Item(processToWorkWith.ProcessId), UserInput.AssessedProcessEntry)

        Dim dePaPair As DictionaryEntry
        For Each dePaPair In QTOAssessment.StandardTextsCD.ProcessAttributes

            '1. Process
            Dim currentProcessAttribute As StandardTextsCapabilityDimension.ProcessAttrib = CType(dePaPair.Value, StandardTextsCapabilityDimension.ProcessAttrib)
            Dim strPaIdPercentP As String = "ratingPercentPractice;" + currentProcessAttribute.ProcessAttribId
            Dim currentPaAreaEntryPercentP As UserInput.UserValue = CType(allPaEntriesInProcess.ProcessUserValues _
                .Item(strPaIdPercentP), UserInput.UserValue)

            '2. Calculation
            If Not String.IsNullOrEmpty(currentPaAreaEntryPercentP.TextValue) Then
                'Set the number of rated processes and give the result to a user value
                sumAllPercents += CType(currentPaAreaEntryPercentP.TextValue, Double)
                nrProWithEntry += 1
            End If
        Next

        If nrProWithEntry = 0 Then
            SaveProcessUserValue(processId, "RatingPercentP", "")
            SaveProcessUserValue(processId, "answered", "0")
        Else
            'Calculate the percent rating and give the result to a user value
            Dim resulatPP As Double = sumAllPercents / nrProWithEntry
            SaveProcessUserValue(processId, "RatingPercentP", CStr(resulatPP))
            SaveProcessUserValue(processId, "answered", "1")
        End If

    End Sub

#End Region

#Region "Hierarchy routines"
    ''' <summary>
    ''' Searches every hierarchy whose acronym text or id equals hierarchyId, and more than one can
    ''' match. It returns True at the first contained element whose ElementId equals processId, and
    ''' False when no matching hierarchy lists the process.
    ''' </summary>
    Public Function CheckIfProcessInHierarchy(processId As String, hierarchyId As String) As Boolean Implements IQuestToolOperator.CheckIfProcessInHierarchy

        Dim counter As Integer = 0
        'Loop through all hierarchies
        For counter = 0 To Assessment.StandardTextsPD.HierarchiesList.Hierarchy.Count - 1
            Dim currentHierarchy As Hierarchy = CType(Assessment.StandardTextsPD.HierarchiesList.Hierarchy.Item(counter), Hierarchy)

            'Get the hierarchy acronym
            Dim currentHierarchyAcronym As String = GetHierarchyText(currentHierarchy, "Acronym")

            'If an acronym or the id is equal to the input id, look through the contained processes
            If currentHierarchyAcronym = hierarchyId Or currentHierarchy.HierarchieId = hierarchyId Then
                Dim processCounter As Integer

                For processCounter = 0 To currentHierarchy.ContainedElements.HierarchyElements.Count - 1
                    Dim currentProcess As HierarchyElement

                    'Get every process
                    currentProcess = CType(currentHierarchy.ContainedElements.HierarchyElements.Item(processCounter), HierarchyElement)
                    Dim currentHierarchyProcessId As String = currentProcess.ElementId

                    'Check if process is in this hierarchy
                    If processId = currentHierarchyProcessId Then
                        Return True
                    End If
                Next
            End If

        Next

        Return False

    End Function

    'Check if at least one process attribute of the process has a percent rating
    Public Function CheckIfProcessIsRated(processId As String) As Boolean Implements IQuestToolOperator.CheckIfProcessIsRated

        ' Unlike the averaging, an entry counts here only if it parses to a value of zero or more,
        ' so "-1" leaves the process unrated. The method returns as soon as one qualifying
        ' attribute is found.
        Dim isRated As Boolean = False

        Dim processToWorkWith As Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.Process
        processToWorkWith = CType(QTOAssessment.StandardTextsPD.Processes.Item(processId), StandardTextsProcessDimension.Process)

        Dim allPaEntriesInProcess As Torrelio.QuestTool.Assessment.UserInput.AssessedProcessEntry
        allPaEntriesInProcess = CType(QTOAssessment.UserData.UserDataListProcesses.Item(processToWorkWith.ProcessId), UserInput.AssessedProcessEntry)

        Dim dePaPair As DictionaryEntry
        For Each dePaPair In QTOAssessment.StandardTextsCD.ProcessAttributes

            Dim currentProcessAttribute As StandardTextsCapabilityDimension.ProcessAttrib = CType(dePaPair.Value, StandardTextsCapabilityDimension.ProcessAttrib)
            Dim strPaIdPercentP As String = "ratingPercentPractice;" + currentProcessAttribute.ProcessAttribId
            Dim currentPaAreaEntryPercentP As UserInput.UserValue = CType(allPaEntriesInProcess.ProcessUserValues _
                .Item(strPaIdPercentP), UserInput.UserValue)

            If Not String.IsNullOrEmpty(currentPaAreaEntryPercentP.TextValue) AndAlso CType(currentPaAreaEntryPercentP.TextValue, Double) >= 0 Then
                isRated = True
                Return isRated
            End If
        Next

        Return isRated

    End Function

#End Region

#Region " Methods to handle assessments"

    Public Sub NewAssessment() Implements IQuestToolOperator.NewAssessment
        If Not QTOAssessment Is Nothing Then
            ' Yes saves first, and a cancelled or aborted save stops the whole new-assessment
            ' request; No falls through and closes without saving.
            Select Case showSaveFileMessageBox()
                Case Windows.Forms.DialogResult.Yes
                    Select Case Me.SaveAssessment()
                        Case DialogResult.Cancel, DialogResult.Abort
                            Me.log.Debug("save cancelled")
                            Exit Sub
                        Case DialogResult.OK
                            Me.log.Debug("saved")
                            'nothing to do
                    End Select
                Case DialogResult.Cancel
                    Exit Sub
            End Select
            CloseAssessment(False)
            MainWindow.Refresh()
        End If
        ' The new assessment starts with no pending changes and no conversion message shown.
        CurrentAssessmentUserValueChanged = False
        AssessmentVersionConverter.ShowConvertedMsg = False
        SetMouseWaiting()
        ' The process views are disposed before QTOAssessment is dropped, so no view outlives the
        ' assessment it displays.
        If QTOCurrentProcess IsNot Nothing Then QTOCurrentProcess.Dispose()
        If QTOPreviewProcess IsNot Nothing Then QTOPreviewProcess.Dispose()

        QTOAssessment = Nothing


        ' In debug mode, exceptions from the helper propagate to the caller, while the status bar
        ' and cursor are still restored. Otherwise only InvalidOperationException and
        ' NullReferenceException are caught and shown as messages.
        If IsDebugMode Then
            Try
                newAssessmentHelper()
            Finally
                ResetStatusBar()
                SetStatusBarText("")
                SetMouseNormal()
            End Try
        Else
            Try
                ' A master tool whose questionnaire folder is still the default path refuses to
                ' build an assessment and only shows an information message.
                If QuestToolConstants.IsMasterTool AndAlso AssessmentConfiguration.CurrentQuestionnaireFolder =
                    PathConstants.Instance.DefaultQuestionnairePath Then
                    showInfoMessageBox(My.Resources.msgNoQuestionnaire)
                Else
                    newAssessmentHelper()
                End If
            Catch ex As InvalidOperationException
                showErrorMessageBox(ex.Message)
            Catch ex As NullReferenceException
                Dim msg As String = ex.Message
                ' The exception's own text is replaced by the generic questionnaire-loading
                ' message.
                msg = My.Resources.msgErrorAnyErrorOnLoadingQuestionnaire
                showErrorMessageBox(msg)
            Finally
                ResetStatusBar()
                SetStatusBarText("")
                SetMouseNormal()
            End Try
        End If

        ' Outside debug mode, this step and the GUI steps below also run after the helper exits
        ' early or after an error message.
        If MainWindow.LoadSelectedProcessesFromFile Then
            LoadProcessesFromFile()
        End If

        ' The rules parsed for the previous questionnaire are cleared before the new
        ' questionnaire's rule file is tried.
        RulesOperator.RulesAvailableInXml.Clear()
        ''Check for Rules file in Questionnaire folder
        If CheckIfQuestionnaireContainsValidRuleFile() Then

            ''Show Rule-checking GUI elements
            If ActivationFeatures.FeatureRuleChecking Then
                ' The rule-checker group is shown only when the rule file parses and the feature
                ' is activated; with a valid file but the feature off, the group's visibility is
                ' left unchanged.
                MainWindow.ribbonGroupRuleChecker.Visible = True
                MainWindow.initializeNewRuleCheckerGui(True)
                MainWindow.UpdateRuleCheckerGUI(False)
            End If
        Else
            MainWindow.ribbonGroupRuleChecker.Visible = False
            MainWindow.UpdateRuleCheckerGUI(False)
        End If
        If ActivationFeatures.FeatureCanUseBoilerPlatesDocList Then
            MainWindow.initializeNewToolBoxBoilerplates(True)
            MainWindow.updateNewToolBoxBoilerplates(True)
        Else
            MainWindow.initializeNewToolBoxBoilerplates(False)
            MainWindow.updateNewToolBoxBoilerplates(False)
        End If
        ' The search tab is hidden again for every new assessment.
        MainWindow.C1DockingTabPageSearch.TabVisible = False
    End Sub

    Private Function CheckIfQuestionnaireContainsValidRuleFile() As Boolean Implements IQuestToolOperator.CheckIfQuestionnaireContainsValidRuleFile
        Return RulesOperator.TryParseXMLRuleFile(AssessmentConfiguration.QuestionnaireFileRules)
    End Function

    ''' <summary>
    ''' Reads a '#'-delimited file and turns the text before the first ';' in its second field into
    ''' process and base-practice ids. For example, "X.5.BP3" gives process
    ''' "&lt;UserDataId&gt;.P005" (5 formatted as "000"), base practice "BP03" ("BP3" minus two
    ''' characters, formatted as "00"), and the key "&lt;UserDataId&gt;.P005.BP03".
    ''' </summary>
    Private Sub LoadProcessesFromFile()

        Dim openFileDialog As New OpenFileDialog
        openFileDialog.Filter = "Alle kompatiblen Dateien|*.csv"
        Dim result As DialogResult
        Dim filePath As String = ""

        Dim strPId As String
        Dim strBpId As String

        Dim procBoilerID As New SortedList
        Dim formatProc As String = "000"
        Dim formatBP As String = "00"


        result = openFileDialog.ShowDialog()

        Select Case result
            Case DialogResult.OK
                filePath = openFileDialog.FileName

                Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(filePath)
                MyReader.TextFieldType = FileIO.FieldType.Delimited
                MyReader.SetDelimiters("#")
                Dim currentRow As String()

                'Loop through all fields in the file.
                'If any lines are corrupt, report an error and continue parsing. 
                While Not MyReader.EndOfData
                    Try
                        currentRow = MyReader.ReadFields()
                        ' Rows with fewer than two fields are ignored.
                        If currentRow.Length >= 2 Then
                            strPId = Me.Assessment.UserData.UserDataId + ".P" + Convert.ToInt16(currentRow(1).Split(";"c)(0).Split("."c)(1)).ToString(formatProc)
                            strBpId = "BP" + Convert.ToInt16(currentRow(1).Split(";"c)(0).Split("."c)(2).Remove(0, 2)).ToString(formatBP)
                            ' Only malformed lines are caught and skipped. A repeated key, a
                            ' non-numeric number or a field with fewer than three dot-separated
                            ' parts raises an exception out of this method.
                            procBoilerID.Add(strPId + "." + strBpId, strBpId)
                        End If
                    Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                        MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                    End Try
                End While
                End Using

                ' Removing a key that is not present leaves the SortedList unchanged.
                procBoilerID.Remove("Faktor")

                ' The processes the file does not name are unselected, the ones it names selected,
                ' both through the prepare grid's own check box, so that every view follows.
                For Each processId As String In QTOSortedProcesses.Values
                    SelectProcessesFromFileinNewAssessment(processId, C1.Win.C1FlexGrid.CheckEnum.Unchecked)
                Next
                For Each key As String In procBoilerID.Keys
                    ' Cutting the key at its last '.' drops the ".BPnn" part to leave the process
                    ' id, so a process named by several base practices is checked once for each of
                    ' them.
                    SelectProcessesFromFileinNewAssessment(key.Remove(key.LastIndexOf("."c)))
                Next
                ' The navigation trees are refreshed once, after every check change has been
                ' saved.
                FlexGridGui.updatePrepareNavigationTrees(True)

            Case DialogResult.Cancel, DialogResult.Abort
                Exit Sub

        End Select


    End Sub


    ''' <summary>
    ''' Every row whose column 3 text equals processID has its column 0 check box set and is then
    ''' saved, with the grid's current row moved to it first.
    ''' </summary>
    Private Sub SelectProcessesFromFileinNewAssessment(processID As String, Optional check As C1.Win.C1FlexGrid.CheckEnum = C1.Win.C1FlexGrid.CheckEnum.Checked)

        Dim flexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        flexGrid = MainWindow.PrepareContent.FlexGridAllPrepare

        ' Checks (or unchecks) the process's row and saves it as the grid's own check box does.
        For row As Integer = 0 To flexGrid.Rows.Count - 1
            If CStr(flexGrid.Item(row, 3)) = processID Then
                flexGrid.Row = row
                flexGrid.SetCellCheck(row, 0, check)
                FlexGridGui.saveProcessUserValue(flexGrid, New C1.Win.C1FlexGrid.RowColEventArgs(row, 0))
            End If
        Next
    End Sub
    Private Sub newAssessmentHelper()
        Me.log.Info("New Assessment called ...")

        Me.log.Debug("Checking assessment file ...")
        ' When the file check fails, the helper returns before any assessment object exists, so
        ' QTOAssessment stays Nothing.
        If Not checkAssessmentFile(NEW_QUESTIONNAIRE_STRING) Then Exit Sub

        ' The assessment object must exist before loadNewQuestionnaires, which fills the
        ' questionnaire into it.
        QTOAssessment = New CurrentQuestAssessment

        Me.log.Debug("loading the questionnaire ....")
        'initializes all gui elements
        loadNewQuestionnaires()
        testAfterLoadNewQuestionnaires()

        Me.log.Debug("Set initial assessment language ...")
        MainWindowGui.setInitialAssessmentLanguage()

        Me.log.Debug("init controls ...")
        initializeGlobalControls()

        ' The process and GQ orders are defined before the assessment order, the process count and
        ' the GUI settings that depend on them.
        defineOriginalProcessOrder()
        defineOriginalGQOrder()
        defineInitialAssessmentOrder()

        CalculateAmountProcessesInAssessment()

        DefineAssessmentGuiSettings()

        ' Both lists must hold an entry at 1. The preview shows the first process overall and the
        ' fill-in view shows the first process to assess, which can be different processes.
        Dim firstProcessInAssessment As String = QTOSortedProcesses.Item(1)
        Dim firstProcessToAssessInAssessment As String = QTOAllProcessesToAssess.Item(1)

        LoadCurrentPreviewProcess(firstProcessInAssessment)

        LoadCurrentFillInProcess(firstProcessToAssessInAssessment)

        QTOChartingEngine = New QuestChartingEngine(Me)

        MainWindowGui.hidePicBackGround()

        MainWindowGui.updateHelpProviderKeyv2(MainWindow, MainWindow.PrepareContent.pnlPrepare)

        MainWindowGui.setToolnameInWindow(My.Resources.newAssessment, False)
        MainWindowGui.enableAssessmentSavingAndClosing(True)

        loadDocumentList(True)

        MainWindow.ribbonMain.SelectedTab = MainWindow.ribbonTabStep1

        MainWindow.setContent(MainWindow.PrepareContent)

        ' The step change is raised only after the Prepare content has been set as current, and
        ' the content is enabled last.
        assessmentStepsTabChangedv2(MainWindow.CurrentContent)
        MainWindow.EnableContent()

        Me.log.Info("New Assessment finished.")
    End Sub

    Public Sub OpenAssessment() Implements IQuestToolOperator.OpenAssessment

        ' Follows the same save prompt as NewAssessment, but the old assessment is closed only
        ' after a file has been chosen; cancelling the dialog keeps it open, even if it was just
        ' saved.
        If Not QTOAssessment Is Nothing Then
            Select Case showSaveFileMessageBox()
                Case Windows.Forms.DialogResult.Yes
                    Select Case Me.SaveAssessment()
                        Case DialogResult.Cancel, DialogResult.Abort
                            Me.log.Debug("saving cancelled")
                            Exit Sub
                        Case DialogResult.OK
                            Me.log.Debug("saved")
                            'nothing to do
                    End Select
                Case Windows.Forms.DialogResult.No
                    'nothing to do
                Case Windows.Forms.DialogResult.Cancel
                    Exit Sub
            End Select
        End If

        'provide dialog to choose file:
        Dim openFileDialog As New OpenFileDialog
        Dim open_file_extension As String = ""
        If IsDebugMode Then
            ' Debug mode lists files with any extension; otherwise only the configured assessment
            ' extension is offered.
            open_file_extension = "*"
        Else
            open_file_extension = Me.ToolSettings.AssessmentFileExtension
        End If
        openFileDialog.Filter = "Assessment files (*." + open_file_extension + ")|*." + open_file_extension
        Dim result As DialogResult

        Dim filePath As String = ""
        result = openFileDialog.ShowDialog()

        Select Case result
            Case DialogResult.OK
                CloseAssessment(False)
                MainWindow.Refresh()
                filePath = openFileDialog.FileName
                LoadAssessment(filePath)
            Case DialogResult.Cancel, DialogResult.Abort
                Exit Sub
        End Select
    End Sub


    ' check min tool version 
    Private Sub checkMinToolVersion(ByRef assessment As Torrelio.QuestTool.Assessment.AssessmentFilesInfo.QuestAssessment, fileNameToShow As String)
        ' Collects the highest MinToolVersion over fifteen assessment parts, skipping empty ones,
        ' and throws InvalidVersionException when it exceeds the running version. For example,
        ' parts declaring "2.1.0" and "2.3.0" with the application at 2.2.0 fail. If no part
        ' declares a version, or the running version starts with either prefix in the condition,
        ' nothing is checked.
        Dim minRequiredVersion As Version = Nothing

        rememberHigherToolVersion(minRequiredVersion, assessment.GlobalAssessmentSettings.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.LayoutAreasPD.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.LayoutAreasCD.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.LayoutAreasGQ.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.FixTexts.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.SpecificTextFieldsPD.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.SpecificTextFieldsCD.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.UserFields.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.LayoutDefinitionPD.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.LayoutDefinitionCD.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.LayoutDefinitionGQ.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.StandardTextsPD.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.StandardTextsCD.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.UserData.MinToolVersion)
        rememberHigherToolVersion(minRequiredVersion, assessment.AssessmentCharts.MinToolVersion)

        If Not IsNothing(minRequiredVersion) And Not (My.Application.Info.Version.ToString.StartsWith("1.2.9") Or My.Application.Info.Version.ToString.StartsWith("1.3.0")) Then
            If minRequiredVersion.CompareTo(My.Application.Info.Version) > 0 Then
                Dim isNewQuest As Boolean = False
                Dim msg As String
                ' The message names the file for an opened assessment; for a new questionnaire,
                ' the required version fills both placeholders.
                If Not fileNameToShow.Equals(NEW_QUESTIONNAIRE_STRING) Then
                    msg = My.Resources.exceptionInvalidVersion
                    msg = String.Format(msg, fileNameToShow, minRequiredVersion.ToString)
                Else
                    msg = My.Resources.exceptionInvalidQuestionnaire
                    msg = String.Format(msg, minRequiredVersion.ToString, minRequiredVersion.ToString)
                End If
                Throw New InvalidVersionException(msg)

            Else
                Dim messageGiven = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rejects the file when the assessment, its user data, its registered master keys or the key
    ''' list is missing, when the registration's company or user name is empty, or when no key
    ''' matches both names exactly. The message differs for a new questionnaire and an opened file.
    ''' </summary>
    Private Sub checkMasterKeys(ByRef assessment As Torrelio.QuestTool.Assessment.AssessmentFilesInfo.QuestAssessment, isNewFile As Boolean)
        Dim msg = My.Resources.msgErrorUnauthorizedMasterFile
        If isNewFile Then msg = My.Resources.msgErrorUnauthorizedMasterQuest

        Dim exUnAuth As Exception = New UnauthorizedMasterException(msg)
        'If Any of the file parts below are nothing then it means that the version of this file is bellow 1.2.3, so it should be rejected
        If Not IsNothing(assessment) Then
            If IsNothing(assessment.UserData) Then
                Throw exUnAuth
            Else
                If IsNothing(assessment.UserData.RegisteredMasterKeys) Then
                    Throw exUnAuth
                Else
                    If IsNothing(assessment.UserData.RegisteredMasterKeys.MasterKeyList) Then Throw exUnAuth
                End If
            End If
        Else
            Throw exUnAuth
        End If
        Dim curCompName As String = RegistrationInformation.Instance.CompanyName
        Dim curUserName As String = RegistrationInformation.Instance.UserName

        If String.IsNullOrEmpty(curCompName) OrElse String.IsNullOrEmpty(curUserName) Then
            Throw exUnAuth
        End If

        Dim is_registered_master As Boolean = False
        For Each one_master In assessment.UserData.RegisteredMasterKeys.MasterKeyList
            ' String.Equals compares case-sensitively, so names differing only in case do not
            ' match.
            If curCompName.Equals(one_master.CompanyName) AndAlso curUserName.Equals(one_master.UserName) Then
                is_registered_master = True
                Exit For
            End If
        Next
        If Not is_registered_master Then
            Throw exUnAuth
        End If
        exUnAuth = Nothing
    End Sub


    ''' <summary>
    ''' Keeps in highestVersion the larger of it and the parsed string, and empty strings are
    ''' ignored. Version compares components numerically, so "2.10" beats a remembered 2.1 because
    ''' minor 10 is greater than 1. A string that Version cannot parse throws here.
    ''' </summary>
    Private Sub rememberHigherToolVersion(ByRef highestVersion As Version, versionStringToCheck As String)
        If String.IsNullOrEmpty(versionStringToCheck) Then Return

        Dim rememberedVersionOfToolToOpenAssessment As Version
        rememberedVersionOfToolToOpenAssessment = New Version(versionStringToCheck)

        If IsNothing(highestVersion) Then
            highestVersion = rememberedVersionOfToolToOpenAssessment
        Else
            If rememberedVersionOfToolToOpenAssessment.CompareTo(highestVersion) > 0 Then
                highestVersion = rememberedVersionOfToolToOpenAssessment
            End If
        End If
    End Sub

    '' Check tool name depends on whether mintoolversion is empty or not
    Private Sub checkToolName(assPartFile As Torrelio.QuestTool.Assessment.IAssessmentPart, forceToolAssemblyCheck As Boolean)
        ' A part with an empty MinToolVersion skips the assembly check unless
        ' forceToolAssemblyCheck is set. Otherwise ToolAssemblyName must be non-empty and equal
        ' the running assembly's name, or InvalidAssessmentException is thrown.
        Dim isNotprocessed As Boolean = False
        If Not IsNothing(assPartFile) AndAlso String.IsNullOrEmpty(assPartFile.MinToolVersion) Then
            Dim messageGiven As Boolean = False
            isNotprocessed = True
        End If
        If Not isNotprocessed Or forceToolAssemblyCheck Then
            If Not String.IsNullOrEmpty(assPartFile.ToolAssemblyName) Then
                If Not assPartFile.ToolAssemblyName.Equals(My.Application.Info.AssemblyName) Then
                    Throw New InvalidAssessmentException(My.Resources.exceptionInvalidFile)
                End If
            Else
                Throw New InvalidAssessmentException(My.Resources.exceptionInvalidFile)
            End If
        End If
    End Sub

#End Region

End Class
