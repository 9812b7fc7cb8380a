' Manages the main window's lifetime, from construction and loading to resizing and closing. The
' constructor picks the UI culture from the registry, saving the application culture there when
' the key is missing. It then builds the ribbon-hosted menu contents, starts a 10-second
' screen-check timer and initializes the rule checker. Load shows a splash screen, runs the
' startup checks, shows the prepare content and then acts on /q, /n and /f command-line pairs;
' _loading stays True until Load ends. Closing asks about saving and then releases threads,
' timers, files and windows, mostly inside separate Try blocks. EnableContent and DisableContent
' set ContentShown, which decides whether the resize handlers redraw the fill-in or prepare
' previews.
Imports System.Globalization
Imports System.Threading
Imports C1.Win.C1Ribbon
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Contents
Imports Torrelio.QuestTool.Gui
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.ToolSettings
Imports Microsoft.Win32
Imports System.Collections.ObjectModel
Imports System.Collections.Generic

Partial Public Class MainWindow
    Inherits C1RibbonForm

#Region "Attributes, Properties"
    'global contents
    Private WithEvents _PrepareContent As PrepareContent
    Private WithEvents _FillinContent As FillinContent
    Private WithEvents _AnalyzeContent As AnalyzeContent
    Private WithEvents _ReportsContent As ReportsContent
    Private WithEvents _MenuInfoContent As MenuInfoContent

    Public SecondWindowClosedByMainWindow As Boolean = False
    Public SecondWindowClosedByOther As Boolean = False

    Private WithEvents _MenuOptionsContent As MenuOptionsContent

    ''' <summary>
    ''' Assigned and started in New with a 10-second interval, and stopped again in FormClosing.
    ''' </summary>
    Private WithEvents TimerCheckScreens As Windows.Forms.Timer = Nothing

    ''' <summary>
    ''' True from construction until the last step of MainWindow_Load. If an uncaught exception ends
    ''' Load earlier, it stays True.
    ''' </summary>
    Public Property _loading As Boolean = True
    ''' <summary>
    ''' Set only by EnableContent and DisableContent. While False, none of the resize handlers call
    ''' redefine.
    ''' </summary>
    Public ContentShown As Boolean = False

    Private _ribbonPanelItems As New List(Of RibbonControlHost)
    ''' <summary>
    ''' Created here but configured in initializeMenuAndContent, which hosts it in the prepare tab's
    ''' assessment notes group.
    ''' </summary>
    Friend txtAssessmentNote As New TextBox

    Dim _tmpTab As RibbonTab = ribbonTabStep1


    Public secondwindowclosedbyotherform As Boolean = False
    Public secondwindowclosedbyMAIN As Boolean = False
    Public fullscreenclose As Boolean = False
    Public _ShowSecondScreenOnceAsked As Boolean = False

    Private _CheckScreenLastCount As Integer = -1

    Private _ChartIdMouseOver As Boolean = False
#End Region

#Region "New"
    Public Sub New()
        Logger.log(Me).Debug("Entry point of MainWindow - New")
        Logger.log(Me).Info("Getting base culture from registry or use default one ...")
        Dim currentCultureInfo As String = ""
        ' If the settings key exists, the stored language is read, with "en-GB" when the value is
        ' absent. Otherwise the current application culture is used and written back, so later
        ' starts find a value.
        Dim usersettings As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryName.Path)
        If usersettings IsNot Nothing Then
            Dim value As String = CType(usersettings.GetValue(RegistryName.KeyGuiLanguage, "en-GB"), String)
            usersettings.Close()
            currentCultureInfo = value

        Else
            currentCultureInfo = My.Application.Culture.Name
            ' The key is opened again with write access; if it still does not exist, CreateSubKey
            ' makes it so SetValue has a target.
            Dim en As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryName.Path, True)
            If en Is Nothing Then
                en = Registry.CurrentUser.CreateSubKey(RegistryName.Path)
            End If
            en.SetValue(RegistryName.KeyGuiLanguage, currentCultureInfo)
            en.Close()
        End If
        Logger.log(Me).Debug("Setting culture to: " + currentCultureInfo)
        ' The CultureInfo constructor throws for a name it does not recognize, so a bad stored
        ' value stops construction here, before any control exists.
        Dim culture As New CultureInfo(currentCultureInfo)
        ' Only the two-letter language is applied: "en-GB" becomes "en", so the region part of the
        ' stored name never reaches the UI culture.
        My.Application.ChangeUICulture(culture.TwoLetterISOLanguageName)
        Logger.log(Me).Debug("Culture set.")
        Logger.log(Me).Debug("Call Initialize component ...")
        ' The UI culture is changed first so that any localized resources read while the controls
        ' are created resolve for that language.
        Me.InitializeComponent()
        ' The field initializer of _tmpTab runs before InitializeComponent, while ribbonTabStep1
        ' is still Nothing.
        _tmpTab = ribbonTabStep1
        Logger.log(Me).Debug("Initialize Component called.")
        Logger.log(Me).Info("Load the color schemes ...")
        ' Must run before initializeMenuAndContent, which binds txtAssessmentNote's font to
        ' ColorManager.Instance.FontUserText.
        ColorManager.loadAll()
        Logger.log(Me).Debug("Color schemes loaded.")

        Logger.log(Me).Info("Initialize menu and content ...")
        initializeMenuAndContent()
        Logger.log(Me).Debug("Menu and Content initialized.")

        Logger.log(Me).Debug("Starting timer for checking screens ...")
        TimerCheckScreens = New Windows.Forms.Timer
        TimerCheckScreens.Interval = 10000
        AddHandler TimerCheckScreens.Tick, AddressOf TimerCheckScreens_Tick
        TimerCheckScreens.Start()

        Logger.log(Me).Info("Initialize Rule-Checker ...")
        initializeNewRuleCheckerGui(True)
        testing(My.Application.Info.Title)
        Logger.log(Me).Debug("End of MainWindow.New() reached.")
    End Sub

    Private Sub testing(productTitle As String)

    End Sub

    ''' <summary>
    ''' Creates the four step contents and the two menu contents, which are given this window. It
    ''' then hides four ribbon items until later checks show them, and places every hosted control
    ''' into its ribbon menu or group.
    ''' </summary>
    Private Sub initializeMenuAndContent()
        _PrepareContent = New PrepareContent()
        _FillinContent = New FillinContent()
        _AnalyzeContent = New AnalyzeContent()
        _ReportsContent = New ReportsContent()

        _MenuInfoContent = New MenuInfoContent(Me)
        _MenuOptionsContent = New MenuOptionsContent(Me)

        ribbonButtonActivatePlease.Visible = False
        ribbonLabelBaseQuestionnaire.Visible = False
        ribbonGroupFillinTestOptions.Visible = False
        ribbonGroupRuleChecker.Visible = False

        ' getHeaderHost is called once for each menu, so every menu receives its own host object
        ' rather than a shared one.
        ribbonMenuNewList.Items.Add(getHeaderHost())
        ribbonMenuInfo.Items.Add(getHeaderHost())
        Dim hostMenuInfo As RibbonControlHost = New RibbonControlHost(_MenuInfoContent)
        hostMenuInfo.Name = "hostMenuInfo"
        _MenuInfoContent.Dock = DockStyle.Fill
        ribbonMenuInfo.Items.Add(hostMenuInfo)

        Dim hostMenuOptions As RibbonControlHost = New RibbonControlHost(_MenuOptionsContent)
        hostMenuOptions.Name = "hostMenuOptions"
        _MenuOptionsContent.Dock = DockStyle.Fill
        ribbonMenuOptions.Items.Add(hostMenuOptions)
        AddHandler ribbonMenuOptions.DropDown, AddressOf ribbonMenuOptions_DropDown

        ' A 30-pixel panel docked at the top is added after the options content as trailing space
        ' in the options menu.
        Dim pnl As New Panel
        pnl.Height = 30
        pnl.Dock = DockStyle.Top
        Dim host2 As RibbonControlHost = New RibbonControlHost(pnl)
        ribbonMenuOptions.Items.Add(host2)

        ' Insert at index 0 puts the header above the help menu's existing items, whereas the
        ' other menus append theirs.
        ribbonMenuInfoHelp.Items.Insert(0, getHeaderHost())

        txtAssessmentNote.Name = "txtAssessmentNote"
        ' The Binding ties the text box Font to the Font property of ColorManager's user-text
        ' object, so a font change there follows into the note box.
        txtAssessmentNote.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontUserText, "Font"))
        txtAssessmentNote.Text = ""
        txtAssessmentNote.Width = 300
        txtAssessmentNote.Height = 70
        txtAssessmentNote.Multiline = True
        AddHandler txtAssessmentNote.GotFocus, AddressOf txtAssessmentNote_GotFocus
        AddHandler txtAssessmentNote.LostFocus, AddressOf txtAssessmentNote_LostFocus
        Dim hostAssessmentNote As RibbonControlHost = New RibbonControlHost(txtAssessmentNote)
        hostAssessmentNote.Name = "hostTxtAssessmentNote"
        ribbonGroupPrepareAssessmentNotes.Items.Add(hostAssessmentNote)

        ' Sizing, background and icon are applied last, once every hosted control has been added
        ' to the menus.
        resizeAppMenu()
        setBackgroundImage()
        SetIconInRibbon()
    End Sub

