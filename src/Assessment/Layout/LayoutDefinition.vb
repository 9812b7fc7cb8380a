Namespace Assessment.Layout

    ''' <summary>
    ''' Root of 05LayoutCD/PD/GQs.xmq: the layouts of the areas.
    ''' </summary>
    Public Class LayoutDefinition
        Inherits AssessmentPart

        ''' <summary>
        ''' Area layouts by AreaLayoutId.
        ''' </summary>
        Public Property AreaLayoutList As New AreaLayoutsDictionary

    End Class

    ''' <summary>
    ''' Layout of one area as HTML written with braces for angle brackets ("{b}Title{/b}").
    ''' </summary>
    Public Class AreaLayout

        Public Property AreaLayoutId As String
        Public Property Header As String = ""
        Public Property Main As String = ""
        Public Property Footer As String = ""

    End Class

    <Serializable()> _
    Public Class AreaLayoutsDictionary
        Inherits SerializableHashtableDictionary(Of AreaLayout, AreaLayoutListEntry)
    End Class

    Public Class AreaLayoutListEntry
        Inherits DictionaryListEntry(Of AreaLayout)
    End Class

End Namespace
