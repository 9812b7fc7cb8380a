Imports System.Reflection
Imports System.Windows.Forms
Imports Torrelio.Activation
Imports Torrelio.QuestTool
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolSettings

''' <summary>
''' The application menu: new, open, recent, command line, demo, save, save as,
''' numbered save, close, exit, backup and leftover backups, each through the program's own code.
''' </summary>
<Collection("Program")>
Public Class AssessmentFileTests

    ''' <summary>
    ''' Read anew on every use rather than kept in a field, so each test sees whatever tool
    ''' MainWindowModule holds at that moment, cast to the concrete type whose members the tests
    ''' call.
    ''' </summary>
    Private Shared ReadOnly Property Tool As QuestToolOperator
        Get
            Return CType(MainWindowModule.AssessmentTool, QuestToolOperator)
        End Get
    End Property

    ''' <summary>
    ''' The fixture's window cast to MainWindow, so the tests can reach its ribbon buttons, timers,
    ''' panels and non-public handlers.
    ''' </summary>
    Private Shared ReadOnly Property Window As MainWindow
        Get
            Return CType(ProgramFixture.Window, MainWindow)
        End Get
    End Property

    ''' <summary>
    ''' The extension comes from the tool's own settings and carries no dot; every caller adds the
    ''' dot itself, as in name &amp; "." &amp; Ext.
    ''' </summary>
    Private Shared ReadOnly Property Ext As String
        Get
            Return Tool.ToolSettings.AssessmentFileExtension
        End Get
    End Property

    ''' <summary>A copy of the demo assessment in a folder of its own under the temp path.</summary>
    Private Shared Function copyOfDemo(name As String) As String
        ' The first eight hex digits of a fresh GUID give each copy a folder of its own. Tests can
        ' then reuse plain names such as "Opened" and assert them in window titles or recent
        ' lists, and a Save As sibling beside the copy can't meet another test's file.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "questtool-files-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        Dim target As String = Path.Combine(folder, name & "." & Ext)
        ' Only the copy is ever opened for saving, so the demo in the resource folder stays as
        ' shipped for the demo-version test and for later copies.
        File.Copy(PathConstants.Instance.ResourcePath & "demo." & Ext, target)
        Return target
    End Function

    ''' <summary>Closes what is open without asking, and opens the file as the Open dialog does.</summary>
    Private Shared Function open(file As String) As List(Of String)
        ' The returned list names the dialogs shown while the action ran; an empty list means the
        ' file opened without any message. Closing with False first keeps a changed assessment
        ' from raising a save question that would land in that list.
        Return ProgramFixture.DialogsDuring(Sub()
                                                Tool.CloseAssessment(False)
                                                Tool.LoadAssessment(file)
                                            End Sub)
    End Function

    Private Shared Sub withSaving(action As Action)
        ' Saving is an activation feature, so it is switched on for the action alone. The Finally
        ' puts the activation state back through initFeatures and closes whatever the action left
        ' open, so the next test inherits neither the right to save nor an open file.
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
        ' The sample questionnaire has four processes in the process dimension and three
        ' capability-dimension attributes.
        ProgramFixture.Run(Sub() MainWindowModule.FileHandling.LoadNewAssessment())
        Dim assessment = MainWindowModule.AssessmentTool.Assessment
        Assert.NotNull(assessment)
        Assert.Equal(4, assessment.StandardTextsPD.Processes.Count)
        ' The attribute values are cast to their type before sorting; ordering by id makes the
        ' comparison independent of the dictionary's order, so PA01 pairs with SL01, PA02 with
        ' SL02 and PA03 with SL03.
        Dim attributes = assessment.StandardTextsCD.ProcessAttributes.Values.Cast(Of Assessment.StandardTextsCapabilityDimension.ProcessAttrib)().OrderBy(Function(a) a.ProcessAttribId)
        Assert.Equal({"CD.PA01 SL01", "CD.PA02 SL02", "CD.PA03 SL03"}, attributes.Select(Function(a) a.ProcessAttribId & " " & a.Belongs2slider))
        ' The language list is asked for with en-GB; its keys must be exactly de-DE and en-GB, in
        ' that order.
        Dim languages = ProgramFixture.Run(Function() MainWindowModule.AssessmentTool.getAssessmentLanguageList("en-GB"))
        Assert.Equal({"de-DE", "en-GB"}, languages.Keys)
    End Sub

    ''' <summary>Registers a copy of the sample questionnaire as a set of that name, as the options do.</summary>
    Private Shared Function registerCopyOfTheSampleSet(name As String) As QuestPathItem
        ' Every file of the default questionnaire folder, but no subfolder, is copied to a fresh
        ' folder. The set then loads the same questionnaire from a different path, so
        ' CurrentQuestionnaireFolder tells which set a new assessment came from.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "questtool-set-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        For Each f As String In Directory.GetFiles(PathConstants.Instance.DefaultQuestionnairePath)
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)))
        Next
        Dim item As New QuestPathItem With {.Name = name, .Path = folder, .IsDefault = False}
        ' The item is added to the user's list and updateDefaultQuestPath is called after it, the
        ' same two steps the options take.
        ProgramFixture.Run(Sub()
                               Tool.UserSettings.QuestionnairePaths.Add(item)
                               MainWindowModule.updateDefaultQuestPath()
                           End Sub)
        Return item
    End Function

    ''' <summary>
    ''' Removing the item is followed by saving the list and recomputing the default, so a later
    ''' test finds the default folder again, as checked after the Finally below.
    ''' </summary>
    Private Shared Sub unregister(item As QuestPathItem)
        ProgramFixture.Run(Sub()
                               Tool.UserSettings.QuestionnairePaths.Remove(item)
                               MainWindowModule.saveQuestionnairePathList()
                               MainWindowModule.updateDefaultQuestPath()
                           End Sub)
    End Sub

    <Fact>
    Public Sub NewAssessmentFromAChosenQuestionnaireSet()
        Dim item As QuestPathItem = registerCopyOfTheSampleSet("Copied set")
        Try
            ProgramFixture.Run(Sub()
                                   ' First throws when no button of that text is in the New menu,
                                   ' so the registration must have reached the ribbon.
                                   ' PerformUserClick is not public; invoking it through
                                   ' reflection clicks the button as a user does, through its own
                                   ' click handling.
                                   Dim button = Window.ribbonMenuNewList.Items.OfType(Of C1.Win.C1Ribbon.RibbonButton)().First(Function(b) b.Text = "Copied set")
                                   GetType(C1.Win.C1Ribbon.RibbonButton).GetMethod("PerformUserClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, Nothing)
                               End Sub)
            ' The current folder is the copy's, not the default's, which shows the new assessment
            ' was built from the chosen set.
            Assert.Equal(item.Path, AssessmentConfiguration.CurrentQuestionnaireFolder)
            Assert.NotNull(Tool.Assessment)
            Assert.Equal(4, Tool.Assessment.StandardTextsPD.Processes.Count)
        Finally
            unregister(item)
        End Try
        ' Once the set is unregistered, new assessments come from the default folder again.
        Assert.Equal(PathConstants.Instance.DefaultQuestionnairePath, AssessmentConfiguration.CurrentQuestionnaireFolder)
    End Sub

    <Fact>
    Public Sub NewWithTheSelectionFromAFileSelectsTheProcessesItNames()
        ' the number after the first dot is the process's: practices of SQ.X.P002 and, twice, SQ.X.P004
        Dim csv As String = Path.Combine(Path.GetTempPath(), "questtool-selection-" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".csv")
        ' Three lines name processes 2, 4 and 4; the repeated 4 still selects that process only
        ' once, which is why the count shown is 2.
        IO.File.WriteAllLines(csv, {"1#X.2.BP1;Plan", "2#X.4.BP1;Track", "3#X.4.BP2;Report"})
        Dim dialogs As List(Of String) = Nothing
        Try
            ' The program's file dialog is answered with Open, and the csv path is passed along as
            ' the file chosen.
            ProgramFixture.RunAnswering({"Open"}, Sub()
                                                     Window.LoadSelectedProcessesFromFile = True
                                                     dialogs = ProgramFixture.DialogsDuring(Sub() MainWindowModule.FileHandling.LoadNewAssessment())
                                                 End Sub, csv)
        Finally
            ' Reset even on failure, so later new assessments don't ask for a selection file.
            ProgramFixture.Run(Sub() Window.LoadSelectedProcessesFromFile = False)
            IO.File.Delete(csv)
        End Try
        ' Exactly one dialog appears, and it is a DialogForm.
        Assert.StartsWith("DialogForm", Assert.Single(dialogs))
        ' GetProcessUserValue takes the value name first and the process second, the reverse of
        ' SaveProcessUserValue. An assessed value of "1" marks a selected process, so only P002
        ' and P004 read "1".
        Assert.Equal({"0", "1", "0", "1"}, {"SQ.X.P001", "SQ.X.P002", "SQ.X.P003", "SQ.X.P004"}.Select(Function(p) Tool.GetProcessUserValue("assessed", p)))
        Assert.Equal("2", ProgramFixture.Run(Function() Window.PrepareContent.LblAmountSelected.Text))
        ' The two selected processes come first, followed by the two general-question entries.
        Assert.Equal({"SQ.X.P002", "SQ.X.P004", "GQAboutassessment.GQ", "GQOrganisation.GQ"}, Tool.AllProcessesToAssess.Values)
    End Sub

    <Fact>
    Public Sub CommandLineSetBecomesTheDefaultForNewAssessments()
        Dim item As QuestPathItem = registerCopyOfTheSampleSet("Command line set")
        Try
            ' A name that matches no registered set changes nothing: the copied set stays
            ' non-default.
            ProgramFixture.Run(Sub() MainWindowModule.changeQuestListFromParam("No such set"))
            Assert.False(item.IsDefault)
            ProgramFixture.Run(Sub()
                                   ' A matching name makes that set the default, so the following
                                   ' NewAssessment reads its folder.
                                   MainWindowModule.changeQuestListFromParam("Command line set")
                                   Tool.NewAssessment()
                               End Sub)
            Assert.True(item.IsDefault)
            Assert.Equal(item.Path, AssessmentConfiguration.CurrentQuestionnaireFolder)
            Assert.NotNull(Tool.Assessment)
        Finally
            unregister(item)
        End Try
    End Sub

    <Fact>
    Public Sub OpenShowsTheFileAndPutsItFirstInTheRecentList()
        Dim file As String = copyOfDemo("Opened")
        ' An empty dialog list means the file opened with no message at all.
        Assert.Empty(open(file))
        Assert.Equal(file, Tool.Assessment.AssessmentPath)
        Assert.StartsWith("Demo assessment", Tool.Assessment.UserData.AssessmentNote)
        ' The opened file moves to the front of the recent files.
        Assert.Equal(file, CStr(Tool.UserSettings.RecentFiles(0)))
        ' The window title carries the file's name, here "Opened".
        Assert.Contains("Opened", ProgramFixture.Run(Function() Window.Text))
    End Sub

    <Fact>
    Public Sub RecentFileOpensAgainFromTheMenu()
        Dim first As String = copyOfDemo("First")
        Dim second As String = copyOfDemo("Second")
        ' After both opens the recent list holds second at index 0 and first at index 1.
        open(first)
        open(second)
        ProgramFixture.Run(Sub()
                               ' The menu is rebuilt from the settings before entry 1, the first
                               ' file, is loaded. Reopening it moves it back to the front, so the
                               ' two files swap places.
                               MainWindowModule.FileHandling.setRecentFilesList()
                               MainWindowModule.FileHandling.loadRecentFile(1)
                           End Sub)
        Assert.Equal(first, Tool.Assessment.AssessmentPath)
        Assert.Equal(first, CStr(Tool.UserSettings.RecentFiles(0)))
        Assert.Equal(second, CStr(Tool.UserSettings.RecentFiles(1)))
    End Sub

    ' Xlib, to close another program's window as the close box of its title bar does.
    Private Declare Ansi Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
    ''' <summary>
    ''' Each declaration binds straight to an Xlib function by name, using IntPtr for display and
    ''' window handles.
    ''' </summary>
    Private Declare Ansi Function XDefaultRootWindow Lib "libX11.so.6" (display As IntPtr) As IntPtr
    Private Declare Ansi Function XQueryTree Lib "libX11.so.6" (display As IntPtr, w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    ''' <summary>
    ''' The attributes are read into a raw buffer instead of a declared structure; only the
    ''' map_state field is taken from it, at the byte offset used below.
    ''' </summary>
    Private Declare Ansi Function XGetWindowAttributes Lib "libX11.so.6" (display As IntPtr, w As IntPtr, attributes As Byte()) As Integer
    Private Declare Ansi Function XFetchName Lib "libX11.so.6" (display As IntPtr, w As IntPtr, ByRef name As IntPtr) As Integer
    Private Declare Ansi Function XInternAtom Lib "libX11.so.6" (display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    ''' <summary>
    ''' The event is passed as 24 Longs, which on a 64-bit machine is the size of Xlib's XEvent
    ''' union.
    ''' </summary>
    Private Declare Ansi Function XSendEvent Lib "libX11.so.6" (display As IntPtr, w As IntPtr, propagate As Boolean, mask As IntPtr, ev As Long()) As Integer
    Private Declare Ansi Function XCloseDisplay Lib "libX11.so.6" (display As IntPtr) As Integer

    ''' <summary>Asks every shown, titled top-level window of another program to close; returns how many.</summary>
    Private Shared Function closeTitledWindowsOfOthers() As Integer
        ' Window IDs that agree above their low 21 bits are counted as one client's, and this
        ' program's bits are taken from its own window handle.
        Dim own As Long = ProgramFixture.Run(Function() Window.Handle.ToInt64()) >> 21
        ' A zero name makes XOpenDisplay use the display named by the DISPLAY environment
        ' variable.
        Dim display = XOpenDisplay(IntPtr.Zero), root, parent, children As IntPtr, count, closed As Integer
        ' XQueryTree lists the root window's children, which are the top-level windows, as an
        ' array of count window IDs at children.
        XQueryTree(display, XDefaultRootWindow(display), root, parent, children, count)
        For i As Integer = 0 To count - 1
            ' Each child ID is one pointer-sized entry of that array; 136 bytes receive its
            ' attributes.
            Dim w = Runtime.InteropServices.Marshal.ReadIntPtr(children, i * IntPtr.Size), name As IntPtr, attributes(135) As Byte
            XGetWindowAttributes(display, w, attributes)
            XFetchName(display, w, name)
            ' map_state IsViewable, a title (the splash's is empty), a client other than this program
            If BitConverter.ToInt32(attributes, 92) = 2 AndAlso name <> IntPtr.Zero AndAlso Runtime.InteropServices.Marshal.PtrToStringAnsi(name) <> "" AndAlso w.ToInt64() >> 21 <> own Then
                Dim ev(23) As Long ' ClientMessage WM_PROTOCOLS / WM_DELETE_WINDOW
                ' On a 64-bit machine each Long is one 8-byte slot of the event: slot 0 holds the
                ' type, slot 2 marks it as sent, slots 3 and 4 the display and window, slot 5 the
                ' message type, slot 6 a format of 32, and slot 7 the first data word.
                ev(0) = 33 : ev(2) = 1 : ev(3) = display.ToInt64() : ev(4) = w.ToInt64() : ev(6) = 32
                ev(5) = XInternAtom(display, "WM_PROTOCOLS", False).ToInt64()
                ev(7) = XInternAtom(display, "WM_DELETE_WINDOW", False).ToInt64()
                ' With propagate False and an empty event mask, the server delivers the event to
                ' the client that created the window, which then closes it as its close box would.
                XSendEvent(display, w, False, IntPtr.Zero, ev)
                closed += 1
            End If
        Next
        ' The connection is closed once every top-level window has been looked at.
        XCloseDisplay(display)
        Return closed
    End Function

    ''' <summary>The program started with /f and a file opens it, and records it first among its recent files.</summary>
    <Fact>
    Public Sub FileGivenOnTheCommandLineOpensAtStart()
        Dim file As String = copyOfDemo("Command line")
        ' A HOME of its own makes the started program write its settings under a fresh folder,
        ' which is then searched for the recorded file.
        Dim home As String = Path.Combine(Path.GetTempPath(), "questtool-cmd-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        ' The program is run with mono from its startup folder, with /f followed by the quoted
        ' path of the copy.
        Dim start As New ProcessStartInfo("mono", "TorrelioQuestTool.exe /f """ & file & """") With {.UseShellExecute = False, .WorkingDirectory = PathConstants.Instance.StartupPath}
        start.EnvironmentVariables("HOME") = home
        Dim started As Process = Process.Start(start)
        Try
            ' its licence dialog is closed by its close box, as a user does
            Dim until As Date = Date.Now.AddMinutes(2)
            ' Polls every half second until at least one window was asked to close, or two minutes
            ' pass.
            While closeTitledWindowsOfOthers() = 0 AndAlso Date.Now < until
                Threading.Thread.Sleep(500)
            End While
            ' The file counts as recorded once a values.xml anywhere under the new HOME holds its
            ' path as the text of an element, between ">" and "<". The same deadline bounds this
            ' wait too.
            Dim recent As Func(Of Boolean) = Function() Directory.Exists(home) AndAlso Directory.GetFiles(home, "values.xml", SearchOption.AllDirectories).Any(Function(f) IO.File.ReadAllText(f).Contains(">" & file & "<"))
            While Not recent() AndAlso Date.Now < until
                Threading.Thread.Sleep(500)
            End While
            Assert.True(recent())
        Finally
            ' The started program is killed whether or not the file showed up, and its HOME is
            ' removed with all of its files.
            started.Kill()
            Directory.Delete(home, True)
        End Try
    End Sub

    <Fact>
    Public Sub DemoAssessmentOpensInTheDemoVersion()
        ' The tests run as the demo version, and only there does openDemoFile apply.
        Assert.True(ActivationFeatures.isDemoVersion())
        ' The demo file is opened from the resource folder itself, not from a copy.
        ProgramFixture.Run(Sub() MainWindowModule.FileHandling.openDemoFile())
        Assert.Equal(PathConstants.Instance.ResourcePath & "demo." & Ext, Tool.Assessment.AssessmentPath)
        ' The demo version shows the Open demo button and keeps Save disabled.
        Assert.True(ProgramFixture.Run(Function() Window.ribbonButtonOpenDemoFile.Visible))
        Assert.False(ProgramFixture.Run(Function() Window.ribbonButtonSave.Enabled))
    End Sub

    <Fact>
    Public Sub SavedFileOpensAgainWithTheSameValues()
        Dim file As String = copyOfDemo("Saved")
        ' Longer than the six lines the notes box shows, so it gets its "..." mark.
        Dim longNote As String = "{\rtf1\ansi " & String.Join("\par ", Enumerable.Range(1, 10).Select(Function(i) "Line " & i)) & "}"
        withSaving(Sub()
                       open(file)
                       ProgramFixture.Run(Sub()
                                              ' Three values of different kinds change before
                                              ' saving: the assessment note, a process value and a
                                              ' process note.
                                              MainWindowModule.SaveAssessmentNote("Saved note")
                                              Tool.SaveProcessUserValue("SQ.X.P002", "CLmax", "1")
                                              Tool.SaveProcessUserValue("SQ.X.P001", "NoteStrengths", longNote)
                                              MainWindowModule.FileHandling.SaveAssessment()
                                          End Sub)
                       Assert.Empty(open(file))
                       Assert.Equal("Saved note", Tool.Assessment.UserData.AssessmentNote)
                       Assert.Equal("1", Tool.GetProcessUserValue("CLmax", "SQ.X.P002"))
                       Assert.Equal(longNote, Tool.GetProcessUserValue("NoteStrengths", "SQ.X.P001"))
                       ' The demo's document list, plan2 then spec1, must survive the save
                       ' unchanged.
                       Assert.Equal({"plan2", "spec1"}, Tool.Assessment.UserData.DocumentList.DocumentListEntries.Select(Function(d) d.DocId))
                   End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheChosenFileAndWorksOnIt()
        Dim file As String = copyOfDemo("Original")
        Dim chosen As String = Path.Combine(Path.GetDirectoryName(file), "Chosen." & Ext)
        withSaving(Sub()
                       open(file)
                       Dim dialogs As List(Of String) = Nothing
                       ' Even with the path given, Save As shows one dialog, answered with Save.
                       ProgramFixture.RunAnswering({"Save"}, Sub() dialogs = ProgramFixture.DialogsDuring(Sub() Tool.SaveAssessmentAs(chosen)))
                       Assert.StartsWith("DialogForm", Assert.Single(dialogs))
                       Assert.True(IO.File.Exists(chosen))
                       ' After Save As the program works on the chosen file and records it first
                       ' among the recent files.
                       Assert.Equal(chosen, Tool.Assessment.AssessmentPath)
                       Assert.Equal(chosen, CStr(Tool.UserSettings.RecentFiles(0)))
                   End Sub)
    End Sub

    <Fact>
    Public Sub NumberedSaveWritesTheNextNumberBesideTheFile()
        ' From "Audit_7" the next number is 8, written with three digits as Audit_008.
        Dim file As String = copyOfDemo("Audit_7")
        withSaving(Sub()
                       open(file)
                       Assert.Contains("Audit_008", ProgramFixture.Run(Function() Window.ribbonButtonSaveAsSpecial.Text))
                       ' The numbered save writes Audit_008 beside the original and works on it,
                       ' so the button then offers Audit_009.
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
                       ' Marking a value as changed makes closing ask whether to save.
                       ProgramFixture.Run(Sub() Tool.CurrentAssessmentUserValueChanged = True)
                       ' Cancel keeps the assessment open.
                       ProgramFixture.RunAnswering({"Cancel"}, Sub() MainWindowModule.FileHandling.CloseAssessment())
                       Assert.NotNull(Tool.Assessment)
                       ' Without a prepared answer the question still appears once, and the
                       ' assessment ends up closed.
                       Dim dialogs = ProgramFixture.DialogsDuring(Sub() MainWindowModule.FileHandling.CloseAssessment())
                       Assert.Single(dialogs)
                       Assert.Null(Tool.Assessment)
                   End Sub)
    End Sub

    <Fact>
    Public Sub BackupTimerWritesTheAssessmentIntoTheBackupFolderEveryFiveMinutes()
        Dim file As String = copyOfDemo("Backed")
        ' The backup timer is off until the activation check has run.
        Assert.False(ProgramFixture.Run(Function() Window.TimerBackUp.Enabled))
        Try
            withSaving(Sub()
                           ' With saving enabled, the check starts the timer with an interval of
                           ' 300000 ms, which is five minutes.
                           ProgramFixture.Run(Sub() MainWindowModule.updateGuiAfterActivationCheck(False))
                           Assert.True(ProgramFixture.Run(Function() Window.TimerBackUp.Enabled))
                           Assert.Equal(300000, ProgramFixture.Run(Function() Window.TimerBackUp.Interval))
                           open(file)
                           ' OnTick is protected; invoking it through reflection raises Tick at
                           ' once instead of waiting five minutes. The backup is written on
                           ' BackupAssessmentThread, so it is joined before the file is looked
                           ' for.
                           ProgramFixture.Run(Sub() GetType(Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window.TimerBackUp, {EventArgs.Empty}))
                           Tool.BackupAssessmentThread.Join()
                           ' A backup name is "~", the file's name, the process id, the slot and
                           ' the extension, for example ~Backed.1234.01 followed by the extension.
                           Dim backup As String = Path.Combine(Tool.UserSettings.BackupPath, "~Backed." & Process.GetCurrentProcess().Id & ".01." & Ext)
                           Assert.True(IO.File.Exists(backup))
                           open(backup)
                           Assert.StartsWith("Demo assessment", Tool.Assessment.UserData.AssessmentNote)
                       End Sub)
        Finally
            ' This runs after withSaving's own Finally has restored the activation features, so
            ' the timer is stopped and the GUI matches the restored state again.
            ProgramFixture.Run(Sub()
                                   Window.TimerBackUp.Stop()
                                   MainWindowModule.updateGuiAfterActivationCheck(False)
                               End Sub)
        End Try
    End Sub

    ''' <summary>With ten backups kept, slot 10 ("010") is a slot of its own: each backup moves one slot down and the new one takes slot 10.</summary>
    <Fact>
    Public Sub TenBackupSlotsRotateInTheirOrder()
        Dim file As String = copyOfDemo("Rotated")
        ' The slot is ".0" followed by the number, so 1 to 9 give .01 to .09 and 10 gives .010.
        Dim slot = Function(n As Integer) Path.Combine(Tool.UserSettings.BackupPath, "~Rotated." & Process.GetCurrentProcess().Id & ".0" & n & "." & Ext)
        ' The user's backup amount is kept and put back afterwards.
        Dim amount As Integer = Tool.UserSettings.BackupFileAmount
        Try
            withSaving(Sub()
                           open(file)
                           Tool.UserSettings.BackupFileAmount = 10
                           For n As Integer = 1 To 10
                               IO.File.WriteAllText(slot(n), "backup " & n)
                           Next
                           ' With all ten slots full, each backup moves one slot down: slot 1 then
                           ' holds what slot 2 held, slot 9 what slot 10 held, and slot 10 the new
                           ' backup; "backup 1" is gone.
                           Tool.createThreadedAssessmentBackupFile()
                           Tool.BackupAssessmentThread.Join()
                           Assert.Equal("backup 2", IO.File.ReadAllText(slot(1)))
                           Assert.Equal("backup 10", IO.File.ReadAllText(slot(9)))
                           Assert.NotEqual("backup 10", IO.File.ReadAllText(slot(10)))
                       End Sub)
        Finally
            ' All ten slots are removed, whichever of them the rotation left.
            Tool.UserSettings.BackupFileAmount = amount
            For n As Integer = 1 To 10
                IO.File.Delete(slot(n))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveThenStoresTheSettingsAndRemovesOnlyItsOwnBackups()
        Dim file As String = copyOfDemo("Exiting")
        ' This program's own backup carries its process id, while the foreign one carries id 1,
        ' which is not an instance of the program.
        Dim own As String = Path.Combine(Tool.UserSettings.BackupPath, "~Exiting." & Process.GetCurrentProcess().Id & ".01." & Ext)
        Dim foreign As String = Path.Combine(Tool.UserSettings.BackupPath, "~Exiting.1.01." & Ext)
        Try
            withSaving(Sub()
                           open(file)
                           IO.File.WriteAllText(own, "")
                           IO.File.WriteAllText(foreign, "")
                           ProgramFixture.Run(Sub() Tool.CurrentAssessmentUserValueChanged = True)
                           Dim dialogs As List(Of String) = Nothing
                           ' With a change pending, closing the window asks once; Cancel keeps the
                           ' window visible, the assessment open and its backup in place.
                           ProgramFixture.RunAnswering({"Cancel"}, Sub() dialogs = ProgramFixture.DialogsDuring(Sub() Window.Close()))
                           Assert.Single(dialogs)
                           Assert.True(ProgramFixture.Run(Function() Window.Visible))
                           Assert.NotNull(Tool.Assessment)
                           Assert.True(IO.File.Exists(own))

                           ' The rating type is removed first, so finding it again afterwards
                           ' proves the handler stored the settings. False makes a missing value
                           ' no error.
                           Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegistryName.Path, True)
                               key.DeleteValue(RegistryName.KeyRatingType, False)
                           End Using
                           ' The closing handler is called directly with UserClosing instead of
                           ' closing the window, so the window stays for later tests. Answering No
                           ' saves nothing, and Cancel stays False.
                           Dim closing As New FormClosingEventArgs(CloseReason.UserClosing, False)
                           Dim handler As MethodInfo = GetType(MainWindow).GetMethod("MainWindow_FormClosing", BindingFlags.NonPublic Or BindingFlags.Instance)
                           ProgramFixture.RunAnswering({"No"}, Sub() dialogs = ProgramFixture.DialogsDuring(Sub() handler.Invoke(Window, {Window, closing})))
                           Assert.Single(dialogs)
                           Assert.False(closing.Cancel)
                           ' Only the backup named with this process's id is removed; the foreign
                           ' one stays.
                           Assert.False(IO.File.Exists(own))
                           Assert.True(IO.File.Exists(foreign))
                           Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegistryName.Path)
                               Assert.Equal(Tool.UserSettings.RatingType, CStr(key.GetValue(RegistryName.KeyRatingType)))
                           End Using
                       End Sub)
        Finally
            IO.File.Delete(foreign)
            ' The handler stopped the screen check as the window would close; the window stays.
            ProgramFixture.Run(Sub() CType(GetType(MainWindow).GetField("_TimerCheckScreens", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Window), Timer).Start())
        End Try
    End Sub

    <Fact>
    Public Sub LeftoverBackupsOfEndedInstancesAreOfferedForDeletion()
        ' The tests' program runs inside the test runner, so a second instance, started as a user
        ' does, is the running one whose backup must stay.
        Dim start As New ProcessStartInfo("mono", "TorrelioQuestTool.exe") With {.UseShellExecute = False, .WorkingDirectory = PathConstants.Instance.StartupPath}
        ' A HOME of its own keeps the second instance's settings apart from the user's.
        start.EnvironmentVariables("HOME") = Path.Combine(Path.GetTempPath(), "questtool-second-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim running As Process = Process.Start(start)
        ' The leftover backup carries id 1, which is not an instance of the program, while the
        ' kept one carries the running instance's id.
        Dim leftover As String = Path.Combine(Tool.UserSettings.BackupPath, "~Old.1.01." & Ext)
        Dim kept As String = Path.Combine(Tool.UserSettings.BackupPath, "~Running." & running.Id & ".01." & Ext)
        IO.File.WriteAllText(leftover, "")
        IO.File.WriteAllText(kept, "")
        Try
            ' Before saving is enabled, the check shows no dialog at all.
            Assert.Empty(ProgramFixture.DialogsDuring(Sub() MainWindowModule.FileHandling.checkForOldBackupFiles()))
            ActivationFeatures.FeatureCanSaveFiles = True
            Dim dialogs As List(Of String) = Nothing
            ' With saving enabled, the check offers a BackupFilesDialog; Delete removes only the
            ' leftover.
            ProgramFixture.RunAnswering({"Delete"}, Sub() dialogs = ProgramFixture.DialogsDuring(Sub() MainWindowModule.FileHandling.checkForOldBackupFiles()))
            Assert.StartsWith("BackupFilesDialog", Assert.Single(dialogs))
            Assert.False(IO.File.Exists(leftover))
            Assert.True(IO.File.Exists(kept))
        Finally
            ' The activation state is restored, the second instance killed and both files removed,
            ' whatever happened.
            ActivationFeatures.initFeatures()
            running.Kill()
            IO.File.Delete(leftover)
            IO.File.Delete(kept)
        End Try
    End Sub

    <Fact>
    Public Sub FileOfAnotherToolOrANewerVersionIsRefused()
        Dim other As String = copyOfDemo("OtherTool")
        Dim newer As String = copyOfDemo("Newer")
        withSaving(Sub()
                       open(other)
                       ProgramFixture.Run(Sub()
                                              ' The file is saved as if written by another tool.
                                              Tool.Assessment.UserData.ToolAssemblyName = "AnotherTool"
                                              Tool.SaveAssessment()
                                          End Sub)
                       open(newer)
                       ProgramFixture.Run(Sub()
                                              ' Raising the minimum tool version to 99.0 makes the
                                              ' file ask for a newer program; closing after the
                                              ' save means the loads below start with nothing
                                              ' open.
                                              Tool.Assessment.GlobalAssessmentSettings.MinToolVersion = "99.0"
                                              Tool.SaveAssessment()
                                              Tool.CloseAssessment(False)
                                          End Sub)
                   End Sub)
        ' Loading the file of another tool shows one invalid-file message and leaves no assessment
        ' open.
        Dim dialogs = ProgramFixture.DialogsDuring(Sub() Tool.LoadAssessment(other))
        Assert.Null(Tool.Assessment)
        Assert.Contains(Torrelio.QuestTool.My.Resources.Resources.exceptionInvalidFile, Assert.Single(dialogs))
        dialogs = ProgramFixture.DialogsDuring(Sub() Tool.LoadAssessment(newer))
        Assert.Null(Tool.Assessment)
        ' The version message names the file with its extension and the version it asks for.
        Assert.Contains(String.Format(Torrelio.QuestTool.My.Resources.Resources.exceptionInvalidVersion, "Newer." & Ext, "99.0"), Assert.Single(dialogs))
    End Sub

    <Fact>
    Public Sub EmptyOrMissingFileNameIsRefused()
        ProgramFixture.Run(Sub() Tool.CloseAssessment(False))
        ' An empty name shows no dialog and loads nothing.
        Assert.Empty(ProgramFixture.DialogsDuring(Sub() Tool.LoadAssessment("")))
        Assert.Null(Tool.Assessment)
        Dim missing As String = Path.Combine(Path.GetTempPath(), "questtool-missing." & Ext)
        ' A missing file shows one invalid-file message.
        Assert.Contains(Torrelio.QuestTool.My.Resources.Resources.exceptionInvalidFile, Assert.Single(ProgramFixture.DialogsDuring(Sub() Tool.LoadAssessment(missing))))
        Assert.Null(Tool.Assessment)
        ' A new assessment has no file name yet: saving asks for one, and cancelling writes nothing.
        withSaving(Sub()
                       ProgramFixture.Run(Sub() MainWindowModule.FileHandling.LoadNewAssessment())
                       Dim result As DialogResult
                       Dim dialogs As List(Of String) = Nothing
                       ' A new assessment has an empty path, so saving asks for a file; Cancel
                       ' returns DialogResult.Cancel and the path stays empty.
                       ProgramFixture.RunAnswering({"Cancel"}, Sub() dialogs = ProgramFixture.DialogsDuring(Sub() result = Tool.SaveAssessment()))
                       Assert.Equal(DialogResult.Cancel, result)
                       Assert.StartsWith("DialogForm", Assert.Single(dialogs))
                       Assert.Equal("", Tool.Assessment.AssessmentPath)
                   End Sub)
    End Sub
End Class
