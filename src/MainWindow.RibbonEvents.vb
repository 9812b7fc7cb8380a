' Routes ribbon, status bar and timer events of the main window to the Prepare, Fill-in, Analyze
' and Reports logic in FlexGridGui, FillInGui, AnalyzeGui, ReportGui, MainWindowGui and the form's
' own helpers. Several pairs of toggle buttons behave like option buttons: the Click handler
' re-presses a button the user tried to release, and the PressedButtonChanged handler acts only
' when a button becomes pressed. The full-screen chart window and the second-screen window are
' created on demand and placed on the first monitor other than the main form's. Their close events
' release the matching toggle, and the flags FullScreenClosedByOther, SecondWindowClosedByOther
' and SecondWindowClosedByMainWindow tell the toggle handlers which side started the close. A
' timer tick watches the monitor count to enable or disable the second-screen toggle, and a lazily
' built text box shows PAM content while the pointer is over its ribbon label.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Exception
Imports System.Resources
Imports Torrelio.QuestTool.FillIn
Imports Torrelio.QuestTool.Reporting
Imports C1.Win.C1Chart
Imports Torrelio.QuestTool.Analyze
Imports C1.Win.C1Ribbon

Partial Public Class MainWindow
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Ribbon"

    '====================================================================== 
    ' START Events on Ribbon Page Prepare
    '====================================================================== 

    ' Prepare: use rating suggestions yes/no
    Private Sub ribbonToggleButtonPrepareRatingSuggestion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonPrepareRatingSuggestion.Click
        ' A click on an already pressed toggle would release it. Pressing it again here keeps the
        ' rating-suggestion option from ending up with nothing selected.
        If Not ribbonToggleButtonPrepareRatingSuggestion.Pressed Then
            ribbonToggleButtonPrepareRatingSuggestion.Pressed = True
        End If
    End Sub
    Private Sub ribbonToggleButtonPrepareRatingSuggestion_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonPrepareRatingSuggestion.PressedButtonChanged
        ' Only the change to pressed does anything; a release is ignored. The value goes both to
        ' SaveRatingCalculation and to ChangedUserSetting under the KeyRatingCalculation key.
        If ribbonToggleButtonPrepareRatingSuggestion.Pressed Then
            SaveRatingCalculation(RegistryName.ValueRatingWithSuggestions)
            ChangedUserSetting(RegistryName.KeyRatingCalculation, RegistryName.ValueRatingWithSuggestions)
        End If

    End Sub

    ' Prepare: stepscale rating
    Private Sub ribbonToggleButtonPrepareStepcaleRating_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonPrepareStepcaleRating.PressedButtonChanged
        ' Step-scale and checkbox rating write different values to the same KeyRatingType setting.
        ' Each handler writes only when its own button becomes pressed, so the button pressed last
        ' decides the stored type.
        If ribbonToggleButtonPrepareStepcaleRating.Pressed Then
            SaveRatingType(RegistryName.ValueStepScale)
            ChangedUserSetting(RegistryName.KeyRatingType, RegistryName.ValueStepScale)
        End If

    End Sub

    ' Prepare: checkbox rating
    Private Sub ribbonToggleButtonPrepareCheckboxRating_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonPrepareCheckboxRating.PressedButtonChanged
        ' Counterpart of the step-scale handler, with the same key and ValueCheckBox as the value.
        If ribbonToggleButtonPrepareCheckboxRating.Pressed Then
            SaveRatingType(RegistryName.ValueCheckBox)
            ChangedUserSetting(RegistryName.KeyRatingType, RegistryName.ValueCheckBox)
        End If
    End Sub

    ' Prepare: select highest capability level
    Private Sub ribbonComboBoxPrepareHighestCapabilityLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonComboBoxPrepareHighestCapabilityLevel.SelectedIndexChanged
        ' With no selected item there is nothing to store, and reading Text from Nothing would
        ' fail.
        If ribbonComboBoxPrepareHighestCapabilityLevel.SelectedItem Is Nothing Then
            Return
        End If
        ' The item text is the level itself and must be a whole number, because it goes through
        ' CInt below. Non-numeric text would raise InvalidCastException there, after the save and
        ' the tree rebuild have already run.
        Dim selectedHighestMaxCL As String = ribbonComboBoxPrepareHighestCapabilityLevel.SelectedItem.Text

        ' The level is stored before the trees are rebuilt, so the rebuild and the slider update
        ' run with the new level already saved.
        SaveMaxCL(selectedHighestMaxCL)

        ' regenerate Navigation Tree to remove unused process'.
        FlexGridGui.updatePrepareNavigationTrees(False)
        FlexGridGui.updateFillInNavigationTrees()

        '' in fill-in hide unused sliders
        FillInGui.hideUnusedSliders(CInt(selectedHighestMaxCL))
    End Sub

    ' Prepare: resetOrder
    Private Sub ribbonButtonPrepareResetOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonPrepareResetOrder.Click
        ' Restores the assessment order as a whole. The sort-up and sort-down buttons below change
        ' it step by step.
        setAssessmentOrderToOriginalValues()
    End Sub

    Private Sub ribbonButtonPrepareSortUp_Click(sender As Object, e As System.EventArgs) Handles ribbonButtonPrepareSortUp.Click
        ' The argument gives the direction: -1 here, and 1 for the sort-down button.
        FlexGridGui.doPrepareSort(-1)
    End Sub

    Private Sub ribbonButtonPrepareSortDown_Click(sender As Object, e As System.EventArgs) Handles ribbonButtonPrepareSortDown.Click
        FlexGridGui.doPrepareSort(1)
    End Sub

    '====================================================================== 
    ' END Events on Ribbon Page Prepare
    '====================================================================== 

    '====================================================================== 
    ' START Events on Ribbon Page Analyze
    '====================================================================== 

    Private Sub ribbonButtonAnalyzeNavFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeNavFirst.Click
        ' Chart navigation is driven by keyword. The four buttons pass "first", "previous", "next"
        ' and "last" to goToChart, always with the Analyze charting component as target.
        goToChart(AnalyzeContent.ChartingComponent, "first")
    End Sub
    Private Sub ribbonButtonAnalyzeNavPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeNavBack.Click
        goToChart(AnalyzeContent.ChartingComponent, "previous")

    End Sub
    Private Sub ribbonButtonAnalyzeNavNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeNavNext.Click
        goToChart(AnalyzeContent.ChartingComponent, "next")

    End Sub
    Private Sub ribbonButtonAnalyzeNavLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeNavLast.Click
        goToChart(AnalyzeContent.ChartingComponent, "last")

    End Sub

    ' Analyze: show values
    ' this handles if user deselect the current selection
    Private Sub ribbonToggleButtonAnalyzeValuesPercent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeValuesPercent.Click
        ' Percent and rating value display exclude each other but may both be off. If a click
        ' leaves this button released and the rating button is also up, the chart is told to show
        ' no values. Pressing is handled in PressedButtonChanged instead.
        If Not (ribbonToggleButtonAnalyzeValuesPercent.Pressed Or ribbonToggleButtonAnalyzeValuesRating.Pressed) Then
            AnalyzeGui.showValuesChanged(RegistryName.ValueChartsShowValuesNone, AnalyzeContent.ChartingComponent)
        End If
    End Sub
    Private Sub ribbonToggleButtonAnalyzeValuesPercent_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeValuesPercent.PressedButtonChanged
        ' Release is left to the Click handler above, which sends None only when both value
        ' buttons are up.
        If ribbonToggleButtonAnalyzeValuesPercent.Pressed Then
            AnalyzeGui.showValuesChanged(RegistryName.ValueChartsShowValuesPercent, AnalyzeContent.ChartingComponent)
        End If
    End Sub

    Private Sub ribbonToggleButtonAnalyzeValuesRating_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeValuesRating.Click
        ' Same check as the percent Click handler: a click that leaves both value buttons released
        ' switches the value labels off.
        If Not (ribbonToggleButtonAnalyzeValuesPercent.Pressed Or ribbonToggleButtonAnalyzeValuesRating.Pressed) Then
            AnalyzeGui.showValuesChanged(RegistryName.ValueChartsShowValuesNone, AnalyzeContent.ChartingComponent)
        End If
    End Sub
    Private Sub ribbonToggleButtonAnalyzeValuesRating_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeValuesRating.PressedButtonChanged
        If ribbonToggleButtonAnalyzeValuesRating.Pressed Then
            AnalyzeGui.showValuesChanged(RegistryName.ValueChartsShowValuesRating, AnalyzeContent.ChartingComponent)
        End If
    End Sub

    ' Analyze: what to show
    Private Sub ribbonComboBoxAnalyzeWhatToShow_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonComboBoxAnalyzeWhatToShow.SelectedIndexChanged
        ' The index, not the text, is passed on, so AnalyzeGui depends on the item order of this
        ' combo box.
        Dim rName As RibbonComboBox = ribbonComboBoxAnalyzeWhatToShow
        AnalyzeGui.whatToShowChanged(rName.SelectedIndex, AnalyzeContent.ChartingComponent)
    End Sub

    ' Analyze: Show 3D
    Private Sub ribbonToggleButtonAnalyzeShow3D_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeShow3D.PressedButtonChanged
        ' Pressed is already a Boolean, so the CType leaves the value unchanged. The chart follows
        ' the button state in both directions.
        AnalyzeGui.show3D(CType(ribbonToggleButtonAnalyzeShow3D.Pressed, Boolean), AnalyzeContent.ChartingComponent)
    End Sub

    ' Analyze: filled or not
    Private Sub ribbonToggleButtonAnalyzeShowFilled_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeShowFilled.PressedButtonChanged
        ' Both the pressed and the released state are passed on, unlike the option-style toggles
        ' above.
        AnalyzeGui.showFilledChanged(ribbonToggleButtonAnalyzeShowFilled.Pressed, AnalyzeContent.ChartingComponent)
    End Sub

    ' Analyze: Axis horizontal
    Private Sub ribbonToggleButtonAnalyzeHorizontal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeHorizontal.Click
        ' The horizontal and vertical axis toggles form an exclusive pair. Re-pressing on click
        ' keeps one orientation selected.
        If Not ribbonToggleButtonAnalyzeHorizontal.Pressed Then
            ribbonToggleButtonAnalyzeHorizontal.Pressed = True
        End If
    End Sub

    Private Sub ribbonToggleButtonAnalyzeHorizontal_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeHorizontal.PressedButtonChanged
        If ribbonToggleButtonAnalyzeHorizontal.Pressed Then
            AnalyzeGui.orientationChanged(RegistryName.ValueChartsAxisHorizontal, AnalyzeContent.ChartingComponent)
        End If
    End Sub

    ' Analyze: Axis vertical
    Private Sub ribbonToggleButtonAnalyzeVertical_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeVertical.Click
        If Not ribbonToggleButtonAnalyzeVertical.Pressed Then
            ribbonToggleButtonAnalyzeVertical.Pressed = True
        End If
    End Sub
    Private Sub ribbonToggleButtonAnalyzeVertical_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeVertical.PressedButtonChanged
        If ribbonToggleButtonAnalyzeVertical.Pressed Then
            AnalyzeGui.orientationChanged(RegistryName.ValueChartsAxisVertical, AnalyzeContent.ChartingComponent)
        End If
    End Sub

    ' Analyze: Change Fontsize bigger
    Private Sub ribbonButtonAnalyzeFontBigger_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeFontBigger.Click
        ' True enlarges and False reduces the chart font; fontChanged does the resizing itself.
        AnalyzeGui.fontChanged(AnalyzeContent.ChartingComponent, True)
    End Sub

    ' Analyze: Change Fontsize smaller
    Private Sub ribbonButtonAnalyzeFontSmaller_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeFontSmaller.Click
        AnalyzeGui.fontChanged(AnalyzeContent.ChartingComponent, False)
    End Sub

    ' Analyze: CopyToClipboard
    Private Sub ribbonButtonAnalyzeCopyToClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeCopyToClipboard.Click
        AnalyzeGui.copyChartToClipboard(AnalyzeContent.ChartingComponent)
    End Sub

    ' Analyze: Full Screen
    Private Sub ribbonToggleButtonAnalyzeFullScreen_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeFullScreen.PressedButtonChanged

        ' The same handler opens and closes the full-screen chart. Pressing creates the window;
        ' releasing passes it to copySettings with False and drops the reference.
        Dim mainScreen As System.Windows.Forms.Screen
        Dim secondScreen As System.Windows.Forms.Screen
        If ribbonToggleButtonAnalyzeFullScreen.Pressed Then

            ' show full screen window. If no second screen display it on same monitor.
            If IsNothing(_ChartsFullScreenWindow) Then
                ' The window is created only when none exists, so a press event while one is open
                ' does not create a duplicate.
                _ChartsFullScreenWindow = New ChartWindow()

                ' set theme
                _ChartsFullScreenWindow.VisualStyle = Me.VisualStyle

                ' copy Analyze Screen settings to full screen
                AnalyzeGui.copySettings(Me, _ChartsFullScreenWindow, True)

                ' Picks the first monitor in AllScreens that is not the one holding the main form.
                ' With three monitors and the main form on the second, the first is chosen; with
                ' one monitor secondScreen stays Nothing.
                mainScreen = System.Windows.Forms.Screen.FromControl(Me)
                secondScreen = Nothing
                For Each s As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
                    If Not (s.Equals(mainScreen)) Then
                        secondScreen = s
                        Exit For
                    End If
                Next

                ' Without a second monitor the window keeps its default start position on the
                ' current monitor.
                If IsNothing(secondScreen) Then
                    ' show chart on the same screen 
                Else
                    ' StartPosition must be Manual before Show, otherwise WinForms places the
                    ' window itself and ignores the Bounds set next. Maximizing after setting
                    ' Bounds makes the window fill that monitor.
                    _ChartsFullScreenWindow.StartPosition = FormStartPosition.Manual
                    _ChartsFullScreenWindow.Bounds = secondScreen.Bounds
                    _ChartsFullScreenWindow.WindowState = FormWindowState.Maximized
                End If
                ' Hooked to FormClosing, so the toggle is released as soon as the window begins to
                ' close. That release brings control back into this handler's Else branch.
                AddHandler _ChartsFullScreenWindow.FormClosing, AddressOf chartsFullScreenWindow_FormClosed
                _ChartsFullScreenWindow.Show()
            End If
        Else
            ' This branch runs when the toggle is released, by the user or by
            ' chartsFullScreenWindow_FormClosed. When the flag is clear the window is closed here.
            ' When it is set the window is already closing, so only its settings are taken and the
            ' reference is dropped.
            If (Not IsNothing(_ChartsFullScreenWindow)) And Not FullScreenClosedByOther Then
                ' get size (move to correct screen). make it invisible?
                AnalyzeGui.copySettings(Me, _ChartsFullScreenWindow, False)
                ' Close raises FormClosing, whose handler sets the toggle's Pressed to False,
                ' which it already is at this point.
                _ChartsFullScreenWindow.Close()
                _ChartsFullScreenWindow = Nothing
                ' The window's own FormClosing set the flag; cleared for the next window.
                FullScreenClosedByOther = False
            ElseIf (Not IsNothing(_ChartsFullScreenWindow)) And FullScreenClosedByOther Then
                ' get size (move to correct screen). make it invisible?
                AnalyzeGui.copySettings(Me, _ChartsFullScreenWindow, False)
                '' do not call close on a closing Window:
                _ChartsFullScreenWindow = Nothing
                ' Reset so the next full-screen window starts with the flag cleared.
                FullScreenClosedByOther = False
            End If

        End If
    End Sub
    '====================================================================== 
    ' END Events on Ribbon Page Analyze
    '====================================================================== 


    '====================================================================== 
    ' START Events on Ribbon Page Reports
    '====================================================================== 

    ' Reports: Description
    Private Sub ribbonComboBoxReportsDescription_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonComboBoxReportsDescription.SelectedIndexChanged
        ReportsContent.descriptionChanged()
    End Sub

    ' Reports: Includenotes in report
    Private Sub ribbonToggleButtonReportsIncludeNotesInReport_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportsIncludeNotesInReport.PressedButtonChanged
        ' ReportGui may be Nothing. In that case the toggle only changes its own state and nothing
        ' is passed on.
        If Not IsNothing(ReportGui) Then
            ReportGui.includeNotesChanged(ribbonToggleButtonReportsIncludeNotesInReport.Pressed)
        End If
    End Sub

    ' Reports: Includecharts and legend
    Private Sub ribbonToggleButtonReportsIncludeCharts_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportsIncludeCharts.PressedButtonChanged
        If Not IsNothing(ReportGui) Then
            ReportGui.includeChartsLegendChanged(ribbonToggleButtonReportsIncludeCharts.Pressed)
        End If

    End Sub

    '' reports : standard sequence :
    Private Sub ribbonToggleButtonReportsSequenceRefModel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportsSequenceRefModel.Click
        ' The reference-model and own-sequence toggles exclude each other. Re-pressing on click
        ' keeps one of them selected.
        If Not ribbonToggleButtonReportsSequenceRefModel.Pressed Then
            ribbonToggleButtonReportsSequenceRefModel.Pressed = True
        End If
    End Sub

    Private Sub ribbonToggleButtonReportsSequenceRefModel_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportsSequenceRefModel.PressedButtonChanged
        Dim selRepGui As Integer
        ' Each variable is 1 only when this button is pressed and the matching GUI object exists.
        ' With Option Strict Off, selRepGui Or selAnalyzeGui is a bitwise Or of the two integers,
        ' read as True when nonzero. For example, 1 Or 0 gives 1, which is True.
        selRepGui = If(ribbonToggleButtonReportsSequenceRefModel.Pressed AndAlso Not IsNothing(ReportGui), 1, 0)
        Dim selAnalyzeGui As Integer
        selAnalyzeGui = If(ribbonToggleButtonReportsSequenceRefModel.Pressed AndAlso Not IsNothing(AnalyzeGui), 1, 0)
        If selRepGui Or selAnalyzeGui Then
            ' Select Case True takes the first Case whose expression is True. On the Step4 tab the
            ' report sequence changes, on Step3 the Analyze chart, and on any other tab nothing
            ' happens.
            Select Case True
                Case ribbonTabStep4.Selected
                    ' True selects the reference-model order; the own-sequence handler passes
                    ' False.
                    If selRepGui = 1 Then ReportGui.standardSequenceChanged(True)
                Case ribbonTabStep3.Selected
                    AnalyzeGui.standardSequenceChanged(True, AnalyzeContent.ChartingComponent)
            End Select
        End If
    End Sub

    Private Sub ribbonToggleButtonReportsSequenceOwn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportsSequenceOwn.Click
        If Not ribbonToggleButtonReportsSequenceOwn.Pressed Then
            ribbonToggleButtonReportsSequenceOwn.Pressed = True
        End If
    End Sub

    Private Sub ribbonToggleButtonReportsSequenceOwn_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportsSequenceOwn.PressedButtonChanged
        Dim selRepGui As Integer
        ' Mirror of the reference-model handler, passing False to whichever of the report tab or
        ' chart tab is selected.
        selRepGui = If(ribbonToggleButtonReportsSequenceOwn.Pressed AndAlso Not IsNothing(ReportGui), 1, 0)
        Dim selAnalyzeGui As Integer
        selAnalyzeGui = If(ribbonToggleButtonReportsSequenceOwn.Pressed AndAlso Not IsNothing(AnalyzeGui), 1, 0)
        If selRepGui Or selAnalyzeGui Then
            Select Case True
                Case ribbonTabStep4.Selected
                    If selRepGui = 1 Then ReportGui.standardSequenceChanged(False)
                Case ribbonTabStep3.Selected
                    AnalyzeGui.standardSequenceChanged(False, AnalyzeContent.ChartingComponent)
            End Select
        End If
    End Sub
    Private Sub ribbonToggleButtonReportsShowMSWord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportsShowMSWord.Click
        ' Word and Excel visibility are switched through MainWindowGui, whichever ribbon tab is
        ' active.
        MainWindowGui.switchWordToVisible()
    End Sub
    Private Sub ribbonToggleButtonReportsShowExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportsShowExcel.Click
        MainWindowGui.switchExcelToVisible()
    End Sub
    Private Sub ribbonToggleButtonReportsEnableMacros_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportsEnableMacros.Click
        ' Macros for Word are enabled only when a ReportGui exists, even though the call itself
        ' goes to MainWindowGui.
        If Not IsNothing(ReportGui) Then
            MainWindowGui.enableMacrosForWord()
        End If
    End Sub

    Private Sub ribbonToggleButtonReportsFormatNotes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportsFormatNotes.Click
        MainWindowGui.wordFormatNotesAsUserValue()
    End Sub
    Private Sub ribbonButtonReportsCreateIdentifiers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonReportsCreateIdentifiers.Click
        ReportGui.getAllIdentifiers()
    End Sub

    '====================================================================== 
    ' END Events on Ribbon Page Reports
    '====================================================================== 

    '====================================================================== 
    ' START Events on Ribbon Page FillIn
    '====================================================================== 
    '' - navigation panel
    Private Sub ribbonButtonFillinNavFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonFillinNavFirst.Click
        ' Search lists are cleared before every process jump, so they do not stay filled across
        ' it.
        SearchGui.clearAllLists()
        goToFirstProcess()
    End Sub
    Private Sub ribbonButtonFillinNavBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonFillinNavBack.Click
        ' One back button serves both the Fill-in tab (Step2) and the Analyze tab (Step3), with
        ' tabs compared by Name. On Step3 the Analyze handler is called directly, with its own
        ' button as sender.
        Select Case ribbonMain.SelectedTab.Name
            Case ribbonTabStep2.Name
                SearchGui.clearAllLists()
                goToPreviousProcess()
            Case ribbonTabStep3.Name
                ribbonButtonAnalyzeNavPrevious_Click(ribbonButtonAnalyzeNavBack, New EventArgs)
        End Select
    End Sub

    Private Sub ribbonButtonFillinNavNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonFillinNavNext.Click
        ' Dispatches like the back button: Step2 moves to the next process, Step3 to the next
        ' chart, and other tabs do nothing.
        Select Case ribbonMain.SelectedTab.Name
            Case ribbonTabStep2.Name
                SearchGui.clearAllLists()
                goToNextProcess()
            Case ribbonTabStep3.Name
                ribbonButtonAnalyzeNavNext_Click(ribbonButtonAnalyzeNavNext, New EventArgs)
        End Select
    End Sub

    Private Sub ribbonButtonFillinNavLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonFillinNavLast.Click
        ' First and last ignore the selected tab and always jump within the processes.
        SearchGui.clearAllLists()
        goToLastProcess()
    End Sub

    Private Sub ribbonComboBoxFillinDescription_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonComboBoxFillinDescription.SelectedIndexChanged
        ' Only the index is passed on, so the meaning of each entry depends on the item order of
        ' this combo box.
        checkDescriptionIntensityChanged(ribbonComboBoxFillinDescription.SelectedIndex)
    End Sub

    Private Sub ribbonButtonFillinDescFontBigger_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonFillinDescFontBigger.Click
        ' All four font buttons call the same routine with the clicked button. It has only the
        ' button object to tell bigger from smaller and description from notes.
        NotesDescFontSizes.changeFontSizeByButton(CType(sender, RibbonButton))
    End Sub

    Private Sub ribbonButtonFillinDescFontSmaller_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonFillinDescFontSmaller.Click
        NotesDescFontSizes.changeFontSizeByButton(CType(sender, RibbonButton))
    End Sub

    '' Notes Navigator
    Private Sub ribbonComboBoxFillinNotes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonComboBoxFillinNotes.SelectedIndexChanged
        checkNotesIntensityChanged(ribbonComboBoxFillinNotes.SelectedIndex)
    End Sub

    Private Sub ribbonButtonFillinNotesFontBigger_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonFillinNotesFontBigger.Click
        NotesDescFontSizes.changeFontSizeByButton(CType(sender, RibbonButton))
    End Sub
    Private Sub ribbonButtonFillinNotesFontSmaller_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonFillinNotesFontSmaller.Click
        NotesDescFontSizes.changeFontSizeByButton(CType(sender, RibbonButton))
    End Sub

    '' changing assessment language
    Private Sub ribbonComboBoxPrepareAssessmentLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonComboBoxPrepareAssessmentLanguage.SelectedIndexChanged
        ' The Name of the selected item holds the language id. languageChanged runs only when that
        ' id differs from the current assessment language, so re-selecting the active language
        ' does nothing. SelectedItem must be set here, since Name is read from it without a check.
        Dim rName As RibbonComboBox = CType(sender, RibbonComboBox)
        If Not AssessmentConfiguration.CurrentAssessmentLanguageId.Equals(CType(rName.SelectedItem, RibbonItem).Name) Then
            MainWindowGui.languageChanged(sender, Nothing)
        End If
    End Sub

    Private Sub ribbonComboBoxFillinAssessmentLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonComboBoxFillinAssessmentLanguage.SelectedIndexChanged
        Dim rName As RibbonComboBox = CType(sender, RibbonComboBox)
        ' Fill-in copy of the Prepare language handler. Both pass on the sender, so
        ' languageChanged receives the combo box that fired.
        If Not AssessmentConfiguration.CurrentAssessmentLanguageId.Equals(CType(rName.SelectedItem, RibbonItem).Name) Then
            MainWindowGui.languageChanged(sender, Nothing)
        End If
    End Sub

    Private Sub ribbonButtonFillinSpellCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonFillinSpellCheck.Click
        ' The lists are cleared first. SetMouseNormal restores the normal cursor once
        ' checkSpelling has returned.
        SearchGui.clearAllLists()
        checkSpelling()
        SetMouseNormal()
    End Sub

    '' Merge assessments
    Private Sub ribbonButtonFillinMerge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonFillinMerge.Click
        MainWindowGui.mergeAssessments()
    End Sub

    '' Split Screen
    Private Sub ribbonToggleButtonShowSplitScreen_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonFillinShowSplitScreen.PressedButtonChanged

        ' UserSettings keeps ShowSplitScreen as text, which is compared with the Boolean's
        ' ToString, True or False. If the stored value is False and the button is pressed, "True"
        ' differs, so the view is switched; if the stored value is True and the button is pressed,
        ' nothing is called.
        If Not IsNothing(AssessmentTool) Then
            If Not IsNothing(AssessmentTool.UserSettings) Then
                Dim isSplitScreenPressed As Boolean = ribbonToggleButtonFillinShowSplitScreen.Pressed
                If Not AssessmentTool.UserSettings.ShowSplitScreen.Equals(isSplitScreenPressed.ToString) Then
                    FillInGui.switchShowSplitScreen(isSplitScreenPressed)
                End If
            End If
        End If
    End Sub

    '' Toolbar Alignment right or left 
    Private Sub ribbonToggleButtonFillinToolbarRightAligned_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonFillinToolbarRightAligned.Click
        ' Same string comparison as the split-screen handler, made against
        ' NotesToolBarMenuAlignment, so the alignment changes only when the button state differs
        ' from the stored value.
        If Not IsNothing(AssessmentTool) Then
            If Not IsNothing(AssessmentTool.UserSettings) Then
                If Not AssessmentTool.UserSettings.NotesToolBarMenuAlignment.Equals(ribbonToggleButtonFillinToolbarRightAligned.Pressed.ToString) Then
                    MainWindowGui.changeToolBarAlignment(ribbonToggleButtonFillinToolbarRightAligned.Pressed)
                End If
            End If
        End If
    End Sub
