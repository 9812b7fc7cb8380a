' Names the chart legend layout options for reports as fixed integer codes.
Option Explicit On
Option Strict On

Namespace Reporting.Constants
Public NotInheritable Class ReportingConstants
    ''' <summary>
    ''' Values are explicit, 0 through 4.
    ''' </summary>
    Public Enum ChartLegendSize
        Normal = 0
        NormalLargeText = 1
        FiveInARow = 2
        FiveInARowLargeText = 3
        TwoRows = 4
    End Enum

    Private Sub New()

    End Sub

End Class
End Namespace
