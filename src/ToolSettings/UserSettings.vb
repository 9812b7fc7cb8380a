' Collects the per-user preferences: window layout, languages, paths, chart and report options,
' search options, colors and proxy details. Nearly every value is a string passed through
' untouched; BackupFileAmount is the one Integer. The constructor creates the merge settings, the
' three ArrayLists, the questionnaire path list and the proxy settings, so these exist on a fresh
' instance while every string starts as Nothing. Collections are exposed without setters, so
' callers change their contents instead of replacing them.
Imports Torrelio.QuestTool.Languages
Imports System.Xml.Serialization

Namespace ToolSettings

Public Class UserSettings
    #Region "Private Variables"
    ''' <summary>
    ''' Several fields are named differently from their properties. userSettingsPathFiles backs
    ''' ApplicationDataPath, userSettingsPathTemp backs BackupPath, userSettingsUserName backs
    ''' LogOnName, and userSettingsCLmax backs MaxAssessedCapabilityLevel.
    ''' </summary>
    Private userSettingsWindowPos As String
    Private userSettingsDescIntensity As String
    Private userSettingsNotesIntensity As String
    Private userSettingsGuiLang As String
    Private userSettingsSpelling As String
    Private userSettingsRatingType As String
    Private userSettingsChartAxis As String
    Private userSettingsPathFiles As String
    Private userSettingsPathTemp As String
    ''' <summary>
    ''' This is the only numeric setting. It has no initializer, so it is 0 until set, and the class
    ''' applies no lower or upper bound.
    ''' </summary>
    Private userSettingsBackupFileAmount As Integer
    Private userSettingsUserName As String
    ''' <summary>
    ''' These lists are created in the constructor and handed out as the same instances, so an item
    ''' added through any reference is seen by every holder. They are untyped, so readers must cast
    ''' items to whatever type the writers stored.
    ''' </summary>
    Private userSettingsRecent As ArrayList
    Private userSettingsLastProcess As ArrayList
    Private userSettingsLastTab As ArrayList
    Private userSettingsCLmax As String
    Private userSettingsRatingCalc As String
    Private userSettingsWindowState As String
    Private userSettingsChartsShow3D As String
    Private userSettingsUseAliasAsHeader As String
    Private userSettingsChartsShowValues As String
    Private userSettingsChartsShowFilled As String
    Private userShowTrackBarDisplaySettings As String
    Private userFillInExpanded As String
    Private userDescriptionFontSize As String
    Private userNotesFontSize As String
    Private userWordIsVisible As String
    Private userExcelIsVisible As String
    Private userEnableMacrosForWord As String
    Private userShowSplitScreen As String
    Private userReportIncludeNotes As String
    Private userReportIncludeChartsLegend As String
    Private userReportUseStandardSequence As String
    Private userNotesToolBarMenuAlignment As String
    Private userControlObjectiveBackgroundColor As String
    Private userWaveProcessBackgroundColor As String
    Private userShowAcronymForFQDCharts As String
    Private userFormatNotesAsUserValues As String
	''' <summary>
	''' Backs BoilerPlatesPath. pChartingOnlyToMaxCL and pCheckDocLinks back ChartingOnlyToMaxCL and
	''' CheckDocLinks.
	''' </summary>
	Private userBoilerPlatesPath As String
    Private pChartingOnlyToMaxCL as String
    Private pCheckDocLinks As String
    'Search
    Private userSearchAllProcesses As String
    ''' <summary>
    ''' Each search option is an independent string with no default, so it is Nothing until set.
    ''' </summary>
    Private userSearchThisProcess As String
    Private userSearchDocList As String
    Private userSearchPAM As String
    Private userSearchNotes As String

    Private _SecondScreenSplitMode As String

    ''' <summary>
    ''' Holds QuestPathItem entries. Nothing here rejects duplicate names or paths, or limits how
    ''' many entries are marked IsDefault.
    ''' </summary>
    Private pQuestionnairePaths As List(Of QuestPathItem)
    Private pMergeUserSettings As MergeUserSettings
    ''' <summary>
    ''' Unlike the other sub-objects, this one has a public setter, so after construction it can be
    ''' replaced or set to Nothing.
    ''' </summary>
    Private _ProxyFormUserSettings as ProxyFormUserSettings
    Private _ReportingShowValues as String
	Private _WindowVisualStyle As String
    Private _BoilerPlatesDocListExpanded As String
    Private _BoilerPlatesDocListWidth As String
    Private _StandardTextBoxColor As String
    Private _FixedColorForNotes As String
    #End Region

    ''' <summary>
    ''' The value passes through as text; turning it into a screen layout is left to other code.
    ''' </summary>
    Public Property SecondScreenSplitMode() As String
        Get
            Return _SecondScreenSplitMode
        End Get
        Set(ByVal value As String)
            _SecondScreenSplitMode = value
        End Set
    End Property
    Public Property ProxyFormUserSettings() as ProxyFormUserSettings
        Get
            Return _ProxyFormUserSettings 
        End Get
        Set(ByVal value as ProxyFormUserSettings)
            _ProxyFormUserSettings = value 
        End Set
    End Property
    
    ''' <summary>
    ''' This is kept in its own field, apart from ChartsShowValues, and nothing here keeps the two
    ''' in step.
    ''' </summary>
    Public Property ReportingShowValues() as String
        Get
            Return _ReportingShowValues 
        End Get
        Set(ByVal value as String)
            _ReportingShowValues = value 
        End Set
    End Property
    ''' <summary>
    ''' Byref String: Stores the last selected visual style for the window ribbon controls
    ''' </summary>
    ''' <remarks></remarks>
    Public Property WindowVisualStyle As String
        Get
            Return _WindowVisualStyle
        End Get
        Set(ByVal value As String)
            _WindowVisualStyle = value
        End Set
    End Property
    ''' <summary>
    ''' BoilerPlatesDocListExpanded and BoilerPlatesDocListWidth are both strings, so the width is
    ''' not checked as a number here; parsing is left to the reader.
    ''' </summary>
    Public Property BoilerPlatesDocListExpanded() As String
        Get
            Return _BoilerPlatesDocListExpanded
        End Get
        Set(ByVal value As String)
            _BoilerPlatesDocListExpanded = value
        End Set
    End Property
    Public Property BoilerPlatesDocListWidth() As String
        Get
            Return _BoilerPlatesDocListWidth
        End Get
        Set(ByVal value As String)
            _BoilerPlatesDocListWidth = value
        End Set
    End Property
	
		#Region "Public Properties"
            
    ''' <summary>
    ''' A new instance holds only the objects created here: all strings stay Nothing and
    ''' BackupFileAmount stays 0. Example: New UserSettings() gives RecentFiles.Count = 0 but
    ''' GuiLanguage = Nothing. With XmlSerializer this constructor runs before stored values are
    ''' applied, so settings missing from the file keep these starting states.
    ''' </summary>
    Public Sub New()
        pMergeUserSettings = New MergeUserSettings()
        userSettingsRecent = New ArrayList()
        userSettingsLastProcess = New ArrayList()
        userSettingsLastTab = New ArrayList()
        pQuestionnairePaths = New List(Of QuestPathItem)()
        Me.ProxyFormUserSettings = New ProxyFormUserSettings()
    End Sub

        ''' <summary>
        ''' There is no setter, so the merge settings object made in the constructor stays in place
        ''' for the life of this instance. Callers change it through its own members.
        ''' </summary>
        Public ReadOnly Property Merging() As MergeUserSettings
            Get
                Return pMergeUserSettings
            End Get
        End Property

    ''' <summary>
    ''' WindowPosition and WindowState are stored as opaque text. Restoring a window from them
    ''' depends on the format the saving code used.
    ''' </summary>
    Public Property WindowPosition() As String
        Get
            Return userSettingsWindowPos
        End Get
        Set(ByVal value As String)
            userSettingsWindowPos = value
        End Set
    End Property
    ''' <summary>
    ''' The GUI language is held here only as a string, while ToolConfiguration keeps the current
    ''' GuiLanguage object. Nothing in this class links the two.
    ''' </summary>
    Public Property GuiLanguage() As String
        Get
            Return userSettingsGuiLang
        End Get
        Set(ByVal value As String)
            userSettingsGuiLang = value
        End Set
    End Property

    ''' <summary>
    ''' The list instance itself cannot be swapped. XmlSerializer can still fill such a collection
    ''' on reading, by adding items to the instance the getter returns.
    ''' </summary>
    Public ReadOnly Property RecentFiles() As ArrayList
        Get
            Return userSettingsRecent
        End Get
    End Property

    ''' <summary>
    ''' DescriptionIntensity and NotesIntensity are separate strings; nothing here ties their values
    ''' to the Intensity entries of Descriptions or Notes.
    ''' </summary>
    Public Property DescriptionIntensity() As String
        Get
            Return userSettingsDescIntensity
        End Get
        Set(ByVal value As String)
            userSettingsDescIntensity = value
        End Set
    End Property
    Public Property NotesIntensity() As String
        Get
            Return userSettingsNotesIntensity
        End Get
        Set(ByVal value As String)
            userSettingsNotesIntensity = value
        End Set
    End Property
    Public Property NotesToolBarMenuAlignment() As String
        Get
            Return userNotesToolBarMenuAlignment
        End Get
        Set(ByVal value As String)
            userNotesToolBarMenuAlignment = value
        End Set
    End Property
    ''' <summary>
    ''' The spelling language is kept apart from GuiLanguage, so the two can differ.
    ''' </summary>
    Public Property SpellingLanguage() As String
        Get
            Return userSettingsSpelling
        End Get
        Set(ByVal value As String)
            userSettingsSpelling = value
        End Set
    End Property
    Public Property RatingType() As String
        Get
            Return userSettingsRatingType
        End Get
        Set(ByVal value As String)
            userSettingsRatingType = value
        End Set
    End Property
    Public Property ChartingAxis() As String
        Get
            Return userSettingsChartAxis
        End Get
        Set(ByVal value As String)
            userSettingsChartAxis = value
        End Set
    End Property
    ''' <summary>
    ''' ApplicationDataPath and BackupPath are kept exactly as given. This class does not create the
    ''' folders, check that they exist, or add trailing separators.
    ''' </summary>
    Public Property ApplicationDataPath() As String
        Get
            Return userSettingsPathFiles
        End Get
        Set(ByVal value As String)
            userSettingsPathFiles = value
        End Set
    End Property
    Public Property BackupPath() As String
        Get
            Return userSettingsPathTemp
        End Get
        Set(ByVal value As String)
            userSettingsPathTemp = value
        End Set
    End Property
    Public Property BackupFileAmount() As Integer
        Get
            Return userSettingsBackupFileAmount
        End Get
        Set(ByVal value As Integer)
            userSettingsBackupFileAmount = value
        End Set
    End Property
    Public Property LogOnName() As String
        Get
            Return userSettingsUserName
        End Get
        Set(ByVal value As String)
            userSettingsUserName = value
        End Set
    End Property
    ''' <summary>
    ''' Behaves like RecentFiles: one shared instance with no setter. LastTabs below works the same
    ''' way.
    ''' </summary>
    Public ReadOnly Property LastProcesses() As ArrayList
        Get
            Return userSettingsLastProcess
        End Get
    End Property
    Public ReadOnly Property LastTabs() As ArrayList
        Get
            Return userSettingsLastTab
        End Get
    End Property
    ''' <summary>
    ''' The level is stored as text, so any numeric comparison requires the caller to parse it
    ''' first.
    ''' </summary>
    Public Property MaxAssessedCapabilityLevel() As String
        Get
            Return userSettingsCLmax
        End Get
        Set(ByVal value As String)
            userSettingsCLmax = value
        End Set
    End Property


    Public Property RatingCalculation() As String
        Get
            Return userSettingsRatingCalc
        End Get
        Set(ByVal value As String)
            userSettingsRatingCalc = value
        End Set
    End Property

    Public Property WindowState() As String
        Get
            Return userSettingsWindowState
        End Get
        Set(ByVal value As String)
            userSettingsWindowState = value
        End Set
    End Property

    ''' <summary>
    ''' ChartsShow3D through ChartsShowFilled are independent strings, and the class never derives
    ''' one from another.
    ''' </summary>
    Public Property ChartsShow3D() As String
        Get
            Return userSettingsChartsShow3D
        End Get
        Set(ByVal value As String)
            userSettingsChartsShow3D = value
        End Set
    End Property
    Public Property ChartsUseAliasAsHeader() As String
        Get
            Return userSettingsUseAliasAsHeader
        End Get
        Set(ByVal value As String)
            userSettingsUseAliasAsHeader = value
        End Set
    End Property


    Public Property ChartsShowValues() As String
        Get
            Return userSettingsChartsShowValues
        End Get
        Set(ByVal value As String)
            userSettingsChartsShowValues = value
        End Set
    End Property


    Public Property ChartsShowFilled() As String
        Get
            Return userSettingsChartsShowFilled
        End Get
        Set(ByVal value As String)
            userSettingsChartsShowFilled = value
        End Set
    End Property
    Public Property ShowTrackBarDisplaySettings() As String
        Get
            Return userShowTrackBarDisplaySettings
        End Get
        Set(ByVal value As String)
            userShowTrackBarDisplaySettings = value
        End Set
    End Property

    Public Property FillInExpanded() As String
        Get
            Return userFillInExpanded
        End Get
        Set(ByVal value As String)
            userFillInExpanded = value
        End Set
    End Property
    ''' <summary>
    ''' DescriptionFontSize and NotesFontSize are text, separate from FontSetting and from the font
    ''' sizes in DesignSettings.
    ''' </summary>
    Public Property DescriptionFontSize() As String
        Get
            Return userDescriptionFontSize
        End Get
        Set(ByVal value As String)
            userDescriptionFontSize = value
        End Set
    End Property
    Public Property NotesFontSize() As String
        Get
            Return userNotesFontSize
        End Get
        Set(ByVal value As String)
            userNotesFontSize = value
        End Set
    End Property
    ''' <summary>
    ''' WordIsVisible, ExcelIsVisible and EnableMacrosForWord are only stored here; no code in this
    ''' class starts or controls another program.
    ''' </summary>
    Public Property WordIsVisible() As String
        Get
            Return userWordIsVisible
        End Get
        Set(ByVal value As String)
            userWordIsVisible = value
        End Set
    End Property
    Public Property ExcelIsVisible() As String
        Get
            Return userExcelIsVisible
        End Get
        Set(ByVal value As String)
            userExcelIsVisible = value
        End Set
    End Property
    Public Property EnableMacrosForWord() As String
        Get
            Return userEnableMacrosForWord
        End Get
        Set(ByVal value As String)
            userEnableMacrosForWord = value
        End Set
    End Property
    ''' <summary>
    ''' The property name is singular while its field, userFormatNotesAsUserValues, is plural. Code
    ''' outside the class refers to it by the property name.
    ''' </summary>
    Public Property FormatNotesAsUserValue() As String
        Get
            Return userFormatNotesAsUserValues
        End Get
        Set(ByVal value As String)
            userFormatNotesAsUserValues = value
        End Set
    End Property
    Public Property ShowSplitScreen() As String
        Get
            Return userShowSplitScreen
        End Get
        Set(ByVal value As String)
            userShowSplitScreen = value
        End Set
    End Property
    Public Property ReportIncludeNotes() As String
        Get
            Return userReportIncludeNotes
        End Get
        Set(ByVal value As String)
            userReportIncludeNotes = value
        End Set
    End Property
    ''' <summary>
    ''' ReportIncludeNotes, ReportIncludeChartsLegend and ReportUseStandardSequence are separate
    ''' strings, each read and written on its own.
    ''' </summary>
    Public Property ReportIncludeChartsLegend() As String
        Get
            Return userReportIncludeChartsLegend
        End Get
        Set(ByVal value As String)
            userReportIncludeChartsLegend = value
        End Set
    End Property

    Public Property ReportUseStandardSequence() As String
        Get
            Return userReportUseStandardSequence
        End Get
        Set(ByVal value As String)
            userReportUseStandardSequence = value
        End Set
    End Property

    ''' <summary>
    ''' Colors are held as text, with no conversion and no check that the value names a valid color.
    ''' </summary>
    Public Property ControlObjectiveBackgroundColor() As String
        Get
            Return userControlObjectiveBackgroundColor
        End Get
        Set(ByVal value As String)
            userControlObjectiveBackgroundColor = value
        End Set
    End Property
    ''' <summary>
    ''' Byref String: Stores the last selected textbox color for first screen
    ''' </summary>
    ''' <remarks></remarks>
    Public Property StandardTextBoxColor() As String
        Get
            Return _StandardTextBoxColor
        End Get
        Set(ByVal value As String)
            _StandardTextBoxColor = value
        End Set
    End Property
    ''' <summary>
    ''' Byref String: Stores the last selected textbox color for the second screen
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FixedColorForNotes() As String
        Get
            Return _FixedColorForNotes
        End Get
        Set(ByVal value As String)
            _FixedColorForNotes = value
        End Set
    End Property
    Public Property WaveProcessBackgroundColor() As String
        Get
            Return userWaveProcessBackgroundColor
        End Get
        Set(ByVal value As String)
            userWaveProcessBackgroundColor = value
        End Set
    End Property
    Public Property ShowAcronymForFQDCharts() As String
        Get
            Return userShowAcronymForFQDCharts
        End Get
        Set(ByVal value As String)
            userShowAcronymForFQDCharts = value
        End Set
    End Property
    ''' <summary>
    ''' This is another stored path, neither checked nor created here.
    ''' </summary>
    Public Property BoilerPlatesPath() As String
        Get
            Return userBoilerPlatesPath
        End Get
        Set(ByVal value As String)
            userBoilerPlatesPath = value
        End Set
    End Property
    Public Property ChartingOnlyToMaxCL() as String
        Get
            Return pChartingOnlyToMaxCL
        End Get
        Set(ByVal value as String)
            pChartingOnlyToMaxCL = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as text with no default; how it is interpreted lies outside this class.
    ''' </summary>
    Public Property CheckDocLinks() as String
        Get
            Return pCheckDocLinks
        End Get
        Set(ByVal value as String)
            pCheckDocLinks = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the list built in the constructor. With no setter, entries are added to or removed
    ''' from this list directly.
    ''' </summary>
    Public ReadOnly Property QuestionnairePaths() as List(Of QuestPathItem)
        Get
            Return pQuestionnairePaths 
        End Get
    End Property

    Public Property SearchNotes() As String
        Get
            Return userSearchNotes
        End Get
        Set(ByVal value As String)
            userSearchNotes = value
        End Set
    End Property

    Public Property SearchAllProcesses() As String
        Get
            Return userSearchAllProcesses
        End Get
        Set(ByVal value As String)
            userSearchAllProcesses = value
        End Set
    End Property
    Public Property SearchThisProcess() As String
        Get
            Return userSearchThisProcess
        End Get
        Set(ByVal value As String)
            userSearchThisProcess = value
        End Set
    End Property
    Public Property SearchDocList() As String
        Get
            Return userSearchDocList
        End Get
        Set(ByVal value As String)
            userSearchDocList = value
        End Set
    End Property
    Public Property SearchPAM() As String
        Get
            Return userSearchPAM
        End Get
        Set(ByVal value As String)
            userSearchPAM = value
        End Set
    End Property

    #End Region