#End Region
    '====================================================================== 
    ' END Events on Ribbon Page FillIn
    '====================================================================== 

#Region "Window and Second window"
    ' This is the Analyze chart screen
    Public ReadOnly Property ChartsFullScreenWindow() As ChartWindow
        Get
            ' Nothing whenever no full-screen chart is open; the full-screen toggle handler sets
            ' and clears the field.
            Return _ChartsFullScreenWindow
        End Get
    End Property

    Public ReadOnly Property SecondWindow() As SecondScreenWindow
        Get
            ' Nothing while no second-screen window is open.
            Return _secondWindow
        End Get
    End Property

    ''' <summary>
    ''' When True, the full-screen toggle handler treats the window as already closing: it drops the
    ''' reference without calling Close and then resets the flag to False.
    ''' </summary>
    Public Property FullScreenClosedByOther As Boolean
        Get
            Return fullscreenclose
        End Get
        Set(ByVal value As Boolean)
            fullscreenclose = value
        End Set
    End Property

    Private Sub ribbonToggleButtonShowSecondScreen_PressedButtonChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ribbonToggleButtonShowSecondScreen.PressedButtonChanged
        Try
            If ribbonToggleButtonShowSecondScreen.Pressed Then
                ' A new window is built only when none exists, and both close flags start as False
                ' for it.
                If IsNothing(_secondWindow) Then
                    _secondWindow = New SecondScreenWindow()
                    SecondWindowClosedByMainWindow = False
                    SecondWindowClosedByOther = False

                    ' set theme
                    _secondWindow.VisualStyle = Me.VisualStyle
                    Dim mainScreen As System.Windows.Forms.Screen
                    Dim secondScreen As System.Windows.Forms.Screen

                    ' Monitor selection works as for the full-screen chart: the first monitor
                    ' other than the main form's. With a single monitor the window opens at its
                    ' default position.
                    mainScreen = System.Windows.Forms.Screen.FromControl(Me)
                    secondScreen = Nothing
                    For Each s As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
                        If Not (s.Equals(mainScreen)) Then
                            secondScreen = s
                            Exit For
                        End If
                    Next
                    If IsNothing(secondScreen) Then
                        ' no second screen
                    Else
                        _secondWindow.StartPosition = FormStartPosition.Manual
                        _secondWindow.Bounds = secondScreen.Bounds
                        _secondWindow.WindowState = FormWindowState.Maximized
                    End If


                    ' initialize runs before the FormClosed handler is attached and before Show.
                    _secondWindow.initialize()
                    ' FormClosed releases the toggle, which calls this handler again with Pressed
                    ' False.
                    AddHandler _secondWindow.FormClosed, AddressOf secondWindow_FormClosed
                    _secondWindow.Show()
                End If
            End If

            ' This will be also triggered when the window is closed by the user
            If Not SecondWindowClosedByOther Then
                ' The close path is skipped when SecondWindowClosedByOther is set;
                ' secondWindow_FormClosed clears the reference instead.
                ' SecondWindowClosedByMainWindow is set before Close, so it already holds while
                ' the window's close events run.
                If (Not ribbonToggleButtonShowSecondScreen.Pressed) AndAlso Not IsNothing(_secondWindow) Then
                    SecondWindowClosedByMainWindow = True
                    _secondWindow.Close()
                    ' Dropping the reference lets the next press create a fresh window.
                    _secondWindow = Nothing
                End If
            End If

        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub secondWindow_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Keeps the ribbon button in step with the closed window.
        ribbonToggleButtonShowSecondScreen.Pressed = False
        ' The reference is cleared here only when SecondWindowClosedByOther is set, because in
        ' that case the toggle handler skips its own cleanup.
        If SecondWindowClosedByOther Then
            _secondWindow = Nothing
        End If
    End Sub

    Private Sub chartsFullScreenWindow_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Releasing the toggle runs the Else branch of the full-screen handler.
        ribbonToggleButtonAnalyzeFullScreen.Pressed = False
    End Sub


    '' make sure second window is on the right screen
    Private Sub TimerCheckScreens_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim screens() As Screen
        screens = Screen.AllScreens

        ' Work is done only when the monitor count differs from the one seen at the last tick. Two
        ' monitors followed by two again returns at once. A drop to one releases the second-screen
        ' toggle, if a second window exists, and then disables the toggle.
        If screens.Count = _CheckScreenLastCount Then
            Return
        End If

        _CheckScreenLastCount = screens.Count

        If screens.Count > 1 Then
            Me.ribbonToggleButtonShowSecondScreen.Enabled = True

            ' With the Step2 tab active, the once-asked flag is set when more than one monitor
            ' appears. It is cleared again when the count falls to one.
            If ribbonMain.SelectedTab.Name = ribbonTabStep2.Name Then
                If Not _ShowSecondScreenOnceAsked Then
                    _ShowSecondScreenOnceAsked = True
                End If
            End If

        Else
            _ShowSecondScreenOnceAsked = False
            If Not IsNothing(Me.SecondWindow) Then
                ' Releasing the toggle runs its PressedButtonChanged handler, which closes the
                ' second window before the button is disabled.
                Me.ribbonToggleButtonShowSecondScreen.Pressed = False
            End If
            Me.ribbonToggleButtonShowSecondScreen.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Checks, if the given form is visible on the screen.
    ''' </summary>
    ''' <returns>True if visible, false otherwise.</returns>
    Public Function IsOnScreen(form As Form) As Boolean
        ' A screen counts only if its working area holds the whole form rectangle, so a form
        ' straddling two monitors gives False. For example, a 300-wide form at Left 1800 on a
        ' 1920-wide primary screen ends at 2100, outside the primary. Its left edge also lies
        ' outside a monitor starting at 1920, so the result is False.
        For Each scr As Screen In Screen.AllScreens
            Dim formRectangle As New Rectangle(form.Left, form.Top, form.Width, form.Height)
            If scr.WorkingArea.Contains(formRectangle) Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region "testFunctions"
    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        ' Reloads all colours, then reapplies the user's stored WindowVisualStyle.
        ToolSettings.ColorManager.loadAll()
        MainWindowGui.changeVisualStyle(AssessmentTool.UserSettings.WindowVisualStyle)
    End Sub

    Private Sub btnTest2_Click(sender As Object, e As EventArgs) Handles btnTest2.Click
        ToolSettings.ColorManager.saveInitialAll()
    End Sub

