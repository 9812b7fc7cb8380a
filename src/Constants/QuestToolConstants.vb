' Holds tool-edition checks and the process-control answer mapping. IsMasterTool and IsPAM4 test
' the running assembly's name against a fixed prefix, ignoring case. PROCESS_CONTROL_LIST builds a
' two-entry Yes/No list on first use and keeps it. getCorrectMappingValueForProcessControl looks
' up a stored key in that list and falls back to one of its two entries.
Imports Torrelio.QuestTool.SupportingControls

Namespace Constants
Public NotInheritable Class QuestToolConstants
    ' values defined for the automotive tool
    Private Const SPICE_MASTER_ASSEMBLYNAME_START As String = "SPiCE_Master"
    Private Const SPICE_PAM4x As String = "SPiCE121_Automotive4"
    Public Const PROCESS_CONTROL_USERFIELD_TYPENAME As String = "processControl"
    Public Const PROCESS_CONTROL_MAPPING_DEFAULT_KEY As Integer = 0
    Public Const PROCESS_CONTROL_MAPPING_YES_KEY As Integer = 0
    Public Const PROCESS_CONTROL_MAPPING_NO_KEY As Integer = 2
    Public Const CONTROL_OBJECTIVE_BACKGROUND_COLOR As String = "208,255,255"
    Public Const WAVE_PROCESS_BACKGROUND_COLOR As String = "208,255,160"

    ' report min tool version to show the PAM sheet in the report
    Public Const MIN_TOOL_VERSION_TO_SHOW_PAM As String = "3.3.0"

    ' values the user is able to interact with
    Private Shared _PROCESS_CONTROL_LIST As List(Of KeyVal)
    Private Sub New()
        ' Prevent instance of this Class
    End Sub

    Public Shared ReadOnly Property IsMasterTool As Boolean
        Get
            Dim an As String = My.Application.Info.AssemblyName
            ' Both sides are lowercased, so an assembly name starting "SPICE_MASTER" also counts
            ' as the master tool.
            Return an.ToLower.StartsWith(SPICE_MASTER_ASSEMBLYNAME_START.ToLower)
        End Get
    End Property

    Public Shared ReadOnly Property IsPAM4 As Boolean
        Get
            Dim an As String = My.Application.Info.AssemblyName
            Return an.ToLower.StartsWith(SPICE_PAM4x.ToLower)
        End Get
    End Property
    Public Shared ReadOnly Property PROCESS_CONTROL_LIST As List(Of KeyVal)
        Get
            If IsNothing(_PROCESS_CONTROL_LIST) Then
                _PROCESS_CONTROL_LIST = New List(Of KeyVal)
                _PROCESS_CONTROL_LIST.Add(New KeyVal(PROCESS_CONTROL_MAPPING_YES_KEY, "Yes"))
                _PROCESS_CONTROL_LIST.Add(New KeyVal(PROCESS_CONTROL_MAPPING_NO_KEY, "No"))
            End If
            Return _PROCESS_CONTROL_LIST
        End Get
    End Property

    ''' <summary>
    ''' Returns the first list entry whose key equals the value, so 0 gives Yes and 2 gives No. The
    ''' value 1 has no entry and falls back to Yes, and any other value, such as 5 or -1, falls back
    ''' to No. The result is never Nothing, because the list always holds two entries.
    ''' </summary>
    Public Shared Function getCorrectMappingValueForProcessControl(has2beAnswered As Integer) As KeyVal
        Dim result As KeyVal = Nothing
        For Each mk As KeyVal In PROCESS_CONTROL_LIST
            If mk.Key = has2beAnswered Then
                result = mk
                Exit For
            End If
        Next
        If IsNothing(result) Then
            If (has2beAnswered = 1) Then
                result = PROCESS_CONTROL_LIST(0)
            Else ' for all other values we display no
                result = PROCESS_CONTROL_LIST(1)
            End If
            Debug.Print("no default mapping key selected")
        End If
        Return result
    End Function
End Class
End Namespace