End Class


''' <summary>
''' Holds proxy connection values as five strings, all Nothing after the empty constructor. Port is
''' a string as well and is not checked to be numeric.
''' </summary>
Public Class ProxyFormUserSettings
    Private _Address As String
    Private _Port As String
    Private _UserName As String
    Private _Password As String
    Private _Domain As String

    ''' <summary>
    ''' These key names and the path name are Shared ReadOnly values, fixed once the type is
    ''' initialized and shared by every instance.
    ''' </summary>
    Public Shared ReadOnly KEY_ADDRESS As String = "Address"
    Public Shared ReadOnly KEY_PORT As String = "Port"
    Public Shared ReadOnly KEY_USER_NAME As String = "Username"
    Public Shared ReadOnly KEY_PASSWORD As String = "Password"
    Public Shared ReadOnly KEY_DOMAIN As String = "Domain"
    Public Shared ReadOnly PROXY_FORM_PATH As String = "ProxyForm"

    ''' <summary>
    ''' Leaves all five fields Nothing; callers assign each value.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property Address As String
        Get
            Return _Address
        End Get
        Set(ByVal value As String)
            _Address = value
        End Set
    End Property
    Public Property Port As String
        Get
            Return _Port
        End Get
        Set(ByVal value As String)
            _Port = value
        End Set
    End Property
    Public Property UserName As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property
    Public Property Password As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property
    Public Property Domain As String
        Get
            Return _Domain
        End Get
        Set(ByVal value As String)
            _Domain = value
        End Set
    End Property

End Class
End Namespace
