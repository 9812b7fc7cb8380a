Imports Torrelio.QuestTool.Assessment.Languages

Namespace Assessment.StandardTextsCapabilityDimension

    ''' <summary>
    ''' Root of 06aStdTextsCD.xmq: the capability dimension with its process attributes.
    ''' </summary>
    Public Class StandardTextsCD
        Inherits AssessmentPart

        ''' <summary>
        ''' Process attributes by ProcessAttribId.
        ''' </summary>
        Public Property ProcessAttributes As New ProcessAttributesDictionary

    End Class

    ''' <summary>
    ''' A process attribute.
    ''' </summary>
    Public Class ProcessAttrib

        Public Property ProcessAttribId As String

        ''' <summary>
        ''' Number of the attribute (e.g. "1" for PA 1).
        ''' </summary>
        Public Property ProcessAttribNumber As String

        ''' <summary>
        ''' SliderId of the slider that rates the attribute.
        ''' </summary>
        Public Property Belongs2slider As String

        ''' <summary>
        ''' Texts of the attribute by SpecificTextId.
        ''' </summary>
        Public Property SpecificTextsAnyCD As New SpecificTextsDictionary

        ''' <summary>
        ''' Objects (generic practices) by ProcessAttribObjectId.
        ''' </summary>
        Public Property ProcessAttribObjects As New ProcessAttribObjectsDictionary

    End Class

    ''' <summary>
    ''' An object of a process attribute (generic practice).
    ''' </summary>
    Public Class ProcessAttribObject

        Public Property ProcessAttribObjectId As String

        ''' <summary>
        ''' Number of the object within its attribute (a number).
        ''' </summary>
        Public Property ProcessAttribObjectNumber As String

        Public Property AreaLayoutId As String

        ''' <summary>
        ''' Texts of the object by SpecificTextId.
        ''' </summary>
        Public Property SpecificTexts As New SpecificTextsDictionary

    End Class

    ''' <summary>
    ''' A text of a process, attribute or object in every assessment language.
    ''' </summary>
    Public Class SpecificText

        Public Property SpecificTextId As String
        Public Property SpecificTextValue As LanguageDependentTextsDictionary

        ''' <summary>
        ''' Popup shown with the text; empty for none.
        ''' </summary>
        Public Property PopupId As String
        Public Property PopupType As String

    End Class

    ''' <summary>
    ''' Specific texts by SpecificTextId.
    ''' </summary>
    <Serializable()> _
    Public Class SpecificTextsDictionary
        Inherits SerializableHashtableDictionary(Of SpecificText, SpecificTextListEntry)
    End Class

    Public Class SpecificTextListEntry
        Inherits DictionaryListEntry(Of SpecificText)
    End Class

    <Serializable()> _
    Public Class ProcessAttributesDictionary
        Inherits SerializableHashtableDictionary(Of ProcessAttrib, ProcessAttribListEntry)
    End Class

    Public Class ProcessAttribListEntry
        Inherits DictionaryListEntry(Of ProcessAttrib)
    End Class

    <Serializable()> _
    Public Class ProcessAttribObjectsDictionary
        Inherits SerializableHashtableDictionary(Of ProcessAttribObject, ProcessAttribObjectListEntry)
    End Class

    Public Class ProcessAttribObjectListEntry
        Inherits DictionaryListEntry(Of ProcessAttribObject)
    End Class

End Namespace
