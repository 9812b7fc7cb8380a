' Plain stand-in for Microsoft Word's spelling check as driven through NetOffice.WordApi: Word is a
' host program that can't be had here. Words are checked with Hunspell (WeCantSpell.Hunspell)
' against the word list of the text's language, <program folder>\Resources\SpellDict<XX>.dct (XX:
' the language's two-letter code, e.g. EN or DE; UTF-8, one word per line), plus the user's custom
' dictionary (CustomDictionary). Without a word list for the language nothing is reported.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports WeCantSpell.Hunspell

Namespace NetOffice.WordApi

    ''' <summary>The misspelt words of a range, each as a range.</summary>
    Public Class ProofreadingErrors
        Private ReadOnly pErrors As New List(Of Range)()

        Friend Sub New(range As Range)
            Dim checker As Speller = Speller.ForDocument(range.Story.Document)
            If checker Is Nothing Then Return
            For Each word As Match In Speller.WordPattern.Matches(range.Text)
                If Not checker.Check(word.Value) Then
                    pErrors.Add(New Range(range.Story, range.Start + word.Index, range.Start + word.Index + word.Length))
                End If
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pErrors.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Range
            Get
                If Index < 1 OrElse Index > pErrors.Count Then Throw New COMException("The requested member of the collection does not exist.")
                Return pErrors(Index - 1)
            End Get
        End Property
    End Class

    ''' <summary>The words of the word lists that Hunspell suggests for a misspelt word.</summary>
    Public Class SpellingSuggestions
        Private ReadOnly pItems As New List(Of SpellingSuggestion)()

        Friend Sub New(document As Document, word As String)
            Dim checker As Speller = Speller.ForDocument(document)
            If checker Is Nothing OrElse String.IsNullOrEmpty(word) OrElse checker.Check(word) Then Return
            For Each suggestion As String In checker.Suggest(word)
                pItems.Add(New SpellingSuggestion(suggestion))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As SpellingSuggestion
            Get
                If Index < 1 OrElse Index > pItems.Count Then Throw New COMException("The requested member of the collection does not exist.")
                Return pItems(Index - 1)
            End Get
        End Property
    End Class

    Public Class SpellingSuggestion
        Private ReadOnly pName As String

        Friend Sub New(name As String)
            pName = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return pName
            End Get
        End Property
    End Class

    ''' <summary>A Hunspell word list built from the plain word lists; loaded again when a file changes.</summary>
    Friend NotInheritable Class Speller
        ''' <summary>A word: letters, with apostrophes inside; words joined to digits are not checked.</summary>
        Friend Shared ReadOnly WordPattern As New Regex("(?<![\p{L}\p{N}])\p{L}+(?:['’]\p{L}+)*(?![\p{L}\p{N}])")
        Private Shared ReadOnly Loaded As New Dictionary(Of String, Speller)()
        Private ReadOnly pWords As WordList

        Private Sub New(words As IEnumerable(Of String))
            pWords = WordList.CreateFromWords(words)
        End Sub

        Friend Function Check(word As String) As Boolean
            Return pWords.Check(word)
        End Function

        Friend Function Suggest(word As String) As List(Of String)
            Return pWords.Suggest(word).ToList()
        End Function

        Friend Shared Function ForDocument(document As Document) As Speller
            Dim main As String = WordListPath(CInt(document.LanguageID))
            If main Is Nothing Then Return Nothing
            Dim custom As String = document.Application.CustomDictionaries.ActiveCustomDictionary.FullName
            Dim hasCustom As Boolean = File.Exists(custom)
            Dim key As String = main & "|" & File.GetLastWriteTimeUtc(main).Ticks & "|" & If(hasCustom, File.GetLastWriteTimeUtc(custom).Ticks.ToString(), "")
            SyncLock Loaded
                Dim checker As Speller = Nothing
                If Not Loaded.TryGetValue(key, checker) Then
                    Dim words As IEnumerable(Of String) = ReadWords(main)
                    If hasCustom Then words = words.Concat(ReadWords(custom))
                    checker = New Speller(words)
                    Loaded(key) = checker
                End If
                Return checker
            End SyncLock
        End Function

        ''' <summary>The word list of a language in the program's Resources folder, or Nothing.</summary>
        Private Shared Function WordListPath(languageId As Integer) As String
            Dim code As String
            Try
                code = New CultureInfo(languageId).TwoLetterISOLanguageName.ToUpperInvariant()
            Catch ex As ArgumentException
                Return Nothing
            End Try
            Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources", "SpellDict" & code & ".dct")
            Return If(File.Exists(path), path, Nothing)
        End Function

        Private Shared Function ReadWords(path As String) As List(Of String)
            Return File.ReadAllLines(path).Select(Function(l) l.Trim()).Where(Function(l) l.Length > 0).ToList()
        End Function
    End Class

End Namespace
