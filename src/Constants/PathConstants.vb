Imports System.ComponentModel
Imports System.IO

Imports Torrelio.QuestTool.Languages
Imports Torrelio.QuestTool.Logging
Imports Torrelio.Activation

Namespace Constants
''' <summary>
''' Single shared instance that builds install and data folder paths. Every non-empty path it
''' returns ends with a backslash, so names can be appended directly.
''' </summary>
Public NotInheritable Class PathConstants
    Implements INotifyPropertyChanged

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''' this stuff stays even if running from x86 ''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Const MANUFACTURER As String = "TORRELIO"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''' Single Tool Specific Values - start '''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private CONST RESOURCES_FOLDER As String = "Resources"
    Private CONST HELP_FILE_NAME As String = "HelpFile.chm"
    Public CONST QUESTIONNAIRES_FOLDER As String = "Questionnaires"
    Public CONST QUESTIONNAIRES_FILES_EXTENSION As String = "xmq" ' xml management 
    Public CONST BOILER_PLATES_FILE_EXTENSION As String = "bmq" ' boilerplates management
    Public CONST DOC_LIST_FILE_EXTENSION As String = "dmq" ' document management
    ''''''''''''''''''start color settings
    Public Const COLOR_FILE_PREFIX As String = "color_"
    Public Const COLOR_FILE_EXTENSION As String = ".xml"
    ' Prefix: color_ - COLOR_FILE_PREFIX
    ' Postfix: VersionNumber - COLOR_FILE_EXTENSION - example color_3.2.xml - in ToolSettings
    ' Path: c:\Users\<Username>\AppData\Local\TORRELIO\Quest <Version>
    ' Path: c:\ProgramData\TORRELIO\Quest <Version>
    ''''''''''''''''''end color settings
    Public CONST DEMO_FILE_NAME_WITHOUT_EXTENSION As String = "demo" ' demo file for demo purposes
    ' spell checker
    Public CONST SPELL_DICT_DE As String = "SpellDictDE.dct"
    Public CONST SPELL_DICT_EN As String = "SpellDictEN.dct"
    ' report template folder
    Public CONST CUSTOM_HTML_REPORT_STYLE_FILE As String = "reportStyle.css" ' custom html report style file
    Public CONST CUSTOM_TEMPLATES_FOLDER As String = "CustomTemplates" ' custom templates folder
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''' Single Tool Specific Values - end ''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private _StartupPath As String = ""
    Public Property StartupPath As String
        Get
            ' Filled on first read and cached; later reads return the cached value.
            If (String.IsNullOrEmpty(_StartupPath)) Then
                _StartupPath = slashify(Application.StartupPath)
            End If
            Return _StartupPath
        End Get
        Private Set(value As String)
            _StartupPath = value
            Me.NotifyPropertyChanged("StartupPath")
        End Set
    End Property
    ''' <summary>
    ''' Same folder as getMyCommonDocPath, with no version subfolder, e.g.
    ''' "&lt;CommonDocuments&gt;\TORRELIO\&lt;title&gt;\".
    ''' </summary>
    ReadOnly Property ColorSettingsFolder As String
        Get
            Return getMyCommonDocPath()
        End Get
    End Property

    Private _ResourcePath As String = ""
    Public ReadOnly Property ResourcePath As String
        Get
            ' Cached on first read, so it is built from StartupPath as it was at that moment.
            If (String.IsNullOrEmpty(_ResourcePath)) Then
                _ResourcePath = slashify(StartupPath + RESOURCES_FOLDER)
            End If
            Return _ResourcePath
        End Get
    End Property

    ReadOnly Property GetResourcePathInCurrentLanguage As String
        Get
            ' Not cached, so it follows a change of CurrentToolLanguage, e.g.
            ' "<startup>\Resources\<language folder>\".
            GetResourcePathInCurrentLanguage = slashify(ResourcePath + Torrelio.QuestTool.ToolSettings.ToolConfiguration.CurrentToolLanguage.FolderName)
        End Get
    End Property

    Public Function GetHelpFilePath() As String
        GetHelpFilePath = GetResourcePathInCurrentLanguage + HELP_FILE_NAME
    End Function

    Private Shared Function getCustomToolFolderPart() As String
        ' E.g. "TORRELIO\<application title>\"; used as a suffix for both the common documents
        ' path and the local app data path.
        Return PathConstants.MANUFACTURER & "\" + My.Application.Info.Title + "\"
    End Function

    Private _DefaultQuestionnairePath As String = ""
    Public Property DefaultQuestionnairePath As String
        Get
            ' An empty value triggers a rebuild, so assigning "" makes the next read recompute the
            ' path.
            If (String.IsNullOrEmpty(_DefaultQuestionnairePath)) Then ' from common documents
                _DefaultQuestionnairePath = getQuestionnairePath()
            End If
            Return _DefaultQuestionnairePath
        End Get
        Set(value As String)
            _DefaultQuestionnairePath = value
            Me.NotifyPropertyChanged("DefaultQuestionnairePath")
        End Set
    End Property

    Private _CustomTemplatesPath As String = ""
    Public Property CustomTemplatesPath As String
        Get
            ' Stays "" until updatePaths runs, and stays "" under manual activation.
            Return _CustomTemplatesPath
        End Get
        Set(value As String)
            _CustomTemplatesPath = value
            Me.NotifyPropertyChanged("CustomTemplatesPath")
        End Set
    End Property

    Private Function getQuestionnairePath() As String
        Dim Path As String = StartupPath
        ' Activated installs keep questionnaires per version, e.g.
        ' "<CommonDocuments>\TORRELIO\<title>\3.3.0\Questionnaires\"; otherwise they live under
        ' the startup folder.
        If (RegistrationInformation.Instance().ActivationScope = ActivationScope.LocalMachine OrElse RegistrationInformation.Instance().ActivationScope = ActivationScope.CurrentUser) Then
            Path = getMyCommonDocPath()
            Path += My.Application.Info.Version.ToString(3) & "\"
        End If
        Path += QUESTIONNAIRES_FOLDER & "\" ' MainGui -> Questionnaire
        Return Path
    End Function

    Private Function getCustomTemplatesPath() As String
        Dim Path As String = ""
        If (RegistrationInformation.Instance().ActivationScope = ActivationScope.LocalMachine OrElse RegistrationInformation.Instance().ActivationScope = ActivationScope.CurrentUser) Then
            ' Unlike questionnaires, this folder has no version subfolder, so all versions share
            ' one set of custom templates.
            Path = getMyCommonDocPath()
        Else ' activation scope ActivationScope.Manual
            ' we do not have any installation path individuals can use to manage their custom templates
            Return ""
        End If
        Path += CUSTOM_TEMPLATES_FOLDER & "\"
        ' we check whether the folder folder exists; if not it will be created
        ' initially all files in the resource folder's CustomTemplates folder will be copied
        ' this will be done if the project does not yet exist
        If Not Directory.Exists(Path) Then
            Try
                Directory.CreateDirectory(Path)
                ' we have to copy the custom templates into this folder before the first start
                If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.ToolSettings) Then
                    Dim fromDirectory As String
                    Dim toDirectory As String
                    Dim fi As FileInfo
                    Dim fileName As String
                    ' Sorting by GuiLanguageId gives a fixed copy order. A duplicate id makes Add
                    ' throw, which ends the copy in the Catch below.
                    Dim sortedGuiLanguages As SortedList(Of String, GuiLanguage) = New SortedList(Of String, GuiLanguage)
                    ' to create a sorted list of all Languages
                    For Each language As GuiLanguage In AssessmentTool.ToolSettings.GuiLanguages.Values
                        sortedGuiLanguages.Add(language.GuiLanguageId, language)
                    Next
                    For Each language As GuiLanguage In sortedGuiLanguages.Values
                        Dim langFolder As String = language.FolderName
                        fromDirectory = ResourcePath + langFolder + "\"
                        toDirectory = Path + langFolder + "\"
                        If Not Directory.Exists(toDirectory) Then
                            Directory.CreateDirectory(toDirectory)
                        End If
                        ' copy stuff
                        Dim dir As New DirectoryInfo(fromDirectory + CUSTOM_TEMPLATES_FOLDER)
                        If (dir.Exists) Then
                            ' AllDirectories includes nested folders; their relative structure is
                            ' rebuilt under the matching language folder.
                            For Each fi In dir.GetFiles("*.*", SearchOption.AllDirectories)
                                ' Skips "~$" files, the lock files Office leaves beside open
                                ' documents.
                                If (Not fi.Name.StartsWith("~$")) Then
                                    fromDirectory = fi.FullName
                                    toDirectory = fi.DirectoryName
                                    ' Relative subfolder. E.g. a file in
                                    ' "...\CustomTemplates\Word" gives "\Word", then "Word\", then
                                    ' "<Path><lang>\Word\". A file at the top gives "", then
                                    ' "<Path><lang>\".
                                    toDirectory = toDirectory.Substring(dir.FullName.Length)
                                    If (toDirectory.Length > 0) Then
                                        ' remove leading backslash
                                        If (toDirectory = "\") Then
                                            toDirectory = ""
                                        ElseIf (toDirectory.StartsWith("\")) Then
                                            toDirectory = toDirectory.Substring(1)
                                        End If
                                    End If
                                    toDirectory = slashify(toDirectory)
                                    toDirectory = langFolder + "\" + toDirectory
                                    toDirectory = Path + toDirectory
                                    If Not Directory.Exists(toDirectory) Then
                                        Directory.CreateDirectory(toDirectory)
                                    End If
                                    ' target file
                                    fileName = fi.Name
                                    toDirectory += fileName
                                    ' Overwrite is allowed, though the target folder was just
                                    ' created, so there are normally no existing files.
                                    File.Copy(fromDirectory, toDirectory, True)
                                End If
                            Next
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Any error stops the remaining copies; the path is still returned, so callers get
                ' a folder that may be incomplete.
                Logger.log(Me).Debug("Could not create folder for the tool's Custom Templates ... " + Path)
            End Try
        End If
        Return Path
    End Function

    Public Function getMyCommonDocPath() As String
        Dim Path As String

        Path = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
        ' Mono knows no common documents folder and gives ""; the user's documents folder stands in.
        If String.IsNullOrEmpty(Path) Then Path = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Path = slashify(Path)
        Path += getCustomToolFolderPart()
        Return Path
    End Function
    Public Function getMyLocalAppDataPath() As String
        Dim Path As String

        Path = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Path = slashify(Path)
        Path += getCustomToolFolderPart()
        Return Path
    End Function

    Public Sub updatePaths()
        ' Reads RegistrationInformation, so call this after activation is known. The questionnaire
        ' path is set first, because the existence check below depends on it.
        DefaultQuestionnairePath = getQuestionnairePath()
        If (Not Directory.Exists(DefaultQuestionnairePath())) Then
            FileHandling.copyDefaultQuestionnaire()
        End If
        CustomTemplatesPath = getCustomTemplatesPath()
    End Sub

    ''' <summary>
    ''' "C:\App" becomes "C:\App\" (the platform's separator, so that image files, which the drawing
    ''' library opens by the literal path, are found on Mono too); Nothing or "" is returned unchanged.
    ''' </summary>
    Private Shared Function slashify(input As String) As String
        Dim sb As String

        sb = input
        If (Not String.IsNullOrEmpty(sb) AndAlso Not sb.EndsWith("\") AndAlso Not sb.EndsWith(IO.Path.DirectorySeparatorChar)) Then
            sb += IO.Path.DirectorySeparatorChar
        End If

        Return sb
    End Function

    Private Sub New()
    End Sub

    Private Shared _Instance As PathConstants = Nothing
    Public Shared Function Instance() As PathConstants
        ' Created on first call; all callers share this instance and its cached paths.
        If (IsNothing(_Instance)) Then
            _Instance = New PathConstants()
        End If

        Return _Instance
    End Function

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub NotifyPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
End Namespace
