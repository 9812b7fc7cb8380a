Namespace ToolSettings
''' <summary>
''' Merge options. Booleans start False, Integers 0 and Strings Nothing, so a fresh instance has
''' every Include flag off and no file path until the caller sets values.
''' </summary>
Public Class MergeUserSettings
    ''' <summary>
    ''' These backing fields are the class's only state. Each one is Private and is read and written
    ''' only through the matching property below. Reading a property therefore always returns the
    ''' last value assigned through it.
    ''' </summary>
    Private pPathToFile As String
    Private pPrefixCurrent As String
    Private pPrefixMergeFile As String
    Private pIncludeRatings As Boolean
    Private pIncludeNotes As Boolean
    Private pCombineNotes As Boolean
    Private pAppendPrefixToNotes As Boolean
    Private pIncludeInspections As Boolean
    Private pIncludeAttributeRating As Boolean
    Private pOnlyWhenFirstIsEmpty As Boolean
    ''' <summary>
    ''' PriorityAutoMerge and StepByStepScope are Strings with no fixed set of values here; callers
    ''' decide which values they accept.
    ''' </summary>
    Private pPriorityAutoMerge As String
    Private pAppendValuesToFirstProcess As Boolean
    ''' <summary>
    ''' WhatToMergeAutomatic and WhatToMergeStepByStep are separate Integer fields, as are the two
    ''' IncludeGeneralQuestions flags. Changing an option for one mode leaves the other mode
    ''' untouched.
    ''' </summary>
    Private pWhatToMergeAutomatic As Integer
    Private pIncludeGeneralQuestionsAutomatic As Boolean
	''' <summary>
	''' This option has no StepByStep counterpart.
	''' </summary>
	Private pIncludeChartingValuesAutomatic As Boolean
    Private pStepByStepScope As String
    Private pWhatToMergeStepByStep As Integer
    Private pIncludeGeneralQuestionsStepByStep As Boolean
    Private pSelectedTab As String

    ''' <summary>
    ''' PathToFile stores the string exactly as given. No check is made for existence, format or
    ''' trimming, so an empty string or Nothing is kept as is.
    ''' </summary>
    Public Property PathToFile() As String
        Get
            Return pPathToFile
        End Get
        Set(ByVal value As String)
            pPathToFile = value
        End Set
    End Property
    ''' <summary>
    ''' PrefixCurrent and PrefixMergeFile are independent. Nothing here requires them to differ or
    ''' to be non-empty.
    ''' </summary>
    Public Property PrefixCurrent() As String
        Get
            Return pPrefixCurrent
        End Get
        Set(ByVal value As String)
            pPrefixCurrent = value
        End Set
    End Property
    Public Property PrefixMergeFile() As String
        Get
            Return pPrefixMergeFile
        End Get
        Set(ByVal value As String)
            pPrefixMergeFile = value
        End Set
    End Property
    ''' <summary>
    ''' Each Include flag is stored on its own. Setting one never changes another, so any
    ''' combination of True and False values can be held at once.
    ''' </summary>
    Public Property IncludeRatings() As Boolean
        Get
            Return pIncludeRatings
        End Get
        Set(ByVal value As Boolean)
            pIncludeRatings = value
        End Set
    End Property
    Public Property IncludeNotes() As Boolean
        Get
            Return pIncludeNotes
        End Get
        Set(ByVal value As Boolean)
            pIncludeNotes = value
        End Set
    End Property
    ''' <summary>
    ''' CombineNotes keeps its value whatever IncludeNotes holds. Turning IncludeNotes off does not
    ''' clear CombineNotes or AppendPrefixToNotes, so turning it back on finds the earlier choices
    ''' still set.
    ''' </summary>
    Public Property CombineNotes() As Boolean
        Get
            Return pCombineNotes
        End Get
        Set(ByVal value As Boolean)
            pCombineNotes = value
        End Set
    End Property
    ''' <summary>
    ''' AppendPrefixToNotes accepts True even while PrefixCurrent or PrefixMergeFile is still
    ''' Nothing. No link between the flag and the prefix strings is enforced here.
    ''' </summary>
    Public Property AppendPrefixToNotes() As Boolean
        Get
            Return pAppendPrefixToNotes
        End Get
        Set(ByVal value As Boolean)
            pAppendPrefixToNotes = value
        End Set
    End Property
    Public Property IncludeInspections() As Boolean
        Get
            Return pIncludeInspections
        End Get
        Set(ByVal value As Boolean)
            pIncludeInspections = value
        End Set
    End Property
    Public Property IncludeAttributeRating() As Boolean
        Get
            Return pIncludeAttributeRating
        End Get
        Set(ByVal value As Boolean)
            pIncludeAttributeRating = value
        End Set
    End Property
    ''' <summary>
    ''' OnlyWhenFirstIsEmpty is one shared flag, not a per-item option. Nothing in this class ties
    ''' it to ratings, notes, inspections or attribute ratings in particular.
    ''' </summary>
    Public Property OnlyWhenFirstIsEmpty() As Boolean
        Get
            Return pOnlyWhenFirstIsEmpty
        End Get
        Set(ByVal value As Boolean)
            pOnlyWhenFirstIsEmpty = value
        End Set
    End Property
    ''' <summary>
    ''' The setter keeps case and whitespace unchanged. For example, "First" and "first " stay
    ''' distinct values, because no comparison or normalising happens in this class.
    ''' </summary>
    Public Property PriorityAutoMerge() As String
        Get
            Return pPriorityAutoMerge
        End Get
        Set(ByVal value As String)
            pPriorityAutoMerge = value
        End Set
    End Property
    Public Property AppendValuesToFirstProcess() As Boolean
        Get
            Return pAppendValuesToFirstProcess
        End Get
        Set(ByVal value As Boolean)
            pAppendValuesToFirstProcess = value
        End Set
    End Property
    ''' <summary>
    ''' Any Integer is accepted, negative values included. Zero is also the value before any
    ''' assignment, so a stored 0 cannot show whether the caller set it or never set it.
    ''' </summary>
    Public Property WhatToMergeAutomatic() As Integer
        Get
            Return pWhatToMergeAutomatic
        End Get
        Set(ByVal value As Integer)
            pWhatToMergeAutomatic = value
        End Set
    End Property
    Public Property IncludeGeneralQuestionsAutomatic() As Boolean
        Get
            Return pIncludeGeneralQuestionsAutomatic
        End Get
        Set(ByVal value As Boolean)
            pIncludeGeneralQuestionsAutomatic = value
        End Set
    End Property
    Public Property IncludeChartingValuesAutomatic() As Boolean
        Get
            Return pIncludeChartingValuesAutomatic
        End Get
        Set(ByVal value As Boolean)
            pIncludeChartingValuesAutomatic = value
        End Set
    End Property
    Public Property StepByStepScope() As String
        Get
            Return pStepByStepScope
        End Get
        Set(ByVal value As String)
            pStepByStepScope = value
        End Set
    End Property
    ''' <summary>
    ''' This field has the same range behaviour as WhatToMergeAutomatic: no bounds check is made,
    ''' and a new instance reports 0 until assigned.
    ''' </summary>
    Public Property WhatToMergeStepByStep() As Integer
        Get
            Return pWhatToMergeStepByStep
        End Get
        Set(ByVal value As Integer)
            pWhatToMergeStepByStep = value
        End Set
    End Property
	
    ''' <summary>
    ''' This flag is held apart from IncludeGeneralQuestionsAutomatic, so a caller copying settings
    ''' between modes must assign each flag separately.
    ''' </summary>
    Public Property IncludeGeneralQuestionsStepByStep() As Boolean
        Get
            Return pIncludeGeneralQuestionsStepByStep
        End Get
        Set(ByVal value As Boolean)
            pIncludeGeneralQuestionsStepByStep = value
        End Set
    End Property
	
    ''' <summary>
    ''' SelectedTab is a plain string with no link to the other options. It is Nothing until set and
    ''' is returned verbatim.
    ''' </summary>
    Public Property SelectedTab() As String
        Get
            Return pSelectedTab
        End Get
        Set(ByVal value As String)
            pSelectedTab = value
        End Set
    End Property
End Class
End Namespace
