' Combo box entry that pairs an id and a display name with a sorted list of extra string
' properties. The list is stored as passed in and handed out by reference, so callers can still
' change its entries.
Namespace SupportingControls
Public Class ComboBoxItem

    Private pId As String
    Private pDisplayName As String
    Private pPropertyList As SortedList(Of String, String)

    Public Sub New(ByVal id As String, ByVal displayName As String, ByVal properties As SortedList(Of String, String))
        pId = id
        pDisplayName = displayName
        pPropertyList = properties
    End Sub

    Public ReadOnly Property Id As String
        Get
            Return pId
        End Get
    End Property

    Public ReadOnly Property DisplayName As String
        Get
            Return pDisplayName
        End Get
    End Property


    Public ReadOnly Property Properties As SortedList(Of String, String)
        Get
            Return pPropertyList
        End Get
    End Property

    ''' <summary>
    ''' List controls such as ComboBox display an item through ToString, so the display name is what
    ''' the user sees.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return pDisplayName
    End Function

End Class
End Namespace
