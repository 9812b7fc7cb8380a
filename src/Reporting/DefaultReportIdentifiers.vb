' Holds the fixed string keys that name report building blocks, plus three two-letter prefixes.
' The private constructor prevents instances, so the class is used only through its constants and
' the shared getDefaultIdentifiers.
Namespace Reporting
Public NotInheritable Class DefaultReportIdentifiers

    Public Const ALL_PROCESSES As String = "AllProcesses"
    Public Const ALL_CHARTS As String = "AllCharts"
    Public Const ALL_GENERAL_QUESTIONS As String = "AllGeneralQuestions"
    Public Const GENERIC_PROCESS As String = "AnyProcess"
    Public Const TOOL_TITLE As String = "ReportToolTitle"
    Public Const RULE_CHECK_RESULT As String = "RuleCheckResult"
    Public Const DOC_LIST As String = "DocList"
    Public Const CHART As String = "CHART"
    Public Const PROCESS_CHART As String = "ProcessChart"
    Public Const USERFIELD_PREFIX As String = "UF"
    Public Const PROCSPECTEXT_PREFIX As String = "PT"
    Public Const FIXTEXT_PREFIX As String = "FT"

    Private Sub New()

    End Sub

    ''' <summary>
    ''' Builds a new list on each call, so a caller can change it freely. Seven keys are included;
    ''' CHART, PROCESS_CHART and the three prefixes are left out.
    ''' </summary>
    Public Shared Function getDefaultIdentifiers() As List(Of String)
        Dim identifiers As New List(Of String)

        identifiers.Add(ALL_PROCESSES)
        identifiers.Add(ALL_CHARTS)
        identifiers.Add(ALL_GENERAL_QUESTIONS)
        identifiers.Add(GENERIC_PROCESS)
        identifiers.Add(TOOL_TITLE)
        identifiers.Add(RULE_CHECK_RESULT)
        identifiers.Add(DOC_LIST)

        Return identifiers
    End Function

End Class
End Namespace
