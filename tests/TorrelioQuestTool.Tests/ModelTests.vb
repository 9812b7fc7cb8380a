Imports System.Reflection
Imports Torrelio.QuestTool
Imports Torrelio.QuestTool.Assessment

''' <summary>
''' The assessment data model's error path as the program's open and save meet it.
''' </summary>
<Collection("Program")>
Public Class ModelTests

    ''' <summary>QuestToolOperator's own Private Shared serializeObject.</summary>
    Private Shared Function operatorCall(name As String, ParamArray args As Object()) As Object
        Return GetType(QuestToolOperator).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, args)
    End Function

    Private Shared Function tempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), "unit-" & Guid.NewGuid().ToString("N") & extension)
    End Function

    <Fact>
    Public Sub WrongOrDamagedFilesRaiseAssessmentSerializationException()
        Dim damaged = tempFile(".xmq")
        Try
            IO.File.WriteAllText(damaged, IO.File.ReadAllText(AssessmentConfiguration.QuestionnaireFileGlobalSettings).Substring(0, 200))
            ' the program's callers: opening a damaged assessment is refused with a message, a failed save is shown
            Dim opened As CurrentQuestAssessment = Nothing
            Dim openDialogs = ProgramFixture.DialogsDuring(Sub() opened = MainWindowModule.AssessmentTool.getAssessmentFromPath(damaged))
            Assert.Null(opened)
            Assert.Single(openDialogs)
            Dim saveDialogs = ProgramFixture.DialogsDuring(Sub() operatorCall("serializeObject", Path.Combine(damaged & ".missing", "x.ass"), New CurrentQuestAssessment, True))
            Assert.Contains(saveDialogs, Function(d) d.Contains("x.ass"))
        Finally
            IO.File.Delete(damaged)
        End Try
    End Sub
End Class
