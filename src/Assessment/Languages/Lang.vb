Namespace Assessment.Languages

    ''' <summary>
    ''' The text of one language.
    ''' </summary>
    Public Class Lang

        ''' <summary>
        ''' Id of the language (the key in LanguageDependentTextsDictionary).
        ''' </summary>
        Public Property LangId As String

        Public Property ContentList As ContentList

    End Class

    ''' <summary>
    ''' Holds the text of a Lang.
    ''' </summary>
    Public Class ContentList

        Public Property LangText As String = ""

    End Class

    ''' <summary>
    ''' An assessment language of the questionnaire.
    ''' </summary>
    Public Class Language

        Public Property LanguageId As String

        ''' <summary>
        ''' Name of the language in itself.
        ''' </summary>
        Public Property Name As String

        ''' <summary>
        ''' Name of the language in other languages, by their LangId.
        ''' </summary>
        Public Property OptionalNames As LanguageDependentTextsDictionary

    End Class

    ''' <summary>
    ''' Texts of one item in several languages: LangId -> Lang.
    ''' </summary>
    <Serializable()> _
    Public Class LanguageDependentTextsDictionary
        Inherits SerializableHashtableDictionary(Of Lang, LangListEntry)
    End Class

    Public Class LangListEntry
        Inherits DictionaryListEntry(Of Lang)
    End Class

End Namespace
