Imports Torrelio.QuestTool.Assessment.Languages

Namespace Assessment.AdvancedPractices02

    ''' <summary>
    ''' Root of the optional 09AdvancedPractices.xmq: process specific replacements of generic
    ''' practice texts.
    ''' </summary>
    Public Class AdvancedPractices

        ''' <summary>
        ''' Advanced practices by an id of their own.
        ''' </summary>
        Public Property AdvancedPracticesList As New AdvancedPracticesDictionary

    End Class

    ''' <summary>
    ''' Name, description and popups of a generic practice for one process.
    ''' </summary>
    Public Class AdvancedPractice

        Public Property AdvancedPracticeProcessId As String

        ''' <summary>
        ''' Id of the generic practice (process attribute object) it replaces.
        ''' </summary>
        Public Property AdvancedPracticeGpId As String

        Public Property Name As LanguageDependentTextsDictionary
        Public Property Description As LanguageDependentTextsDictionary

        Public Property AdvancedPracticePopUpIdName As String
        Public Property AdvancedPracticePopUpTypeName As String
        Public Property AdvancedPracticePopUpIdDesc As String
        Public Property AdvancedPracticePopUpTypeDesc As String

    End Class

    <Serializable()> _
    Public Class AdvancedPracticesDictionary
        Inherits SerializableHashtableDictionary(Of AdvancedPractice, AdvancedPracticeListEntry)
    End Class

    Public Class AdvancedPracticeListEntry
        Inherits DictionaryListEntry(Of AdvancedPractice)
    End Class

End Namespace
