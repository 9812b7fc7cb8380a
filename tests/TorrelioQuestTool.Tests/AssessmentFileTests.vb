Imports Torrelio.QuestTool

<Collection("Program")>
Public Class AssessmentFileTests
    <Fact>
    Public Sub NewAssessmentLoadsTheSampleQuestionnaire()
        ProgramFixture.Run(Sub() MainWindowModule.FileHandling.LoadNewAssessment())
        Dim assessment = MainWindowModule.AssessmentTool.Assessment
        Assert.NotNull(assessment)
        Assert.Equal(4, assessment.StandardTextsPD.Processes.Count)
    End Sub
End Class
