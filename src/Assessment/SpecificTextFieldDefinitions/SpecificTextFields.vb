Namespace Assessment.SpecificTextFieldDefinitions

    ''' <summary>
    ''' Root of 03specificTextFieldsCD/PD.xmq: which specific texts exist and where they belong.
    ''' </summary>
    Public Class SpecificTextFields
        Inherits AssessmentPart

        ''' <summary>
        ''' Field definitions by the SpecificTextId they describe.
        ''' </summary>
        Public Property SpecificTextFieldsList As New SpecificTextFieldsDictionary

    End Class

    Public Class SpecificTextField

        ''' <summary>
        ''' Where the text is kept: "AnyPD" on the process, "AnyCD" on the process attribute, any
        ''' other value on the process object or process attribute object.
        ''' </summary>
        Public Property BelongsToArea As String

    End Class

    <Serializable()> _
    Public Class SpecificTextFieldsDictionary
        Inherits SerializableHashtableDictionary(Of SpecificTextField, SpecificTextFieldListEntry)
    End Class

    Public Class SpecificTextFieldListEntry
        Inherits DictionaryListEntry(Of SpecificTextField)
    End Class

End Namespace
