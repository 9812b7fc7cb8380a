Imports System.Reflection
Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports Microsoft.Win32
Imports Torrelio.Activation
Imports Torrelio.QuestTool

''' <summary>
''' Step 1, Prepare, on the sample questionnaire: processes SQ.X.P001 to
''' SQ.X.P004 in this reference order, general questions GQAboutassessment.GQ and GQOrganisation.GQ,
''' capability levels 1 and 2. A user's action is given to the program as it comes from the
''' control: the grid's AfterEdit after a cell was changed, a ribbon button's click, a combo box's
''' selection, a control's Click or LostFocus.
''' </summary>
<Collection("Program")>
Public Class PrepareTests

    ''' <summary>
    ''' The shared window from the fixture, cast to MainWindow; DirectCast throws rather than
    ''' returning Nothing if the window is of another type. Every test reaches the program's
    ''' controls through this property.
    ''' </summary>
    Private Shared ReadOnly Property Main As MainWindow
        Get
            Return DirectCast(ProgramFixture.Window, MainWindow)
        End Get
    End Property

    ''' <summary>
    ''' The operator the program itself uses. Tests read and write stored process values through it,
    ''' so they check what is kept as well as what the grid displays.
    ''' </summary>
    Private Shared ReadOnly Property Tool As IQuestToolOperator
        Get
            Return MainWindowModule.AssessmentTool
        End Get
    End Property

    ''' <summary>
    ''' The Prepare grid of all processes. As these tests use it, row 0 is the header row, column 0
    ''' holds the check box, column 1 the name, column 2 the target level, column 3 the process id
    ''' and column 6 the number of instances.
    ''' </summary>
    Private Shared ReadOnly Property AllGrid As C1FlexGrid
        Get
            Return Main.PrepareContent.FlexGridAllPrepare
        End Get
    End Property

#Region "User actions"
    ''' <summary>A new assessment of the sample questionnaire, assessed up to level 2.</summary>
    Private Shared Sub NewAssessment()
        ' Replaces any current assessment, so each test starts from the sample questionnaire in
        ' its reference order. Level "2" is then selected explicitly because the highest level is
        ' a user setting that other tests change.
        MainWindowModule.FileHandling.LoadNewAssessment()
        UserSelects(Main.ribbonComboBoxPrepareHighestCapabilityLevel, "2")
    End Sub

    ''' <summary>
    ''' A linear scan from row 0, header included, comparing column 3 as a string. It returns the
    ''' first matching row, or -1 when no row has the id. Callers pass the result straight on, so
    ''' the id must exist.
    ''' </summary>
    Private Shared Function RowOf(grid As C1FlexGrid, id As String) As Integer
        For r As Integer = 0 To grid.Rows.Count - 1
            If CStr(grid(r, 3)) = id Then Return r
        Next
        Return -1
    End Function

    ''' <summary>The user changes a cell (check box, or a value picked from its list): the grid raises AfterEdit.</summary>
    Private Shared Sub UserEdits(grid As C1FlexGrid, row As Integer, col As Integer, value As Object)
        ' Selecting the cell first makes it the current cell, as it would be after a real click.
        grid.Select(row, col)
        ' A check-box value is set as the cell's check state through SetCellCheck. Any other
        ' value, such as "CL 1" or "(2)", is written as the cell's data.
        If TypeOf value Is CheckEnum Then grid.SetCellCheck(row, col, CType(value, CheckEnum)) Else grid(row, col) = value
        ' Writing a cell from code raises no AfterEdit, so the handler delegate is read by
        ' reflection from the private AfterEditEvent field of C1FlexGridBase. The program must
        ' already have attached a handler; otherwise the field holds Nothing.
        Dim afterEdit = CType(GetType(C1FlexGridBase).GetField("AfterEditEvent", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(grid), EventHandler(Of RowColEventArgs))
        ' The row and column in the arguments tell the handler which cell changed.
        afterEdit.Invoke(grid, New RowColEventArgs(row, col))
    End Sub

    ''' <summary>The user clicks a row of a prepare grid.</summary>
    Private Shared Sub UserClicksRow(grid As C1FlexGrid, id As String)
        ' Selects the name column of the row holding the id, then raises Click through the grid's
        ' protected OnClick so the program's click handlers run.
        grid.Select(RowOf(grid, id), 1)
        Raise(grid, "OnClick")
    End Sub

    Private Shared Sub UserClicks(button As RibbonButton)
        ' Invokes the ribbon button's non-public PerformUserClick by reflection, so the click goes
        ' through the same path as one made by the user.
        GetType(RibbonButton).GetMethod("PerformUserClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, Nothing)
    End Sub

    Private Shared Sub UserPresses(button As RibbonToggleButton)
        ' Clicks only when the button is not already pressed, so it always leaves the button
        ' pressed. The Finally blocks use this to return a toggle to its default whatever state
        ' the test left it in.
        If Not button.Pressed Then UserClicks(button)
    End Sub

    Private Shared Sub UserSelects(combo As RibbonComboBox, name As String)
        ' Finds the item by the given string and makes it the selection. The tests rely on this
        ' assignment running the program's selection handling, as a user's pick would.
        combo.SelectedIndex = combo.Items.IndexOf(name)
    End Sub

    Private Shared Sub Raise(c As Control, onEvent As String, Optional e As EventArgs = Nothing)
        ' Finds the protected On<Event> method of Control whose single parameter matches e's
        ' runtime type; without e, EventArgs.Empty is used, so the (EventArgs) overload is found.
        ' For example, "OnMouseMove" with MouseEventArgs resolves to OnMouseMove(MouseEventArgs).
        ' Invoking that MethodInfo on c dispatches virtually, so any override in the derived
        ' control runs.
        GetType(Control).GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {If(e, EventArgs.Empty).GetType()}, Nothing).Invoke(c, {If(e, EventArgs.Empty)})
    End Sub

    Private Shared Function Order(id As String) As String
        ' The process's stored position as a string. Positions start at "1" for the first process
        ' after the header row.
        Return Tool.GetProcessUserValue("assessedOrder", id)
    End Function

    Private Shared Function RegistryValue(key As String) As Object
        ' Opens the current user's subkey at RegistryName.Path read-only, and Using closes it once
        ' the value is read. The program must already have written the key, or OpenSubKey gives
        ' Nothing.
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryName.Path)
            Return k.GetValue(key)
        End Using
    End Function
#End Region

#Region "Jobs"
    ''' <summary>
    ''' Unchecking a process in column 0 must mark only that process as not assessed and remove it
    ''' from the processes to assess.
    ''' </summary>
    <Fact>
    Public Sub AnUncheckedProcessLeavesTheAssessment()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               UserEdits(AllGrid, RowOf(AllGrid, "SQ.X.P002"), 0, CheckEnum.Unchecked)
                               Assert.Equal("0", Tool.GetProcessUserValue("assessed", "SQ.X.P002"))
                               Assert.Equal("1", Tool.GetProcessUserValue("assessed", "SQ.X.P001"))
                               Assert.DoesNotContain("SQ.X.P002", Tool.AllProcessesToAssess.Values)
                               ' Of the four sample processes, one is unchecked, which leaves 3.
                               Assert.Equal(3, AssessmentConfiguration.SelectedProcessesAmount)
                               ' The header check box in row 0 reflects all rows together;
                               ' TSGrayed shows that only some of the rows are checked.
                               Assert.Equal(CheckEnum.TSGrayed, AllGrid.GetCellCheck(0, 0))
                           End Sub)
    End Sub

    <Fact>
    Public Sub TheTargetLevelOfAProcessIsStored()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               ' Picking "CL 1" in the list is stored as the number alone ("1").
                               ' Other processes keep showing the highest level, "CL 2".
                               UserEdits(AllGrid, RowOf(AllGrid, "SQ.X.P003"), 2, "CL 1")
                               Assert.Equal("1", Tool.GetProcessUserValue("CLmax", "SQ.X.P003"))
                               Assert.Equal("CL 1", AllGrid(RowOf(AllGrid, "SQ.X.P003"), 2))
                               Assert.Equal("CL 2", AllGrid(RowOf(AllGrid, "SQ.X.P001"), 2))
                           End Sub)
    End Sub

    <Fact>
    Public Sub ASecondInstanceIsAssessedAsAProcessOfItsOwn()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               ' Choosing "(2)" instances creates a second instance with the
                               ' suffix "a". Both ids store "2" instances, and the four sample
                               ' processes plus the instance make 5 sorted processes.
                               UserEdits(AllGrid, RowOf(AllGrid, "SQ.X.P001"), 6, "(2)")
                               Assert.Equal("2", Tool.GetProcessUserValue("instances", "SQ.X.P001"))
                               Assert.Equal("2", Tool.GetProcessUserValue("instances", "SQ.X.P001a"))
                               Assert.Equal(5, Tool.SortedProcesses.Count)
                               Assert.Contains("SQ.X.P001a", Tool.AllProcessesToAssess.Values)
                               Assert.Equal("(2)", AllGrid(RowOf(AllGrid, "SQ.X.P001a"), 6))
                           End Sub)
    End Sub

    <Fact>
    Public Sub TheHighestLevelAppliesToTheAssessment()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               ' The highest level is written to the registry, so Finally puts
                               ' back "2" for the tests that follow.
                               Try
                                   UserSelects(Main.ribbonComboBoxPrepareHighestCapabilityLevel, "1")
                                   Assert.Equal("1", Tool.UserSettings.MaxAssessedCapabilityLevel)
                                   Assert.Equal("1", Tool.Assessment.UserData.MaxCapabilityLevel)
                                   Assert.Equal("1", RegistryValue(RegistryName.KeyMaxCL))
                                   ' Row 0, the header row, shows the highest level as well as
                                   ' each process row.
                                   Assert.Equal("CL 1", AllGrid(0, 2))
                                   Assert.Equal("CL 1", AllGrid(RowOf(AllGrid, "SQ.X.P004"), 2))
                               Finally
                                   UserSelects(Main.ribbonComboBoxPrepareHighestCapabilityLevel, "2")
                               End Try
                           End Sub)
    End Sub

    <Fact>
    Public Sub HoverButtonsRibbonButtonsAndADropMoveAProcess()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               ' the pointer rests on REQ.2's name: its up button puts it first
                               Dim cell As Rectangle = AllGrid.GetCellRect(RowOf(AllGrid, "SQ.X.P002"), 1, False)
                               ' A spot 5 pixels into the name cell at half its height, in the
                               ' grid's client coordinates. The real pointer is moved to the same
                               ' spot on screen, so code reading Cursor.Position agrees with the
                               ' event's X and Y.
                               Dim spot As New Point(cell.X + 5, cell.Y + cell.Height \ 2)
                               Cursor.Position = AllGrid.PointToScreen(spot)
                               ' A mouse move over the row shows the grid's child button "BtnUp",
                               ' which the next lines find and click at (2,2) in the button's own
                               ' coordinates.
                               Raise(AllGrid, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, spot.X, spot.Y, 0))
                               Dim up = CType(AllGrid.Controls("BtnUp"), Button)
                               Assert.True(up.Visible)
                               Raise(up, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
                               ' The two processes swap positions, and grid row 1, the first row
                               ' below the header, now shows SQ.X.P002.
                               Assert.Equal({"2", "1"}, {Order("SQ.X.P001"), Order("SQ.X.P002")})
                               Assert.Equal("SQ.X.P002", AllGrid(1, 3))

                               ' the ribbon's down button moves the selected first process back
                               UserClicksRow(AllGrid, "SQ.X.P002")
                               ' The selected process is first, so the ribbon's up button is
                               ' disabled.
                               Assert.False(Main.ribbonButtonPrepareSortUp.Enabled)
                               UserClicks(Main.ribbonButtonPrepareSortDown)
                               Assert.Equal({"1", "2"}, {Order("SQ.X.P001"), Order("SQ.X.P002")})
                               ' AllProcessesToAssess is indexed by position, so position 2 is
                               ' SQ.X.P002 again.
                               Assert.Equal("SQ.X.P002", Tool.AllProcessesToAssess(2))

                               ' dropped on the first process from three rows below, MGT.1 goes second
                               UserClicksRow(AllGrid, "SQ.X.P004")
                               ' A text drag of "row" that allows Move, with its effect starting
                               ' at None. checkDragDropForFlex must set the effect to Move for the
                               ' drop to count.
                               Dim drag As New DragEventArgs(New DataObject(DataFormats.Text, "row"), 0, 0, 0, DragDropEffects.Move, DragDropEffects.None)
                               MainWindowModule.FlexGridGui.checkDragDropForFlex(AllGrid, drag)
                               Assert.Equal(DragDropEffects.Move, drag.Effect)
                               ' The target is the row of SQ.X.P001 and the source is RowSel, the
                               ' row of SQ.X.P004 selected just before. Starting from positions
                               ' 1,2,3,4, SQ.X.P004 takes position 2 and SQ.X.P002 and SQ.X.P003
                               ' shift down, giving 1,3,4,2.
                               MainWindowModule.FlexGridGui.doDragDropForFlex(RowOf(AllGrid, "SQ.X.P001"), AllGrid.RowSel, drag)
                               Assert.Equal({"1", "3", "4", "2"}, {Order("SQ.X.P001"), Order("SQ.X.P002"), Order("SQ.X.P003"), Order("SQ.X.P004")})
                               Assert.Equal("SQ.X.P004", AllGrid(2, 3))
                           End Sub)
    End Sub

    <Fact>
    Public Sub ResetOrderGoesBackToTheReferenceModel()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               UserClicksRow(AllGrid, "GQOrganisation.GQ")
                               ' GQOrganisation.GQ is last of six in the reference order, so five
                               ' clicks of the up button bring it to position 1.
                               For i As Integer = 1 To 5
                                   UserClicks(Main.ribbonButtonPrepareSortUp)
                               Next
                               UserClicksRow(AllGrid, "SQ.X.P002")
                               UserClicks(Main.ribbonButtonPrepareSortDown)
                               Assert.Equal("1", Order("GQOrganisation.GQ"))
                               ' Marks a general question as answered, so the test can show that
                               ' resetting the order clears the answer.
                               Tool.SaveProcessUserValue("GQAboutassessment.GQ", "answered", "1")

                               UserClicks(Main.ribbonButtonPrepareResetOrder)
                               ' The reference order: the four processes, then the two general
                               ' questions. Grid rows are i+1 because row 0 is the header.
                               Dim expected = {"SQ.X.P001", "SQ.X.P002", "SQ.X.P003", "SQ.X.P004", "GQAboutassessment.GQ", "GQOrganisation.GQ"}
                               For i As Integer = 0 To expected.Length - 1
                                   Assert.Equal(CStr(i + 1), Order(expected(i)))
                                   Assert.Equal(expected(i), AllGrid(i + 1, 3))
                               Next
                               Assert.Equal("0", Tool.GetProcessUserValue("answered", "GQAboutassessment.GQ"))
                           End Sub)
    End Sub

    <Fact>
    Public Sub TheRatingTypeIsKeptAsAUserSetting()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               Try
                                   ' Pressing Stepscale first makes the start state known.
                                   ' Clicking Checkbox then releases Stepscale, because the two
                                   ' buttons exclude each other.
                                   UserPresses(Main.ribbonToggleButtonPrepareStepcaleRating)
                                   UserClicks(Main.ribbonToggleButtonPrepareCheckboxRating)
                                   Assert.False(Main.ribbonToggleButtonPrepareStepcaleRating.Pressed)
                                   Assert.Equal(RegistryName.ValueCheckBox, Tool.UserSettings.RatingType)
                                   Assert.Equal(RegistryName.ValueCheckBox, RegistryValue(RegistryName.KeyRatingType))
                               Finally
                                   UserPresses(Main.ribbonToggleButtonPrepareStepcaleRating)
                               End Try
                               ' After the Finally block, the setting has followed the button back
                               ' to Stepscale.
                               Assert.Equal(RegistryName.ValueStepScale, Tool.UserSettings.RatingType)
                           End Sub)
    End Sub

    <Fact>
    Public Sub TheRatingCalculationIsKeptAsAUserSetting()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               Try
                                   ' Direct rating and rating with suggestions exclude each other
                                   ' in the same way as the rating types above.
                                   UserPresses(Main.ribbonToggleButtonPrepareDirectRating)
                                   UserClicks(Main.ribbonToggleButtonPrepareRatingSuggestion)
                                   Assert.False(Main.ribbonToggleButtonPrepareDirectRating.Pressed)
                                   Assert.Equal(RegistryName.ValueRatingWithSuggestions, Tool.UserSettings.RatingCalculation)
                                   Assert.Equal(RegistryName.ValueRatingWithSuggestions, RegistryValue(RegistryName.KeyRatingCalculation))
                                   ' A click on the pressed button keeps it pressed.
                                   UserClicks(Main.ribbonToggleButtonPrepareRatingSuggestion)
                                   Assert.True(Main.ribbonToggleButtonPrepareRatingSuggestion.Pressed)
                               Finally
                                   UserPresses(Main.ribbonToggleButtonPrepareDirectRating)
                               End Try
                               Assert.Equal(RegistryName.ValueDirectRating, Tool.UserSettings.RatingCalculation)
                           End Sub)
    End Sub

    <Fact>
    Public Sub TheAssessmentNoteIsKeptWhenTheBoxIsLeft()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               Dim box As TextBox = Main.txtAssessmentNote
                               ' The note box is empty for a new assessment. The text is stored
                               ' only when the box loses focus.
                               Raise(box, "OnGotFocus")
                               Assert.Equal("", box.Text)
                               box.Text = "Scope agreed with the sponsor"
                               Raise(box, "OnLostFocus")
                               Assert.Equal("Scope agreed with the sponsor", Tool.Assessment.UserData.AssessmentNote)
                           End Sub)
    End Sub

    <Fact>
    Public Sub TheContentLanguageChangesTheTexts()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               Try
                                   ' Selecting the language also switches the combo box on the
                                   ' Fill-in page and reloads the process names in the grid.
                                   UserSelects(Main.ribbonComboBoxPrepareAssessmentLanguage, "de-DE")
                                   Assert.Equal("de-DE", AssessmentConfiguration.CurrentAssessmentLanguageId)
                                   Assert.Equal("de-DE", Tool.Assessment.GlobalAssessmentSettings.StartingLanguage)
                                   Assert.Equal("de-DE", Main.ribbonComboBoxFillinAssessmentLanguage.SelectedItem.Name)
                                   Assert.StartsWith("REQ.1 Anforderungserhebung", CStr(AllGrid(RowOf(AllGrid, "SQ.X.P001"), 1)))
                               Finally
                                   ' Going back to "en-GB" is checked after the Finally block by
                                   ' the English name reappearing in the grid.
                                   UserSelects(Main.ribbonComboBoxPrepareAssessmentLanguage, "en-GB")
                               End Try
                               Assert.StartsWith("REQ.1 Requirements Elicitation", CStr(AllGrid(RowOf(AllGrid, "SQ.X.P001"), 1)))
                           End Sub)
    End Sub

    <Fact>
    Public Sub AProcessDescriptionAndItsPopupAreShown()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               ' Clicking a row shows that process's description in the picture
                               ' box pane.
                               UserClicksRow(AllGrid, "SQ.X.P002")
                               Dim pane As PictureBox = Main.PrepareContent.picDescription
                               Assert.Equal("SQ.X.P002", Tool.CurrentPreviewProcess.ProcessId)
                               Assert.True(pane.Visible)
                               ' The base practice ids in the pane are Label controls. First
                               ' throws if no label has that text.
                               Dim link As Label = pane.Controls.OfType(Of Label)().First(Function(l) l.Text = "REQ.2.BP1")
                               Raise(link, "OnClick")
                               ' Single requires exactly one open PopupForm. Closing it in Finally
                               ' keeps a later test from finding two.
                               Dim popup As PopupForm = Application.OpenForms.OfType(Of PopupForm)().Single()
                               Try
                                   Dim text As String = popup.Controls.OfType(Of RichTextBox)().Single().Text
                                   Assert.StartsWith("Base practice", text)
                                   Assert.Contains("A base practice is an activity", text)
                               Finally
                                   popup.Close()
                               End Try
                           End Sub)
    End Sub
#End Region

#Region "Rules"
    <Fact>
    Public Sub ResetOrderPutsAnInstanceRightAfterItsProcess()
        ProgramFixture.Run(Sub()
                               NewAssessment()
                               ' The second instance of SQ.X.P002 is SQ.X.P002a. After a move and
                               ' a reset, the instance must sit directly after its process, and
                               ' every process after it shifts down one position.
                               UserEdits(AllGrid, RowOf(AllGrid, "SQ.X.P002"), 6, "(2)")
                               UserClicksRow(AllGrid, "SQ.X.P004")
                               UserClicks(Main.ribbonButtonPrepareSortUp)
                               UserClicks(Main.ribbonButtonPrepareResetOrder)
                               Dim expected = {"SQ.X.P001", "SQ.X.P002", "SQ.X.P002a", "SQ.X.P003", "SQ.X.P004", "GQAboutassessment.GQ", "GQOrganisation.GQ"}
                               For i As Integer = 0 To expected.Length - 1
                                   Assert.Equal(CStr(i + 1), Order(expected(i)))
                               Next
                           End Sub)
    End Sub

    <Fact>
    Public Sub TheDemoShowsTheDescriptionsOfTheFirstThreeProcessesOnly()
        ' The pane is kept outside the lambdas so the later Run calls and the wait loop can check
        ' it.
        Dim pane As PictureBox = Nothing
        Try
            ProgramFixture.Run(Sub()
                                   NewAssessment()
                                   pane = Main.PrepareContent.picDescription
                                   ' With FeatureViewAllProcesses on, the fourth process shows its
                                   ' description and the hide timer is not started.
                                   ActivationFeatures.FeatureViewAllProcesses = True
                                   UserClicksRow(AllGrid, "SQ.X.P004")
                                   Assert.False(Main.TimerHidePicPrepare.Enabled)
                                   Assert.True(pane.Visible)
                               End Sub)
        Finally
            ' Finally reinitialises the features even when an assertion failed. The rest of the
            ' test shows that afterwards the demo limit applies again.
            ProgramFixture.Run(Sub() ActivationFeatures.initFeatures())
        End Try
        ProgramFixture.Run(Sub()
                               ' The third process is still within the limit, so no timer starts.
                               ' The fourth shows its pane at first, then the hide timer starts.
                               UserClicksRow(AllGrid, "SQ.X.P003")
                               Assert.False(Main.TimerHidePicPrepare.Enabled)
                               UserClicksRow(AllGrid, "SQ.X.P004")
                               Assert.True(pane.Visible)
                               Assert.True(Main.TimerHidePicPrepare.Enabled)
                           End Sub)
        Dim hidden As Boolean = False
        ' Waits up to 40 × 250 ms = 10 s for the timer to hide the pane. Each check goes through
        ' ProgramFixture.Run, like every other access to the window, and the waiting happens
        ' outside it.
        For i As Integer = 1 To 40
            Thread.Sleep(250)
            hidden = ProgramFixture.Run(Function() Not pane.Visible)
            If hidden Then Exit For
        Next
        Assert.True(hidden)
        ' Once the pane is hidden, the demo label is shown. Clicking the first process then shows
        ' the pane again and hides the label.
        Assert.True(ProgramFixture.Run(Function() Main.PrepareContent.lblDemoVersionPrepare.Visible))
        ProgramFixture.Run(Sub()
                               UserClicksRow(AllGrid, "SQ.X.P001")
                               Assert.True(pane.Visible)
                               Assert.False(Main.PrepareContent.lblDemoVersionPrepare.Visible)
                           End Sub)
    End Sub

    <Fact>
    Public Sub LevelsOutsideTheQuestionnairesRangeAreNotKept()
        ProgramFixture.Run(Sub()
                               ' A highest level saved for another questionnaire falls back to this one's highest.
                               Tool.UserSettings.MaxAssessedCapabilityLevel = "5"
                               MainWindowModule.FileHandling.LoadNewAssessment()
                               Assert.Equal("2", Main.ribbonComboBoxPrepareHighestCapabilityLevel.SelectedItem.Text)
                               Assert.Equal("2", Tool.UserSettings.MaxAssessedCapabilityLevel)
                               Assert.Equal("CL 2", AllGrid(0, 2))

                               ' A process's target level above a lowered highest level is dropped.
                               UserEdits(AllGrid, RowOf(AllGrid, "SQ.X.P003"), 2, "CL 2")
                               Assert.Equal("2", Tool.GetProcessUserValue("CLmax", "SQ.X.P003"))
                               Try
                                   ' Lowering the highest level to 1 clears the process's stored
                                   ' target of "2" to an empty string. The grid then shows the new
                                   ' highest level, "CL 1".
                                   UserSelects(Main.ribbonComboBoxPrepareHighestCapabilityLevel, "1")
                                   Assert.Equal("", Tool.GetProcessUserValue("CLmax", "SQ.X.P003"))
                                   Assert.Equal("CL 1", AllGrid(RowOf(AllGrid, "SQ.X.P003"), 2))
                               Finally
                                   UserSelects(Main.ribbonComboBoxPrepareHighestCapabilityLevel, "2")
                               End Try
                           End Sub)
    End Sub
#End Region

End Class
