Imports Torrelio.QuestTool.Assessment.Languages

Namespace Assessment.QuestPopups

    ''' <summary>
    ''' A popup: its caption and content in every assessment language.
    ''' </summary>
    Public Class Popup

        Public Property PopupId As String

        ''' <summary>
        ''' Type of the popup; the part after the last "." names it (e.g. "Popup.Info").
        ''' </summary>
        Public Property PopupTypId As String

        ''' <summary>
        ''' Caption.
        ''' </summary>
        Public Property Labelling As LanguageDependentTextsDictionary

        ''' <summary>
        ''' Content text.
        ''' </summary>
        Public Property ContentLink As LanguageDependentTextsDictionary

    End Class

    ''' <summary>
    ''' Sorts popups.
    ''' </summary>
    Public Class PopupComparer
        Implements IComparer(Of Popup)

        Public Enum PropToSort
            ''' <summary>
            ''' By PopupId.
            ''' </summary>
            PopupName
        End Enum

        Public Sub New(ByVal propertyToSort As PropToSort)
        End Sub

        Public Function Compare(ByVal x As Popup, ByVal y As Popup) As Integer Implements IComparer(Of Popup).Compare
            Return String.CompareOrdinal(x.PopupId, y.PopupId)
        End Function
    End Class

End Namespace
