Imports System.Reflection
Imports System.Drawing
Imports System.Windows.Forms
Imports Torrelio.Activation
Imports Torrelio.QuestTool
Imports Torrelio.QuestTool.UserControls

''' <summary>
''' The fill-in step: each test opens a new assessment of the sample questionnaire
''' in step 2 and does the job through the program's own handlers.
''' </summary>
<Collection("Program")>
Public Class FillInTests

    ''' <summary>
    ''' Every helper reaches the program's controls through this cast of the fixture's window. A
    ''' test body must therefore run only after the fixture has created a MainWindow, or the cast
    ''' fails.
    ''' </summary>
    Private Shared ReadOnly Property Main As MainWindow
        Get
            Return CType(ProgramFixture.Window, MainWindow)
        End Get
    End Property

    ''' <summary>
    ''' Stored values are read back through this operator rather than from the controls. The
    ''' assertions therefore check what the program kept, not only what it shows.
    ''' </summary>
    Private Shared ReadOnly Property Tool As QuestToolOperator
        Get
            Return CType(MainWindowModule.AssessmentTool, QuestToolOperator)
        End Get
    End Property

    ''' <summary>A new assessment, direct rating, one pane, step 2 on the first process.</summary>
    Private Shared Sub openFillIn()
        ' Direct rating is pressed before anything else, so rating clicks write the attribute
        ' percentage at once. This holds whatever mode an earlier test left pressed.
        Main.ribbonToggleButtonPrepareDirectRating.Pressed = True
        ' expandFillInToLeft(True) flips the pane's state, as the split-screen test shows by
        ' calling it twice. Calling it only while expanded brings the pane back to its normal
        ' width.
        If MainWindowModule.FillInGui.FillInExpanded Then MainWindowModule.FillInGui.expandFillInToLeft(True)
        ' Split screen is switched off so one notes pane holds the per-process controls. Those are
        ' the controls paneControl looks up by name.
        If CBool(Tool.UserSettings.ShowSplitScreen) Then MainWindowModule.FillInGui.switchShowSplitScreen(False)
        ' The new assessment is loaded while the step 1 tab is selected, as a user would do it.
        ' Step 2 is selected only afterwards.
        Main.ribbonMain.SelectedTab = Main.ribbonTabStep1
        MainWindowModule.FileHandling.LoadNewAssessment()
        Main.ribbonMain.SelectedTab = Main.ribbonTabStep2
        ' The All tab makes navigation run over the processes. goToFirstProcess then lands on
        ' SQ.X.P001, which every test below takes as its starting process.
        Main.FillinContent.TabNavigation.SelectedTab = Main.FillinContent.TabNavigationAll
        MainWindowModule.goToFirstProcess()
    End Sub

    ''' <summary>
    ''' Pane controls are keyed "objectId;fieldId". A missing key makes Controls return Nothing, so
    ''' a caller's cast or member call then fails instead of acting on the wrong control.
    ''' </summary>
    Private Shared Function paneControl(name As String) As Control
        Return Main.FillinContent.PicInfoNotesPane.Controls(name)
    End Function

    ''' <summary>A click on the step button of a rating scale in the notes pane.</summary>
    Private Shared Sub rate(name As String, stepIndex As Integer)
        ' The rating scale's child controls are its step buttons, in order, so stepIndex picks the
        ' step by position. Index 3 stores the rating "3" in the test below.
        Dim scale As RatingScaleControl = CType(paneControl(name), RatingScaleControl)
        ' The scale's own highlight handler is called with a left-button single click at (2, 2).
        ' This runs the same code path as a real click on that step.
        scale.highliteEvent(scale.Controls(stepIndex), New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
    End Sub

    ''' <summary>
    ''' Sliders live in the fill-in panel, not in the notes pane, and are keyed by ids such as SL01.
    ''' </summary>
    Private Shared Function slider(id As String) As SliderControl
        Return CType(Main.FillinContent.pnlFillin.Controls(id), SliderControl)
    End Function

    Private Shared Function userValue(fieldId As String, objectId As String) As String
        ' The value is looked up under the current process. The object must belong to whichever
        ' process is current at the call, so reads for other processes pass the process id
        ' explicitly instead.
        Return Tool.GetUserValue(fieldId, Tool.CurrentProcess.ProcessId, objectId)
    End Function

    ''' <summary>Sends a key to a control as the keyboard does.</summary>
    Private Shared Sub pressKey(target As Control, key As Keys)
        ' OnKeyDown is protected, so reflection is the only way in from outside. Invoke dispatches
        ' virtually, so an override in the target's own type handles the key, with no focus or
        ' message loop needed.
        Dim onKeyDown As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        onKeyDown.Invoke(target, New Object() {New KeyEventArgs(key)})
    End Sub

    ''' <summary>Edits a grid cell as a user does: open the editor, type, press Enter.</summary>
    Private Shared Sub editCell(grid As C1.Win.C1FlexGrid.C1FlexGrid, row As Integer, col As Integer, text As String)
        ' StartEditing returns False when no editor opens. Asserting it makes a read-only cell
        ' fail here, rather than the text going nowhere.
        Assert.True(grid.StartEditing(row, col))
        ' While editing, the grid hosts its editor as a TextBox among its child controls. First
        ' throws if the grid used another kind of editor.
        Dim editor As Control = grid.Controls.OfType(Of TextBox)().First()
        editor.Text = text
        ' Enter commits the edit, which runs the grid's after-edit handling. That is where a typed
        ' row becomes a stored entry.
        pressKey(editor, Keys.Enter)
    End Sub

    Private Shared Function tempFile(name As String) As String
        ' All temporary files share one folder under the system temp path. CreateDirectory does
        ' nothing when the folder exists, so files from earlier runs stay; callers delete or
        ' overwrite them first.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "FillInTests")
        Directory.CreateDirectory(folder)
        Return Path.Combine(folder, name)
    End Function

    ''' <summary>Sets the merge dialog's stored choices, which the dialog shows when it opens.</summary>
    Private Shared Sub mergeChoices(file As String, appendToCurrent As Boolean, priority As Merging.MergeOptions.Priorities)
        ' These are the choices the merge dialog shows when it opens. Every option is set so a
        ' merge does not depend on what a previous test or user left stored.
        Dim merging = Tool.UserSettings.Merging
        merging.PathToFile = file
        merging.SelectedTab = "automatic"
        merging.IncludeRatings = True
        merging.IncludeNotes = True
        ' Notes are not combined by default. A test that wants combined notes must set this after
        ' calling mergeChoices, or this line undoes it.
        merging.CombineNotes = False
        merging.IncludeInspections = True
        merging.IncludeAttributeRating = False
        merging.OnlyWhenFirstIsEmpty = False
        merging.AppendValuesToFirstProcess = appendToCurrent
        ' The priority is stored as the enum member's name. The priority test later compares the
        ' reloaded setting with Priorities.ImportedQuestionnaire.ToString().
        merging.PriorityAutoMerge = priority.ToString()
        merging.WhatToMergeAutomatic = 1
        merging.IncludeGeneralQuestionsAutomatic = False
        merging.IncludeChartingValuesAutomatic = False
    End Sub

    ''' <summary>Merges through the ribbon's merge job, pressing Merge in the options dialog; returns the result the results dialog listed.</summary>
    Private Shared Function merge() As Merging.MergeResults.MergeResult
        ' The fixture answers the dialogs the merge shows with these button captions, in order.
        ' The previous answer list is kept so it can be put back.
        Dim before As String() = ProgramFixture.Answers
        ProgramFixture.Answers = {"Merge", "OK", "Close"}
        Try
            MainWindowModule.MainWindowGui.mergeAssessments()
        Finally
            ' The old answers are restored even when the merge throws, so leftover captions cannot
            ' answer a later test's dialogs.
            ProgramFixture.Answers = before
        End Try
        ' The closed dialogs stay owned by the main window until they are disposed.
        Dim listed As Merging.MergeResults.MergeResult = Nothing
        ' The result is read before the dialogs are disposed, because disposing removes them from
        ' OwnedForms. If several results forms are owned, the last one wins; with none, Nothing is
        ' returned.
        For Each owned As Form In Main.OwnedForms
            If TypeOf owned Is MergeResultsForm Then listed = CType(owned, MergeResultsForm).MergeResult
            ' Disposing both dialog types keeps them from piling up across tests. It also stops a
            ' later merge from reading an earlier merge's result.
            If TypeOf owned Is MergeResultsForm OrElse TypeOf owned Is MergeOptionsForm Then owned.Dispose()
        Next
        Return listed
    End Function

    Private Shared Function demoCopy(name As String) As String
        Dim copy As String = tempFile(name)
        ' The demo assessment has the tool's own file extension, but the copy takes the caller's
        ' name whatever extension it carries. Overwrite is True, so repeated runs replace the
        ' copy.
        File.Copy(Path.Combine(Constants.PathConstants.Instance.ResourcePath, "demo." & Tool.ToolSettings.AssessmentFileExtension), copy, True)
        Return copy
    End Function

