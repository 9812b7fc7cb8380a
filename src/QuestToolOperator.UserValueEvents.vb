' Event handlers that write edits made in fill-in controls back into the assessment's stored user
' values. Each control's name carries its lookup data as semicolon-separated parts. When the first
' part ends with ".GQ", the value goes to the first guiding-question value list, matched on
' UserFieldId against the second part. Otherwise it goes to the current process's
' AssessedProcessEntry under the key "second;first". After storing, the handlers copy the edit to
' the same-named twin control when split screen is on and set CurrentAssessmentUserValueChanged.
' Depending on the control, they also refresh ratings, fill-in grids or the fill-in pane.
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports System.Net.Mail
Imports log4net
Imports System.IO
Imports System.Collections
Imports System.Linq
Imports System.Deployment.Application
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.SupportingControls
Imports Torrelio.QuestTool.TorrelioTextbox
Imports Torrelio.QuestTool.Data
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.UserControls
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Assessment.UserFieldDefinitions
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Exception
Imports Torrelio.QuestTool.Logging

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator

#Region "Event Methods"

    ''' <summary>
    ''' Take the new user value that is inserted in a user field box and put it into the current user's value list
    ''' </summary>
    ''' <param name="sender">the text box where this procedure has been called</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Sub saveChangedUserValue(ByVal sender As Object, ByVal e As System.EventArgs) Implements IQuestToolOperator.saveChangedUserValue

        Dim Value As String
        Dim Key As String
        Dim Ukey As String
        Dim parsedString As Array
        ' CType throws InvalidCastException when the sender is not a Control. Only TextBox,
        ' RichTextBox, CheckBox, RadioButton and ComboBox are given type-specific handling in the
        ' guiding-question branch.
        Dim originatorTextbox As Control = CType(sender, Control)
        Dim originatorTextboxName As String

        'The key is identifier for each usercontrol, that is the UF.ID followed by the processid
        originatorTextboxName = originatorTextbox.Name

        ' A control without a parent is rejected here, because the split-screen code further down
        ' reads Parent.Name.
        If IsNothing(originatorTextbox.Parent) Then
            logger.log(Me).Debug("ILLEGAL CALL OF saveChangedUserValue!!!")
            Exit Sub
        End If

        ' The name must contain at least one semicolon, otherwise GetValue(1) throws. For a name
        ' "A.GQ;B", Value is "A.GQ", Key is "B" and Ukey is "B;A.GQ".
        parsedString = originatorTextboxName.Split(CChar(";"))

        Value = CStr(parsedString.GetValue(0))
        Key = CStr(parsedString.GetValue(1))

        ' The two parts are joined in reverse order, "second;first", because that is the key
        ' format used by ProcessUserValues.
        Ukey = Key & ";" & Value

        'we are only saving the user's value but not his name - his name is retrieved each time from the database
        Dim currentuserValObj As UserValue = Nothing

        ' The ".GQ" suffix on the first part alone decides between the guiding-question store and
        ' the per-process store.
        If (Value.EndsWith(".GQ")) Then 'if the guiding question value is changed, this value is saved in the gq userValueList, as it belongs to the qta.

            ' Only the first GQuserValues entry is searched, so guiding-question values are shared
            ' across processes rather than stored per process.
            Dim gquserValues As GQuserValues = QTOAssessment.UserData.UserDataListGQ.GQuserValues(0) 'the user value
            Dim oneUserValueListENtry As UserValueListEntry
            Dim i As Integer

            ' Linear scan that stops at the first entry whose UserFieldId equals the second name
            ' part. If nothing matches, currentuserValObj keeps the last entry examined, or
            ' Nothing when the list is empty.
            For i = 0 To gquserValues.UserValueListEntry.Count - 1

                oneUserValueListENtry = CType(gquserValues.UserValueListEntry(i), UserValueListEntry)
                currentuserValObj = oneUserValueListENtry.Value

                If currentuserValObj.UserFieldId = Key Then

                    ' The comparison is on the exact runtime type, so a control of a derived type
                    ' matches none of these branches and leaves the stored value untouched.
                    If originatorTextbox.GetType() Is GetType(TextBox) Then
                        currentuserValObj.TextValue = originatorTextbox.Text
                    End If
                    If originatorTextbox.GetType() Is GetType(RichTextBox) Then
                        Dim tempTextBox As RichTextBox
                        tempTextBox = CType(originatorTextbox, RichTextBox)
                        ' Rich text boxes store their Rtf markup rather than plain Text, so
                        ' formatting such as search-mark back colors survives and can be reloaded
                        ' later.
                        currentuserValObj.TextValue = tempTextBox.Rtf
                    End If
                    If originatorTextbox.GetType() Is GetType(CheckBox) Then
                        Dim tempCheckBox As CheckBox
                        tempCheckBox = CType(originatorTextbox, CheckBox)
                        ' Check state is stored as the string "1" or "0", not as the control's
                        ' caption text.
                        If tempCheckBox.Checked Then
                            currentuserValObj.TextValue = "1"
                        Else
                            currentuserValObj.TextValue = "0"
                        End If
                    End If
                    If originatorTextbox.GetType() Is GetType(RadioButton) Then
                        Dim tempRadioButton As RadioButton
                        tempRadioButton = CType(originatorTextbox, RadioButton)
                        If tempRadioButton.Checked Then
                            currentuserValObj.TextValue = "1"
                        Else
                            currentuserValObj.TextValue = "0"
                        End If
                    End If
                    If originatorTextbox.GetType() Is GetType(ComboBox) Then
                        Dim tempComboBox As ComboBox
                        tempComboBox = CType(originatorTextbox, ComboBox)
                        currentuserValObj.TextValue = tempComboBox.Text
                    End If

                    Exit For
                End If
            Next
            ' When a plain TextBox is emptied, the box shows the field's first predefined value
            ' again while the stored value is set to empty. The default is therefore displayed
            ' without counting as user input. GetPredefinedValues must return at least one item,
            ' or values(0) throws.
            If (originatorTextbox.GetType() Is GetType(TextBox)) And String.IsNullOrEmpty(originatorTextbox.Text) Then
                Dim preDefinedDefaultValue As String = ""

                ' The field definition is looked up by the second name part; when no definition is
                ' found, the emptied box stays empty.
                Dim currentUserField As UserField = CType(QTOAssessment.UserFields.UserFieldsList(Key), UserField)
                If currentUserField IsNot Nothing Then
                    Dim values As ArrayList = GetPredefinedValues(currentUserField)
                    preDefinedDefaultValue = values(0).ToString
                    originatorTextbox.Text = preDefinedDefaultValue
                    currentuserValObj.TextValue = ""
                End If

            End If

            'if the attribute was changed
            MainWindowModule.updateGQCurrentProcessIsAnswered()

        Else

            ' The entry is taken for QTOCurrentProcess, not for a process named in the control. A
            ' missing Ukey in ProcessUserValues leaves currentuserValObj Nothing, and the
            ' assignment below then throws.
            Dim assessedProcess As AssessedProcessEntry = CType(QTOAssessment.UserData.UserDataListProcesses(QTOCurrentProcess.ProcessId), AssessedProcessEntry)
            currentuserValObj = CType(assessedProcess.ProcessUserValues(Ukey), UserValue)
            ' Here Text is copied for every control type, so a RichTextBox stores plain text and a
            ' CheckBox stores its caption, unlike in the guiding-question branch.
            currentuserValObj.TextValue = originatorTextbox.Text

            'in case that the originator textbox is empty, and the pre-defined value is specified in the UserField:
            'used to support cases, in which the remaining value should be set as soons as user enters a single value
            'Added 2012.06.15
            If (originatorTextbox.GetType() Is GetType(TextBox)) And String.IsNullOrEmpty(originatorTextbox.Text) Then
                Dim preDefinedDefaultValue As String = ""

                ' Same default restore as in the guiding-question branch: the predefined value is
                ' shown, but an empty string is stored.
                Dim currentUserField As UserField = CType(QTOAssessment.UserFields.UserFieldsList(Key), UserField)
                If currentUserField IsNot Nothing Then
                    Dim values As ArrayList = GetPredefinedValues(currentUserField)
                    preDefinedDefaultValue = values(0).ToString
                    originatorTextbox.Text = preDefinedDefaultValue
                    currentuserValObj.TextValue = ""
                End If

            End If

        End If

        ' In split screen, both panes hold controls with identical names. The twin is found by
        ' name in the opposite pane, and the match is made on the parent's name, so controls in
        ' any other container are not mirrored.
        If CBool(UserSettings.ShowSplitScreen) Then
            Select Case originatorTextbox.Parent.Name
                Case MainWindow.FillinContent.PicInfoNotesPaneSecond.Name
                    ' Controls(name) yields Nothing when the other pane has no control of that
                    ' name, hence the check before copying.
                    Dim originatorMirrored As Control = MainWindow.FillinContent.PicInfoNotesPane.Controls(originatorTextbox.Name)
                    If Not IsNothing(originatorMirrored) Then
                        originatorMirrored.Visible = False
                        originatorMirrored.Text = originatorTextbox.Text
                        ' Text is copied for every type; Checked is copied in addition only for
                        ' radio buttons and check boxes.
                        If (originatorTextbox.GetType.Equals(GetType(RadioButton))) Then
                            CType(originatorMirrored, RadioButton).Checked = CType(originatorTextbox, RadioButton).Checked
                        ElseIf (originatorTextbox.GetType.Equals(GetType(CheckBox))) Then
                            CType(originatorMirrored, CheckBox).Checked = CType(originatorTextbox, CheckBox).Checked
                        End If
                        originatorMirrored.Visible = True
                    End If
                Case MainWindow.FillinContent.PicInfoNotesPane.Name
                    ' Mirror image of the case above, copying from the first pane into the second.
                    Dim originatorMirrored As Control = MainWindow.FillinContent.PicInfoNotesPaneSecond.Controls(originatorTextbox.Name)
                    If Not IsNothing(originatorMirrored) Then
                        originatorMirrored.Visible = False
                        originatorMirrored.Text = originatorTextbox.Text
                        If (originatorTextbox.GetType.Equals(GetType(RadioButton))) Then
                            CType(originatorMirrored, RadioButton).Checked = CType(originatorTextbox, RadioButton).Checked
                        ElseIf (originatorTextbox.GetType.Equals(GetType(CheckBox))) Then
                            CType(originatorMirrored, CheckBox).Checked = CType(originatorTextbox, CheckBox).Checked
                        End If
                        originatorMirrored.Visible = True
                    End If
            End Select
        End If


        ' Rating controls are recognised by their type name containing "RatingScaleControl".
        ' getAttributeRating returns a key/value pair for the attribute that the first name part
        ' belongs to.
        If Not Value.EndsWith(".GQ") AndAlso originatorTextbox.GetType().ToString().Contains("RatingScaleControl") Then
            Dim rating = getAttributeRating(Value)
            ' With direct rating the computed rating is saved at once. Otherwise it is only
            ' offered as a suggestion tooltip, and not at all while a merge is active.
            If UserSettings.RatingCalculation.Equals(RegistryName.ValueDirectRating) Then
                saveAttributeRating(rating.Key, rating.Value)
            Else
                'suggests a rating based on the input text
                If Not MainWindowModule.ToolTipHandling.MergeIsActive Then
                    MainWindowModule.ToolTipHandling.showSuggestedRating(rating.Key, rating.Value)
                    ' Focus is handed back to the edited control after the suggestion tooltip is
                    ' shown.
                    originatorTextbox.Focus()
                End If
            End If
            ' An empty key means no attribute was found. Otherwise the SliderControl named by the
            ' key in pnlFillin re-checks its suggested info; a missing control there makes the
            ' call throw.
            If Not String.IsNullOrEmpty(rating.Key) Then
                Dim attributeControl As SliderControl = CType(MainWindow.FillinContent.pnlFillin.Controls(rating.Key), SliderControl)
                attributeControl.checkForSuggestedInfo()
            End If
        End If

        ' Every stored edit disables the clipboard button for the rule-check result.
        MainWindow.ribbonButtonCopyRuleCheckResultToClipboard.Enabled = False

        logger.log(Me).Debug("Save changed uservalue was called....")
        ' The changed flag is set on every path that gets this far, including a guiding-question
        ' edit where no entry matched.
        CurrentAssessmentUserValueChanged = True

    End Sub

    ''' <summary>
    ''' Handles the combobox that chooses whether a process control has to be answered. The control
    ''' name must have four parts: attribute key, value key, section name and a further part used to
    ''' build the stored-value key. The chosen text is turned into an integer via
    ''' PROCESS_CONTROL_LIST and written to the process definition's "Has2beanswered" setting. Every
    ''' exception is caught and only logged, so a malformed name or a missing entry stops the work
    ''' at the failing step.
    ''' </summary>
    Sub saveProcessControlHas2BeAnswered(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements IQuestToolOperator.saveProcessControlHas2BeAnswered

        Try
            Dim parts As String()
            ' A sender that is not a ComboBox throws here and ends in the Catch block below.
            Dim senderComboBox As ComboBox = CType(sender, ComboBox)
            If IsNothing(senderComboBox.Parent) Then
                logger.log(Me).Debug("ILLEGAL CALL OF saveProcessControlHas2BeAnswered!!!")
                Exit Sub
            End If
            Dim selValue As String = senderComboBox.Text
            'generate the key
            parts = senderComboBox.Name.Split(CChar(";"))
            Dim attributekey As String = parts(0)
            Dim valuekey As String = parts(1)
            Dim sectionName As String = parts(2)
            Dim utilString As String = parts(3)

            ' The process definition is looked up by the attribute key in the standard-texts
            ' process dimension.
            Dim processDefinition As Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.Process = CType(Assessment.StandardTextsPD.Processes(attributekey), Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.Process)
            Dim sv As String = GetSettingsFieldsValue(processDefinition, "Has2beanswered", valuekey, sectionName)

            ' A missing or non-numeric setting counts as 0 before the combobox text is mapped.
            Dim hasToBeAnswered As Integer = 0
            If IsNumeric(sv) Then hasToBeAnswered = CInt(sv)

            ' this is logic implemented to be compatible with old code, and to ease implementation of new elements into settings file ultimately everything should be handled by setting integers
            For Each process_control As KeyVal In Constants.QuestToolConstants.PROCESS_CONTROL_LIST
                ' The first list entry whose Value equals the combobox text wins. If its Key
                ' differs from the stored number, the fill-in pane is marked for reload; for
                ' example, stored "1" and a chosen entry with Key 2 set the reload flag and save
                ' "2". If no entry matches, the old number is written back unchanged.
                If process_control.Value.Equals(senderComboBox.Text) Then
                    If hasToBeAnswered <> process_control.Key Then MainWindowModule.fillInHasToBeReloaded = True : logger.log(Me).Debug("Fill in has to be reloaded")
                    hasToBeAnswered = process_control.Key
                    Exit For
                End If
            Next

            ' The integer is stored back as a string in the same setting field it was read from.
            SetSettingFieldsValue(processDefinition, "Has2beanswered", valuekey, sectionName, CStr(hasToBeAnswered))
            logger.log(Me).Debug("SettingFieldsValue HAS2BEAnswered has been saved for element: " & senderComboBox.Name & " with value: " & CStr(hasToBeAnswered))
            'If Has2BeAnswered is set to default all current attribute data is removed with the next save (includes user specific and prediligence attributes)
            If hasToBeAnswered.Equals(2) Then
                ' The stored value is found in the process entry named by the attribute key, under
                ' the fourth name part joined with the value key.
                Dim preAttributeKey As String = utilString & ";" & valuekey
                Dim currentuserValObj As UserValue = Nothing
                Dim assessedProcess As AssessedProcessEntry = CType(QTOAssessment.UserData.UserDataListProcesses(attributekey), AssessedProcessEntry)
                ' A missing key leaves currentuserValObj Nothing, and the test below then throws
                ' into the Catch block.
                currentuserValObj = CType(assessedProcess.ProcessUserValues(preAttributeKey), UserValue)

                ' Only a non-empty value that differs from STR_ResetValue is cleared. The user is
                ' told, and the attribute rating is recomputed from the value key and saved. Or
                ' evaluates both sides, so a Nothing TextValue throws.
                If Not (currentuserValObj.TextValue.Equals("") Or currentuserValObj.TextValue.Equals(STR_ResetValue)) Then
                    MessageBoxes.showInfoMessageBox("This control has already been rated. The value will be deleted and the attribute rating recalculated.")
                    currentuserValObj.TextValue = ""
                    Dim attributeRating = getAttributeRating(valuekey)
                    saveAttributeRating(attributeRating.Key, attributeRating.Value)
                End If
            End If
            ' The changed flag is set even when the setting kept its old number.
            CurrentAssessmentUserValueChanged = True
        Catch ex As System.Exception
            logger.log(Me).Debug("UNHANDLED ERROR IN saveProcessControlHas2BeAnswered" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Takes the new user value that is inserted in a user field box and put it into the current user's value list
    ''' </summary>
    ''' <param name="sender">the text box where this procedure has been called</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Sub savecomboUserValue(ByVal sender As Object, ByVal e As System.EventArgs) Implements IQuestToolOperator.savecomboUserValue
        Dim Value As String
        Dim Key As String
        Dim Ukey As String
        Dim parsedString As Array
        ' The sender must be a ComboBox; any other control throws InvalidCastException.
        Dim originatorTextbox As ComboBox = CType(sender, ComboBox)
        Dim originatorTextboxName As String

        'The key is identifier for each usercontrol, that is the UF.ID followed by the processid
        originatorTextboxName = originatorTextbox.Name
        ' Same name layout as in saveChangedUserValue: at least two semicolon-separated parts,
        ' first part tested for ".GQ", second part matched against UserFieldId.
        parsedString = originatorTextboxName.Split(CChar(";"))

        Value = CStr(parsedString.GetValue(0))
        Key = CStr(parsedString.GetValue(1))

        Ukey = Key & ";" & Value

        'we are only saving the user's value but not his name - his name is retrieved each time from the database
        Dim currentuserValObj As UserValue = Nothing

        ' Only guiding-question combos are stored by this handler; for any other combo it just
        ' logs.
        If (Value.EndsWith(".GQ")) Then 'if the guiding question value is changed, this value is saved in the gq userValueList, as it belongs to the qta.

            Dim gquserValues As GQuserValues = QTOAssessment.UserData.UserDataListGQ.GQuserValues(0) 'the user value
            Dim oneUserValueListENtry As UserValueListEntry
            Dim i As Integer

            ' The loop has no Exit For, so every entry with a matching UserFieldId receives the
            ' text, and the mirroring and flag run once per match.
            For i = 0 To gquserValues.UserValueListEntry.Count - 1

                oneUserValueListENtry = CType(gquserValues.UserValueListEntry(i), UserValueListEntry)
                currentuserValObj = oneUserValueListENtry.Value

                If currentuserValObj.UserFieldId = Key Then
                    Dim comboBoxElement As ComboBox
                    comboBoxElement = CType(originatorTextbox, ComboBox)
                    currentuserValObj.TextValue = comboBoxElement.Text
                    ' Only Text is mirrored to the twin combo in the other pane; its selected
                    ' index is not set directly.
                    If CBool(UserSettings.ShowSplitScreen) Then
                        Select Case originatorTextbox.Parent.Name
                            Case MainWindow.FillinContent.PicInfoNotesPaneSecond.Name
                                Dim originatorMirrored As Control = MainWindow.FillinContent.PicInfoNotesPane.Controls(originatorTextbox.Name)
                                If Not IsNothing(originatorMirrored) Then
                                    originatorMirrored.Visible = False
                                    originatorMirrored.Text = originatorTextbox.Text
                                    originatorMirrored.Visible = True
                                End If
                            Case MainWindow.FillinContent.PicInfoNotesPane.Name
                                Dim originatorMirrored As Control = MainWindow.FillinContent.PicInfoNotesPaneSecond.Controls(originatorTextbox.Name)
                                If Not IsNothing(originatorMirrored) Then
                                    originatorMirrored.Visible = False
                                    originatorMirrored.Text = originatorTextbox.Text
                                    originatorMirrored.Visible = True
                                End If
                        End Select
                    End If
                    logger.log(Me).Debug("Save combo user value was called for GQ")
                    ' The changed flag is set only when at least one entry matched.
                    CurrentAssessmentUserValueChanged = True
                End If
            Next

        Else
            ' Non-guiding-question combo changes are not written to the assessment by this
            ' handler.
            logger.log(Me).Debug("Save combo user value was called for NOT GQ...............")
        End If

    End Sub

    ''' <summary>
    ''' Bring back the backcolor of a whole RTFBox
    ''' </summary>
    ''' <param name="sender">the RTF textbox where this procedure has been called</param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' The method is called when the input focus is on a whole RTF textbox (GotFocus-Event)
    ''' </remarks>
    Sub removeSearchMarks(ByVal sender As Object, ByVal e As System.EventArgs) Implements IQuestToolOperator.removeSearchMarks

        ' Resets the back color of each character in the box to the color it has in the stored
        ' RTF, which removes highlighting added on screen but not saved.
        Dim rtfTextbox As TorrelioTextbox.hmstextbox = CType(sender, TorrelioTextbox.hmstextbox)
        Dim originatorTextboxName As String = rtfTextbox.Name
        Dim parsedString As Array = originatorTextboxName.Split(CChar(";"))
        Dim fieldName, processID, key As String
        Dim userValObj As UserValue = Nothing

        fieldName = CStr(parsedString.GetValue(0))
        processID = CStr(parsedString.GetValue(1))

        ' Builds the same "second;first" key that saveChangedUserValue uses for ProcessUserValues.
        key = processID & ";" & fieldName

        If Not fieldName.EndsWith(".GQ") Then ' gq values are handled differently... they are saved at the user's data and not assessment's data

            Dim assessedProcess As AssessedProcessEntry = CType(QTOAssessment.UserData.UserDataListProcesses(QTOCurrentProcess.ProcessId), AssessedProcessEntry)
            ' A missing key throws from the lookup. The exception is only logged, and userValObj
            ' stays Nothing, so the method leaves at the check below.
            Try
                userValObj = CType(assessedProcess.ProcessUserValues(key), UserValue)
            Catch e2 As System.Exception
                logger.log(Me).Debug("Exception in removeSearchMarks - by getting the tempUserValueObj")
            End Try
        Else
            'gq values are handled differently
            Dim gquserValues As GQuserValues = QTOAssessment.UserData.UserDataListGQ.GQuserValues(0) 'the user value
            Dim oneUserValueListEntry As UserValueListEntry
            Dim i As Integer
            For i = 0 To gquserValues.UserValueListEntry.Count - 1
                oneUserValueListEntry = CType(gquserValues.UserValueListEntry(i), UserValueListEntry)
                Dim tempUserValObj As UserValue = oneUserValueListEntry.Value
                ' Guiding-question values are matched on the second name part, and the first match
                ' is used.
                If tempUserValObj.UserFieldId = processID Then
                    userValObj = tempUserValObj
                    Exit For
                End If
            Next
        End If
        If IsNothing(userValObj) Then
            logger.log(Me).Debug("userValObj is Nothing in removeSearchMarks")
            Exit Sub
        End If
        'visually clear all the backcolors within the RTF
        Dim tempContentRTF As New RichTextBox
        ' The stored RTF is loaded into a hidden RichTextBox, so its per-character back colors can
        ' be read by selecting one character at a time.
        tempContentRTF.Rtf = userValObj.TextValue
        Dim i2 As Integer
        ' The loop stops at the shorter of the two texts. With 10 stored and 12 shown characters,
        ' indices 0 to 9 are reset and the last two keep their current color. The box's selection
        ' is left on the last character processed.
        For i2 = 0 To Min(tempContentRTF.TextLength, rtfTextbox.TextLength) - 1
            tempContentRTF.Select(i2, 1)
            rtfTextbox.Select(i2, 1)
            rtfTextbox.SelectionBackColor = tempContentRTF.SelectionBackColor
        Next
        ' The helper box is disposed because it is never added to a form.
        tempContentRTF.Dispose()
    End Sub

    ''' <summary>
    ''' Stores the RTF content of an hmstextbox when it changes. It then refreshes the matching row
    ''' in the "all", category and guiding-question fill-in grids, and repaints the fill-in pane
    ''' when the line count changed.
    ''' </summary>
    Sub saveRTFUserValue(ByVal sender As Object, ByVal e As System.EventArgs) Implements IQuestToolOperator.saveRTFUserValue
        Dim originatorTextbox As TorrelioTextbox.hmstextbox = CType(sender, TorrelioTextbox.hmstextbox)
        ' Nothing is saved while the box's color selector has focus; the method returns before any
        ' lookup or grid update.
        If originatorTextbox.colorSelectorFocused = True Then
            Return
        End If

        logger.log(Me).Debug("SaveRTFUserValue called")
        logger.log(Me).Debug("MyTabIndex: " & originatorTextbox.TabIndex)

        Dim originatorParentString As String = ""
        ' Parent may be Nothing. Reading its Name then throws, and the exception is replaced by
        ' the text "Nothing" for the log line.
        Try
            originatorParentString = originatorTextbox.Parent.Name
        Catch ex As System.Exception
            originatorParentString = "Nothing"
        End Try
        logger.log(Me).Debug(originatorParentString)

        Dim originatorTextboxName As String = originatorTextbox.Name
        Dim originatorTextBoxHasFocus As Boolean = originatorTextbox.colorSelectorFocused

        Dim parsedString As Array = originatorTextboxName.Split(CChar(";"))
        Dim fieldName, processID, key As String
        Dim userValObj As UserValue = Nothing

        'The key is identifier for each usercontrol, that is the UF.ID followed by the processid
        fieldName = CStr(parsedString.GetValue(0))
        processID = CStr(parsedString.GetValue(1))

        ' Without a current process the value cannot be placed, so the method exits before any
        ' store or grid update.
        If IsNothing(QTOCurrentProcess) Then
            '  If ProcessFillInList(ProcessFillinListPosition) is nothing then currentProcess can not be saved but after reload it does not matter a process with a filled info is requested to be saved, -> database open metamodel sync
            logger.log(Me).Debug("SaveRTFBox: Exited")
            Exit Sub
        End If

        key = processID & ";" & fieldName

        If Not fieldName.EndsWith(".GQ") Then ' gq values are handled differently... they are saved at the user's data and not assessment's data

            ' The value lookup mirrors removeSearchMarks: the per-process dictionary for normal
            ' fields, and a scan of the first guiding-question list for ".GQ" fields.
            Dim assessedProcess As AssessedProcessEntry = CType(QTOAssessment.UserData.UserDataListProcesses(QTOCurrentProcess.ProcessId), AssessedProcessEntry)
            Try
                userValObj = CType(assessedProcess.ProcessUserValues(key), UserValue)
            Catch e2 As System.Exception
                logger.log(Me).Debug("Exception in saveRTFBox - by getting the tempUserValueObj")
            End Try
        Else
            'gq values are handled differently
            Dim gquserValues As GQuserValues = QTOAssessment.UserData.UserDataListGQ.GQuserValues(0) 'the user value
            Dim oneUserValueListENtry As UserValueListEntry
            Dim i As Integer
            For i = 0 To gquserValues.UserValueListEntry.Count - 1
                oneUserValueListENtry = CType(gquserValues.UserValueListEntry(i), UserValueListEntry)
                Dim tempUserValObj As UserValue = oneUserValueListENtry.Value
                If tempUserValObj.UserFieldId = processID Then
                    userValObj = tempUserValObj
                    Exit For
                End If
            Next
        End If


        ' Exits silently after logging when no stored value exists for this control.
        If IsNothing(userValObj) Then '    bug! checked and not enough controls found          
            logger.log(Me).Debug("tempuservalObj is Nothing :( ")
            Exit Sub
        End If

        'If the text value is empty the text field is cleared and any standard text is removed
        If Not originatorTextbox.RecreatingHandle Then

            ' An emptied box gets the field's first predefined value assigned as Rtf, while the
            ' stored value is set to empty. The default is shown but not counted as input. The
            ' field definition is looked up by the second name part.
            If String.IsNullOrEmpty(originatorTextbox.Text) Then

                Dim currentUserField As UserField = CType(QTOAssessment.UserFields.UserFieldsList(processID), UserField)

                Dim preDefinedDefaultValue As String = ""
                If currentUserField IsNot Nothing Then
                    Dim values As ArrayList = GetPredefinedValues(currentUserField)
                    preDefinedDefaultValue = values(0).ToString
                    originatorTextbox.Rtf = preDefinedDefaultValue
                    userValObj.TextValue = ""
                End If
            Else

                'The value is only saved if the text or the standardtext has changed
                If IsNothing(userValObj.TextValue) Then
                    ' A Nothing TextValue is normalised to an empty string, so the Equals
                    ' comparison below cannot throw.
                    userValObj.TextValue = ""
                End If

                ' Nothing is stored, flagged or repainted when the Rtf equals the stored text, but
                ' the grid update further down still runs.
                If Not userValObj.TextValue.Equals(originatorTextbox.Rtf) Then ' if text has been changed by user
                    'since textbox having no text are reset to default value, the following structure is always needed
                    Dim tempLinesLength As Integer = 1
                    If Not String.IsNullOrEmpty(userValObj.TextValue) Then

                        ' The previous RTF is laid out in a temporary box of the same width, so
                        ' its line count can be compared with the new one. When there was no
                        ' previous text, the count stays at 1.
                        Dim tempPrimaryRTFBox As New TorrelioTextbox.hmstextbox
                        tempPrimaryRTFBox.Width = originatorTextbox.Width
                        tempPrimaryRTFBox.Rtf = userValObj.TextValue
                        tempLinesLength = tempPrimaryRTFBox.getLinesLength
                        logger.log(Me).Debug("templineslength: " & tempLinesLength)


                        tempPrimaryRTFBox.Dispose()
                        tempPrimaryRTFBox = Nothing
                    End If


                    'read rtf value from field and store it to usersettings object
                    userValObj.TextValue = originatorTextbox.Rtf
                    ' The twin box in the other pane receives the full Rtf and is then rebuilt
                    ' through redefineRTFBox, unlike the plain Text copy used for other controls.
                    If CBool(UserSettings.ShowSplitScreen) Then
                        Select Case originatorTextbox.Parent.Name
                            Case MainWindow.FillinContent.PicInfoNotesPaneSecond.Name
                                Dim originatorMirrored As TorrelioTextbox.hmstextbox = CType(MainWindow.FillinContent.PicInfoNotesPane.Controls(originatorTextbox.Name), TorrelioTextbox.hmstextbox)
                                If Not IsNothing(originatorMirrored) Then
                                    originatorMirrored.Rtf = originatorTextbox.Rtf
                                    originatorMirrored.redefineRTFBox()
                                End If
                            Case MainWindow.FillinContent.PicInfoNotesPane.Name
                                Dim originatorMirrored As TorrelioTextbox.hmstextbox = CType(MainWindow.FillinContent.PicInfoNotesPaneSecond.Controls(originatorTextbox.Name), TorrelioTextbox.hmstextbox)
                                If Not IsNothing(originatorMirrored) Then
                                    originatorMirrored.Rtf = originatorTextbox.Rtf
                                    originatorMirrored.redefineRTFBox()
                                End If
                        End Select
                    End If
                    CurrentAssessmentUserValueChanged = True

                    ' A guiding-question edit updates whether the current process counts as
                    ' answered.
                    If fieldName.EndsWith(".GQ") Then
                        'if the attribute was changed
                        MainWindowModule.updateGQCurrentProcessIsAnswered()
                    End If
                    logger.log(Me).Debug("current lineslength: " & originatorTextbox.getLinesLength)
                    ' The pane is repainted only when the fill-in/notes combo is at index 0 and
                    ' the line count changed. An old value of 3 lines against 4 lines now triggers
                    ' a repaint; a first entry that fits on one line does not.
                    If (MainWindow.ribbonComboBoxFillinNotes.SelectedIndex = 0) And Not originatorTextbox.getLinesLength.Equals(tempLinesLength) Then
                        MainWindowModule.FillInGui.repaintFillInPane()
                    End If

                End If

            End If

        End If

        Dim i1 As Integer
        Dim allRowIndex As Integer
        Dim categoryRowIndex As Integer
        Dim GQRowIndex As Integer
        'find the flexid corresponding to the processid
        For i1 = 0 To MainWindow.FillinContent.FlexGridAllFillin.Rows.Count - 1
            Dim currentProcessID As String = CType((MainWindow.FillinContent.FlexGridAllFillin(i1, 4)), String)
            If currentProcessID = CurrentProcess.ProcessId Then
                allRowIndex = i1
            End If
        Next
        For i1 = 0 To MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count - 1
            Dim currentProcessID As String = CType((MainWindow.FillinContent.FlexGridCategoryFillin(i1, 4)), String)
            If currentProcessID = CurrentProcess.ProcessId Then
                categoryRowIndex = i1
            End If
        Next
        ' A guiding-question match in row 0 is treated the same as no match, so that grid is
        ' updated only for rows above 0.
        GQRowIndex = 0
        For i1 = 0 To MainWindow.FillinContent.FlexGridGQFillin.Rows.Count - 1
            Dim currentProcessID As String = CType((MainWindow.FillinContent.FlexGridGQFillin(i1, 4)), String)
            If currentProcessID = CurrentProcess.ProcessId Then
                GQRowIndex = i1
            End If
        Next

        ' The "all" and category grids are updated even when no row matched, in which case row 0
        ' is passed.
        FlexGridGui.updateFillInEntry(CurrentProcess.ProcessId, allRowIndex, MainWindow.FillinContent.FlexGridAllFillin)
        FlexGridGui.updateFillInEntry(CurrentProcess.ProcessId, categoryRowIndex, MainWindow.FillinContent.FlexGridCategoryFillin)
        If GQRowIndex <> 0 Then
            FlexGridGui.updateFillInEntry(CurrentProcess.ProcessId, GQRowIndex, MainWindow.FillinContent.FlexGridGQFillin)
        End If



        ' The grids are redrawn after the updates, so the changed entries become visible.
        MainWindow.FillinContent.FlexGridAllFillin.Refresh()
        MainWindow.FillinContent.FlexGridCategoryFillin.Refresh()
        MainWindow.FillinContent.FlexGridGQFillin.Refresh()

        ' As in saveChangedUserValue, every pass through here disables copying the rule-check
        ' result, even when the text was unchanged.
        MainWindow.ribbonButtonCopyRuleCheckResultToClipboard.Enabled = False

        logger.log(Me).Debug("SaveRTFUserValue fertig")


    End Sub

#End Region


End Class
