Namespace Assessment.UserInput

    ''' <summary>
    ''' One value the assessor entered.
    ''' </summary>
    Public Class UserValue

        ''' <summary>
        ''' Id of the field definition in UserFields.
        ''' </summary>
        Public Property UserFieldId As String

        ''' <summary>
        ''' Id of what the value belongs to (process, object or attribute).
        ''' </summary>
        Public Property DataObjectId As String

        Public Property TextValue As String = ""

    End Class

    ''' <summary>
    ''' User values of one assessed process.
    ''' </summary>
    Public Class AssessedProcessEntry

        Public Property ProcessId As String

        ''' <summary>
        ''' The values by their key.
        ''' </summary>
        Public Property ProcessUserValues As New UserValueDictionary

    End Class

    <Serializable()> _
    Public Class UserValueDictionary
        Inherits SerializableHashtableDictionary(Of UserValue, UserValueListEntry)
    End Class

    Public Class UserValueListEntry
        Inherits DictionaryListEntry(Of UserValue)
    End Class

    <Serializable()> _
    Public Class UserDataProcessesDictionary
        Inherits SerializableHashtableDictionary(Of AssessedProcessEntry, AssessedProcessListEntry)
    End Class

    Public Class AssessedProcessListEntry
        Inherits DictionaryListEntry(Of AssessedProcessEntry)
    End Class

End Namespace
