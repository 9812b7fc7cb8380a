Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.Assessment.FixTexts02
Imports Torrelio.QuestTool.Assessment.GlobalSettings
Imports Torrelio.QuestTool.Assessment.Layout
Imports Torrelio.QuestTool.Assessment.LayoutAreaDefinitions
Imports Torrelio.QuestTool.Assessment.SpecificTextFieldDefinitions
Imports Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.UserFieldDefinitions
Imports Torrelio.QuestTool.Assessment.UserInput

Namespace Assessment.AssessmentFilesInfo

    ''' <summary>
    ''' An assessment file: every questionnaire part and the user data in one file.
    ''' </summary>
    Public Class QuestAssessment

        ''' <summary>
        ''' Unlike the parts' own lists, no property here is created with New, so a fresh
        ''' QuestAssessment holds Nothing in every part until each is set. Its Sliders are the ones
        ''' that Belongs2slider of the StandardTextsCD attributes names.
        ''' </summary>
        Public Property GlobalAssessmentSettings As GlobalAssessmentSettings
        ''' <summary>
        ''' PD, CD and GQ each get their own LayoutAreas and their own LayoutDefinition, never
        ''' shared.
        ''' </summary>
        Public Property LayoutAreasPD As LayoutAreas
        Public Property LayoutAreasCD As LayoutAreas
        Public Property LayoutAreasGQ As LayoutAreas
        Public Property FixTexts As FixTexts
        Public Property SpecificTextFieldsPD As SpecificTextFields
        Public Property SpecificTextFieldsCD As SpecificTextFields
        Public Property UserFields As UserFields
        ''' <summary>
        ''' ProcessAttribObject.AreaLayoutId is a key into these AreaLayoutList dictionaries.
        ''' </summary>
        Public Property LayoutDefinitionPD As LayoutDefinition
        Public Property LayoutDefinitionCD As LayoutDefinition
        Public Property LayoutDefinitionGQ As LayoutDefinition
        Public Property StandardTextsPD As StandardTextsPD
        Public Property StandardTextsCD As StandardTextsCD
        Public Property UserData As UserData
        ''' <summary>
        ''' Each chart finds its legend through ChartLegendId in this part's LegendDefinitions.
        ''' </summary>
        Public Property AssessmentCharts As AssessmentCharts

    End Class

End Namespace
