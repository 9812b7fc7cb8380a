' Keeps focused controls visible in scrollable panes, converts markup tags in texts to plain text,
' and splits a process into numbered instances. The two scroll handlers match a control's
' PictureBox pane to its scrollbar by pane name, then move both so the control is in view.
' addProcessesInUserData clones a process for each new instance, gives the clone a lettered id,
' and copies its user values and hierarchy memberships. It then shifts the order numbers of later
' processes and calls three order and assessment methods of this class. All of this edits
' QTOAssessment's user data and standard process texts in place.
Imports System.Text.RegularExpressions
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.Languages
Imports Torrelio.QuestTool.Assessment.MaturityTargetProfile
Imports Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension
Imports Torrelio.QuestTool.Assessment.StandardTextsFieldDefinitions
Imports Torrelio.QuestTool.Assessment.StandardTextsLayoutDefinitions
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Logging

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator

    ''' <summary>
    ''' Scrolls a pane so the sender is in view. maxY is the bottom of the visible area in pane
    ''' coordinates. The top check runs after the bottom check, so for a control taller than the
    ''' view the top wins. For example, with a viewport of 400, scroll 0 and a control spanning
    ''' 380–450, the scroll becomes 450-400+15=65. Then 380 is not below 65+15, so the scroll stays
    ''' at 65.
    ''' </summary>
    Public Sub scrollPicFillInBox(sender As Object, e As System.EventArgs) Implements IQuestToolOperator.scrollPicFillInBox

        Dim maxY As Integer
        Dim offsetY As Integer
        Dim pic As PictureBox
        Dim scroll As VScrollBar

        With CType(sender, Control)
            pic = CType(.Parent, PictureBox)
            ' Mono raises Enter also for a control not yet placed on its pane, as saveChangedUserValue
            ' already expects of its focus events; there is nothing to scroll then.
            If IsNothing(pic) Then Exit Sub
            scroll = Nothing

            ' Only the two info/notes panes have a scrollbar here. A control on any other pane
            ' leaves scroll unset and the method returns after logging.
            Select Case pic.Name
                Case MainWindow.FillinContent.PicInfoNotesPane.Name
                    scroll = MainWindow.FillinContent.ScrollbarInfoNotesPane
                Case MainWindow.FillinContent.PicInfoNotesPaneSecond.Name
                    scroll = MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond
            End Select
            If IsNothing(scroll) Then
                Logger.log(Me).Debug("oje, scrolli is nothing :(")
                Exit Sub
            End If

            maxY = pic.Parent.Height + scroll.Value
            offsetY = 15

            If (.Bottom > maxY) Then
                ' This places the control's bottom 15 pixels above the viewport edge. The pane is
                ' moved up by the same amount, so the scrollbar and the picture stay in step.
                scroll.Value = .Bottom - pic.Parent.Height + offsetY
                pic.Top = -scroll.Value
            End If
            ' This type of text box gets a larger top margin of 24 pixels. The check comes after
            ' the bottom adjustment, so the bottom still uses 15.
            If (.GetType = GetType(Torrelio.QuestTool.TorrelioTextbox.hmstextbox)) Then
                offsetY = 24
            End If
            If (.Top < scroll.Value + offsetY) Then
                ' The result is clamped to the scrollbar minimum, so a control near the top of the
                ' pane scrolls the pane fully back instead of below the minimum.
                scroll.Value = Math.Max(scroll.Minimum, .Top - offsetY)
                pic.Top = -scroll.Value
            End If

            Try
                ' Slider highlighting follows the new scroll position. A failure there is only
                ' logged, so the scrolling already done is kept.
                Call MainWindowGui.hiliteCurrentSlider(scroll.Value, pic)
            Catch ex As Exception
                Logger.log(Me).Debug("Exception in scrollFillInBox --> hiliteCurrentSlider does not work")
            End Try

        End With

    End Sub

    ''' <summary>
    ''' Works like scrollPicFillInBox for the single description pane of the prepare view. The top
    ''' check compares with the scroll value alone, so scrolling up starts only once the control's
    ''' top is actually above the view. It still leaves a 15-pixel margin.
    ''' </summary>
    Private Sub scrollPicPreviewBox(sender As Object, e As System.EventArgs) Implements IQuestToolOperator.scrollPicPreviewBox
        Dim maxY As Integer
        Dim offsetY As Integer
        Dim pic As PictureBox
        Dim scroll As VScrollBar

        With CType(sender, Control)
            ' No check for a missing PictureBox parent is made here, unlike the fill-in handler.
            pic = CType(.Parent, PictureBox)
            scroll = Nothing

            Select Case pic.Name
                Case MainWindow.PrepareContent.picDescription.Name
                    scroll = MainWindow.PrepareContent.ScrollBarPrepareWindow
            End Select
            If IsNothing(scroll) Then
                Logger.log(Me).Debug("oje, scrolli is nothing :(")
                Exit Sub
            End If

            maxY = pic.Parent.Height + scroll.Value
            offsetY = 15

            If (.Bottom > maxY) Then
                scroll.Value = .Bottom - pic.Parent.Height + offsetY
                pic.Top = -scroll.Value
            End If

            If (.Top < scroll.Value) Then
                scroll.Value = Math.Max(scroll.Minimum, .Top - offsetY)
                pic.Top = -scroll.Value
            End If

        End With
    End Sub

    ''' <summary>
    ''' Sets the prepare view's COMBO_BOXING flag while a combo box has focus. comboLeave clears it,
    ''' so the flag is true only between the two events.
    ''' </summary>
    Public Sub comboEnter(sender As Object, e As System.EventArgs) Implements IQuestToolOperator.comboEnter
        MainWindow.PrepareContent.COMBO_BOXING = True
    End Sub

    Public Sub comboLeave(sender As Object, e As System.EventArgs) Implements IQuestToolOperator.comboLeave
        MainWindow.PrepareContent.COMBO_BOXING = False
    End Sub

    ''' <summary>
    ''' Turns each {br/} tag into a space plus a newline. The first pass also consumes one space
    ''' after the tag, so "a{br/} b" becomes "a " + newline + "b" with no leading space on the new
    ''' line. The second pass handles tags with no space after them.
    ''' </summary>
    Public Function replaceBreakTag(textToReplace As String) As String Implements IQuestToolOperator.replaceBreakTag
        Dim match As String = "\{br\/\}"
        If Regex.IsMatch(textToReplace, match) Then
            textToReplace = Regex.Replace(textToReplace, match + " ", " " + Environment.NewLine)
            textToReplace = Regex.Replace(textToReplace, match, " " + Environment.NewLine)
        End If
        Return textToReplace
    End Function

    ''' <summary>
    ''' Replaces each %nbsp; tag with a normal space.
    ''' </summary>
    Private Function replaceSpaceTag(textToReplace As String) As String
        Dim match As String = "\%nbsp\;"
        If Regex.IsMatch(textToReplace, match) Then
            textToReplace = Regex.Replace(textToReplace, match, " ")
        End If
        Return textToReplace
    End Function

    ''' <summary>
    ''' Adds instances lastInstancesCount+1 through newInstancesCount of the process in the clicked
    ''' grid row. The suffix array limits instance numbers to 1–5. Instance 1 keeps the base id, and
    ''' instances 2–5 get "a" to "d".
    ''' </summary>
    Public Sub addProcessesInUserData(ByVal newInstancesCount As Integer, ByVal lastInstancesCount As Integer, ByVal flexGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal flexgridInfo As C1.Win.C1FlexGrid.RowColEventArgs) Implements IQuestToolOperator.addProcessesInUserData
        Dim assessedProcessEntry As AssessedProcessEntry
        Dim assessedProcessList As UserDataProcessesDictionary
        Dim hierarchiesDef As ArrayList
        Dim instanceOrderArr() As String = {"", "a", "b", "c", "d"}
        Dim newProcess As Process
        Dim oldProcess As Process
        Dim newProcessId As String
        Dim oldProcessId As String
        Dim oldProcessOrderNr As Int32
        Dim orderNrArr As SortedList(Of String, Int32)

        Dim processDimensionList As ProcessesDictionary

        assessedProcessList = QTOAssessment.UserData.UserDataListProcesses
        processDimensionList = QTOAssessment.StandardTextsPD.Processes
        ' The base id is the row's hidden id with all trailing a–d characters removed. This way a
        ' click on any instance row resolves to the same original process.
        oldProcessId = flexGrid.Item(flexgridInfo.Row, "hiddenId").ToString.TrimEnd("abcd".ToCharArray)
        oldProcessOrderNr = CType(CType(processDimensionList.Item(oldProcessId), Process).OriginalOrderNr, Int32)
        newProcessId = ""
        orderNrArr = New SortedList(Of String, Int32)
        hierarchiesDef = QTOAssessment.StandardTextsPD.HierarchiesList.Hierarchy


        ' When the process is split for the first time, the original's name in every language gets
        ' the suffix "  #1". Any earlier trailing " #n" is stripped first, so "Design" becomes
        ' "Design  #1".
        If lastInstancesCount = 1 Then
            oldProcess = CType(processDimensionList.Item(oldProcessId), Process)
            For Each entry As DictionaryEntry In oldProcess.SpecificTextsAnyPD
                If entry.Key.ToString = "ProcessName" Then
                    Dim processNameSpeText As SpecificText = CType(oldProcess.SpecificTextsAnyPD.Item("ProcessName"), SpecificText)

                    For Each entry2 As DictionaryEntry In CType(entry.Value, SpecificText).SpecificTextValue
                        Dim laText As Lang = CType(entry2.Value, Lang)
                        Dim processText As String = laText.ContentList.LangText
                        processText = Regex.Replace(processText, " *#[0-9]+$", "") + "  #" + 1.ToString()
                        Dim processSpeText = CType(processNameSpeText.SpecificTextValue.Item(entry2.Key.ToString), Lang)
                        processSpeText.ContentList.LangText = processText
                    Next

                End If

            Next

        End If
        For i As Integer = lastInstancesCount + 1 To newInstancesCount
            assessedProcessEntry = New AssessedProcessEntry
            assessedProcessEntry.ProcessUserValues = New UserValueDictionary
            ' For example, if the base id is P5 and i=3, then instanceOrderArr(2) gives "b", so
            ' the new id is P5b.
            newProcessId = oldProcessId + instanceOrderArr(i - 1)
            assessedProcessEntry.ProcessId = newProcessId

            newProcess = New Process
            oldProcess = CType(processDimensionList.Item(oldProcessId), Process)
            newProcess.InAssessment = oldProcess.InAssessment
            newProcess.OriginalOrderNr = CType(oldProcess.OriginalOrderNr, Int32)
            ' A new instance is ranked right after the original. With base order 7, instances 2
            ' and 3 get 8 and 9. These values are written back only after the loop.
            orderNrArr.Add(newProcessId, CType(oldProcess.OriginalOrderNr, Int32) + (i - 1))
            newProcess.ProcessId = newProcessId
            newProcess.ProcessObjects = New StandardTextsProcessDimension.ProcessObjectsDictionary
            newProcess.ProcessType = oldProcess.ProcessType
            newProcess.RevNumber = oldProcess.RevNumber
            newProcess.SpecificTextsAnyPD = New StandardTextsCapabilityDimension.SpecificTextsDictionary


            ' Only ProcessName is rebuilt per language, with the suffix "  #i". Every other
            ' specific text entry is added as the same object the original holds.
            For Each entry As DictionaryEntry In oldProcess.SpecificTextsAnyPD
                If entry.Key.ToString = "ProcessName" Then
                    newProcess.SpecificTextsAnyPD.Add("ProcessName", New StandardTextsCapabilityDimension.SpecificText)
                    Dim processNameSpeText As SpecificText = CType(newProcess.SpecificTextsAnyPD("ProcessName"), SpecificText)

                    processNameSpeText.SpecificTextId = "ProcessName"
                    processNameSpeText.SpecificTextValue = New LanguageDependentTextsDictionary
                    For Each entry2 As DictionaryEntry In CType(entry.Value, SpecificText).SpecificTextValue
                        Dim laText As Lang = CType(entry2.Value, Lang)
                        Dim processText As String = laText.ContentList.LangText
                        processText = Regex.Replace(processText, " *#[0-9]+$", "") + "  #" + i.ToString()
                        Dim langDepText As New Lang()
                        langDepText.LangId = entry2.Key.ToString
                        langDepText.ContentList = New ContentList
                        langDepText.ContentList.LangText = processText
                        processNameSpeText.SpecificTextValue.Add(langDepText.LangId, langDepText)

                    Next
                    newProcess.SpecificTextsAnyPD("ProcessName") = processNameSpeText
                Else
                    newProcess.SpecificTextsAnyPD.Add(entry.Key, entry.Value)
                End If
            Next

            For Each entry As DictionaryEntry In oldProcess.ProcessObjects
                Dim newProcessObject As New ProcessObject
                Dim processObject As ProcessObject
                Dim processObjectIdIndex As Int32

                processObject = CType(entry.Value, ProcessObject)
                newProcessObject.AreaLayoutId = processObject.AreaLayoutId
                newProcessObject.ProcessAttribId = processObject.ProcessAttribId
                newProcessObject.ProcessObjectNumber = processObject.ProcessObjectNumber
                newProcessObject.RevNumber = processObject.RevNumber
                ' The object's specific texts are shared with the original's object, not rebuilt.
                newProcessObject.SpecificTexts = processObject.SpecificTexts

                ' The instance letter goes right after the last occurrence of the base id in the
                ' key. For example, "PO_P5_02" becomes "PO_P5b_02". This relies on each key
                ' containing the base id.
                processObjectIdIndex = entry.Key.ToString.LastIndexOf(oldProcessId) + oldProcessId.Length
                newProcessObject.ProcessObjectId = entry.Key.ToString.Insert(processObjectIdIndex, instanceOrderArr(i - 1))
                newProcess.ProcessObjects.Add(newProcessObject.ProcessObjectId, newProcessObject)
            Next

            Try
                ' If the id is already present, the whole method returns here. Instances added in
                ' earlier passes stay, and the reordering and the calls at the end do not run.
                processDimensionList.Add(newProcessId, newProcess)
            Catch ex As Exception
                Logger.log(Me).Debug(newProcessId + "already exists in the ProcessDimensionList")
                Exit Sub
            End Try

            ' create user assessment entry
            Dim assessedProcessNewKey As New SortedList(Of String, String)


            ' First maps each old user value key to its new key, putting the letter after the last
            ' occurrence of the base id. Keys without the base id keep their name.
            For Each entry As DictionaryEntry In CType(assessedProcessList.Item(oldProcessId), AssessedProcessEntry).ProcessUserValues
                Dim replacer As Boolean = entry.Key.ToString.Contains(oldProcessId)

                Dim oldkeyId As String = entry.Key.ToString
                Dim newkeyId As String
                If (replacer) Then
                    Dim processIdIndex As Int32 = entry.Key.ToString.LastIndexOf(oldProcessId) + oldProcessId.Length
                    newkeyId = oldkeyId.Insert(processIdIndex, instanceOrderArr(i - 1))
                Else
                    newkeyId = oldkeyId
                End If

                assessedProcessNewKey.Add(oldkeyId, newkeyId)
            Next

            For Each entry As KeyValuePair(Of String, String) In assessedProcessNewKey
                Dim userValueObject As UserValue
                Dim tmp As UserValue
                tmp = New UserValue
                ' Each value is copied into a new UserValue. Its DataObjectId is remapped the same
                ' way as the key, and its text and field id are copied as strings.
                userValueObject = CType(CType(assessedProcessList.Item(oldProcessId), AssessedProcessEntry).ProcessUserValues.Item(entry.Key), UserValue)
                Dim dataObjectId As String = userValueObject.DataObjectId
                Dim replacer As Boolean = dataObjectId.Contains(oldProcessId)
                Dim tmpdata As String
                If (replacer) Then
                    Dim processIdIndex As Int32 = dataObjectId.LastIndexOf(oldProcessId) + oldProcessId.Length
                    tmpdata = dataObjectId.Insert(processIdIndex, instanceOrderArr(i - 1))
                Else
                    tmpdata = dataObjectId
                End If
                tmp.DataObjectId = tmpdata
                tmp.TextValue = userValueObject.TextValue.ToString
                tmp.UserFieldId = userValueObject.UserFieldId.ToString
                assessedProcessEntry.ProcessUserValues.Add(entry.Value, tmp)
            Next
            assessedProcessList.Add(newProcessId, assessedProcessEntry)

            ' hierarchy handling
            Dim arr As New Generic.List(Of Integer)
            Dim j As Int32 = 0
            ' The indexes of hierarchies that list the base id are collected first. The new
            ' elements are added afterwards, so no element list changes while it is being
            ' enumerated. An index is collected once per matching element.
            For Each hierarchy As Hierarchy In hierarchiesDef
                If (Not IsNothing(hierarchy.ContainedElements)) Then
                    For Each element As HierarchyElement In hierarchy.ContainedElements.HierarchyElements
                        If element.ElementId = oldProcessId Then
                            arr.Add(j)
                        End If
                    Next
                End If
                j += 1
            Next
            For Each index As Int32 In arr
                Dim processElement As New HierarchyElement
                processElement.ElementId = newProcessId
                CType(hierarchiesDef.Item(index), Hierarchy).ContainedElements.HierarchyElements.Add(processElement)
            Next
        Next
        ' reorder process orders
        For Each entry As DictionaryEntry In processDimensionList
            Dim tmpProcess As Process
            tmpProcess = CType(entry.Value, Process)
            ' Each process ranked after the original, other than the original and its lettered
            ' instances, moves down by the number of added instances. With base order 7 and going
            ' from 1 to 3 instances, order 8 becomes 10, which leaves room for the new 8 and 9.
            If (CType(tmpProcess.OriginalOrderNr, Integer) > oldProcessOrderNr AndAlso Not Regex.IsMatch(tmpProcess.ProcessId, "^" + Regex.Escape(oldProcessId) + "[abcd]?$")) Then
                orderNrArr.Add(tmpProcess.ProcessId, CType(tmpProcess.OriginalOrderNr, Integer) + newInstancesCount - lastInstancesCount)
            End If
        Next

        For Each entry As KeyValuePair(Of String, Int32) In orderNrArr
            Dim tmp As Process
            tmp = CType(processDimensionList.Item(entry.Key), Process)
            ' The new ranks are written as strings only after all are computed. This way the
            ' comparison above always reads the old order numbers.
            tmp.OriginalOrderNr = entry.Value.ToString
        Next

        QTOAssessment.UserData.UserDataListProcesses = assessedProcessList
        QTOAssessment.StandardTextsPD.Processes = processDimensionList
        QTOAssessment.StandardTextsPD.HierarchiesList.Hierarchy = hierarchiesDef
        ' These are called only after the processes, user values, hierarchies and order numbers
        ' have all been updated. Column 3 of the clicked row is passed along with both instance
        ' counts.
        Me.defineOriginalProcessOrder()
        Me.redefineAssessedOrderAdd(newInstancesCount, lastInstancesCount, flexGrid.Item(flexgridInfo.Row, 3).ToString)
        Me.setAllProcessesToAssess()

    End Sub

End Class
