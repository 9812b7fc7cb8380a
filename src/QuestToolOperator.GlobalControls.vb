' Builds and keeps pools of reusable input controls (rating scale controls, evidence and
' applicable combo boxes, rich text boxes) in GlobalControlsHolder under integer keys, and wires
' each one to this operator's save, scroll and spell-check handlers. initializeGlobalControls
' drops the rating and process control pools only when the rating scale setting has changed since
' the last call, always rebuilds the combo box pools, then tops every pool up to a fixed size.
' Rich text boxes mark ">>id<<" words as links when the id is in the document list. Saving first
' flushes the focused control's pending edit, then serializes the assessment and moves its path to
' the head of a ten-entry recent file list.
Imports log4net
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.Parser
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.UserControls
Imports Torrelio.QuestTool.Contents
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Assessment.GlobalSettings
Imports Torrelio.QuestTool.Assessment.ProcessAssessmentModel
Imports Torrelio.QuestTool.Assessment.Results
Imports Torrelio.QuestTool.TorrelioTextbox
Imports Torrelio.QuestTool.Export
Imports Torrelio.QuestTool.Logging
Imports System.ComponentModel.Design

''' <summary>
''' The QuestToolOperator "binds" GUI and the underlying functionality together.
''' It is intended to be triggered by the GUI and triggers changes in GUI itself.
''' It then communicates with the rest of the functionality, such as the Assessment object or other objects like RatingsOperator or ...
''' </summary>
''' <remarks></remarks>
Partial Public Class QuestToolOperator
    Implements IQuestToolOperator


    Private Sub initializeGlobalControls()

        ' startTime is used only by the timing debug log at the end of the method.
        Dim startTime As DateTime = DateTime.Now
        ' Arbitrary number, but should be higher than count of total fillin fields in any Process

        ' Was 45 before, but 50 evidence fields were once needed on one single application question. (New Code: is warnied. ReleaseNotes 5514)
        Dim maxRatingFields As Integer = 80
        ' Pool size for evidence combo boxes; the rich text box pool below is sized with
        ' maxRatingFields, so it grows to 80 boxes.
        Dim maxRatiofieldsButInReallyPoor As Integer = 40

        Dim maxApplicableFields As Integer = 30
        Dim maxRTFBoxes As Integer = 10
        ' On the first call nothing has been recorded yet, so the existing pool is kept and only
        ' topped up; after that, the pool is thrown away when compareTo reports that the recorded
        ' practice scale differs from the saved settings.
        If Not IsNothing(GlobalControlsHolder.CurrentRatingScalePracticeToCheck) Then
            Dim savedConfig As RatingScalePractice = QTOAssessment.GlobalAssessmentSettings.RatingScales.RatingScalePractice
            If Not GlobalControlsHolder.CurrentRatingScalePracticeToCheck.compareTo(savedConfig) Then
                'das dürfen aber nur löschen, wenn das rating system anders konfiguriert ist als vorher
                Logger.log(Me).Debug("GENERATING NEW RATING FIELDS ")
                Dim deleted As Boolean = False
                For Each cntrl As Control In GlobalControlsHolder.RatingFields.Values
                    ' Children are disposed in passes until the Controls collection is empty,
                    ' because one pass may not reach every child.
                    Do
                        For Each ccntr As Control In cntrl.Controls
                            ccntr.Dispose()
                            ccntr = Nothing
                        Next
                    Loop While cntrl.Controls.Count > 0
                    cntrl.Dispose()
                    cntrl = Nothing
                Next
                ' After clearing, the top-up loop below recreates keys 1 to 80, and
                ' addGlobalRatingField builds them with the new practice scale.
                GlobalControlsHolder.RatingFields.Clear()
                ' The pictures are regenerated after the new scales are recorded, so old pictures
                ' must be removed first.
                GlobalControlsHolder.deleteRatingScalePictures()
            End If
        End If

        ' Same rule as for rating fields, but for the process control scale and the
        ' ProcessControls pool.
        If Not IsNothing(GlobalControlsHolder.CurrentRatingScaleProcessControlToCheck) Then
            Dim savedConfig As RatingScaleProcessControl = QTOAssessment.GlobalAssessmentSettings.RatingScales.RatingScaleProcessControl
            If Not GlobalControlsHolder.CurrentRatingScaleProcessControlToCheck.compareTo(savedConfig) Then
                'das dürfen aber nur löschen, wenn das rating system anders konfiguriert ist als vorher
                Logger.log(Me).Debug("GENERATING NEW PROCESS CONTROLS ")
                Dim deleted As Boolean = False
                For Each cntrl As Control In GlobalControlsHolder.ProcessControls.Values
                    Do
                        For Each ccntr As Control In cntrl.Controls
                            ccntr.Dispose()
                            ccntr = Nothing
                        Next
                    Loop While cntrl.Controls.Count > 0
                    cntrl.Dispose()
                    cntrl = Nothing
                Next
                GlobalControlsHolder.ProcessControls.Clear()
                GlobalControlsHolder.deleteRatingScalePictures()
            End If
        End If

        ' These are recorded after the comparisons, so the next call compares against the settings
        ' in force now.
        GlobalControlsHolder.CurrentRatingScalePracticeToCheck = QTOAssessment.GlobalAssessmentSettings.RatingScales.RatingScalePractice
        GlobalControlsHolder.CurrentRatingScaleAttributeToCheck = QTOAssessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute
        GlobalControlsHolder.CurrentRatingScaleProcessControlToCheck = QTOAssessment.GlobalAssessmentSettings.RatingScales.RatingScaleProcessControl

        GlobalControlsHolder.generateRatingScalePictures()


        'generic legend for the ratingScale not in grp_legend
        AnalyzeGui.updateAnalyzeLegend(MainWindow.AnalyzeContent.grp_legend, "")
        ' The evidence and applicable combo boxes are disposed and cleared on every call, whatever
        ' the scale, so the loops below always recreate them in full (keys 1 to 40 and 1 to 30).
        For Each ctrl As Control In GlobalControlsHolder.EvidenceComboBoxes.Values
            ctrl.Dispose()
            ctrl = Nothing
        Next
        GlobalControlsHolder.EvidenceComboBoxes.Clear()
        For Each ctrl As Control In GlobalControlsHolder.ApplicableComboBoxes.Values
            ctrl.Dispose()
            ctrl = Nothing
        Next
        GlobalControlsHolder.ApplicableComboBoxes.Clear()
        ' Top-up assumes the keys run from 1 to Count: with 80 fields present nothing is added,
        ' and after a clear keys 1 to 80 are added.
        If GlobalControlsHolder.RatingFields.Count < maxRatingFields Then
            For zaehler As Integer = GlobalControlsHolder.RatingFields.Count + 1 To maxRatingFields Step 1
                addGlobalRatingField(zaehler)
            Next
        End If

        If GlobalControlsHolder.EvidenceComboBoxes.Count < maxRatiofieldsButInReallyPoor Then
            For zaehler As Integer = GlobalControlsHolder.EvidenceComboBoxes.Count + 1 To maxRatiofieldsButInReallyPoor Step 1
                addGlobalEvidenceComboBox(zaehler)
            Next
        End If

        If GlobalControlsHolder.ApplicableComboBoxes.Count < maxApplicableFields Then
            For zaehler As Integer = GlobalControlsHolder.ApplicableComboBoxes.Count + 1 To maxApplicableFields Step 1
                addGlobalApplicableComboBox(zaehler)
            Next
        End If

        ' Rich text boxes are never cleared here, so existing boxes and their handlers are kept
        ' and only missing keys are added.
        If GlobalControlsHolder.RichTextBoxes.Count < maxRatingFields Then
            For zaehler As Integer = GlobalControlsHolder.RichTextBoxes.Count + 1 To maxRatingFields Step 1
                addGlobalRTFBox(zaehler)
            Next
        End If

        ' Seconds and Milliseconds are separate parts of the TimeSpan, so 1.25 seconds logs as
        ' "1:250".
        Logger.log(Me).Debug("Time for initializing controls: " & DateTime.Now.Subtract(startTime).Seconds & ":" & DateTime.Now.Subtract(startTime).Milliseconds)
    End Sub

    ''' <summary>
    ''' Creates one rich text box under the given key. Handlers for one event run in the order they
    ''' were attached, so on LostFocus the text is saved before the last changed date is stamped.
    ''' </summary>
    Public Sub addGlobalRTFBox(ByVal key As Integer) Implements IQuestToolOperator.addGlobalRTFBox
        Dim rtfBox As New Torrelio.QuestTool.TorrelioTextbox.hmstextbox
        GlobalControlsHolder.RichTextBoxes.Add(key, rtfBox)
        AddHandler rtfBox.LostFocus, AddressOf Me.saveRTFUserValue
        AddHandler rtfBox.LostFocus, AddressOf Me.setLastModifiedDate

        ' On GotFocus, spell checking runs first and then the predefined value is removed;
        ' afterPredefinedThings is attached after these so it runs after them, followed by any
        ' handler the GUI adds later.
        AddHandler rtfBox.GotFocus, AddressOf Me.c1checkspelling
        AddHandler rtfBox.GotFocus, AddressOf Me.removePredefinedValue
        ' Drag and drop follows the same rule: the predefined value is cleared before the drop and
        ' the text is saved after it.
        AddHandler rtfBox.beforeDragDrop, AddressOf Me.removePredefinedValue
        AddHandler rtfBox.afterDragDrop, AddressOf Me.saveRTFUserValue
        AddHandler rtfBox.checkDocLinks, AddressOf Me.checkDocLinks

        'slight hack to guarantee execution of afterPredefinedThings,
        'no matter what event handler is attached in addition by GUI-Elements
        AddHandler rtfBox.GotFocus, AddressOf rtfBox.afterPredefinedThings

        ' Entering the box scrolls the fill-in panel to it and clears search highlighting.
        AddHandler rtfBox.Enter, AddressOf Me.scrollPicFillInBox

        AddHandler rtfBox.tabPressedEvent, AddressOf Me.rtfTabPressed
        AddHandler rtfBox.Enter, AddressOf Me.removeSearchMarks
    End Sub

    ''' <summary>
    ''' Stamps the current process with the local time as text, in the current culture's format;
    ''' QTOCurrentProcess must be set.
    ''' </summary>
    Private Sub setLastModifiedDate(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.SaveProcessUserValue(Me.QTOCurrentProcess.ProcessId, "LastChangedDate", System.DateTime.Now.ToString())
    End Sub


    ''' <summary>
    ''' Splits the text on single spaces and treats a word holding both "&gt;&gt;" and "&lt;&lt;" as
    ''' a document reference. Example "see&gt;&gt;D12&lt;&lt;": startrefIndex 3, endrefCounter 8,
    ''' refLength 8-3+2 = 7, id Substring(5, 3) = "d12". If a DocId matches it without regard to
    ''' case, the seven characters "&gt;&gt;D12&lt;&lt;" are selected and formatted as a link.
    ''' </summary>
    Private Sub checkDocLinks(ByVal rtfBox As Torrelio.QuestTool.TorrelioTextbox.hmstextbox)
        Dim words As String() = rtfBox.Text.Split(New [Char]() {" "c})

        Dim documentID As String
        Dim startrefIndex As Integer
        Dim startrefCounter As Integer = 0
        Dim endrefCounter As Integer
        Dim refLength As Integer

        ' startrefCounter holds the text position after the previous word, so IndexOf finds this
        ' occurrence of the word and not an earlier duplicate.
        startrefCounter = 0


        For Each word As String In words
            'Ausgehend von der Annahme, dass es nur 1 Referenz in einem Wort geben soll:
            If (word.IndexOf(">>") > -1 And word.IndexOf("<<") > -1) Then
                startrefIndex = word.IndexOf(">>")
                endrefCounter = word.IndexOf("<<")
                refLength = endrefCounter - startrefIndex + "<<".Length

                ' When "<<" comes before ">>", as in "<<x>>", refLength is 0 or less and the word
                ' is skipped.
                If (refLength > 0) Then
                    documentID = word.Substring(startrefIndex + ">>".Length, refLength - ">>".Length - "<<".Length).ToLower()
                    ' An empty id, as in ">><<", is not looked up.
                    If String.IsNullOrEmpty(documentID) Then
                        Continue For
                    End If
                    'Ist die referenz zur Doklist/Files gültig?
                    If Not IsNothing(QTOAssessment.UserData) AndAlso Not IsNothing(QTOAssessment.UserData.DocumentList) Then
                        For Each entry As Torrelio.QuestTool.Assessment.DocumentList.DocumentListEntry In QTOAssessment.UserData.DocumentList.DocumentListEntries
                            If entry.DocId.ToLower().Equals(documentID) Then
                                rtfBox.Select(rtfBox.Text.IndexOf(word, startrefCounter) + startrefIndex, refLength)
                                rtfBox.SetSelectionLink(True)
                                ' Only the first matching entry is needed to mark the link.
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
            ' Moves past this word. With words split on single spaces, the new position is the
            ' space before the next word.
            startrefCounter = rtfBox.Text.IndexOf(word, startrefCounter) + word.Length

        Next
    End Sub

    ''' <summary>
    ''' The control takes the practice scale that is current at creation time, which is why
    ''' initializeGlobalControls discards the pool when that scale changes. Its value is saved on
    ''' every change, not on focus loss.
    ''' </summary>
    Public Sub addGlobalRatingField(ByVal key As Integer) Implements IQuestToolOperator.addGlobalRatingField
        Dim ctrl As New Torrelio.QuestTool.UserControls.RatingScaleControl(QTOAssessment.GlobalAssessmentSettings.RatingScales.RatingScalePractice)
        GlobalControlsHolder.RatingFields.Add(key, ctrl)
        AddHandler ctrl.ValueChanged, AddressOf Me.saveChangedUserValue
        AddHandler ctrl.Enter, AddressOf Me.scrollPicFillInBox
    End Sub

    ''' <summary>
    ''' Same as addGlobalRatingField, but built with the process control scale and stored in
    ''' ProcessControls.
    ''' </summary>
    Public Sub addGlobalProcessControl(ByVal key As Integer) Implements IQuestToolOperator.addGlobalProcessControl
        Dim ctrl As New Torrelio.QuestTool.UserControls.RatingScaleControl(QTOAssessment.GlobalAssessmentSettings.RatingScales.RatingScaleProcessControl)
        GlobalControlsHolder.ProcessControls.Add(key, ctrl)
        AddHandler ctrl.ValueChanged, AddressOf Me.saveChangedUserValue
        AddHandler ctrl.Enter, AddressOf Me.scrollPicFillInBox

    End Sub

    ''' <summary>
    ''' Combo boxes save their value when they lose focus, unlike rating controls, which save on
    ''' each change.
    ''' </summary>
    Public Sub addGlobalEvidenceComboBox(ByVal key As Integer) Implements IQuestToolOperator.addGlobalEvidenceComboBox
        Dim ctrl As New Torrelio.QuestTool.UserControls.EvidenceComboBoxControl()
        GlobalControlsHolder.EvidenceComboBoxes.Add(key, ctrl)
        AddHandler ctrl.Enter, AddressOf Me.scrollPicFillInBox
        AddHandler ctrl.LostFocus, AddressOf Me.saveChangedUserValue
    End Sub

    Public Sub addGlobalApplicableComboBox(ByVal key As Integer) Implements IQuestToolOperator.addGlobalApplicableComboBox
        Dim ctrl As New Torrelio.QuestTool.UserControls.ApplicableComboBoxControl()
        GlobalControlsHolder.ApplicableComboBoxes.Add(key, ctrl)
        AddHandler ctrl.Enter, AddressOf Me.scrollPicFillInBox
        AddHandler ctrl.LostFocus, AddressOf Me.saveChangedUserValue
    End Sub

    ''' <summary>
    ''' Keeps three parallel lists of ten entries: file path, last process and last tab. The new
    ''' file goes first with no process and tab "0", and the old entries follow without the file. If
    ''' the file was already listed, its process and tab move to slot 0. Example: file at old slot 4
    ''' gives file, old 0 to 3, old 5 to 9. Each stored list must hold at least ten entries.
    ''' </summary>
    Private Sub addToRecentFileList(ByVal filename As String)
        Dim recentFiles As New ArrayList
        Dim lastProcesses As New ArrayList
        Dim lastTabs As New ArrayList
        recentFiles.Add(filename)
        lastProcesses.Add("")
        lastTabs.Add("0")
        For i As Integer = 0 To 9
            Dim readFile As String = CStr(QTOUserSettings.RecentFiles.Item(i))
            Dim readProcess As String = CStr(QTOUserSettings.LastProcesses.Item(i))
            Dim readTab As String = CStr(QTOUserSettings.LastTabs.Item(i))
            ' Paths are compared exactly, so paths differing only in case count as different
            ' files.
            If Not readFile.Equals(filename) Then
                recentFiles.Add(readFile)
                lastProcesses.Add(readProcess)
                lastTabs.Add(readTab)
            Else
                lastProcesses.Item(0) = readProcess
                lastTabs.Item(0) = readTab
            End If
        Next
        ' The stored lists are cleared only after all old entries have been read into the new
        ' lists. If the file was new, the eleventh entry is dropped.
        QTOUserSettings.RecentFiles.Clear()
        QTOUserSettings.LastProcesses.Clear()
        QTOUserSettings.LastTabs.Clear()
        For i As Integer = 0 To 9
            Dim readFile As String = CStr(recentFiles.Item(i))
            QTOUserSettings.RecentFiles.Add(readFile)
            Dim readProcess As String = CStr(lastProcesses.Item(i))
            QTOUserSettings.LastProcesses.Add(readProcess)
            Dim readTab As String = CStr(lastTabs.Item(i))
            QTOUserSettings.LastTabs.Add(readTab)
        Next
        SaveRecentFilesList()
    End Sub

    ''' <summary>
    ''' SaveAssessment saves the current assessment and updates
    ''' internal and external states referring to that assessment.
    ''' Belongs to IQuestToolOperator.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function SaveAssessment() As DialogResult Implements IQuestToolOperator.SaveAssessment
        ' Returns Cancel if the user declines the converted-file notice, the Save As result when
        ' there is no path yet, and otherwise OK. OK is also returned when no assessment is
        ' loaded.
        Dim dr As DialogResult = DialogResult.OK

        ' The notice for a file converted from an older format is shown until a save succeeds,
        ' because ShowConvertedMsg is reset after saving.
        If AssessmentVersionConverter.ShowConvertedMsg = True Then
            dr = MessageBoxes.showQuestionMessageBox(My.Resources.Resources.msgOldFileNotification, My.Resources.Resources.msgCaptionSaveAssessment)

            ' Any other answer, such as Yes, continues the save.
            Select Case dr
                Case Windows.Forms.DialogResult.OK
                    ' do nothing, just continue
                Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort, Windows.Forms.DialogResult.No
                    Return DialogResult.Cancel
            End Select

        End If

        If Not Me.QTOAssessment Is Nothing Then
            If String.IsNullOrEmpty(QTOAssessment.AssessmentPath) Then
                ' An assessment without a path is saved through Save As with an empty suggestion,
                ' and that result is returned unchanged.
                dr = SaveAssessmentAs("")
                Return dr
            Else

                SetMouseWaiting()

                Logger.log(Me).Info("Saving assessment: " & QTOAssessment.AssessmentPath & " ...")
                ' Fill-in boxes save only on LostFocus, so the focused control's edit is flushed
                ' here before serializing.
                tryToSaveUserValues()

                ' A failure to stamp the tool version or date is ignored so the save still goes
                ' ahead. The date uses a fixed day.month.year pattern.
                Try

                    QTOAssessment.UserData.LastSavedToolVersion = My.Application.Info.Version.ToString
                    QTOAssessment.UserData.LastSavedToolDate = System.DateTime.Now.ToString("dd.MM.yyyy HH:mm:ss")
                Catch exc As Exception
                End Try
                ' Sorting and copying the rule data happen before serializing, so the written file
                ' contains them.
                sortEverything()
                QTOAssessment.AssessmentRules = RuleChecking.RulesOperator.RulesAvailableInXml
                QTOAssessment.SpecificRuleEnvironments = RuleChecking.RulesOperator.SpecificEnvironments

                serializeObject(QTOAssessment.AssessmentPath, QTOAssessment, True)

                ' This moves the path to slot 0 and saves the list. Slot 0 of UserSettings then
                ' gets the current process and ribbon tab, and the list is saved again;
                ' QTOCurrentProcess must be set.
                Me.addToRecentFileList(QTOAssessment.AssessmentPath)

                UserSettings.LastProcesses(0) = QTOCurrentProcess.ProcessId
                UserSettings.LastTabs(0) = CStr(MainWindow.ribbonMain.SelectedTabIndex)


                UserSettings.RecentFiles(0) = QTOAssessment.AssessmentPath
                SaveRecentFilesList()

                MainWindowGui.setToolnameInWindow(System.IO.Path.GetFileNameWithoutExtension(QTOAssessment.AssessmentPath), False)

                ' Clears the unsaved-changes flag.
                CurrentAssessmentUserValueChanged = False
                AssessmentVersionConverter.ShowConvertedMsg = False

                setAssessmentFileNameAdvanced()

                SetMouseNormal()

                MainWindow.ReportsContent.AdjustGenerateReportButtonPanel()

                Logger.log(Me).Info("Assessment saved.")

            End If
        End If

        Return DialogResult.OK
    End Function

    ''' <summary>
    ''' Finds the focused control in the fill-in panel and calls the matching save handler. Types
    ''' are matched exactly, so a subclass of TextBox or ComboBox is not handled. A text that was
    ''' empty before saving is set back to empty afterwards.
    ''' </summary>
    Private Sub tryToSaveUserValues()
        Try
            If MainWindow.FillinContent.checkForFocusRecursive(MainWindow.FillinContent.PicFillIn) Then
                Logger.log(Me).Debug("########### any ctrl in PicFillin has the focus")
                'get ctrl und prüfe werte
                Dim ctrlInFillin As Control = MainWindow.FillinContent.getFocusedControl(MainWindow.FillinContent.PicFillIn)

                If Not IsNothing(ctrlInFillin) Then
                    If GetType(Torrelio.QuestTool.TorrelioTextbox.hmstextbox).Equals(ctrlInFillin.GetType()) Then
                        Dim savePostActivity As Boolean = False
                        Dim wasEmpty As Boolean = False
                        If String.IsNullOrEmpty(ctrlInFillin.Text) Then
                            wasEmpty = True
                        End If

                        saveRTFUserValue(ctrlInFillin, New System.EventArgs())
                        If (wasEmpty = True) Then
                            ctrlInFillin.Text = ""
                        End If
                    ElseIf GetType(TextBox).Equals(ctrlInFillin.GetType()) Then
                        Dim savePostActivity As Boolean = False
                        Dim wasEmpty As Boolean = False
                        If String.IsNullOrEmpty(ctrlInFillin.Text) Then
                            wasEmpty = True
                        End If

                        saveChangedUserValue(ctrlInFillin, New System.EventArgs())
                        If (wasEmpty = True) Then
                            ctrlInFillin.Text = ""
                        End If

                    ElseIf GetType(ComboBox).Equals(ctrlInFillin.GetType()) Then
                        Dim savePostActivity As Boolean = False

                        ' Combo box values are saved here only for processes whose id ends with
                        ' ".GQ".
                        If Not IsNothing(CurrentProcess) Then
                            If CurrentProcess.ProcessId.EndsWith(".GQ") Then
                                savecomboUserValue(ctrlInFillin, New System.EventArgs())

                            End If
                        End If
                    End If

                End If
            Else
                Logger.log(Me).Debug("########### No ctrl in picfillin has the focus")

            End If

            ' For the analyze group box, the same code as leaving the control is run: annotation
            ' for a RichTextBox, alias name for a TextBox. After that the method returns.
            If MainWindow.FillinContent.checkForFocusRecursive(MainWindow.AnalyzeContent.GroupBox1) Then
                Logger.log(Me).Debug("########### any ctrl in Analyze-Group-Box has the focus")
                'get ctrl und prüfe werte
                Dim ctrlInAnalyze As Control = MainWindow.FillinContent.getFocusedControl(MainWindow.AnalyzeContent.GroupBox1)

                If Not IsNothing(ctrlInAnalyze) Then
                    If GetType(RichTextBox).Equals(ctrlInAnalyze.GetType()) Then
                        Dim changed As Boolean = False
                        AnalyzeGui.annotationLeave()
                    ElseIf GetType(TextBox).Equals(ctrlInAnalyze.GetType()) Then
                        Dim changed As Boolean = False

                        AnalyzeGui.txtAliasNameLeave()
                    End If

                    'ctrlInAnalyze muss nicht prüfen ob es geändert wurde, weil dann kann es nur der Cursor gewesen sein. 
                    'Änderung werden durch Druck irgendwo hin in Analyse gespeichert
                    Exit Sub
                End If

            Else
                Logger.log(Me).Debug("########### No ctrl in Analyze-Group-Box has the focus")
            End If


        Catch ex As Exception
            ' Errors are only logged at debug level and swallowed, so the calling save continues.
            Logger.log(Me).Debug("There was an Error in tryToSaveUserValues!")
        End Try
    End Sub
End Class
