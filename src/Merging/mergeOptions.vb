' Carries the settings a merge run reads: the file to merge, the prefixes, which data categories
' to include, which side wins, the scope, and whether to run automatically or step by step. Its
' nested enums name the choices for scope, priority, merge type and step-by-step scope.
Option Explicit On
Option Strict On

Namespace Merging
    Public Class MergeOptions
        ''' <summary>
        ''' The enum values are numbered from 0 in the order written, so inserting a value in the
        ''' middle renumbers the ones after it.
        ''' </summary>
        Public Enum MergeScope As Integer
            CurrentProcess
            AllSelectedProcesses
            WholeQuestionnaire
            OnlyGeneralQuestions
        End Enum
        Public Enum Priorities As Integer
            CurrentQuestionnaire
            ImportedQuestionnaire
        End Enum
        Public Enum MergeTypes As Integer
            AutomaticMerge
            StepByStepMerge
        End Enum
        Public Enum MergeStepByStepScopes As Integer
            AllUserFields
            DifferentValues
        End Enum
#Region "Properties"
        ''' <summary>
        ''' A new instance starts with empty strings and every Include flag set to False, so each
        ''' category must be switched on before it takes part.
        ''' </summary>
        Public Property PathToFile() As String = ""
        Public Property PrefixCurrent() As String = ""
        Public Property PrefixMergeFile() As String = ""
        Public Property IncludeRatings() As Boolean = False
        Public Property IncludeNotes() As Boolean = False
        Public Property CombineNotes() As Boolean = False
        Public Property AppendPrefixToNotes() As Boolean = False
        Public Property IncludeInspections() As Boolean = False
        Public Property IncludeAttributeRating() As Boolean = False
        Public Property OnlyIfFirstIsEmpty() As Boolean = False
        ''' <summary>
        ''' By default the current questionnaire has priority, the scope is the current process and
        ''' the merge is automatic.
        ''' </summary>
        Public Property Priority() As Priorities = Priorities.CurrentQuestionnaire
        Public Property AppendValuesToProcess() As Boolean = False
        Public Property WhatToMerge() As MergeScope = MergeScope.CurrentProcess

        Public Property IncludeGeneralQuestions() As Boolean = False
        Public Property IncludeChartingValues() As Boolean = False
        Public Property MergeType As MergeTypes = MergeTypes.AutomaticMerge
        ''' <summary>
        ''' StepByStepScope keeps its AllUserFields default even when MergeType is AutomaticMerge.
        ''' </summary>
        Public Property StepByStepScope As MergeStepByStepScopes = MergeStepByStepScopes.AllUserFields
#End Region
    End Class
End Namespace
