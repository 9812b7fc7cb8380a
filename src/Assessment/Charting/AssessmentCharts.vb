Imports System.Xml.Serialization
Imports Torrelio.QuestTool.Assessment.Languages

Namespace Assessment.Charting

    ''' <summary>
    ''' Root of 08Charts.xmq: the chart definitions and their legends.
    ''' </summary>
    Public Class AssessmentCharts
        Inherits AssessmentPart

        ''' <summary>
        ''' Charts by their upper-case id.
        ''' </summary>
        Public Property AssessmentChartsList As New AssessmentChartsDictionary

        ''' <summary>
        ''' Legends by ChartLegendId.
        ''' </summary>
        Public Property LegendDefinitions As New ChartLegendsDictionary

    End Class

    ''' <summary>
    ''' Settings of one chart: what its axes show, which values and how it is drawn.
    ''' </summary>
    Public Class AssessmentChart

        ''' <summary>
        ''' What the x axis lists.
        ''' </summary>
        Public Enum DataXBasis
            Tenant = 0
            Hierarch
            MaturityLevel
        End Enum

        ''' <summary>
        ''' What the series of one x value stand for.
        ''' </summary>
        Public Enum DataYBasis
            ProcessAttribute = 0
            MaturityLevel
        End Enum

        ''' <summary>
        ''' Which values are charted.
        ''' </summary>
        Public Enum DataValue
            Stepscale = 0
            Reached
            Percent
            EquivalentStagingDefinition
        End Enum

        Public Enum ChartTypeBasis
            Bar = 0
            Pie
        End Enum

        Public Property ChartName As LanguageDependentTextsDictionary
        Public Property ChartType As ChartTypeBasis
        Public Property Stacked As Boolean
        Public Property AxisXDataBasis As DataXBasis
        Public Property AxisYDataBasis As DataYBasis
        Public Property DataValueBasis As DataValue
        Public Property AxisXText As LanguageDependentTextsDictionary
        Public Property AxisYText As LanguageDependentTextsDictionary
        Public Property AxisXVisible As Boolean = True
        Public Property AxisYVisible As Boolean = True

        ''' <summary>
        ''' Key of the legend in AssessmentCharts.LegendDefinitions.
        ''' </summary>
        Public Property ChartLegendId As String

        ''' <summary>
        ''' Color of the series of DataValue.Reached.
        ''' </summary>
        Public Property ReachedColor As ChartColor

        ''' <summary>
        ''' Color of the series of DataValue.Percent.
        ''' </summary>
        Public Property PercentColor As ChartColor

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A chart with the settings of assChart.
        ''' </summary>
        Public Sub New(ByVal assChart As AssessmentChart)
            ChartName = assChart.ChartName
            ChartType = assChart.ChartType
            Stacked = assChart.Stacked
            AxisXDataBasis = assChart.AxisXDataBasis
            AxisYDataBasis = assChart.AxisYDataBasis
            DataValueBasis = assChart.DataValueBasis
            AxisXText = assChart.AxisXText
            AxisYText = assChart.AxisYText
            AxisXVisible = assChart.AxisXVisible
            AxisYVisible = assChart.AxisYVisible
            ChartLegendId = assChart.ChartLegendId
            ReachedColor = assChart.ReachedColor
            PercentColor = assChart.PercentColor
        End Sub

    End Class

    ''' <summary>
    ''' A legend: the items shown beside a chart.
    ''' </summary>
    Public Class ChartLegend

        Public Property ChartLegendId As String

        <XmlElement("ChartLegendItem")> _
        Public Property ChartLegendItems As New List(Of ChartLegendItem)

    End Class

    Public Class ChartLegendItem

        ''' <summary>
        ''' Position of the item in its legend, starting at 1.
        ''' </summary>
        Public Property Id As Integer

        Public Property Acronym As LanguageDependentTextsDictionary
        Public Property Explanation As LanguageDependentTextsDictionary
        Public Property BackgroundColor As ChartColor

    End Class

    ''' <summary>
    ''' Sorts legend items.
    ''' </summary>
    Public Class ChartLegendItemComparer
        Implements IComparer(Of ChartLegendItem)

        Public Enum PropToSort
            ''' <summary>
            ''' In the order the legend defines (by Id).
            ''' </summary>
            Behavior
        End Enum

        ''' <param name="languageId">Language of compared texts; Behavior compares none.</param>
        Public Sub New(ByVal propertyToSort As PropToSort, ByVal languageId As String)
        End Sub

        Public Function Compare(ByVal x As ChartLegendItem, ByVal y As ChartLegendItem) As Integer Implements IComparer(Of ChartLegendItem).Compare
            Return x.Id.CompareTo(y.Id)
        End Function
    End Class

    <Serializable()> _
    Public Class AssessmentChartsDictionary
        Inherits SerializableHashtableDictionary(Of AssessmentChart, AssessmentChartListEntry)
    End Class

    Public Class AssessmentChartListEntry
        Inherits DictionaryListEntry(Of AssessmentChart)
    End Class

    <Serializable()> _
    Public Class ChartLegendsDictionary
        Inherits SerializableHashtableDictionary(Of ChartLegend, ChartLegendListEntry)
    End Class

    Public Class ChartLegendListEntry
        Inherits DictionaryListEntry(Of ChartLegend)
    End Class

End Namespace
