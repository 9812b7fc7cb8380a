' Handles saving an assessment and switching between fill-in processes.
' setAssessmentFileNameAdvanced works out the next numbered file name from the current
' AssessmentPath, stores it in FileNameAdvanced and shows it on the ribbon's special save button.
' SaveAssessmentAdvanced saves to that name, either directly or through SaveAssessmentAs when the
' file already exists, and then works out the name again. SaveAssessmentAs shows a save dialog,
' sets AssessmentPath from the chosen file and passes on to SaveAssessment.
' LoadCurrentFillInProcess resets the two picture/info panes, rebuilds the spell checker and hands
' the process id to LoadCurrentFillInProcessHelper.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Language
Imports Torrelio.QuestTool.Logging

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator

#Region "Properties"

#End Region 'Properties

#Region "Private Methods"

    ''' <summary>
    ''' Puts the assessment's lists into a fixed order with the matching comparers: sliders by Name,
    ''' rating steps by MinValue, popups by PopupName, hierarchies, their elements and staging
    ''' elements by Name, staging definitions by TechnicalName, user values by ID and legend items
    ''' by Behavior. Each group has its own Try block. If one group hits a missing intermediate
    ''' object, it only writes a debug message and the other groups are still sorted.
    ''' </summary>
    Private Sub sortEverything()
        Try
            If Not IsNothing(QTOAssessment.GlobalAssessmentSettings.Sliders) AndAlso Not IsNothing(QTOAssessment.GlobalAssessmentSettings.Sliders.Slider) Then
                QTOAssessment.GlobalAssessmentSettings.Sliders.Slider.Sort(New Assessment.GlobalSettings.SliderComparer(Torrelio.QuestTool.Assessment.GlobalSettings.SliderComparer.PropToSort.Name))
            End If
        Catch ex As Exception
            log(Me).Debug("Could not sort sliders!")
        End Try

        Try
            ' The attribute, practice and process-control scales are each checked down to their
            ' RatingStep list. A scale that is not defined is skipped without affecting the other
            ' two.
            Dim ratingScales As Assessment.GlobalSettings.RatingScales = QTOAssessment.GlobalAssessmentSettings.RatingScales
            If Not IsNothing(ratingScales) Then
                If Not IsNothing(ratingScales.RatingScaleAttribute) AndAlso Not IsNothing(ratingScales.RatingScaleAttribute.RatingScaleSteps) AndAlso Not IsNothing(ratingScales.RatingScaleAttribute.RatingScaleSteps.RatingStep) Then
                    ratingScales.RatingScaleAttribute.RatingScaleSteps.RatingStep.Sort(New Assessment.GlobalSettings.RatingStepComparer(Torrelio.QuestTool.Assessment.GlobalSettings.RatingStepComparer.PropToSort.MinValue))
                End If
                If Not IsNothing(ratingScales.RatingScalePractice) AndAlso Not IsNothing(ratingScales.RatingScalePractice.RatingScaleSteps) AndAlso Not IsNothing(ratingScales.RatingScalePractice.RatingScaleSteps.RatingStep) Then
                    ratingScales.RatingScalePractice.RatingScaleSteps.RatingStep.Sort(New Assessment.GlobalSettings.RatingStepComparer(Torrelio.QuestTool.Assessment.GlobalSettings.RatingStepComparer.PropToSort.MinValue))
                End If
                If Not IsNothing(ratingScales.RatingScaleProcessControl) AndAlso Not IsNothing(ratingScales.RatingScaleProcessControl.RatingScaleSteps) AndAlso Not IsNothing(ratingScales.RatingScaleProcessControl.RatingScaleSteps.RatingStep) Then
                    ratingScales.RatingScaleProcessControl.RatingScaleSteps.RatingStep.Sort(New Assessment.GlobalSettings.RatingStepComparer(Torrelio.QuestTool.Assessment.GlobalSettings.RatingStepComparer.PropToSort.MinValue))
                End If
            End If
        Catch ex As Exception
            log(Me).Debug("Could not sort rating steps!")
        End Try

        Try
            If Not IsNothing(QTOAssessment.FixTexts.PopupsList) AndAlso Not IsNothing(QTOAssessment.FixTexts.PopupsList.Popups) AndAlso Not IsNothing(QTOAssessment.FixTexts.PopupsList.Popups.Popup) Then
                QTOAssessment.FixTexts.PopupsList.Popups.Popup.Sort(New Assessment.QuestPopups.PopupComparer(Torrelio.QuestTool.Assessment.QuestPopups.PopupComparer.PropToSort.PopupName))
            End If
        Catch ex As Exception
            log(Me).Debug("Could not sort Popups!")
        End Try

        Try
            ' The hierarchy list is sorted before its loop runs, so the elements inside each
            ' hierarchy are sorted after their parent has already reached its final position.
            Dim standardTextsPD As Assessment.StandardTextsProcessDimension.StandardTextsPD = QTOAssessment.StandardTextsPD
            If Not IsNothing(standardTextsPD.HierarchiesList) AndAlso Not IsNothing(standardTextsPD.HierarchiesList.Hierarchy) Then
                standardTextsPD.HierarchiesList.Hierarchy.Sort(New Assessment.StandardTextsProcessDimension.HierarchyComparer(Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.HierarchyComparer.PropToSort.Name))
                For Each currentHierarchy As Assessment.StandardTextsProcessDimension.Hierarchy In standardTextsPD.HierarchiesList.Hierarchy
                    If Not IsNothing(currentHierarchy.ContainedElements) AndAlso Not IsNothing(currentHierarchy.ContainedElements.HierarchyElements) Then
                        currentHierarchy.ContainedElements.HierarchyElements.Sort(New Assessment.StandardTextsProcessDimension.HierarchyElementComparer(Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.HierarchyElementComparer.PropToSort.Name))
                    End If
                Next
            End If
            If Not IsNothing(standardTextsPD.EquivalentStagingList) AndAlso Not IsNothing(standardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions) Then
                standardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions.Sort(New Assessment.StandardTextsProcessDimension.EquivalentStagingDefinitionComparer(Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.EquivalentStagingDefinitionComparer.PropToSort.TechnicalName))
                For Each equStaging As Assessment.StandardTextsProcessDimension.EquivalentStagingDefinition In standardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions
                    If Not IsNothing(equStaging.Stagings) AndAlso Not IsNothing(equStaging.Stagings.StagingElements) Then
                        equStaging.Stagings.StagingElements.Sort(New Assessment.StandardTextsProcessDimension.StagingElementComparer(Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.StagingElementComparer.PropToSort.Name))
                    End If
                Next
            End If
        Catch ex As Exception
            log(Me).Debug("Could not sort StandardTexts-PD")
        End Try

        Try
            ' Only the first GQuserValues entry has its UserValueListEntry list sorted. Any
            ' further entries keep their order.
            If Not IsNothing(QTOAssessment.UserData.userDataListGQ) AndAlso Not IsNothing(QTOAssessment.UserData.userDataListGQ.GQuserValues) AndAlso Not IsNothing(QTOAssessment.UserData.userDataListGQ.GQuserValues(0)) Then
                Dim gqUserValue As Assessment.UserInput.GQuserValues = QTOAssessment.UserData.userDataListGQ.GQuserValues(0)
                If Not IsNothing(gqUserValue.UserValueListEntry) Then
                    gqUserValue.UserValueListEntry.Sort(New Assessment.UserInput.GQUserValuesComparer(Torrelio.QuestTool.Assessment.UserInput.GQUserValuesComparer.PropToSort.ID))
                End If
            End If
        Catch ex As Exception
            log(Me).Debug("Could not sort userDAta!")
        End Try

        Try
            If Not IsNothing(QTOAssessment.AssessmentCharts.LegendDefinitions) Then
                ' LegendDefinitions is treated as a Hashtable, and only its values (the
                ' ChartLegend objects) are visited. The keys do not matter for the sort.
                For Each chartName As Assessment.Charting.ChartLegend In CType(QTOAssessment.AssessmentCharts.LegendDefinitions, Hashtable).Values
                    If Not IsNothing(chartName.ChartLegendItems) Then
                        chartName.ChartLegendItems.Sort(New Assessment.Charting.ChartLegendItemComparer(Torrelio.QuestTool.Assessment.Charting.ChartLegendItemComparer.PropToSort.Behavior, ""))
                    End If
                Next
            End If
        Catch ex As Exception
            log(Me).Debug("Could not sort charts!")
        End Try
    End Sub

#End Region 'Private Methods

#Region "Public Methods"

    ''' <summary>
    ''' Sets the file name for saving the assessment using the ending numbers feature
    ''' </summary>
    Public Sub setAssessmentFileNameAdvanced() Implements IQuestToolOperator.setAssessmentFileNameAdvanced
        If Not String.IsNullOrEmpty(QTOAssessment.AssessmentPath) Then
            Dim name As String = Path.GetFileNameWithoutExtension(QTOAssessment.AssessmentPath)
            Dim nameStem As String = ""
            Dim result As String = ""
            Dim newName As String = ""
            ' The names are tested with a backslash appended, so each pattern that ends in a
            ' backslash can only match at the end of the name. Test 1 matches three digit groups
            ' split by single non-digits, such as 'v1.2.3'. Test 2 matches six trailing digits.
            ' The counter test matches an underscore plus three digits.
            Dim regularDateTest1 As Regex = New Regex("\d{1,4}\D\d{1,2}\D\d{1,4}[\\]")
            Dim regularDateTest2 As Regex = New Regex("\d{6}[\\]")
            Dim regularCounterTest As Regex = New Regex("[_]\d{3}[\\]")

            'Datum am Ende -> also wird oben nicht die normale Zahl verwendet, sondern ein _
            If (regularDateTest1.IsMatch(name & "\") Or regularDateTest2.IsMatch(name & "\")) And Not regularCounterTest.IsMatch(name & "\") Then
                ' Example: 'v1.2.3' or 'Audit123456' gets nameStem 'v1.2.3_' or 'Audit123456_' and
                ' counter '000', which becomes '001' below. The trailing digits are kept as part
                ' of the name instead of being counted up. A name such as 'v1.2_003' also passes
                ' the date test, but the counter test sends it to the loop, which gives '004' and
                ' not a second suffix.
                log(Me).Debug("there is a date at the end of the file --> begin with _ & number")
                nameStem = name & "_"
                result = "000"
            Else
                ' Collects the trailing digits into result and keeps everything up to the last
                ' non-digit in nameStem. If the whole name is digits, the loop never exits early,
                ' nameStem stays empty and the whole name is the counter.
                Dim temp As Char
                For i As Integer = name.ToCharArray.Length - 1 To 0 Step -1
                    temp = name(i)
                    ' Example: for 'Report_005' the loop collects '5', '0' and '0' into result as
                    ' '005', then stops at '_' and sets nameStem to 'Report_'. A name with no
                    ' trailing digit, such as 'Audit', stops at once with nameStem 'Audit' and an
                    ' empty result.
                    If IsNumeric(temp) Then
                        result = result.Insert(0, temp)
                    Else
                        nameStem = name.Substring(0, i + 1)
                        Exit For
                    End If
                Next
            End If

            Dim newNumber As Integer
            If Not String.IsNullOrEmpty(result) Then
                ' The counter is increased and padded back to three digits. For example, '005'
                ' becomes 6 and then '006', '041' becomes '042', and '999' becomes 1000, which is
                ' held at '999'. An empty result falls to the else branch and starts at '001', so
                ' 'Audit' becomes 'Audit001'.
                newNumber = CInt(result)
                newNumber = newNumber + 1
                If newNumber < 10 Then
                    result = "00" & newNumber
                ElseIf newNumber < 100 Then
                    result = "0" & newNumber
                ElseIf newNumber < 1000 Then
                    result = newNumber
                Else
                    result = "999"
                End If
            Else
                'no number found let's use 001
                result = "001"
            End If

            newName = ""
            ' Only the file name is stored here, with no directory part. Example: 'Report_' plus
            ' '006' plus the configured extension.
            newName = nameStem & result & "." & ToolSettings.AssessmentFileExtension

            QTOAssessment.FileNameAdvanced = newName

            Dim saveSpecialString As String = ""
            saveSpecialString = My.Resources.menuItemSaveAdvancedText & " '"

            ' The button label shortens stems longer than ten characters to their first seven plus
            ' '...'. For example, 'QuarterlyReview_' with counter '006' is shown as
            ' 'Quarter...006' inside the quotes.
            If nameStem.Length > 10 Then
                saveSpecialString = saveSpecialString & nameStem.Substring(0, 7) & "..."
            Else
                saveSpecialString = saveSpecialString & nameStem
            End If

            saveSpecialString = saveSpecialString & result & "'"

            MainWindow.ribbonButtonSaveAsSpecial.Text = saveSpecialString
        End If
    End Sub

    ''' <summary>
    ''' saves an assessment under a name automatic generated by using the advanced mode option
    ''' </summary>
    Public Sub SaveAssessmentAdvanced() Implements IQuestToolOperator.SaveAssessmentAdvanced
        If Not IsNothing(QTOAssessment) Then
            ' The advanced name is only computed here if no advanced path exists yet. Otherwise
            ' the name prepared after the last call is reused.
            If String.IsNullOrEmpty(QTOAssessment.AssessmentPathAdvanced) Then
                setAssessmentFileNameAdvanced()
            End If
            ' If the target does not exist, the save goes straight to it without asking. If the
            ' file already exists, the dialog opens prefilled with the proposed name, so the user
            ' confirms before it is overwritten or picks another name.
            If Not File.Exists(QTOAssessment.AssessmentPathAdvanced) Then
                QTOAssessment.AssessmentPath = QTOAssessment.AssessmentPathAdvanced
                SaveAssessment()
            Else
                SaveAssessmentAs(QTOAssessment.FileNameAdvanced)
            End If
            ' The name is computed again from the AssessmentPath as it now stands. After a
            ' successful save the next proposal moves on by one. After a cancelled dialog,
            ' AssessmentPath is unchanged and the same proposal is shown again.
            setAssessmentFileNameAdvanced()
        End If
    End Sub

    ''' <summary>
    ''' Saves the assessment under the specified file name
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <returns>Dialog result indicating whether the specified file has been saved or not</returns>
    Public Function SaveAssessmentAs(ByVal fileName As String) As DialogResult Implements IQuestToolOperator.SaveAssessmentAs
        Dim result As DialogResult = DialogResult.OK
        Using saveFileDlg As New SaveFileDialog()
        Dim texts As String = ""
        Dim filenames As String = ""
        filenames = "ass"
        ' In debug mode the filter uses '*', so files of any extension can be chosen. Otherwise
        ' only the configured assessment extension is offered.
        If (IsDebugMode = True) Then
            filenames = "*"
        Else
            filenames = ToolSettings.AssessmentFileExtension
        End If
        texts = "Assessment files (*." & filenames & ")|*." & filenames
        saveFileDlg.Filter = texts

        If Not String.IsNullOrEmpty(fileName) Then
            saveFileDlg.FileName = fileName
        End If
        saveFileDlg.DefaultExt = "." & filenames
        saveFileDlg.FilterIndex = 2
        saveFileDlg.RestoreDirectory = True

        ' Cancel and Abort both report Cancel to the caller and leave AssessmentPath untouched.
        ' Only OK updates the path and returns whatever SaveAssessment reports.
        Select Case saveFileDlg.ShowDialog
            Case System.Windows.Forms.DialogResult.Cancel, DialogResult.Abort
                Return DialogResult.Cancel
            Case DialogResult.OK
                QTOAssessment.AssessmentPath = saveFileDlg.FileName
                result = SaveAssessment()
                Return result
        End Select
        End Using
    End Function

    ''' <summary>
    ''' Loads the data for the current fill in process
    ''' </summary>
    ''' <param name="processId">The process Id of the current process</param>
    Public Sub LoadCurrentFillInProcess(ByVal processId As String) Implements IQuestToolOperator.LoadCurrentFillInProcess
        If (Not QTOAssessment Is Nothing) AndAlso (Not processId Is Nothing) Then
            ' Without the view-all-processes feature, the info/notes pane is shown and its hide
            ' timer is stopped while the new process loads. The timer may be restarted at the end.
            If Not Activation.ActivationFeatures.FeatureViewAllProcesses() Then
                FillInGui.switchPicInfoNotesPane(True)
                MainWindow.TimerHidePicInfoNotesPane.Stop()
            End If
            ' The suggestion form is only closed when moving to a different process. Reloading the
            ' same process leaves it open.
            If Not IsNothing(CurrentProcess) AndAlso Not CurrentProcess.ProcessId.Equals(processId) Then
                ToolTipHandling.closeSuggestedForm(True)
            End If
            ' Slider highlighting is switched off while the panes are reset and switched back on
            ' afterwards.
            FillInGui.HighliteCurrentSlider = False
            MainWindow.FillinContent.PicInfoNotesPane.Focus()
            MainWindow.FillinContent.PicInfoNotesPaneSecond.Focus()
            ' unload the picture out of the pictureboxes and clean them up!
            Dim something As Object

            ' Every control in both panes is hidden and given tab index 0. All except the
            ' PopupLabel controls are renamed 'NoName', so they no longer carry the names they had
            ' for the previous process before the helper fills the panes again.
            For Each something In MainWindow.FillinContent.PicInfoNotesPane.Controls
                CType(something, Control).TabIndex = 0
                CType(something, Control).Visible = False
                If Not CType(something, Control).Name.StartsWith("PopupLabel") Then
                    CType(something, Control).Name = "NoName"
                End If
            Next

            Dim something2 As Object

            For Each something2 In MainWindow.FillinContent.PicInfoNotesPaneSecond.Controls
                CType(something2, Control).TabIndex = 0
                CType(something2, Control).Visible = False
                If Not CType(something2, Control).Name.StartsWith("PopupLabel") Then
                    CType(something2, Control).Name = "NoName"
                End If
            Next

            MainWindow.FillinContent.PicInfoNotesPane.Focus()
            FillInGui.HighliteCurrentSlider = True
            ' Any exception while disposing the old spell checker is ignored, so a fresh instance
            ' is always created and initialized before the process content is loaded.
            Try
                c1spellv4.Dispose()
            Catch
            End Try
            c1spellv4 = Nothing
            c1spellv4 = New C1.Win.C1SpellChecker.C1SpellChecker
            initializeC1Speller()

            Dim currentSecondOne As DateTime = DateTime.Now
            log(Me).Debug("sourced out will be called now at: " & currentSecondOne.Second & ":" & currentSecondOne.Millisecond)
            LoadCurrentFillInProcessHelper(processId)
            If Not IsNothing(MainWindow.SecondWindow) Then loadCurrentSecondScreenProcess(MainWindow.SecondWindow.picBoxScreenOne, MainWindow.SecondWindow.picBoxScreenTwo, MainWindow.SecondWindow.SplitShown)
            Dim timeNeededString As String = ""
            Dim timeNeeded As TimeSpan = DateTime.Now.Subtract(currentSecondOne)
            log(Me).Debug("sourced out called is finished at: " & DateTime.Now.Second & ":" & DateTime.Now.Millisecond)
            ' Only the Seconds and Milliseconds parts of the elapsed time are logged, so durations
            ' of a minute or more are shown without their minutes.
            timeNeededString = timeNeeded.Seconds & ":" & timeNeeded.Milliseconds
            log(Me).Debug("Time needed to display: " & timeNeededString)
            If useTheGCCollectorCall Then
                GC.Collect()
            End If
            ' With at least three sorted processes and the view-all feature off, the hide timer
            ' starts for any process other than the entries at indexes 1, 2 and 3. For those
            ' three, the pane stays visible.
            If Not Activation.ActivationFeatures.FeatureViewAllProcesses() AndAlso QTOSortedProcesses.Count >= 3 Then
                Dim firstTime As String = QTOSortedProcesses(1)
                Dim secondTime As String = QTOSortedProcesses(2)
                Dim thirdTime As String = QTOSortedProcesses(3)

                If processId.Equals(firstTime) Or processId.Equals(secondTime) Or processId.Equals(thirdTime) Then
                Else
                    MainWindow.TimerHidePicInfoNotesPane.Start()
                    log(Me).Debug("timer started at: " & DateTime.Now.Second & ":" & DateTime.Now.Millisecond)
                End If
            End If
        End If
    End Sub

#End Region 'Public Methods

End Class 'QuestToolOperator
