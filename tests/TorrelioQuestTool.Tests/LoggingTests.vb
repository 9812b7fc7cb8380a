Imports Torrelio.QuestTool.Logging

Public Class LoggingTests
    <Fact>
    Public Sub LoggerIsNamedByAssemblyAndType()
        Assert.Equal("TorrelioQuestTool:LoggingTests", Logger.log(GetType(LoggingTests)).Logger.Name)
        Assert.Equal("TorrelioQuestTool:", Logger.log(CType(Nothing, Type)).Logger.Name)
    End Sub
End Class
