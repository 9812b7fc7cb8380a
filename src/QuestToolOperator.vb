' Loads and stores the operator's configuration and user data: tool settings and report mapping
' data from the initialization files, per-user settings from the current user's registry, and
' boiler plates and document lists through deserializeFromXML and serializeObject.
' loadBoilerPlates reads its file path from UserSettings, whose BoilerPlatesPath LoadUserSettings
' builds from the registry or a default. saveDocumentList and getDocumentList share
' Assessment.UserData.DocumentList and use the unencrypted mode only for names ending in .xml.
' Tool settings without design settings make the application exit, while failed boiler plate or
' document list loads are logged and yield empty objects. setNewGuiLanguage resolves the interface
' language through exact, two-letter and en-GB stages, and UpdateGQSpecificEnvironments copies
' rule-check flags into general-question answers.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Collections.Generic
Imports System.ComponentModel
Imports Torrelio.QuestTool.Assessment.DocumentList
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms
Imports System.Collections
Imports Torrelio.QuestTool.RuleChecking
Imports Torrelio.QuestTool.Logging

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator

    Private Const INT_paddingOffset As Integer = 8

    Private Const STR_ResetValue As String = "-1"
    Private Const NEW_QUESTIONNAIRE_STRING As String = "New Questionnaire"

    ''' <summary>
    ''' setNewGuiLanguage reads QTOToolSettings for its final fallback, and
    ''' UpdateGQSpecificEnvironments writes into QTOAssessment's general-question answers.
    ''' </summary>
    Private QTOToolSettings As Torrelio.QuestTool.ToolSettings.QuestToolSettings
    Private QTOAssessment As Torrelio.QuestTool.Assessment.CurrentQuestAssessment
    Private QTOUserSettings As Torrelio.QuestTool.ToolSettings.UserSettings
    Private QTOReportMappingData As Torrelio.QuestTool.Reporting.ReportMappingData

    ''' <summary>
    ''' The process that is currently to be filled in.
    ''' </summary>
    Private QTOCurrentProcess As Torrelio.QuestTool.GuiParsing.CurrentFillInProcess
    Private QTOAdvancedPracticesList1 As List(Of Torrelio.QuestTool.Assessment.AdvancedPractices02.AdvancedPractice)
    Private actualGPitemId As String

    Private QTOPreviewProcess As Torrelio.QuestTool.GuiParsing.CurrentPreviewProcess
    Private QTOsortedProcessAttributes As SortedList
    Private QTOChartingEngine As Torrelio.QuestTool.ChartingEngine.QuestChartingEngine
    Private QTODictPath As String
    Private QTOBackupAssessmentThread As Threading.Thread

    Private QTOReportGenerator As Torrelio.QuestTool.Reporting.ReportGenerator

    ''' <summary>
    ''' The logger of this operator (Me.log); log(x) gives the logger of x, as Logger.log does.
    ''' </summary>
    Private Overloads Function log() As log4net.ILog
        Return Logger.log(Me)
    End Function
    Private Overloads Function log(ByVal loggedObject As Object) As log4net.ILog
        Return Logger.log(loggedObject)
    End Function

    Private pMergeOperator As Torrelio.QuestTool.Merging.MergeOperator
    Public ReadOnly Property MergeOperator As Torrelio.QuestTool.Merging.MergeOperator Implements IQuestToolOperator.MergeOperator
        Get
            ' The merge operator is created on the first read and given this operator; every later
            ' read returns that same instance.
            If IsNothing(pMergeOperator) Then
                pMergeOperator = New Torrelio.QuestTool.Merging.MergeOperator(Me)
            End If
            Return pMergeOperator
        End Get
    End Property


    Private pBoilerPlates As Torrelio.QuestTool.BoilerPlates.BoilerPlates
    Private pIsDemoMode As Boolean
    Private _CurrentSecondScreenProcess As Torrelio.QuestTool.GuiParsing.CurrentSecondScreenProcess

    ''' <summary>
    ''' Reads and writes the pIsDemoMode field directly; setting it does nothing else.
    ''' </summary>
    Public Property IsDebugMode As Boolean Implements IQuestToolOperator.IsDebugMode
        Get
            Return pIsDemoMode
        End Get
        Set(value As Boolean)
            pIsDemoMode = value
        End Set
    End Property

    Public Function LoadToolSettings() As Torrelio.QuestTool.ToolSettings.QuestToolSettings Implements IQuestToolOperator.LoadToolSettings

        Dim settings As New Torrelio.QuestTool.ToolSettings.QuestToolSettings
        ' Deserialization runs outside the Try, so an exception it throws reaches the caller; only
        ' a NullReferenceException from the font step below is handled.
        settings = DirectCast(deserializeFromXML(AssessmentConfiguration.QuestToolInitializationFile, settings, True), Torrelio.QuestTool.ToolSettings.QuestToolSettings)

        ' If deserialization gave Nothing or a settings object without DesignSettings, reading the
        ' font settings raises NullReferenceException. CInt rounds a fractional size to the
        ' nearest whole number, with halves going to the even number, so 11.5 becomes 12 and 10.5
        ' becomes 10.
        Try
            'create Font from font settings
            Torrelio.QuestTool.ToolSettings.ToolConfiguration.ToolFont = New System.Drawing.Font(settings.DesignSettings.ToolFontStyle, CInt(settings.DesignSettings.ToolFontSize), FontStyle.Regular)
            ' The main window is given the same Font object that ToolConfiguration.ToolFont now
            ' holds, so both refer to one instance.
            MainWindow.Font = Torrelio.QuestTool.ToolSettings.ToolConfiguration.ToolFont
            Return settings
        Catch ex As NullReferenceException
            Dim errMessage As String = My.Resources.msgErrorNoDesignOrLanguageSettings01 & AssessmentConfiguration.QuestToolInitializationFile & My.Resources.msgErrorNoDesignOrLanguageSettings02
            showErrorMessageBox(errMessage)
            ' Application.Exit only asks the message loops to close and then returns, so this
            ' method still returns Nothing and callers must handle that.
            Application.Exit()
            Return Nothing
        End Try

    End Function

    Public Function getBoilerPlates(path As String) As Torrelio.QuestTool.BoilerPlates.BoilerPlates Implements IQuestToolOperator.getBoilerPlates
        Dim loadedBoilerPlates As New Torrelio.QuestTool.BoilerPlates.BoilerPlates
        ' On any exception the assignment is skipped, so the caller gets the empty BoilerPlates
        ' created above instead of Nothing; a deserializer that returns Nothing without throwing
        ' passes Nothing through.
        Try
            loadedBoilerPlates = DirectCast(deserializeFromXML(path, loadedBoilerPlates, True), Torrelio.QuestTool.BoilerPlates.BoilerPlates)
        Catch ex As Exception
            ' The failure is logged only at Debug level and without the path, so a missing file
            ' and a corrupt file look the same in the log.
            Logger.log(Me).Debug("Could not load boiler plates list in getBoilerPlates")
        End Try
        Return loadedBoilerPlates
    End Function

    Public Sub loadBoilerPlates() Implements IQuestToolOperator.loadBoilerPlates
        ' The path comes from UserSettings.BoilerPlatesPath, which LoadUserSettings fills from the
        ' registry or with ApplicationDataPath followed by
        ' AssessmentConfiguration.BoilerPlatesFile.
        BoilerPlates = getBoilerPlates(UserSettings.BoilerPlatesPath)
        ' Guards against a Nothing result. The list is then sorted in place by Id ascending, so
        ' callers see the same order whatever order the file had.
        If Not IsNothing(BoilerPlates) Then
            BoilerPlates.BoilerPlatesList.Sort(New Torrelio.QuestTool.BoilerPlates.BoilerPlateComparer(Torrelio.QuestTool.BoilerPlates.BoilerPlateComparer.PropToSort.Id, System.Windows.Forms.SortOrder.Ascending))
        End If
    End Sub

    Public Sub saveBoilerPlates(boilerPlates As List(Of Torrelio.QuestTool.BoilerPlates.BoilerPlate), path As String) Implements IQuestToolOperator.saveBoilerPlates
        ' The container is created only when none exists; its fresh empty list is replaced on the
        ' next line by the caller's list.
        If IsNothing(Me.BoilerPlates) Then
            Me.BoilerPlates = New Torrelio.QuestTool.BoilerPlates.BoilerPlates
            Me.BoilerPlates.BoilerPlatesList = New List(Of Torrelio.QuestTool.BoilerPlates.BoilerPlate)
        End If
        Me.BoilerPlates.BoilerPlatesList = boilerPlates
        ' Written with the third argument True, the value that saveDocumentList passes as encrypt;
        ' the target is the caller's path, which need not be UserSettings.BoilerPlatesPath.
        serializeObject(path, Me.BoilerPlates, True)
    End Sub

    Public Sub saveDocumentList(documentList As List(Of DocumentListEntry), path As String) Implements IQuestToolOperator.saveDocumentList
        Dim isUserFile As Boolean = False
        ' Both containers are created when missing, so the assignment below always has a
        ' DocumentList to write into.
        If IsNothing(Assessment.UserData.DocumentList) Then
            Assessment.UserData.DocumentList = New Torrelio.QuestTool.Assessment.DocumentList.DocumentList
        End If
        If IsNothing(Assessment.UserData.DocumentList.DocumentListEntries) Then
            Assessment.UserData.DocumentList.DocumentListEntries = New List(Of DocumentListEntry)
        End If
        Assessment.UserData.DocumentList.DocumentListEntries = documentList
        ' A non-empty path writes the list to disk. An empty path only marks the assessment as
        ' changed, leaving the list in Assessment.UserData.DocumentList. Writing a file does not
        ' set that flag.
        If Not String.IsNullOrEmpty(path) Then
            Dim encrypt = True
            ' The check is case-sensitive: list.xml is written unencrypted, while list.XML or
            ' list.dat takes the encrypted path.
            If path.EndsWith(".xml") Then
                encrypt = False
            End If
            serializeObject(path, Assessment.UserData.DocumentList, encrypt)
        Else
            CurrentAssessmentUserValueChanged = True
        End If
    End Sub
    Public Sub saveDocumentList(documentList As List(Of DocumentListEntry)) Implements IQuestToolOperator.saveDocumentList
        ' Passes an empty path, which takes the flag-only branch of the overload above.
        saveDocumentList(documentList, "")
    End Sub

    Public Function getDocumentList(path As String) As List(Of DocumentListEntry) Implements IQuestToolOperator.getDocumentList
        Dim docList As New Torrelio.QuestTool.Assessment.DocumentList.DocumentList
        Try
            ' Follows the same rule as saveDocumentList, so a file is read in the mode it was
            ' written in: only a name ending in lowercase .xml is read unencrypted.
            Dim encrypt = True
            If path.EndsWith(".xml") Then
                encrypt = False
            End If
            docList = DirectCast(deserializeFromXML(path, docList, encrypt), Torrelio.QuestTool.Assessment.DocumentList.DocumentList)
        Catch ex As Exception
            Logger.log(Me).Debug("Could not load document list from file: " & path)
        End Try
        ' The assessment's list is replaced even when loading failed, so a failed load discards
        ' the list it held before; the returned entries belong to the new object.
        Assessment.UserData.DocumentList = docList
        Return Assessment.UserData.DocumentList.DocumentListEntries
    End Function



    Public Function LoadUserSettings() As Torrelio.QuestTool.ToolSettings.UserSettings Implements IQuestToolOperator.LoadUserSettings


        Dim newUserSettings As New Torrelio.QuestTool.ToolSettings.UserSettings
        Dim homePath As String

        newUserSettings.LogOnName = getRegKeyCurrentUser("Software\Microsoft\Windows\CurrentVersion\Explorer", "Logon User Name", "Unknown User")

        homePath = ""
        homePath = Torrelio.QuestTool.Constants.PathConstants.Instance().getMyLocalAppDataPath()
        newUserSettings.ApplicationDataPath = homePath

        ' homePath is joined to Backup without a separator, so getMyLocalAppDataPath must return a
        ' path ending in one; C:\Data\ gives C:\Data\Backup.
        newUserSettings.BackupPath = homePath & "Backup"
        ' Creation errors are swallowed, so BackupPath may name a folder that does not exist, and
        ' code that writes backups must cope with that.
        If Not Directory.Exists(newUserSettings.BackupPath) Then
            Try
                Directory.CreateDirectory(newUserSettings.BackupPath)
            Catch ex As Exception
            End Try

        End If
        ' The number of backup files is fixed at 4 and is not read from the registry.
        newUserSettings.BackupFileAmount = 4

        ' Every setting below follows one rule: getRegKeyCurrentUser returns the stored text, or
        ' the given default when the key or value is missing. Most settings are kept as strings
        ' and converted by the code that uses them.
        newUserSettings.GuiLanguage = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyGuiLanguage, "en-GB")
        newUserSettings.ChartingAxis = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyChartsAxis, "horizontal")
        newUserSettings.ChartsShow3D = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyChartsShow3D, "False")
        newUserSettings.ChartsUseAliasAsHeader = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyUseAliasAsHeader, "False")
        newUserSettings.ChartingOnlyToMaxCL = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyChartingOnlyToMaxCL, "True")


        newUserSettings.ChartsShowFilled = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyChartsShowFilled, "False")
        newUserSettings.ChartsShowValues = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyChartsShowValues, "")
        newUserSettings.RatingType = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyRatingType, RegistryName.ValueStepScale)
        ' Read after GuiLanguage because its default is the GUI language just loaded; with no
        ' spelling entry and a GUI language of de-DE, spelling becomes de-DE.
        newUserSettings.SpellingLanguage = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeySpellingLanguage, newUserSettings.GuiLanguage)
        newUserSettings.NotesIntensity = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyNoticeIntensity, "2")
        newUserSettings.DescriptionIntensity = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyDescriptionIntensity, "0")
        newUserSettings.MaxAssessedCapabilityLevel = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyMaxCL, "5")
        newUserSettings.WordIsVisible = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyWordIsVisible, "False")
        newUserSettings.ExcelIsVisible = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyExcelIsVisible, "False")
        newUserSettings.EnableMacrosForWord = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyEnableMacrosForWord, "True")
        newUserSettings.FormatNotesAsUserValue = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyFormatNotesAsUserValue, "False")
        newUserSettings.NotesToolBarMenuAlignment = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyNotesToolBarMenuAlignment, "True")

        newUserSettings.DescriptionFontSize = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyDescriptionFontSize, "0")
        newUserSettings.NotesFontSize = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyNotesFontSize, "0")

        newUserSettings.ShowSplitScreen = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyShowSplitScreen, "False")

        newUserSettings.ShowAcronymForFQDCharts = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyShowAcronymForFQDCharts, "True")
        newUserSettings.CheckDocLinks = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyCheckDocLinks, "True")

        newUserSettings.ControlObjectiveBackgroundColor = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyControlObjectiveBackgroundColor, Constants.QuestToolConstants.CONTROL_OBJECTIVE_BACKGROUND_COLOR)
        newUserSettings.WaveProcessBackgroundColor = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyWaveProcessBackgroundColor, Constants.QuestToolConstants.WAVE_PROCESS_BACKGROUND_COLOR)

        ' The default textbox colour is turned into comma-separated decimal R,G,B text, so a
        ' colour with components 255, 255 and 200 becomes 255,255,200.
        Dim settingStdTextBoxColor As String = Torrelio.QuestTool.TorrelioTextbox.Constants.TorrelioTextBoxConstants.STD_USERFIELD_COLOR.R.ToString() & "," & Torrelio.QuestTool.TorrelioTextbox.Constants.TorrelioTextBoxConstants.STD_USERFIELD_COLOR.G.ToString() & "," & Torrelio.QuestTool.TorrelioTextbox.Constants.TorrelioTextBoxConstants.STD_USERFIELD_COLOR.B.ToString()
        newUserSettings.StandardTextBoxColor = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyStandardTextBoxColor, settingStdTextBoxColor)
        newUserSettings.FixedColorForNotes = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyFixedColorForNotes, "False")
        newUserSettings.RatingCalculation = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyRatingCalculation, RegistryName.ValueDirectRating)
        newUserSettings.ReportingShowValues = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyChartsShowValues, "")
        Dim keyName As String = ""
        Dim lastFileName As String
        Dim lastProcess As String
        Dim lastTab As String
        ' Ten recent slots, numbered 0 to 9, live under the recent subkey. For each slot the file
        ' name, process and tab are appended to three lists in the same order, so the entries
        ' added at one position describe one slot. Missing values add empty strings, which keeps
        ' the slots aligned.
        Dim subPath As String = RegistryName.Path & "\recent"
        For i As Integer = 0 To 10 - 1
            keyName = RegistryName.KeyLastFileName & CStr(i)
            lastFileName = getRegKeyCurrentUser(subPath, keyName, "")
            newUserSettings.RecentFiles.Add(lastFileName)
            keyName = RegistryName.KeyLastProcess & CStr(i)
            lastProcess = getRegKeyCurrentUser(subPath, keyName, "")
            newUserSettings.LastProcesses.Add(lastProcess)
            keyName = RegistryName.KeyLastTab & CStr(i)
            lastTab = getRegKeyCurrentUser(subPath, keyName, "")
            newUserSettings.LastTabs.Add(lastTab)
        Next



        Dim regPath As String
        ' Cleared so that the list holds only what the registry currently contains.
        newUserSettings.QuestionnairePaths.Clear()

        regPath = RegistryName.PathQuestionnaires
        ' OpenSubKey returns Nothing when the questionnaires key does not exist, and the list then
        ' stays empty.
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regPath)

        If (Not (key) Is Nothing) Then
            ' Each subkey is one questionnaire entry. Its name is used only to build the path, and
            ' the entry's name, path and default flag are read from values inside it.
            For Each name As String In key.GetSubKeyNames()
                Dim questItemName As String
                Dim questItemPath As String
                Dim questItemIsDefault As String
                questItemName = getRegKeyCurrentUser(regPath & "\" & name, RegistryName.KeyQuestPathName, "")
                questItemPath = getRegKeyCurrentUser(regPath & "\" & name, RegistryName.KeyQuestPathPath, "")
                questItemIsDefault = getRegKeyCurrentUser(regPath & "\" & name, RegistryName.KeyQuestPathIsDefault, "False")
                Dim newQuestPath = New Torrelio.QuestTool.ToolSettings.QuestPathItem()
                newQuestPath.Name = questItemName
                newQuestPath.Path = questItemPath
                ' CBool accepts True or False in any letter case, and numeric text too, with 0
                ' giving False. Other text, such as yes, throws InvalidCastException and stops the
                ' load.
                newQuestPath.IsDefault = CBool(questItemIsDefault)

                newUserSettings.QuestionnairePaths.Add(newQuestPath)
            Next
            ' Closed only after the loop, because the loop works through subkey names taken from
            ' this open key.
            key.Close()
        End If

        newUserSettings.WindowPosition = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyWindowPosition, "center")
        newUserSettings.WindowState = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyWindowState, "0")

        newUserSettings.ShowTrackBarDisplaySettings = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyShowTrackBarDisplaySettings, "True")
        newUserSettings.FillInExpanded = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyFillInExpanded, "False")

        newUserSettings.ReportIncludeChartsLegend = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyReportIncludeChartsLegend, "False")
        newUserSettings.ReportIncludeNotes = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyReportIncludeNotes, "True")
        newUserSettings.ReportUseStandardSequence = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyReportUseStandardSequence, "True")
        newUserSettings.SecondScreenSplitMode = getRegKeyCurrentUser(RegistryName.Path, RegistryName.SecondScreenSplitMode, RegistryName.ValueSecondScreenSplitModeNone)
        newUserSettings.WindowVisualStyle = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyWindowVisualStyle, "Windows7")
        newUserSettings.BoilerPlatesDocListExpanded = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyBoilerPlatesDocLinkExpanded, "False")
        newUserSettings.BoilerPlatesDocListWidth = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyBoilerPlatesDocLinkWidth, "200")

        newUserSettings.SearchThisProcess = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeySearchThisProcess, "True")
        newUserSettings.SearchAllProcesses = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeySearchAllProcesses, "False")
        newUserSettings.SearchPAM = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeySearchPAM, "True")
        newUserSettings.SearchDocList = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeySearchDocList, "True")
        newUserSettings.SearchNotes = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeySearchNotes, "True")

        ' Merge options live in a subkey of the main path. Boolean and integer options are
        ' converted here, so a stored value that CBool or CInt cannot read throws at load time.
        ' The priority, scope and selected tab stay strings, and their enum defaults are written
        ' as member names through ToString.
        newUserSettings.Merging.PathToFile = getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyPathToFile, "")
        newUserSettings.Merging.PrefixCurrent = getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyPrefixCurrent, "")
        newUserSettings.Merging.PrefixMergeFile = getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyPrefixMergeFile, "")
        newUserSettings.Merging.IncludeRatings = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeRatings, "False"))
        newUserSettings.Merging.IncludeNotes = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeNotes, "False"))
        newUserSettings.Merging.CombineNotes = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyCombineNotes, "False"))
        newUserSettings.Merging.AppendPrefixToNotes = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyAppendPrefixToNotes, "False"))

        newUserSettings.Merging.IncludeInspections = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeInspections, "False"))
        newUserSettings.Merging.IncludeAttributeRating = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeAttributeRating, "False"))

        newUserSettings.Merging.OnlyWhenFirstIsEmpty = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyOnlyWhenFirstIsEmpty, "False"))
        newUserSettings.Merging.PriorityAutoMerge = getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyPriortyAutomaticMerge, Torrelio.QuestTool.Merging.MergeOptions.Priorities.CurrentQuestionnaire.ToString())
        newUserSettings.Merging.AppendValuesToFirstProcess = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyAppendValuesToFirstProcess, "True"))
        newUserSettings.Merging.WhatToMergeAutomatic = CInt(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyWhatToMergeAutomatic, "0"))
        newUserSettings.Merging.IncludeGeneralQuestionsAutomatic = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeGeneralQuestionsAutomatic, "False"))
        newUserSettings.Merging.IncludeChartingValuesAutomatic = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeChartingValuesAutomatic, "False"))

        newUserSettings.Merging.StepByStepScope = getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyStepByStepScope, Torrelio.QuestTool.Merging.MergeOptions.MergeStepByStepScopes.AllUserFields.ToString())
        newUserSettings.Merging.WhatToMergeStepByStep = CInt(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyWhatToMergeStepByStep, "0"))
        newUserSettings.Merging.IncludeGeneralQuestionsStepByStep = CBool(getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeGeneralQuestionsStepByStep, "False"))

        newUserSettings.Merging.SelectedTab = getRegKeyCurrentUser(RegistryName.Path & RegistryMergeName.MergeSubPath, RegistryMergeName.KeySelectedTab, "automatic")
        ' The default path is the application-data path followed directly by the file name from
        ' AssessmentConfiguration.
        Dim defaultBoilerPlates As String = newUserSettings.ApplicationDataPath & AssessmentConfiguration.BoilerPlatesFile
        newUserSettings.BoilerPlatesPath = getRegKeyCurrentUser(RegistryName.Path, RegistryName.KeyBoilerPlatesPath, defaultBoilerPlates)

        ' Proxy values are read from a separate registry path, and each defaults to empty text.
        newUserSettings.ProxyFormUserSettings.Address = getRegKeyCurrentUser(RegistryName.PathProxyForm, Torrelio.QuestTool.ToolSettings.ProxyFormUserSettings.KEY_ADDRESS, "")
        newUserSettings.ProxyFormUserSettings.Port = getRegKeyCurrentUser(RegistryName.PathProxyForm, Torrelio.QuestTool.ToolSettings.ProxyFormUserSettings.KEY_PORT, "")
        newUserSettings.ProxyFormUserSettings.UserName = getRegKeyCurrentUser(RegistryName.PathProxyForm, Torrelio.QuestTool.ToolSettings.ProxyFormUserSettings.KEY_USER_NAME, "")
        newUserSettings.ProxyFormUserSettings.Password = getRegKeyCurrentUser(RegistryName.PathProxyForm, Torrelio.QuestTool.ToolSettings.ProxyFormUserSettings.KEY_PASSWORD, "")
        newUserSettings.ProxyFormUserSettings.Domain = getRegKeyCurrentUser(RegistryName.PathProxyForm, Torrelio.QuestTool.ToolSettings.ProxyFormUserSettings.KEY_DOMAIN, "")
        Return newUserSettings

    End Function

    Public Function LoadReportMappingData() As Torrelio.QuestTool.Reporting.ReportMappingData Implements IQuestToolOperator.LoadReportMappingData

        Dim mappingData As New Torrelio.QuestTool.Reporting.ReportMappingData
        ' Read with the same third argument True as the tool settings file; whatever the
        ' deserializer returns, including Nothing, is returned to the caller.
        mappingData = DirectCast(deserializeFromXML(AssessmentConfiguration.QuestToolReportMappingDataFile, mappingData, True), Torrelio.QuestTool.Reporting.ReportMappingData)

        Try
            Return mappingData
        Catch ex As NullReferenceException
            Dim errMessage As String = My.Resources.msgErrorNoDesignOrLanguageSettings01 & AssessmentConfiguration.QuestToolInitializationFile & My.Resources.msgErrorNoDesignOrLanguageSettings02
            showErrorMessageBox(errMessage)
            Application.Exit()
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Opens the key read-only on each call and closes it afterwards. The default is used when the
    ''' key is absent or the named value is missing; a value that exists but is empty returns empty
    ''' text, not the default. CStr turns a stored DWORD into decimal text, so 1 becomes "1".
    ''' </summary>
    Private Shared Function getRegKeyCurrentUser(registryPath As String, keyname As String, defaultValueIfempty As String) As String
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(registryPath)
        Dim retVal As String
        If reg Is Nothing Then
            retVal = defaultValueIfempty
        Else
            retVal = CStr(reg.GetValue(keyname, defaultValueIfempty))
            reg.Close()
        End If
        Return retVal
    End Function


    Public Sub setNewGuiLanguage(languageId As String) Implements IQuestToolOperator.setNewGuiLanguage
        ' Cleared first so that each later stage can test for Nothing to see whether an earlier
        ' stage found a match.
        Torrelio.QuestTool.ToolSettings.ToolConfiguration.CurrentToolLanguage = Nothing
        ' Stage one looks for an entry whose GuiLanguageId equals languageId exactly, with case
        ' taken into account.
        For Each x As Torrelio.QuestTool.Languages.GuiLanguage In DirectCast(ToolSettings.GuiLanguages, Hashtable).Values
            If x.GuiLanguageId.Equals(languageId) Then
                Torrelio.QuestTool.ToolSettings.ToolConfiguration.CurrentToolLanguage = x
                Exit For
            End If
        Next
        If IsNothing(Torrelio.QuestTool.ToolSettings.ToolConfiguration.CurrentToolLanguage) Then
            ' Stage two compares two-letter ISO language codes. CultureInfo throws
            ' CultureNotFoundException for a culture name it does not know, and this method does
            ' not catch it.
            Dim languageShortId As String = New CultureInfo(languageId).TwoLetterISOLanguageName
            ' Copying into a SortedList keyed by id makes the choice predictable. If de-AT has no
            ' exact match and entries de-CH and de-DE both carry short id de, de-CH wins because
            ' it sorts first. Two entries with the same id would make Add throw.
            Dim organizedLanguages As New SortedList(Of String, Torrelio.QuestTool.Languages.GuiLanguage)
            For Each language As Torrelio.QuestTool.Languages.GuiLanguage In DirectCast(ToolSettings.GuiLanguages, Hashtable).Values
                organizedLanguages.Add(language.GuiLanguageId, language)
            Next
            For Each language As Torrelio.QuestTool.Languages.GuiLanguage In organizedLanguages.Values
                If language.GuiLanguageShortId.Equals(languageShortId) Then
                    Torrelio.QuestTool.ToolSettings.ToolConfiguration.CurrentToolLanguage = language
                    Exit For
                End If
            Next
        End If
        If IsNothing(Torrelio.QuestTool.ToolSettings.ToolConfiguration.CurrentToolLanguage) Then
            ' Stage three falls back to the en-GB entry. If QTOToolSettings has none, DirectCast
            ' of Nothing leaves the current language as Nothing.
            Torrelio.QuestTool.ToolSettings.ToolConfiguration.CurrentToolLanguage = DirectCast(DirectCast(QTOToolSettings.GuiLanguages, Hashtable).Item("en-GB"), Torrelio.QuestTool.Languages.GuiLanguage)
        End If

        ' The GUI texts are refreshed only after the language is settled, so they are redrawn once
        ' with the final choice.
        MainWindowGui.updateGuiTexts()
    End Sub

    Public Sub UpdateGQSpecificEnvironments() Implements IQuestToolOperator.UpdateGQSpecificEnvironments
        ' The order of these six ids matters: each id's position is its index into
        ' RulesOperator.SpecificEnvironments, so the two must stay in step.
        Dim allSpecificEnvironments As New List(Of String)(New String() {"GQAAChkMBD", "GQAAChkAGL", "GQAAChkDist", "GQAAChk3rd", "GQAAChkPLS", "GQAAChkAPP"})
        ' Requiring more than 5 means at least six flags, one per id; with fewer flags, no answer
        ' is changed.
        If RulesOperator.SpecificEnvironments.Length > 5 Then
            ' Only the first GQuserValues entry is updated; any other entries keep their values.
            Dim gqAnswers = DirectCast(QTOAssessment.UserData.UserDataListGQ.GQuserValues(0), Torrelio.QuestTool.Assessment.UserInput.GQuserValues)
            For Each specificEnv As String In allSpecificEnvironments
                ' Matching uses Contains, so every key that includes the id is written, not only
                ' an equal key. With flag index 2 True, each key containing the third id gets "1".
                ' Option Strict On requires each flag to be Boolean for the If below.
                For Each value In gqAnswers.UserValueListEntry
                    If CType(value, Torrelio.QuestTool.Assessment.UserInput.UserValueListEntry).Key.Contains(specificEnv) Then
                        ' A ticked environment is stored as "1", an unticked one as "0".
                        CType(value, Torrelio.QuestTool.Assessment.UserInput.UserValueListEntry).Value.TextValue =
                            If(RulesOperator.SpecificEnvironments(allSpecificEnvironments.IndexOf(specificEnv)), "1", "0")
                    End If
                Next
            Next
        End If
    End Sub

End Class
