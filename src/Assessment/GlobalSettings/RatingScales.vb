Imports System.Xml.Serialization
Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.Assessment.Languages

Namespace Assessment.GlobalSettings

    ''' <summary>
    ''' The rating scales of the questionnaire.
    ''' </summary>
    Public Class RatingScales

        ''' <summary>
        ''' Scale of the process attributes (slider percentages).
        ''' </summary>
        Public Property RatingScaleAttribute As ProcessAttributeRatingScale

        ''' <summary>
        ''' Scale of the practice rating fields.
        ''' </summary>
        Public Property RatingScalePractice As RatingScalePractice

        ''' <summary>
        ''' Scale of the process control check boxes.
        ''' </summary>
        Public Property RatingScaleProcessControl As RatingScaleProcessControl

    End Class

    ''' <summary>
    ''' A rating scale seen as its steps.
    ''' </summary>
    Public Interface IRatingScale
        ReadOnly Property StepAmount As Integer
        ReadOnly Property RatingScaleSteps As RatingScaleSteps
    End Interface

    ''' <summary>
    ''' A rating scale: its steps, the index of a step being the rating value.
    ''' </summary>
    Public MustInherit Class RatingScale
        Implements IRatingScale

        Public Property RatingScaleSteps As New RatingScaleSteps Implements IRatingScale.RatingScaleSteps

        ''' <summary>
        ''' Number of steps.
        ''' </summary>
        Public ReadOnly Property StepAmount As Integer Implements IRatingScale.StepAmount
            Get
                Return RatingScaleSteps.RatingStep.Count
            End Get
        End Property

        ''' <summary>
        ''' True if other is configured like this scale (same steps, texts and colors).
        ''' </summary>
        Public Function compareTo(ByVal other As RatingScale) As Boolean
            Return other IsNot Nothing AndAlso XMLFileHandling.toXml(RatingScaleSteps).Equals(XMLFileHandling.toXml(other.RatingScaleSteps))
        End Function

    End Class

    Public Class ProcessAttributeRatingScale
        Inherits RatingScale
    End Class

    Public Class RatingScalePractice
        Inherits RatingScale
    End Class

    Public Class RatingScaleProcessControl
        Inherits RatingScale
    End Class

    Public Class RatingScaleSteps

        <XmlElement("RatingStep")> _
        Public Property RatingStep As New List(Of RatingStep)

    End Class

    ''' <summary>
    ''' A step of a practice or process control scale.
    ''' </summary>
    Public Class RatingScaleStep

        Public Property Name As LanguageDependentTextsDictionary
        Public Property StepColors As StepColors

        ''' <summary>
        ''' Rating value of the step (e.g. 0.5).
        ''' </summary>
        Public Property Value As Double

    End Class

    ''' <summary>
    ''' A step of the process attribute scale: the range of slider percentages it covers.
    ''' </summary>
    Public Class RatingScaleStepAtt
        Inherits RatingScaleStep

        Public Property Acronym As LanguageDependentTextsDictionary

        Public Property LowerThreshold As Double
        Public Property UpperThreshold As Double

    End Class

    ''' <summary>
    ''' A step of any rating scale.
    ''' </summary>
    Public Class RatingStep
        Inherits RatingScaleStepAtt
    End Class

    ''' <summary>
    ''' Colors of a rating step.
    ''' </summary>
    Public Class StepColors

        Public Property StepBackColor As ChartColor
        Public Property StepForeColor As ChartColor

    End Class

    ''' <summary>
    ''' Sorts rating steps.
    ''' </summary>
    Public Class RatingStepComparer
        Implements IComparer(Of RatingStep)

        Public Enum PropToSort
            ''' <summary>
            ''' By the lowest value a step covers: LowerThreshold, then Value.
            ''' </summary>
            MinValue
        End Enum

        Public Sub New(ByVal propertyToSort As PropToSort)
        End Sub

        Public Function Compare(ByVal x As RatingStep, ByVal y As RatingStep) As Integer Implements IComparer(Of RatingStep).Compare
            Dim result As Integer = x.LowerThreshold.CompareTo(y.LowerThreshold)
            If result = 0 Then result = x.Value.CompareTo(y.Value)
            Return result
        End Function
    End Class

End Namespace
