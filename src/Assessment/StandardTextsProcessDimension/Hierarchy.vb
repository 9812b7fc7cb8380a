Imports System.Xml.Serialization
Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.Assessment.Languages

Namespace Assessment.StandardTextsProcessDimension

    ''' <summary>
    ''' A level processes are grouped on (e.g. process groups).
    ''' </summary>
    Public Class HierarchyLevel

        Public Property HierarchyLevelId As String
        Public Property Name As LanguageDependentTextsDictionary

    End Class

    ''' <summary>
    ''' A group of processes on a hierarchy level.
    ''' </summary>
    Public Class Hierarchy

        Public Property HierarchieId As String

        ''' <summary>
        ''' HierarchyLevelId of the level the group is on.
        ''' </summary>
        Public Property HierarchyLevel As String

        Public Property Name As LanguageDependentTextsDictionary
        Public Property Acronym As LanguageDependentTextsDictionary
        Public Property Description As LanguageDependentTextsDictionary

        ''' <summary>
        ''' EquivalentStagingId of the staging the group is measured against; empty for none.
        ''' </summary>
        Public Property EquivalentStaging As String

        ''' <summary>
        ''' Number of instances of the group set in the prepare view (a number, "1" if empty).
        ''' </summary>
        Public Property InstancesOfElements As String

        Public Property ContainedElements As New ContainedElements

    End Class

    Public Class ContainedElements

        <XmlElement("HierarchyElement")> _
        Public Property HierarchyElements As New List(Of HierarchyElement)

    End Class

    ''' <summary>
    ''' A process in a hierarchy.
    ''' </summary>
    Public Class HierarchyElement

        ''' <summary>
        ''' ProcessId of the process.
        ''' </summary>
        Public Property ElementId As String

    End Class

    ''' <summary>
    ''' An equivalent staging: the capability level each of its processes must reach.
    ''' </summary>
    Public Class EquivalentStagingDefinition

        Public Property EquivalentStagingId As String
        Public Property ESForeColor As ChartColor
        Public Property ESBackgroundColor As ChartColor
        Public Property Stagings As New Stagings

    End Class

    Public Class Stagings

        <XmlElement("StagingElement")> _
        Public Property StagingElements As New List(Of StagingElement)

    End Class

    Public Class StagingElement

        Public Property ProcessId As String

        ''' <summary>
        ''' Capability level the process must reach (a number).
        ''' </summary>
        Public Property CapabilityLevel As String

    End Class

    ''' <summary>
    ''' Sorts hierarchies by HierarchieId.
    ''' </summary>
    Public Class HierarchyComparer
        Implements IComparer

        Public Enum PropToSort
            Name
        End Enum

        Public Sub New(ByVal propertyToSort As PropToSort)
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return String.CompareOrdinal(CType(x, Hierarchy).HierarchieId, CType(y, Hierarchy).HierarchieId)
        End Function
    End Class

    ''' <summary>
    ''' Sorts hierarchy elements by ElementId.
    ''' </summary>
    Public Class HierarchyElementComparer
        Implements IComparer(Of HierarchyElement)

        Public Enum PropToSort
            Name
        End Enum

        Public Sub New(ByVal propertyToSort As PropToSort)
        End Sub

        Public Function Compare(ByVal x As HierarchyElement, ByVal y As HierarchyElement) As Integer Implements IComparer(Of HierarchyElement).Compare
            Return String.CompareOrdinal(x.ElementId, y.ElementId)
        End Function
    End Class

    ''' <summary>
    ''' Sorts equivalent stagings by EquivalentStagingId.
    ''' </summary>
    Public Class EquivalentStagingDefinitionComparer
        Implements IComparer(Of EquivalentStagingDefinition)

        Public Enum PropToSort
            TechnicalName
        End Enum

        Public Sub New(ByVal propertyToSort As PropToSort)
        End Sub

        Public Function Compare(ByVal x As EquivalentStagingDefinition, ByVal y As EquivalentStagingDefinition) As Integer Implements IComparer(Of EquivalentStagingDefinition).Compare
            Return String.CompareOrdinal(x.EquivalentStagingId, y.EquivalentStagingId)
        End Function
    End Class

    ''' <summary>
    ''' Sorts staging elements by ProcessId.
    ''' </summary>
    Public Class StagingElementComparer
        Implements IComparer(Of StagingElement)

        Public Enum PropToSort
            Name
        End Enum

        Public Sub New(ByVal propertyToSort As PropToSort)
        End Sub

        Public Function Compare(ByVal x As StagingElement, ByVal y As StagingElement) As Integer Implements IComparer(Of StagingElement).Compare
            Return String.CompareOrdinal(x.ProcessId, y.ProcessId)
        End Function
    End Class

End Namespace
