' Holds the column keys and item colors shared by the merge-results display, inside a class that
' cannot be created or inherited. The keys come in three groups (ratings "mR", notes "mN" and
' attribute ratings "mAR"), and each group has the same five digit suffixes. The three colors
' carry the same names as the middle three suffixes: current quest, merge file and not affected.
Option Strict Off
Option Explicit On

Imports System.Drawing

Namespace Merging.MergeResults.Constants
    Public NotInheritable Class MergeResultsConstants
        Public Const FLEX_COL_PROCESS_NAME = "processName"
        Public Const FLEX_COL_MERGE_STATUS = "mergeStatus"
        ''' <summary>
        ''' The digit suffix keeps the same meaning in every group: 0 is empty-first, 1 is current,
        ''' 2 is merge, 3 is not affected and 4 is empty-last. A new group should follow that
        ''' numbering.
        ''' </summary>
        Public Const FLEX_COL_MERGE_RATINGS_EMPTY_FIRST = "mR0"
        Public Const FLEX_COL_MERGE_RATINGS_CURRENT = "mR1"
        Public Const FLEX_COL_MERGE_RATINGS_MERGE = "mR2"
        Public Const FLEX_COL_MERGE_RATINGS_NOT_AFFECTED = "mR3"
        Public Const FLEX_COL_MERGE_RATINGS_EMPTY_LAST = "mR4"
        Public Const FLEX_COL_MERGE_NOTES_EMPTY_FIRST = "mN0"
        Public Const FLEX_COL_MERGE_NOTES_CURRENT = "mN1"
        Public Const FLEX_COL_MERGE_NOTES_MERGE = "mN2"
        Public Const FLEX_COL_MERGE_NOTES_NOT_AFFECTED = "mN3"
        Public Const FLEX_COL_MERGE_NOTES_EMPTY_LAST = "mN4"
        Public Const FLEX_COL_MERGE_ATTRIBUTE_RATINGS_EMPTY_FIRST = "mAR0"
        Public Const FLEX_COL_MERGE_ATTRIBUTE_RATINGS_CURRENT = "mAR1"
        Public Const FLEX_COL_MERGE_ATTRIBUTE_RATINGS_MERGE = "mAR2"
        Public Const FLEX_COL_MERGE_ATTRIBUTE_RATINGS_NOT_AFFECTED = "mAR3"
        Public Const FLEX_COL_MERGE_ATTRIBUTE_RATINGS_EMPTY_LAST = "mAR4"
        Public Shared ReadOnly Property FLEX_ITEM_COLOR_CURRENT_QUEST As Color
            Get
                Return Color.Purple
            End Get
        End Property
        Public Shared ReadOnly Property FLEX_ITEM_COLOR_MERGE_FILE As Color
            Get
                Return Color.DarkOrange
            End Get
        End Property
        Public Shared ReadOnly Property FLEX_ITEM_COLOR_NOT_AFFECTED As Color
            Get
                Return Color.DarkGray
            End Get
        End Property
        ''' <summary>
        ''' The private constructor, together with NotInheritable, blocks instances and subclasses,
        ''' so callers can reach only the shared members.
        ''' </summary>
        Private Sub New()
        End Sub
    End Class
End Namespace
