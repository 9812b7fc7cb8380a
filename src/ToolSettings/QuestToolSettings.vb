' Holds tool-wide settings: the GUI language dictionary, the design settings, and three scalar
' options with built-in defaults. Values pass through without checks.
Imports Torrelio.QuestTool.Languages
Imports System.Xml.Serialization

Namespace ToolSettings
Public Class QuestToolSettings

    #Region "Private Variables"
    ''' <summary>
    ''' Both reference fields start as Nothing, and no constructor creates them. They must be
    ''' assigned, for instance by deserialization, before callers use them.
    ''' </summary>
    Private toolGuiLangs As GuiLanguagesDictionary
    Private toolDesignSettings As DesignSettings
    Private toolShowExitMsgBox As Integer = 0
    ''' <summary>
    ''' The default extension is stored without a leading dot, so callers building a file name add
    ''' any separator themselves.
    ''' </summary>
    Private toolAssessmentFileExt As String = "ass"
    Private toolToolInfoButtonLink As String = ""
    #End Region

    #Region "Public Properties"
    Public Property GuiLanguages() As GuiLanguagesDictionary
        Get
            Return toolGuiLangs
        End Get
        Set(ByVal value As GuiLanguagesDictionary)
            toolGuiLangs = value
        End Set
    End Property
    Public Property DesignSettings() As DesignSettings
        Get
            Return toolDesignSettings
        End Get
        Set(ByVal value As DesignSettings)
            toolDesignSettings = value
        End Set
    End Property

    Public Property ShowExitMsgBox() As Integer
        Get
            Return toolShowExitMsgBox
        End Get
        Set(ByVal value As Integer)
            toolShowExitMsgBox = value
        End Set
    End Property

    Public Property AssessmentFileExtension() As String
        Get
            Return toolAssessmentFileExt
        End Get
        Set(ByVal value As String)
            toolAssessmentFileExt = value
        End Set
    End Property

    Public Property ToolInfoButtonLink() As String
        Get
            Return toolToolInfoButtonLink
        End Get
        Set(ByVal value As String)
            toolToolInfoButtonLink = value
        End Set
    End Property
#End Region
End Class

End Namespace
