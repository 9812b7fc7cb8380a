Imports System.Xml.Serialization

Namespace Assessment.DocumentList

    ''' <summary>
    ''' The documents of an assessment; also written alone as a document list file.
    ''' </summary>
    Public Class DocumentList

        <XmlElement("DocumentListEntry")> _
        Public Property DocumentListEntries As New List(Of DocumentListEntry)

    End Class

    ''' <summary>
    ''' One document: its short id and where it is.
    ''' </summary>
    Public Class DocumentListEntry

        ''' <summary>
        ''' Position in the list, starting at 1.
        ''' </summary>
        Public Property Id As Integer

        ''' <summary>
        ''' Short id the texts refer to, e.g. "spec2".
        ''' </summary>
        Public Property DocId As String = ""

        ''' <summary>
        ''' Path or URL of the document.
        ''' </summary>
        Public Property Link As String = ""

        ''' <summary>
        ''' Whether Link is relative to the assessment file.
        ''' </summary>
        Public Property IsRelativeLink As Boolean

    End Class

    ''' <summary>
    ''' Sorts document entries.
    ''' </summary>
    Public Class DocumentListEntryComparer
        Implements IComparer(Of DocumentListEntry)

        Public Enum PropToSort
            ''' <summary>
            ''' By the position in the list (Id).
            ''' </summary>
            ProcessOrder
        End Enum

        Public Enum SortOrder
            Ascending
            Descending
        End Enum

        Private pSortOrder As SortOrder

        Public Sub New(ByVal propertyToSort As PropToSort, ByVal sortOrder As SortOrder)
            pSortOrder = sortOrder
        End Sub

        Public Function Compare(ByVal x As DocumentListEntry, ByVal y As DocumentListEntry) As Integer Implements IComparer(Of DocumentListEntry).Compare
            If pSortOrder = SortOrder.Descending Then Return y.Id.CompareTo(x.Id)
            Return x.Id.CompareTo(y.Id)
        End Function
    End Class

End Namespace
