Imports System.Xml.Serialization
Imports Torrelio.QuestTool.Assessment.Languages
Imports Torrelio.QuestTool.Assessment.QuestPopups

Namespace Assessment.FixTexts02

    ''' <summary>
    ''' Root of 02FixTexts.xmq: fixed texts of the questionnaire and its popups.
    ''' </summary>
    Public Class FixTexts
        Inherits AssessmentPart

        ''' <summary>
        ''' Fixed texts by their id.
        ''' </summary>
        Public Property FixTextsList As New FixTextsDictionary

        Public Property PopupsList As New PopupsList

    End Class

    ''' <summary>
    ''' A fixed text in every assessment language.
    ''' </summary>
    Public Class FixText

        Public Property FixTextValue As LanguageDependentTextsDictionary

        ''' <summary>
        ''' Whether the text is also shown in the prepare view.
        ''' </summary>
        Public Property ShownInPrepare As Boolean

    End Class

    Public Class PopupsList

        Public Property Popups As New Popups

    End Class

    Public Class Popups

        <XmlElement("Popup")> _
        Public Property Popup As New List(Of Popup)

    End Class

    <Serializable()> _
    Public Class FixTextsDictionary
        Inherits SerializableHashtableDictionary(Of FixText, FixTextListEntry)
    End Class

    Public Class FixTextListEntry
        Inherits DictionaryListEntry(Of FixText)
    End Class

End Namespace
