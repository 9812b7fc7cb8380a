' Plain stand-in for Microsoft Word as driven through NetOffice.WordApi: a host program that can't
' be had here. Ranges, the selection, find and replace, fonts, paragraph alignment and inline
' pictures, all working on the stories of Story.vb.
Imports System.IO
Imports System.Runtime.InteropServices
Imports NetOffice.WordApi.Enums

Namespace NetOffice.WordApi

    ''' <summary>A stretch [Start, End) of one story. A table or row range also covers the cells in Scope.</summary>
    Public Class Range
        Friend ReadOnly Story As Story
        Friend Scope As List(Of Story)
        Private pStart As Integer
        Private pEnd As Integer

        Friend Sub New(story As Story, start As Integer, [end] As Integer)
            Me.Story = story
            pStart = Math.Max(0, Math.Min(start, story.Length))
            pEnd = Math.Max(pStart, Math.Min([end], story.Length))
        End Sub

        Public ReadOnly Property Start As Integer
            Get
                Return pStart
            End Get
        End Property

        Public ReadOnly Property [End] As Integer
            Get
                Return pEnd
            End Get
        End Property

        Public Property Text As String
            Get
                Return Story.GetText(pStart, pEnd)
            End Get
            Set(value As String)
                pEnd = Story.Replace(pStart, pEnd, value, Story.FormatFor(pStart, pEnd))
            End Set
        End Property

        Public Sub InsertAfter(Text As String)
            pEnd = Story.Replace(pEnd, pEnd, Text, Story.FormatAt(pEnd))
        End Sub

        Public Sub Delete()
            Story.Delete(pStart, pEnd)
            pEnd = pStart
        End Sub

        Public ReadOnly Property StoryType As WdStoryType
            Get
                Return Story.Type
            End Get
        End Property

        Public ReadOnly Property Sections As Sections
            Get
                Return New Sections()
            End Get
        End Property

        ''' <summary>The character after the range; Nothing at the end of the story.</summary>
        Public Function [Next](Optional Unit As Object = Nothing, Optional Count As Object = Nothing) As Range
            ' Unit and Count are ignored, so this always gives the single next character. In Word,
            ' a unit such as a word or paragraph, or a count above one, steps by that amount
            ' instead.
            If pEnd >= Story.Length Then Return Nothing
            Return New Range(Story, pEnd, pEnd + 1)
        End Function

        ''' <summary>The character before the range; Nothing at the start of the story.</summary>
        Public Function Previous(Optional Unit As Object = Nothing, Optional Count As Object = Nothing) As Range
            ' As with Next, Unit and Count are ignored, so this is always the one character before
            ' the range, where Word steps by the given unit and count.
            If pStart <= 0 Then Return Nothing
            Return New Range(Story, pStart - 1, pStart)
        End Function

        Public Sub [Select]()
            Story.Document.Selection.SetTo(Story, pStart, pEnd)
        End Sub

        Public ReadOnly Property Find As Find
            Get
                Return New Find(Me)
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property ParagraphFormat As ParagraphFormat
            Get
                Return New ParagraphFormat(Me)
            End Get
        End Property

        Public Property Bold As Integer
            Get
                Return If(CurrentFormat().Bold, -1, 0)
            End Get
            Set(value As Integer)
                ' Any non-zero value sets bold, so wdToggle, which flips the current state in
                ' Word, only turns bold on here.
                ApplyCharFormat(Function(f) f.Changed(Sub(c) c.Bold = (value <> 0)))
            End Set
        End Property

        ''' <summary>The language of the document's text, for the spelling check.</summary>
        Public Property LanguageID As WdLanguageID
            Get
                ' The language is one value for the whole document, so this ignores the range, and
                ' setting it changes every story. In Word the language belongs to the range's own
                ' text, and setting it changes only that text.
                Return Story.Document.LanguageID
            End Get
            Set(value As WdLanguageID)
                Story.Document.LanguageID = value
            End Set
        End Property

        Public ReadOnly Property SpellingErrors As ProofreadingErrors
            Get
                Return New ProofreadingErrors(Me)
            End Get
        End Property

        Public Function GetSpellingSuggestions() As SpellingSuggestions
            Return New SpellingSuggestions(Story.Document, Text)
        End Function

        Friend Sub Redefine(start As Integer, [end] As Integer)
            pStart = start
            pEnd = [end]
        End Sub

        Friend Function CurrentFormat() As CharFormat
            If Scope IsNot Nothing AndAlso Scope.Count > 0 Then Return Scope(0).FormatFor(0, Scope(0).Length)
            Return Story.FormatFor(pStart, pEnd)
        End Function

        Friend Sub ApplyCharFormat(change As Func(Of CharFormat, CharFormat))
            If Scope IsNot Nothing Then
                For Each cell As Story In Scope
                    cell.ApplyFormat(0, cell.Length, change)
                Next
            Else
                Story.ApplyFormat(pStart, pEnd, change)
            End If
        End Sub

        Friend Sub ApplyParagraphFormat(change As Func(Of CharFormat, CharFormat))
            If Scope IsNot Nothing Then
                ApplyCharFormat(change)
            Else
                Dim first As Integer = pStart
                Dim last As Integer = pEnd
                Story.ParagraphBounds(first, last)
                Story.ApplyFormat(first, last, change)
            End If
        End Sub
    End Class

    ''' <summary>The document's selection: a range that typing, moving and inserting work on.</summary>
    Public Class Selection
        Private ReadOnly pDocument As Document
        Private ReadOnly pFind As Find
        Friend Story As Story
        Friend SelStart As Integer
        Friend SelEnd As Integer
        ''' <summary>The format typed text takes.</summary>
        Friend TypingFormat As CharFormat

        Friend Sub New(document As Document)
            pDocument = document
            pFind = New Find(Me)
            SetTo(document.MainStory, 0, 0)
        End Sub

        Friend Sub SetTo(story As Story, start As Integer, [end] As Integer)
            Me.Story = story
            SelStart = Math.Max(0, Math.Min(start, story.Length))
            SelEnd = Math.Max(SelStart, Math.Min([end], story.Length))
            TypingFormat = story.FormatFor(SelStart, SelEnd)
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(Story, SelStart, SelEnd)
            End Get
        End Property

        Public ReadOnly Property Start As Integer
            Get
                Return SelStart
            End Get
        End Property

        Public ReadOnly Property [End] As Integer
            Get
                Return SelEnd
            End Get
        End Property

        ''' <summary>Setting it replaces the selected text and selects the new text.</summary>
        Public Property Text As String
            Get
                Return Story.GetText(SelStart, SelEnd)
            End Get
            Set(value As String)
                Dim start As Integer = SelStart
                Dim [end] As Integer = Story.Replace(SelStart, SelEnd, value, Story.FormatFor(SelStart, SelEnd))
                SelStart = start
                SelEnd = [end]
            End Set
        End Property

        Public ReadOnly Property StoryType As WdStoryType
            Get
                Return Story.Type
            End Get
        End Property

        ''' <summary>
        ''' Types at the selection. With Options.ReplaceSelection the text replaces the selection,
        ''' except that a selected paragraph mark alone stays behind the typed text; without it the
        ''' text goes in front of the selection. The selection ends up after the text.
        ''' </summary>
        Public Sub TypeText(Text As String)
            Dim value As String = FormattedText(Of CharFormat).Normalize(Text)
            If SelEnd > SelStart Then
                Dim onlyMark As Boolean = SelEnd - SelStart = 1 AndAlso Story.Text(SelStart) = vbCr
                If pDocument.Application.Options.ReplaceSelection AndAlso Not onlyMark Then Story.Delete(SelStart, SelEnd)
                SelEnd = SelStart
            End If
            Dim pos As Integer = SelStart
            Story.InsertRun(pos, value, TypingFormat)
            SelStart = pos + value.Length
            SelEnd = SelStart
        End Sub

        Public Sub SetRange(Start As Integer, [End] As Integer)
            SetTo(Story, Start, [End])
        End Sub

        ''' <summary>Moves to the end of the story; returns how many characters the selection moved.</summary>
        Public Function EndKey(Optional Unit As Object = Nothing, Optional Extend As Object = Nothing) As Integer
            ' Unit is ignored, so this always moves to the end of the story. Word's EndKey goes
            ' only to the end of the line unless wdStory is given.
            Dim moved As Integer = Story.Length - SelEnd
            If Extend IsNot Nothing AndAlso CInt(Extend) <> 0 Then
                SetTo(Story, SelStart, Story.Length)
            Else
                SetTo(Story, Story.Length, Story.Length)
            End If
            Return moved
        End Function

        ''' <summary>Collapses a selection to its start, else moves one character left per count.</summary>
        Public Function MoveLeft(Optional Unit As Object = Nothing, Optional Count As Object = Nothing, Optional Extend As Object = Nothing) As Integer
            ' Unit and Extend are ignored, so the selection always collapses and moves by
            ' characters. In Word, Extend widens the selection and other units move by words,
            ' lines or paragraphs.
            Dim steps As Integer = If(Count Is Nothing, 1, CInt(Count))
            Dim pos As Integer = SelStart
            Dim moved As Integer = 0
            If SelEnd > SelStart Then
                moved = 1
                steps -= 1
            End If
            Dim distance As Integer = Math.Min(Math.Max(steps, 0), pos)
            SetTo(Story, pos - distance, pos - distance)
            Return moved + distance
        End Function

        ''' <summary>Collapses a selection to its end, else moves one character right per count.</summary>
        Public Function MoveRight(Optional Unit As Object = Nothing, Optional Count As Object = Nothing, Optional Extend As Object = Nothing) As Integer
            Dim steps As Integer = If(Count Is Nothing, 1, CInt(Count))
            Dim pos As Integer = SelEnd
            Dim moved As Integer = 0
            If SelEnd > SelStart Then
                moved = 1
                steps -= 1
            End If
            Dim distance As Integer = Math.Min(Math.Max(steps, 0), Story.Length - pos)
            SetTo(Story, pos + distance, pos + distance)
            Return moved + distance
        End Function

        ''' <summary>Goes to the start of the main text; the stand-in's documents have one section.</summary>
        Public Function [GoTo](Optional What As Object = Nothing, Optional Which As Object = Nothing, Optional Count As Object = Nothing, Optional Name As Object = Nothing) As Range
            ' What, Which and Name are ignored, so every call lands at the top of the main text.
            ' Word goes to the requested bookmark, page, table or other item.
            If Count IsNot Nothing AndAlso CInt(Count) > 1 Then Throw New COMException("The requested section does not exist.")
            SetTo(pDocument.MainStory, 0, 0)
            Return Range
        End Function

        Public ReadOnly Property Find As Find
            Get
                Return pFind
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property InlineShapes As InlineShapes
            Get
                Return New InlineShapes(Me)
            End Get
        End Property

        ''' <summary>Setting it gives the paragraphs of the selection, and the text typed next, a style (a Style or its name).</summary>
        Public Property Style As Object
            Get
                Return pDocument.StyleOf(TypingFormat)
            End Get
            Set(value As Object)
                Dim name As String = If(TypeOf value Is Style, DirectCast(value, Style).Name, Convert.ToString(value))
                Dim found As Style = pDocument.Styles(name)
                Dim change As Func(Of CharFormat, CharFormat) = Function(f) f.Changed(Sub(c) c.StyleName = found.Name)
                Range.ApplyParagraphFormat(change)
                TypingFormat = change(TypingFormat)
            End Set
        End Property

        Public Property LanguageID As WdLanguageID
            Get
                Return pDocument.LanguageID
            End Get
            Set(value As WdLanguageID)
                pDocument.LanguageID = value
            End Set
        End Property

        ''' <summary>Kept; the stand-in checks spelling only when asked for SpellingErrors.</summary>
        Public Property NoProofing As Boolean

        ''' <summary>
        ''' Inserts the whole of a file at the selection (replacing it) and leaves the selection
        ''' after it. Files are read as described in Document.vb; the range argument is not used.
        ''' </summary>
        Public Sub InsertFile(FileName As String, Optional Range As Object = Nothing, Optional ConfirmConversions As Object = Nothing, Optional Link As Object = Nothing, Optional Attachment As Object = Nothing)
            Dim source As Document = DocumentFile.Read(pDocument.Application, FileName)
            For Each style As Style In source.StyleTable.Values
                If Not pDocument.StyleTable.ContainsKey(style.Name) Then pDocument.StyleTable.Add(style.Name, style)
            Next
            If SelEnd > SelStart Then Story.Delete(SelStart, SelEnd)
            Story.InsertStory(SelStart, source.MainStory)
            SetTo(Story, SelStart, SelStart)
        End Sub

        Friend Function CurrentFormat() As CharFormat
            If SelEnd > SelStart Then Return Story.Formats(SelStart)
            Return TypingFormat
        End Function

        Friend Sub ApplyCharFormat(change As Func(Of CharFormat, CharFormat))
            Story.ApplyFormat(SelStart, SelEnd, change)
            TypingFormat = change(TypingFormat)
        End Sub
    End Class

    ''' <summary>
    ''' Finds literal text, with or without case and whole words, and replaces none, one (1) or all
    ''' (2) hits. Wildcard patterns are not supported.
    ''' </summary>
    Public Class Find
        Private ReadOnly pRange As Range
        Private ReadOnly pSelection As Selection
        Private ReadOnly pReplacement As New Replacement()

        Friend Sub New(range As Range)
            pRange = range
        End Sub

        Friend Sub New(selection As Selection)
            pSelection = selection
        End Sub

        Public Property Text As String = ""
        Public Property Forward As Boolean = True
        Public Property Format As Boolean
        Public Property MatchCase As Boolean
        Public Property MatchWholeWord As Boolean
        Public Property MatchWildcards As Boolean
        Public Property MatchSoundsLike As Boolean
        Public Property MatchAllWordForms As Boolean

        Public ReadOnly Property Replacement As Replacement
            Get
                Return pReplacement
            End Get
        End Property

        Public Function Execute(Optional FindText As Object = Nothing, Optional MatchCase As Object = Nothing, Optional MatchWholeWord As Object = Nothing,
                                Optional MatchWildcards As Object = Nothing, Optional MatchSoundsLike As Object = Nothing, Optional MatchAllWordForms As Object = Nothing,
                                Optional Forward As Object = Nothing, Optional Wrap As Object = Nothing, Optional Format As Object = Nothing,
                                Optional ReplaceWith As Object = Nothing, Optional Replace As Object = Nothing) As Boolean
            Dim what As String = FormattedText(Of CharFormat).Normalize(If(FindText Is Nothing, Me.Text, Convert.ToString(FindText)))
            Dim caseSensitive As Boolean = If(MatchCase Is Nothing, Me.MatchCase, CBool(MatchCase))
            Dim wholeWord As Boolean = If(MatchWholeWord Is Nothing, Me.MatchWholeWord, CBool(MatchWholeWord))
            ' Forward, Format, MatchSoundsLike and MatchAllWordForms are ignored, so the search
            ' always runs forward. Word searches backwards when Forward is False and honours the
            ' other options.
            If If(MatchWildcards Is Nothing, Me.MatchWildcards, CBool(MatchWildcards)) Then Throw New NotSupportedException("The Word stand-in finds literal text only.")
            Dim wrapAround As Boolean = Wrap IsNot Nothing AndAlso CInt(Wrap) <> 0
            Dim replacing As Integer = If(Replace Is Nothing, 0, CInt(Replace))
            Dim replaceText As String = If(ReplaceWith Is Nothing, pReplacement.Text, Convert.ToString(ReplaceWith))
            If String.IsNullOrEmpty(what) Then Return False

            ' The text searched: the range, or from a collapsed selection to the end of the story (all of it when wrapping).
            Dim story As Story
            Dim first, last As Integer
            If pRange IsNot Nothing Then
                story = pRange.Story : first = pRange.Start : last = pRange.End
            Else
                story = pSelection.Story : first = pSelection.SelStart : last = pSelection.SelEnd
                If last = first Then
                    last = story.Length
                    If wrapAround Then first = 0
                End If
            End If

            Dim found As Boolean = False
            Dim pos As Integer = first
            Do
                Dim hit As Integer = IndexOf(story.Text, what, pos, last, caseSensitive, wholeWord)
                If hit < 0 Then Exit Do
                found = True
                Dim hitEnd As Integer = hit + what.Length
                If replacing <> 0 Then
                    hitEnd = story.Replace(hit, hitEnd, replaceText, story.FormatFor(hit, hitEnd))
                    last += hitEnd - hit - what.Length
                End If
                If replacing <> 2 Then
                    If pRange IsNot Nothing Then pRange.Redefine(hit, hitEnd) Else pSelection.SetTo(story, hit, hitEnd)
                    Exit Do
                End If
                pos = hitEnd
            Loop
            Return found
        End Function

        Private Shared Function IndexOf(all As String, what As String, from As Integer, last As Integer, caseSensitive As Boolean, wholeWord As Boolean) As Integer
            Dim comparison As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim pos As Integer = from
            While pos <= last - what.Length
                Dim hit As Integer = all.IndexOf(what, pos, last - pos, comparison)
                If hit < 0 Then Return -1
                If Not wholeWord OrElse (IsWordEdge(all, hit - 1) AndAlso IsWordEdge(all, hit + what.Length)) Then Return hit
                pos = hit + 1
            End While
            Return -1
        End Function

        Private Shared Function IsWordEdge(all As String, index As Integer) As Boolean
            Return index < 0 OrElse index >= all.Length OrElse Not Char.IsLetterOrDigit(all(index))
        End Function
    End Class

    Public Class Replacement
        Public Property Text As String = ""
    End Class

    ''' <summary>The font of a style, a range or the selection.</summary>
    Public Class Font
        Private ReadOnly pStyle As Style
        Private ReadOnly pRange As Range
        Private ReadOnly pSelection As Selection

        Friend Sub New(style As Style)
            pStyle = style
        End Sub

        Friend Sub New(range As Range)
            pRange = range
        End Sub

        Friend Sub New(selection As Selection)
            pSelection = selection
        End Sub

        Private Function CurrentFormat() As CharFormat
            Return If(pRange IsNot Nothing, pRange.CurrentFormat(), pSelection.CurrentFormat())
        End Function

        Private Function CurrentStyle() As Style
            If pStyle IsNot Nothing Then Return pStyle
            Dim story As Story = If(pRange IsNot Nothing, pRange.Story, pSelection.Story)
            Return story.Document.StyleOf(CurrentFormat())
        End Function

        Private Sub Change(change As Func(Of CharFormat, CharFormat))
            If pRange IsNot Nothing Then pRange.ApplyCharFormat(change) Else pSelection.ApplyCharFormat(change)
        End Sub

        Public ReadOnly Property Name As String
            Get
                ' Read-only, and it comes from the style of the text rather than the text's own
                ' formatting. In Word the name can be set and also shows direct formatting.
                Return CurrentStyle().FontName
            End Get
        End Property

        Public Property Size As Single
            Get
                If pStyle Is Nothing AndAlso CurrentFormat().Size > 0 Then Return CurrentFormat().Size
                Return CurrentStyle().Size
            End Get
            Set(value As Single)
                If pStyle IsNot Nothing Then
                    pStyle.Size = value
                Else
                    Change(Function(f) f.Changed(Sub(c) c.Size = value))
                End If
            End Set
        End Property

        ''' <summary>An OLE colour (red in the low byte), or automatic.</summary>
        Public Property Color As WdColor
            Get
                If pStyle IsNot Nothing Then Return CType(pStyle.Color, WdColor)
                Return CType(CurrentFormat().Color, WdColor)
            End Get
            Set(value As WdColor)
                If pStyle IsNot Nothing Then
                    pStyle.Color = value
                Else
                    Change(Function(f) f.Changed(Sub(c) c.Color = value))
                End If
            End Set
        End Property
    End Class

    Public Class ParagraphFormat
        Private ReadOnly pRange As Range

        Friend Sub New(range As Range)
            pRange = range
        End Sub

        Public Property Alignment As WdParagraphAlignment
            Get
                Return CType(Math.Max(0, pRange.CurrentFormat().Alignment), WdParagraphAlignment)
            End Get
            Set(value As WdParagraphAlignment)
                pRange.ApplyParagraphFormat(Function(f) f.Changed(Sub(c) c.Alignment = value))
            End Set
        End Property
    End Class

    Public Class InlineShapes
        Private ReadOnly pSelection As Selection

        Friend Sub New(selection As Selection)
            pSelection = selection
        End Sub

        ''' <summary>
        ''' Puts a picture in place of the range (the selection when none is given). Saved with the
        ''' document, its bytes are read at once, so the file may go afterwards.
        ''' </summary>
        Public Function AddPicture(FileName As String, Optional LinkToFile As Object = Nothing, Optional SaveWithDocument As Object = Nothing, Optional Range As Object = Nothing) As InlineShape
            Dim picture As New InlineShape()
            If SaveWithDocument Is Nothing OrElse CBool(SaveWithDocument) OrElse LinkToFile Is Nothing OrElse Not CBool(LinkToFile) Then
                picture.Data = File.ReadAllBytes(FileName)
                picture.Source = Path.GetFileName(FileName)
            Else
                If Not File.Exists(FileName) Then Throw New FileNotFoundException("The picture file was not found.", FileName)
                picture.Source = Path.GetFullPath(FileName)
            End If
            Dim target As Range = If(TryCast(Range, Range), pSelection.Range)
            Dim format As CharFormat = target.Story.FormatFor(target.Start, target.End)
            target.Story.Delete(target.Start, target.End)
            target.Story.InsertObject(target.Start, picture, format)
            Return picture
        End Function

        ''' <summary>Puts a horizontal line at the end of the range (at the selection when none is given).</summary>
        Public Function AddHorizontalLineStandard(Optional Range As Object = Nothing) As InlineShape
            Dim target As Range = If(TryCast(Range, Range), pSelection.Range)
            Dim line As New InlineShape() With {.IsLine = True}
            target.Story.InsertObject(target.End, line, target.Story.FormatAt(target.End))
            Return line
        End Function
    End Class

    ''' <summary>A picture (its file name and bytes, or the path of a linked file) or a horizontal line.</summary>
    Public Class InlineShape
        Friend IsLine As Boolean
        Friend Source As String = ""
        Friend Data As Byte()

        ''' <summary>Percent of the picture's own height.</summary>
        Public Property ScaleHeight As Single = 100
        ''' <summary>Percent of the picture's own width.</summary>
        Public Property ScaleWidth As Single = 100
    End Class

End Namespace
