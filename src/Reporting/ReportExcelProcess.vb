Option Explicit On
Option Strict On

Imports Torrelio.QuestTool.GuiParsing
Imports System.Drawing
Imports System.Windows.Forms
Imports Torrelio.QuestTool.Reporting.Interface
Imports Torrelio.QuestTool.Reporting.Charts

Namespace Reporting
''' <summary>
''' Excel report application. Converts stored rich-text notes to plain text through two hidden
''' RichTextBox controls reused across calls.
''' </summary>
Public Class ReportExcelApplication
    Inherits ReportApplication

    ' for rtf formating issues
    Private pTemporaryRTFFontFamily As String = "Verdana"
    Private pTemporaryRTFFontSize As Single = 10
    ''' <summary>
    ''' While Empty, RTFformating skips the user-field recolouring step.
    ''' </summary>
    Private pTemporaryRTFFontColor As Color = Color.Empty

    Private pTemporaryRTFBox As RichTextBox
    Private pTemporaryRTFBoxWithCorrectFormat As RichTextBox
    ' for rtf formating issues

    ' to check user field color
    Private RWAstdUserTextFieldColor As Color
    ' to check user field color

    ' graph percent 69
    Private pShowPercent As Boolean


    ''' <summary>
    ''' Shared, so the flag applies to every report instance in the process.
    ''' </summary>
    Private Shared RWAExcelShouldBeVisible As Boolean = False
    Public Shared Property ExcelShouldBeVisible() As Boolean
        Get
            Return RWAExcelShouldBeVisible
        End Get
        Set(ByVal value As Boolean)
            RWAExcelShouldBeVisible = value
        End Set
    End Property

    ' for rtf formating issues
    Private ReadOnly Property TemporaryRichTextBox() As RichTextBox
        Get
            ' Created on first use and reused for every call, so each conversion overwrites the
            ' previous content.
            If IsNothing(pTemporaryRTFBox) Then
                pTemporaryRTFBox = New RichTextBox
            End If
            Return pTemporaryRTFBox
        End Get
    End Property
    Private ReadOnly Property TemporaryRichTextBoxWithCorrectFormat() As RichTextBox
        Get
            If IsNothing(pTemporaryRTFBoxWithCorrectFormat) Then
                pTemporaryRTFBoxWithCorrectFormat = New RichTextBox
                ' These defaults are what the per-character loop in RTFformating applies.
                pTemporaryRTFBoxWithCorrectFormat.ForeColor = TorrelioTextbox.Constants.TorrelioTextBoxConstants.STD_USERFIELD_COLOR
                pTemporaryRTFBoxWithCorrectFormat.BackColor = Color.White
                Try
                    ' If the font cannot be created, the box keeps its default Font and the loop
                    ' uses that instead.
                    pTemporaryRTFBoxWithCorrectFormat.Font = New Font(New FontFamily("Verdana"), 10, FontStyle.Regular)
                Catch ex As Exception
                    ' fonts might not be available at all
                End Try
            End If
            Return pTemporaryRTFBoxWithCorrectFormat
        End Get
    End Property
    ' for rtf formating issues

    ' graph percent 69
    Public Property ShowPercent() As Boolean
        Get
            Return pShowPercent
        End Get
        Private Set(ByVal value As Boolean)
            pShowPercent = value
        End Set
    End Property
    ' end graph percent 69

    Public Sub New(ByVal displayNotes As Boolean, ByVal maxDisplayLevel As Integer, ByVal userDefinedSequence As Boolean, ByVal showLegendForCharts As Boolean, ByVal showPercentFromRibbon As Boolean)
        ' The base constructor takes maxDisplayLevel before displayNotes, the reverse of this
        ' constructor; Option Strict rejects a swapped Boolean and Integer pair.
        MyBase.New(maxDisplayLevel, displayNotes, "Generate Excel Report", userDefinedSequence, showLegendForCharts)

        ' graph percent 69
        ShowPercent = showPercentFromRibbon
        ' end graph percent 69

    End Sub

    ' for rtf formating issues
    Public Function RTFformating(ByVal rtfText As String) As String
        ' Null or empty input returns "". Otherwise the RTF is loaded, copied into the
        ' preformatted box, and each character gets that box's font family and size. When a custom
        ' colour is set and differs from the standard user-field colour, characters in the
        ' standard colour take the custom colour.
        If Not String.IsNullOrEmpty(rtfText) Then
            With TemporaryRichTextBox
                .Rtf = rtfText
                .SelectAll()
                With TemporaryRichTextBoxWithCorrectFormat
                    ' Clears the previous call's content before the new RTF is loaded.
                    .Text = ""
                    ' The whole text is selected; Mono gives no SelectedRtf for a box never shown.
                    .Rtf = TemporaryRichTextBox.Rtf
                    .SelectAll()
                    ' The bound is inclusive: for 3 characters j runs 0 to 3, and the last pass
                    ' selects at the end of the text.
                    For j As Integer = 0 To .SelectionLength
                        .Select(0 + j, 1)
                        ' Keeps the character's style but takes family and size from the box font,
                        ' so 14 pt Arial bold becomes 10 pt Verdana bold. SelectionFont is Nothing
                        ' when the selection mixes fonts, and then the box font applies unchanged.
                        If Not IsNothing(.SelectionFont) Then
                            ' only remove bold, italic and underline
                            ' a bug in .net apparently
                            .SelectionFont = New Font(.Font, .SelectionFont.Style)
                        Else
                            .SelectionFont = New Font(.Font, .Font.Style)
                        End If
                        ' end if is nothing

                        ' user field color
                        If Not pTemporaryRTFFontColor.IsEmpty Then
                            ' user selected a standard user field color
                            If Not pTemporaryRTFFontColor.Equals(RWAstdUserTextFieldColor) Then
                                ' user selected a color other than the standard user field color
                                If .SelectionColor.Equals(RWAstdUserTextFieldColor) Then
                                    ' text is currently a user field
                                    .SelectionColor = pTemporaryRTFFontColor
                                End If
                            End If
                        End If
                        ' end user field color
                    Next
                End With
                ' Only plain text is returned; the formatting stays in the reused box.
                Return TemporaryRichTextBoxWithCorrectFormat.Text
            End With
        Else
            Return ""
        End If
    End Function
    ' for rtf formating issues


    Public Enum CellNames
        ''' <summary>
        ''' Row and column names share values, so ToString or GetName on a value may return either
        ''' name; compare values, not names. rowProcessAttributeAcr, columnProcessAttributeAcr,
        ''' rowPracticeAcr and columnPracticeAcr all equal 4.
        ''' </summary>
        rowProcessAcr = 0
        columnProcessAcr = 0

        'title process
        rowProcessName = 1
        columnProcessName = 1

        'process attribute acronym
        rowProcessAttributeAcr = 4
        columnProcessAttributeAcr = 4

        'BP acronym
        rowRating = 5
        columnRating = 5

        'OutputWP acronym
        rowOutputWPAcr = 3
        columnOutputWPAcr = 3

        'PR acronym
        rowPracticeAcr = 4
        columnPracticeAcr = 4

        rowNotes = 6
        columnNotes = 6

        rowWeaknesses = 13
        columnWeaknesses = 13

        rowCaptionNotes = 7
        columnCaptionNotes = 7

        rowEvidenceCombo = 9
        columnEvidenceCombo = 9

        rowGQUserValue = 12
        columnGQUserValue = 12

        rowFixText = 10
        columnFixText = 10

        rowFixTextGQ = 11
        columnFixTextGQ = 11

    End Enum

End Class


''' <summary>
''' Per-process layout data for the Excel report. The layout strings and nodes are plain storage and
''' are not parsed or kept in sync here.
''' </summary>
Public Class ReportExcelProcess
    Implements IReportProcess

    Private RPLayoutAreas As New ArrayList
    Private RPProcessId As String
    Private RPLayoutString As String
    Private RPRootNode As LayoutNode
    Private RPProcessValues As New Hashtable
    Private RPLayoutAreaIds As New ArrayList
    Private RPSystemIdentifiers As New ArrayList
    Private RPPrefix As String
    Private RPCurrentQuestToolOperator As IQuestToolOperator

    Private RPWeltadexLayoutString As String
    Private RPWeltadexLayoutNode As LayoutNode

    ''' <summary>
    ''' Independent of LayoutString and RootNode; setting this string does not update WeltadexNode.
    ''' </summary>
    Public Property WeltadexLayoutString() As String Implements IReportProcess.WeltadexLayoutString
        Get
            Return RPWeltadexLayoutString
        End Get
        Set(ByVal value As String)
            RPWeltadexLayoutString = value
        End Set
    End Property

    Public Property WeltadexNode() As LayoutNode Implements IReportProcess.WeltadexNode
        Get
            Return RPWeltadexLayoutNode
        End Get
        Set(ByVal value As LayoutNode)
            RPWeltadexLayoutNode = value
        End Set
    End Property

    Public Property ProcessId() As String Implements IReportProcess.ProcessId
        Get
            Return RPProcessId
        End Get
        Set(ByVal Value As String)
            RPProcessId = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live RPLayoutAreaIds list, not RPLayoutAreas; changes made by callers alter this
    ''' object's list.
    ''' </summary>
    Public ReadOnly Property LayoutAreas() As ArrayList Implements ICurrentProcess.LayoutAreas
        Get
            Return RPLayoutAreaIds
        End Get
    End Property

    ''' <summary>
    ''' Setting LayoutString does not rebuild RootNode; the caller keeps the two consistent.
    ''' </summary>
    Public Property LayoutString() As String Implements IReportProcess.LayoutString
        Get
            Return RPLayoutString
        End Get
        Set(ByVal Value As String)
            RPLayoutString = Value
        End Set
    End Property
    Public Property RootNode() As LayoutNode Implements IReportProcess.RootNode
        Get
            Return RPRootNode
        End Get
        Set(ByVal Value As LayoutNode)
            RPRootNode = Value
        End Set
    End Property

    ' for rtf formating issues
    Dim pTemporaryRTFBox As RichTextBox
    Dim pTemporaryRTFBoxWithCorrectFormat As RichTextBox
    Private ReadOnly Property TemporaryRichTextBox() As RichTextBox
        Get
            If IsNothing(pTemporaryRTFBox) Then
                pTemporaryRTFBox = New RichTextBox
            End If
            Return pTemporaryRTFBox
        End Get
    End Property
    ''' <summary>
    ''' Same lazily created defaults as in ReportExcelApplication, held per instance.
    ''' </summary>
    Private ReadOnly Property TemporaryRichTextBoxWithCorrectFormat() As RichTextBox
        Get
            If IsNothing(pTemporaryRTFBoxWithCorrectFormat) Then
                pTemporaryRTFBoxWithCorrectFormat = New RichTextBox
                pTemporaryRTFBoxWithCorrectFormat.ForeColor = TorrelioTextbox.Constants.TorrelioTextBoxConstants.STD_USERFIELD_COLOR
                pTemporaryRTFBoxWithCorrectFormat.BackColor = Color.White
                Try
                    pTemporaryRTFBoxWithCorrectFormat.Font = New Font(New FontFamily("Verdana"), 10, FontStyle.Regular)
                Catch ex As Exception
                    ' fonts might not be available at all
                End Try
            End If
            Return pTemporaryRTFBoxWithCorrectFormat
        End Get
    End Property

    ' for rtf formating issues
    Private pTemporaryRTFFontColor As Color = Color.Empty

    ' to check user field color
    Private RWAstdUserTextFieldColor As Color
    ' to check user field color
    ' for rtf formating issues

    Public Sub New()

    End Sub

    ' for rtf formating issues
    Private Function RTFformating(ByVal rtfText As String) As RichTextBox
        ' Returns Nothing for null or empty input; otherwise applies the same per-character rules
        ' as ReportExcelApplication.RTFformating.
        If Not String.IsNullOrEmpty(rtfText) Then
            With TemporaryRichTextBox
                .Rtf = rtfText
                .SelectAll()
                With TemporaryRichTextBoxWithCorrectFormat
                    .Text = ""
                    .Rtf = TemporaryRichTextBox.SelectedRtf
                    .SelectAll()
                    For j As Integer = 0 To .SelectionLength
                        .Select(0 + j, 1)
                        If Not IsNothing(.SelectionFont) Then
                            ' only remove bold, italic and underline
                            ' a bug in .net apparently
                            .SelectionFont = New Font(.Font, .SelectionFont.Style)
                        Else
                            .SelectionFont = New Font(.Font, .Font.Style)
                        End If
                        ' end if is nothing

                        ' user field color
                        If Not pTemporaryRTFFontColor.IsEmpty Then
                            ' user selected a standard user field color
                            If Not pTemporaryRTFFontColor.Equals(RWAstdUserTextFieldColor) Then
                                ' user selected a color other than the standard user field color
                                If .SelectionColor.Equals(RWAstdUserTextFieldColor) Then
                                    ' text is currently a user field
                                    .SelectionColor = pTemporaryRTFFontColor
                                End If
                            End If
                        End If
                        ' end user field color
                    Next
                End With
                ' Returns the reused box itself, not a copy. The next call on this instance
                ' overwrites its content, so read what is needed first.
                Return TemporaryRichTextBoxWithCorrectFormat
            End With
        Else
            Return Nothing
        End If
    End Function
    ' for rtf formating issues

End Class
End Namespace
