' Describes one chart series: its number, colour, label text and name, each set through a plain
' property with no checks. On a fresh instance SeriesNumber is 0 and LabelText is an empty string,
' while SeriesName is Nothing until assigned, so only the name needs a Nothing check before use.
Namespace Assessment.Charting

    Public Class ChartingSeries


        Private serieColor As ChartColor
        Private serieNr As Integer

        Private serieLabelText As String = ""
        Private serieSerieName As String

        Public Sub New()
        End Sub

        Public Property SeriesNumber() As Integer
            Get
                Return serieNr
            End Get
            Set(ByVal Value As Integer)
                serieNr = Value
            End Set
        End Property

        Public Property Color() As ChartColor
            Get
                Return serieColor
            End Get
            Set(ByVal Value As ChartColor)
                serieColor = Value
            End Set
        End Property

        Public Property LabelText() As String
            Get
                Return serieLabelText
            End Get
            Set(ByVal Value As String)
                serieLabelText = Value
            End Set
        End Property


        Public Property SeriesName() As String
            Get
                Return serieSerieName
            End Get
            Set(ByVal value As String)
                serieSerieName = value
            End Set
        End Property


    End Class

End Namespace
