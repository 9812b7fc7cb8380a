' Stand-in for the chart model of ComponentOne C1Chart (C1.Win.C1Chart): chart groups, series,
' axes, value labels, data-point labels and styles. Written from the calls of this program only;
' it keeps what the program sets so that C1Chart can paint it.

Namespace C1.Win.C1Chart

    ''' <summary>How a chart group draws its series. Only the members the program uses; the
    ''' program casts the value 9 for its report charts.</summary>
    Public Enum Chart2DTypeEnum
        Bar = 0
        Pie = 1
        ''' <summary>Lines through the points of each series.</summary>
        Line = 9
    End Enum

    ''' <summary>What an axis writes along itself. The program casts the value 1.</summary>
    Public Enum AnnotationMethodEnum
        ''' <summary>The texts of the axis ValueLabels, at their NumericValue.</summary>
        ValueLabels = 1
    End Enum

    ''' <summary>Tick marks of an axis. The program casts the values 0 and 2.</summary>
    Public Enum TickMarksEnum
        None = 0
        Outside = 2
    End Enum

    ''' <summary>Border of a label style. The program casts the values 1 and 3.</summary>
    Public Enum BorderStyleEnum
        None = 0
        Solid = 1
        Raised = 3
    End Enum

    ''' <summary>Side of its data point on which a label is drawn.</summary>
    Public Enum LabelCompassEnum
        North
        East
    End Enum

    ''' <summary>What a label is attached to.</summary>
    Public Enum AttachMethodEnum
        ''' <summary>A data point, given by AttachMethodData (group, series, point).</summary>
        DataIndex
    End Enum

    ''' <summary>Border of a style.</summary>
    Public Class ChartBorder
        Public Property BorderStyle As BorderStyleEnum = BorderStyleEnum.None
    End Class

    ''' <summary>Font, colours and border of a chart element.</summary>
    Public Class Style
        Public Property Font As Font = Control.DefaultFont
        Public Property BackColor As Color = Color.Transparent
        Public Property ForeColor As Color = Color.Black
        ''' <summary>When set, the background is filled with BackColor.</summary>
        Public Property Opaque As Boolean
        Public ReadOnly Property Border As New ChartBorder
    End Class

    ''' <summary>The chart title (C1Chart.Header).</summary>
    Public Class Title
        Private _location As Point?

        Public Property Text As String = ""
        Public Property Visible As Boolean = True
        Public ReadOnly Property Style As New Style

        ''' <summary>Top left corner of the title in the chart; centred at the top until set.</summary>
        Public Property Location As Point
            Get
                Return If(_location, Point.Empty)
            End Get
            Set(value As Point)
                _location = value
            End Set
        End Property

        Friend ReadOnly Property HasLocation As Boolean
            Get
                Return _location.HasValue
            End Get
        End Property
    End Class

    ''' <summary>Major grid lines of an axis.</summary>
    Public Class ChartGridStyle
        Public Property Visible As Boolean
        ''' <summary>When set, the step is chosen from the axis range; otherwise Spacing is used.</summary>
        Public Property AutoSpace As Boolean = True
        Public Property Spacing As Double = 1
    End Class

    ''' <summary>A text written along an axis at a value.</summary>
    Public Class ValueLabel
        Public Property Text As String = ""
        Public Property NumericValue As Double
    End Class

    Public Class ValueLabelsCollection
        Private ReadOnly _items As New List(Of ValueLabel)

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ValueLabel
            Get
                Return _items(index)
            End Get
        End Property

        Public Function AddNewLabel() As ValueLabel
            Dim label As New ValueLabel
            _items.Add(label)
            Return label
        End Function

        Public Sub Clear()
            _items.Clear()
        End Sub
    End Class

    ''' <summary>An axis: title, font, range, ticks, grid and annotation.</summary>
    Public Class Axis
        Private _min As Double
        Private _max As Double

        Public Sub New(visible As Boolean)
            Me.Visible = visible
        End Sub

        ''' <summary>The axis title.</summary>
        Public Property Text As String = ""
        Public Property Font As Font = Control.DefaultFont
        Public Property Visible As Boolean
        ''' <summary>Angle in degrees at which the annotation texts are written.</summary>
        Public Property AnnotationRotation As Integer
        Public Property AnnoMethod As AnnotationMethodEnum = AnnotationMethodEnum.ValueLabels
        Public Property TickMajor As TickMarksEnum = TickMarksEnum.Outside
        Public Property TickMinor As TickMarksEnum = TickMarksEnum.None
        Public Property GridMajor As New ChartGridStyle
        Public ReadOnly Property ValueLabels As New ValueLabelsCollection
        ''' <summary>When set, the maximum follows the data; setting Max clears it.</summary>
        Public Property AutoMax As Boolean = True
        ''' <summary>When set, the minimum follows the data; setting Min clears it.</summary>
        Friend Property AutoMin As Boolean = True

        Public Property Min As Double
            Get
                Return _min
            End Get
            Set(value As Double)
                _min = value
                AutoMin = False
            End Set
        End Property

        Public Property Max As Double
            Get
                Return _max
            End Get
            Set(value As Double)
                _max = value
                AutoMax = False
            End Set
        End Property
    End Class

    Public Class View3D
        ''' <summary>Depth of the bars; 0 draws them flat.</summary>
        Public Property Depth As Integer
        Public Property Elevation As Integer
        Public Property Rotation As Integer
        Public Property Shading As Integer
    End Class

    Public Class PlotArea
        Public Property BackColor As Color = Color.Transparent
        Public ReadOnly Property View3D As New View3D
    End Class

    ''' <summary>The chart area (C1Chart.ChartArea): axes and plot area.</summary>
    Public Class Area
        Public ReadOnly Property AxisX As New Axis(True)
        Public ReadOnly Property AxisY As New Axis(True)
        Public ReadOnly Property AxisY2 As New Axis(False)
        Public ReadOnly Property PlotArea As New PlotArea
        Public ReadOnly Property Style As New Style
        ''' <summary>When set, the X axis runs upwards on the left and the values to the right.</summary>
        Public Property Inverted As Boolean
        Public Property Visible As Boolean = True
    End Class

    Public Class ChartFillStyle
        Public Property Color1 As Color = Color.SteelBlue
    End Class

    ''' <summary>The values of one coordinate of a series (X or Y), one per point.</summary>
    Public Class ChartDataArray
        Private ReadOnly _series As ChartDataSeries

        Friend Sub New(series As ChartDataSeries)
            _series = series
        End Sub

        Friend Values As Double() = New Double() {}

        Public Property Length As Integer
            Get
                Return _series.Length
            End Get
            Set(value As Integer)
                _series.Length = value
            End Set
        End Property

        Default Public Property Item(index As Integer) As Double
            Get
                Return Values(index)
            End Get
            Set(value As Double)
                Values(index) = value
            End Set
        End Property
    End Class

    ''' <summary>The point count of a series (ChartDataSeries.PointData).</summary>
    Public Class ChartPointData
        Private ReadOnly _series As ChartDataSeries

        Friend Sub New(series As ChartDataSeries)
            _series = series
        End Sub

        Public Property Length As Integer
            Get
                Return _series.Length
            End Get
            Set(value As Integer)
                _series.Length = value
            End Set
        End Property
    End Class

    ''' <summary>One series of a chart group: name, colour and its points.</summary>
    Public Class ChartDataSeries
        Private _length As Integer

        Public Sub New()
            X = New ChartDataArray(Me)
            Y = New ChartDataArray(Me)
            PointData = New ChartPointData(Me)
        End Sub

        ''' <summary>Name of the series.</summary>
        Public Property Label As String = ""
        Public ReadOnly Property FillStyle As New ChartFillStyle
        Public ReadOnly Property X As ChartDataArray
        Public ReadOnly Property Y As ChartDataArray
        Public ReadOnly Property PointData As ChartPointData

        ''' <summary>Number of points; X and Y keep their values up to the new length.</summary>
        Friend Property Length As Integer
            Get
                Return _length
            End Get
            Set(value As Integer)
                _length = Math.Max(0, value)
                Array.Resize(X.Values, _length)
                Array.Resize(Y.Values, _length)
            End Set
        End Property
    End Class

    Public Class ChartDataSeriesCollection
        Private ReadOnly _items As New List(Of ChartDataSeries)

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ChartDataSeries
            Get
                Return _items(index)
            End Get
        End Property

        Public Function AddNewSeries() As ChartDataSeries
            Dim series As New ChartDataSeries
            _items.Add(series)
            Return series
        End Function

        Public Sub Clear()
            _items.Clear()
        End Sub
    End Class

    Public Class ChartData
        Public ReadOnly Property SeriesList As New ChartDataSeriesCollection
        ''' <summary>A Y value that marks a missing point: such points are not drawn.</summary>
        Public Property Hole As Double = Double.MaxValue
    End Class

    Public Class ChartBar
        ''' <summary>Width of the bars of one point, in percent of the distance between points.</summary>
        Public Property ClusterWidth As Integer = 50
    End Class

    Public Class ChartPie
        ''' <summary>Radius of the hole in the middle, in percent of the pie radius.</summary>
        Public Property InnerRadius As Integer
    End Class

    ''' <summary>A chart group: its series and how they are drawn.</summary>
    Public Class ChartGroup
        Public ReadOnly Property ChartData As New ChartData
        Public Property ChartType As Chart2DTypeEnum = Chart2DTypeEnum.Bar
        Public Property Stacked As Boolean
        Public Property ShowOutline As Boolean = True
        Public Property Use3D As Boolean = True
        Public ReadOnly Property Bar As New ChartBar
        Public ReadOnly Property Pie As New ChartPie
    End Class

    ''' <summary>The two chart groups; group 1 is drawn behind group 0.</summary>
    Public Class ChartGroupCollection
        Public ReadOnly Property Group0 As New ChartGroup
        Public ReadOnly Property Group1 As New ChartGroup

        Default Public ReadOnly Property Item(index As Integer) As ChartGroup
            Get
                Select Case index
                    Case 0
                        Return Group0
                    Case 1
                        Return Group1
                End Select
                Throw New ArgumentOutOfRangeException(NameOf(index))
            End Get
        End Property
    End Class

    ''' <summary>Where a label is attached when AttachMethod is DataIndex.</summary>
    Public Class AttachMethodData
        Public Property GroupIndex As Integer
        Public Property SeriesIndex As Integer
        Public Property PointIndex As Integer
    End Class

    ''' <summary>A text box on the chart, drawn beside the data point it is attached to, in the
    ''' chart's DefaultLabelStyle.</summary>
    Public Class Label
        Private ReadOnly _chart As C1Chart

        Friend Sub New(chart As C1Chart)
            _chart = chart
        End Sub

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Visible As Boolean = True
        Public Property Compass As LabelCompassEnum = LabelCompassEnum.North
        ''' <summary>Distance in pixels between the data point and the label.</summary>
        Public Property Offset As Integer
        ''' <summary>When set, a line joins the label to its data point.</summary>
        Public Property Connected As Boolean
        Public Property AttachMethod As AttachMethodEnum = AttachMethodEnum.DataIndex
        Public ReadOnly Property AttachMethodData As New AttachMethodData

        ''' <summary>The chart the label belongs to.</summary>
        Public ReadOnly Property Parent As C1Chart
            Get
                Return _chart
            End Get
        End Property
    End Class

    Public Class LabelsCollection
        Private ReadOnly _chart As C1Chart
        Private ReadOnly _items As New List(Of Label)

        Friend Sub New(chart As C1Chart)
            _chart = chart
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Property Capacity As Integer
            Get
                Return _items.Capacity
            End Get
            Set(value As Integer)
                _items.Capacity = Math.Max(value, _items.Count)
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Label
            Get
                Return _items(index)
            End Get
        End Property

        Public Function AddNewLabel() As Label
            Dim label As New Label(_chart)
            _items.Add(label)
            Return label
        End Function

        Public Sub Clear()
            _items.Clear()
        End Sub
    End Class

    ''' <summary>The data-point labels of a chart (C1Chart.ChartLabels).</summary>
    Public Class ChartLabels
        Friend Sub New(chart As C1Chart)
            LabelsCollection = New LabelsCollection(chart)
        End Sub

        Public ReadOnly Property LabelsCollection As LabelsCollection
        Public ReadOnly Property DefaultLabelStyle As New Style
    End Class

End Namespace
