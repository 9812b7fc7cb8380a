' Provides one shared lookup from the heading tag names h1 to h9, plus "standard", to style names
' such as "Heading 1"; the class only carries this data and cannot be instantiated.
Namespace Reporting
    Public NotInheritable Class WordConstants

        Private Sub New()
        End Sub

        Private Shared pReportHeaderMappingList As SortedList(Of String, String)

        Public Shared ReadOnly Property REPORT_HEADER_MAPPING_LIST As SortedList(Of String, String)
            Get
                ' Built on first read and reused after that; callers get the shared instance, so
                ' entries a caller adds or removes stay for every later caller.
                If IsNothing(pReportHeaderMappingList) Then
                    pReportHeaderMappingList = New SortedList(Of String, String)
                    pReportHeaderMappingList.Add("h1", "Heading 1")
                    pReportHeaderMappingList.Add("h2", "Heading 2")
                    pReportHeaderMappingList.Add("h3", "Heading 3")
                    pReportHeaderMappingList.Add("h4", "Heading 4")
                    pReportHeaderMappingList.Add("h5", "Heading 5")
                    pReportHeaderMappingList.Add("h6", "Heading 6")
                    pReportHeaderMappingList.Add("h7", "Heading 7")
                    pReportHeaderMappingList.Add("h8", "Heading 8")
                    pReportHeaderMappingList.Add("h9", "Heading 9")
                    pReportHeaderMappingList.Add("standard", "Standard")
                End If

                Return pReportHeaderMappingList
            End Get
        End Property

    End Class
End Namespace
