Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Torrelio.Activation
Imports Torrelio.QuestTool
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Contents.MenuParts
Imports Torrelio.QuestTool.ToolSettings
Imports LookPart = Torrelio.QuestTool.Contents.MenuParts.Appearance

''' <summary>
''' The options (language, spelling, fonts, layout, colours, password, questionnaire
''' sets), the licence dialog, the hidden unlock, the proxy settings, help, the info page and the
''' hidden test tools of step 2, each through the program's own code.
''' </summary>
<Collection("Program")>
Public Class OptionsAndLicenceTests

#Region "Helpers"
    ''' <summary>
    ''' CType throws if the module's AssessmentTool is not a QuestToolOperator, so every test that
    ''' goes through Tool stops at once instead of failing later on a missing member.
    ''' </summary>
    Private Shared ReadOnly Property Tool As QuestToolOperator
        Get
            Return CType(MainWindowModule.AssessmentTool, QuestToolOperator)
        End Get
    End Property

    ''' <summary>
    ''' The fixture's window is cast to MainWindow so the tests can reach its ribbon items and
    ''' content parts directly.
    ''' </summary>
    Private Shared ReadOnly Property W As MainWindow
        Get
            Return CType(ProgramFixture.Window, MainWindow)
        End Get
    End Property

    ''' <summary>What a user's click on a ribbon or menu item does.</summary>
    Private Shared Sub click(item As C1.Win.C1Ribbon.RibbonItem)
        ' The non-public PerformUserClick is looked up on the item's runtime type, so ribbon
        ' subclasses are covered too; any exception the click raises comes back wrapped in a
        ' TargetInvocationException.
        item.GetType().GetMethod("PerformUserClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, Nothing)
    End Sub

    ''' <summary>What a user's click on a button does, also where its menu is closed.</summary>
    Private Shared Sub click(button As Button)
        ' OnClick is invoked instead of PerformClick because PerformClick does nothing when the
        ' button can't be selected, for example while the dropdown that holds it is closed;
        ' OnClick raises Click regardless.
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    ''' <summary>What a user's click on a link label does.</summary>
    Private Shared Sub click(link As LinkLabel)
        ' The LinkClicked event is raised for the label's first link, the one a plain link label
        ' has over its whole text.
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    ''' <summary>Opens the options menu as the application menu does and shows one of its parts.</summary>
    Private Shared Function optionsPart(Of T As Control)(radio As Func(Of Contents.MenuOptionsContent, RadioButton)) As T
        ' Invoking OnDropDown opens the options menu as the application menu would, before any
        ' part is chosen.
        W.ribbonMenuOptions.GetType().GetMethod("OnDropDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(W.ribbonMenuOptions, Nothing)
        ' Checking the radio button makes the menu show that part in pnlOptionsContainer, which
        ' the next line reads back.
        radio(W.MenuOptionsContent).Checked = True
        ' The shown part must be the container's first control; CType throws if the radio button
        ' shows a part of a different type than T.
        Return CType(W.MenuOptionsContent.pnlOptionsContainer.Controls(0), T)
    End Function

    Private Shared Sub applyOptions()
        ' Applying goes through the Apply link, so the settings are written by the same code a
        ' user's click runs.
        click(W.MenuOptionsContent.linkLabelApplyChanges)
    End Sub

    ''' <summary>
    ''' OpenForms lists forms in the order they were opened, so the last visible modal form is the
    ''' one on top; Nothing means no dialog is waiting.
    ''' </summary>
    Private Shared Function topDialog() As Form
        Dim top As Form = Nothing
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso f.Visible Then top = f
        Next
        Return top
    End Function

    ''' <summary>
    ''' Runs a step whose dialogs are worked by act as a user does (act leaves alone what it does
    ''' not know, the fixture answers that). The fixture may answer a dialog before act gets to it,
    ''' so the step is repeated until done says the user's part happened. Returns the dialogs the
    ''' fixture answered.
    ''' </summary>
    Private Shared Function withDialogs(answers As String(), act As Action(Of Form), stepAction As Action, done As Func(Of Boolean)) As List(Of String)
        ' This list is kept across attempts, so both the returned list and the timeout message
        ' include dialogs answered in attempts that were later repeated.
        Dim answered As New List(Of String)
        ' A step is tried at most five times before giving up.
        For attempt As Integer = 1 To 5
            Dim failure As Exception = Nothing
            ' Guards against re-entry: act may click a button that opens another modal dialog, and
            ' that dialog's loop raises Idle again while act is still running for the first form.
            Dim working As New HashSet(Of Form)
            ' Application.Idle also fires inside a modal dialog's message loop, so this handler
            ' runs while a dialog is waiting for input.
            Dim onIdle As EventHandler = Sub(s, e)
                                             Dim f As Form = topDialog()
                                             ' Once act has thrown, no further dialogs are worked;
                                             ' the fixture answers them instead, so the step can
                                             ' still finish and the failure be reported.
                                             If f Is Nothing OrElse working.Contains(f) OrElse failure IsNot Nothing Then Return
                                             working.Add(f)
                                             Try
                                                 ' Control returns here only when act returns, which
                                                 ' for a click that opens a nested modal is after
                                                 ' that modal has closed.
                                                 act(f)
                                             Catch ex As Exception
                                                 ' The exception is stored instead of thrown, so it
                                                 ' does not escape through the dialog's message loop
                                                 ' and is raised after the step.
                                                 failure = ex
                                             Finally
                                                 working.Remove(f)
                                             End Try
                                         End Sub
            ' The fixture's answers are replaced only for this step and restored in Finally, even
            ' when the step throws.
            Dim before As String() = ProgramFixture.Answers
            ProgramFixture.Answers = answers
            Try
                answered.AddRange(ProgramFixture.DialogsDuring(Sub()
                                                                   ' The handler is attached only while the step runs
                                                                   ' and is always removed, so it never works dialogs
                                                                   ' shown by other tests.
                                                                   AddHandler Application.Idle, onIdle
                                                                   Try
                                                                       stepAction()
                                                                   Finally
                                                                       RemoveHandler Application.Idle, onIdle
                                                                   End Try
                                                               End Sub))
            Finally
                ProgramFixture.Answers = before
            End Try
            ' Wrapping keeps act's original exception and stack as the InnerException.
            If failure IsNot Nothing Then Throw New TargetInvocationException(failure)
            ' If the fixture answered the dialog before act saw it, done stays false and the whole
            ' step is run again.
            If done() Then Return answered
        Next
        Throw New TimeoutException("The dialog was always answered before the user's part: " & String.Join(" | ", answered))
    End Function

    Private Shared Function tempFolder(prefix As String) As String
        ' Eight hex digits of a new GUID make the folder name unique.
        Dim folder As String = Path.Combine(Path.GetTempPath(), prefix & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>A copy of the installed questionnaire set in a folder of its own.</summary>
    Private Shared Function copyOfQuestionnaire() As String
        ' Only the top-level files of the default questionnaire folder are copied; subfolders are
        ' not.
        Dim folder As String = tempFolder("questtool-set-")
        For Each f As String In Directory.GetFiles(PathConstants.Instance.DefaultQuestionnairePath)
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)))
        Next
        Return folder
    End Function

    Private Shared Sub newAssessmentInStep2()
        ' The new assessment is loaded and the step 2 tab is selected through ProgramFixture.Run,
        ' in that order, after any open assessment is closed.
        ProgramFixture.Run(Sub()
                               Tool.CloseAssessment(False)
                               MainWindowModule.FileHandling.LoadNewAssessment()
                               W.ribbonMain.SelectedTab = W.ribbonTabStep2
                           End Sub)
    End Sub

    Private Shared Sub restoreQuestionnaireSets()
        ProgramFixture.Run(Sub()
                               ' Clearing the list, saving the empty list and then refreshing the
                               ' default path undoes every questionnaire set a test added, both in
                               ' the registry and in the program.
                               Tool.UserSettings.QuestionnairePaths.Clear()
                               MainWindowModule.saveQuestionnairePathList()
                               MainWindowModule.updateDefaultQuestPath()
                           End Sub)
    End Sub

    Private Shared Function refusals(dialogs As List(Of String)) As Integer
        ' A refusal is counted for each answered dialog whose text contains the program's message
        ' for a password that is not valid.
        Return dialogs.Where(Function(d) d.Contains(Torrelio.QuestTool.My.Resources.Resources.passwdFormOldPwdNotValid)).Count()
    End Function
#End Region

#Region "57 options, 58 colours"
    <Fact>
    Public Sub OptionsAreStoredOnApplyAndResetDropsUnappliedEdits()
        newAssessmentInStep2()
        Dim lang As LanguageSettings = Nothing, look As LookPart = Nothing, notes As NoteDescSettings = Nothing
        ' The starting values are read from storage, not from memory, so every later comparison is
        ' against what was actually persisted.
        Dim before As UserSettings = ProgramFixture.Run(Function() Tool.LoadUserSettings())
        Dim notesRadio As RadioButton = Nothing
        ' Each optionsPart call shows another part, but the test keeps using all three part
        ' objects afterwards, so their controls are set even while they are not displayed.
        Dim openOptions = Sub()
                              lang = optionsPart(Of LanguageSettings)(Function(o) o.radioButtonLanguage)
                              look = optionsPart(Of LookPart)(Function(o) o.radioButtonAppearance)
                              notes = optionsPart(Of NoteDescSettings)(Function(o) o.radioButtonNoteDesc)
                          End Sub
        Dim selectId = Sub(box As ComboBox, test As Func(Of String, Boolean))
                           ' First throws when no item passes the test, for example when only one
                           ' spelling language is offered.
                           box.SelectedItem = box.Items.Cast(Of SupportingControls.ComboBoxItem)().First(Function(i) test(i.Id))
                       End Sub
        ProgramFixture.Run(Sub()
                               openOptions()
                               ' The font size radio button checked now is remembered so Finally
                               ' can check it again.
                               notesRadio = notes.pnlNotesFonts.Controls.OfType(Of RadioButton)().First(Function(r) r.Checked)
                               ' An edit that is not applied is dropped by Reset.
                               look.chkBoxUseSplitScreen.Checked = Not CBool(before.ShowSplitScreen)
                               ' Resetting must bring the unapplied split-screen edit back to the
                               ' stored value, which the next assertion checks.
                               click(W.MenuOptionsContent.linkLabelReset)
                           End Sub)
        ' The control is read after Reset, so this proves the display was refilled from the
        ' settings.
        Assert.Equal(CBool(before.ShowSplitScreen), look.chkBoxUseSplitScreen.Checked)
        Try
            ProgramFixture.Run(Sub()
                                   ' Each edit moves a setting away from its starting value, so
                                   ' the assertions after Apply can tell stored from unchanged
                                   ' values.
                                   look.chkBoxUseSplitScreen.Checked = Not CBool(before.ShowSplitScreen)
                                   look.chkBoxToolBarRightAligned.Checked = Not CBool(before.NotesToolBarMenuAlignment)
                                   notes.optNotesExtraLarge.Checked = True
                                   selectId(lang.cmbSpellCheckerLanguage, Function(id) id <> before.SpellingLanguage)
                                   ' The program language is set to one other than the running
                                   ' language, which also raises the restart notice checked below.
                                   selectId(lang.cmbToolLanguage, Function(id) id <> ToolConfiguration.CurrentToolLanguage.GuiLanguageId)
                                   applyOptions()
                               End Sub)
            ' Reloading from storage proves Apply wrote the values, not only changed them in
            ' memory.
            Dim stored As UserSettings = ProgramFixture.Run(Function() Tool.LoadUserSettings())
            Assert.Equal((Not CBool(before.ShowSplitScreen)).ToString(), stored.ShowSplitScreen)
            Assert.Equal((Not CBool(before.NotesToolBarMenuAlignment)).ToString(), stored.NotesToolBarMenuAlignment)
            ' The extra-large notes font is stored as the string "+3".
            Assert.Equal("+3", stored.NotesFontSize)
            Assert.NotEqual(before.SpellingLanguage, stored.SpellingLanguage)
            ' The stored program language no longer starts with the short id of the language
            ' running now.
            Assert.False(stored.GuiLanguage.StartsWith(ToolConfiguration.CurrentToolLanguage.GuiLanguageShortId))
            ' The new program language waits for a restart; the menu says so when it closes.
            Assert.True(W.MenuOptionsContent.ShowToolLanguagesMsgBox)
        Finally
            ProgramFixture.Run(Sub()
                                   ' The options are opened again before restoring, so the part
                                   ' controls belong to a freshly shown menu.
                                   openOptions()
                                   look.chkBoxUseSplitScreen.Checked = CBool(before.ShowSplitScreen)
                                   look.chkBoxToolBarRightAligned.Checked = CBool(before.NotesToolBarMenuAlignment)
                                   notesRadio.Checked = True
                                   selectId(lang.cmbSpellCheckerLanguage, Function(id) id = before.SpellingLanguage)
                                   applyOptions()
                                   ' The running language is still the old one, so only the stored value goes back.
                                   Tool.UserSettings.GuiLanguage = before.GuiLanguage
                                   Tool.SaveUserSetting(RegistryName.KeyGuiLanguage, before.GuiLanguage)
                                   ' Clearing the flag stops the menu from announcing a language
                                   ' change that has just been undone.
                                   W.MenuOptionsContent.ShowToolLanguagesMsgBox = False
                                   Tool.CloseAssessment(False)
                               End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the colour scheme folder exist, as an installation does, and returns the step that puts it
    ''' back as it was, with the program's schemes loaded again and the given style applied.
    ''' </summary>
    Private Shared Function schemeFolder(look As LookPart, style As String) As Action
        ' Backslashes are turned into the running platform's separator and the trailing separator
        ' is cut, so GetDirectoryName walks the folder's parents correctly.
        Dim folder As String = PathConstants.Instance.ColorSettingsFolder.Replace("\"c, Path.DirectorySeparatorChar).TrimEnd(Path.DirectorySeparatorChar)
        Dim missing As String = Nothing
        Dim probe As String = folder
        ' Walks up to the nearest existing ancestor; missing ends as the top-most absent folder.
        ' With only A existing and the scheme folder A/B/C, missing becomes A/B/C, then A/B, and A
        ' stops the loop.
        While Not Directory.Exists(probe)
            missing = probe
            probe = Path.GetDirectoryName(probe)
        End While
        Dim saved As New Dictionary(Of String, String)
        ' When the folder already existed, its scheme files are read now so the restore step can
        ' write them back.
        If missing Is Nothing Then
            For Each f As String In Directory.GetFiles(folder, "color_*.xml")
                saved(f) = File.ReadAllText(f)
            Next
        End If
        ' CreateDirectory creates every absent level at once, from missing down to the scheme
        ' folder.
        Directory.CreateDirectory(folder)
        Return Sub()
                   ' If the folders were created here, deleting the top-most one removes all of
                   ' them together with any scheme files written into them.
                   If missing IsNot Nothing Then
                       Directory.Delete(missing, True)
                   Else
                       For Each f As String In Directory.GetFiles(folder, "color_*.xml")
                           ' Files that existed before get their old text back; files written
                           ' during the test are deleted.
                           If saved.ContainsKey(f) Then File.WriteAllText(f, saved(f)) Else File.Delete(f)
                       Next
                   End If
                   ' After the files are back, the schemes are loaded again and the remembered
                   ' style is applied, so the program's colours match the files once more.
                   ProgramFixture.Run(Sub()
                                          ColorManager.loadAll()
                                          optionsPart(Of LookPart)(Function(o) o.radioButtonAppearance)
                                          look.cmbWindowStyles.SelectedItem = style
                                          applyOptions()
                                      End Sub)
               End Sub
    End Function

    <Fact>
    Public Sub ColoursAndVisualStyleAreStoredAndSchemesReloadFromTheirFiles()
        Dim look As LookPart = ProgramFixture.Run(Function() optionsPart(Of LookPart)(Function(o) o.radioButtonAppearance))
        Dim oldColour As String = Tool.UserSettings.StandardTextBoxColor
        ' The style selected now is captured so the restore step can apply it again at the end.
        Dim restore As Action = schemeFolder(look, CStr(look.cmbWindowStyles.SelectedItem))
        Try
            ' The text box colour is picked in the colour dialog.
            withDialogs({"OK"}, Sub(f)
                                    Dim colours = TryCast(f, SetColorsForm)
                                    If colours Is Nothing Then Return
                                    colours.MbColorPickerButton1.PickedColor = Color.FromArgb(200, 30, 40)
                                    colours.btnOk.PerformClick()
                                End Sub,
                        Sub() click(look.btnStdTextBoxColor),
                        Function() Tool.UserSettings.StandardTextBoxColor = "200,30,40")
            ' The colour is stored as the text "R,G,B", so picking 200, 30, 40 is stored as
            ' "200,30,40".
            Assert.Equal("200,30,40", ProgramFixture.Run(Function() Tool.LoadUserSettings()).StandardTextBoxColor)

            ' The style comes from the scheme list; reset writes the scheme files, reload reads them.
            ProgramFixture.Run(Sub()
                                   optionsPart(Of LookPart)(Function(o) o.radioButtonAppearance)
                                   look.cmbWindowStyles.SelectedItem = "Blue"
                                   applyOptions()
                               End Sub)
            Assert.Equal("Blue", ProgramFixture.Run(Function() Tool.LoadUserSettings()).WindowVisualStyle)
            Assert.Equal("Blue", ColorManager.Instance.ColorSchemaName)
            ' Yes confirms the reset and OK closes the notice; per the comment above, the reset
            ' writes the scheme files that the next lines edit.
            ProgramFixture.RunAnswering({"Yes", "OK"}, Sub() click(look.linkLabelResetDefaultColors))
            ' ColorSettingsFolder is joined by plain concatenation, so it must already end with a
            ' separator.
            Dim blueFile As String = PathConstants.Instance.ColorSettingsFolder & "color_Blue.xml"
            Dim scheme = XDocument.Load(blueFile)
            ' Only ControlBackColor is changed, so the reload can be checked by that colour alone.
            scheme.Root.Element("ControlBackColor").Value = "10,20,30"
            scheme.Save(blueFile)
            ProgramFixture.Run(Sub() click(look.linkLabelReloadFromFile))
            Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), ColorManager.Instance.ControlBackColor.ToArgb())

            ' The custom scheme's own style gives the grids the renderer of its dock style.
            ProgramFixture.Run(Sub()
                                   optionsPart(Of LookPart)(Function(o) o.radioButtonAppearance)
                                   look.cmbWindowStyles.SelectedItem = "Custom"
                                   applyOptions()
                               End Sub)
            ' The grid of the fill-in content is the one whose renderer is checked.
            Assert.IsType(Of C1.Win.C1FlexGrid.GridRendererOffice2010Black)(W.FillinContent.FlexGridAllFillin.Renderer)
        Finally
            ProgramFixture.Run(Sub()
                                   ' The colour is put back both in memory and in the stored
                                   ' settings.
                                   Tool.UserSettings.StandardTextBoxColor = oldColour
                                   Tool.SaveUserSetting(RegistryName.KeyStandardTextBoxColor, oldColour)
                               End Sub)
            restore()
        End Try
    End Sub

    <Fact>
    Public Sub ASchemeFileThatDoesNotParseKeepsTheSchemesOwnColours()
        Dim look As LookPart = ProgramFixture.Run(Function() optionsPart(Of LookPart)(Function(o) o.radioButtonAppearance))
        Dim restore As Action = schemeFolder(look, CStr(look.cmbWindowStyles.SelectedItem))
        Try
            ' The XML is cut off mid-tag, so the Silver scheme file can't be parsed when it is
            ' read.
            File.WriteAllText(PathConstants.Instance.ColorSettingsFolder & "color_Silver.xml", "<ColorUserSettings><ControlBackColor>10,20,30</Control")
            ProgramFixture.Run(Sub()
                                   click(look.linkLabelReloadFromFile)
                                   optionsPart(Of LookPart)(Function(o) o.radioButtonAppearance)
                                   look.cmbWindowStyles.SelectedItem = "Silver"
                                   applyOptions()
                               End Sub)
            Assert.Equal("Silver", ColorManager.Instance.ColorSchemaName)
            ' The expected colour comes from a newly built Silver ColorUserSettings, so the value
            ' written into the broken file must not be in effect.
            Assert.Equal(New ColorSchemes.ColorUserSettings("Silver").ControlBackColor.ToArgb(), ColorManager.Instance.ControlBackColor.ToArgb())
        Finally
            restore()
        End Try
    End Sub
#End Region

#Region "59 password"
    ''' <summary>A new assessment protected with the pass phrase, saved to a file of its own.</summary>
    Private Shared Function protectedFile(passPhrase As String) As String
        ' Each protected file gets a folder of its own, so the cleanup can delete the whole
        ' folder.
        Dim file As String = Path.Combine(tempFolder("questtool-pw-"), "Protected." & Tool.ToolSettings.AssessmentFileExtension)
        ProgramFixture.Run(Sub()
                               Tool.CloseAssessment(False)
                               MainWindowModule.FileHandling.LoadNewAssessment()
                               Dim part = optionsPart(Of PasswordSettings)(Function(o) o.radioButtonPassword)
                               ' The same pass phrase goes into both fields, so the set link
                               ' accepts it.
                               part.txtPassword.Text = passPhrase
                               part.txtPasswordConfirm.Text = passPhrase
                               click(part.linkLabelSetPassword)
                               ' The path is assigned before saving, so SaveAssessment writes to
                               ' it without asking where.
                               Tool.Assessment.AssessmentPath = file
                               Tool.SaveAssessment()
                               Tool.CloseAssessment(False)
                           End Sub)
        Return file
    End Function

    ''' <summary>Opens the file and types the given pass phrases into the password dialog, one per showing.</summary>
    Private Shared Function openTyping(file As String, ParamArray phrases As String()) As List(Of String)
        ' typed is shared by every attempt of withDialogs and is not reset, so a repeated step
        ' goes on with the phrases not yet typed.
        Dim typed As Integer = 0
        Return withDialogs({"OK"}, Sub(f)
                                       Dim pw = TryCast(f, PasswordForm)
                                       If pw Is Nothing Then Return
                                       ' Once every phrase has been typed, any further password
                                       ' prompt is cancelled so the load can end.
                                       If typed < phrases.Length Then
                                           pw.txtPassword.Text = phrases(typed)
                                           typed += 1
                                           pw.btnOk.PerformClick()
                                       Else
                                           pw.btnCancel.PerformClick()
                                       End If
                                   End Sub,
                           Sub() Tool.LoadAssessment(file),
                           Function() typed = phrases.Length)
    End Function

    <Fact>
    Public Sub PasswordIsSetChangedAndRemovedAndAskedForOnOpen()
        ' Both features are switched on for this test; initFeatures in Finally sets them back.
        ActivationFeatures.FeatureCanSaveFiles = True
        ActivationFeatures.FeatureCanSaveFilesWithPassword = True
        Dim file As String = Nothing
        Try
            file = protectedFile("s3cret")
            openTyping(file, "s3cret")
            Assert.Equal(file, Tool.Assessment.AssessmentPath)
            Assert.Equal("s3cret", Tool.Assessment.UserData.PassPhrase)
            ProgramFixture.Run(Sub()
                                   Dim part = optionsPart(Of PasswordSettings)(Function(o) o.radioButtonPassword)
                                   part.txtOldPassword.Text = "s3cret"
                                   part.txtPassword.Text = "n3w"
                                   part.txtPasswordConfirm.Text = "n3w"
                                   ' The flag is cleared first, so the assertion after the click
                                   ' proves the change marked the assessment as modified.
                                   Tool.CurrentAssessmentUserValueChanged = False
                                   click(part.linkLabelChangePassword)
                               End Sub)
            Assert.Equal("n3w", Tool.Assessment.UserData.PassPhrase)
            Assert.True(Tool.CurrentAssessmentUserValueChanged)
            ProgramFixture.Run(Sub()
                                   Dim part = optionsPart(Of PasswordSettings)(Function(o) o.radioButtonPassword)
                                   part.txtOldPassword.Text = "n3w"
                                   ' Removing needs only the current pass phrase in the
                                   ' old-password field.
                                   click(part.linkLabelRemovePassword)
                               End Sub)
            ' After removal the pass phrase is the empty string.
            Assert.Equal("", Tool.Assessment.UserData.PassPhrase)
        Finally
            ActivationFeatures.initFeatures()
            ProgramFixture.Run(Sub() Tool.CloseAssessment(False))
            If file IsNot Nothing Then Directory.Delete(Path.GetDirectoryName(file), True)
        End Try
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefusedAndTheFileStaysClosed()
        ' Only password saving is switched on, and only while the file is made; the features are
        ' reset before the file is opened.
        ActivationFeatures.FeatureCanSaveFilesWithPassword = True
        Dim file As String
        Try
            file = protectedFile("s3cret")
        Finally
            ActivationFeatures.initFeatures()
        End Try
        Try
            Dim dialogs = openTyping(file, "guess")
            ' The wrong phrase is typed once and the following prompt is cancelled, so at least
            ' one refusal dialog must have been answered.
            Assert.True(refusals(dialogs) >= 1)
            ' No assessment is open after the refusal.
            Assert.Null(Tool.Assessment)
        Finally
            Directory.Delete(Path.GetDirectoryName(file), True)
        End Try
    End Sub

    <Fact>
    Public Sub PasswordPartIsOfferedOnlyWithTheLicensedFeatureAndAnAssessment()
        ' An assessment is open, but the password feature flags are not switched on here, so
        ' initSettings must keep the password part hidden.
        ProgramFixture.Run(Sub() MainWindowModule.FileHandling.LoadNewAssessment())
        Try
            ProgramFixture.Run(Sub() W.MenuOptionsContent.initSettings())
            Assert.False(W.MenuOptionsContent.radioButtonPassword.Visible)
        Finally
            ProgramFixture.Run(Sub() Tool.CloseAssessment(False))
        End Try
    End Sub
#End Region

#Region "60 questionnaire sets"
    <Fact>
    Public Sub QuestionnaireSetAddedInTheListIsStoredAndOfferedForNew()
        Dim folder As String = copyOfQuestionnaire()
        Try
            Dim part As QuestionnairePaths = ProgramFixture.Run(Function() optionsPart(Of QuestionnairePaths)(Function(o) o.radioButtonQuestionnaires))
            withDialogs({"OK"}, Sub(f)
                                    Dim list = TryCast(f, QuestPathsForm)
                                    If list Is Nothing Then Return
                                    ' As the folder button does: the path goes into the last row, and a new last row follows.
                                    Dim grid = list.flexGridQuestionnaireList
                                    ' The last row is the empty entry row. With three rows, row is
                                    ' 2; AddItem appends row 3 as the new empty row, and row 2
                                    ' gets name, path and the default flag in columns 1 to 3.
                                    Dim row As Integer = grid.Rows.Count - 1
                                    grid.AddItem("")
                                    grid(row, 1) = "Copied set"
                                    grid(row, 2) = folder
                                    grid(row, 3) = True
                                    list.OK.PerformClick()
                                End Sub,
                        Sub() click(part.linkLabelEditOutside),
                        Function() Tool.UserSettings.QuestionnairePaths.Any(Function(q) q.Name = "Copied set"))
            ' The list was emptied by earlier cleanups, so the new set is the first entry and is
            ' stored under the subkey "001".
            Dim stored = Registry.CurrentUser.OpenSubKey(RegistryName.PathQuestionnaires & "\001")
            Assert.Equal("Copied set", CStr(stored.GetValue(RegistryName.KeyQuestPathName)))
            Assert.Equal(folder, CStr(stored.GetValue(RegistryName.KeyQuestPathPath)))
            Assert.Equal("True", CStr(stored.GetValue(RegistryName.KeyQuestPathIsDefault)))
            ' The list of sets for a new assessment is shown once a set has been stored.
            Assert.True(W.ribbonMenuNewList.Visible)
            Assert.Contains("Copied set", W.ribbonMenuNewList.Items.OfType(Of C1.Win.C1Ribbon.RibbonButton)().Select(Function(b) b.Text))
            ' The default set is where a new assessment starts from.
            Assert.Equal(folder, AssessmentConfiguration.CurrentQuestionnaireFolder)
        Finally
            restoreQuestionnaireSets()
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub SetsWhoseFolderDoesNotExistArePurgedFromTheList()
        Dim folder As String = copyOfQuestionnaire()
        ' This folder is never created, so the set that points at it counts as invalid.
        Dim missing As String = Path.Combine(Path.GetTempPath(), "questtool-missing-" & Guid.NewGuid().ToString("N"))
        Try
            Dim part As QuestionnairePaths = ProgramFixture.Run(Function()
                                                                    ' Both sets are added straight to the in-memory list
                                                                    ' before the options part is shown.
                                                                    Tool.UserSettings.QuestionnairePaths.Add(New QuestPathItem With {.Name = "Gone", .Path = missing})
                                                                    Tool.UserSettings.QuestionnairePaths.Add(New QuestPathItem With {.Name = "Here", .Path = folder})
                                                                    Return optionsPart(Of QuestionnairePaths)(Function(o) o.radioButtonQuestionnaires)
                                                                End Function)
            withDialogs({"OK"}, Sub(f)
                                    Dim list = TryCast(f, QuestPathsForm)
                                    If list Is Nothing Then Return
                                    ' The link drops the entries whose folder does not exist; OK
                                    ' then stores the shortened list.
                                    click(list.linkLabelDelInvalidPaths)
                                    list.OK.PerformClick()
                                End Sub,
                        Sub() click(part.linkLabelEditOutside),
                        Function() Not Tool.UserSettings.QuestionnairePaths.Any(Function(q) q.Name = "Gone"))
            ' Only the set whose folder exists is left, and nothing else is in the list.
            Assert.Equal({"Here"}, Tool.UserSettings.QuestionnairePaths.Select(Function(q) q.Name).ToArray())
        Finally
            restoreQuestionnaireSets()
            Directory.Delete(folder, True)
        End Try
    End Sub
#End Region

#Region "61 licence, 62 hidden unlock, 63 proxy"
    <Fact>
    Public Sub ActivationAttemptIsRefusedAndTheToolStaysInDemoMode()
        Dim status As String = Nothing
        Dim statusColour As Color
        withDialogs({"Close"}, Sub(f)
                                   Dim dialog = TryCast(f, ActivationForm)
                                   If dialog Is Nothing Then Return
                                   ' The activation control hosted inside the form holds the
                                   ' fields, buttons and status label.
                                   Dim a As Torrelio.Activation.Activation = dialog.cActivation
                                   a.txtCompany.Text = "ACME"
                                   a.txtKey.Text = "KEY-1234"
                                   a.cmdOK.PerformClick()
                                   ' The status is read right after OK, while the control still
                                   ' shows the outcome of the attempt.
                                   status = a.lblStatus.Text
                                   statusColour = a.lblStatus.ForeColor
                                   ' Cancelling closes the form, so the step can end and done sees
                                   ' the status.
                                   a.cmdCancel.PerformClick()
                               End Sub,
                    Sub() click(W.ribbonButtonRegistration),
                    Function() status IsNot Nothing)
        ' Nothing answers at the service address of the settings, so the form shows the failure.
        Assert.NotEqual("", status)
        Assert.Equal(Color.Red, statusColour)
        ' The program stays in demo mode after the failed attempt.
        Assert.True(ActivationFeatures.isDemoVersion())
        ' No activation key was written for this program under the current user.
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\HM&S\" & GetType(MainWindow).Assembly.GetName().Name & "v03"))
    End Sub

    <Fact>
    Public Sub ALicenceCheckThatFindsNoActivationTurnsEveryFeatureOff()
        ActivationFeatures.FeatureCanSaveFiles = True
        Try
            ' The activation form must appear while the check runs, and the fixture answers it.
            Dim dialogs = ProgramFixture.DialogsDuring(Sub() MainWindowModule.doTheActivation(False))
            Assert.Contains(dialogs, Function(d) d.StartsWith("ActivationForm"))
            ' The feature switched on before the check is off afterwards.
            Assert.False(ActivationFeatures.FeatureCanSaveFiles)
            Assert.True(ActivationFeatures.isDemoVersion())
            ' In demo mode the button that opens the demo file is shown.
            Assert.True(W.ribbonButtonOpenDemoFile.Visible)
        Finally
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub HiddenUnlockRefusesEveryPassPhrase()
        Dim typed As Integer = 0
        Dim phrases As String() = {"activate please", "<PASSPHRASE_HASH>"}
        Dim dialogs = withDialogs({"OK"}, Sub(f)
                                              Dim pw = TryCast(f, PasswordForm)
                                              If pw Is Nothing Then Return
                                              If typed < phrases.Length Then
                                                  pw.txtPassword.Text = phrases(typed)
                                                  typed += 1
                                                  pw.btnOk.PerformClick()
                                              Else
                                                  pw.btnCancel.PerformClick()
                                              End If
                                          End Sub,
                                  Sub() click(W.ribbonButtonActivatePlease),
                                  Function() typed = phrases.Length)
        ' At least one refusal must be answered for each phrase typed.
        Assert.True(refusals(dialogs) >= phrases.Length)
        ' No phrase leaves demo mode.
        Assert.True(ActivationFeatures.isDemoVersion())
    End Sub

    <Fact>
    Public Sub ProxySettingsForTheActivationAreStored()
        Dim key As String = RegistryName.PathProxyForm
        ' The proxy key's current values are saved so Finally can put them back.
        Dim before As New Dictionary(Of String, Object)
        Using old = Registry.CurrentUser.OpenSubKey(key)
            If old IsNot Nothing Then
                For Each name As String In old.GetValueNames()
                    before(name) = old.GetValue(name)
                Next
            End If
        End Using
        Dim typed As Boolean = False
        Try
            withDialogs({"Close"}, Sub(f)
                                       ' The proxy dialog opens over the activation form, so
                                       ' topDialog returns it; the activation form is still in
                                       ' working, so it isn't worked a second time meanwhile.
                                       If TypeOf f Is ProxyForm Then
                                           Dim proxy = DirectCast(f, ProxyForm)
                                           proxy.txtProxyAddress.Text = "proxy.test.invalid"
                                           proxy.txtPort.Text = "3128"
                                           proxy.txtUserName.Text = "alice"
                                           proxy.txtPassword.Text = "pa55"
                                           proxy.txtDomain.Text = "CORP"
                                           typed = True
                                           proxy.btnOk.PerformClick()
                                       ElseIf TypeOf f Is ActivationForm Then
                                           Dim a As Torrelio.Activation.Activation = DirectCast(f, ActivationForm).cActivation
                                           ' The options link opens the proxy dialog as a modal
                                           ' form and returns only when that dialog has closed.
                                           click(a.lnkOptions)
                                           ' The activation form is cancelled once the proxy
                                           ' settings have been stored.
                                           a.cmdCancel.PerformClick()
                                       End If
                                   End Sub,
                        Sub() click(W.ribbonButtonRegistration),
                        Function() typed)
            Using stored = Registry.CurrentUser.OpenSubKey(key)
                Assert.Equal("proxy.test.invalid", CStr(stored.GetValue(ProxyFormUserSettings.KEY_ADDRESS)))
                Assert.Equal("3128", CStr(stored.GetValue(ProxyFormUserSettings.KEY_PORT)))
                Assert.Equal("alice", CStr(stored.GetValue(ProxyFormUserSettings.KEY_USER_NAME)))
                Assert.Equal("CORP", CStr(stored.GetValue(ProxyFormUserSettings.KEY_DOMAIN)))
                ' The password is kept encrypted.
                Dim password As String = CStr(stored.GetValue(ProxyFormUserSettings.KEY_PASSWORD))
                Assert.NotEqual("pa55", password)
                ' The stored text must decrypt with QCrypt.DecryptTripleDES back to the typed
                ' password.
                Assert.Equal("pa55", QCrypt.DecryptTripleDES(password))
            End Using
            ' The in-memory settings hold the new address too, not only the registry.
            Assert.Equal("proxy.test.invalid", Tool.UserSettings.ProxyFormUserSettings.Address)
        Finally
            ' CreateSubKey opens the key or creates it. Each value that existed before gets its
            ' old value back, and each value written only by this test is deleted.
            Using restore = Registry.CurrentUser.CreateSubKey(key)
                For Each name As String In restore.GetValueNames()
                    If before.ContainsKey(name) Then restore.SetValue(name, before(name)) Else restore.DeleteValue(name)
                Next
            End Using
            ' The in-memory proxy settings are reloaded from the restored registry values.
            ProgramFixture.Run(Sub() Tool.UserSettings.ProxyFormUserSettings = Tool.LoadUserSettings().ProxyFormUserSettings)
        End Try
    End Sub
#End Region

#Region "64 help, 65 info"
    <Fact>
    Public Sub HelpPointsAtTheHelpFileOfTheLanguageAndTheLinksAtTheirPages()
        ' Mono's help viewer opens nothing for an index or a topic, so help and about show no error.
        Dim dialogs = ProgramFixture.DialogsDuring(Sub()
                                                       click(W.ribbonButtonHelp)
                                                       click(W.ribbonButtonTORRELIOInfo)
                                                   End Sub)
        ' Neither help nor the info button may raise any dialog.
        Assert.Empty(dialogs)
        ' The help file is looked for in the current language's folder under ResourcePath, which
        ' therefore must end with a separator.
        Assert.Equal(PathConstants.Instance.ResourcePath & ToolConfiguration.CurrentToolLanguage.FolderName & Path.DirectorySeparatorChar & "HelpFile.chm", W.HlpProviderMainWindow.HelpNamespace)
        ' Homepage and manual hand these links to the desktop.
        Assert.Equal(Tool.ToolSettings.ToolInfoButtonLink, CStr(W.ribbonButtonHomepageInfo.Tag))
        ' The manual button's link ends in the English manual's file name.
        Assert.EndsWith("_EN.pdf", CStr(W.ribbonButtonManual.Tag))
    End Sub

    <Fact>
    Public Sub InfoPageShowsVersionPathsAndSystemAndCopiesThem()
        Dim info = W.MenuInfoContent
        Dim version As Version = GetType(MainWindow).Assembly.GetName().Version
        Dim copied As String = ProgramFixture.Run(Function()
                                                      ' Clicking the copy label and reading the clipboard
                                                      ' both happen in the same Run call.
                                                      click(info.lblSystemInfoCopyToClipboard)
                                                      Return Clipboard.GetText()
                                                  End Function)
        ' The version is compared in three parts: major, minor and build.
        Assert.Contains(version.ToString(3), info.lblToolInfoVersion.Text)
        Assert.Equal(PathConstants.Instance.StartupPath, info.lblPathsInstallPath.Text)
        Assert.Equal(PathConstants.Instance.DefaultQuestionnairePath, info.lblPathsQuestionnairePath.Text)
        Assert.Contains(Environment.Version.ToString(), info.lblSystemInfoFrameworkInfo.Text)
        ' this machine's processor, as lscpu names it on x86 and Arm alike, not the note that none could be read
        Dim lscpu As New ProcessStartInfo("lscpu") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        ' LC_ALL=C makes lscpu print its labels in English, so the "Model name:" prefix matches.
        lscpu.EnvironmentVariables("LC_ALL") = "C"
        ' Substring(11) drops the 11 characters of "Model name:"; First throws when lscpu prints
        ' no such line.
        Dim model As String = Process.Start(lscpu).StandardOutput.ReadToEnd().Split(ChrW(10)).First(Function(l) l.StartsWith("Model name:")).Substring(11).Trim()
        ' The processor label shows the model name followed by " - ".
        Assert.Contains(model & " - ", info.lblSystemInfoProcessorInfo.Text)
        ' The copied text includes the version label, the install path and the operating system
        ' version.
        Assert.Contains(info.lblToolInfoVersion.Text, copied)
        Assert.Contains(PathConstants.Instance.StartupPath, copied)
        Assert.Contains(Environment.OSVersion.VersionString, copied)
    End Sub
#End Region

#Region "66 to 68 test tools"
    <Fact>
    Public Sub FillSlidersRatesTheAttributesOfEveryProcess()
        newAssessmentInStep2()
        Try
            ' The test button fills the sliders of the new assessment.
            ProgramFixture.Run(Sub() click(W.ribbonButtonFillinTestFillSliedersProper))
            Dim sliders = Tool.Assessment.GlobalAssessmentSettings.Sliders.Slider
            ' Process ids ending in ".GQ" are left out of the check.
            Dim processes = Tool.AllProcessesToAssess.Values.Where(Function(p) Not p.EndsWith(".GQ")).ToList()
            Assert.NotEmpty(processes)
            For Each p As String In processes
                Dim maxLevel As String = Tool.GetProcessUserValue("CLmax", p)
                ' When a process has no maximum capability level of its own, the one from the user
                ' settings is used.
                If String.IsNullOrEmpty(maxLevel) Then maxLevel = Tool.UserSettings.MaxAssessedCapabilityLevel
                For Each entry As DictionaryEntry In Tool.Assessment.StandardTextsCD.ProcessAttributes
                    Dim attribute = CType(entry.Value, Assessment.StandardTextsCapabilityDimension.ProcessAttrib)
                    Dim slider = sliders.First(Function(sl) sl.SliderId = attribute.Belongs2slider)
                    ' Attributes whose slider lies above the process's maximum level are skipped:
                    ' with a maximum of "3", a slider at level 4 is left out.
                    If CInt(slider.CapLevel) > CInt(maxLevel) Then Continue For
                    ' Every rated attribute has a practice percentage from 0 to 100.
                    Assert.InRange(CInt(Tool.GetUserValue("ratingPercentPractice", p, attribute.ProcessAttribId)), 0, 100)
                Next
                ' Each process also has a reached capability level.
                Assert.NotEqual("", Tool.GetProcessUserValue("CLreached", p))
            Next
        Finally
            ProgramFixture.Run(Sub() Tool.CloseAssessment(False))
        End Try
    End Sub

    <Fact>
    Public Sub DemoRatingsAreCreatedForEveryProcess()
        newAssessmentInStep2()
        Try
            ProgramFixture.Run(Sub() click(W.ribbonButtonFillinTestCreateDemoFile))
            ' The demo file sets the assessment note to the program's demo note text.
            Assert.Equal(Torrelio.QuestTool.My.Resources.Resources.demoFileAssessmentNoteText, Tool.Assessment.UserData.AssessmentNote)
            For Each p As String In Tool.AllProcessesToAssess.Values.Cast(Of String)().Where(Function(id) Not id.EndsWith(".GQ"))
                Dim entry = CType(Tool.Assessment.UserData.UserDataListProcesses(p), Assessment.UserInput.AssessedProcessEntry)
                ' The ratings are the process values whose keys start with "RatingBPs;"; each
                ' process must have some, and none may be empty.
                Dim ratings = entry.ProcessUserValues.Keys.Cast(Of String)().Where(Function(k) k.StartsWith("RatingBPs;")).ToList()
                Assert.NotEmpty(ratings)
                Assert.All(ratings, Sub(k) Assert.NotEqual("", CType(entry.ProcessUserValues(k), Assessment.UserInput.UserValue).TextValue))
            Next
        Finally
            ProgramFixture.Run(Sub() Tool.CloseAssessment(False))
        End Try
    End Sub

    <Fact>
    Public Sub LoremIpsumFillsTheNotesOfTheProcess()
        newAssessmentInStep2()
        Try
            ProgramFixture.Run(Sub() click(W.ribbonButtonFillinTestCreateTextFile))
            ' Each line of LoremIpsum.txt counts as one allowed note text.
            Dim lines As String() = File.ReadAllLines(PathConstants.Instance.ResourcePath & "LoremIpsum.txt")
            Dim boxes = Tool.CurrentProcess.RichTextTextBoxes.Cast(Of RichTextBox)().ToList()
            Assert.NotEmpty(boxes)
            ' Each note box of the current process must hold exactly one whole line of that file.
            Assert.All(boxes, Sub(b) Assert.Contains(b.Text, lines))
            ' This button also sets the demo assessment note.
            Assert.Equal(Torrelio.QuestTool.My.Resources.Resources.demoFileAssessmentNoteText, Tool.Assessment.UserData.AssessmentNote)
        Finally
            ProgramFixture.Run(Sub() Tool.CloseAssessment(False))
        End Try
    End Sub
#End Region

End Class
