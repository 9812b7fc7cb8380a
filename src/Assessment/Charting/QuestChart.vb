' Extends AssessmentChart with four collections holding a chart's series definitions and data,
' split into a foreground pair and a background pair. The constructor hands the source chart to
' the base class and creates all four collections empty, and the read-only properties return those
' same collections, so callers fill them in place.
Imports Torrelio.QuestTool.Assessment.Charting

Namespace Assessment.Charting

    Public Class QuestChart

        Inherits AssessmentChart

        ' series number-object
        Private chartSeries As SortedList
        ' Charting Data per Serie & Category
        Private chartValues As SortedList

        ' series number-object
        Private chartSeriesBackground As SortedList(Of Integer, ChartingEngine.SeriesSet)
        ' Charting Data per Serie & Category
        Private chartBackgroundValues As SortedList


        Public Sub New(ByVal assChart As AssessmentChart)
            MyBase.New(assChart)
            chartSeries = New SortedList
            ' Only the background series list is typed, keyed by Integer with
            ' ChartingEngine.SeriesSet values; the other three are untyped SortedLists whose keys
            ' and values are checked only at run time.
            chartSeriesBackground = New SortedList(Of Integer, ChartingEngine.SeriesSet)
            chartValues = New SortedList
            chartBackgroundValues = New SortedList
        End Sub


        Public ReadOnly Property SeriesSets As SortedList
            Get
                Return chartSeries
            End Get
        End Property

        Public ReadOnly Property ChartingData As SortedList
            Get
                Return chartValues
            End Get
        End Property

        Public ReadOnly Property SeriesSetsBackground As SortedList(Of Integer, ChartingEngine.SeriesSet)
            Get
                Return chartSeriesBackground
            End Get
        End Property

        Public ReadOnly Property ChartDataBackground As SortedList
            Get
                Return chartBackgroundValues
            End Get
        End Property


    End Class

End Namespace
