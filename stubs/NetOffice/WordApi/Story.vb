' Plain stand-in for Microsoft Word as driven through NetOffice.WordApi (a host program that can't
' be had here): the text of one story of a document (body, a header or footer, a table cell) with
' its character formats, inline objects (pictures, lines, tables) and bookmarks.
Imports NetOffice.WordApi.Enums

Namespace NetOffice.WordApi

    ''' <summary>Formatting of one character. Never changed in place; see Changed.</summary>
    Friend Class CharFormat
        ''' <summary>The colour Word calls automatic.</summary>
        Friend Const AutomaticColor As Integer = &HFF000000
        Friend StyleName As String = "Normal"
        Friend Color As Integer = AutomaticColor
        ''' <summary>0: the size of the style.</summary>
        Friend Size As Single
        Friend Bold As Boolean
        ''' <summary>Paragraph alignment; -1 when none was set.</summary>
        Friend Alignment As Integer = -1

        Friend Function Changed(change As Action(Of CharFormat)) As CharFormat
            Dim copy As CharFormat = DirectCast(MemberwiseClone(), CharFormat)
            change(copy)
            Return copy
        End Function

        Friend Function SameRun(other As CharFormat) As Boolean
            Return Color = other.Color AndAlso Size = other.Size AndAlso Bold = other.Bold
        End Function
    End Class

    ''' <summary>
    ''' One story. An inline object takes one character (ObjectChar); Objects holds them in text
    ''' order. Bookmarks and the document's selection move with insertions and deletions.
    ''' </summary>
    Friend Class Story
        Inherits FormattedText(Of CharFormat)

        Friend Const ObjectChar As Char = ChrW(&HFFFC)
        Friend ReadOnly Document As Document
        Friend ReadOnly Type As WdStoryType
        Friend ReadOnly Objects As New List(Of Object)()
        Friend ReadOnly Marks As New List(Of Bookmark)()

        Friend Sub New(document As Document, type As WdStoryType)
            MyBase.New(New CharFormat())
            Me.Document = document
            Me.Type = type
        End Sub

        ''' <summary>Index in Objects of the first object at or after pos.</summary>
        Private Function ObjectIndex(pos As Integer) As Integer
            If Objects.Count = 0 Then Return 0
            Dim count As Integer = 0
            Dim all As String = Text
            For i As Integer = 0 To pos - 1
                If all(i) = ObjectChar Then count += 1
            Next
            Return count
        End Function

        ''' <summary>Inserts plain text; object characters in it become spaces.</summary>
        Friend Overrides Sub Insert(pos As Integer, value As String, valueFormats As IList(Of CharFormat))
            Splice(pos, value.Replace(ObjectChar, " "c), valueFormats, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Inserts text with its formats, the objects of its object characters, and bookmarks
        ''' whose positions are already those in this story.
        ''' </summary>
        Friend Sub Splice(pos As Integer, value As String, valueFormats As IList(Of CharFormat), valueObjects As IList(Of Object), valueMarks As IList(Of Bookmark))
            Dim n As Integer = value.Length
            If valueObjects IsNot Nothing AndAlso valueObjects.Count > 0 Then
                Objects.InsertRange(ObjectIndex(pos), valueObjects)
                For Each table As Table In valueObjects.OfType(Of Table)()
                    table.Parent = Me
                Next
            End If
            MyBase.Insert(pos, value, valueFormats)
            For Each mark As Bookmark In Marks
                If mark.Start >= pos Then mark.Start += n
                If mark.End > pos Then mark.End += n
                If mark.End < mark.Start Then mark.End = mark.Start
            Next
            If valueMarks IsNot Nothing Then
                For Each mark As Bookmark In valueMarks
                    mark.Story = Me
                    Marks.Add(mark)
                Next
            End If
            Dim selection As Selection = Document.Selection
            If selection IsNot Nothing AndAlso selection.Story Is Me Then
                If selection.SelStart >= pos Then selection.SelStart += n
                If selection.SelEnd >= pos Then selection.SelEnd += n
            End If
        End Sub

        Friend Sub InsertObject(pos As Integer, item As Object, format As CharFormat)
            Splice(pos, ObjectChar, {format}, {item}, Nothing)
        End Sub

        ''' <summary>Inserts all of another story: text, formats, objects and the bookmarks not yet in the document.</summary>
        Friend Sub InsertStory(pos As Integer, source As Story)
            Dim marks As New List(Of Bookmark)()
            For Each mark As Bookmark In source.Marks
                If Document.FindBookmark(mark.Name) Is Nothing Then
                    marks.Add(New Bookmark(Me, mark.Name, mark.Start + pos, mark.End + pos))
                End If
            Next
            Splice(pos, source.Text, source.Formats.ToList(), source.Objects.ToList(), marks)
        End Sub

        ''' <summary>
        ''' Deletes [start, end). A bookmark whose whole text goes is deleted with it, as when the
        ''' host's text of a bookmark is replaced; others shrink or move.
        ''' </summary>
        Friend Overrides Sub Delete(start As Integer, [end] As Integer)
            If [end] <= start Then Return
            If Objects.Count > 0 Then
                Dim first As Integer = ObjectIndex(start)
                Dim count As Integer = ObjectIndex([end]) - first
                Objects.RemoveRange(first, count)
            End If
            MyBase.Delete(start, [end])
            Dim shift As Func(Of Integer, Integer) = Function(x) If(x <= start, x, If(x >= [end], x - ([end] - start), start))
            For Each mark As Bookmark In Marks.ToList()
                If mark.End > mark.Start AndAlso mark.Start >= start AndAlso mark.End <= [end] Then
                    Marks.Remove(mark)
                Else
                    mark.Start = shift(mark.Start)
                    mark.End = shift(mark.End)
                End If
            Next
            Dim selection As Selection = Document.Selection
            If selection IsNot Nothing AndAlso selection.Story Is Me Then
                selection.SelStart = shift(selection.SelStart)
                selection.SelEnd = shift(selection.SelEnd)
            End If
        End Sub

        ''' <summary>Replaces [start, end) with text in the given format; returns the end of the new text.</summary>
        Friend Function Replace(start As Integer, [end] As Integer, value As String, format As CharFormat) As Integer
            value = Normalize(value)
            Delete(start, [end])
            InsertRun(start, value, format)
            Return start + value.Length
        End Function

        ''' <summary>The format new text at [start, end) takes: its first character's, or that at start.</summary>
        Friend Function FormatFor(start As Integer, [end] As Integer) As CharFormat
            If [end] > start Then Return Formats(start)
            Return FormatAt(start)
        End Function

        ''' <summary>[start, end) widened to whole paragraphs.</summary>
        Friend Sub ParagraphBounds(ByRef start As Integer, ByRef [end] As Integer)
            Dim last As Integer = If([end] > start, [end] - 1, start)
            start = ParagraphStart(start)
            [end] = ParagraphEnd(last)
        End Sub

        ''' <summary>This story and the stories of the table cells in it.</summary>
        Friend Iterator Function WithCells() As IEnumerable(Of Story)
            Yield Me
            For Each table As Table In Objects.OfType(Of Table)()
                For Each row As List(Of Story) In table.Cells
                    For Each cell As Story In row
                        For Each inner As Story In cell.WithCells()
                            Yield inner
                        Next
                    Next
                Next
            Next
        End Function

        ''' <summary>Position of an object of this story.</summary>
        Friend Function PositionOf(item As Object) As Integer
            Dim index As Integer = Objects.IndexOf(item)
            Dim all As String = Text
            For i As Integer = 0 To all.Length - 1
                If all(i) = ObjectChar Then
                    If index = 0 Then Return i
                    index -= 1
                End If
            Next
            Throw New InvalidOperationException("The object is no longer in the document.")
        End Function
    End Class

End Namespace
