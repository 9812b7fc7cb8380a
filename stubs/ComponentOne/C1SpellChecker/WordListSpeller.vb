' Part of the stand-in for ComponentOne C1SpellChecker (C1.Win.C1SpellChecker): checks words against
' plain word lists (UTF-8 text, one word per line), such as the program's Resources\SpellDict*.dct and
' the user dictionary. The checking and the suggestions are the WeCantSpell.Hunspell package's.
' Public so that the Word stand-in can check with the same lists.

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports WeCantSpell.Hunspell

Namespace C1.Win.C1SpellChecker

    Public Class WordListSpeller
        ''' <summary>A word: letters and digits, with apostrophes inside (don't, o'clock).</summary>
        Private Shared ReadOnly WordPattern As New Regex("[\p{L}\p{N}]+(?:['\u2019][\p{L}\p{N}]+)*")
        Private Shared ReadOnly Loaded As New Dictionary(Of String, KeyValuePair(Of String, WordListSpeller))

        Private ReadOnly _words As WordList

        ''' <summary>Reads the word lists; names that are empty or of missing files are skipped.</summary>
        Public Sub New(ParamArray wordListFiles As String())
            Dim words As New List(Of String)
            For Each fileName In wordListFiles
                If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then Continue For
                For Each line In File.ReadAllLines(fileName, Encoding.UTF8)
                    If line.Trim().Length > 0 Then words.Add(Normalized(line.Trim()))
                Next
            Next
            _words = WordList.CreateFromWords(words)
        End Sub

        ''' <summary>Like New, but shares the speller of the same files while none of them has
        ''' changed on disk, so a word list is read once.</summary>
        Public Shared Function FromFiles(ParamArray wordListFiles As String()) As WordListSpeller
            Dim key = String.Join("|", wordListFiles)
            Dim stamp = String.Join("|", wordListFiles.Select(Function(f) If(Not String.IsNullOrEmpty(f) AndAlso File.Exists(f), File.GetLastWriteTimeUtc(f).Ticks.ToString(), "-")))
            SyncLock Loaded
                Dim entry As KeyValuePair(Of String, WordListSpeller) = Nothing
                If Not Loaded.TryGetValue(key, entry) OrElse entry.Key <> stamp Then
                    entry = New KeyValuePair(Of String, WordListSpeller)(stamp, New WordListSpeller(wordListFiles))
                    Loaded(key) = entry
                End If
                Return entry.Value
            End SyncLock
        End Function

        ''' <summary>True when the word is in the lists, also capitalised or in capitals
        ''' (list "word" allows "Word" and "WORD"). Words with digits count as right.</summary>
        Public Function IsCorrect(word As String) As Boolean
            If String.IsNullOrEmpty(word) OrElse word.Any(AddressOf Char.IsDigit) Then Return True
            Return _words.Check(Normalized(word))
        End Function

        ''' <summary>Words of the lists close to the given word, best first (empty when none).</summary>
        Public Function Suggest(word As String) As String()
            If String.IsNullOrEmpty(word) Then Return New String() {}
            Return _words.Suggest(Normalized(word)).ToArray()
        End Function

        ''' <summary>The words of text that are not in the lists, in order; each Match gives the
        ''' word (Value), its position (Index) and Length.</summary>
        Public Function FindMisspellings(text As String) As List(Of Match)
            If String.IsNullOrEmpty(text) Then Return New List(Of Match)
            Return WordPattern.Matches(text).Cast(Of Match)().Where(Function(m) Not IsCorrect(m.Value)).ToList()
        End Function

        ''' <summary>Typographic apostrophes are checked as plain ones.</summary>
        Private Shared Function Normalized(word As String) As String
            Return word.Replace(ChrW(&H2019), "'"c)
        End Function
    End Class

End Namespace
