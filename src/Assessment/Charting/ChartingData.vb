' Holds the data for one chart label: its text plus two sorted lists, one of series values and one
' of series label texts. Only the reference to SeriesValues is read-only; SerieLabelTexts can be
' replaced, even with Nothing.
Option Explicit On
Option Strict On


Namespace Assessment.Charting

    Public Class ChartingData


        ''' <summary>
        ''' SortedList keeps entries ordered by key, so keys must be non-null and comparable with
        ''' each other.
        ''' </summary>
        Private dataserieNr As SortedList
        Private dataSerieLabelTexts As SortedList
        Private dataLabel As String


        Public Sub New()
            dataserieNr = New SortedList
            dataSerieLabelTexts = New SortedList
        End Sub


        Public ReadOnly Property SeriesValues() As SortedList

            Get
                Return dataserieNr
            End Get

        End Property


        Public Property LabelText() As String
            Get
                Return dataLabel
            End Get
            Set(ByVal Value As String)
                dataLabel = Value
            End Set
        End Property

        Public Property SerieLabelTexts() As SortedList
            Get
                Return dataSerieLabelTexts
            End Get
            Set(ByVal Value As SortedList)
                dataSerieLabelTexts = Value

            End Set
        End Property

    End Class

End Namespace
