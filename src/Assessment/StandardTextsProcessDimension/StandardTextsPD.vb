Imports System.Xml.Serialization
Imports Torrelio.QuestTool.Assessment.Languages

Namespace Assessment.StandardTextsProcessDimension

    ''' <summary>
    ''' Root of 06bStdTextsPD.xmq: the process dimension with its processes, hierarchies and
    ''' equivalent stagings.
    ''' </summary>
    Public Class StandardTextsPD
        Inherits AssessmentPart

        ''' <summary>
        ''' Version of the standard the texts follow, e.g. "1.4.0".
        ''' </summary>
        Public Property TORRELIOIssueVersion As String

        Public Property StandardName As LanguageDependentTextsDictionary
        Public Property StandardDescription As LanguageDependentTextsDictionary

        ''' <summary>
        ''' Processes by ProcessId.
        ''' </summary>
        Public Property Processes As New ProcessesDictionary

        Public Property HierarchyLevelList As New HierarchyLevelList
        Public Property HierarchiesList As New HierarchiesList
        Public Property EquivalentStagingList As New EquivalentStagingList

    End Class

    Public Class HierarchyLevelList

        <XmlElement("HierarchyLevel")> _
        Public Property HierarchyLevel As New List(Of HierarchyLevel)

    End Class

    Public Class HierarchiesList

        <XmlElement("Hierarchy", GetType(Hierarchy))> _
        Public Property Hierarchy As New ArrayList

    End Class

    Public Class EquivalentStagingList

        <XmlElement("EquivalentStagingDefinition")> _
        Public Property EquivalentStagingDefinitions As New List(Of EquivalentStagingDefinition)

    End Class

End Namespace
