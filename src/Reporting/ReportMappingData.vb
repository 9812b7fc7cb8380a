' Holds one ReportMappingList in TemplateList, which stays Nothing until a caller assigns it.
Option Explicit On
Option Strict On

Namespace Reporting
    Public Class ReportMappingData
        Private RMDTemplatesList As ReportMappingList

        Public Property TemplateList() As ReportMappingList
            Get
                Return RMDTemplatesList
            End Get
            Set(ByVal value As ReportMappingList)
                RMDTemplatesList = value
            End Set
        End Property

    End Class
End Namespace
