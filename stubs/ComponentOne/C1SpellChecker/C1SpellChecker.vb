' Stand-in for ComponentOne C1SpellChecker (C1.Win.C1SpellChecker.C1SpellChecker), written from the
' calls of this program only: spell checking as you type in the text boxes the program names, against
' the main and user word lists it gives (WordListSpeller). Misspelled words of the focused box are
' underlined in red; a right click on one offers suggestions, Ignore All and Add to Dictionary.

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace C1.Win.C1SpellChecker

    ''' <summary>Language of the spell checker's own texts (its context menu).</summary>
    Public Enum DialogLanguage
        English
    End Enum

    Public Class SpellOptions
        Public Property DialogLanguage As DialogLanguage
    End Class

    ''' <summary>A word-list file: UTF-8 text, one word per line.</summary>
    Public Class SpellDictionary
        Public Property FileName As String
    End Class

    Public Class C1SpellChecker
        Inherits System.ComponentModel.Component

        ''' <summary>The checked boxes with their misspelled words (Nothing until checked again).</summary>
        Private ReadOnly _editors As New Dictionary(Of TextBoxBase, List(Of Match))
        Private ReadOnly _ignored As New HashSet(Of String)
        Private _checkedWith As WordListSpeller
        Private _menu As ContextMenuStrip

        Public ReadOnly Property Options As New SpellOptions
        Public ReadOnly Property MainDictionary As New SpellDictionary
        Public ReadOnly Property UserDictionary As New SpellDictionary

        ''' <summary>Turns checking as you type on or off for editor.</summary>
        Public Sub SetActiveSpellChecking(editor As TextBoxBase, active As Boolean)
            If active = _editors.ContainsKey(editor) Then Return
            If active Then
                _editors.Add(editor, Nothing)
                AddHandler editor.TextChanged, AddressOf EditorTextChanged
                AddHandler editor.MouseUp, AddressOf EditorMouseUp
                AddHandler editor.Disposed, AddressOf EditorDisposed
                If _editors.Count = 1 Then AddHandler Application.Idle, AddressOf MarkMisspellings
            Else
                _editors.Remove(editor)
                RemoveHandler editor.TextChanged, AddressOf EditorTextChanged
                RemoveHandler editor.MouseUp, AddressOf EditorMouseUp
                RemoveHandler editor.Disposed, AddressOf EditorDisposed
                If _editors.Count = 0 Then RemoveHandler Application.Idle, AddressOf MarkMisspellings
                editor.Invalidate()
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                For Each editor In _editors.Keys.ToList()
                    SetActiveSpellChecking(editor, False)
                Next
                If _menu IsNot Nothing Then _menu.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>The word lists to check against; Nothing while the main dictionary file is missing.</summary>
        Private Function Speller() As WordListSpeller
            If String.IsNullOrEmpty(MainDictionary.FileName) OrElse Not File.Exists(MainDictionary.FileName) Then Return Nothing
            Return WordListSpeller.FromFiles(MainDictionary.FileName, UserDictionary.FileName)
        End Function

        Private Function Misspellings(editor As TextBoxBase) As List(Of Match)
            Dim found = _editors(editor)
            If found Is Nothing Then
                found = New List(Of Match)
                If _checkedWith IsNot Nothing Then found = _checkedWith.FindMisspellings(editor.Text).Where(Function(m) Not _ignored.Contains(m.Value)).ToList()
                _editors(editor) = found
            End If
            Return found
        End Function

        ''' <summary>Forgets the found words of every box, so they are checked again.</summary>
        Private Sub CheckAgain()
            For Each editor In _editors.Keys.ToList()
                _editors(editor) = Nothing
                editor.Invalidate()
            Next
        End Sub

        Private Sub EditorTextChanged(sender As Object, e As EventArgs)
            _editors(DirectCast(sender, TextBoxBase)) = Nothing
        End Sub

        Private Sub EditorDisposed(sender As Object, e As EventArgs)
            SetActiveSpellChecking(DirectCast(sender, TextBoxBase), False)
        End Sub

        ''' <summary>Runs when the program is idle, that is after the boxes have painted: underlines
        ''' the misspelled words of the focused box.</summary>
        Private Sub MarkMisspellings(sender As Object, e As EventArgs)
            Dim words = Speller()
            If words IsNot _checkedWith Then
                _checkedWith = words
                CheckAgain()
            End If
            For Each editor In _editors.Keys.ToList()
                If editor.Focused AndAlso editor.IsHandleCreated Then Underline(editor, Misspellings(editor))
            Next
        End Sub

        Private Shared Sub Underline(editor As TextBoxBase, words As List(Of Match))
            If words.Count = 0 Then Return
            Using g = editor.CreateGraphics(), pen As New Pen(Color.Red)
                For Each word In words
                    Dim first = editor.GetPositionFromCharIndex(word.Index)
                    Dim last = editor.GetPositionFromCharIndex(word.Index + word.Length - 1)
                    Dim right = last.X + TextRenderer.MeasureText(g, word.Value.Substring(word.Length - 1), editor.Font, Size.Empty, TextFormatFlags.NoPadding).Width
                    Dim y = last.Y + editor.Font.Height - 1
                    If y < 0 OrElse y > editor.ClientSize.Height Then Continue For
                    Dim wave As New List(Of Point)
                    For x = first.X To Math.Max(right, first.X + 4) Step 2
                        wave.Add(New Point(x, If((x - first.X) Mod 4 = 0, y, y - 2)))
                    Next
                    g.DrawLines(pen, wave.ToArray())
                Next
            End Using
        End Sub

        ''' <summary>A right click on a misspelled word opens the menu of suggestions (texts in the
        ''' dialog language, English).</summary>
        Private Sub EditorMouseUp(sender As Object, e As MouseEventArgs)
            Dim editor = DirectCast(sender, TextBoxBase)
            If e.Button <> MouseButtons.Right OrElse _checkedWith Is Nothing Then Return
            Dim index = editor.GetCharIndexFromPosition(e.Location)
            Dim word = Misspellings(editor).FirstOrDefault(Function(m) index >= m.Index AndAlso index < m.Index + m.Length)
            If word Is Nothing Then Return
            If _menu Is Nothing Then _menu = New ContextMenuStrip
            _menu.Items.Clear()
            For Each suggestion In _checkedWith.Suggest(word.Value).Take(8)
                _menu.Items.Add(suggestion, Nothing, Sub()
                                                         editor.Select(word.Index, word.Length)
                                                         editor.SelectedText = suggestion
                                                     End Sub)
            Next
            If _menu.Items.Count = 0 Then _menu.Items.Add("(no spelling suggestions)").Enabled = False
            _menu.Items.Add(New ToolStripSeparator)
            _menu.Items.Add("Ignore All", Nothing, Sub()
                                                       _ignored.Add(word.Value)
                                                       CheckAgain()
                                                   End Sub)
            If Not String.IsNullOrEmpty(UserDictionary.FileName) Then
                _menu.Items.Add("Add to Dictionary", Nothing, Sub() AddToUserDictionary(word.Value))
            End If
            _menu.Show(editor, e.Location)
        End Sub

        Private Sub AddToUserDictionary(word As String)
            Dim fileName = UserDictionary.FileName
            Dim words = If(File.Exists(fileName), File.ReadAllLines(fileName, Encoding.UTF8).ToList(), New List(Of String))
            words.Add(word)
            File.WriteAllLines(fileName, words, New UTF8Encoding(False))
            CheckAgain()
        End Sub
    End Class

End Namespace
