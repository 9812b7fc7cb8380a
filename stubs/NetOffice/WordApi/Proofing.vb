' Plain stand-in for Microsoft Word's spelling check as driven through NetOffice.WordApi: Word is a
' host program that can't be had here. Words are checked as the C1SpellChecker stand-in checks them
' (C1.Win.C1SpellChecker.WordListSpeller) against the word list of the text's language, <program folder>\Resources\SpellDict<XX>.dct (XX:
' the language's two-letter code, e.g. EN or DE; UTF-8, one word per line), plus the user's custom
' dictionary (CustomDictionary). Without a word list for the language nothing is reported.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports C1.Win.C1SpellChecker

Namespace NetOffice.WordApi

    ''' <summary>The misspelt words of a range, each as a range.</summary>
    Public Class ProofreadingErrors
        Private ReadOnly pErrors As New List(Of Range)()

        Friend Sub New(range As Range)
            Dim checker As WordListSpeller = Speller.ForDocument(range.Story.Document)
            If checker Is Nothing Then Return
            For Each word As Match In checker.FindMisspellings(range.Text)
                pErrors.Add(New Range(range.Story, range.Start + word.Index, range.Start + word.Index + word.Length))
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
            Dim checker As WordListSpeller = Speller.ForDocument(document)
            If checker Is Nothing OrElse String.IsNullOrEmpty(word) OrElse checker.IsCorrect(word) Then Return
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

    ''' <summary>The word lists of a document's language and the custom dictionary.</summary>
    Friend NotInheritable Class Speller
        ''' <summary>Nothing when the language has no word list.</summary>
        Friend Shared Function ForDocument(document As Document) As WordListSpeller
            Dim main As String = WordListPath(CInt(document.LanguageID))
            If main Is Nothing Then Return Nothing
            Return WordListSpeller.FromFiles(main, document.Application.CustomDictionaries.ActiveCustomDictionary.FullName)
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
    End Class

End Namespace
