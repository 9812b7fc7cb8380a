Imports Torrelio.Activation
Imports Torrelio.QuestTool

<Collection("Program")>
Public Class StartTests
    <Fact>
    Public Sub StartShowsTheMainWindowInDemoModeAfterTheLicenceCheck()
        Assert.NotNull(ProgramFixture.Window)
        Assert.True(ProgramFixture.Run(Function() ProgramFixture.Window.Visible))
        Assert.NotNull(MainWindowModule.AssessmentTool)
        Assert.NotNull(MainWindowModule.AssessmentTool.ToolSettings)
        Assert.Contains(ProgramFixture.Dialogs, Function(d) d.StartsWith("ActivationForm"))
        Assert.True(ActivationFeatures.isDemoVersion())
    End Sub
End Class
