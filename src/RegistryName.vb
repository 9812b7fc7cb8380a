' Supplies the settings location paths and key names the application uses, so every reader and
' writer shares one spelling of each name. Every member is Shared: names sit in String fields and
' are handed out through properties or public fields. The path properties build a location per
' tool name and version on each call, from a fixed prefix, the tool name read from
' ToolSettings.ToolConfiguration and a version segment. The proxy form path skips the tool name
' and the version. Properties with setters, and the public fields, let any caller rename a key for
' the whole process.
Option Explicit On
Option Strict On

''' <summary>
''' NotInheritable together with the private constructor below means the class is never instantiated
''' or extended; all access goes through the type name.
''' </summary>
Public NotInheritable Class RegistryName

    ''' <summary>
    ''' Starts with a backslash so it joins directly after the tool name; Path, PathRecent and
    ''' PathQuestionnaires all include it, so changing it moves every versioned location at once
    ''' while PathProxyForm stays where it is.
    ''' </summary>
    Private Shared pVersionString As String = "\version03"
    Private Shared nameNotesIntensity As String = "notes"
    Private Shared nameDescIntensity As String = "desc"
    Private Shared nameChartsAxis As String = "chartsAxis"
    ''' <summary>
    ''' Public, non-constant fields: any code can reassign these shared strings, and the change is
    ''' seen by every later reader in the process.
    ''' </summary>
    Public Shared ValueChartsShowValuesPercent As String = "percent"
    Public Shared ValueChartsShowValuesRating As String = "rating"
    Public Shared ValueChartsShowValuesNone As String = ""
    Private Shared nameGuiLanguage As String = "toolLanguage"
    Private Shared nameRetingType As String = "DefaultRatingType"
    Private Shared nameSpellingLanguage As String = "spellingLang"
    Private Shared nameRetingCalculation As String = "DefaultRatingCalc"
    Private Shared nameWindowPosition As String = "windowPosition"
    Private Shared nameWindowState As String = "windowState"
    Private Shared nameMaxCL As String = "maxCL"
    ''' <summary>
    ''' Ends with a backslash, the separator before whatever is appended to it; the suffix fields
    ''' used after the tool name each begin with their own backslash.
    ''' </summary>
    Private Shared nameRegistryPath As String = "Software\TORRELIO\"
    Private Shared nameStepscale As String = "stepscale"
    Private Shared nameCheckbox As String = "checkbox"
    Private Shared nameDirect As String = "direct"
    Private Shared nameSuggestions As String = "suggestions"
    ''' <summary>
    ''' With a tool name T, PathRecent is "Software\TORRELIO\T\version03\recent".
    ''' </summary>
    Private Shared namePathRecent As String = "\recent"
    ''' <summary>
    ''' Appended after pVersionString, so with tool name Q PathQuestionnaires ends in
    ''' Q\version03\questionnaires, a sibling of PathRecent under the same versioned location.
    ''' </summary>
    Private Shared namePathQuestionnaires As String = "\questionnaires"
    ''' <summary>
    ''' From here on the names are single value names; unlike the path segments above they carry no
    ''' backslash.
    ''' </summary>
    Private Shared nameKeyLastFilename As String = "lastfilename"
    Private Shared nameKeyLastProcess As String = "lastprocess"
    Private Shared nameKeyLastTab As String = "lasttab"
    Private Shared nameKeyChartsShow3D As String = "chartsShow3D"
    Private Shared nameKeyChartsUseAliasAsHeader As String = "useAliasAsHeader"
    Private Shared nameKeyChartsShowValues As String = "chartsShowValues"
    Private Shared nameKeyChartsShowFilled As String = "chartsShowFilled"
    Private Shared nameKeyShowTrackBarDisplaySettings As String = "showTrackBarDisplaySettings"
    Private Shared nameKeyFillInExpanded As String = "fillInExpanded"
    Private Shared nameKeyDescriptionFontSize As String = "fontSizeDescription"
    Private Shared nameKeyNotesFontSize As String = "fontSizeNotes"
    Private Shared nameKeyWordIsVisible As String = "wordIsVisible"
    Private Shared nameKeyExcelIsVisible As String = "excelIsVisible"
    Private Shared nameKeyShowSplitScreen As String = "showSplitScreen"
    Private Shared nameKeyReportIncludeNotes As String = "reportIncludeNotes"
    Private Shared nameKeyReportIncludeChartsLegend As String = "reportIncludeChartsLegend"
    Private Shared nameKeyReportUseStandardSequence As String = "reportUseStandardSequence"
    Private Shared nameKeyEnableMacrosForWord As String = "enableMacrosForWord"
    Private Shared nameKeyNotesToolBarMenuAlignment As String = "notesToolBarAlignment"
    Private Shared nameKeyControlObjectiveBackgroundColor As String = "cOBgColor"
    Private Shared nameKeyWaveProcessBackgroundColor As String = "waveBgColor"
    Private Shared nameKeyShowAcronymForFQDCharts As String = "showAcrForFQD"
    Private Shared nameKeyFormatNotesAsUserValue As String = "formatNotesAsUserValue"
    Private Shared nameKeyBoilerPlatesPath As String = "boilerPlatesPath"
    Private Shared nameKeySearchAllProcesses As String = "searchAllProcesses"
    Private Shared nameKeySearchThisProcess As String = "searchThisProcess"
    Private Shared nameKeySearchDocList As String = "searchDocList"
    Private Shared nameKeySearchPAM As String = "searchPAM"
    Private Shared nameKeySearchNotes As String = "searchNotes"

    Public Shared SecondScreenSplitMode As String = "SecondScreenSplitMode"
    Public Shared ValueSecondScreenSplitModeNone As String = "none"
    Public Shared ValueSecondScreenSplitModeHorizontal As String = "horizontal"
    Public Shared ValueSecondScreenSplitModeVertical As String = "vertical"

    ''' <summary>
    ''' "horizontal" and "vertical" are spelled the same as the split-mode values above, so a stored
    ''' value alone does not tell which setting it belongs to; only the key it is read from does.
    ''' </summary>
    Public Shared ValueChartsAxisHorizontal As String = "horizontal"
    Public Shared ValueChartsAxisVertical As String = "vertical"

    ' basic block for boilerplates
    Public Shared KeyBoilerPlatesDocLinkExpanded As String = "boilerPlatesDocLinkExpanded"
    Public Shared KeyBoilerPlatesDocLinkWidth As String = "boilerPlatesDocLinkWidth"
    ' end basic block for boilerplates

    Private Shared pKeyCheckDocLinks As String = "checkDocLinks"

    ''' <summary>
    ''' for testing purposes - this enables selecting the tool to do the charting only up to the Process' specific MaxCL level
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared pKeyChartingOnlyToMaxCL As String = "showChartsOnlyToMaxCL"
    ' for testing purposes

    Public Shared KeyStandardTextBoxColor As String = "standardTextBoxColor"

    ''' <summary>
    ''' These five names are reachable only through their read-only properties further down, so
    ''' callers cannot change them.
    ''' </summary>
    Private Shared _KeyQuestPathName As String = "name"
    Private Shared _KeyQuestPathPath As String = "path"
    Private Shared _KeyQuestPathIsDefault As String = "isDefault"
    Private Shared _KeyReportingShowValues As String = "reportingShowValues"
    Private Shared _KeyWindowVisualStyle As String = "WindowVisualStyle"
    ' winxp theme

    Public Shared KeyFixedColorForNotes As String = "fixedColorForNotes"

    ' end fixed color for notes

    Private Sub New()

    End Sub
    ''' <summary>
    ''' Read-only properties like this one just return the private backing field; with no setter,
    ''' the key name keeps its initial text for the life of the process.
    ''' </summary>
    Public Shared ReadOnly Property KeyLastFileName() As String
        Get
            Return nameKeyLastFilename
        End Get
    End Property
    Public Shared ReadOnly Property KeyLastProcess() As String
        Get
            Return nameKeyLastProcess
        End Get
    End Property
    Public Shared ReadOnly Property KeyLastTab() As String
        Get
            Return nameKeyLastTab
        End Get
    End Property
    ''' <summary>
    ''' The Value prefix marks setting contents rather than key names; this one returns "direct"
    ''' and, having no setter, cannot be reassigned.
    ''' </summary>
    Public Shared ReadOnly Property ValueDirectRating() As String
        Get
            Return nameDirect
        End Get
    End Property

    ''' <summary>
    ''' Built anew on each read, so it reflects the tool name current at that moment; a tool name
    ''' changed after startup gives a different location.
    ''' </summary>
    Public Shared ReadOnly Property PathRecent() As String
        Get
            ' Equals Path followed by namePathRecent; the separators come from the trailing
            ' backslash of nameRegistryPath and the leading backslashes of the two suffix fields.
            Return nameRegistryPath & ToolSettings.ToolConfiguration.ToolName & pVersionString & namePathRecent
        End Get
    End Property
    ''' <summary>
    ''' Same construction as PathRecent with a different final segment, so both locations lie
    ''' directly under Path.
    ''' </summary>
    Public Shared ReadOnly Property PathQuestionnaires() As String
        Get
            Return nameRegistryPath & ToolSettings.ToolConfiguration.ToolName & pVersionString & namePathQuestionnaires
        End Get
    End Property

    ' proxy form
    Public Shared ReadOnly Property PathProxyForm() As String
        Get
            ' Omits both the tool name and pVersionString, so this location is the same for every
            ' tool name and does not move if the version segment changes; any separator after the
            ' prefix must come from PROXY_FORM_PATH itself.
            Return nameRegistryPath & ToolSettings.ProxyFormUserSettings.PROXY_FORM_PATH
        End Get
    End Property
    ' end proxy form
    Public Shared ReadOnly Property ValueRatingWithSuggestions() As String
        Get
            Return nameSuggestions
        End Get
    End Property
    Public Shared ReadOnly Property ValueCheckBox() As String
        Get
            Return nameCheckbox
        End Get
    End Property
    Public Shared ReadOnly Property ValueStepScale() As String
        Get
            Return nameStepscale
        End Get
    End Property
    Public Shared ReadOnly Property KeyDescriptionIntensity() As String
        Get
            Return nameDescIntensity
        End Get
    End Property
    ''' <summary>
    ''' Parent of PathRecent and PathQuestionnaires; for tool name Q it ends in Q\version03 with no
    ''' trailing backslash, so anything appended needs its own leading one.
    ''' </summary>
    Public Shared ReadOnly Property Path() As String
        Get
            Return nameRegistryPath & ToolSettings.ToolConfiguration.ToolName & pVersionString
        End Get
    End Property
    ''' <summary>
    ''' The property says Notice but returns nameNotesIntensity, whose text is "notes"; search by
    ''' that text when tracing where the setting is stored.
    ''' </summary>
    Public Shared ReadOnly Property KeyNoticeIntensity() As String
        Get
            Return nameNotesIntensity
        End Get
    End Property
    Public Shared ReadOnly Property KeyChartsAxis() As String
        Get
            Return nameChartsAxis
        End Get
    End Property
    Public Shared ReadOnly Property KeyGuiLanguage() As String
        Get
            Return nameGuiLanguage
        End Get
    End Property
    ''' <summary>
    ''' Returns "DefaultRatingType"; the key text differs from the field name, and
    ''' KeyRatingCalculation below follows the same pattern with "DefaultRatingCalc".
    ''' </summary>
    Public Shared ReadOnly Property KeyRatingType() As String
        Get
            Return nameRetingType
        End Get
    End Property
    Public Shared ReadOnly Property KeySpellingLanguage() As String
        Get
            Return nameSpellingLanguage
        End Get
    End Property
    Public Shared ReadOnly Property KeyRatingCalculation() As String
        Get
            Return nameRetingCalculation
        End Get
    End Property
    Public Shared ReadOnly Property KeyWindowPosition() As String
        Get
            Return nameWindowPosition
        End Get
    End Property
    Public Shared ReadOnly Property KeyWindowState() As String
        Get
            Return nameWindowState
        End Get
    End Property
    Public Shared ReadOnly Property KeyMaxCL() As String
        Get
            Return nameMaxCL
        End Get
    End Property
    Public Shared ReadOnly Property KeyChartsShow3D() As String
        Get
            Return nameKeyChartsShow3D
        End Get
    End Property
    Public Shared ReadOnly Property KeyUseAliasAsHeader() As String
        Get
            Return nameKeyChartsUseAliasAsHeader
        End Get
    End Property
    Public Shared ReadOnly Property KeyChartsShowValues() As String
        Get
            Return nameKeyChartsShowValues
        End Get
    End Property
    Public Shared ReadOnly Property KeyChartsShowFilled() As String
        Get
            Return nameKeyChartsShowFilled
        End Get
    End Property
    ''' <summary>
    ''' From here several Key properties have public setters: assigning one changes the key name for
    ''' every later read and write in the process, and this class does not move settings saved under
    ''' the old name.
    ''' </summary>
    Public Shared Property KeyShowTrackBarDisplaySettings() As String
        Get
            Return nameKeyShowTrackBarDisplaySettings
        End Get
        Set(ByVal value As String)
            ' Stores the new name as given; no check is made on it.
            nameKeyShowTrackBarDisplaySettings = value
        End Set
    End Property
    Public Shared Property KeyFillInExpanded() As String
        Get
            Return nameKeyFillInExpanded
        End Get
        Set(ByVal value As String)
            nameKeyFillInExpanded = value
        End Set
    End Property
    Public Shared Property KeyDescriptionFontSize() As String
        Get
            Return nameKeyDescriptionFontSize
        End Get
        Set(ByVal value As String)
            nameKeyDescriptionFontSize = value
        End Set
    End Property
    Public Shared Property KeyNotesFontSize() As String
        Get
            Return nameKeyNotesFontSize
        End Get
        Set(ByVal value As String)
            nameKeyNotesFontSize = value
        End Set
    End Property
    Public Shared Property KeyWordIsVisible() As String
        Get
            Return nameKeyWordIsVisible
        End Get
        Set(ByVal value As String)
            nameKeyWordIsVisible = value
        End Set
    End Property
    Public Shared Property KeyExcelIsVisible() As String
        Get
            Return nameKeyExcelIsVisible
        End Get
        Set(ByVal value As String)
            nameKeyExcelIsVisible = value
        End Set
    End Property
    Public Shared Property KeyShowSplitScreen() As String
        Get
            Return nameKeyShowSplitScreen
        End Get
        Set(ByVal value As String)
            nameKeyShowSplitScreen = value
        End Set
    End Property
    ''' <summary>
    ''' The report keys are read-only, unlike the writable display keys around them.
    ''' </summary>
    Public Shared ReadOnly Property KeyReportIncludeNotes() As String
        Get
            Return nameKeyReportIncludeNotes
        End Get
    End Property
    Public Shared ReadOnly Property KeyReportIncludeChartsLegend() As String
        Get
            Return nameKeyReportIncludeChartsLegend
        End Get
    End Property
    Public Shared ReadOnly Property KeyReportUseStandardSequence() As String
        Get
            Return nameKeyReportUseStandardSequence
        End Get
    End Property
    Public Shared ReadOnly Property KeyEnableMacrosForWord() As String
        Get
            Return nameKeyEnableMacrosForWord
        End Get
    End Property
    Public Shared ReadOnly Property KeyFormatNotesAsUserValue() As String
        Get
            Return nameKeyFormatNotesAsUserValue
        End Get
    End Property
    ''' <summary>
    ''' The setter pattern resumes here for the toolbar alignment, colour and acronym keys.
    ''' </summary>
    Public Shared Property KeyNotesToolBarMenuAlignment() As String
        Get
            Return nameKeyNotesToolBarMenuAlignment
        End Get
        Set(ByVal value As String)
            nameKeyNotesToolBarMenuAlignment = value
        End Set
    End Property
    Public Shared Property KeyControlObjectiveBackgroundColor() As String
        Get
            Return nameKeyControlObjectiveBackgroundColor
        End Get
        Set(ByVal value As String)
            nameKeyControlObjectiveBackgroundColor = value
        End Set
    End Property
    Public Shared Property KeyWaveProcessBackgroundColor() As String
        Get
            Return nameKeyWaveProcessBackgroundColor
        End Get
        Set(ByVal value As String)
            nameKeyWaveProcessBackgroundColor = value
        End Set
    End Property
    Public Shared Property KeyShowAcronymForFQDCharts() As String
        Get
            Return nameKeyShowAcronymForFQDCharts
        End Get
        Set(ByVal value As String)
            nameKeyShowAcronymForFQDCharts = value
        End Set
    End Property
    Public Shared Property KeyBoilerPlatesPath() As String
        Get
            Return nameKeyBoilerPlatesPath
        End Get
        Set(ByVal value As String)
            nameKeyBoilerPlatesPath = value
        End Set
    End Property
    ''' <summary>
    ''' Writable like the display keys above, and backed by pKeyChartingOnlyToMaxCL.
    ''' </summary>
    Public Shared Property KeyChartingOnlyToMaxCL() As String
        Get
            Return pKeyChartingOnlyToMaxCL
        End Get
        Set(ByVal value As String)
            pKeyChartingOnlyToMaxCL = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by pKeyCheckDocLinks, which is declared among the boilerplate fields rather than with
    ''' the other name fields.
    ''' </summary>
    Public Shared Property KeyCheckDocLinks() As String
        Get
            Return pKeyCheckDocLinks
        End Get
        Set(ByVal value As String)
            pKeyCheckDocLinks = value
        End Set
    End Property

    ''' <summary>
    ''' These three return the generic words "name", "path" and "isDefault"; they only identify a
    ''' setting in combination with the location they are read under.
    ''' </summary>
    Public Shared ReadOnly Property KeyQuestPathName() As String
        Get
            Return _KeyQuestPathName
        End Get
    End Property
    Public Shared ReadOnly Property KeyQuestPathPath() As String
        Get
            Return _KeyQuestPathPath
        End Get
    End Property
    Public Shared ReadOnly Property KeyQuestPathIsDefault() As String
        Get
            Return _KeyQuestPathIsDefault
        End Get
    End Property
    Public Shared ReadOnly Property KeyReportingShowValues() As String
        Get
            Return _KeyReportingShowValues
        End Get
    End Property
    ' winxp theme
    Public Shared ReadOnly Property KeyWindowVisualStyle() As String
        Get
            Return _KeyWindowVisualStyle
        End Get
    End Property
    ' end winxp theme

    Public Shared ReadOnly Property KeySearchAllProcesses() As String
        Get
            Return nameKeySearchAllProcesses
        End Get
    End Property

    Public Shared ReadOnly Property KeySearchThisProcess() As String
        Get
            Return nameKeySearchThisProcess
        End Get
    End Property

    Public Shared ReadOnly Property KeySearchDocList() As String
        Get
            Return nameKeySearchDocList
        End Get
    End Property

    Public Shared ReadOnly Property KeySearchPAM() As String
        Get
            Return nameKeySearchPAM
        End Get
    End Property

    ''' <summary>
    ''' Last of the five search keys; like the other four it has no setter, so its name stays
    ''' "searchNotes".
    ''' </summary>
    Public Shared ReadOnly Property KeySearchNotes() As String
        Get
            Return nameKeySearchNotes
        End Get
    End Property

End Class