#End Region

#Region "FormClosing"

    Private Sub MainWindow_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'tries to show save box
        Dim savebox As DialogResult
        Try
            ' With an assessment open, Cancel keeps the window open. No saves only the user
            ' settings. Yes saves the assessment and keeps the window open if that save returns
            ' Cancel or Abort.
            If Not IsNothing(AssessmentTool.Assessment) Then
                savebox = showSaveFileMessageBox()
                Select Case savebox
                    Case DialogResult.Cancel
                        e.Cancel = True
                        Exit Sub
                    Case DialogResult.No
                        AssessmentTool.SaveAllUserSettings()
                    Case DialogResult.Yes
                        Dim done As DialogResult = AssessmentTool.SaveAssessment()
                        Select Case done
                            Case DialogResult.Cancel, DialogResult.Abort
                                e.Cancel = True
                                Exit Sub
                            Case DialogResult.OK
                                'everything is fine
                        End Select
                End Select
            Else
                ' With no assessment, the exit question appears only when ShowExitMsgBox equals 1.
                ' If ToolSettings is not available, the NullReferenceException leaves show at 0
                ' and the window closes without asking.
                Dim show As Integer = 0

                Try
                    show = AssessmentTool.ToolSettings.ShowExitMsgBox
                Catch nulle As NullReferenceException
                    'Nothing happens
                End Try

                If show = 1 Then
                    Dim mesBefExit As DialogResult = MessageBoxes.showQuestionMessageBox(My.Resources.Resources.msgReallyQuit, My.Resources.Resources.msgCaptionExit)
                    Select Case mesBefExit
                        Case DialogResult.Cancel, DialogResult.No
                            e.Cancel = True
                            ' Leaving here, like the Exit Sub calls above, skips every release
                            ' step below, so a cancelled close leaves threads, timers and files
                            ' untouched.
                            Return 'returns
                        Case DialogResult.Yes
                            Try
                                AssessmentTool.SaveAllUserSettings()
                            Catch ex As Exception

                            End Try
                    End Select
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            ' The second window is disposed and closed here; any error from either call is
            ' swallowed.
            If Not IsNothing(SecondWindow) Then
                SecondWindow.Dispose()
                SecondWindow.Close()
            End If
        Catch ex As Exception

        End Try

        Try
            If Not IsNothing(AssessmentTool) Then
                Logger.log(Me).Debug("Try to delete backup files")
                If Not IsNothing(AssessmentTool.BackupAssessmentThread) Then
                    ' Spins on the UI thread until the backup thread has ended, so the backup
                    ' files are not still being written when the loop below deletes them.
                    Do
                        'Just waiting in loop until the backup thread is dead
                        'Should prevent a deadlock, if you change the sheet it should be really
                        'fast done
                    Loop Until Not AssessmentTool.BackupAssessmentThread.IsAlive
                End If

                Dim filter As String = ""

                ' Only top-level files with the assessment extension are checked. A file is
                ' deleted only when its name contains the current process id between dots. For
                ' example, with process id 4312, "draft.4312.<ext>" is removed and
                ' "draft.5120.<ext>" is kept.
                Dim dir2 As New System.IO.DirectoryInfo(AssessmentTool.UserSettings.BackupPath)
                Dim subdirectory As System.IO.FileInfo() = dir2.GetFiles("*." & CStr(AssessmentTool.ToolSettings.AssessmentFileExtension),
                                                                         System.IO.SearchOption.TopDirectoryOnly)

                For Each foundedSubFolder As System.IO.FileInfo In subdirectory
                    Logger.log(Me).Debug("Check for file: " & foundedSubFolder.Name)
                    If foundedSubFolder.Name.IndexOf("." & System.Diagnostics.Process.GetCurrentProcess.Id & ".") > -1 Then
                        Try
                            System.IO.File.Delete(foundedSubFolder.FullName)
                            Logger.log(Me).Debug(foundedSubFolder.Name & " was deleted")
                        Catch ex As Exception
                            ' A file that cannot be deleted is only logged, and the loop goes on
                            ' with the next file.
                            Logger.log(Me).Debug("could not delete File: " & foundedSubFolder.Name)
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        ' This step has no Try of its own, so an exception from Dispose leaves the handler and the
        ' steps below it do not run.
        If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.ReportGenerator) Then
            AssessmentTool.ReportGenerator.Dispose()
        End If

        Try
            GlobalControlsHolder.deleteRatingScalePictures()
        Catch ex As Exception

        End Try

        ' Each remaining release step has its own empty Catch, so a failure in one step still lets
        ' the following ones run.
        Try
            If IsNothing(t) = False Then
                t.hmsshutdown()
            End If
        Catch ex As Exception

        End Try


        'we try to abort the autosave thread
        Try
            If Not IsNothing(AssessmentTool.BackupAssessmentThread) Then
                AssessmentTool.BackupAssessmentThread.Abort()
            End If
        Catch ex As Exception

        End Try
        Try
            If Not IsNothing(ToolBoxDocListBoilerPlates) Then
                ToolBoxDocListBoilerPlates.checkDocLinksThread()
            End If
        Catch ex As Exception

        End Try
        Try
            If Not IsNothing(ToolBoxDocListBoilerPlatesForC1DockingTab) Then
                ToolBoxDocListBoilerPlatesForC1DockingTab.checkDocLinksThread()
            End If
        Catch ex As Exception

        End Try

        Try
            ' Stopping TimerBackUp keeps a backup tick from starting while the window shuts down.
            If TimerBackUp.Enabled Then
                TimerBackUp.Stop()
                TimerBackUp.Enabled = False
            End If

        Catch ex As Exception

        End Try
        Try
            If Not IsNothing(TimerCheckScreens) Then
                If (TimerCheckScreens.Enabled) Then
                    TimerCheckScreens.Stop()
                    TimerCheckScreens.Enabled = False
                End If
            End If

        Catch ex As Exception

        End Try
        Try
            ' Load also closes the splash once its startup checks finish. This call covers a
            ' window that closes before that point, and the Catch absorbs any error from this
            ' step.
            If Not IsNothing(splash) Then
                splash.Close()
            End If

        Catch ex As Exception

        End Try




    End Sub

    ''' <summary>
    ''' Enables every ribbon tab and hides the background picture, so the step contents become
    ''' usable. ContentShown becomes True, which lets resizes redraw the previews.
    ''' </summary>
    Public Sub EnableContent()
        For Each tabToDeactivate As RibbonTab In ribbonMain.Tabs
            tabToDeactivate.Enabled = True
        Next
        ContentShown = True

        picBoxBackground.Hide()
    End Sub

    Public Sub DisableContent()
        ' The first step's tab is selected before all tabs are disabled, so the ribbon shows the
        ' prepare tab behind the background picture.
        ribbonMain.SelectedTab = ribbonTabStep1
        picBoxBackground.Show()
        For Each tabToDeactivate As RibbonTab In ribbonMain.Tabs
            tabToDeactivate.Enabled = False
        Next
        ContentShown = False
    End Sub

