Imports Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension

Namespace Assessment.StandardTextsProcessDimension

    ''' <summary>
    ''' A process of the process dimension.
    ''' </summary>
    Public Class Process

        Public Property ProcessId As String

        ''' <summary>
        ''' Position of the process in the questionnaire (a number).
        ''' </summary>
        Public Property OriginalOrderNr As String

        ''' <summary>
        ''' "1" if the process is part of the assessment by default.
        ''' </summary>
        Public Property InAssessment As String

        Public Property ProcessType As String

        ''' <summary>
        ''' How the process row is shown: "2" colors it as a control objective; empty for plain.
        ''' </summary>
        Public Property DisplayType As String

        Public Property RevNumber As String

        ''' <summary>
        ''' Texts of the process by SpecificTextId (e.g. "ProcessName").
        ''' </summary>
        Public Property SpecificTextsAnyPD As New SpecificTextsDictionary

        ''' <summary>
        ''' Objects (practices, work products) by ProcessObjectId.
        ''' </summary>
        Public Property ProcessObjects As New ProcessObjectsDictionary

    End Class

    ''' <summary>
    ''' An object of a process rated or described on its own (practice, work product).
    ''' </summary>
    Public Class ProcessObject

        Public Property ProcessObjectId As String

        ''' <summary>
        ''' Number of the object within its process attribute (a number).
        ''' </summary>
        Public Property ProcessObjectNumber As String

        ''' <summary>
        ''' Process attribute the object belongs to.
        ''' </summary>
        Public Property ProcessAttribId As String

        ''' <summary>
        ''' Layout area that shows the object.
        ''' </summary>
        Public Property AreaLayoutId As String

        Public Property RevNumber As String

        ''' <summary>
        ''' Texts of the object by SpecificTextId.
        ''' </summary>
        Public Property SpecificTexts As New SpecificTextsDictionary

    End Class

    <Serializable()> _
    Public Class ProcessesDictionary
        Inherits SerializableHashtableDictionary(Of Process, ProcessListEntry)
    End Class

    Public Class ProcessListEntry
        Inherits DictionaryListEntry(Of Process)
    End Class

    <Serializable()> _
    Public Class ProcessObjectsDictionary
        Inherits SerializableHashtableDictionary(Of ProcessObject, ProcessObjectListEntry)
    End Class

    Public Class ProcessObjectListEntry
        Inherits DictionaryListEntry(Of ProcessObject)
    End Class

End Namespace