#End Region

#Region "PAM_Label"

    ' form input control
    ''' <summary>
    ''' Created on first read of this property, then added to the form's controls and kept on top.
    ''' Later reads return the same box.
    ''' </summary>
    Public ReadOnly Property PAM_LABEL As System.Windows.Forms.TextBox
        Get
            'tooltip with notes
            If IsNothing(_pamLabel) Then
                ' The box stays hidden until the PAM ribbon label is hovered, and leaving the box
                ' itself hides it again.
                _pamLabel = New System.Windows.Forms.TextBox
                _pamLabel.Visible = False
                AddHandler _pamLabel.MouseLeave, AddressOf pamLabel_MouseLeave
                _pamLabel.BorderStyle = BorderStyle.FixedSingle

                ' Colours and font come from ColorManager through data bindings rather than fixed
                ' values.
                _pamLabel.DataBindings.Add(New Binding("BackColor", ToolSettings.ColorManager.Instance(), "FlexGridLabelBackColor"))
                _pamLabel.DataBindings.Add(New Binding("ForeColor", ToolSettings.ColorManager.Instance(), "FlexGridLabelForeColor"))
                _pamLabel.DataBindings.Add(New Binding("Font", ToolSettings.ColorManager.Instance().FontTool, "Font"))

                _pamLabel.Name = "PAM_LABEL"
                _pamLabel.Multiline = True
                ' Multiline and read-only, so the box displays text but does not accept edits.
                _pamLabel.ReadOnly = True

                ' Fixed 300 by 300 size; ribbonLabelPam_MouseEnter uses this width to right-align
                ' the box.
                _pamLabel.Width = 300
                _pamLabel.Height = 300

                ' Added to the form's own Controls and brought to the front, so it draws above the
                ' form's other controls.
                Me.Controls.Add(_pamLabel)

                _pamLabel.BringToFront()
            End If
            Return _pamLabel
        End Get
    End Property

    Private Sub pamLabel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        ' The sender is the text box this handler was attached to in PAM_LABEL.
        Dim senderBox As TextBox = CType(sender, TextBox)
        senderBox.Visible = False
    End Sub

    Private Sub ribbonLabelPam_MouseEnter(sender As Object, e As EventArgs) Handles ribbonLabelPAM.MouseEnter
        Dim pamRibbonLabel As RibbonLabel = CType(sender, RibbonLabel)

        ' Uses the field, not PAM_LABEL, so the box must already exist from an earlier read of
        ' that property; otherwise _pamLabel is Nothing here.
        _pamLabel.Visible = True

        Dim labelWidth As Integer = _pamLabel.Width
        ' Right-aligns the box 20 pixels inside the form's width, at a fixed top of 55. A form
        ' width of 1200 and a box width of 300 give x = 880.
        Dim x As Integer = (Me.Width - 20) - labelWidth
        Dim y As Integer = 55

        _pamLabel.Location = New System.Drawing.Point(x, y)

    End Sub
    Private Sub ribbonLabelPam_MouseLeave(sender As Object, e As EventArgs) Handles ribbonLabelPAM.MouseLeave
        ' Hides the box on leaving the label; the box's own MouseLeave handler hides it as well.
        _pamLabel.Visible = False
    End Sub
