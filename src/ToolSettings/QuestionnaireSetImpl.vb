' Works out the full paths of fifteen questionnaire settings files from an application folder and
' checks whether all of them are present. The constructor builds every path once from
' AssessmentConfiguration's file-name constants and stores it behind a read-only property. The
' object therefore describes one fixed folder for its lifetime, and allFilesExists tests those
' stored paths on disk.
Imports System.IO

Namespace ToolSettings

    ''' <summary>
    ''' Instances cannot be changed after construction; to look in another folder or toggle the
    ''' subfolder, create a new instance.
    ''' </summary>
    Public Class QuestionnaireSetImpl

        ''' <summary>
        ''' Full file paths, assigned only in the constructor and exposed through the read-only
        ''' properties below.
        ''' </summary>
        Private pGlobalSettingsPath As String
        Private pLayoutAreasPDPath As String
        Private pLayoutAreasCDPath As String
        Private pLayoutAreasGQPath As String
        Private pFixTextsPath As String
        Private pSpecificTextFieldsPDPath As String
        Private pSpecificTextFieldsCDPath As String
        Private pUserFieldsPath As String
        Private pLayoutPDPath As String
        Private pLayoutCDPath As String
        Private pLayoutGQPath As String
        Private pStdTextsPDPath As String
        Private pStdTextsCDPath As String
        Private pUserDataPath As String
        Private pChartsPath As String

        Public ReadOnly Property GlobalSettingsPath() As String
            Get
                Return pGlobalSettingsPath
            End Get
        End Property

        Public ReadOnly Property LayoutAreasPDPath() As String
            Get
                Return pLayoutAreasPDPath
            End Get
        End Property

        Public ReadOnly Property LayoutAreasCDPath() As String
            Get
                Return pLayoutAreasCDPath
            End Get
        End Property

        Public ReadOnly Property LayoutAreasGQPath() As String
            Get
                Return pLayoutAreasGQPath
            End Get
        End Property

        Public ReadOnly Property FixTextsPath() As String
            Get
                Return pFixTextsPath
            End Get
        End Property

        Public ReadOnly Property SpecificTextFieldsPDPath() As String
            Get
                Return pSpecificTextFieldsPDPath
            End Get
        End Property

        Public ReadOnly Property SpecificTextFieldsCDPath() As String
            Get
                Return pSpecificTextFieldsCDPath
            End Get
        End Property

        Public ReadOnly Property UserFieldsPath() As String
            Get
                Return pUserFieldsPath
            End Get
        End Property

        Public ReadOnly Property LayoutPDPath() As String
            Get
                Return pLayoutPDPath
            End Get
        End Property

        Public ReadOnly Property LayoutCDPath() As String
            Get
                Return pLayoutCDPath
            End Get
        End Property

        Public ReadOnly Property LayoutGQPath() As String
            Get
                Return pLayoutGQPath
            End Get
        End Property

        Public ReadOnly Property StdTextsPDPath() As String
            Get
                Return pStdTextsPDPath
            End Get
        End Property

        Public ReadOnly Property StdTextsCDPath() As String
            Get
                Return pStdTextsCDPath
            End Get
        End Property

        Public ReadOnly Property UserDataPath() As String
            Get
                Return pUserDataPath
            End Get
        End Property

        Public ReadOnly Property ChartsPath() As String
            Get
                Return pChartsPath
            End Get
        End Property

        ''' <summary>
        ''' basicApplicationPath must not be Nothing, since EndsWith is called on it. The argument
        ''' is passed ByVal, so appending a backslash does not affect the caller's variable.
        ''' </summary>
        Public Sub New(ByVal basicApplicationPath As String, _
                       ByVal useQuestionnairesSubFolder As Boolean)

            ' A backslash is added only when missing, so "App" and "App\" produce the same base
            ' folder.
            If Not basicApplicationPath.EndsWith("\") Then
                basicApplicationPath &= "\"
            End If

            Dim quesPath As String = basicApplicationPath
            ' With the subfolder flag the base becomes, for example, "App\Questionnaires\". Each
            ' path below is that folder followed by one file-name constant.
            If useQuestionnairesSubFolder Then
                quesPath &= "Questionnaires\"
            End If

            ' Nothing here checks that the files exist; allFilesExists does that.
            pGlobalSettingsPath = quesPath & AssessmentConfiguration._globalSettingsFileName
            pLayoutAreasPDPath = quesPath & AssessmentConfiguration._layoutAreasPDFileName
            pLayoutAreasCDPath = quesPath & AssessmentConfiguration._layoutAreasCDFileName
            pLayoutAreasGQPath = quesPath & AssessmentConfiguration._layoutAreasGQFileName
            pFixTextsPath = quesPath & AssessmentConfiguration._fixTextsFileName
            pSpecificTextFieldsPDPath = quesPath & AssessmentConfiguration._specificTextFieldsPDFileName
            pSpecificTextFieldsCDPath = quesPath & AssessmentConfiguration._specificTextFieldsCDFileName
            pUserFieldsPath = quesPath & AssessmentConfiguration._userFieldsFileName
            pLayoutPDPath = quesPath & AssessmentConfiguration._layoutPDFileName
            pLayoutCDPath = quesPath & AssessmentConfiguration._layoutCDFileName
            pLayoutGQPath = quesPath & AssessmentConfiguration._layoutGQFileName
            pStdTextsPDPath = quesPath & AssessmentConfiguration._stdTextsPDFileName
            pStdTextsCDPath = quesPath & AssessmentConfiguration._stdTextsCDFileName
            pUserDataPath = quesPath & AssessmentConfiguration._userDataFileName
            pChartsPath = quesPath & AssessmentConfiguration._chartsFileName

        End Sub

        ''' <summary>
        ''' Returns True only when all fifteen files exist. VB's And does not short-circuit, so
        ''' File.Exists runs for every path even after one is missing. File.Exists returns False
        ''' rather than throwing for inaccessible or malformed paths.
        ''' </summary>
        Public Function allFilesExists() As Boolean

            Dim exists As Boolean = True

            ' Starting from True, a single False from any check keeps the result False.
            exists = exists And File.Exists(GlobalSettingsPath)
            exists = exists And File.Exists(LayoutAreasPDPath)
            exists = exists And File.Exists(LayoutAreasCDPath)
            exists = exists And File.Exists(LayoutAreasGQPath)
            exists = exists And File.Exists(FixTextsPath)
            exists = exists And File.Exists(SpecificTextFieldsPDPath)
            exists = exists And File.Exists(SpecificTextFieldsCDPath)
            exists = exists And File.Exists(UserFieldsPath)
            exists = exists And File.Exists(LayoutPDPath)
            exists = exists And File.Exists(LayoutCDPath)
            exists = exists And File.Exists(LayoutGQPath)
            exists = exists And File.Exists(StdTextsPDPath)
            exists = exists And File.Exists(StdTextsCDPath)
            exists = exists And File.Exists(UserDataPath)
            exists = exists And File.Exists(ChartsPath)

            ' The result does not say which file is missing; callers that need that must test the
            ' individual path properties.
            Return exists

        End Function

    End Class

End Namespace
