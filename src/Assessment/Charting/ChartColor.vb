Namespace Assessment.Charting

    ''' <summary>
    ''' An ARGB color, each part 0 to 255.
    ''' </summary>
    Public Class ChartColor

        Public Property Alpha As Integer = 255
        Public Property Red As Integer
        Public Property Green As Integer
        Public Property Blue As Integer

    End Class

End Namespace
