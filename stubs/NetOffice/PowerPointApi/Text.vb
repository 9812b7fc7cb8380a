' Plain stand-in for Microsoft PowerPoint as driven through NetOffice.PowerPointApi: a host program
' that can't be had here. The text of a shape: paragraphs with per-character fonts and indent levels.
Imports NetOffice.OfficeApi.Enums

Namespace NetOffice.PowerPointApi

    ''' <summary>Formatting of one character. Never changed in place; see Changed.</summary>
    Friend Class TextFormat
        Friend FontName As String = "Arial"
        Friend Size As Single = 18
        Friend Bold As Boolean
        Friend Italic As Boolean
        ''' <summary>Outline level of the paragraph, 1 to 5.</summary>
        Friend Indent As Integer = 1

        Friend Function Changed(change As Action(Of TextFormat)) As TextFormat
            Dim copy As TextFormat = DirectCast(MemberwiseClone(), TextFormat)
            change(copy)
            Return copy
        End Function

        Friend Function SameRun(other As TextFormat) As Boolean
            Return FontName = other.FontName AndAlso Size = other.Size AndAlso Bold = other.Bold AndAlso Italic = other.Italic
        End Function
    End Class

    Public Class TextFrame
        Friend ReadOnly Content As FormattedText(Of TextFormat)

        Friend Sub New(baseFormat As TextFormat)
            Content = New FormattedText(Of TextFormat)(baseFormat)
        End Sub

        Public ReadOnly Property TextRange As TextRange
            Get
                Return New TextRange(Me, 0, Content.Length)
            End Get
        End Property

        Public Property HorizontalAnchor As MsoHorizontalAnchor
        Public Property VerticalAnchor As MsoVerticalAnchor

        ''' <summary>Inner margin in points.</summary>
        Public ReadOnly Property MarginLeft As Single = 7.2F
        ''' <summary>
        ''' Both margins are fixed at 7.2 points and can't be set here, while in PowerPoint they can
        ''' be read and written.
        ''' </summary>
        Public ReadOnly Property MarginRight As Single = 7.2F

        Friend Function Clone() As TextFrame
            Dim copy As New TextFrame(Content.BaseFormat) With {.HorizontalAnchor = HorizontalAnchor, .VerticalAnchor = VerticalAnchor}
            Content.CopyTo(copy.Content)
            Return copy
        End Function
    End Class

    ''' <summary>A stretch of a shape's text.</summary>
    Public Class TextRange
        Private ReadOnly pFrame As TextFrame
        Private ReadOnly pStart As Integer
        Private pLength As Integer

        Friend Sub New(frame As TextFrame, start As Integer, length As Integer)
            pFrame = frame
            pStart = start
            pLength = length
        End Sub

        Private ReadOnly Property Content As FormattedText(Of TextFormat)
            Get
                Return pFrame.Content
            End Get
        End Property

        Public Property Text As String
            Get
                Return Content.GetText(pStart, pStart + pLength)
            End Get
            Set(value As String)
                value = FormattedText(Of TextFormat).Normalize(value)
                Dim format As TextFormat = If(pLength > 0, Content.Formats(pStart), Content.FormatAt(pStart))
                Content.Delete(pStart, pStart + pLength)
                Content.InsertRun(pStart, value, format)
                pLength = value.Length
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        ''' <summary>Appends text after the range; returns the range of the new text.</summary>
        Public Function InsertAfter(Optional NewText As String = "") As TextRange
            Dim value As String = FormattedText(Of TextFormat).Normalize(NewText)
            Dim pos As Integer = pStart + pLength
            Content.InsertRun(pos, value, Content.FormatAt(pos))
            Return New TextRange(pFrame, pos, value.Length)
        End Function

        ''' <summary>The first occurrence after the given offset, or Nothing; case matters only with MatchCase.</summary>
        Public Function Find(FindWhat As String, Optional After As Integer = 0, Optional MatchCase As MsoTriState = MsoTriState.msoFalse, Optional WholeWords As MsoTriState = MsoTriState.msoFalse) As TextRange
            If String.IsNullOrEmpty(FindWhat) Then Return Nothing
            Dim comparison As StringComparison = If(MatchCase = MsoTriState.msoFalse, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
            Dim what As String = FormattedText(Of TextFormat).Normalize(FindWhat)
            Dim all As String = Content.Text
            Dim pos As Integer = pStart + Math.Max(0, After)
            Dim limit As Integer = pStart + pLength
            While pos <= limit - what.Length
                Dim hit As Integer = all.IndexOf(what, pos, limit - pos, comparison)
                If hit < 0 Then Return Nothing
                If WholeWords = MsoTriState.msoFalse OrElse (IsWordEdge(all, hit - 1) AndAlso IsWordEdge(all, hit + what.Length)) Then
                    Return New TextRange(pFrame, hit, what.Length)
                End If
                pos = hit + 1
            End While
            Return Nothing
        End Function

        ''' <summary>Replaces the first occurrence; returns the range of the new text, or Nothing when there is none.</summary>
        Public Function Replace(FindWhat As String, ReplaceWhat As String, Optional After As Integer = 0, Optional MatchCase As MsoTriState = MsoTriState.msoFalse, Optional WholeWords As MsoTriState = MsoTriState.msoFalse) As TextRange
            Dim hit As TextRange = Find(FindWhat, After, MatchCase, WholeWords)
            If hit Is Nothing Then Return Nothing
            Dim before As Integer = Content.Length
            hit.Text = ReplaceWhat
            pLength += Content.Length - before
            Return hit
        End Function

        ''' <summary>Outline level of the paragraphs the range touches.</summary>
        Public Property IndentLevel As Integer
            Get
                Return Content.FormatAt(pStart).Indent
            End Get
            Set(value As Integer)
                Dim first As Integer = Content.ParagraphStart(pStart)
                Dim last As Integer = Content.ParagraphEnd(If(pLength > 0, pStart + pLength - 1, pStart))
                Content.ApplyFormat(first, last, Function(f) f.Changed(Sub(c) c.Indent = value))
            End Set
        End Property

        Friend Function CurrentFormat() As TextFormat
            Return If(pLength > 0, Content.Formats(pStart), Content.FormatAt(pStart))
        End Function

        Friend Sub ApplyFormat(change As Func(Of TextFormat, TextFormat))
            Content.ApplyFormat(pStart, pStart + pLength, change)
        End Sub

        Private Shared Function IsWordEdge(all As String, index As Integer) As Boolean
            Return index < 0 OrElse index >= all.Length OrElse Not Char.IsLetterOrDigit(all(index))
        End Function
    End Class

    Public Class Font
        Private ReadOnly pRange As TextRange

        Friend Sub New(range As TextRange)
            pRange = range
        End Sub

        Public Property Name As String
            Get
                Return pRange.CurrentFormat().FontName
            End Get
            Set(value As String)
                pRange.ApplyFormat(Function(f) f.Changed(Sub(c) c.FontName = value))
            End Set
        End Property

        Public Property Size As Single
            Get
                Return pRange.CurrentFormat().Size
            End Get
            Set(value As Single)
                pRange.ApplyFormat(Function(f) f.Changed(Sub(c) c.Size = value))
            End Set
        End Property

        Public Property Bold As MsoTriState
            Get
                ' Only the first character's format decides the result, so a range that is partly
                ' bold gives msoTrue or msoFalse here, where PowerPoint gives msoTriStateMixed.
                ' Italic below works the same way.
                Return If(pRange.CurrentFormat().Bold, MsoTriState.msoTrue, MsoTriState.msoFalse)
            End Get
            Set(value As MsoTriState)
                pRange.ApplyFormat(Function(f) f.Changed(Sub(c) c.Bold = (value <> MsoTriState.msoFalse)))
            End Set
        End Property

        Public Property Italic As MsoTriState
            Get
                Return If(pRange.CurrentFormat().Italic, MsoTriState.msoTrue, MsoTriState.msoFalse)
            End Get
            Set(value As MsoTriState)
                pRange.ApplyFormat(Function(f) f.Changed(Sub(c) c.Italic = (value <> MsoTriState.msoFalse)))
            End Set
        End Property
    End Class

End Namespace
