' Lays out and refreshes the fill-in area of the main window. setSliders builds one rating slider
' control per configured slider and returns the width of the slider row, which
' setSliderDependendGui then uses to place the fill-in pane, navigation tabs, grids and headers.
' redefineFillIn and repaintFillInPane both hide the notes panes, let assTool lay out the process
' again and restore the scroll positions. When split screen is on, they call
' copyControlsForSplitScreen to mirror the first pane's controls onto the second pane. The class
' keeps the expanded flag, the highlight flag and the active pane references as state, reaches the
' window through MainWindow.FillinContent and reaches assessment data and user settings through
' assTool.
Imports Torrelio.QuestTool.UserControls
Imports Torrelio.QuestTool.TorrelioTextbox
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1.Win.C1Ribbon
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.GlobalSettings
Imports Torrelio.Activation

Namespace MainWindowDependent
''' <summary>
''' Holds the fill-in state that lasts between calls and works on the shared window controls rather
''' than on controls it owns; assTool provides the assessment, the user settings and the process
''' loading.
''' </summary>
Public Class FillInGui
    ''' <summary>
    ''' Set only by the constructor; redefineFillIn, repaintFillInPane and redefineSecondScreen do
    ''' nothing when it is Nothing, while the other members read it directly.
    ''' </summary>
    Private assTool As IQuestToolOperator

    ''' <summary>
    ''' The parameter is only read, so passing it ByRef has the same effect here as passing it
    ''' ByVal.
    ''' </summary>
    Public Sub New(ByRef assTool As IQuestToolOperator)
        Me.assTool = assTool
    End Sub

    ''' <summary>
    ''' Values matched against tempInt in fillAllSliders: 0 takes every process in
    ''' assTool.SortedProcesses, 1 takes the processes to assess whose id does not end in ".GQ".
    ''' </summary>
    Private Enum EnumFillAllSliders
        ReallyAll = 0
        Selected = 1
    End Enum

    Private MWGPanelTrackBarsFillInExpanded As Boolean = True

    ''' <summary>
    ''' Starts False; expandFillInToLeft flips it after each move, and setSliderDependendGui
    ''' compares its text form with the saved user setting to decide whether to expand during
    ''' layout.
    ''' </summary>
    Private MWGFillInExpanded As Boolean = False

    Public Property FillInExpanded() As Boolean
        Get
            Return MWGFillInExpanded
        End Get
        Set(ByVal value As Boolean)
            MWGFillInExpanded = value
        End Set
    End Property

    ''' <summary>
    ''' These initializers read MainWindow.FillinContent when the object is built, so the fill-in
    ''' content must exist before a FillInGui is created; by default they point at the first pane
    ''' and its scrollbar.
    ''' </summary>
    Private MWGActivePicInfoNotesPane As PictureBox = MainWindow.FillinContent.PicInfoNotesPane
    Private MWGActiveScrollBarPicInfoNotesPane As VScrollBar = MainWindow.FillinContent.ScrollbarInfoNotesPane

    Public Property ActivePicInfoNotesPane() As PictureBox
        Get
            Return MWGActivePicInfoNotesPane
        End Get
        Set(ByVal value As PictureBox)
            MWGActivePicInfoNotesPane = value
        End Set
    End Property

    Public Property ActiveScrollBarPicInfoNotesPane() As VScrollBar
        Get
            Return MWGActiveScrollBarPicInfoNotesPane
        End Get
        Set(ByVal value As VScrollBar)
            MWGActiveScrollBarPicInfoNotesPane = value
        End Set
    End Property

    ''' <summary>
    ''' True by default; redefineFillIn and repaintFillInPane set it False only while they move
    ''' focus onto the pane picture boxes, then set it back to True.
    ''' </summary>
    Private MWGHighliteCurrentSlider As Boolean = True
    Public Property HighliteCurrentSlider() As Boolean
        Get
            Return MWGHighliteCurrentSlider
        End Get
        Set(ByVal value As Boolean)
            MWGHighliteCurrentSlider = value
        End Set
    End Property

    ''' <summary>
    ''' Slides the fill-in picture box and its expand handle left by the purpose field width plus 13
    ''' pixels, widening the box by the same amount, or back right when already expanded. Afterwards
    ''' it flips the flag, rebuilds the layout through redefineFillIn and saves the new state both
    ''' in the user settings and through ChangedUserSetting.
    ''' </summary>
    Public Sub expandFillInToLeft(ByVal fastMove As Boolean)
        Dim speed As Integer = 6
        Dim z As Integer = 13
        ' Total distance to move; with a purpose field 400 pixels wide this is 413.
        Dim delta = MainWindow.FillinContent.PicPurposeField.Width + z
        ' Passes the state about to be entered, because the flag itself is flipped only after the
        ' move.
        MainWindowModule.ToolTipHandling.checkSuggestionInfoByChangingFillInExpanded(Not FillInExpanded)
        ' Collapsing must move right. A fast move does this by negating the distance and a slow
        ' move by negating the step, so in the loop delta stays positive and only the sign of
        ' speed sets the direction.
        If FillInExpanded Then
            If fastMove Then
                delta = delta * -1
            Else
                speed = speed * -1
            End If
        End If
        If fastMove Then
            ' Moving Left by delta and growing Width by the same delta keeps the right edge fixed:
            ' a positive delta moves left and widens, a negative delta moves right and narrows.
            MainWindow.FillinContent.pnlExpandFillIn.Left -= delta
            MainWindow.FillinContent.PicFillIn.Left -= delta
            MainWindow.FillinContent.PicFillIn.Width += delta
        Else
            ' Hide Fill In scroll bar during animation so that user cannot
            ' send mouse scroll events to it (messes up the animation).
            MainWindow.FillinContent.btnSplitContainerHelper.Visible = False
            MainWindow.FillinContent.ScrollbarInfoNotesPane.Visible = False
            MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Visible = False
            'repaint scrollbar only (Mono bug)
            MainWindow.FillinContent.ScrollbarInfoNotesPane.Parent.Refresh()
            MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Parent.Refresh()
            'animation
            Do
                ' Each step consumes the absolute step from delta, and the last step is cut to
                ' whatever remains. With delta 413 and step 6, 68 full steps leave 5, the step
                ' becomes 5 (or -5 when collapsing) and the next pass brings delta to 0, ending
                ' the loop.
                MainWindow.FillinContent.pnlExpandFillIn.Left -= speed
                MainWindow.FillinContent.PicFillIn.Left -= speed
                MainWindow.FillinContent.PicFillIn.Width += speed
                delta = delta - Math.Abs(speed)
                If delta < Math.Abs(speed) Then
                    If speed < 0 Then
                        speed = delta * -1
                    Else
                        speed = delta
                    End If
                End If
            Loop Until delta <= 0
            ' The scrollbars and the helper button return only after the loop has finished, so
            ' they are redrawn at their final place.
            MainWindow.FillinContent.ScrollbarInfoNotesPane.Visible = True
            MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Visible = True
            MainWindow.FillinContent.btnSplitContainerHelper.Visible = True
        End If

        ' The flag changes after the controls have moved, so redefineFillIn and the saved settings
        ' both see the new state.
        FillInExpanded = Not FillInExpanded
        MainWindow.FillinContent.picBoxExpandFillIn.Refresh()
        MainWindow.Refresh()

        ' The picture box width has changed, so redefineFillIn will usually find the pane width
        ' different from the process format width and lay the pane out again.
        Me.redefineFillIn()

        ' Stored as the text "True" or "False", which is the form setSliderDependendGui compares
        ' with the current flag.
        assTool.UserSettings.FillInExpanded = FillInExpanded.ToString
        ChangedUserSetting(RegistryName.KeyFillInExpanded, FillInExpanded.ToString)
    End Sub

    ''' <summary>
    ''' A maxCL of -1 hides every slider; otherwise sliders whose CapLevel exceeds maxCL are hidden
    ''' and the rest shown. For example, maxCL 2 hides level-3 sliders and shows levels 1 and 2.
    ''' Sliders with no control in pnlFillin are skipped.
    ''' </summary>
    Public Sub hideUnusedSliders(ByVal maxCL As Integer)
        Dim i As Integer
        Dim sliderCount As Integer = assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count
        For i = 0 To sliderCount - 1
            Dim mySlider As Slider = CType(assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider(i), Slider)
            ' The lookup is by control Name, which setSliders sets to the SliderId, and it yields
            ' Nothing when no such control exists.
            Dim sliderObject As SliderControl = CType(MainWindow.FillinContent.pnlFillin.Controls.Item(mySlider.SliderId), SliderControl)
            If Not sliderObject Is Nothing Then
                If maxCL = -1 Or mySlider.CapLevel > maxCL Then
                    sliderObject.Visible = False
                Else
                    sliderObject.Visible = True
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Gives capability-level-1 sliders captions specific to processId. It maps attribute ids to
    ''' level-1 slider ids, resets those sliders to their default language text and then applies
    ''' process-specific text where it exists. Any exception ends the method quietly, leaving the
    ''' sliders as far as they got.
    ''' </summary>
    Public Sub setOptionalSliderText(ByVal processId As String)
        Try
            Dim procStandText As StandardTextsProcessDimension.Process = CType(assTool.Assessment.StandardTextsPD.Processes(processId), StandardTextsProcessDimension.Process)
            Dim sliderCount As Integer = assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count
            ' Keyed by process attribute id with the owning level-1 slider id as value; Add throws
            ' on a repeated key, which the outer Catch absorbs.
            Dim attributesOfLevelOne As New SortedList(Of String, String)
            For Each attr As StandardTextsCapabilityDimension.ProcessAttrib In assTool.Assessment.StandardTextsCD.ProcessAttributes.Values
                Dim belongingSliderId As String = attr.Belongs2slider
                If Not String.IsNullOrEmpty(belongingSliderId) Then
                    For j As Integer = 0 To sliderCount - 1
                        Dim mySlider As Slider = CType(assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider(j), Slider)
                        ' Only sliders at capability level 1 qualify, so attributes of
                        ' higher-level sliders never get a process-specific caption.
                        If mySlider.SliderId.Equals(belongingSliderId) And mySlider.CapLevel = 1 Then
                            attributesOfLevelOne.Add(attr.ProcessAttribId, attr.Belongs2slider)
                        End If
                    Next j
                End If
            Next attr

            ' Every level-1 slider goes back to its default acronym and name in the current
            ' assessment language first, so text from a previously shown process does not remain.
            For i As Integer = 0 To sliderCount - 1
                Dim mySlider As Slider = CType(assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider(i), Slider)
                Dim sliderObject As SliderControl = CType(MainWindow.FillinContent.pnlFillin.Controls.Item(mySlider.SliderId), SliderControl)
                If Not sliderObject Is Nothing AndAlso mySlider.CapLevel = 1 Then
                    sliderObject.SliderAcr = CType(mySlider.Acronym(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang).ContentList.LangText
                    sliderObject.SliderText = CType(mySlider.Name(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang).ContentList.LangText
                End If
            Next i

            Dim changedSliders As New List(Of String)
            For Each procObject As StandardTextsProcessDimension.ProcessObject In procStandText.ProcessObjects.Values
                If attributesOfLevelOne.Keys.Contains(procObject.ProcessAttribId) Then
                    ' Both texts come from the process-specific texts under the keys "SliderText"
                    ' and "SliderAcronym"; the acronym is applied only when the text itself is
                    ' present and the acronym is not empty.
                    Dim optionalText As String = assTool.GetProcessSpecificText(procStandText, "SliderText", procObject.ProcessObjectId, procObject.ProcessAttribId).ProcSpecText
                    Dim optionalAcronym As String = assTool.GetProcessSpecificText(procStandText, "SliderAcronym", procObject.ProcessObjectId, procObject.ProcessAttribId).ProcSpecText
                    If Not String.IsNullOrEmpty(optionalText) Then
                        Dim sliderId As String = attributesOfLevelOne(procObject.ProcessAttribId)
                        If Not String.IsNullOrEmpty(sliderId) Then
                            Dim sliderObject As SliderControl = CType(MainWindow.FillinContent.pnlFillin.Controls.Item(sliderId), SliderControl)
                            If Not sliderObject Is Nothing Then
                                sliderObject.SliderText = optionalText
                                If Not String.IsNullOrEmpty(optionalAcronym) Then
                                    sliderObject.SliderAcr = optionalAcronym
                                End If
                            End If
                            ' The slider counts as changed even when no control with that id was
                            ' found, and the same id may be listed more than once; the Contains
                            ' test below is not affected by repeats.
                            changedSliders.Add(sliderId)
                        End If
                    End If
                End If
            Next procObject

            ' Visibility changes only when at least one slider got its own text. Then the level-1
            ' sliders with process-specific text are shown and the others hidden: with attributes
            ' A to S1 and B to S2, text only for A shows S1 and hides S2. Without any change,
            ' visibility stays as hideUnusedSliders left it.
            If changedSliders.Count > 0 Then
                For Each entry As KeyValuePair(Of String, String) In attributesOfLevelOne
                    If changedSliders.Contains(entry.Value) Then
                        Dim shownSlider As SliderControl = CType(MainWindow.FillinContent.pnlFillin.Controls.Item(entry.Value), SliderControl)
                        shownSlider.Visible = True
                        shownSlider.Refresh()
                    Else
                        Dim hiddenSlider As SliderControl = CType(MainWindow.FillinContent.pnlFillin.Controls.Item(entry.Value), SliderControl)
                        hiddenSlider.Visible = False
                        hiddenSlider.Refresh()
                    End If
                Next entry
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the description and notes intensity combos from the current tool language, one
    ''' ribbon button per entry in list order. It then caps each saved intensity index at the last
    ''' item and selects it: with three descriptions and a saved "5", the setting becomes "2" and
    ''' index 2 is selected.
    ''' </summary>
    Public Sub setIntensityValues()
        Dim descriptionCount As Integer = ToolConfiguration.CurrentToolLanguage.Descriptions.Description.Count
        Dim notesCount As Integer = ToolConfiguration.CurrentToolLanguage.Notes.Note.Count
        ' ClearAndDisposeItems disposes the old buttons, so calling this again does not pile up
        ' items.
        MainWindow.ribbonComboBoxFillinDescription.Items.ClearAndDisposeItems()
        For i As Integer = 0 To descriptionCount - 1
            Dim descriptionIntensity As Intensity = CType(ToolConfiguration.CurrentToolLanguage.Descriptions.Description(i), Intensity)
            Dim descriptionButton As New RibbonButton
            descriptionButton.Text = descriptionIntensity.Name
            MainWindow.ribbonComboBoxFillinDescription.Items.Add(descriptionButton)
        Next i
        MainWindow.ribbonComboBoxFillinNotes.Items.ClearAndDisposeItems()
        For i As Integer = 0 To notesCount - 1
            Dim notesIntensity As Intensity = CType(ToolConfiguration.CurrentToolLanguage.Notes.Note(i), Intensity)
            Dim notesButton As New RibbonButton
            notesButton.Text = notesIntensity.Name
            MainWindow.ribbonComboBoxFillinNotes.Items.Add(notesButton)
        Next i
        ' The intensities are kept as text and parsed with CInt, so the corrected values are
        ' written back as text with CStr.
        If CInt(assTool.UserSettings.DescriptionIntensity) > MainWindow.ribbonComboBoxFillinDescription.Items.Count - 1 Then
            assTool.UserSettings.DescriptionIntensity = CStr(MainWindow.ribbonComboBoxFillinDescription.Items.Count - 1)
        End If
        If CInt(assTool.UserSettings.NotesIntensity) > MainWindow.ribbonComboBoxFillinNotes.Items.Count - 1 Then
            assTool.UserSettings.NotesIntensity = CStr(MainWindow.ribbonComboBoxFillinNotes.Items.Count - 1)
        End If
        MainWindow.ribbonComboBoxFillinDescription.SelectedIndex = CInt(assTool.UserSettings.DescriptionIntensity)
        MainWindow.ribbonComboBoxFillinNotes.SelectedIndex = CInt(assTool.UserSettings.NotesIntensity)
    End Sub

    ''' <summary>
    ''' Runs only when assTool, its current process and its preview process all exist, and then also
    ''' restores the normal cursor. If the displayed process is visible, it saves both scroll
    ''' positions. A change in pane width relayouts both panes; a change in height only recomputes
    ''' the scrollbars. It then restores the saved positions within the new ranges. The process name
    ''' and purpose are shown even when the process display is switched off.
    ''' </summary>
    Public Sub redefineFillIn()
        If Not assTool Is Nothing AndAlso Not assTool.CurrentProcess Is Nothing AndAlso Not assTool.CurrentPreviewProcess Is Nothing Then
            If assTool.CurrentFillInProcessToDisplayIsVisible Then
                ' Scrollbar Fill IN
                Dim saveValue = MainWindow.FillinContent.ScrollbarInfoNotesPane.Value
                ' Scrollbar Fill IN / SECOND
                Dim saveValueSecond = MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value
                ' Scrollbar Fill IN
                Dim sb As VScrollBar = MainWindow.FillinContent.ScrollbarInfoNotesPane
                ' Picbox Fill IN
                Dim pic As PictureBox = MainWindow.FillinContent.PicInfoNotesPane
                Logger.log(Me).Debug("ScrollbarMax: " + CStr(sb.Maximum) + ", PicHeight: " + CStr(pic.Height) + ", FormatHeight: " + assTool.CurrentProcess.RootNode.FormatHeight)
                Logger.log(Me).Debug("Picwidth: " + CStr(pic.Width) + ", FormatMaxWidth: " + assTool.CurrentProcess.RootNode.FormatMaxWidth)
                ' FormatMaxWidth and FormatHeight are text converted with CInt; a width mismatch
                ' needs a full relayout, while a height mismatch only changes how far the pane can
                ' scroll.
                If pic.Width <> CInt(assTool.CurrentProcess.RootNode.FormatMaxWidth) Then
                    ' Focus moves onto the two pane picture boxes while highlighting is off, so no
                    ' child control keeps focus while all of them are hidden below.
                    MainWindowModule.FillInGui.HighliteCurrentSlider = False
                    MainWindow.FillinContent.PicInfoNotesPane.Focus()
                    MainWindow.FillinContent.PicInfoNotesPaneSecond.Focus()
                    MainWindowModule.FillInGui.HighliteCurrentSlider = True
                    ' Every child of both panes is hidden with TabIndex 0, so only controls placed
                    ' again by the layout and copy steps that follow appear.
                    For Each o As Control In MainWindow.FillinContent.PicInfoNotesPane.Controls
                        o.TabIndex = 0
                        o.Visible = False
                    Next
                    ' set labels visible property false, to have new value off VisibleForSplitScreen for them
                    For Each labelObject As ProcessSpecText In assTool.CurrentProcess.PopupLabels.Values
                        labelObject.VisibleForSplitScreen = False
                    Next
                    For Each c As Control In MainWindow.FillinContent.PicInfoNotesPaneSecond.Controls
                        c.TabIndex = 0
                        c.Visible = False
                    Next
                    MainWindow.FillinContent.PicInfoNotesPane.Focus()
                    ' The wait cursor set here is reset by SetMouseNormal at the end of the
                    ' method.
                    SetMouseWaiting()
                    MainWindow.FillinContent.PicInfoNotesPane.Visible = False
                    MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = False
                    MainWindow.FillinContent.PicFillIn.Refresh()
                    ' The key selects the fill-in layout, as redefineSecondScreen passes
                    ' "secondscreen" for the other window; it runs while both panes are hidden.
                    assTool.SetNewNodeProperties("fillin")
                ElseIf pic.Height <> CInt(assTool.CurrentProcess.RootNode.FormatHeight) Then
                    Logger.log(Me).Debug("Set Scrollbarvalues called.")
                    SetScrollBarValues()
                End If
                ' A saved position within the new range is kept and a larger one is cut to
                ' Maximum, so a saved 800 against a new maximum of 500 becomes 500.
                If saveValue <= MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum Then
                    MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = saveValue
                Else
                    MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum
                End If
                If saveValueSecond <= MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Maximum Then
                    MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value = saveValueSecond
                Else
                    MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value = MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Maximum
                End If
                ' The pane is moved up by the scroll value to show its scrolled part, so a value
                ' of 120 gives Top -120.
                MainWindow.FillinContent.PicInfoNotesPane.Top = 0 - MainWindow.FillinContent.ScrollbarInfoNotesPane.Value
                MainWindow.FillinContent.PicInfoNotesPaneSecond.Top = 0 - MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value
                ' The second pane is filled only in split mode; the setting is stored as text and
                ' is read here as a Boolean.
                If assTool.UserSettings.ShowSplitScreen Then
                    copyControlsForSplitScreen(assTool.CurrentProcess)
                End If
                MainWindow.FillinContent.PicInfoNotesPane.Visible = True
                MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = True
                MainWindow.FillinContent.PicFillIn.Refresh()
            End If
            MainWindow.FillinContent.PicProcessName.Visible = True
            MainWindow.FillinContent.PicProcessName.Refresh()
            MainWindow.FillinContent.PicProcessPurpose.Visible = True
            MainWindow.FillinContent.PicProcessPurpose.Refresh()
            ' A garbage collection is forced after the rebuild only when that global switch is
            ' set.
            If useTheGCCollectorCall Then
                GC.Collect()
            End If
            SetMouseNormal()
        End If
    End Sub

    ''' <summary>
    ''' Like redefineFillIn, but it always lays out the panes again. It remembers which child
    ''' control of either pane had focus and gives it focus back afterwards. Each scroll position is
    ''' rescaled to the new range instead of being copied.
    ''' </summary>
    Public Sub repaintFillInPane()
        If Not assTool Is Nothing AndAlso Not assTool.CurrentProcess Is Nothing AndAlso Not assTool.CurrentPreviewProcess Is Nothing Then
            If assTool.CurrentFillInProcessToDisplayIsVisible Then
                ' The first pane is searched first, and the second only when nothing in the first
                ' has focus.
                Dim focedControl As Control = Nothing
                For Each ctrl As Control In MainWindow.FillinContent.PicInfoNotesPane.Controls
                    If ctrl.Focused Then
                        focedControl = ctrl
                        Exit For
                    End If
                Next
                If IsNothing(focedControl) Then
                    For Each ctrl As Control In MainWindow.FillinContent.PicInfoNotesPaneSecond.Controls
                        If ctrl.Focused Then
                            focedControl = ctrl
                            Exit For
                        End If
                    Next
                End If
                Dim saveValue = MainWindow.FillinContent.ScrollbarInfoNotesPane.Value
                Dim saveValueSecond = MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value
                Dim saveMax = MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum
                Dim saveMaxSecond = MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Maximum
                ' Maxima of zero or less become 1, so the scaling below never divides by zero.
                If saveMaxSecond <= 0 Then saveMaxSecond = 1
                If saveMax <= 0 Then
                    saveMax = 1
                End If
                MainWindowModule.FillInGui.HighliteCurrentSlider = False
                MainWindow.FillinContent.PicInfoNotesPane.Focus()
                MainWindow.FillinContent.PicInfoNotesPaneSecond.Focus()
                MainWindowModule.FillInGui.HighliteCurrentSlider = True

                For Each o As Control In MainWindow.FillinContent.PicInfoNotesPane.Controls
                    o.TabIndex = 0
                    o.Visible = False
                Next

                ' set labels visible property false, to have new value off VisibleForSplitScreen for them
                For Each labelObject As ProcessSpecText In assTool.CurrentProcess.PopupLabels.Values
                    labelObject.VisibleForSplitScreen = False
                Next

                For Each o As Control In MainWindow.FillinContent.PicInfoNotesPaneSecond.Controls
                    o.TabIndex = 0
                    o.Visible = False
                Next
                MainWindow.FillinContent.PicInfoNotesPane.Focus()
                SetMouseWaiting()
                MainWindow.FillinContent.PicInfoNotesPane.Visible = False
                MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = False
                MainWindow.FillinContent.PicFillIn.Refresh()
                assTool.SetNewNodeProperties("fillin")
                ' The saved position keeps the same share of the range: old maximum 1000, value
                ' 250 and new maximum 1600 give 400. The Double result is rounded into an Integer,
                ' then cut to 0 at the bottom and to Maximum at the top.
                Dim newValue As Integer = (MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum / saveMax) * saveValue
                If newValue <= MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum Then
                    If newValue > 0 Then
                        MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = newValue
                    Else
                        MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = 0
                    End If
                Else
                    MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum
                End If
                MainWindow.FillinContent.PicInfoNotesPane.Top = 0 - MainWindow.FillinContent.ScrollbarInfoNotesPane.Value
                ' The second scrollbar is rescaled and the second pane filled only in split mode;
                ' otherwise its scrollbar stays as it was.
                If assTool.UserSettings.ShowSplitScreen Then
                    newValue = (MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Maximum / saveMaxSecond) * saveValueSecond
                    If newValue <= MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Maximum Then
                        If newValue > 0 Then
                            MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value = newValue
                        Else
                            MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value = 0
                        End If
                    Else
                        MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value = MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Maximum
                    End If
                    MainWindow.FillinContent.PicInfoNotesPaneSecond.Top = 0 - MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value
                    copyControlsForSplitScreen(assTool.CurrentProcess)
                End If
                MainWindow.FillinContent.PicInfoNotesPane.Visible = True
                MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = True
                MainWindow.FillinContent.PicFillIn.Refresh()
                ' Focus returns to the remembered control only after both panes are visible again.
                If Not IsNothing(focedControl) Then
                    focedControl.Focus()
                End If
            End If
            MainWindow.FillinContent.PicProcessName.Visible = True
            MainWindow.FillinContent.PicProcessName.Refresh()
            MainWindow.FillinContent.PicProcessPurpose.Visible = True
            MainWindow.FillinContent.PicProcessPurpose.Refresh()
            If useTheGCCollectorCall Then
                GC.Collect()
            End If
            SetMouseNormal()
        End If
    End Sub

    ''' <summary>
    ''' Lays out a separate window's two picture boxes through SetNewNodeProperties("secondscreen"),
    ''' recomputes each scrollbar's range with setScrollBarValuesFor and restores the saved
    ''' positions, cut to the new Maximum. It needs only assTool and its second-screen process.
    ''' </summary>
    Public Sub redefineSecondScreen(ByVal windowRef As SecondScreenWindow)
        If Not assTool Is Nothing AndAlso Not assTool.CurrentSecondScreenProcess Is Nothing Then
            ' Scrollbar Screen One
            Dim sb1 As VScrollBar = windowRef.scrollBarScreenOne
            ' Picbox Screen One
            Dim pic1 As PictureBox = windowRef.picBoxScreenOne
            ' Scrollbar Screen Two
            Dim sb2 As VScrollBar = windowRef.scrollBarScreenTwo
            ' Picbox Screen Two
            Dim pic2 As PictureBox = windowRef.picBoxScreenTwo

            Dim pnl1 As Panel = windowRef.pnlMain

            Dim proc As CurrentSecondScreenProcess = assTool.CurrentSecondScreenProcess
            Dim sbv1 = sb1.Value
            Dim sbv2 = sb2.Value
            SetMouseWaiting()
            pic1.Visible = False
            pic2.Visible = False
            ' The panel is repainted while both pictures are hidden, before the layout runs.
            pnl1.Refresh()
            assTool.SetNewNodeProperties("secondscreen")
            ' The ranges must be computed after SetNewNodeProperties, so they reflect the new
            ' picture sizes, and before the saved values are restored, so the checks below compare
            ' against the new Maximum.
            setScrollBarValuesFor(sb1, pic1)
            setScrollBarValuesFor(sb2, pic2)
            If sbv1 <= sb1.Maximum Then
                sb1.Value = sbv1
            Else
                sb1.Value = sb1.Maximum
            End If
            pic1.Top = 0 - sb1.Value
            pic1.Visible = True
            If sbv2 <= sb2.Maximum Then
                sb2.Value = sbv2
            Else
                sb2.Value = sb2.Maximum
            End If
            pic2.Top = 0 - sb2.Value
            pic2.Visible = True
            pnl1.Refresh()
            If useTheGCCollectorCall Then
                GC.Collect()
            End If
            SetMouseNormal()
        End If
    End Sub

    ''' <summary>
    ''' Switches between the split view and the single pane by moving controls to new parents. In
    ''' split mode the first scrollbar and pane go into Panel1 of the split container, which fills
    ''' PicFillIn. Each pane is set 2 pixels wider than the room left of its scrollbar and 2 pixels
    ''' taller than its panel, starting one pixel above it. Single mode moves the scrollbar and pane
    ''' back onto PicFillIn.
    ''' </summary>
    Private Sub setSplitScreen(ByVal showIt As Boolean, ByVal positionOfSplitter As Integer)
        If showIt Then
            MainWindow.FillinContent.SplitContainerForFillIn.Visible = True
            MainWindow.FillinContent.SplitContainerForFillIn.Parent = MainWindow.FillinContent.PicFillIn
            MainWindow.FillinContent.SplitContainerForFillIn.Dock = DockStyle.Fill

            MainWindow.FillinContent.ScrollbarInfoNotesPane.Parent = MainWindow.FillinContent.SplitContainerForFillIn.Panel1
            MainWindow.FillinContent.ScrollbarInfoNotesPane.Dock = DockStyle.Right

            MainWindow.FillinContent.PicInfoNotesPane.Parent = MainWindow.FillinContent.SplitContainerForFillIn.Panel1
            MainWindow.FillinContent.PicInfoNotesPane.Left = 0
            MainWindow.FillinContent.PicInfoNotesPane.Top = -1
            ' Example: Panel1 500 wide with a 17-pixel scrollbar gives a pane 485 wide, which
            ' overlaps the scrollbar by 2 pixels.
            MainWindow.FillinContent.PicInfoNotesPane.Width = MainWindow.FillinContent.SplitContainerForFillIn.Panel1.Width - MainWindow.FillinContent.ScrollbarInfoNotesPane.Width + 2
            MainWindow.FillinContent.PicInfoNotesPane.Height = MainWindow.FillinContent.SplitContainerForFillIn.Panel1.Height + 2

            MainWindow.FillinContent.PicInfoNotesPaneSecond.Left = 0
            MainWindow.FillinContent.PicInfoNotesPaneSecond.Top = -1
            MainWindow.FillinContent.PicInfoNotesPaneSecond.Width = MainWindow.FillinContent.SplitContainerForFillIn.Panel2.Width - MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Width + 2
            MainWindow.FillinContent.PicInfoNotesPaneSecond.Height = MainWindow.FillinContent.SplitContainerForFillIn.Panel2.Height + 2

            ' The splitter is placed after the panes are sized; the callers in this class pass
            ' half the container height.
            MainWindow.FillinContent.SplitContainerForFillIn.SplitterDistance = positionOfSplitter

            ' The helper button is hidden in split mode and put back at the top right of PicFillIn
            ' in single mode.
            MainWindow.FillinContent.btnSplitContainerHelper.Visible = False
        Else
            MainWindow.FillinContent.SplitContainerForFillIn.Visible = False

            MainWindow.FillinContent.ScrollbarInfoNotesPane.Parent = MainWindow.FillinContent.PicFillIn
            MainWindow.FillinContent.btnSplitContainerHelper.Parent = MainWindow.FillinContent.PicFillIn
            MainWindow.FillinContent.btnSplitContainerHelper.Left = MainWindow.FillinContent.PicFillIn.Width - MainWindow.FillinContent.btnSplitContainerHelper.Width - 3
            MainWindow.FillinContent.btnSplitContainerHelper.Top = 0
            MainWindow.FillinContent.btnSplitContainerHelper.Visible = True
            Dim tempBox As VScrollBar = MainWindow.FillinContent.ScrollbarInfoNotesPane
            ' The anchor keeps the scrollbar 6 pixels from the top and 3 from the bottom and right
            ' while PicFillIn resizes; a parent 500 high gives a bar 491 high that spans 6 to 497.
            MainWindow.FillinContent.ScrollbarInfoNotesPane.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
            MainWindow.FillinContent.ScrollbarInfoNotesPane.Height = MainWindow.FillinContent.ScrollbarInfoNotesPane.Parent.Height - 9
            MainWindow.FillinContent.ScrollbarInfoNotesPane.Top = 6
            MainWindow.FillinContent.ScrollbarInfoNotesPane.Left = MainWindow.FillinContent.ScrollbarInfoNotesPane.Parent.Width - MainWindow.FillinContent.ScrollbarInfoNotesPane.Width - 3
            MainWindow.FillinContent.btnSplitContainerHelper.BringToFront()

            MainWindow.FillinContent.PicInfoNotesPane.Parent = MainWindow.FillinContent.PicFillIn
            MainWindow.FillinContent.PicInfoNotesPane.Left = 0
            MainWindow.FillinContent.PicInfoNotesPane.Top = -1
            MainWindow.FillinContent.PicInfoNotesPane.Width = MainWindow.FillinContent.PicFillIn.Width - MainWindow.FillinContent.ScrollbarInfoNotesPane.Width + 2
            MainWindow.FillinContent.PicInfoNotesPane.Height = MainWindow.FillinContent.PicFillIn.Height + 2
            ' The scrollbar is brought in front of the pane, which overlaps it by 2 pixels.
            MainWindow.FillinContent.ScrollbarInfoNotesPane.BringToFront()
        End If
        ' The ribbon toggle always follows the mode just applied, including when
        ' setSliderDependendGui applies the saved setting.
        MainWindow.ribbonToggleButtonFillinShowSplitScreen.Pressed = showIt
    End Sub

    ''' <summary>
    ''' Stacks the three status check boxes by font height, disposes the old slider controls and
    ''' creates one new SliderControl per configured slider in a row under them. It records the
    ''' leftmost level-2 slider and moves the navigation tabs below the row. The return value is the
    ''' row width, counted as at least 7 slider slots.
    ''' </summary>
    Public Function setSliders() As Integer
        Dim CheckBoxNotClearTemp As CheckBox
        Dim CheckBoxNotRateableTemp As CheckBox
        Dim CheckBoxNotApplicableTemp As CheckBox
        CheckBoxNotClearTemp = MainWindow.FillinContent.CheckBoxNotClear
        CheckBoxNotApplicableTemp = MainWindow.FillinContent.CheckBoxNotApplicable
        CheckBoxNotRateableTemp = MainWindow.FillinContent.CheckBoxNotRateable

        CheckBoxNotClearTemp.BackColor = Color.Transparent
        CheckBoxNotApplicableTemp.BackColor = Color.Transparent
        CheckBoxNotRateableTemp.BackColor = Color.Transparent
        ' One pixel more than the font height: Mono draws a check box's text only when the box is
        ' taller than the text line.
        Dim cbHeig As Integer = ColorManager.Instance.FontTool.Font.Height + 1
        ' Large fonts get shorter boxes: a font 24 high gives 25, cut to 22; 34 gives 35, cut to
        ' 27; 44 gives 45, cut to 33; below 20 nothing is cut.
        If cbHeig >= 20 Then
            If cbHeig < 30 Then
                cbHeig = cbHeig - 3
            ElseIf cbHeig < 40 Then
                cbHeig = cbHeig - 8
            Else
                cbHeig = cbHeig - 12
            End If
        End If
        CheckBoxNotClearTemp.Height = cbHeig
        ' The boxes sit one pixel apart and the sliders start 5 pixels below the third: with the
        ' first Top at 10 and height 17, the tops are 10, 28 and 46 and the sliders start at 68.
        CheckBoxNotApplicableTemp.Top = CheckBoxNotClearTemp.Top + cbHeig + 1
        CheckBoxNotApplicableTemp.Height = cbHeig
        CheckBoxNotRateableTemp.Top = CheckBoxNotApplicableTemp.Top + cbHeig + 1
        CheckBoxNotRateableTemp.Height = cbHeig
        Dim slidersTop As Integer = CheckBoxNotRateableTemp.Top + cbHeig + 5

        Dim i As Integer
        Dim allSlidersWidth, singleSliderWidth, singleSliderHeight, deltaBetweenTop As Integer
        '12.12.08
        Dim alterNumber, maxNumber, intPosit As Integer
        Dim alterTop As Integer
        '+15.8.08, +24.8.08, +13.11.08
        Dim mySlider As Slider
        Dim currentSliderObject As SliderControl
        Try
            ' Disposing a control also removes it from pnlFillin, so later lookups by SliderId
            ' find only the new controls; any failure is only logged.
            For j As Integer = 0 To assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1
                mySlider = CType(assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider(j), Slider)
                currentSliderObject = CType(MainWindow.FillinContent.pnlFillin.Controls.Item(mySlider.SliderId), SliderControl)
                If Not currentSliderObject Is Nothing Then
                    currentSliderObject.Visible = False
                    currentSliderObject.Dispose()
                End If
            Next
        Catch ex As Exception
            Logger.log(Me).Debug("could not invalidate sliders")
        End Try

        ' Slider positions are rebuilt with -1 for every slider id, and the first level-2 id is
        ' found again below.
        AssessmentConfiguration.SliderPositions.Clear()
        AssessmentConfiguration.SliderIdFirstLevel2 = String.Empty
        '12.12.08
        alterNumber = 50
        For i = 0 To assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1 ' = loop: renew information from architecture for all slider (user specified)informationen
            mySlider = CType(assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider(i), Slider)
            intPosit = mySlider.PositionFromLeft

            If mySlider.CapLevel = 2 Then
                If intPosit < alterNumber Then
                    AssessmentConfiguration.SliderIdFirstLevel2 = mySlider.SliderId
                    alterNumber = intPosit
                End If
            End If

            Dim sliderAcronym = ""
            Dim sliderText = ""

            ' Without an acronym table, the caption comes from the process attribute whose
            ' ProcessAttribNumber equals the slider index plus one, using the process stored at
            ' key 1 of AllProcessesToAssess. The name drops its last word and gets a capital first
            ' letter, so "process performance attribute" becomes "Process performance " with a
            ' trailing space.
            If Not IsNothing(mySlider.Acronym) Then
                sliderAcronym = CType(mySlider.Acronym(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang).ContentList.LangText
                sliderText = CType(mySlider.Name(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang).ContentList.LangText
            Else
                Dim procStandText = CType(assTool.Assessment.StandardTextsPD.Processes(assTool.AllProcessesToAssess(1)), StandardTextsProcessDimension.Process)
                Dim attrFound As Boolean
                Dim attrText As String
                Dim attrDH As DictionaryEntry
                Dim procAttribETC As StandardTextsCapabilityDimension.ProcessAttrib
                For Each attrDH In assTool.Assessment.StandardTextsCD.ProcessAttributes
                    attrFound = False
                    procAttribETC = CType(attrDH.Value, StandardTextsCapabilityDimension.ProcessAttrib)
                    ' The attribute number is converted to Integer and only the number equal to i
                    ' + 1 matches; Exit For stops at the first match even when its text is empty.
                    Select Case CType(procAttribETC.ProcessAttribNumber, Integer)
                        Case Is = i + 1
                            Try
                                attrText = assTool.GetProcessSpecificText(procStandText, "processattributeName", procAttribETC.ProcessAttribId, procAttribETC.ProcessAttribId).ProcSpecText
                                If Not String.IsNullOrEmpty(attrText) Then
                                    Dim parts() As String = attrText.Split(CChar(" "))
                                    For partIndex As Integer = 0 To parts.Length - 2
                                        sliderText += parts(partIndex) + " "
                                    Next
                                    ' A one-word name leaves sliderText empty, so Chars(0) throws;
                                    ' the Catch logs it and leaves both caption and acronym empty.
                                    sliderText = System.Char.ToUpper(sliderText.Chars(0)) + sliderText.Substring(1)
                                    sliderAcronym = assTool.GetProcessSpecificText(procStandText, "processattributeAcr", procAttribETC.ProcessAttribId, procAttribETC.ProcessAttribId).ProcSpecText
                                End If
                            Catch ex As Exception
                                Logger.log(Me).Debug("Error in setting slider text")
                            End Try
                            Exit For
                    End Select
                Next
            End If
            ' Icon files are numbered by loop index, slider1.ico for the first configured slider,
            ' not by PositionFromLeft.
            Dim iconPathStr As String = PathConstants.Instance.ResourcePath + "slider" + CStr((i + 1)) + ".ico"
            Dim processAttributeRatingScale As ProcessAttributeRatingScale = assTool.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute
            Dim currentSlider As New SliderControl(processAttributeRatingScale, assTool, sliderText, sliderAcronym, iconPathStr)
            assTool.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute = processAttributeRatingScale
            Dim scrollControl As SliderControl = currentSlider
            scrollControl.Top = slidersTop
            singleSliderWidth = scrollControl.Width
            ' The control name is the SliderId, which is what every lookup through
            ' pnlFillin.Controls.Item depends on.
            scrollControl.Name = mySlider.SliderId
            ' Both branches give 10 for position 1; position n goes to 10 + (n - 1) times the
            ' slider width, so width 60 and position 3 give 130.
            If mySlider.PositionFromLeft = 1 Then
                scrollControl.Left = 10
            Else
                scrollControl.Left = 10 + (mySlider.PositionFromLeft - 1) * singleSliderWidth
            End If
            MainWindow.FillinContent.pnlFillin.Controls.Add(scrollControl)
            scrollControl.BringToFront()
            ' Keeps the tallest slider height seen so far, starting from 0, for placing the tabs.
            If scrollControl.Height > singleSliderHeight Then singleSliderHeight = scrollControl.Height
            AssessmentConfiguration.SliderPositions.Add(mySlider.SliderId, -1)
        Next i
        ' The width counts at least 7 slots: 5 sliders 60 wide give 420, 9 sliders give 540. With
        ' no sliders the width stays 0.
        If assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count < 7 Then
            i = 7
        Else
            i = assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count
        End If
        allSlidersWidth = (i) * singleSliderWidth
        ' The tabs move to 5 pixels below the tallest slider and shrink or grow so their bottom
        ' edge stays put; Top 100, height 300 and a new top of 150 give height 250. Nothing
        ' changes if the new height would not be positive.
        deltaBetweenTop = slidersTop + singleSliderHeight + 5
        alterTop = deltaBetweenTop
        Dim tabN As TabControl = MainWindow.FillinContent.TabNavigation
        If tabN.Top <> alterTop Then
            maxNumber = tabN.Height + tabN.Top - alterTop
            If maxNumber > 0 Then
                tabN.Height = maxNumber
                tabN.Top = alterTop
            End If
        End If

        ' Bring cool stuff to top
        Try
            ' PicFillIn and its expand handle are brought in front of the new sliders; any error
            ' here is ignored.
            MainWindow.FillinContent.PicFillIn.BringToFront()
            MainWindow.FillinContent.pnlExpandFillIn.BringToFront()
        Catch ex As Exception
        End Try

        Return allSlidersWidth
    End Function

    ''' <summary>
    ''' Lays out the fill-in window around the slider row width returned by setSliders. It first
    ''' applies the saved split mode, then places PicFillIn 25 pixels right of the row, sizes the
    ''' tabs, grid columns, name and purpose fields, navigation buttons and expand handle, and
    ''' expands instantly when the saved state differs from the current flag.
    ''' </summary>
    Public Sub setSliderDependendGui(ByVal allSlidersWidth As Integer)
        Dim oldwidth, delta1, fastDelta1 As Integer
        Dim alterWidth As Integer
        setSplitScreen(assTool.UserSettings.ShowSplitScreen, CInt(MainWindow.FillinContent.SplitContainerForFillIn.Height / 2))
        '12.12.08 end
        fastDelta1 = 25 + allSlidersWidth

        ' PicFillIn grows by as much as its left edge moves left, so its right edge stays: Left
        ' 500 and a row 420 wide give a new Left of 445 and 55 pixels more width.
        oldwidth = MainWindow.FillinContent.PicFillIn.Left - fastDelta1
        MainWindow.FillinContent.PicFillIn.Width += oldwidth
        MainWindow.FillinContent.PicFillIn.Left = fastDelta1

        ' The tabs end 15 pixels right of the slider row, as do the process name and purpose
        ' fields below.
        MainWindow.FillinContent.TabNavigation.Width = allSlidersWidth - MainWindow.FillinContent.TabNavigation.Left + 15

        '03.12.08
        Const heightForAcroColumn As Integer = 47
        MainWindow.FillinContent.FlexGridAllFillin.Cols("CLMax").Width = heightForAcroColumn
        MainWindow.FillinContent.FlexGridCategoryFillin.Cols("CLMax").Width = heightForAcroColumn

        Const heightForCLreachColumn As Integer = 36
        MainWindow.FillinContent.FlexGridAllFillin.Cols("CLreached").Width = heightForCLreachColumn
        MainWindow.FillinContent.FlexGridCategoryFillin.Cols("CLreached").Width = heightForCLreachColumn

        Const heightForIconColumn As Integer = 36
        MainWindow.FillinContent.FlexGridAllFillin.Cols("assessState").Width = heightForIconColumn
        MainWindow.FillinContent.FlexGridCategoryFillin.Cols("assessState").Width = heightForIconColumn
        MainWindow.FillinContent.FlexGridGQFillin.Cols("assessState").Width = heightForIconColumn
        Const additionalFGSpace As Integer = 33
        ' The process name column takes what is left after the three fixed columns (119 pixels)
        ' and 33 more: a tab 400 wide gives 248. The third grid has only the icon column, so it
        ' gets 331.
        alterWidth = MainWindow.FillinContent.TabNavigation.Width - (heightForAcroColumn + heightForCLreachColumn + heightForIconColumn) - additionalFGSpace
        MainWindow.FillinContent.FlexGridAllFillin.Cols("processName").Width = alterWidth
        alterWidth = MainWindow.FillinContent.TabNavigation.Width - (heightForAcroColumn + heightForCLreachColumn + heightForIconColumn) - additionalFGSpace
        MainWindow.FillinContent.FlexGridCategoryFillin.Cols("processName").Width = alterWidth
        alterWidth = MainWindow.FillinContent.TabNavigation.Width - heightForIconColumn - additionalFGSpace
        MainWindow.FillinContent.FlexGridGQFillin.Cols("processName").Width = alterWidth
        '03.12.08 end

        MainWindow.FillinContent.PicProcessName.Size = New System.Drawing.Size(allSlidersWidth - MainWindow.FillinContent.PicProcessName.Left + 15, MainWindow.FillinContent.PicProcessName.Height)
        MainWindow.FillinContent.PicPurposeField.Size = New System.Drawing.Size(allSlidersWidth - MainWindow.FillinContent.PicPurposeField.Left + 15, MainWindow.FillinContent.PicPurposeField.Height)
        ' The purpose text sits 3 pixels inside its field, and its scrollbar is aligned to the
        ' field's right edge.
        MainWindow.FillinContent.PicProcessPurpose.Size = New System.Drawing.Size(MainWindow.FillinContent.PicPurposeField.Width - 3, MainWindow.FillinContent.PicPurposeField.Height - 3)
        MainWindow.FillinContent.ScrollBarPurposeField.Left = MainWindow.FillinContent.PicPurposeField.Left + (MainWindow.FillinContent.PicPurposeField.Width - MainWindow.FillinContent.ScrollBarPurposeField.Width)
        MainWindow.FillinContent.PanelNavigationBtns.Left = MainWindow.FillinContent.PicProcessName.Left + MainWindow.FillinContent.PicProcessName.Width - MainWindow.FillinContent.PanelNavigationBtns.Width
        ' The expand handle sits directly left of PicFillIn with the same top and height, so it
        ' must be placed after PicFillIn.
        MainWindow.FillinContent.pnlExpandFillIn.Left = MainWindow.FillinContent.PicFillIn.Left - MainWindow.FillinContent.pnlExpandFillIn.Width
        MainWindow.FillinContent.pnlExpandFillIn.Top = MainWindow.FillinContent.PicFillIn.Top
        MainWindow.FillinContent.pnlExpandFillIn.Height = MainWindow.FillinContent.PicFillIn.Height

        ' Both sides are "True" or "False" text; the fast move avoids animation during layout and
        ' saves the state again.
        If assTool.UserSettings.FillInExpanded <> MainWindowModule.FillInGui.FillInExpanded.ToString Then
            expandFillInToLeft(True)
            Logger.log(Me).Debug("Expand called .....")
        End If

        ' The panel spans PicFillIn at its top left, using the width left after any expansion.
        MainWindow.FillinContent.pnlEmulateSplitScreen.Parent = MainWindow.FillinContent.PicFillIn
        MainWindow.FillinContent.pnlEmulateSplitScreen.Width = MainWindow.FillinContent.PicFillIn.Width
        MainWindow.FillinContent.pnlEmulateSplitScreen.Left = 0
        MainWindow.FillinContent.pnlEmulateSplitScreen.Top = 0
    End Sub

    ''' <summary>
    ''' Hides check boxes switched off in the global settings and moves the remaining ones up into
    ''' the gaps. With tops 10, 28 and 46, turning off NotClear moves Applicable to 10 and Rateable
    ''' to 28; turning off Applicable as well then moves Rateable to 10. It must run after
    ''' setSliders, which sets these tops again.
    ''' </summary>
    Public Sub setFillInWindowSettings()
        If Not CBool(assTool.Assessment.GlobalAssessmentSettings.NotClearField) Then
            MainWindow.FillinContent.CheckBoxNotClear.Visible = False
            MainWindow.FillinContent.CheckBoxNotRateable.Top = MainWindow.FillinContent.CheckBoxNotApplicable.Top
            MainWindow.FillinContent.CheckBoxNotApplicable.Top = MainWindow.FillinContent.CheckBoxNotClear.Top
        End If
        If Not CBool(assTool.Assessment.GlobalAssessmentSettings.NotApplicableField) Then
            MainWindow.FillinContent.CheckBoxNotApplicable.Visible = False
            MainWindow.FillinContent.CheckBoxNotRateable.Top = MainWindow.FillinContent.CheckBoxNotApplicable.Top
        End If
        If Not CBool(assTool.Assessment.GlobalAssessmentSettings.NotAppraisableField) Then
            MainWindow.FillinContent.CheckBoxNotRateable.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' For each chosen process it resets the check-box ratings and reads that process's CLmax,
    ''' falling back to the user's maximum capability level. It then saves a random percent under
    ''' "ratingPercentPractice" for each slider whose CapLevel does not exceed that level, and
    ''' reloads the current process. coincidenceFactor is passed on to getRandomPercent.
    ''' </summary>
    Public Sub fillAllSliders(ByVal tempInt As Integer, ByVal coincidenceFactor As Integer)
        Dim notNeversList As New SortedList(Of Integer, String)
        ' One Random serves every draw in the run, so the values are not repeated from a shared
        ' seed.
        Dim randomGen As New Random
        Select Case tempInt
            Case CInt(EnumFillAllSliders.ReallyAll)
                notNeversList.Clear()
                ' ReallyAll copies every sorted process, while Selected skips ".GQ" processes; any
                ' other tempInt leaves the list empty, so nothing is filled, but the current
                ' process is still reloaded.
                For Each a As KeyValuePair(Of Integer, String) In assTool.SortedProcesses
                    notNeversList.Add(a.Key, a.Value)
                Next
            Case CInt(EnumFillAllSliders.Selected)
                notNeversList.Clear()
                For Each a As KeyValuePair(Of Integer, String) In assTool.AllProcessesToAssess
                    If Not a.Value.EndsWith(".GQ") Then
                        notNeversList.Add(a.Key, a.Value)
                    End If
                Next
        End Select
        If Not assTool Is Nothing And notNeversList.Count > 0 Then
            For Each p As KeyValuePair(Of Integer, String) In notNeversList
                assTool.ResetCheckBoxRatings(p.Value)
                Dim sliderMax = assTool.GetUserValue("CLmax", p.Value, p.Value)
                If String.IsNullOrEmpty(sliderMax) Then
                    sliderMax = assTool.UserSettings.MaxAssessedCapabilityLevel
                End If
                Dim numOfSliders = assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count
                Dim i As Integer
                Dim valueStr As String = "["
                Dim value As Integer
                For i = 0 To numOfSliders - 1
                    Dim sliderItem As Slider = CType(assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Item(i), Slider)
                    ' With sliderMax "2", sliders with CapLevel 3 or higher are skipped. If the
                    ' text is not a number, the conversion error is ignored and the slider is
                    ' filled.
                    Try
                        If sliderItem.CapLevel > CInt(sliderMax) Then
                            Continue For
                        End If
                    Catch ex As Exception
                    End Try
                    ' The slider's index in the global list, not the count of sliders filled so
                    ' far, drives the skew in getRandomPercent.
                    value = Me.getRandomPercent(i, numOfSliders, randomGen, coincidenceFactor)
                    valueStr += CStr(value)
                    If i <> numOfSliders - 1 Then
                        valueStr += ", "
                    End If
                    assTool.SaveProcessAttributeUserValue("ratingPercentPractice", value.ToString, sliderItem.SliderId, p.Value)
                Next i
                ' The bracketed list goes only to the debug log.
                valueStr += "]"
                Logger.log(Me).Debug("Process: " + p.Value + ",  Values: " + valueStr)
            Next p
        End If
        Logger.log(Me).Debug("fertig")
        MainWindow.Refresh()
        ' Reloading the current process shows the newly saved values, so CurrentProcess must be
        ' set when this is called.
        Dim aktproc As String = assTool.CurrentProcess.ProcessId
        If aktproc.EndsWith(".GQ") Then
            assTool.LoadCurrentFillGQ(aktproc)
        Else
            assTool.LoadCurrentFillInProcess(aktproc)
        End If
    End Sub

    ''' <summary>
    ''' For each process to assess except ".GQ" processes, it gives every user value of a
    ''' ratingField or processControl field a random digit from 0 to 3. It then saves each
    ''' "ratingPercentPractice" value again from the rating assTool reports for the attribute's
    ''' slider, and reloads the current process.
    ''' </summary>
    Public Sub doSomething()
        Dim doIt As Boolean = False
        Dim notNeversList As New SortedList(Of Integer, String)
        Dim randomGen As New Random
        ' tempInt is fixed at 1, so only the Case 1 branch runs.
        Dim tempInt As Integer = 1
        Select Case tempInt
            Case 0
            Case 1
                notNeversList.Clear()
                For Each a As KeyValuePair(Of Integer, String) In assTool.AllProcessesToAssess
                    If Not a.Value.EndsWith(".GQ") Then
                        notNeversList.Add(a.Key, a.Value)
                    End If
                Next
        End Select
        If Not assTool Is Nothing And notNeversList.Count > 0 Then
            For Each p As KeyValuePair(Of Integer, String) In notNeversList
                Dim processId As String = p.Value
                Dim ptuv As UserInput.AssessedProcessEntry = CType(assTool.Assessment.UserData.UserDataListProcesses(processId), UserInput.AssessedProcessEntry)
                For Each uv As UserInput.UserValue In ptuv.ProcessUserValues.Values
                    Dim done As Boolean = False
                    Dim uf As UserFieldDefinitions.UserField = CType(assTool.Assessment.UserFields.UserFieldsList(uv.UserFieldId), UserFieldDefinitions.UserField)
                    If Not IsNothing(uf) Then
                        If uf.Type.Equals("ratingField") Or uf.Type.Equals("processControl") Then
                            Dim doReplace As Boolean = False
                            ' Random.Next excludes its upper bound, so the text is "0", "1", "2"
                            ' or "3".
                            uv.TextValue = randomGen.Next(0, 4).ToString
                        End If
                    End If
                Next uv
                'Percent
                Dim changed As Boolean = False
                For Each uv As UserInput.UserValue In ptuv.ProcessUserValues.Values
                    If uv.UserFieldId.Equals("ratingPercentPractice") Then
                        ' The percent value's DataObjectId is used as a process attribute id, and
                        ' that attribute's Belongs2slider gives the slider whose rating is saved
                        ' again.
                        Dim attr As StandardTextsCapabilityDimension.ProcessAttrib = CType(assTool.Assessment.StandardTextsCD.ProcessAttributes(uv.DataObjectId), StandardTextsCapabilityDimension.ProcessAttrib)
                        Dim sliderId As String = attr.Belongs2slider
                        Dim ratingField As String = assTool.getAttributeRatingBySliderId(sliderId, processId)
                        assTool.SaveProcessAttributeUserValue("ratingPercentPractice", ratingField, sliderId, processId)
                    End If
                Next uv
            Next p
        End If
        Logger.log(Me).Debug("fertig")
        MainWindow.Refresh()

        Dim aktproc As String = assTool.CurrentProcess.ProcessId
        If aktproc.EndsWith(".GQ") Then
            assTool.LoadCurrentFillGQ(aktproc)
        Else
            assTool.LoadCurrentFillInProcess(aktproc)
        End If
    End Sub

    ''' <summary>
    ''' Draws a slider percent: one time in coincidenceFactor + 1 it is uniform from 0 to 100,
    ''' otherwise the skewed branch below is used. A factor of 0 always gives the uniform draw and a
    ''' factor of 3 gives it about one time in four.
    ''' </summary>
    Private Function getRandomPercent(ByVal sliderIndex As Integer, ByVal sliderCount As Integer, ByRef randomClass As Random, ByVal coincidenceFactor As Integer) As Integer
        Dim value As Integer
        Dim lowerBound, remainingSliders As Integer
        Dim tmp As Integer = randomClass.Next(0, coincidenceFactor + 1)
        Select Case tmp
            Case 0
                value = randomClass.Next(0, 101)
            Case Else
                ' Skewed branch. Example with sliderCount 5 and sliderIndex 2: a draw of 1 gives
                ' tmp 4 and a lower bound of 80. A value of 90 drawn from 80..100 is then
                ' scaled by 3/5, giving 54. At sliderIndex 0 the bound is always 100 and the scale
                ' 5/5, so the first slider always gets 100 here. Later sliders are capped lower,
                ' down to 100/sliderCount for the last one.
                tmp = randomClass.Next(0, sliderIndex + 1)
                tmp = sliderCount - tmp
                ' Converting the Double rounds to the nearest Integer: 3 sliders with tmp 2 give
                ' 66.67, which becomes 67.
                lowerBound = CType(100 / sliderCount * tmp, Integer)
                value = randomClass.Next(lowerBound, 101)
                remainingSliders = sliderCount - sliderIndex
                value = CType(value / sliderCount * remainingSliders, Integer)
        End Select
        Return value
    End Function

    ''' <summary>
    ''' Stores whether the process display is visible in assTool, where redefineFillIn and
    ''' repaintFillInPane check it. Switching off hides both panes and shows the label at 20, 20 on
    ''' the first pane's parent; the label's text is replaced with the licence message only when
    ''' this is not a demo version.
    ''' </summary>
    Public Sub switchPicInfoNotesPane(ByVal switchOn As Boolean)
        If Not ActivationFeatures.isDemoVersion() Then
            MainWindow.FillinContent.lblDemoVersionFillIn.Text = My.Resources.Resources.demoVersionNotWithThisLicence
        End If
        MainWindow.FillinContent.lblDemoVersionFillIn.Visible = Not switchOn
        assTool.CurrentFillInProcessToDisplayIsVisible = switchOn
        If Not switchOn Then

            MainWindow.FillinContent.PicInfoNotesPane.Visible = switchOn
            MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = switchOn
            ' Adding the label moves it to that parent, since a control has only one parent.
            MainWindow.FillinContent.PicInfoNotesPane.Parent.Controls.Add(MainWindow.FillinContent.lblDemoVersionFillIn)
            MainWindow.FillinContent.lblDemoVersionFillIn.Left = 20
            MainWindow.FillinContent.lblDemoVersionFillIn.Top = 20
        End If
        MainWindow.FillinContent.PicInfoNotesPane.Refresh()
        MainWindow.FillinContent.PicInfoNotesPaneSecond.Refresh()
        Logger.log(Me).Debug("fillin switcher called: " + switchOn.ToString)
    End Sub

    ''' <summary>
    ''' Maps "de-DE" and "en-GB" to a WdLanguageID, a dictionary file and a status key, saves the
    ''' setting and applies all three. Any other id leaves the enum at its default value, the
    ''' dictionary path at the bare resource folder and the status key empty.
    ''' </summary>
    Public Sub switchSpellingLanguage(ByVal languageId As String)
        Dim dictPath As String = PathConstants.Instance.ResourcePath
        Dim languageKey As String = ""
        Dim wdLang As NetOffice.WordApi.Enums.WdLanguageID
        Select Case languageId
            Case "de-DE"
                wdLang = NetOffice.WordApi.Enums.WdLanguageID.wdGerman
                dictPath += "SpellDictDE.dct"
                languageKey = "DE"
            Case "en-GB"
                wdLang = NetOffice.WordApi.Enums.WdLanguageID.wdEnglishUK
                dictPath += "SpellDictEN.dct"
                languageKey = "EN"
        End Select
        assTool.UserSettings.SpellingLanguage = languageId
        Call ChangedUserSetting(RegistryName.KeySpellingLanguage, assTool.UserSettings.SpellingLanguage)
        ' t gets the language as an Integer only when it is not Nothing.
        If Not IsNothing(t) Then
            t.currentLanguageId = CInt(wdLang)
        End If
        MainWindow.StatusLabelFillInSpellCheckerCurrentLanguageKey.Text = languageKey
        c1spellv4.MainDictionary.FileName = dictPath
    End Sub

    ''' <summary>
    ''' Uses half the split container height as the splitter position.
    ''' </summary>
    Public Sub switchShowSplitScreen(ByVal showIt As Boolean)
        switchShowSplitScreen(showIt, CInt(MainWindow.FillinContent.SplitContainerForFillIn.Height / 2))
    End Sub

    ''' <summary>
    ''' Saves the mode as text, rearranges the panes, then reloads the current process when an
    ''' assessment with processes to assess is loaded, through the ".GQ" loader for ids ending in
    ''' ".GQ".
    ''' </summary>
    Public Sub switchShowSplitScreen(ByVal showIt As Boolean, ByVal positionOfSplitter As Integer)
        assTool.UserSettings.ShowSplitScreen = showIt.ToString
        Call ChangedUserSetting(RegistryName.KeyShowSplitScreen, showIt.ToString())
        setSplitScreen(showIt, positionOfSplitter)
        If Not IsNothing(assTool.Assessment) AndAlso assTool.AllProcessesToAssess.Count > 0 Then
            If Not assTool.CurrentProcess.ProcessId.EndsWith(".GQ") Then
                assTool.LoadCurrentFillInProcess(assTool.CurrentProcess.ProcessId)
            Else
                assTool.LoadCurrentFillGQ(assTool.CurrentProcess.ProcessId)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the first pane's controls onto the second pane, matching name, size, position, tab
    ''' index and text. Rating fields, process controls, evidence and applicable combos and
    ''' rich-text boxes are drawn from the pools in GlobalControlsHolder, which grow when needed.
    ''' Popup labels, text boxes, check boxes, combo boxes and option buttons are reused by name
    ''' from the second pane or created there with their handlers. Each group's duration is logged.
    ''' </summary>
    Public Sub copyControlsForSplitScreen(ByVal currProcess As CurrentFillInProcess)
        Dim screenTwo As PictureBox = MainWindow.FillinContent.PicInfoNotesPaneSecond
        Dim start As System.DateTime = System.DateTime.Now
        Dim startRatingFieldCopy As DateTime
        Dim startProcessControlsCopy As DateTime
        Dim startEvidenceComboCopy As DateTime
        Dim startApplicableComboCopy As DateTime
        Dim startRTFCopy As DateTime
        Dim startTextBoxCopy As DateTime
        Dim startCheckBoxesCopy As DateTime
        Dim startComboBoxesCopy As DateTime
        Dim startOptionButtonsCopy As DateTime

        ' Every existing child starts hidden, so only the controls that the current process needs
        ' become visible again.
        For Each o As Control In MainWindow.FillinContent.PicInfoNotesPaneSecond.Controls
            o.Visible = False
            o.TabIndex = 0
        Next

        Dim i2, curr As Integer
        Dim oldRatingFields, newRatingFields As RatingScaleControl
        Dim newEvidenceCombo As EvidenceComboBoxControl
        Dim newApplicableCombo As ApplicableComboBoxControl

        startRatingFieldCopy = DateTime.Now
        For i As Integer = 0 To currProcess.RatingFields.Count - 1
            i2 = i
            ' Copies use the pool slots just after the process's own count: with 4 rating fields,
            ' i from 0 to 3 uses slots 5 to 8. The pool is extended whenever a slot number exceeds
            ' its Count.
            curr = i2 + currProcess.RatingFields.Count + 1

            Dim baseControlFromProcess = CType(currProcess.RatingFields.Item(i), RatingScaleControl)

            If curr > GuiParsing.GlobalControlsHolder.RatingFields.Count Then
                assTool.addGlobalRatingField(curr)
                Logger.log(Me).Debug("adding a new rating field to global")
            End If
            oldRatingFields = CType(GuiParsing.GlobalControlsHolder.RatingFields.Item(curr), RatingScaleControl)

            ' The pooled control is placed on the second pane before it takes the source control's
            ' name, bounds and text.
            addNewControlToPic(oldRatingFields, MainWindow.FillinContent.PicInfoNotesPaneSecond)
            setEssentialDataToControl(baseControlFromProcess, oldRatingFields)

        Next i
        'end ratingfields
        printTime("Rating Fields lasted", startRatingFieldCopy)

        startProcessControlsCopy = DateTime.Now
        For i As Integer = 0 To currProcess.ProcessControls.Count - 1
            i2 = i
            curr = i2 + currProcess.ProcessControls.Count + 1

            ' Process controls are handled as rating scale controls, with their own pool and the
            ' same slot numbering.
            Dim baseControlFromProcess = CType(currProcess.ProcessControls.Item(i), RatingScaleControl)
            If curr > GuiParsing.GlobalControlsHolder.ProcessControls.Count Then
                assTool.addGlobalProcessControl(curr)
                Logger.log(Me).Debug("adding a new process control to global")
            End If
            newRatingFields = CType(GuiParsing.GlobalControlsHolder.ProcessControls.Item(curr), RatingScaleControl)

            addNewControlToPic(newRatingFields, MainWindow.FillinContent.PicInfoNotesPaneSecond)
            setEssentialDataToControl(baseControlFromProcess, newRatingFields)
        Next i
        'end ratingfields
        printTime("Rating Fields lasted", startRatingFieldCopy)

        'evidence combo's
        startEvidenceComboCopy = DateTime.Now
        For i As Integer = 0 To currProcess.EvidenceComboBoxes.Count - 1
            i2 = i
            curr = i2 + currProcess.EvidenceComboBoxes.Count + 1
            Dim combo As EvidenceComboBoxControl = CType(currProcess.EvidenceComboBoxes.Item(i), EvidenceComboBoxControl)
            If curr > GuiParsing.GlobalControlsHolder.EvidenceComboBoxes.Count Then
                assTool.addGlobalEvidenceComboBox(curr)
                Logger.log(Me).Debug("adding a new evidence combo to global")
            End If
            newEvidenceCombo = CType(GuiParsing.GlobalControlsHolder.EvidenceComboBoxes.Item(curr), EvidenceComboBoxControl)
            addNewControlToPic(newEvidenceCombo, MainWindow.FillinContent.PicInfoNotesPaneSecond)
            setEssentialDataToControl(combo, newEvidenceCombo)
        Next i
        'end ratingfields
        printTime("Evidence Combo lasted", startEvidenceComboCopy)

        'applicable combo's
        startApplicableComboCopy = DateTime.Now
        For i As Integer = 0 To currProcess.ApplicableComboBoxes.Count - 1
            i2 = i
            curr = i2 + currProcess.ApplicableComboBoxes.Count + 1
            Dim combo As ApplicableComboBoxControl = CType(currProcess.ApplicableComboBoxes.Item(i), ApplicableComboBoxControl)
            If curr > GuiParsing.GlobalControlsHolder.ApplicableComboBoxes.Count Then
                assTool.addGlobalApplicableComboBox(curr)
                Logger.log(Me).Debug("adding a new evidence combo to global")
            End If
            newApplicableCombo = CType(GuiParsing.GlobalControlsHolder.ApplicableComboBoxes.Item(curr), ApplicableComboBoxControl)
            addNewControlToPic(newApplicableCombo, MainWindow.FillinContent.PicInfoNotesPaneSecond)
            setEssentialDataToControl(combo, newApplicableCombo)
        Next i
        'end Applicable Combos
        printTime("Applicable Combo lasted", startApplicableComboCopy)

        startRTFCopy = System.DateTime.Now
        ' richtextboxes
        For i As Integer = 1 To currProcess.RichTextTextBoxes.Count
            curr = i + currProcess.RichTextTextBoxes.Count
            Dim rtfBox As TorrelioTextbox.hmstextbox = CType(currProcess.RichTextTextBoxes.Item(i), TorrelioTextbox.hmstextbox)
            If curr > GuiParsing.GlobalControlsHolder.RichTextBoxes.Count Then
                'copy 'em all
                assTool.addGlobalRTFBox(curr)
            End If
            Dim newBox As TorrelioTextbox.hmstextbox = CType(GuiParsing.GlobalControlsHolder.RichTextBoxes.Item(curr), TorrelioTextbox.hmstextbox)
            newBox.ForeColor = rtfBox.ForeColor
            ' The new box keeps its own font family with a regular style, and the size is rounded
            ' to whole points, so 9.75 becomes 10.
            newBox.Font = New System.Drawing.Font(newBox.Font.FontFamily, CInt(rtfBox.Font.Size), FontStyle.Regular)
            newBox.hmssetconfig(rtfBox.IntCountLines, rtfBox.MaxEditLines)
            addNewControlToPic(newBox, MainWindow.FillinContent.PicInfoNotesPaneSecond)
            setEssentialDataToControl(rtfBox, newBox)
            ' Rtf is assigned after setEssentialDataToControl has set Text, so the formatted
            ' content replaces the plain text.
            newBox.Rtf = rtfBox.Rtf
            newBox.setCorrectPointsLocation()
        Next i
        printTime("RTF lasted", startRTFCopy)

        startTextBoxCopy = DateTime.Now
        Dim screenOnePopups As PictureBox = MainWindow.FillinContent.PicInfoNotesPane
        ' Popup Labels
        For Each oldLabel As Control In screenOnePopups.Controls
            If oldLabel.Name.StartsWith("PopupLabel.") And currProcess.PopupLabels.ContainsKey(oldLabel.Name) Then
                If currProcess.PopupLabels.Item(oldLabel.Name).VisibleForSplitScreen Then
                    ' IndexOfKey searches by Name and returns -1 when no match exists. Reusing a
                    ' found label means handlers are attached only when a label is created, so
                    ' repeated calls do not attach them twice.
                    Dim n As Integer = screenTwo.Controls.IndexOfKey(oldLabel.Name)
                    Dim newLabel As System.Windows.Forms.Label
                    If n > -1 Then
                        newLabel = DirectCast(screenTwo.Controls(n), System.Windows.Forms.Label)
                    Else
                        newLabel = New System.Windows.Forms.Label
                        newLabel.AutoSize = True
                        newLabel.BackColor = oldLabel.BackColor
                        newLabel.ForeColor = oldLabel.ForeColor
                        newLabel.Name = oldLabel.Name
                        AddHandler newLabel.Click, AddressOf showPopupText
                        AddHandler newLabel.MouseEnter, AddressOf changeCursorToHand
                        AddHandler newLabel.MouseLeave, AddressOf changeCursorToNormal
                        Logger.log(Me).Debug("added Popup Label with Name for second: " + newLabel.Name)
                        screenTwo.Controls.Add(newLabel)
                    End If
                    setEssentialDataToControl(oldLabel, newLabel)
                    newLabel.Font = oldLabel.Font
                    newLabel.Visible = True
                End If
            End If
        Next oldLabel
        printTime("Popup lasted", startTextBoxCopy)
        ' end Popup Labels
        ' Textboxes
        startTextBoxCopy = DateTime.Now
        Dim newTextBox As TextBox
        For Each oldTextBox As TextBox In currProcess.TextOnlyFields
            Dim n As Integer = screenTwo.Controls.IndexOfKey(oldTextBox.Name)
            If n > -1 Then
                newTextBox = DirectCast(screenTwo.Controls(n), TextBox)
            Else
                newTextBox = New System.Windows.Forms.TextBox
                newTextBox.ForeColor = oldTextBox.ForeColor
                newTextBox.Name = oldTextBox.Name
                ' The copy gets assTool's save, spelling, predefined-value and scroll handlers
                ' only when it is created.
                AddHandler newTextBox.LostFocus, AddressOf assTool.saveChangedUserValue
                AddHandler newTextBox.GotFocus, AddressOf assTool.c1checkspelling
                AddHandler newTextBox.GotFocus, AddressOf assTool.removePredefinedValue
                AddHandler newTextBox.Enter, AddressOf assTool.scrollPicFillInBox
                screenTwo.Controls.Add(newTextBox)
            End If
            newTextBox.Font = oldTextBox.Font
            setEssentialDataToControl(oldTextBox, newTextBox)
            newTextBox.Visible = True
        Next oldTextBox
        printTime("Textboxes lasted", startTextBoxCopy)
        ' Checkboxes
        startCheckBoxesCopy = DateTime.Now
        Dim newCheckbox As CheckBox
        For Each oldchb As CheckBox In currProcess.CheckBoxes
            Dim n As Integer = screenTwo.Controls.IndexOfKey(oldchb.Name)
            If n > -1 Then
                newCheckbox = DirectCast(screenTwo.Controls(n), CheckBox)
            Else
                newCheckbox = New System.Windows.Forms.CheckBox
                newCheckbox.Name = oldchb.Name
                AddHandler newCheckbox.Enter, AddressOf assTool.scrollPicFillInBox
                AddHandler newCheckbox.CheckedChanged, AddressOf assTool.saveChangedUserValue
                screenTwo.Controls.Add(newCheckbox)
            End If
            setEssentialDataToControl(oldchb, newCheckbox)
            ' Checked is set after the common data, and a change of value on a reused box raises
            ' CheckedChanged and so calls saveChangedUserValue.
            newCheckbox.Checked = oldchb.Checked
            newCheckbox.Visible = True
        Next oldchb
        printTime("CheckBoxes lasted", startCheckBoxesCopy)

        ' ComboBoxes
        startComboBoxesCopy = DateTime.Now
        Dim newCombobox As ComboBox
        For Each oldComboBox As ComboBox In currProcess.ComboBoxes
            Dim n As Integer = screenTwo.Controls.IndexOfKey(oldComboBox.Name)
            If n > -1 Then
                newCombobox = DirectCast(screenTwo.Controls(n), ComboBox)
            Else
                newCombobox = New System.Windows.Forms.ComboBox
                newCombobox.Name = oldComboBox.Name
                newCombobox.ForeColor = oldComboBox.ForeColor
                newCombobox.DropDownStyle = oldComboBox.DropDownStyle
                AddHandler newCombobox.Enter, AddressOf assTool.scrollPicFillInBox
                AddHandler newCombobox.LostFocus, AddressOf assTool.savecomboUserValue
                screenTwo.Controls.Add(newCombobox)
            End If
            setEssentialDataToControl(oldComboBox, newCombobox)
            ' The item list is rebuilt on every call to match the source, and Text is set only
            ' after the items exist.
            newCombobox.Items.Clear()
            For Each item As Object In oldComboBox.Items
                newCombobox.Items.Add(item)
            Next
            newCombobox.Text = oldComboBox.Text
            newCombobox.Visible = True
        Next oldComboBox
        printTime("ComboBoxes lasted", startComboBoxesCopy)

        ' OptionButtons
        startOptionButtonsCopy = DateTime.Now
        Dim newOptionButton As RadioButton
        For Each oldOptionButton As RadioButton In currProcess.OptionButtons
            Dim n As Integer = screenTwo.Controls.IndexOfKey(oldOptionButton.Name)
            If n > -1 Then
                newOptionButton = DirectCast(screenTwo.Controls(n), RadioButton)
            Else
                newOptionButton = New System.Windows.Forms.RadioButton
                newOptionButton.Name = oldOptionButton.Name
                AddHandler newOptionButton.Enter, AddressOf assTool.scrollPicFillInBox
                AddHandler newOptionButton.CheckedChanged, AddressOf assTool.saveChangedUserValue
                screenTwo.Controls.Add(newOptionButton)
            End If
            setEssentialDataToControl(oldOptionButton, newOptionButton)
            ' As with check boxes, setting Checked on an existing option button can raise
            ' CheckedChanged and the save handler.
            newOptionButton.Checked = oldOptionButton.Checked
            newOptionButton.Visible = True
        Next oldOptionButton
        printTime("OptionFields lasted", startOptionButtonsCopy)
        ' end OptionButtons

        printTime("copy to second lasted", start)
        Dim ende As System.TimeSpan = System.DateTime.Now.Subtract(start)
    End Sub

    'copies Location and Size of control
    Private Sub setEssentialDataToControl(ByRef baseControl As Control,
                                           ByRef copiedControl As Control)
        ' Also renames the target, so pooled controls take the source name and the name lookups on
        ' the second pane can find them.
        copiedControl.Name = baseControl.Name
        copiedControl.Width = baseControl.Width
        copiedControl.Height = baseControl.Height
        copiedControl.Left = baseControl.Left
        copiedControl.Top = baseControl.Top
        copiedControl.TabIndex = baseControl.TabIndex
        copiedControl.Text = baseControl.Text
    End Sub

    'Chech if global control is already in Picturebox. Set Visibility to true if yes, add if not.
    Private Sub addNewControlToPic(ByRef controlToAdd As Control,
                                   ByRef boxToDrawOn As PictureBox)
        ' IndexOf matches the control instance, not its name, so a pooled control already on the
        ' pane is only made visible.
        Dim idx = boxToDrawOn.Controls.IndexOf(controlToAdd)
        If idx > -1 Then
            boxToDrawOn.Controls.Item(idx).Visible = True
        Else

            ' Adding the control takes it off any previous parent.
            boxToDrawOn.Controls.Add(controlToAdd)
            controlToAdd.Visible = True
            Logger.log(Me).Debug("had to add to second: " + controlToAdd.Name)
        End If
    End Sub
End Class
End Namespace
