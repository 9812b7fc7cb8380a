Imports System.Xml.Serialization
Imports Torrelio.QuestTool.Assessment.Languages

Namespace Assessment.GlobalSettings

    ''' <summary>
    ''' Read-only view of a slider.
    ''' </summary>
    Public Interface ISlider
        ReadOnly Property SliderId As String
        ReadOnly Property CapLevel As String
    End Interface

    ''' <summary>
    ''' The slider of one process attribute group.
    ''' </summary>
    Public Class Slider
        Implements ISlider

        ''' <summary>
        ''' Id of the slider; process attributes name it in Belongs2slider.
        ''' </summary>
        Public Property SliderId As String Implements ISlider.SliderId

        ''' <summary>
        ''' Capability level of the attributes on this slider (e.g. "1").
        ''' </summary>
        Public Property CapLevel As String Implements ISlider.CapLevel

        ''' <summary>
        ''' Column of the slider in the fill-in view, starting at 1.
        ''' </summary>
        Public Property PositionFromLeft As Integer

        Public Property Name As LanguageDependentTextsDictionary
        Public Property Acronym As LanguageDependentTextsDictionary

    End Class

    Public Class Sliders

        <XmlElement("Slider")> _
        Public Property Slider As New List(Of Slider)

    End Class

    ''' <summary>
    ''' Sorts sliders by their id.
    ''' </summary>
    Public Class SliderComparer
        Implements IComparer(Of Slider)

        Public Enum PropToSort
            Name
        End Enum

        Public Sub New(ByVal propertyToSort As PropToSort)
        End Sub

        Public Function Compare(ByVal x As Slider, ByVal y As Slider) As Integer Implements IComparer(Of Slider).Compare
            Return String.CompareOrdinal(x.SliderId, y.SliderId)
        End Function
    End Class

End Namespace
