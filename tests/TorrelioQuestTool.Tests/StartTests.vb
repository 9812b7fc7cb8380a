Imports System.Reflection
Imports System.Windows.Forms
Imports Torrelio.Activation
Imports Torrelio.QuestTool

''' <summary>
''' Tests in the "Program" collection share one fixture and xUnit never runs them in parallel with
''' each other, so they act on the same started program and window.
''' </summary>
<Collection("Program")>
Public Class StartTests
    <Fact>
    Public Sub StartShowsTheMainWindowInDemoModeAfterTheLicenceCheck()
        Assert.NotNull(ProgramFixture.Window)
        Assert.True(ProgramFixture.Run(Function() ProgramFixture.Window.Visible))
        Assert.NotNull(MainWindowModule.AssessmentTool)
        Assert.NotNull(MainWindowModule.AssessmentTool.ToolSettings)
        ' Passes if any recorded dialog entry begins with "ActivationForm", whatever follows in
        ' the entry.
        Assert.Contains(ProgramFixture.Dialogs, Function(d) d.StartsWith("ActivationForm"))
        Assert.True(ActivationFeatures.isDemoVersion())
    End Sub

    ''' <summary>A stored window position that is not two integers centres the window instead of ending the start.</summary>
    <Fact>
    Public Sub AStoredWindowPositionThatIsNotTwoIntegersCentresTheWindow()
        Dim settings = MainWindowModule.AssessmentTool.UserSettings
        ' Kept so the Finally block can put the setting back for later tests in the collection.
        Dim stored As String = settings.WindowPosition
        ' The start's own step; the rest of the start's set-up is not run again.
        Dim setWindowPosition As MethodInfo = GetType(MainWindowDependent.MainWindowGui).GetMethod("setWindowPosition", BindingFlags.NonPublic Or BindingFlags.Instance)
        Try
            ' "100" has only one part, and the first part of "99999999999;0" is too large for an
            ' Integer, so neither is two integers.
            For Each position As String In {"100", "99999999999;0"}
                Dim left As Integer = ProgramFixture.Run(Function()
                                                             settings.WindowPosition = position
                                                             setWindowPosition.Invoke(MainWindowModule.MainWindowGui, Nothing)
                                                             Return ProgramFixture.Window.DesktopLocation.X
                                                         End Function)
                ' The expected left edge centres the window horizontally: with a working width of
                ' 1920 and a window width of 801, (1920 - 801) / 2 = 559.5, which CInt rounds to
                ' 560.
                Assert.Equal(CInt((Screen.PrimaryScreen.WorkingArea.Width - ProgramFixture.Window.Width) / 2), left)
            Next
        Finally
            ' Re-running the step with the saved value returns the window to where it was before
            ' the test.
            ProgramFixture.Run(Sub()
                                   settings.WindowPosition = stored
                                   setWindowPosition.Invoke(MainWindowModule.MainWindowGui, Nothing)
                               End Sub)
        End Try
    End Sub
End Class
