' Keeps application-wide settings in shared members: the questionnaire folder and the file names
' in it, fixed system file paths, the current assessment language and counters for process and GQ
' navigation. Each QuestionnaireFile property joins the current folder, given a trailing backslash
' by getQuestionnaireFolder, with one of the Friend file-name fields at the moment it is read.
' Changing CurrentQuestionnaireFolder therefore moves every such path at once. Setters store
' values without checks, and all state is shared by the whole process.
Imports System
Imports System.Windows.Forms


Public NotInheritable Class AssessmentConfiguration

    ''' <summary>
    ''' Private so the class cannot be instantiated; every member is Shared.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Set when the class is first used, from the executable's folder, and replaceable through
    ''' CurrentQuestionnaireFolder; an application started from C:\App gives C:\App\Questionnaires.
    ''' </summary>
    Private Shared _questionnaireFolder As String = Application.StartupPath & "\Questionnaires"
    ''' <summary>
    ''' Starts at the same value SystemAssessmentLanguageId returns, but unlike that one it can be
    ''' changed.
    ''' </summary>
    Private Shared AssConfCurrentAssessmentLangId As String = "en-GB"
    Public Shared Property CurrentQuestionnaireFolder() As String
        Get
            Return _questionnaireFolder
        End Get
        Set(ByVal Value As String)
            _questionnaireFolder = Value
        End Set
    End Property


    ''' <summary>
    ''' Adds a backslash only when one is missing, so "C:\Q" and "C:\Q\" both yield "C:\Q\" and no
    ''' path gets a doubled separator. An empty folder yields "\", so files resolve from the root of
    ''' the current drive, and a folder of Nothing makes EndsWith throw NullReferenceException.
    ''' </summary>
    Private Shared Function getQuestionnaireFolder() As String

        Dim questionaireFolder As String = _questionnaireFolder
        If Not (questionaireFolder.EndsWith("\")) Then
            questionaireFolder = questionaireFolder & "\"
        End If

        Return questionaireFolder

    End Function

    ' Name of questionnaire files
    Friend Shared _globalSettingsFileName As String = "00globalSettings.xmq"
    ''' <summary>
    ''' These names are Friend Shared fields, not constants, so other code in the assembly can
    ''' change them, and the matching QuestionnaireFile property picks up the new name on its next
    ''' read.
    ''' </summary>
    Friend Shared _layoutAreasCDFileName As String = "01LayoutAreasCD.xmq"
    Friend Shared _layoutAreasPDFileName As String = "01LayoutAreasPD.xmq"
    Friend Shared _layoutAreasGQFileName As String = "01LayoutAreasGQs.xmq"
    Friend Shared _fixTextsFileName As String = "02FixTexts.xmq"
    Friend Shared _specificTextFieldsCDFileName As String = "03specificTextFieldsCD.xmq"
    Friend Shared _specificTextFieldsPDFileName As String = "03specificTextFieldsPD.xmq"
    Friend Shared _userFieldsFileName As String = "04UserFields.xmq"
    Friend Shared _layoutCDFileName As String = "05LayoutCD.xmq"
    Friend Shared _layoutPDFileName As String = "05LayoutPD.xmq"
    Friend Shared _layoutGQFileName As String = "05LayoutGQs.xmq"
    Friend Shared _stdTextsCDFileName As String = "06aStdTextsCD.xmq"
    Friend Shared _stdTextsPDFileName As String = "06bStdTextsPD.xmq"
    Friend Shared _userDataFileName As String = "07UserData.xmq"
    Friend Shared _chartsFileName As String = "08Charts.xmq"
    Friend Shared _advancedPracticesFileName As String = "09AdvancedPractices.xmq"
    ''' <summary>
    ''' Has an .xml extension unlike the names above, yet QuestionnaireFileRules still resolves it
    ''' from the questionnaire folder.
    ''' </summary>
    Friend Shared _rulesfilename As String = "Rules.xml"
    ' Name of system questionnaire files
    Private Shared AssConfQuestToolIniFile As String = Application.StartupPath & "\XMLFiles\quest.ini.xmq"
    ''' <summary>
    ''' Fixed under the startup folder's XMLFiles subfolder at first use; changing the questionnaire
    ''' folder moves neither this path nor the ini file path above.
    ''' </summary>
    Private Shared AssConfReportMappingDataFile As String = Application.StartupPath & "\XMLFiles\syswp.xmq"
    ''' <summary>
    ''' One table for the whole application; the SliderPositions setter replaces it outright, so
    ''' code still holding the old reference keeps working on the old table.
    ''' </summary>
    Private Shared AssConfSliderPostitions As New Hashtable
    ''' <summary>
    ''' Process numbering starts at 1, while the process counts below start at 0.
    ''' </summary>
    Private Shared AssConfCurrentProcessIndex As Integer = 1
    Private Shared AssConfProcessAmount As Integer = 0
    Private Shared AssConfSelectedProcesses As Integer = 0

    ''' <summary>
    ''' Returned unchanged by BoilerPlatesFile and not joined to any folder here; its leading
    ''' backslash supplies the separator when it is appended to a folder path that lacks one.
    ''' </summary>
    Private Shared pBoilerPlatesFile As String = "\boilerplates.bmq"

    Public Shared ReadOnly Property BoilerPlatesFile() As String
        Get
            Return pBoilerPlatesFile
        End Get
    End Property


    Public Shared Property CurrentProcessNumber() As Integer
        Get
            Return AssConfCurrentProcessIndex
        End Get
        Set(ByVal Value As Integer)
            AssConfCurrentProcessIndex = Value
        End Set
    End Property

    Public Shared Property SelectedProcessesAmount() As Integer
        Get
            Return AssConfSelectedProcesses
        End Get
        Set(ByVal Value As Integer)
            AssConfSelectedProcesses = Value
        End Set
    End Property

    Public Shared Property TotalProcessAmount() As Integer
        Get
            Return AssConfProcessAmount
        End Get
        Set(ByVal Value As Integer)
            AssConfProcessAmount = Value
        End Set
    End Property

    Public Shared Property SliderPositions() As Hashtable
        Get
            Return AssConfSliderPostitions
        End Get
        Set(ByVal Value As Hashtable)
            AssConfSliderPostitions = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so SliderIdFirstLevel2 returns Nothing until it is set.
    ''' </summary>
    Private Shared _SliderIdFirstLevel2 As String

    Public Shared Property SliderIdFirstLevel2() As String
        Get
            Return _SliderIdFirstLevel2
        End Get
        Set(ByVal Value As String)
            _SliderIdFirstLevel2 = Value
        End Set
    End Property

    Public Shared ReadOnly Property QuestToolInitializationFile() As String
        Get
            Return AssConfQuestToolIniFile
        End Get
    End Property

    Public Shared Property CurrentAssessmentLanguageId() As String
        Get
            Return AssConfCurrentAssessmentLangId
        End Get
        Set(ByVal Value As String)
            AssConfCurrentAssessmentLangId = Value
        End Set
    End Property


    ''' <summary>
    ''' Always "en-GB", whatever CurrentAssessmentLanguageId holds.
    ''' </summary>
    Public Shared ReadOnly Property SystemAssessmentLanguageId() As String
        Get
            Return "en-GB"
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileGlobalSettings() As String
        Get
            ' The folder is read afresh on each access; a folder of "C:\App\Questionnaires" gives
            ' "C:\App\Questionnaires\00globalSettings.xmq".
            Dim result As String = getQuestionnaireFolder()
            result = result & _globalSettingsFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileLayoutAreasCD() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _layoutAreasCDFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileLayoutAreasPD() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _layoutAreasPDFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileLayoutAreasGQ() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _layoutAreasGQFileName
            Return result
        End Get
    End Property


    Public Shared ReadOnly Property QuestionnaireFileFixTexts() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _fixTextsFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileSpecificTextFieldsCD() As String
        Get
            Dim result As String = getQuestionnaireFolder()

            result = result & _specificTextFieldsCDFileName

            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileSpecificTextFieldsPD() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _specificTextFieldsPDFileName

            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileUserFields() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _userFieldsFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileLayoutCD() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _layoutCDFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileLayoutPD() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _layoutPDFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileLayoutGQ() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _layoutGQFileName
            Return result
        End Get
    End Property


    Public Shared ReadOnly Property QuestionnaireFileStdTextsCD() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _stdTextsCDFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileStdTextsPD() As String

        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _stdTextsPDFileName
            Return result
        End Get
    End Property


    Public Shared ReadOnly Property QuestionnaireFileUserData() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _userDataFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileCharts() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _chartsFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileAdvancedPractices() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _advancedPracticesFileName
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property QuestionnaireFileRules() As String
        Get
            Dim result As String = getQuestionnaireFolder()
            result = result & _rulesfilename
            Return result
        End Get
    End Property
    ''' <summary>
    ''' Not built from the questionnaire folder; returns the path fixed under the startup folder at
    ''' first use.
    ''' </summary>
    Public Shared ReadOnly Property QuestToolReportMappingDataFile() As String
        Get
            Return AssConfReportMappingDataFile
        End Get
    End Property


    ''' <summary>
    ''' GQ counters start at 0, unlike CurrentProcessNumber, which starts at 1; neither setter
    ''' checks that CurrentGQ stays within TotalGQAmount.
    ''' </summary>
    Private Shared AssConfCurrentGQ As Integer = 0
    Private Shared AssConfTotalGQAmount As Integer = 0
    Public Shared Property CurrentGQ() As Integer
        Get
            Return AssConfCurrentGQ
        End Get
        Set(ByVal Value As Integer)
            AssConfCurrentGQ = Value
        End Set
    End Property
    Public Shared Property TotalGQAmount() As Integer
        Get
            Return AssConfTotalGQAmount
        End Get
        Set(ByVal Value As Integer)
            AssConfTotalGQAmount = Value
        End Set
    End Property


End Class
