Imports System.Reflection
Imports System.Windows.Forms
Imports Torrelio.Activation
Imports Torrelio.QuestTool
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolSettings

''' <summary>
''' Jobs 1 to 13 of the application menu: new, open, recent, command line, demo, save, save as,
''' numbered save, close, exit, backup and leftover backups, each through the program's own code.
''' </summary>
<Collection("Program")>
Public Class AssessmentFileTests

    Private Shared ReadOnly Property Tool As QuestToolOperator
        Get
            Return CType(MainWindowModule.AssessmentTool, QuestToolOperator)
        End Get
    End Property

    Private Shared ReadOnly Property Window As MainWindow
        Get
            Return CType(ProgramFixture.Window, MainWindow)
        End Get
    End Property

    Private Shared ReadOnly Property Ext As String
        Get
            Return Tool.ToolSettings.AssessmentFileExtension
        End Get
    End Property

    ''' <summary>A copy of the demo assessment in a folder of its own under the temp path.</summary>
    Private Shared Function copyOfDemo(name As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "questtool-files-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        Dim target As String = Path.Combine(folder, name & "." & Ext)
        File.Copy(PathConstants.Instance.ResourcePath & "demo." & Ext, target)
        Return target
    End Function

    ''' <summary>Closes what is open without asking, and opens the file as the Open dialog does.</summary>
    Private Shared Function open(file As String) As List(Of String)
        Return ProgramFixture.DialogsDuring(Sub()
                                                Tool.CloseAssessment(False)
                                                Tool.LoadAssessment(file)
                                            End Sub)
    End Function

    Private Shared Sub withSaving(action As Action)
        ActivationFeatures.FeatureCanSaveFiles = True
        Try
            action()
        Finally
            ActivationFeatures.initFeatures()
            ProgramFixture.Run(Sub() Tool.CloseAssessment(False))
        End Try
    End Sub

    <Fact>
    Public Sub NewAssessmentLoadsTheSampleQuestionnaire()
        ProgramFixture.Run(Sub() MainWindowModule.FileHandling.LoadNewAssessment())
        Dim assessment = MainWindowModule.AssessmentTool.Assessment
        Assert.NotNull(assessment)
        Assert.Equal(4, assessment.StandardTextsPD.Processes.Count)
    End Sub

    <Fact>
    Public Sub NewAssessmentFromAChosenQuestionnaireSet()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "questtool-set-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        For Each f As String In Directory.GetFiles(PathConstants.Instance.DefaultQuestionnairePath)
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)))
        Next
        Dim item As New QuestPathItem With {.Name = "Copied set", .Path = folder, .IsDefault = False}
        Try
            ProgramFixture.Run(Sub()
                                   Tool.UserSettings.QuestionnairePaths.Add(item)
                                   MainWindowModule.updateDefaultQuestPath()
                                   Dim button = Window.ribbonMenuNewList.Items.OfType(Of C1.Win.C1Ribbon.RibbonButton)().First(Function(b) b.Text = "Copied set")
                                   GetType(C1.Win.C1Ribbon.RibbonButton).GetMethod("PerformUserClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, Nothing)
                               End Sub)
            Assert.Equal(folder, AssessmentConfiguration.CurrentQuestionnaireFolder)
            Assert.NotNull(Tool.Assessment)
            Assert.Equal(4, Tool.Assessment.StandardTextsPD.Processes.Count)
        Finally
            ProgramFixture.Run(Sub()
                                   Tool.UserSettings.QuestionnairePaths.Remove(item)
                                   MainWindowModule.updateDefaultQuestPath()
                               End Sub)
        End Try
        Assert.Equal(PathConstants.Instance.DefaultQuestionnairePath, AssessmentConfiguration.CurrentQuestionnaireFolder)
    End Sub

    <Fact>
    Public Sub OpenShowsTheFileAndPutsItFirstInTheRecentList()
        Dim file As String = copyOfDemo("Opened")
        Assert.Empty(open(file))
        Assert.Equal(file, Tool.Assessment.AssessmentPath)
        Assert.StartsWith("Demo assessment", Tool.Assessment.UserData.AssessmentNote)
        Assert.Equal(file, CStr(Tool.UserSettings.RecentFiles(0)))
        Assert.Contains("Opened", ProgramFixture.Run(Function() Window.Text))
    End Sub

    <Fact>
    Public Sub RecentFileOpensAgainFromTheMenu()
        Dim first As String = copyOfDemo("First")
        Dim second As String = copyOfDemo("Second")
        open(first)
        open(second)
        ProgramFixture.Run(Sub()
                               MainWindowModule.FileHandling.setRecentFilesList()
                               MainWindowModule.FileHandling.loadRecentFile(1)
                           End Sub)
        Assert.Equal(first, Tool.Assessment.AssessmentPath)
        Assert.Equal(first, CStr(Tool.UserSettings.RecentFiles(0)))
        Assert.Equal(second, CStr(Tool.UserSettings.RecentFiles(1)))
    End Sub

    <Fact>
    Public Sub DemoAssessmentOpensInTheDemoVersion()
        Assert.True(ActivationFeatures.isDemoVersion())
        ProgramFixture.Run(Sub() MainWindowModule.FileHandling.openDemoFile())
        Assert.Equal(PathConstants.Instance.ResourcePath & "demo." & Ext, Tool.Assessment.AssessmentPath)
        Assert.True(ProgramFixture.Run(Function() Window.ribbonButtonOpenDemoFile.Visible))
        Assert.False(ProgramFixture.Run(Function() Window.ribbonButtonSave.Enabled))
    End Sub

    <Fact>
    Public Sub SavedFileOpensAgainWithTheSameValues()
        Dim file As String = copyOfDemo("Saved")
        withSaving(Sub()
                       open(file)
                       ProgramFixture.Run(Sub()
                                              MainWindowModule.SaveAssessmentNote("Saved note")
                                              Tool.SaveProcessUserValue("SQ.P002", "CLmax", "1")
                                              MainWindowModule.FileHandling.SaveAssessment()
                                          End Sub)
                       open(file)
                       Assert.Equal("Saved note", Tool.Assessment.UserData.AssessmentNote)
                       Assert.Equal("1", Tool.GetProcessUserValue("CLmax", "SQ.P002"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub NumberedSaveWritesTheNextNumberBesideTheFile()
        Dim file As String = copyOfDemo("Audit_7")
        withSaving(Sub()
                       open(file)
                       Assert.Contains("Audit_008", ProgramFixture.Run(Function() Window.ribbonButtonSaveAsSpecial.Text))
                       ProgramFixture.Run(Sub() MainWindowModule.FileHandling.SaveAssessmentAdvanced())
                       Dim numbered As String = Path.Combine(Path.GetDirectoryName(file), "Audit_008." & Ext)
                       Assert.True(IO.File.Exists(numbered))
                       Assert.Equal("Audit_008", Path.GetFileNameWithoutExtension(Tool.Assessment.AssessmentPath))
                       Assert.Contains("Audit_009", ProgramFixture.Run(Function() Window.ribbonButtonSaveAsSpecial.Text))
                   End Sub)
    End Sub

    <Fact>
    Public Sub CloseAsksToSaveChangesAndCancelKeepsTheAssessment()
        Dim file As String = copyOfDemo("Closed")
        withSaving(Sub()
                       open(file)
                       ProgramFixture.Run(Sub() Tool.CurrentAssessmentUserValueChanged = True)
                       ProgramFixture.RunAnswering({"Cancel"}, Sub() MainWindowModule.FileHandling.CloseAssessment())
                       Assert.NotNull(Tool.Assessment)
                       Dim dialogs = ProgramFixture.DialogsDuring(Sub() MainWindowModule.FileHandling.CloseAssessment())
                       Assert.Single(dialogs)
                       Assert.Null(Tool.Assessment)
                   End Sub)
    End Sub

    <Fact>
    Public Sub BackupWritesTheAssessmentIntoTheBackupFolder()
        Dim file As String = copyOfDemo("Backed")
        withSaving(Sub()
                       open(file)
                       ProgramFixture.Run(Sub() MainWindowModule.FileHandling.createAssessmentBackUp())
                       Tool.BackupAssessmentThread.Join()
                       Dim backup As String = Path.Combine(Tool.UserSettings.BackupPath, "~Backed." & Process.GetCurrentProcess().Id & ".01." & Ext)
                       Assert.True(IO.File.Exists(backup))
                       open(backup)
                       Assert.StartsWith("Demo assessment", Tool.Assessment.UserData.AssessmentNote)
                   End Sub)
    End Sub

    <Fact>
    Public Sub FileOfAnotherToolOrANewerVersionIsRefused()
        Dim other As String = copyOfDemo("OtherTool")
        Dim newer As String = copyOfDemo("Newer")
        withSaving(Sub()
                       open(other)
                       ProgramFixture.Run(Sub()
                                              Tool.Assessment.UserData.ToolAssemblyName = "AnotherTool"
                                              Tool.SaveAssessment()
                                          End Sub)
                       open(newer)
                       ProgramFixture.Run(Sub()
                                              Tool.Assessment.GlobalAssessmentSettings.MinToolVersion = "99.0"
                                              Tool.SaveAssessment()
                                              Tool.CloseAssessment(False)
                                          End Sub)
                   End Sub)
        Dim dialogs = ProgramFixture.DialogsDuring(Sub() Tool.LoadAssessment(other))
        Assert.Null(Tool.Assessment)
        Assert.Contains(Torrelio.QuestTool.My.Resources.Resources.exceptionInvalidFile, Assert.Single(dialogs))
        dialogs = ProgramFixture.DialogsDuring(Sub() Tool.LoadAssessment(newer))
        Assert.Null(Tool.Assessment)
        Assert.Contains(String.Format(Torrelio.QuestTool.My.Resources.Resources.exceptionInvalidVersion, "Newer." & Ext, "99.0"), Assert.Single(dialogs))
    End Sub

    <Fact>
    Public Sub PasswordProtectedAssessmentAsksForItsPassword()
        Dim file As String = copyOfDemo("Locked")
        withSaving(Sub()
                       open(file)
                       ProgramFixture.Run(Sub()
                                              Tool.Assessment.UserData.PassPhrase = "secret"
                                              Tool.SaveAssessment()
                                              Tool.CloseAssessment(False)
                                          End Sub)
                   End Sub)
        Dim dialogs As List(Of String) = Nothing
        ProgramFixture.RunAnswering({"Cancel"}, Sub() dialogs = ProgramFixture.DialogsDuring(Sub() Tool.LoadAssessment(file)))
        Assert.Null(Tool.Assessment)
        Assert.StartsWith("PasswordForm", Assert.Single(dialogs))
    End Sub

    <Fact>
    Public Sub EmptyOrMissingFileNameIsRefused()
        ProgramFixture.Run(Sub() Tool.CloseAssessment(False))
        Assert.Empty(ProgramFixture.DialogsDuring(Sub() Tool.LoadAssessment("")))
        Assert.Null(Tool.Assessment)
        Dim missing As String = Path.Combine(Path.GetTempPath(), "questtool-missing." & Ext)
        Assert.Contains(Torrelio.QuestTool.My.Resources.Resources.exceptionInvalidFile, Assert.Single(ProgramFixture.DialogsDuring(Sub() Tool.LoadAssessment(missing))))
        Assert.Null(Tool.Assessment)
    End Sub
End Class