#End Region

#Region "resizements, redefinements"


    Private Sub MainWindow_Load(sender As Object, e As EventArgs) Handles Me.Load
        Logger.log(Me).Debug("Entry point of MainWindow-Load ...")
        pnlMain.Visible = True
        picBoxBackground.Visible = True
        picBoxBackground.BringToFront()

        ' All tabs stay disabled until EnableContent is called.
        For Each tabToDeactivate As RibbonTab In ribbonMain.Tabs
            tabToDeactivate.Enabled = False
        Next

        'Starting up things

        Logger.log(Me).Info("Starting up splash screen ...")
        ' An existing splash instance is reused; a new one is created only when none exists.
        If IsNothing(splash) Then
            splash = New hmssplash()
        End If
        splash.Show()
        Logger.log(Me).Debug("Splash started up.")

        ' DoEvents lets the splash paint before LoadQuestToolOperator blocks the UI thread.
        Application.DoEvents()


        Logger.log(Me).Info("Loading up the quest tool operator ...")
        LoadQuestToolOperator()
        Logger.log(Me).Debug("Quest Tool Operator loaded.")


        Logger.log(Me).Debug("Setting help namespace ...")
        HlpProviderMainWindow.HelpNamespace = PathConstants.Instance().GetHelpFilePath
        HlpProviderMainWindow.SetShowHelp(Me, True)
        HlpProviderMainWindow.SetHelpNavigator(Me, Windows.Forms.HelpNavigator.TopicId)
        HlpProviderMainWindow.SetHelpKeyword(Me, "10")

        Logger.log(Me).Debug("Closing splash ...")
        splash.Close()
        Logger.log(Me).Debug("Splash closed.")
        Logger.log(Me).Info("Check the activation ...")
        ' Activation is checked before the GUI update below, which reacts to its outcome; both
        ' calls receive False.
        doTheActivation(False)
        Logger.log(Me).Debug("Activation checked.")

        Logger.log(Me).Debug("update gui after activation check ...")
        updateGuiAfterActivationCheck(False)
        Logger.log(Me).Debug("Gui updated.")
        Logger.log(Me).Info("Check for backup files ...")
        FileHandling.checkForOldBackupFiles()
        Logger.log(Me).Debug("Backup files checked.")

        Try
            'sets the first Screen Content
            Logger.log(Me).Info("Set content for startup ...")
            ' Errors while setting the prepare content are swallowed, so command-line handling
            ' below still runs.
            setContent(_PrepareContent)
            Logger.log(Me).Debug("Startup content set.")
        Catch ex As Exception
            Dim test As Boolean = False
        End Try

        'Check commandline parameters
        Dim paramList As New Dictionary(Of String, String)
        ' GetCommandLineArgs puts the executable path at index 0, so pairing starts at 1 in steps
        ' of 2. For example, "app.exe /q Base /f a.qst" gives ("/q","Base") and ("/f","a.qst"). An
        ' odd trailing argument or a repeated key throws; the Catch logs it and keeps the pairs
        ' already added.
        Dim commandArgsWithoutAppName() As String = Environment.GetCommandLineArgs
        Dim commandArgs As ReadOnlyCollection(Of String) = My.Application.CommandLineArgs
        If commandArgsWithoutAppName.Length > 1 Then
            Try
                For i As Integer = 1 To commandArgsWithoutAppName.Length - 1 Step 2
                    paramList.Add(commandArgsWithoutAppName(i), commandArgsWithoutAppName(i + 1))
                Next
            Catch ex As Exception
                Logger.log(Me).Warn("Could not parse command args", ex)
            End Try
        End If

        'Set Basequestionnaire
        If paramList.ContainsKey("/q") Then
            changeQuestListFromParam(paramList("/q"))
        End If

        'Open new Questionnaire
        If paramList.ContainsKey("/n") Then 'name
            Dim paramValue As String = paramList("/n")
            If Not String.IsNullOrEmpty(paramValue) Then
                ' A value naming an existing directory becomes the questionnaire folder directly.
                ' Otherwise it is matched against the configured questionnaire path names, and the
                ' first match is used.
                If IO.Directory.Exists(paramValue) Then
                    'path to questionnaire paramValue
                    AssessmentConfiguration.CurrentQuestionnaireFolder = paramValue
                    AssessmentTool.NewAssessment()
                Else
                    Dim questPath As Torrelio.QuestTool.ToolSettings.QuestPathItem
                    For Each questPath In AssessmentTool.UserSettings.QuestionnairePaths
                        If questPath.Name = paramList("/n") Then
                            setQuestPath(questPath.Name, questPath.Path)
                            AssessmentTool.NewAssessment()
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        'Open existing Questionnaire
        If paramList.ContainsKey("/f") Then
            ' GetFullPath resolves a relative /f value against the current directory. A missing
            ' file is ignored without a message, and with both /n and /f given, the file is loaded
            ' after the new assessment is created.
            Dim fullPath As String = IO.Path.GetFullPath(paramList("/f"))
            If IO.File.Exists(fullPath) Then
                AssessmentTool.LoadAssessment(fullPath)
            End If
        End If

        _loading = False
        Logger.log(Me).Debug("MainWindow_Load - end")

    End Sub

    Private Sub picbackground_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        ' Ctrl+Alt+Shift+B reapplies the background image and repaints the window.
        If e.Alt And e.Control And e.Shift Then
            If e.KeyCode = Keys.B Then
                MainWindowGui.setBackgroundImage()
                Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws only for the fill-in and prepare tabs. It skips the redraw while the target picture
    ''' box has zero width or height, or when MainWindowModule.SizeChanged reports no change for
    ''' that key.
    ''' </summary>
    Private Sub redefine()
        If Not IsNothing(ribbonMain.SelectedTab) Then
            Dim pickedTab As String = ribbonMain.SelectedTab.Name

            Select Case pickedTab
                Case ribbonTabStep2.Name
                    If FillinContent.PicFillIn.Width > 0 And FillinContent.PicFillIn.Height > 0 Then
                        If MainWindowModule.SizeChanged("fillin") Then
                            FillInGui.redefineFillIn()
                        End If
                    End If

                Case ribbonTabStep1.Name
                    If PrepareContent.PicDescriptionPane.Width > 0 And PrepareContent.PicDescriptionPane.Height > 0 Then
                        If MainWindowModule.SizeChanged("prepare") Then
                            PrepareGui.redefinePreview()
                        End If
                    End If

            End Select
        End If
    End Sub

    Private Sub MainWindow_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' On the fill-in tab, every resize that is not a minimize clears the search lists.
        If Not Me.WindowState = FormWindowState.Minimized Then
            If ribbonTabStep2.Selected Then
                SearchGui.clearAllLists()
            End If
        End If

        ' Maximizing and restoring do not raise ResizeEnd, so those two changes call redefine
        ' here. The maximized flag ensures a Normal state redraws only when it comes back from
        ' Maximized.
        If Me.WindowState = FormWindowState.Maximized Then
            maximized = True
            If ContentShown Then redefine()

        ElseIf Me.WindowState = FormWindowState.Normal Then
            If maximized Then
                maximized = False
                If ContentShown Then redefine()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fires once after the user finishes dragging the border, so ordinary resizes redraw once, not
    ''' on every step.
    ''' </summary>
    Private Sub MainWindow_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If ContentShown Then redefine()
    End Sub

    Private Sub MainWindow_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        Try
            If Not IsNothing(AssessmentTool) Then
                If Not IsNothing(AssessmentTool.UserSettings) Then
                    ' The minimized state is never stored, so the saved value is only the text of
                    ' Normal or Maximized.
                    If Me.WindowState = FormWindowState.Minimized Then
                        Exit Sub
                    End If

                    AssessmentTool.UserSettings.WindowState = Me.WindowState.ToString
                    ' The state is kept both in the in-memory user settings and through
                    ' ChangedUserSetting under the window-state registry name.
                    ChangedUserSetting(RegistryName.KeyWindowState, Me.WindowState.ToString)
                Else
                    Logger.log(Me).Debug("User Settings not initialized at event MainWindow_SizeChanged.")
                End If
            Else
                Logger.log(Me).Debug("Assessment tool not initialized at event MainWindow_SizeChanged.")
            End If
        Catch ex As Exception
            Logger.log(Me).Debug("Error at setting window state by MainWindow_SizeChanged event: " + ex.Message)
        End Try
    End Sub

#End Region
End Class
