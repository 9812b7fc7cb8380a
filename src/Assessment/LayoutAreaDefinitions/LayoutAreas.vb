Namespace Assessment.LayoutAreaDefinitions

    ''' <summary>
    ''' Root of 01LayoutAreasCD/PD/GQs.xmq: the layout areas.
    ''' </summary>
    Public Class LayoutAreas
        Inherits AssessmentPart

        ''' <summary>
        ''' Layout areas by their Name.
        ''' </summary>
        Public Property LayoutAreaDictionary As New LayoutAreasDictionary

    End Class

    Public Class LayoutArea

        ''' <summary>
        ''' Id of the area; for general questions the id of the question (".GQ" may be left off).
        ''' </summary>
        Public Property Name As String

        ''' <summary>
        ''' Position of a general question, starting at 1; 0 leaves it out.
        ''' </summary>
        Public Property GQSort As Integer

    End Class

    <Serializable()> _
    Public Class LayoutAreasDictionary
        Inherits SerializableHashtableDictionary(Of LayoutArea, LayoutAreaListEntry)
    End Class

    Public Class LayoutAreaListEntry
        Inherits DictionaryListEntry(Of LayoutArea)
    End Class

End Namespace