#End Region

    Private Sub StatusLabelCurrentChartId_MouseEnter(sender As Object, e As EventArgs) Handles StatusLabelAnalyzeCurrentChartId.MouseEnter
        ' Hovering is tracked here because the click is handled on the whole StatusStrip, not on
        ' the chart id label.
        _ChartIdMouseOver = True
    End Sub

    Private Sub StatusLabelAnalyzeCurrentChartId_MouseLeave(sender As Object, e As EventArgs) Handles StatusLabelAnalyzeCurrentChartId.MouseLeave
        _ChartIdMouseOver = False
    End Sub

    Private Sub C1StatusBar1_Click(sender As Object, e As EventArgs) Handles StatusStrip.Click
        ' Copies only when the pointer was on the chart id label and the label shows an id.
        If _ChartIdMouseOver AndAlso Not String.IsNullOrEmpty(StatusLabelAnalyzeCurrentChartId.Text) Then
            AnalyzeGui.copyChartIdToClipboard(StatusLabelAnalyzeCurrentChartId.Text)
        End If
    End Sub

#Region "Analyze - Show Values"

    ' Reporting: show values
    ' this handles if user deselect the current selection
    Private Sub ribbonToggleButtonReportingValuesPercent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportingValuesPercent.Click
        ' Reporting counterpart of the Analyze value buttons: both buttons up after a click means
        ' no values. While ReportGui is Nothing, the click only changes the button.
        If Not (ribbonToggleButtonReportingValuesPercent.Pressed Or ribbonToggleButtonReportingValuesRating.Pressed) Then
            If Not IsNothing(ReportGui) Then
                ReportGui.showValuesChanged(RegistryName.ValueChartsShowValuesNone)
            End If
        End If
    End Sub
    Private Sub ribbonToggleButtonReportingValuesPercent_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportingValuesPercent.PressedButtonChanged
        If ribbonToggleButtonReportingValuesPercent.Pressed Then
            If Not IsNothing(ReportGui) Then
                ReportGui.showValuesChanged(RegistryName.ValueChartsShowValuesPercent)
            End If
        End If
    End Sub

    Private Sub ribbonToggleButtonReportingValuesRating_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportingValuesRating.Click
        If Not (ribbonToggleButtonReportingValuesPercent.Pressed Or ribbonToggleButtonReportingValuesRating.Pressed) Then
            If Not IsNothing(ReportGui) Then
                ReportGui.showValuesChanged(RegistryName.ValueChartsShowValuesNone)
            End If
        End If
    End Sub
    Private Sub ribbonToggleButtonReportingValuesRating_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonReportingValuesRating.PressedButtonChanged
        If ribbonToggleButtonReportingValuesRating.Pressed Then
            If Not IsNothing(ReportGui) Then
                ReportGui.showValuesChanged(RegistryName.ValueChartsShowValuesRating)
            End If
        End If
    End Sub

#End Region

#Region "Analyze - Use Alias As Header"
    ' Analyze: use alias as header
    Private Sub ribbonToggleButtonUseAliasAsHeader_PressedButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonUseAliasAsHeader.PressedButtonChanged
        ' Both states are passed on, with the Analyze charting component as target. Nothing
        ' happens while AnalyzeGui is Nothing.
        If Not IsNothing(AnalyzeGui) Then
            AnalyzeGui.UseAliasAsHeader(ribbonToggleButtonUseAliasAsHeader.Pressed, AnalyzeContent.ChartingComponent)
        End If

    End Sub
#End Region

#Region "Rule Check"

    Private Sub ribbonButtonRuleCheckCurrentProcess_Click(sender As Object, e As EventArgs) Handles ribbonButtonRuleCheckCurrentProcess.Click
        ' Passes the ribbon button's sender and event arguments on unchanged.
        ruleCheckSingleProcess(sender, e)
    End Sub
#End Region

End Class
