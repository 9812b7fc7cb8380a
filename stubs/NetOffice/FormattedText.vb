' Shared helper of the plain stand-ins for Word and PowerPoint (host programs that can't be had
' here): text with one format per character, as a Word story or a PowerPoint text frame keeps it.
Imports System.Text

Namespace NetOffice

    ''' <summary>
    ''' Characters and a format object for each of them. Formats are never changed in place: a change
    ''' replaces the format of every character it touches, so characters may share one object.
    ''' Paragraphs end with a carriage return, as in both hosts.
    ''' </summary>
    Friend Class FormattedText(Of TFormat As Class)
        Friend Const ParagraphMark As Char = ChrW(13)

        Private ReadOnly pChars As New StringBuilder()
        Private pSnapshot As String = ""
        Friend ReadOnly Formats As New List(Of TFormat)()
        ''' <summary>The format of text put into an empty store.</summary>
        Friend BaseFormat As TFormat

        Friend Sub New(baseFormat As TFormat)
            Me.BaseFormat = baseFormat
        End Sub

        Friend ReadOnly Property Length As Integer
            Get
                Return pChars.Length
            End Get
        End Property

        ''' <summary>All characters as one string, built again only after a change.</summary>
        Friend ReadOnly Property Text As String
            Get
                If pSnapshot Is Nothing Then pSnapshot = pChars.ToString()
                Return pSnapshot
            End Get
        End Property

        Friend Function GetText(start As Integer, [end] As Integer) As String
            Return Text.Substring(start, [end] - start)
        End Function

        ''' <summary>Turns CR LF and LF into the paragraph mark both hosts use.</summary>
        Friend Shared Function Normalize(value As String) As String
            If value Is Nothing Then Return ""
            Return value.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
        End Function

        ''' <summary>
        ''' The format text typed at pos takes: that of the character before it within the same
        ''' paragraph, else that of the character at pos, else the last one, else the base format.
        ''' </summary>
        Friend Function FormatAt(pos As Integer) As TFormat
            If pos > 0 AndAlso pos <= Length AndAlso Text(pos - 1) <> ParagraphMark Then Return Formats(pos - 1)
            If pos < Length Then Return Formats(pos)
            If Length > 0 Then Return Formats(Length - 1)
            Return BaseFormat
        End Function

        Friend Overridable Sub Insert(pos As Integer, value As String, valueFormats As IList(Of TFormat))
            pChars.Insert(pos, value)
            Formats.InsertRange(pos, valueFormats)
            pSnapshot = Nothing
        End Sub

        Friend Sub InsertRun(pos As Integer, value As String, format As TFormat)
            Insert(pos, value, Enumerable.Repeat(format, value.Length).ToList())
        End Sub

        Friend Overridable Sub Delete(start As Integer, [end] As Integer)
            If [end] <= start Then Return
            pChars.Remove(start, [end] - start)
            Formats.RemoveRange(start, [end] - start)
            pSnapshot = Nothing
        End Sub

        ''' <summary>Changes the format of [start, end); a change of all the text also sets the base.</summary>
        Friend Sub ApplyFormat(start As Integer, [end] As Integer, change As Func(Of TFormat, TFormat))
            For i As Integer = start To [end] - 1
                Formats(i) = change(Formats(i))
            Next
            If start = 0 AndAlso [end] = Length Then BaseFormat = change(BaseFormat)
        End Sub

        ''' <summary>First character of the paragraph that holds pos.</summary>
        Friend Function ParagraphStart(pos As Integer) As Integer
            If pos <= 0 Then Return 0
            Return Text.LastIndexOf(ParagraphMark, Math.Min(pos, Length) - 1) + 1
        End Function

        ''' <summary>Position just after the paragraph mark of the paragraph that holds pos.</summary>
        Friend Function ParagraphEnd(pos As Integer) As Integer
            If pos >= Length Then Return Length
            Dim mark As Integer = Text.IndexOf(ParagraphMark, pos)
            Return If(mark < 0, Length, mark + 1)
        End Function

        ''' <summary>Copies all characters, their formats and the base format into an empty store.</summary>
        Friend Sub CopyTo(target As FormattedText(Of TFormat))
            target.Insert(0, Text, Formats.ToList())
            target.BaseFormat = BaseFormat
        End Sub
    End Class

End Namespace
