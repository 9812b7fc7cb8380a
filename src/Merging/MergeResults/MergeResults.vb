' Defines the plain data shapes that hold the counts for a merge. MergeResult is the root: it
' holds two OverviewItem totals, one for processes and one for general questions, plus a
' ProcessDetail for each process key. Each ProcessDetail holds one DetailItem each for ratings,
' notes and attribute ratings. The types only store values, and the merge code fills them in.
Option Strict On
Option Explicit On

Imports System.Collections.Generic

Namespace Merging.MergeResults
    ''' <summary>
    ''' These are three separate counters that start at zero. Nothing here makes them add up to any
    ''' total.
    ''' </summary>
    Public Class DetailItem
#Region "Properties"
        Public Property AffectedFromCurrentQuest() As Integer = 0
        Public Property AffectedFromMergeFile() As Integer = 0
        Public Property NotAffected() As Integer = 0
#End Region
    End Class
    Public Class MergeResult
#Region "Field Declarations & Constructor"
        Private pOverviewProcesses As New OverviewItem
        Private pOverviewGeneralQuestions As New OverviewItem
        ''' <summary>
        ''' A SortedList keeps its entries ordered by string key, so listing them gives processes in
        ''' key order. Adding a key that is already present throws, so callers must check for an
        ''' existing entry first.
        ''' </summary>
        Private pProcessDetails As New SortedList(Of String, ProcessDetail)
#End Region
#Region "Properties"
        Public Property OverviewProcesses() As OverviewItem
            Get
                Return pOverviewProcesses
            End Get
            Set(ByVal value As OverviewItem)
                pOverviewProcesses = value
            End Set
        End Property
        Public Property OverviewGeneralQuestions() As OverviewItem
            Get
                Return pOverviewGeneralQuestions
            End Get
            Set(ByVal value As OverviewItem)
                pOverviewGeneralQuestions = value
            End Set
        End Property
        ''' <summary>
        ''' The setter swaps in the whole list and can set it to Nothing. Code that reads
        ''' ProcessDetails then has to deal with a missing list.
        ''' </summary>
        Public Property ProcessDetails() As SortedList(Of String, ProcessDetail)
            Get
                Return pProcessDetails
            End Get
            Set(ByVal value As SortedList(Of String, ProcessDetail))
                pProcessDetails = value
            End Set
        End Property
#End Region
    End Class
    Public Class OverviewItem
#Region "Properties"
        ''' <summary>
        ''' TotalAmount is stored on its own. It is not worked out from AmountOfCurrentQuest plus
        ''' AmountOfMergeFile, so callers must keep these values in step themselves.
        ''' </summary>
        Public Property TotalAmount() As Integer = 0
        Public Property AmountOfCurrentQuest() As Integer = 0
        Public Property AmountOfMergeFile() As Integer = 0
#End Region
    End Class
    Public Class ProcessDetail
#Region "Field Declarations & Constructor"
        Private pMergedRatings As New DetailItem
        Private pMergedNotes As New DetailItem
        Private pMergedAttributeRatings As New DetailItem
#End Region
#Region "Properties"
        ''' <summary>
        ''' Status starts True, while StatusInfo, ProcessName and ProcessId start as Nothing until
        ''' they are assigned.
        ''' </summary>
        Public Property Status() As Boolean = True
        Public Property StatusInfo() As String
        Public Property ProcessName() As String
        Public Property ProcessId() As String
        ''' <summary>
        ''' Each ProcessDetail makes its own three DetailItem instances when it is built, so counts
        ''' on one process never share storage with another process unless a setter gives them the
        ''' same object.
        ''' </summary>
        Public Property MergedRatings() As DetailItem
            Get
                Return pMergedRatings
            End Get
            Set(ByVal value As DetailItem)
                pMergedRatings = value
            End Set
        End Property
        Public Property MergedNotes() As DetailItem
            Get
                Return pMergedNotes
            End Get
            Set(ByVal value As DetailItem)
                pMergedNotes = value
            End Set
        End Property
        Public Property MergedAttributeRatings() As DetailItem
            Get
                Return pMergedAttributeRatings
            End Get
            Set(ByVal value As DetailItem)
                pMergedAttributeRatings = value
            End Set
        End Property
#End Region
    End Class
End Namespace
