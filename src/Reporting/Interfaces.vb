' Declares interfaces only, with no behavior of their own. IReportProcess extends ICurrentProcess,
' so a report process exposes the layout areas plus two pairs of layout string and parsed layout
' node. IQuestToolOperator is the broad contract for opening, filling in, saving, charting and
' reporting on an assessment, and IGuiLanguage describes one interface language. The implementing
' classes decide the order of use and the shared state. The interfaces fix only names, overload
' sets, parameter types and the nested report-type and fill-in-progress enums, which callers
' qualify through IQuestToolOperator.
Imports System.Threading
Imports C1.Win.C1Chart
Imports System.Windows.Forms

Namespace Reporting
''' <summary>
''' Implementers must also supply LayoutAreas from ICurrentProcess, so any IReportProcess can be
''' passed wherever an ICurrentProcess is expected.
''' </summary>
Public Interface IReportProcess
    Inherits GuiParsing.ICurrentProcess

    Property ProcessId() As String
    ''' <summary>
    ''' LayoutString and RootNode are independent settable properties, and nothing in the contract
    ''' ties the node to the string. A caller that changes one must set the other itself if both are
    ''' to match, and the same holds for the Weltadex pair below.
    ''' </summary>
    Property LayoutString() As String
    Property RootNode() As GuiParsing.LayoutNode
    Property WeltadexLayoutString() As String
    Property WeltadexNode() As GuiParsing.LayoutNode

End Interface
End Namespace

''' <summary>
''' Declared outside any Namespace block, so this interface lives directly in the project's root
''' namespace, unlike the Reporting, Languages and GuiParsing interfaces around it.
''' </summary>
Public Interface IQuestToolOperator

    Property CurrentSecondScreenProcess() As GuiParsing.CurrentSecondScreenProcess
    Sub loadCurrentSecondScreenProcess(ByVal picBox1 As PictureBox, ByVal picBox2 As PictureBox, ByVal splitShown As Boolean)

#Region "properties"
    Property ToolSettings As ToolSettings.QuestToolSettings
    Property IsDebugMode As Boolean
    Property Assessment As Assessment.CurrentQuestAssessment
    Property UserSettings As ToolSettings.UserSettings
    Property BoilerPlates As BoilerPlates.BoilerPlates
    Property ReportMappingData As Reporting.ReportMappingData
    Property CurrentProcess As GuiParsing.CurrentFillInProcess
    ''' <summary>
    ''' These three lists are read-only references, so callers cannot swap a list but can still add
    ''' or remove its entries. SortedList keeps the Int32 keys in ascending order and throws
    ''' ArgumentException when a duplicate key is added.
    ''' </summary>
    ReadOnly Property SortedProcesses As Generic.SortedList(Of Int32, String)
    ReadOnly Property SortedGQs As Generic.SortedList(Of Int32, String)
    ReadOnly Property AllProcessesToAssess As Generic.SortedList(Of Int32, String)
    Property CurrentPreviewProcess As GuiParsing.CurrentPreviewProcess
    Property UserDictionaryPath As String
    ''' <summary>
    ''' is set true if every attribute for each practice and GQ in the assessment is answered.
    ''' </summary>
    Property AllFilledOut As Boolean
    Property CurrentfillinGQrow As Integer
    Property ChartingEngine As ChartingEngine.QuestChartingEngine
    ''' <summary>
    ''' Read-only, so callers can observe the backup Thread, for example through IsAlive or Join,
    ''' but cannot replace it. This is the member that needs the System.Threading import.
    ''' </summary>
    ReadOnly Property BackupAssessmentThread As Thread
    Property CurrentAssessmentUserValueChanged As Boolean
    Property CurrentFillInProcessToDisplayIsVisible As Boolean
    Property CurrentPreviewProcessToDisplayIsVisible As Boolean
    ReadOnly Property ReportGenerator As Reporting.ReportGenerator
    ReadOnly Property MergeOperator As Merging.MergeOperator
#End Region

#Region "load/switch elements"

    Sub UpdateGQSpecificEnvironments()

#Region "Charts"
    Sub ResetChart()
    ''' <summary>
    ''' Chartobject is a C1Chart from the C1.Win.C1Chart import and is supplied by the caller along
    ''' with the layout and data ids.
    ''' </summary>
    Sub DisplayChart(ByVal LayoutId As String, ByVal DataId As String, ByVal Chartobject As C1Chart)
#End Region

#Region "Assessment"
    Sub CloseAssessment(ByVal showSaveAssessmentDialog As Boolean)
    Sub ResetAssessmentOrder()
    Sub ChangeAssessmentOrder(ByVal oldProcessId As String, ByVal assessmentOrder As Integer, ByVal direction As Integer)
    Sub ProcessesInAssessmentChanged()
    Sub CalculateAmountProcessesInAssessment()
#End Region

#Region "CurrentProcess"

    Sub LoadCurrentPreviewProcess(ByVal processId As String)
    Sub LoadCurrentPreviewGQ(ByVal GQname As String)
    Sub SetNewNodeProperties(ByVal whichNode As String)

#End Region

    Sub saveAttributeRating(ByVal sliderId As String, ByVal sliderValue As String)

    Sub OpenAssessment()
    Sub NewAssessment()
    Sub LoadAssessment(ByVal fileName As String)
    Sub LoadCurrentFillInProcess(ByVal processId As String)
    Sub LoadCurrentFillGQ(ByVal GQname As String)
    Sub SaveRecentFilesList()
    Sub setNewGuiLanguage(ByVal languageId As String)
    Sub SaveProcessAttributeUserValue(ByVal fieldId As String, ByVal value As String, ByVal sliderId As String)
    ''' <summary>
    ''' Same as the three-argument overload but with an explicit processId; the shorter form leaves
    ''' the choice of process to the implementation.
    ''' </summary>
    Sub SaveProcessAttributeUserValue(ByVal fieldId As String, ByVal value As String, ByVal sliderId As String, ByVal processId As String)
    Sub ResetPracticeRatings(ByVal sliderId As String)
    Sub ResetCheckBoxRatings(ByVal processId As String)
    Sub SaveCurrentProcessUserValue(ByVal fieldId As String, ByVal value As String)
    Sub SaveProcessUserValue(ByVal processId As String, ByVal fieldId As String, ByVal value As String)
    Sub SaveChartUservalue(ByVal field As String, ByVal chartid As String, ByVal value As String)

    Sub SaveAllUserSettings()
    Sub SaveUserSetting(ByVal keyName As String, ByVal value As String)
    ''' <summary>
    ''' Overload that adds a subPath before the key; with only keyName and value, the implementation
    ''' picks the location.
    ''' </summary>
    Sub SaveUserSetting(ByVal subPath As String, ByVal keyName As String, ByVal value As String)

    ''' <summary>
    ''' EnumReportType is nested in this interface, so code outside it must write
    ''' IQuestToolOperator.EnumReportType.WordReport and so on.
    ''' </summary>
    Sub generateReport(ByVal reportType As EnumReportType)

    Sub createThreadedAssessmentBackupFile()
    '================================================================================
    ' Property change and keyfocus handler for different controls
    '================================================================================
    Sub addGlobalRTFBox(ByVal key As Integer)
    Sub addGlobalRatingField(ByVal key As Integer)
    Sub addGlobalProcessControl(ByVal key As Integer)
    Sub addGlobalEvidenceComboBox(ByVal key As Integer)
    Sub addGlobalApplicableComboBox(ByVal key As Integer)
    ''' <summary>
    ''' This and the following handlers have the standard EventHandler shape of sender and
    ''' EventArgs. An implementation can therefore be attached to control events with AddHandler and
    ''' AddressOf without an adapter.
    ''' </summary>
    Sub c1checkspelling(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Sub removePredefinedValue(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Sub saveChangedUserValue(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Sub savecomboUserValue(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Sub saveProcessControlHas2BeAnswered(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Sub removeSearchMarks(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Sub saveRTFUserValue(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Sub scrollPicFillInBox(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Sub scrollPicPreviewBox(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Sub comboEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Sub comboLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)

#Region "Identifier"
    Sub getIdentifiers()
#End Region
    '================================================================================
    ' End Property change and keyfocus handler  
    '================================================================================

#Region "Geninfo"
    ''' <summary>
    ''' This method and deleteProcessesInUserData take identical parameters: a new and a previous
    ''' instance count, plus the C1FlexGrid and its RowColEventArgs, which carries the Row and Col
    ''' of the grid event.
    ''' </summary>
    Sub addProcessesInUserData(ByVal newInstancesCount As Integer, ByVal lastInstancesCount As Integer, ByVal flexGrid As C1.Win.C1FlexGrid.C1FlexGrid,
                                   ByVal flexgridInfo As C1.Win.C1FlexGrid.RowColEventArgs)
    Sub deleteProcessesInUserData(ByVal newInstancesCount As Integer, ByVal lastInstancesCount As Integer, ByVal flexGrid As C1.Win.C1FlexGrid.C1FlexGrid,
                                   ByVal flexgridInfo As C1.Win.C1FlexGrid.RowColEventArgs)

#End Region

    Sub CheckAllFilledOut()

    Sub AutoFillAssessedProcessesGQ()


#End Region

#Region "get Text from Assessment Layout"

    ''' <summary>
    ''' Returns a KeyValuePair of two strings rather than a single value, so one call yields both a
    ''' key and a value for the object.
    ''' </summary>
    Function getAttributeRating(ByVal objectId As String) As Generic.KeyValuePair(Of String, String)

    Function getAttributeRatingBySliderId(ByVal sliderId As String) As String
    ''' <summary>
    ''' Overload with an explicit processId; the one-argument form leaves the process to the
    ''' implementation.
    ''' </summary>
    Function getAttributeRatingBySliderId(ByVal sliderId As String, ByVal processId As String) As String

    ''' <summary>
    ''' Unlike LoadAssessment, which is a Sub, this hands the CurrentQuestAssessment read from the
    ''' path back to the caller.
    ''' </summary>
    Function getAssessmentFromPath(path As String) As Assessment.CurrentQuestAssessment

    Function GetProcessAttributeText(ByVal attributeId As String, ByVal textId As String) As String

    Function GetProcessAttributeObjectText(ByVal objectId As String, ByVal paid As String, ByVal textId As String) As String
    Function GetSettingsFieldsValue(process As Assessment.StandardTextsProcessDimension.Process, textId As String, currentObjectNumber As String, currentAttributeNumber As String) As String
    Function GetUserValue(ByVal fieldId As String, ByVal currentProcessId As String, ByVal objectId As String) As String
    Function GetUserValueGQ(ByVal fieldId As String, ByVal GQName As String) As String

    Function GetChartText(ByVal chartId As String, ByVal textId As String) As String
    Function GetProcessNumberFromProcessId(ByVal processId As String) As Integer
    Function ReceiveHierarchyLevels() As ArrayList
    Function LoadToolSettings() As ToolSettings.QuestToolSettings
    Function LoadReportMappingData() As Reporting.ReportMappingData
    Function GetHierarchyLevelText(ByVal hierarchyLevel As Assessment.StandardTextsProcessDimension.HierarchyLevel, ByVal textId As String) As String
    Function GetProcessUserValue(ByVal fieldId As String, ByVal currentProcessId As String) As String
    Function GetChartUservalue(ByVal field As String, ByVal chartid As String) As String
    Function LoadUserSettings() As ToolSettings.UserSettings
    Sub loadBoilerPlates()
    Function getBoilerPlates(path As String) As BoilerPlates.BoilerPlates
    Sub saveBoilerPlates(boilerPlates As List(Of BoilerPlates.BoilerPlate), path As String)
    Sub saveDocumentList(documentList As List(Of Assessment.DocumentList.DocumentListEntry))
    Sub saveDocumentList(documentList As List(Of Assessment.DocumentList.DocumentListEntry), path As String)
    Function getDocumentList(path As String) As List(Of Assessment.DocumentList.DocumentListEntry)

    ''' <summary>
    ''' Members take default numbering from zero: HTMLReport 0, PowerPointReport 1, WordReport 2,
    ''' ExcelReport 3, MSExcelReport 4. Inserting or reordering a member changes the numbers of
    ''' every member after it.
    ''' </summary>
    Enum EnumReportType
        HTMLReport
        PowerPointReport
        WordReport
        ExcelReport
        MSExcelReport
    End Enum

    '=================================================================================
    'get and set various information from Assessment Structure or CurrentProcess
    '=================================================================================
    Function GetProcessSpecificText(ByVal process As Assessment.StandardTextsProcessDimension.Process, ByVal textId As String,
                                            ByVal currentObjectNumber As String, ByVal currentAttributeNumber As String) As ProcessSpecText

    Function GetFixText(ByVal textId As String) As String

    Function GetPopUpText(ByVal textId As String) As Assessment.QuestPopups.PopupLangDependentContent

    Function GetPredefinedValues(ByVal userField As Assessment.UserFieldDefinitions.UserField) As ArrayList
    Function CheckIfProcessIsRated(ByVal processId As String) As Boolean
    Function CheckIfProcessInHierarchy(ByVal processId As String, ByVal hierarchyId As String) As Boolean
    Function GetHierarchyText(ByVal hierarchy As Assessment.StandardTextsProcessDimension.Hierarchy, ByVal textId As String) As String

#Region "save assessment"
    ''' <summary>
    ''' Both save functions return a DialogResult, letting callers branch on the dialog outcome,
    ''' such as Cancel, instead of a plain success flag.
    ''' </summary>
    Function SaveAssessment() As DialogResult
    Function SaveAssessmentAs(fileName As String) As DialogResult
    Sub SaveAssessmentAdvanced()
    Sub setAssessmentFileNameAdvanced()
#End Region
    Function getProcessNameForProcessId(ByVal processId As String, ByVal withoutSpecialCharacters As Boolean) As String
    Function setupReportProcess(ByVal processId As String, ByVal reportProcess As Reporting.IReportProcess) As Reporting.IReportProcess
    ''' <summary>
    ''' ByRef lets the implementation replace the caller's ReportIdentifierProcess reference, not
    ''' just change its contents; getItemsForGenericIdentifier takes its process the same way.
    ''' </summary>
    Sub addLayoutsDictForIdentifier(ByRef reportProcess As Reporting.ReportIdentifierProcess)
    Function getItemsForGenericIdentifier(ByRef reportProcess As Reporting.ReportIdentifierProcess, ByVal layoutIdentifier As String) As SortedList(Of Integer, String)
    Function getTextForIdentifier(ByVal identifier As String) As String
    ''' <summary>
    ''' Overloads the Sub ResetCheckBoxRatings(processId) above. VB allows a Sub and a Function to
    ''' share a name when their parameter lists differ, and this parameterless form reports a
    ''' Boolean.
    ''' </summary>
    Function ResetCheckBoxRatings() As Boolean
    Function replaceBreakTag(input As String) As String
    ''' <summary>
    ''' Returns a SortedList keyed by String, so entries come back ordered by key under the default
    ''' string comparer, with no duplicate keys.
    ''' </summary>
    Function getAssessmentLanguageList(ByVal toolLangId As String) As System.Collections.Generic.SortedList(Of String, String)

    Function RuleCheckTestFunction(ByVal processid As String) As Assessment.StandardTextsProcessDimension.Process
    Function CheckIfQuestionnaireContainsValidRuleFile() As Boolean
    Function CheckForInstances() As Boolean

    ''' <summary>
    ''' Check the fillin progress for the given process.
    ''' </summary>
    ''' <returns>first integer contains actual status, second integer contains amount of attributes in process with state given by first integer </returns>
    Function CheckFillInProgress(ProcessID As String) As Tuple(Of FillInProgress, Integer, Integer, String)
    ''' <summary>
    ''' Same tuple shape as CheckFillInProgress: Item1 is a FillInProgress, Item2 and Item3 are
    ''' integers and Item4 is a string.
    ''' </summary>
    Function CheckFillInProgressGQ(ProcessID As String) As Tuple(Of FillInProgress, Integer, Integer, String)

    ''' <summary>
    ''' Default numbering runs notAnswered 0, ratingInProgress 1, ratingComplete 2, AllAnswered 3.
    ''' Any numeric comparison or stored value depends on keeping this order.
    ''' </summary>
    Enum FillInProgress
        notAnswered
        ratingInProgress
        ratingComplete
        AllAnswered
    End Enum

#End Region

#Region "get Text from Ratingpool"
    Function getRatingAcronymForPractice(ByVal UserValue As String) As String
    ''' <summary>
    ''' Color lookups take the same kind of UserValue string as the acronym lookups, one pair for
    ''' practices and one for process attributes.
    ''' </summary>
    Function getRatingColorForPractice(ByVal UserValue As String) As Color

    Function getRatingAcronymForProcessAttribute(ByVal UserValue As String) As String
    Function getSliderNumberFromSliderPercentage(ByVal UserValue As String) As String
    Function getRatingColorForProcessAttribute(ByVal UserValue As String) As Color

#End Region

End Interface

Namespace Languages

''' <summary>
''' A GUI language carries a display name, a full and a short id, a folder name, language-specific
''' names and its own notes and descriptions.
''' </summary>
Public Interface IGuiLanguage

    Property Name() As String
    Property LanguageSpecificNames As Assessment.Languages.LanguageDependentTextsDictionary
    Property GuiLanguageId As String
    Property GuiLanguageShortId As String
    Property FolderName As String
    Property Notes As ToolSettings.Notes
    Property Descriptions As ToolSettings.Descriptions
    Property WordDenotation As Integer

End Interface

End Namespace

Namespace GuiParsing

''' <summary>
''' Base interface of IReportProcess; its one member is the read-only LayoutAreas list.
''' </summary>
Public Interface ICurrentProcess
    ''' <summary>
    ''' is used to get a Sorted List with Attributes in order of the attributes belonging to one rating object
    ''' a rating object can either be the whole process or a specific base-practice
    ''' </summary>
    ReadOnly Property LayoutAreas() As ArrayList


End Interface

End Namespace
