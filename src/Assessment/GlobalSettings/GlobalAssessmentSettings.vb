Imports System.Xml.Serialization
Imports Torrelio.QuestTool.Assessment.Languages

Namespace Assessment.GlobalSettings

    ''' <summary>
    ''' Root of 00globalSettings.xmq: sliders, rating scales, languages and display switches.
    ''' </summary>
    Public Class GlobalAssessmentSettings
        Inherits AssessmentPart

        ''' <summary>
        ''' LangId of the assessment language the questionnaire opens with.
        ''' </summary>
        Public Property StartingLanguage As String

        Public Property ContainedLanguages As New ContainedLanguages

        ''' <summary>
        ''' One slider per process attribute group, in ascending capability level.
        ''' </summary>
        Public Property Sliders As New Sliders

        Public Property RatingScales As New RatingScales

        ''' <summary>
        ''' Lowest percentage that counts as reached for the attributes of a capability level.
        ''' </summary>
        Public Property ReachedCLMinimumThreshold As Double

        ''' <summary>
        ''' Lowest percentage that the attributes of the level below must have.
        ''' </summary>
        Public Property LowerCLsThreshold As Double

        Public Property DisplayAnalyzeTab As Boolean = True
        Public Property DisplayPrepareTab As Boolean = True

        ''' <summary>
        ''' Whether the fill-in view shows the "not clear", "not applicable" and "not appraisable"
        ''' check boxes.
        ''' </summary>
        Public Property NotClearField As Boolean = True
        Public Property NotApplicableField As Boolean = True
        Public Property NotAppraisableField As Boolean = True

    End Class

    ''' <summary>
    ''' The assessment languages of the questionnaire.
    ''' </summary>
    Public Class ContainedLanguages

        <XmlElement("Language", GetType(Language))> _
        Public Property Language As New ArrayList

    End Class

End Namespace
