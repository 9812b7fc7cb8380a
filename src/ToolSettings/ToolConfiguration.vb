' Holds process-wide tool state in shared fields: the current GUI language, the tool font, the
' tool name, and the current PAM name and description. The class is NotInheritable with a private
' constructor, so everything is reached through shared properties and all callers see one value.
Imports Torrelio.QuestTool.Languages
Imports Torrelio.QuestTool.ToolSettings.ColorSchemes


Namespace ToolSettings
Public NotInheritable Class ToolConfiguration

    #Region "Private Variables"
    Private Shared ToolConfCurrentLanguage As GuiLanguage
    ''' <summary>
    ''' Every reader of ToolFont receives this same Font instance until the setter replaces it.
    ''' </summary>
    Private Shared ToolConfToolFont As Font = New Font("Arial", 12, FontStyle.Regular)
    Private Shared toolToolName As String = ""
    Private Shared _CurrentPAMName As String = ""
    Private Shared _CurrentPAMDescription As String = ""
    
    Private Sub New()
        ToolConfCurrentLanguage = New GuiLanguage()
    End Sub

    #End Region
    #Region "Public Properties"
    
    ''' <summary>
    ''' Because this is a Const, any branch on it is fixed at build time.
    ''' </summary>
    Public Const IS_DEBUG_MODE as Boolean = False
    

    #Region "Membervariables Getter / Setter"

    Public Shared Property ToolFont() As Font
        Get
            Return ToolConfToolFont
        End Get
        Set(ByVal value As Font)
            ToolConfToolFont = value
        End Set
    End Property


    Public Shared ReadOnly Property ToolName() as String
        Get
            ' The name is resolved lazily and cached. The first read takes the assembly Title, or
            ' the assembly name when Title is empty, and later reads return the cached value. An
            ' empty result is looked up again on the next read.
            If (String.IsNullOrEmpty(toolToolName)) Then
                If (Not String.IsNullOrEmpty(My.Application.Info.Title)) Then
                    toolToolName = My.Application.Info.Title
                Else
                    toolToolName = My.Application.Info.AssemblyName
                End If
            End If
            Return toolToolName
        End Get
    End Property

    Public Shared Property CurrentToolLanguage() As GuiLanguage
        Get
            Return ToolConfCurrentLanguage
        End Get
        Set(ByVal value As GuiLanguage)
            ToolConfCurrentLanguage = value
        End Set
    End Property

    Public Shared Property CurrentPAMName() As String
        Get
            Return _CurrentPAMName
        End Get
        Set(ByVal value As String)
            _CurrentPAMName = value
        End Set
    End Property

    Public Shared Property CurrentPAMDescription() As String
        Get
            Return _CurrentPAMDescription
        End Get
        Set(ByVal value As String)
            _CurrentPAMDescription = value
        End Set
    End Property

    

#End Region

    #End Region

End Class


End Namespace