#Region "Jobs"

    ''' <summary>Ribbon navigation, the process grid and the general-questions tab.</summary>
    <Fact>
    Public Sub MovesBetweenProcessesAndGeneralQuestions()
        ' The body runs inside ProgramFixture.Run, and its return value comes back here. The
        ' assertion is then made outside the program's run.
        Dim visited As List(Of String) = ProgramFixture.Run(
            Function()
                Dim ids As New List(Of String)
                Dim content = Main.FillinContent
                openFillIn()
                ids.Add(Tool.CurrentProcess.ProcessId)
                MainWindowModule.goToNextProcess()
                ids.Add(Tool.CurrentProcess.ProcessId)
                ' After P001 and P002, last goes to GQOrganisation.GQ and previous goes to
                ' GQAboutassessment.GQ. With the All tab, the general-question pages therefore
                ' close the navigation order.
                MainWindowModule.goToLastProcess()
                ids.Add(Tool.CurrentProcess.ProcessId)
                MainWindowModule.goToPreviousProcess()
                ids.Add(Tool.CurrentProcess.ProcessId)
                ' Setting Row alone does not change the process. The grid's selection handler is
                ' called next to act on it; row 3 leads to SQ.X.P003 in the expected list.
                content.FlexGridAllFillin.Row = 3
                MainWindowModule.FlexGridGui.flexGridFillInSelected(content.FlexGridAllFillin)
                ids.Add(Tool.CurrentProcess.ProcessId)
                ' With the general-questions tab selected, first and next move only over the
                ' general-question pages. First gives GQAboutassessment.GQ and next gives
                ' GQOrganisation.GQ.
                content.TabNavigation.SelectedTab = content.TabNavigationGQ
                MainWindowModule.goToFirstProcess()
                ids.Add(Tool.CurrentProcess.ProcessId)
                MainWindowModule.goToNextProcess()
                ids.Add(Tool.CurrentProcess.ProcessId)
                content.TabNavigation.SelectedTab = content.TabNavigationAll
                Return ids
            End Function)
        Assert.Equal(New String() {"SQ.X.P001", "SQ.X.P002", "GQOrganisation.GQ", "GQAboutassessment.GQ", "SQ.X.P003",
                                   "GQAboutassessment.GQ", "GQOrganisation.GQ"}, visited)
    End Sub

    ''' <summary>A step of a practice's rating scale is stored, and with direct rating the attribute too.</summary>
    <Fact>
    Public Sub RatingAPracticeStoresItAndRatesTheAttribute()
        Dim stored As String() = ProgramFixture.Run(
            Function()
                openFillIn()
                ' BP01 is the only rated practice, so the attribute CD.PA01 becomes 100. Slider
                ' SL01 shows the same 100, as the expected values show.
                rate("SQ.X.P001.BP01;RatingBPs", 3)
                Return New String() {userValue("RatingBPs", "SQ.X.P001.BP01"), userValue("ratingPercentPractice", "CD.PA01"), slider("SL01").Percentage}
            End Function)
        Assert.Equal(New String() {"3", "100", "100"}, stored)
    End Sub

    ''' <summary>The attribute slider takes a typed percentage; a suggested rating is taken with OK.</summary>
    <Fact>
    Public Sub RatesAnAttributeWithTheSliderAndAcceptsASuggestion()
        Dim stored As String() = ProgramFixture.Run(
            Function()
                openFillIn()
                Dim result As New List(Of String)
                ' Find searches nested controls because the slider's text box sits inside it.
                ' Typing 60 is enough to store CD.PA02 as "60".
                slider("SL02").Controls.Find("TxtValue", True)(0).Text = "60"
                result.Add(userValue("ratingPercentPractice", "CD.PA02"))
                Try
                    ' In suggestion mode a practice rating leaves the attribute empty and opens
                    ' one suggestion window. Here the window shows "67 %", and its OK stores 67
                    ' for CD.PA01.
                    Main.ribbonToggleButtonPrepareRatingSuggestion.Pressed = True
                    rate("SQ.X.P001.BP01;RatingBPs", 2)
                    result.Add(userValue("ratingPercentPractice", "CD.PA01"))
                    ' Single also asserts that exactly one suggestion window is open at this
                    ' point.
                    Dim suggestion As Form = Application.OpenForms.OfType(Of SupportingControls.ToolTipWindow)().Single()
                    result.Add(suggestion.Controls("lblValue").Text)
                    CType(suggestion.Controls("btnOk"), Button).PerformClick()
                    result.Add(userValue("ratingPercentPractice", "CD.PA01"))
                Finally
                    ' Direct rating is restored even if the suggestion steps fail. Otherwise a
                    ' later rate call would open suggestion windows.
                    Main.ribbonToggleButtonPrepareDirectRating.Pressed = True
                End Try
                Return result.ToArray()
            End Function)
        Assert.Equal(New String() {"60", "", "67 %", "67"}, stored)
    End Sub

    ''' <summary>The three check boxes store their marks on the process.</summary>
    <Fact>
    Public Sub MarksTheProcessNotClearNotApplicableNotRateable()
        Dim stored As String() = ProgramFixture.Run(
            Function()
                openFillIn()
                Dim content = Main.FillinContent
                ' Each Checked change runs the box's handler, which stores the mark on the
                ' process. Nothing is rated yet, so Not applicable is stored without a question.
                content.CheckBoxNotClear.Checked = True
                content.CheckBoxNotApplicable.Checked = True
                content.CheckBoxNotRateable.Checked = True
                ' Unticking clears the stored mark to an empty string, not "0", as the expected
                ' values show.
                content.CheckBoxNotRateable.Checked = False
                Dim id As String = Tool.CurrentProcess.ProcessId
                Return New String() {Tool.GetProcessUserValue("NotClear", id), Tool.GetProcessUserValue("NotApplicable", id), Tool.GetProcessUserValue("NotRateable", id)}
            End Function)
        Assert.Equal(New String() {"1", "1", ""}, stored)
    End Sub

    ''' <summary>A note is stored as rich text, with its colours, when the box loses focus.</summary>
    <Fact>
    Public Sub WritesRichTextNotes()
        Dim stored As String = ProgramFixture.Run(
            Function()
                openFillIn()
                ' The note box is a rich-text box. saveRTFUserValue below is the handler that runs
                ' when the box loses focus.
                Dim note = CType(paneControl("SQ.X.P001;NoteStrengths"), TorrelioTextbox.hmstextbox)
                note.Text = "Reviews are held, see http://example.org/reviews"
                note.SelectAll()
                ' The whole text turns red, so the stored RTF gains a colour-table entry with red
                ' 255, green 0 and blue 0. The assertions look for that entry.
                note.SelectionColor = Drawing.Color.Red
                Tool.saveRTFUserValue(note, EventArgs.Empty)
                Return Tool.GetProcessUserValue("NoteStrengths", "SQ.X.P001")
            End Function)
        Assert.StartsWith("{\rtf", stored)
        Assert.Contains("Reviews are held, see http://example.org/reviews", stored)
        Assert.Contains("\red255\green0\blue0", stored)
    End Sub

    ''' <summary>General questions (text, combo, check, option) and the process's combos.</summary>
    <Fact>
    Public Sub AnswersGeneralQuestionsAndUserFields()
        Dim stored As String() = ProgramFixture.Run(
            Function()
                openFillIn()
                Dim artifacts As Control = paneControl("SQ.X.P001;ProcessDirectArtifactsCombo")
                Dim evidence = CType(paneControl("SQ.X.P001.WP01;WPEvidence"), EvidenceComboBoxControl)
                Dim result As New List(Of String)
                ' Index 0 of the result holds the artifacts combo value. Indices 1 to 4 follow in
                ' the order of the field loop, and index 5 holds the scope combo's last item text.
                result.Add(Tool.GetProcessUserValue("ProcessDirectArtifactsCombo", "SQ.X.P001"))

                Dim content = Main.FillinContent
                content.FlexGridAllFillin.Row = 5
                ' Selecting row 5 through the grid handler brings the About-assessment general
                ' questions into the pane. Their controls are looked up there next.
                MainWindowModule.FlexGridGui.flexGridFillInSelected(content.FlexGridAllFillin)
                Dim team = paneControl("GQAboutassessment.GQ;GQAAteam")
                team.Text = "A. Assessor"
                ' The text box and the combo need their save handlers called, as on leaving them.
                ' The check box and radio button store on the Checked change alone, as their
                ' expected "1" values show.
                Tool.saveChangedUserValue(team, EventArgs.Empty)
                Dim scope = CType(paneControl("GQAboutassessment.GQ;GQAAscope"), ComboBox)
                scope.SelectedIndex = scope.Items.Count - 1
                Tool.savecomboUserValue(scope, EventArgs.Empty)
                CType(paneControl("GQAboutassessment.GQ;GQAAChkAGL"), CheckBox).Checked = True
                CType(paneControl("GQAboutassessment.GQ;GQAAtypeSelf"), RadioButton).Checked = True
                For Each field As String In {"GQAAteam", "GQAAscope", "GQAAChkAGL", "GQAAtypeSelf"}
                    ' General-question values are keyed "field;page" plus the page id, unlike
                    ' process values.
                    result.Add(Tool.GetUserValueGQ(field & ";GQAboutassessment.GQ", "GQAboutassessment.GQ"))
                Next
                result.Add(CStr(scope.Items(scope.Items.Count - 1)))
                Return result.ToArray()
            End Function)
        Assert.Equal("A. Assessor", stored(1))
        ' The combo stores the chosen item's text, so the stored value equals the last item read
        ' back directly.
        Assert.Equal(stored(5), stored(2))
        Assert.Equal("1", stored(3))
        Assert.Equal("1", stored(4))
    End Sub

    ''' <summary>The spell check (Word stand-in proofing) offers the dictionary word and changes it in each note; the corrections are kept on the way to the next process and back.</summary>
    <Fact>
    Public Sub SpellCheckCorrectsAMisspelledWordInANote()
        Dim corrected As String = Nothing
        Dim dialogs As New List(Of String)
        ' The spell dialog is answered Change and then OK. The results are written to outer
        ' variables because this overload takes a Sub.
        ProgramFixture.RunAnswering({"Change", "OK"},
            Sub()
                openFillIn()
                Dim strengths = CType(paneControl("SQ.X.P001;NoteStrengths"), TorrelioTextbox.hmstextbox)
                Dim weakness = CType(paneControl("SQ.X.P001;NoteWeakness"), TorrelioTextbox.hmstextbox)
                strengths.Text = "The stakeholder requirments are agreed"
                weakness.Text = "The plan was revewed"
                ' Both notes are saved, as on losing focus, before the spell check runs.
                Tool.saveRTFUserValue(strengths, EventArgs.Empty)
                Tool.saveRTFUserValue(weakness, EventArgs.Empty)
                ' DialogsDuring records the dialogs shown while the action runs. The assertion
                ' expects one whose entry starts with the spell dialog's name.
                dialogs = ProgramFixture.DialogsDuring(Sub() MainWindowModule.checkSpelling())
                ' Going to the next process and back rebuilds the pane. The texts read afterwards
                ' therefore come from what was kept for P001, not from the boxes as edited.
                MainWindowModule.goToNextProcess()
                MainWindowModule.goToPreviousProcess()
                corrected = paneControl("SQ.X.P001;NoteStrengths").Text & " / " & paneControl("SQ.X.P001;NoteWeakness").Text
            End Sub)
        Assert.Contains(dialogs, Function(d) d.StartsWith("frm_hmsspelledit"))
        Assert.Equal("The stakeholder requirements are agreed / The plan was reviewed", corrected)
    End Sub

    ''' <summary>Detail level of descriptions and notes, and the font size buttons.</summary>
    <Fact>
    Public Sub ChangesDetailLevelAndFontSize()
        Dim before As String() = Nothing
        Dim after As String() = Nothing
        ProgramFixture.Run(
            Sub()
                openFillIn()
                Dim settings = Tool.UserSettings
                ' The original detail levels are kept so the Sub can set them back. The settings
                ' otherwise carry over to later tests.
                Dim descriptionLevel As Integer = Main.ribbonComboBoxFillinDescription.SelectedIndex
                Dim notesLevel As Integer = Main.ribbonComboBoxFillinNotes.SelectedIndex
                ' Both levels are set to 0 first, giving a known baseline for the settings read
                ' next.
                Main.ribbonComboBoxFillinDescription.SelectedIndex = 0
                Main.ribbonComboBoxFillinNotes.SelectedIndex = 0
                before = {settings.DescriptionIntensity, settings.NotesIntensity, settings.DescriptionFontSize, settings.NotesFontSize}
                ' The stored intensity is the selected index as text, so indexes 1 and 2 give "1"
                ' and "2".
                Main.ribbonComboBoxFillinDescription.SelectedIndex = 1
                Main.ribbonComboBoxFillinNotes.SelectedIndex = 2
                ' The font sizes move in opposite directions. The assertions check only that each
                ' size changed, and the next two calls undo them.
                MainWindowModule.NotesDescFontSizes.changeFontSizeByButton(Main.ribbonButtonFillinDescFontSmaller)
                MainWindowModule.NotesDescFontSizes.changeFontSizeByButton(Main.ribbonButtonFillinNotesFontBigger)
                after = {settings.DescriptionIntensity, settings.NotesIntensity, settings.DescriptionFontSize, settings.NotesFontSize}
                MainWindowModule.NotesDescFontSizes.changeFontSizeByButton(Main.ribbonButtonFillinDescFontBigger)
                MainWindowModule.NotesDescFontSizes.changeFontSizeByButton(Main.ribbonButtonFillinNotesFontSmaller)
                Main.ribbonComboBoxFillinDescription.SelectedIndex = descriptionLevel
                Main.ribbonComboBoxFillinNotes.SelectedIndex = notesLevel
            End Sub)
        Assert.Equal("1", after(0))
        Assert.Equal("2", after(1))
        Assert.NotEqual(before(2), after(2))
        Assert.NotEqual(before(3), after(3))
    End Sub

    ''' <summary>Split screen, the expanded pane and the notes toolbar side.</summary>
    <Fact>
    Public Sub SwitchesSplitScreenExpandedPaneAndToolbarSide()
        Dim states As New List(Of String)
        ProgramFixture.Run(
            Sub()
                openFillIn()
                Dim content = Main.FillinContent
                Main.ribbonToggleButtonFillinShowSplitScreen.Pressed = True
                ' Showing split screen sets the setting and the container's visibility. It also
                ' puts a second NoteStrengths control for P001 into the second pane.
                states.Add(Tool.UserSettings.ShowSplitScreen & " " & content.SplitContainerForFillIn.Visible & " " & (content.PicInfoNotesPaneSecond.Controls("SQ.X.P001;NoteStrengths") IsNot Nothing))
                Main.ribbonToggleButtonFillinShowSplitScreen.Pressed = False
                states.Add(Tool.UserSettings.ShowSplitScreen & " " & content.SplitContainerForFillIn.Visible)
                Dim left As Integer = content.PicFillIn.Left
                ' The first call expands the pane, moving its left edge further left. The second
                ' call brings FillInExpanded back to False and the edge back to its old value.
                MainWindowModule.FillInGui.expandFillInToLeft(True)
                states.Add(Tool.UserSettings.FillInExpanded & " " & (content.PicFillIn.Left < left))
                MainWindowModule.FillInGui.expandFillInToLeft(True)
                states.Add(Tool.UserSettings.FillInExpanded & " " & (content.PicFillIn.Left = left))
                ' The alignment argument is stored as the setting, "False" then "True".
                MainWindowModule.MainWindowGui.changeToolBarAlignment(False)
                states.Add(Tool.UserSettings.NotesToolBarMenuAlignment)
                MainWindowModule.MainWindowGui.changeToolBarAlignment(True)
                states.Add(Tool.UserSettings.NotesToolBarMenuAlignment)
            End Sub)
        Assert.Equal(New String() {"True True True", "False False", "True True", "False True", "False", "True"}, states)
    End Sub

    ''' <summary>The second-screen window shows the current process's descriptions, split or not.</summary>
    <Fact>
    Public Sub ShowsDescriptionsOnASecondScreenWindow()
        Dim shown As New List(Of String)
        ProgramFixture.Run(
            Sub()
                openFillIn()
                ' Pressing the toggle creates the second-screen window. Unpressing it in Finally
                ' leaves SecondWindow as Nothing, which the last entry checks.
                Main.ribbonToggleButtonShowSecondScreen.Pressed = True
                Try
                    Dim second As SecondScreenWindow = Main.SecondWindow
                    Assert.NotNull(second)
                    second.toolStripButtonNoSplit.PerformClick()
                    shown.Add(second.Visible & " " & second.SplitShown & " " & second.toolStripLabelProcessName.Text)
                    second.toolStripButtonHorizontalSplit.PerformClick()
                    shown.Add(second.SplitShown & " " & Tool.UserSettings.SecondScreenSplitMode)
                    ' Moving to the next process updates the second window's process label with no
                    ' call on that window.
                    MainWindowModule.goToNextProcess()
                    shown.Add(second.toolStripLabelProcessName.Text)
                    second.toolStripButtonNoSplit.PerformClick()
                    shown.Add(second.SplitShown & " " & Tool.UserSettings.SecondScreenSplitMode)
                Finally
                    Main.ribbonToggleButtonShowSecondScreen.Pressed = False
                End Try
                shown.Add(CStr(Main.SecondWindow Is Nothing))
            End Sub)
        Assert.Equal("True False REQ.1 Requirements Elicitation", shown(0))
        Assert.StartsWith("True ", shown(1))
        Assert.Equal("REQ.2 Requirements Analysis", shown(2))
        Assert.StartsWith("False ", shown(3))
        Assert.Equal("True", shown(4))
    End Sub

    ''' <summary>The search lists the hits in this process, then in all processes.</summary>
    <Fact>
    Public Sub SearchesThisProcessOrAll()
        Dim found As New List(Of String)
        ProgramFixture.Run(
            Sub()
                openFillIn()
                ' Ctrl+F goes through the main window's key handling. The first recorded value
                ' checks that the search tab is selected.
                pressKey(Main, Keys.Control Or Keys.F)
                Main.CheckBoxPAM.Checked = True
                Main.CheckBoxNotes.Checked = True
                Main.RadioButtonThisProcess.Checked = True
                Main.SearchBox.Text = "stakeholder"
                ' Enter in the search box starts the search. Hit counts are read from the findings
                ' grid.
                pressKey(Main.SearchBox, Keys.Enter)
                found.Add(CStr(Main.C1DockingTab1.SelectedTab Is Main.C1DockingTabPageSearch))
                found.Add(Main.SearchInfoLabel.Text)
                found.Add(CStr(Main.C1FlexGridFindings.Rows.Count))
                ' Switching the scope radio button runs the search again without another Enter.
                ' All processes must list more rows than this process did.
                Main.RadioButtonAllProcesses.Checked = True
                found.Add(Main.SearchInfoLabel.Text)
                found.Add(CStr(Main.C1FlexGridFindings.Rows.Count))
                Main.RadioButtonThisProcess.Checked = True
            End Sub)
        Assert.Equal("True", found(0))
        Assert.NotEqual("0", found(2))
        Assert.True(CInt(found(4)) > CInt(found(2)), String.Join(" | ", found))
    End Sub

    ''' <summary>With the licence flag, boilerplates typed into the list are written to the boilerplate file; one dragged into an empty note is saved with it, a file is refused; the list goes to the clipboard and comes back from it.</summary>
    <Fact>
    Public Sub ManagesBoilerplateTextBlocks()
        Dim listFile As String = tempFile("boilerplates.bmq")
        ' The list file is deleted so the boilerplate list starts empty. The temp folder already
        ' exists because tempFile creates it.
        File.Delete(listFile)
        Dim previousPath As String = Nothing
        Dim saved As List(Of String) = Nothing
        Dim reloaded As List(Of String) = Nothing
        Dim note As String = Nothing
        ' This drag is built outside the Sub so its Effect can be asserted afterwards. The Effect
        ' starts as None, and the note's drag-enter handling must leave it None.
        Dim fileDrag As New DragEventArgs(New DataObject(DataFormats.FileDrop, {listFile}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        ProgramFixture.RunAnswering({"OK", "Yes"},
            Sub()
                previousPath = Tool.UserSettings.BoilerPlatesPath
                Try
                    ' The licence flag is forced on. initFeatures in Finally resets the flags so
                    ' later tests see the normal features.
                    ActivationFeatures.FeatureCanUseBoilerPlatesDocList = True
                    Tool.UserSettings.BoilerPlatesPath = listFile
                    ' The toolbox is rebuilt after the path changes, so it works on the new list
                    ' file.
                    Main.initializeNewToolBoxBoilerplates(True)
                    openFillIn()
                    Main.C1DockingTab1.SelectedTab = Main.C1DockingTabPageboilerplates
                    Dim box = MainWindowModule.ToolBoxDocListBoilerPlatesForC1DockingTab
                    Dim grid = CType(box.Controls.Find("flexGridBoilerPlates", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
                    ' The row count is re-read for each edit. Each committed edit appends an
                    ' entry, so the second text goes into the new last row.
                    editCell(grid, grid.Rows.Count - 1, 1, "Interviews confirmed the practice.")
                    editCell(grid, grid.Rows.Count - 1, 1, "Work products were shown.")
                    ' Reading the file straight back shows that each edit was written to it, in
                    ' typing order.
                    saved = Tool.getBoilerPlates(listFile).BoilerPlatesList.Select(Function(b) b.Text).ToList()
                    ' As at the next start, the list comes from the file with its rich text.
                    Tool.loadBoilerPlates()
                    MainWindowModule.loadBoilerPlates()
                    Dim target As Control = paneControl("SQ.X.P001;NoteStrengths")
                    ' Focus goes to the note, and pending messages are processed, before the drop
                    ' is sent.
                    target.Focus()
                    Application.DoEvents()
                    Dim onDragDrop As MethodInfo = GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance)
                    ' Cell (0, 2) of the list grid is the dropped text. The stored note must then
                    ' contain the first boilerplate, so the drop itself stores the note.
                    onDragDrop.Invoke(target, {New DragEventArgs(New DataObject(DataFormats.Text, grid(0, 2)), 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move)})
                    note = Tool.GetProcessUserValue("NoteStrengths", "SQ.X.P001")
                    ' A file dragged over the note is refused, as the drop inserts text.
                    GetType(Control).GetMethod("OnDragEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {fileDrag})
                    box.CopyToClipboardStripMenuItem.PerformClick()
                    box.DeleteListToolStripMenuItem.PerformClick()
                    ' Copy, delete and load run in that order, so the reloaded list can only have
                    ' come from the clipboard. It must equal the list read from the file.
                    box.LoadFromClipboardStripMenuItem.PerformClick()
                    reloaded = box.BoilerPlateList.Select(Function(b) b.Text).ToList()
                Finally
                    Tool.UserSettings.BoilerPlatesPath = previousPath
                    ActivationFeatures.initFeatures()
                    ' The toolbox is updated after the flags are reset, so it matches the restored
                    ' features.
                    Main.updateNewToolBoxBoilerplates(False)
                End Try
            End Sub)
        Assert.Equal(New String() {"Interviews confirmed the practice.", "Work products were shown."}, saved)
        Assert.Contains("Interviews confirmed the practice.", note)
        Assert.Equal(DragDropEffects.None, fileDrag.Effect)
        Assert.Equal(saved, reloaded)
    End Sub

    ''' <summary>With the licence flag, a document typed into the list is stored with the assessment, its broken link is repaired from the assessment's folder, and the list exports and imports.</summary>
    <Fact>
    Public Sub ManagesTheDocumentListAndRepairsLinks()
        ' The temp folder is taken from tempFile. The assessment copy, the moved document and the
        ' exported list therefore all sit in one folder.
        Dim folder As String = Path.GetDirectoryName(tempFile("x"))
        Dim assessmentFile As String = demoCopy("doclist." & "ass")
        Dim moved As String = Path.Combine(folder, "Minutes.txt")
        ' Minutes.txt sits beside the assessment copy, which is the folder the repair searches.
        File.WriteAllText(moved, "minutes")
        Dim listFile As String = tempFile("documents.xml")
        File.Delete(listFile)
        Dim stored As New List(Of String)
        ProgramFixture.Run(
            Sub()
                Try
                    ActivationFeatures.FeatureCanUseBoilerPlatesDocList = True
                    Main.initializeNewToolBoxBoilerplates(True)
                    Main.ribbonMain.SelectedTab = Main.ribbonTabStep1
                    ' The assessment is loaded directly, not through openFillIn. The demo's two
                    ' documents come before the new one, giving "plan2,spec1,minutes".
                    Tool.LoadAssessment(assessmentFile)
                    Main.ribbonMain.SelectedTab = Main.ribbonTabStep2
                    Main.C1DockingTab1.SelectedTab = Main.C1DockingTabPageboilerplates
                    Dim box = MainWindowModule.ToolBoxDocListBoilerPlatesForC1DockingTab
                    Dim grid = CType(box.Controls.Find("flexGridDocList", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
                    Dim row As Integer = grid.Rows.Count - 1
                    ' Column 1 takes the document id and column 2 the link. The link points to a
                    ' path that does not exist.
                    editCell(grid, row, 1, "minutes")
                    editCell(grid, row, 2, "/no/longer/here/Minutes.txt")
                    Dim entries = Tool.Assessment.UserData.DocumentList.DocumentListEntries
                    stored.Add(String.Join(",", entries.Select(Function(d) d.DocId)))
                    stored.Add(entries.Last().Link)
                    ' The repair replaces the broken link with the file of the same name in the
                    ' assessment's folder. That file is the one written above.
                    box.RepairBrokenLinksToolStripMenuItem.PerformClick()
                    stored.Add(Tool.Assessment.UserData.DocumentList.DocumentListEntries.Last().Link)
                    ' The list is exported to XML and read back. The new entry must come last as
                    ' "minutes=" plus the repaired path.
                    Tool.saveDocumentList(Tool.Assessment.UserData.DocumentList.DocumentListEntries, listFile)
                    stored.Add(String.Join(",", Tool.getDocumentList(listFile).Select(Function(d) d.DocId & "=" & d.Link)))
                Finally
                    ActivationFeatures.initFeatures()
                    Main.updateNewToolBoxBoilerplates(False)
                End Try
            End Sub)
        Assert.Equal("plan2,spec1,minutes", stored(0))
        Assert.Equal("/no/longer/here/Minutes.txt", stored(1))
        Assert.Equal(moved, stored(2))
        Assert.EndsWith(",minutes=" & moved, stored(3))
    End Sub

    ''' <summary>With the licence flag, an automatic merge of the demo assessment brings its ratings in, combines its notes with the current ones and lists every process it merged.</summary>
    <Fact>
    Public Sub MergesAnotherAssessmentIntoThisOne()
        Dim other As String = demoCopy("merge.ass")
        Dim listed As Merging.MergeResults.MergeResult = Nothing
        Dim merged As String() = Nothing
        ProgramFixture.Run(
            Sub()
                Try
                    ActivationFeatures.FeatureCanMergeFiles = True
                    openFillIn()
                    ' Own text is saved before the merge, so combined notes must keep it alongside
                    ' the demo's note text.
                    Dim note = CType(paneControl("SQ.X.P001;NoteStrengths"), TorrelioTextbox.hmstextbox)
                    note.Text = "Own findings"
                    Tool.saveRTFUserValue(note, EventArgs.Empty)
                    mergeChoices(other, True, Merging.MergeOptions.Priorities.CurrentQuestionnaire)
                    ' CombineNotes is set after mergeChoices, which sets it False.
                    Tool.UserSettings.Merging.CombineNotes = True
                    listed = merge()
                    ' P003's rating is read with its process id because P001 stays current. The
                    ' demo supplies "1" for that practice.
                    merged = {Tool.GetUserValue("RatingBPs", "SQ.X.P003", "SQ.X.P003.BP01"), Tool.GetProcessUserValue("NoteStrengths", "SQ.X.P001")}
                Finally
                    ActivationFeatures.initFeatures()
                End Try
            End Sub)
        Assert.Equal("1", merged(0))
        Assert.Contains("Own findings", merged(1))
        Assert.Contains("Requirements", merged(1))
        Assert.NotNull(listed)
        ' The result lists every merged process by id, in order P001 to P004. The overview counts
        ' four processes from the merge file.
        Assert.Equal(New String() {"SQ.X.P001", "SQ.X.P002", "SQ.X.P003", "SQ.X.P004"}, listed.ProcessDetails.Keys.ToArray())
        Assert.Equal(4, listed.OverviewProcesses.AmountOfMergeFile)
    End Sub

#End Region

#Region "Rules the jobs rest on"

    ''' <summary>The attribute rating is the weighted mean of the rated practices; clicking a chosen step again takes the rating back.</summary>
    <Fact>
    Public Sub PracticeRatingsMakeTheAttributeRating()
        Dim ratings As String() = ProgramFixture.Run(
            Function()
                openFillIn()
                Dim result As New List(Of String)
                ' Steps 3 and 1 on the two practices give the attribute 66.
                rate("SQ.X.P001.BP01;RatingBPs", 3)
                rate("SQ.X.P001.BP02;RatingBPs", 1)
                result.Add(userValue("ratingPercentPractice", "CD.PA01"))
                ' Clicking BP02's chosen step again stores "-1" for it. The attribute falls back
                ' to 100, from BP01 alone.
                rate("SQ.X.P001.BP02;RatingBPs", 1)
                result.Add(userValue("RatingBPs", "SQ.X.P001.BP02") & " " & userValue("ratingPercentPractice", "CD.PA01"))
                ' Taking back BP01 leaves no rated practice. The attribute becomes empty and the
                ' slider shows "?".
                rate("SQ.X.P001.BP01;RatingBPs", 3)
                result.Add(userValue("ratingPercentPractice", "CD.PA01") & " " & slider("SL01").Percentage)
                Return result.ToArray()
            End Function)
        Assert.Equal(New String() {"66", "-1 100", " ?"}, ratings)
    End Sub

    ''' <summary>Marking a rated process not applicable asks first: Cancel keeps the ratings and the box unticked, OK deletes them.</summary>
    <Fact>
    Public Sub NotApplicableAsksBeforeDeletingTheRatings()
        Dim states As New List(Of String)
        ProgramFixture.Run(
            Sub()
                openFillIn()
                ' The rating is made in its own Run so that the next Run's answers apply only to
                ' the Not applicable question.
                rate("SQ.X.P001.BP01;RatingBPs", 3)
            End Sub)
        ' With no type given, asked is an Object. It is later passed to Assert.Single as the
        ' recorded dialog list.
        Dim asked = Nothing
        ProgramFixture.RunAnswering({"Cancel"},
            Sub()
                ' Cancel keeps the box unticked, the mark empty and the attribute at 100, giving
                ' "False  100".
                asked = ProgramFixture.DialogsDuring(Sub() Main.FillinContent.CheckBoxNotApplicable.Checked = True)
                states.Add(Main.FillinContent.CheckBoxNotApplicable.Checked & " " & Tool.GetProcessUserValue("NotApplicable", "SQ.X.P001") & " " & userValue("ratingPercentPractice", "CD.PA01"))
            End Sub)
        ProgramFixture.RunAnswering({"OK"},
            Sub()
                ' OK stores the mark "1" and empties the attribute. BP01 goes back to "-1".
                Main.FillinContent.CheckBoxNotApplicable.Checked = True
                states.Add(Main.FillinContent.CheckBoxNotApplicable.Checked & " " & Tool.GetProcessUserValue("NotApplicable", "SQ.X.P001") & " " & userValue("ratingPercentPractice", "CD.PA01") & " " & userValue("RatingBPs", "SQ.X.P001.BP01"))
            End Sub)
        Assert.Single(asked)
        Assert.Equal(New String() {"False  100", "True 1  -1"}, states)
    End Sub

    ''' <summary>With values appended to the current process, the priority decides which side keeps a value both hold; the result lists it as taken from the current assessment.</summary>
    <Fact>
    Public Sub MergePriorityDecidesWhichValueIsKept()
        Dim other As String = demoCopy("priority.ass")
        Dim kept As New List(Of String)
        Dim listed As Merging.MergeResults.MergeResult = Nothing
        Dim storedPriority As String = Nothing
        ProgramFixture.Run(
            Sub()
                Try
                    ActivationFeatures.FeatureCanMergeFiles = True
                    openFillIn()
                    ' Step 1 on BP01 in the current assessment gives both sides a value for that
                    ' practice.
                    rate("SQ.X.P001.BP01;RatingBPs", 1)
                    mergeChoices(other, True, Merging.MergeOptions.Priorities.CurrentQuestionnaire)
                    listed = merge()
                    ' With the current priority, BP01 keeps its own "1". BP02, rated only in the
                    ' demo, takes "3".
                    kept.Add(Tool.GetUserValue("RatingBPs", "SQ.X.P001", "SQ.X.P001.BP01") & " " & Tool.GetUserValue("RatingBPs", "SQ.X.P001", "SQ.X.P001.BP02"))
                    ' Merging again with the imported priority lets the demo's "3" replace BP01's
                    ' value.
                    mergeChoices(other, True, Merging.MergeOptions.Priorities.ImportedQuestionnaire)
                    merge()
                    kept.Add(Tool.GetUserValue("RatingBPs", "SQ.X.P001", "SQ.X.P001.BP01"))
                    ' The settings are loaded afresh, so the check covers the priority as stored,
                    ' not the object held in memory.
                    storedPriority = Tool.LoadUserSettings().Merging.PriorityAutoMerge
                Finally
                    ActivationFeatures.initFeatures()
                End Try
            End Sub)
        Assert.Equal(New String() {"1 3", "3"}, kept)
        ' The dialog stored its priority, and the settings read it back at the next start.
        Assert.Equal(Merging.MergeOptions.Priorities.ImportedQuestionnaire.ToString(), storedPriority)
        ' P001 held current values that were kept, so its count is above 0. P002 had none, so its
        ' count is 0.
        Assert.True(listed.ProcessDetails("SQ.X.P001").MergedRatings.AffectedFromCurrentQuest > 0)
        Assert.Equal(0, listed.ProcessDetails("SQ.X.P002").MergedRatings.AffectedFromCurrentQuest)
    End Sub

    ''' <summary>A term found nowhere lists no hits and says so.</summary>
    <Fact>
    Public Sub SearchWithoutHitsListsNothing()
        Dim found As String() = ProgramFixture.Run(
            Function()
                openFillIn()
                Main.CheckBoxPAM.Checked = True
                Main.RadioButtonAllProcesses.Checked = True
                ' The search runs over all processes for a word that appears nowhere. The info
                ' label starts with 0 and the findings grid has no rows.
                Main.SearchBox.Text = "xylophone"
                pressKey(Main.SearchBox, Keys.Enter)
                Dim result = {Main.SearchInfoLabel.Text, CStr(Main.C1FlexGridFindings.Rows.Count)}
                Main.RadioButtonThisProcess.Checked = True
                Return result
            End Function)
        Assert.StartsWith("0", found(0))
        Assert.Equal("0", found(1))
    End Sub

    ''' <summary>The spell check reports each word missing from the dictionary; Ignore all skips its later occurrences.</summary>
    <Fact>
    Public Sub SpellCheckReportsEachUnknownWordOnceWithIgnoreAll()
        Dim reported As New List(Of String)
        ' Idle fires repeatedly while the spell dialog waits. A word is recorded only when it
        ' differs from the last one recorded, so one dialog showing stays one entry.
        Dim watch As EventHandler = Sub(sender, e)
                                        Dim shown = Application.OpenForms.OfType(Of frm_hmsspelledit)().FirstOrDefault(Function(f) f.Visible)
                                        ' The filter drops only a word that repeats the one just
                                        ' before it. The expected list therefore shows that Ignore
                                        ' all skipped the second "requirments".
                                        If shown IsNot Nothing AndAlso (reported.Count = 0 OrElse reported.Last() <> shown.edit_error.Text) Then reported.Add(shown.edit_error.Text)
                                    End Sub
        ProgramFixture.RunAnswering({"Ignore all"},
            Sub()
                openFillIn()
                ' The text is set without saving, so the spell check runs on the box's current
                ' text.
                CType(paneControl("SQ.X.P001;NoteWeakness"), TorrelioTextbox.hmstextbox).Text = "The requirments were revewed, the requirments agreed"
                AddHandler Application.Idle, watch
                Try
                    MainWindowModule.checkSpelling()
                Finally
                    ' The Idle handler is removed even if the check throws, so it cannot record
                    ' words during later tests.
                    RemoveHandler Application.Idle, watch
                End Try
            End Sub)
        Assert.Equal(New String() {"requirments", "revewed"}, reported)
    End Sub

    ''' <summary>The pane's word wrap keeps the text's order and its hyphens: words before an overlong word stay before its pieces, and a hyphenated word split over the lines keeps its hyphen and the space after it.</summary>
    <Fact>
    Public Sub WrappedPaneTextKeepsItsOrderAndHyphens()
        Dim lines As New List(Of String)
        Dim overlong As New String("x"c, 40)
        ProgramFixture.Run(
            Sub()
                Using font As New Font(FontFamily.GenericMonospace, 10), picture As New Bitmap(10, 10), g As Graphics = Graphics.FromImage(picture)
                    ' The line width is that of 20 monospace "a" characters. The 40-character word
                    ' cannot fit and must be split into pieces.
                    Dim lineWidth As Integer = CInt(MainWindowModule.measureStringSize(New String("a"c, 20), font, picture, g).Width)
                    For Each text As String In {"one two " & overlong & " three", New String("a"c, 16) & " Multi-level next"}
                        For Each line As Object In MainWindowModule.PicBoxDrawing.wrapString(text, lineWidth, font, picture, g)
                            ' Lines are trimmed so the checks do not depend on the spaces the wrap
                            ' keeps at line ends.
                            lines.Add(CStr(line).Trim())
                        Next
                    Next
                End Using
            End Sub)
        Assert.Equal("one two", lines(0))
        ' All spaces are removed before comparing. The check therefore proves that no characters
        ' were lost and that the order, including the overlong word's pieces, was kept.
        Assert.Equal("onetwo" & overlong & "three" & New String("a"c, 16) & "Multi-levelnext", String.Concat(lines).Replace(" ", ""))
        ' The last two lines show the hyphenated word "Multi-level" and "next" kept together on
        ' the line after the 16 "a" characters.
        Assert.Equal(New String() {New String("a"c, 16), "Multi-level next"}, lines.Skip(lines.Count - 2))
    End Sub

#End Region

End Class
