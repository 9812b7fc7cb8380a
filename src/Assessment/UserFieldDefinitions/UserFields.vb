Imports System.Xml.Serialization
Imports Torrelio.QuestTool.Assessment.Languages

Namespace Assessment.UserFieldDefinitions

    ''' <summary>
    ''' Root of 04UserFields.xmq: the fields the assessor fills in.
    ''' </summary>
    Public Class UserFields
        Inherits AssessmentPart

        ''' <summary>
        ''' Field definitions by their UserFieldId.
        ''' </summary>
        Public Property UserFieldsList As New UserFieldsDictionary

    End Class

    Public Class UserField

        ''' <summary>
        ''' Kind of control, e.g. "ratingField", "processControl", "textField".
        ''' </summary>
        Public Property Type As String

        Public Property PredefinedValuesList As New PredefinedValuesList

    End Class

    ''' <summary>
    ''' Values the assessor can pick for a field.
    ''' </summary>
    Public Class PredefinedValuesList

        <XmlElement("PredefinedValue")> _
        Public Property PredefinedValue As New List(Of PredefinedValue)

    End Class

    Public Class PredefinedValue

        Public Property PredefinedText As LanguageDependentTextsDictionary

    End Class

    <Serializable()> _
    Public Class UserFieldsDictionary
        Inherits SerializableHashtableDictionary(Of UserField, UserFieldListEntry)
    End Class

    Public Class UserFieldListEntry
        Inherits DictionaryListEntry(Of UserField)
    End Class

End Namespace
