' Manages process instances of an assessment, looks up rating acronyms and colours, and builds
' report layouts. Deleting instances first collects the surplus keys that share a base id and asks
' for confirmation when any of them has answers. It then removes those keys from the user and
' standard process dictionaries and from every hierarchy tab, closes the gap in original order
' numbers, and writes the collections back. After that it runs defineOriginalProcessOrder,
' redefineAssessedOrderDelete and setAllProcessesToAssess in that order, while
' redefineAssessedOrderAdd shifts assessed orders when instances are added. The rating helpers map
' a stored step index to an acronym or colour from the global practice or attribute scale, and
' setupReportProcess turns layout areas into layout strings and parse trees for one process.
Imports System.Drawing
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Logging
Imports System.Text

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator

    ''' <summary>
    ''' deletes marked processes in user-file
    ''' </summary>
    Public Sub deleteProcessesInUserData(ByVal newInstancesCount As Integer, ByVal lastInstancesCount As Integer, ByVal flexGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal flexgridInfo As C1.Win.C1FlexGrid.RowColEventArgs) Implements IQuestToolOperator.deleteProcessesInUserData
        ' Both dictionaries are edited in place and assigned back near the end. Each deleted
        ' process must still be in the standard texts when its OriginalOrderNr is read further
        ' down.
        Dim listProcesses As Assessment.UserInput.UserDataProcessesDictionary
        listProcesses = QTOAssessment.UserData.UserDataListProcesses

        Dim listStandardProcesses As Assessment.StandardTextsProcessDimension.ProcessesDictionary
        listStandardProcesses = QTOAssessment.StandardTextsPD.Processes

        Dim listProcessesToDelete As List(Of String)
        listProcessesToDelete = New List(Of String)

        Dim processID As String
        ' Column 3 of the clicked row holds the process id. The cell must hold a value, because
        ' ToString is called on it directly.
        processID = flexGrid.Item(flexgridInfo.Row, 3).ToString 'Or: DomainId

        'define highest assessed order nr. first delete from usr:
        Dim maxOrderNr As Integer
        ' Holds the highest OriginalOrderNr among the deleted processes. Only standard processes
        ' above it are moved down afterwards.
        maxOrderNr = 0

        Dim hierarchy = QTOAssessment.StandardTextsPD.HierarchiesList.Hierarchy
        ' Trailing a to d are stripped so that the comparison below matches every key with the same
        ' base id, e.g. "P1b" becomes "P1".
        processID = processID.TrimEnd("abcd".ToCharArray)

        Dim processEntry As DictionaryEntry
        ' Collects every user-data key with the same base id, the first instance included, e.g.
        ' P1, P1a and P1b for processID P1. TrimEnd removes a whole run of trailing a to d, so
        ' "P1ab" also reduces to "P1".
        For Each processEntry In listProcesses
            If processEntry.Key.ToString().TrimEnd("abcd".ToCharArray).Equals(processID) Then
                listProcessesToDelete.Add(processEntry.Key.ToString())
            End If
        Next
        ' After sorting, e.g. P1, P1a, P1b, P1c, the instances to keep come first.
        listProcessesToDelete.Sort()

        ' Drops the first newInstancesCount keys, so only the surplus remains to delete. With four
        ' instances and newInstancesCount = 2, indices 1 and 0 are removed and P1b and P1c remain.
        ' Removing from the back keeps the lower indices valid, and a count larger than the list
        ' makes RemoveAt throw.
        For i As Integer = newInstancesCount - 1 To 0 Step -1
            listProcessesToDelete.RemoveAt(i)
        Next
        Dim caption As String
        ' The message lists only instances that already carry answers, one per line, each with its
        ' status appended.
        caption = My.Resources.Resources.msgDeleteInstancesText + System.Environment.NewLine

        Dim answeredQuestionsExist = False
        For Each ProcessString As String In listProcessesToDelete
            Dim strStatus As String = ""
            ' Any status other than notAnswered triggers the warning. A status the Select does not
            ' name leaves just the bare ", Status: " label.
            If CheckFillInProgress(ProcessString).Item1 <> IQuestToolOperator.FillInProgress.notAnswered Then
                answeredQuestionsExist = True
                strStatus = ",   Status: "
                Select Case CheckFillInProgress(ProcessString).Item1
                    Case IQuestToolOperator.FillInProgress.ratingInProgress
                        strStatus = strStatus & CStr(My.Resources.Resources.RatingInProgressAnsw)
                    Case IQuestToolOperator.FillInProgress.ratingComplete
                        strStatus = strStatus & CStr(My.Resources.Resources.RatingCompleteAnsw)
                    Case IQuestToolOperator.FillInProgress.AllAnswered
                        strStatus = strStatus & CStr(My.Resources.Resources.allAnsw)
                End Select
                caption = caption + System.Environment.NewLine + getProcessNameForProcessId(ProcessString, False) + strStatus
            End If
        Next

        If answeredQuestionsExist Then
            Dim dlgresult As DialogResult
            ' Nothing has been changed yet at this point, so declining only has to restore the
            ' grid cell.
            dlgresult = MessageBoxes.showQuestionMessageBox(caption, My.Resources.Resources.msgDeleteInstancesCaption)

            If dlgresult = System.Windows.Forms.DialogResult.Yes Then

            Else
                ' Declining writes the previous count back into the edited cell in parentheses,
                ' e.g. "(3)". It leaves the dictionaries and the hierarchy untouched.
                flexGrid.Item(flexgridInfo.Row, flexgridInfo.Col) = "(" + lastInstancesCount.ToString + ")"
                Return
            End If
        End If

        'fill standardtexts with original order again:
        Dim SpecificText As StandardTextsCapabilityDimension.SpecificText
        ' With one instance left, the numbering suffix is removed from every language's process
        ' name of the original process, e.g. "Name #2" becomes "Name". The pattern matches only
        ' spaces, a '#' and digits at the very end of the text.
        If newInstancesCount = 1 Then
            Dim prOrigId As String
            ' The hidden id column names the original process and is stripped of trailing a to d
            ' in the same way as processID. The result must be a key of the standard processes.
            prOrigId = flexGrid.Item(flexgridInfo.Row, "hiddenId").ToString.TrimEnd("abcd".ToCharArray)

            Dim process As StandardTextsProcessDimension.Process
            process = CType(listStandardProcesses.Item(prOrigId), StandardTextsProcessDimension.Process)
            For Each spec1 As DictionaryEntry In process.SpecificTextsAnyPD

                If spec1.Key.ToString = "ProcessName" Then
                    ' SpecificText is the same ProcessName entry that spec1 holds, so each
                    ' language text is read from and written back to one object.
                    SpecificText = CType(process.SpecificTextsAnyPD.Item("ProcessName"), Assessment.StandardTextsCapabilityDimension.SpecificText)

                    For Each spec2 As DictionaryEntry In CType(spec1.Value, Assessment.StandardTextsCapabilityDimension.SpecificText).SpecificTextValue
                        Dim LangText As String
                        LangText = CType(spec2.Value, Assessment.Languages.Lang).ContentList.LangText
                        LangText = RegularExpressions.Regex.Replace(LangText, " *#[0-9]+$", "")
                        Dim lang As Assessment.Languages.Lang
                        lang = CType(SpecificText.SpecificTextValue.Item(spec2.Key.ToString), Assessment.Languages.Lang)
                        lang.ContentList.LangText = LangText
                    Next
                End If
            Next
        End If

        For Each processToDelete As String In listProcessesToDelete
            'assessedOrderNrOfLastDeletedProcess
            Dim lastOrderNr As Integer = CInt(CType(listStandardProcesses.Item(processToDelete), StandardTextsProcessDimension.Process).OriginalOrderNr)
            If lastOrderNr > maxOrderNr Then
                maxOrderNr = lastOrderNr
            End If
            'first delete marked processes from user-file, remove from sorted arraylists:
            listProcesses.Remove(processToDelete)
            'then:
            listStandardProcesses.Remove(processToDelete)
        Next

        'now decrement all following processes in Processes of standardfile:
        For Each o As DictionaryEntry In listStandardProcesses
            Dim prOrigId As Assessment.StandardTextsProcessDimension.Process
            prOrigId = CType(o.Value, Assessment.StandardTextsProcessDimension.Process)
            ' Only processes after the highest deleted one move, each by the number deleted. For
            ' example, deleting orders 5 and 6 gives maxOrderNr 6 and moves 7 to 5 and 8 to 6,
            ' while lower numbers stay as they are.
            If CInt(prOrigId.OriginalOrderNr) > maxOrderNr Then
                Dim result As Integer
                result = CInt(prOrigId.OriginalOrderNr) - listProcessesToDelete.Count
                prOrigId.OriginalOrderNr = result.ToString
                o.Value = prOrigId
            End If
        Next

        'decrement hierarchy in standardfile
        Dim dAssessedOrderNrsOfTabs As New SortedList(Of Integer, Integer)
        ' For each deleted id, every tab is scanned and the id's row position within that tab is
        ' recorded under the tab index. rowCounter restarts at 0 for each tab.
        For Each s In listProcessesToDelete
            Dim tabCount As Integer = 0
            Dim rowCounter As Integer = 0
            For Each tab1 As Assessment.StandardTextsProcessDimension.Hierarchy In hierarchy
                If Not IsNothing(tab1.ContainedElements) Then
                    For Each element1 As Assessment.StandardTextsProcessDimension.HierarchyElement In tab1.ContainedElements.HierarchyElements
                        If (element1.ElementId = s) Then
                            ' SortedList.Add throws on a key it already holds, so a tab may
                            ' contain a given id at most once.
                            dAssessedOrderNrsOfTabs.Add(tabCount, rowCounter)
                        End If
                        rowCounter = rowCounter + 1
                    Next
                End If
                rowCounter = 0
                tabCount = tabCount + 1
            Next
            'delete all from hierarchy that are equal process (may be 1 or 2) because process more than one time in a hierarchy
            For Each dElAssessedOrderNrsOfTabs As KeyValuePair(Of Integer, Integer) In dAssessedOrderNrsOfTabs
                Dim hierarchyOfTab As Assessment.StandardTextsProcessDimension.Hierarchy
                ' Removal waits until the scan has finished, so the recorded indices for this id
                ' are not shifted during the scan. Each tab loses at most one element per id.
                hierarchyOfTab = CType(hierarchy(dElAssessedOrderNrsOfTabs.Key), Assessment.StandardTextsProcessDimension.Hierarchy)
                hierarchyOfTab.ContainedElements.HierarchyElements.RemoveAt(dElAssessedOrderNrsOfTabs.Value)
            Next
            ' Cleared so that the next id removes only its own recorded positions.
            dAssessedOrderNrsOfTabs.Clear()
        Next


        'write lists to usr-file:
        QTOAssessment.UserData.UserDataListProcesses = listProcesses
        ' The edited collections are stored back before defineOriginalProcessOrder,
        ' redefineAssessedOrderDelete and setAllProcessesToAssess run, in that order.
        QTOAssessment.StandardTextsPD.Processes = listStandardProcesses
        QTOAssessment.StandardTextsPD.HierarchiesList.Hierarchy = hierarchy

        'then:
        defineOriginalProcessOrder()
        'then:
        redefineAssessedOrderDelete()
        'then:
        setAllProcessesToAssess()

    End Sub
    ''' <summary>
    ''' Closes gaps in the assessed order across all sorted processes and GQs, so they run from 1 to
    ''' N again in their previous relative order.
    ''' </summary>
    Public Sub redefineAssessedOrderDelete()
        Dim deficit As Integer = 0
        ' Holds each entry's current assessed order, processes first at indices 0 to count-1 and
        ' then GQs. The source collections are indexed from 1.
        Dim assessedOrders(0 To (QTOSortedProcesses.Count + QTOSortedGQs.Count - 1)) As Integer
        For i = 1 To QTOSortedProcesses.Count
            assessedOrders(i - 1) = GetProcessUserValue("assessedOrder", QTOSortedProcesses.Item(i))
        Next
        For i = 1 To QTOSortedGQs.Count
            assessedOrders(QTOSortedProcesses.Count + i - 1) = GetProcessUserValue("assessedOrder", QTOSortedGQs.Item(i))
        Next
        ' For each rank from 1 to N, finds the entry whose old order equals rank + deficit and
        ' raises deficit while no entry matches. Old orders 1, 2, 5, 6 find no match for rank 3 at
        ' 3 or 4, so deficit becomes 2, 5 maps to 3 and 6 maps to 4. The array keeps the old
        ' values, so saving does not affect later matches, and with duplicate old orders the last
        ' matching index wins.
        For iOrderCount = 1 To (QTOSortedProcesses.Count + QTOSortedGQs.Count)
            Dim foundOrderNr As Boolean = True
            Dim index As Integer
            Do While foundOrderNr
                For i = 1 To assessedOrders.Length
                    If assessedOrders(i - 1) = iOrderCount + deficit Then
                        foundOrderNr = False
                        index = i
                    End If
                Next
                If foundOrderNr Then
                    deficit = deficit + 1
                End If
            Loop
            ' Indices up to the process count address processes; higher indices map back into the
            ' GQ collection.
            If index <= QTOSortedProcesses.Count Then
                SaveProcessUserValue(QTOSortedProcesses.Item(index), "assessedOrder", CStr(iOrderCount))
            Else
                SaveProcessUserValue(QTOSortedGQs.Item(index - QTOSortedProcesses.Count), "assessedOrder", CStr(iOrderCount))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Shifts assessed orders after a process whose instance count changed from lastInstancesCount
    ''' to newInstancesCount. It then numbers the added instances directly after the original.
    ''' </summary>
    Public Sub redefineAssessedOrderAdd(ByVal newInstancesCount As Integer, ByVal lastInstancesCount As Integer, ByVal processID As String)

        'REORDER FOLLOWING PROCESSES IN USR-FILE:
        Dim currentOrderNr As Integer
        Dim iorg As Integer
        Dim iHasNewInstance As Integer
        ' Finds an exact match of processID among the sorted processes. Its assessed order, iorg,
        ' is the pivot for the shift.
        For i = 1 To QTOSortedProcesses.Count
            If processID.Equals(QTOSortedProcesses.Item(i)) Then
                iHasNewInstance = i
                Exit For
            End If
        Next
        iorg = GetProcessUserValue("assessedOrder", QTOSortedProcesses.Item(iHasNewInstance))
        For i = 1 To QTOSortedProcesses.Count
            currentOrderNr = GetProcessUserValue("assessedOrder", QTOSortedProcesses.Item(i))
            ' Every process and GQ ordered after iorg moves by new minus last. For iorg 4, last 1
            ' and new 3, orders 5 and 6 become 7 and 8; a smaller count gives a negative shift.
            If currentOrderNr > iorg Then
                SaveProcessUserValue(QTOSortedProcesses.Item(i), "assessedOrder", CStr((currentOrderNr + newInstancesCount - lastInstancesCount)))
            End If
        Next

        For i = 1 To QTOSortedGQs.Count
            currentOrderNr = GetProcessUserValue("assessedOrder", QTOSortedGQs.Item(i))
            If currentOrderNr > iorg Then
                SaveProcessUserValue(QTOSortedGQs.Item(i), "assessedOrder", CStr((currentOrderNr + newInstancesCount - lastInstancesCount)))
            End If
        Next

        ' There is no Exit For, so the last sorted process whose id, without trailing a to d, equals
        ' processID without them is taken. The renumbering below counts back from it.
        For i = 1 To QTOSortedProcesses.Count
            If processID.TrimEnd("abcd".ToCharArray).Equals(QTOSortedProcesses.Item(i).TrimEnd("abcd".ToCharArray)) Then
                iHasNewInstance = i
            End If
        Next
        currentOrderNr = iorg
        ' The loop runs only when the count grew, because otherwise its start is above 0. It walks
        ' back from the last matching process: for last 1 and new 3, i runs from -1 to 0, so the
        ' entry before the last instance gets iorg+1 and the last one gets iorg+2, e.g. 5 and 6
        ' for iorg 4. The added instances must sit next to each other in the sorted processes,
        ' ending at iHasNewInstance.
        For i = lastInstancesCount - newInstancesCount + 1 To 0
            SaveProcessUserValue(QTOSortedProcesses.Item(iHasNewInstance + i), "assessedOrder", CStr((iorg + i - lastInstancesCount + newInstancesCount)))
        Next
    End Sub
    ''' <summary>
    ''' Returns False at the first process in the user data that lacks its "instances;&lt;id&gt;"
    ''' user value. Sorted processes missing from the user data are skipped, and an empty list gives
    ''' True.
    ''' </summary>
    Public Function CheckForInstances() As Boolean Implements IQuestToolOperator.CheckForInstances
        Dim bTrue As Boolean = True

        For Each protag As String In SortedProcesses.Values
            'file is missing new instances
            Dim tag As String = "instances;" & protag

            'Wegen falschem Processlisteneinträgen aus Versionen vor 2.87:
            Dim proc As AssessedProcessEntry = CType(QTOAssessment.UserData.UserDataListProcesses.Item(protag), AssessedProcessEntry)
            If Not proc Is Nothing Then
                Dim userval As UserValue = CType(proc.ProcessUserValues.Item(tag), UserValue)
                If IsNothing(userval) Then
                    bTrue = False
                    Exit For
                End If
            End If
        Next
        Return bTrue
    End Function

    'Methode für Farbe und Akronym eines Practice Indicators, um die Definitionen aus der ini-Datei zu ersetzen
    Public Function getRatingAcronymForPractice(ByVal UserValue As String) As String Implements IQuestToolOperator.getRatingAcronymForPractice
        ' A reset or empty value shows "-". Otherwise UserValue is the index of a practice rating
        ' step; any exception in the lookup, such as CInt on a non-numeric value or no acronym in
        ' either language, is logged and yields "?".
        Try
            If UserValue.Equals(STR_ResetValue) Or UserValue.Equals("") Then
                Return "-"
            End If

            Dim rs As GlobalSettings.RatingStep = CType(Me.Assessment.GlobalAssessmentSettings.RatingScales.RatingScalePractice.RatingScaleSteps.RatingStep.Item(CInt(UserValue)), GlobalSettings.RatingStep)

            'get the acronym-language from the CurrentAssessmentLanguage-Id set in ToolSettings
            Dim lang As Assessment.Languages.Lang = CType(rs.Acronym.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang)
            'if there is no acronym set at all for this practice (or rating scale step), try to use the acronym of the Systemlanguage for the practice
            If lang Is Nothing Then
                ' The current assessment language is tried first. The system assessment language
                ' is used only when the first has no acronym for this step.
                lang = CType(rs.Acronym.Item(AssessmentConfiguration.SystemAssessmentLanguageId), Assessment.Languages.Lang)
            End If
            Return lang.ContentList.LangText
        Catch
            Logger.log("Error converting UserValue " + UserValue + " to an acronym from the practice rating scale!")
        End Try
        Return "?"
    End Function

    Public Function getRatingColorForPractice(ByVal UserValue As String) As System.Drawing.Color Implements IQuestToolOperator.getRatingColorForPractice
        Dim bgColor As System.Drawing.Color

        'CONFIG.NAMESPACES
        Try
            ' A reset or empty value and any lookup failure both give white, so they differ only
            ' by the log entry.
            If UserValue.Equals(STR_ResetValue) Or UserValue.Equals("") Then
                Return Color.White
            End If

            Dim rs As GlobalSettings.RatingStep = CType(Me.Assessment.GlobalAssessmentSettings.RatingScales.RatingScalePractice.RatingScaleSteps.RatingStep.Item(CInt(UserValue)), GlobalSettings.RatingStep)

            ' Only the step's red, green and blue are used. FromArgb with three values yields an
            ' opaque colour.
            bgColor = Color.FromArgb(rs.StepColors.StepBackColor.Red, rs.StepColors.StepBackColor.Green, rs.StepColors.StepBackColor.Blue)
            Return bgColor
        Catch
            Logger.log("Error converting UserValue " + UserValue + " to a backgroundcolor from the practice rating scale!")
        End Try
        Return Color.White
    End Function

    Public Function getRatingAcronymForProcessAttribute(ByVal UserValue As String) As String Implements IQuestToolOperator.getRatingAcronymForProcessAttribute
        Try
            ' Follows the same rules and language fallback as the practice acronym, but reads the
            ' attribute rating scale.
            If UserValue.Equals(STR_ResetValue) Or UserValue.Equals("") Then
                Return "-"
            End If

            Dim rs As GlobalSettings.RatingStep = CType(Me.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute.RatingScaleSteps.RatingStep.Item(CInt(UserValue)), GlobalSettings.RatingStep)

            'get the acronym-language from the CurrentAssessmentLanguage-Id set in ToolSettings
            Dim lang As Assessment.Languages.Lang = CType(rs.Acronym.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang)
            'if there is no acronym set at all for this practice (or rating scale step), try to use the acronym of the Systemlanguage for the practice
            If lang Is Nothing Then
                lang = CType(rs.Acronym.Item(AssessmentConfiguration.SystemAssessmentLanguageId), Assessment.Languages.Lang)
            End If
            Return lang.ContentList.LangText
        Catch
            Logger.log("Error converting UserValue " + UserValue + " to an acronym from the attribute rating scale!")
        End Try
        Return "?"
    End Function
    ''' <summary>
    ''' converts a slider percentage to the nearest pre set slider number
    ''' </summary>
    ''' <param name="UserValue">slider percentage</param>
    Public Function getSliderNumberFromSliderPercentage(ByVal UserValue As String) As String Implements IQuestToolOperator.getSliderNumberFromSliderPercentage
        ' Picks the first attribute step whose LowerThreshold to UpperThreshold range, bounds
        ' included, contains the value, and returns that step's index as text. A shared bound
        ' therefore goes to the lower step: with steps 0–15 and 15–50, a value of 15 gives "0". A
        ' non-numeric value, or one that falls in no step, is returned unchanged.
        If IsNumeric(UserValue) Then
            Dim rs As GlobalSettings.ProcessAttributeRatingScale = Me.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute
            For index As Integer = 0 To rs.RatingScaleSteps.RatingStep.Count - 1
                Dim rss As GlobalSettings.RatingScaleStepAtt = CType(rs.RatingScaleSteps.RatingStep(index), GlobalSettings.RatingScaleStepAtt)
                If (CDbl(UserValue) <= CDbl(rss.UpperThreshold) And CDbl(UserValue) >= CDbl(rss.LowerThreshold)) Then
                    UserValue = CStr(index)
                    Dim lastLimit = Me.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute.RatingScaleSteps.RatingStep.Count - 1
                    If CInt(UserValue) <= lastLimit Then
                        Exit For
                    Else
                        UserValue = CStr(lastLimit)
                        Exit For
                    End If
                End If
            Next
        End If
        Return UserValue
    End Function
    Public Function getRatingColorForProcessAttribute(ByVal UserValue As String) As System.Drawing.Color Implements IQuestToolOperator.getRatingColorForProcessAttribute
        Dim bgColor As System.Drawing.Color

        'CONFIG.NAMESPACES
        Try
            ' Counterpart of getRatingColorForPractice for the attribute rating scale, with the
            ' same white fallback.
            If UserValue.Equals(STR_ResetValue) Or UserValue.Equals("") Then
                Return Color.White
            End If

            Dim rs As GlobalSettings.RatingStep = CType(Me.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute.RatingScaleSteps.RatingStep.Item(CInt(UserValue)), GlobalSettings.RatingStep)

            bgColor = Color.FromArgb(rs.StepColors.StepBackColor.Red, rs.StepColors.StepBackColor.Green, rs.StepColors.StepBackColor.Blue)
            Return bgColor
        Catch
            Logger.log("Error converting UserValue " + UserValue + " to a backgroundcolor from the attribute rating scale!")
        End Try
        Return Color.White
    End Function
    Public Function setupReportProcess(ByVal processId As String, ByVal reportProcess As Reporting.IReportProcess) As Reporting.IReportProcess Implements IQuestToolOperator.setupReportProcess
        ' Ids ending in ".GQ" go to the GQ builder; every other id goes to the process builder.
        If Not processId.EndsWith(".GQ") Then
            Return setupReportProcessProcess(processId, reportProcess)
        Else
            Return setupReportProcessGQ(processId, reportProcess)
        End If
    End Function

    Private Function setupReportProcessProcess(ByVal processId As String, ByVal reportProcess As Reporting.IReportProcess) As Reporting.IReportProcess

        ' An id missing from the standard process texts only shows a message box, and
        ' reportProcess is returned unchanged.
        Dim dimStdProcess = CType(QTOAssessment.StandardTextsPD.Processes.Item(processId), Assessment.StandardTextsProcessDimension.Process)
        If Not dimStdProcess Is Nothing Then

            reportProcess.ProcessId = dimStdProcess.ProcessId

            ' The PD and CD layout definitions each pass through addAreaStringToCurrentProcess,
            ' whose result replaces reportProcess before the area lookups below.
            reportProcess = addAreaStringToCurrentProcess(reportProcess, QTOAssessment.LayoutDefinitionPD)
            reportProcess = addAreaStringToCurrentProcess(reportProcess, QTOAssessment.LayoutDefinitionCD)

            Dim layoutStringFinal As StringBuilder

            Dim htmlParser = New GuiParsing.QuestToolHtmlParser(Me)

            Dim strHeader, strFooter, strMain As String
            Dim strTempMerger As StringBuilder
            Dim strProcessHeader, strProcessMain, strProcessFooter As String
            Dim strProcessPd As String
            Dim strTempCDCollector, strPartCDCountertext, strValnelinCDCountertext As String
            ' Create A Merger within processID-loop
            Dim sbMerger As StringBuilder = New StringBuilder
            Dim strSliderPercentPractice As String = ""
            Dim strSliderPercentAttrib As String = ""
            Dim intCounter As Integer = 0
            'In foreach Tab, we add a table and fill with CDs
            'In trade off GQ, we just fill CD-Content one after another into the report

            strHeader = getLayoutAreaString("StyleDefinitions.PD", reportProcess, LayoutAreaPart.Header.ToString)
            strFooter = getLayoutAreaString("StyleDefinitions.PD", reportProcess, LayoutAreaPart.Footer.ToString)
            'Prozessnamen eule
            strProcessMain = getLayoutAreaString("AnyPD.PD", reportProcess, LayoutAreaPart.Main.ToString)
            ' Header, main and footer of the AnyPD.PD area are joined, and their field tags are
            ' resolved against the process to form the process part of the layout.
            strProcessHeader = getLayoutAreaString("AnyPD.PD", reportProcess, LayoutAreaPart.Header.ToString)
            strProcessFooter = getLayoutAreaString("AnyPD.PD", reportProcess, LayoutAreaPart.Footer.ToString)
            strTempMerger = New StringBuilder
            strTempMerger.Append(strProcessHeader)
            strTempMerger.Append(strProcessMain)
            strTempMerger.Append(strProcessFooter)
            strProcessPd = strTempMerger.ToString
            strProcessPd = replaceFieldTagLayoutAreaPD(strProcessPd, reportProcess, dimStdProcess, "")

            strPartCDCountertext = getLayoutAreaString("AnyCD.CD", reportProcess, LayoutAreaPart.Main.ToString)
            ' strProcessHeader and strProcessFooter are overwritten here with the AnyCD.CD parts.
            ' These are the values that wrap both final layout strings below.
            strProcessHeader = getLayoutAreaString("AnyCD.CD", reportProcess, LayoutAreaPart.Header.ToString)
            strProcessFooter = getLayoutAreaString("AnyCD.CD", reportProcess, LayoutAreaPart.Footer.ToString)
            sbMerger = New StringBuilder
            sbMerger.Append(strProcessHeader)
            sbMerger.Append(strPartCDCountertext)
            sbMerger.Append(strProcessFooter)
            ' The joined AnyCD.CD template is resolved once for each attribute that is shown.
            strValnelinCDCountertext = sbMerger.ToString
            layoutStringFinal = New StringBuilder

            ' The SortedList orders the resolved attribute blocks by attribute key, whatever the
            ' order of the source dictionary.
            Dim disctionaryForValues As New SortedList
            For Each ProcessAttribEntry As DictionaryEntry In QTOAssessment.StandardTextsCD.ProcessAttributes

                Dim strTempProcessAttributeResolved As String
                Dim dimStdCDProcessAttribute = CType(ProcessAttribEntry.Value, Assessment.StandardTextsCapabilityDimension.ProcessAttrib)
                ' A newline is appended for every attribute, shown or not. All of them end up
                ' ahead of the attribute blocks, which are appended only after the loop.
                layoutStringFinal.Append(Environment.NewLine)

                'Dies ist der Grund, warum die Dimension in den User-Dateien enthalten sein muss:
                'Zum Vergleich brauchen wir die layoutsettings-CD
                'Um die laosettings-CD zu finden, müssen wir das richtige gral (aus der userSettings-Usr) finden

                'es reicht den vergleich mit laoSettingsCDIndProcessAttrib machen - nicht mit laoSettingsCDGralProcessAttrib
                '--> suche in diesen tempGralCD-list nach dem Gral, das den gleichen belongs2slider hat wie die Praxis
                '      --> Eigenschaft Level in diesem Gral         löst Anzeigen oder nicht anzeigen aus
                Dim prAtSliderNumber As String
                prAtSliderNumber = dimStdCDProcessAttribute.Belongs2slider

                Dim iSliderDefaultCapLevel As String
                ' The slider cap level stays "1" when no slider has the attribute's Belongs2slider
                ' id. Otherwise the first matching slider sets it.
                iSliderDefaultCapLevel = CStr(1) 'default is "1"
                For iSlider = 0 To QTOAssessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1
                    Dim slit As GlobalSettings.Slider = CType(QTOAssessment.GlobalAssessmentSettings.Sliders.Slider.Item(iSlider), GlobalSettings.Slider)
                    If slit.SliderId.Equals(prAtSliderNumber) Then
                        iSliderDefaultCapLevel = CStr(slit.CapLevel)
                        Exit For
                    End If
                Next

                'Das ist das Gral, das dieses Item des Wörterbuches hat

                'aus der userfile müssen wir die maximale Reifegradnummer herausfinden, bis zu der ganalysiert wird
                'die ist abhängig von Einstellung im Bootstrapp (am Anfang des Programms) und von einer evtl. Anpassung vom User am Ende der Datei
                Dim iUserDefinedCapLevel As String
                ' The process's own CLmax user value takes precedence over the maximum capability
                ' level in the user settings. A null or empty value falls back to the setting.
                iUserDefinedCapLevel = GetUserValue("CLmax", dimStdProcess.ProcessId, dimStdProcess.ProcessId)

                If String.IsNullOrEmpty(iUserDefinedCapLevel) Then
                    iUserDefinedCapLevel = QTOUserSettings.MaxAssessedCapabilityLevel
                End If

                ' Both sides are strings, so this is a text comparison; for single-digit levels,
                ' e.g. "2" <= "3", it agrees with numeric order. Attributes above the limit add
                ' nothing to either layout.
                If iSliderDefaultCapLevel <= iUserDefinedCapLevel Then

                    ' The Excel report is recognised by the ToString text of reportProcess and
                    ' lists every shown attribute, level 1 included. Other reports list only
                    ' levels above "1". For them, a level "1" attribute replaces strProcessMain
                    ' instead, so the last such attribute is the one that appears in
                    ' WeltadexLayoutString.
                    If reportProcess.ToString = "Torrelio.QuestTool.Reporting.ReportExcelProcess" Then
                        strTempProcessAttributeResolved = replaceFieldTagLayoutAreaCD(strValnelinCDCountertext, reportProcess, dimStdCDProcessAttribute, dimStdProcess, "")
                        disctionaryForValues.Add(ProcessAttribEntry.Key, strTempProcessAttributeResolved)
                        intCounter = intCounter + 1
                    ElseIf iSliderDefaultCapLevel > "1" Then
                        strPartCDCountertext = replaceFieldTagLayoutAreaCD(strValnelinCDCountertext, reportProcess, dimStdCDProcessAttribute, dimStdProcess, "")
                        disctionaryForValues.Add(ProcessAttribEntry.Key, strPartCDCountertext)
                        intCounter = intCounter + 1
                    ElseIf iSliderDefaultCapLevel = "1" Then

                        strProcessMain = replaceFieldTagLayoutAreaCD(strValnelinCDCountertext, reportProcess, dimStdCDProcessAttribute, dimStdProcess, "")
                    End If

                    ' Each shown attribute adds one field, with objectNumber and
                    ' processAttributeNumber both set to its id. This string is used only in
                    ' WeltadexLayoutString.
                    strSliderPercentPractice = strSliderPercentPractice + "<field displayLevel=""1"" fieldType=""UserField"" fieldId=""ratingPercentPractice"" objectNumber=""" + dimStdCDProcessAttribute.ProcessAttribId + """ processAttributeNumber=""" + dimStdCDProcessAttribute.ProcessAttribId + """></field>"

                End If
            Next

            ' Values are read by index, so they come out in the key order of the SortedList.
            If disctionaryForValues.Count <> 0 Then
                Dim iCounterDiscionaryForValues As Integer
                Dim strTemp As String
                For iCounterDiscionaryForValues = 0 To disctionaryForValues.Count - 1
                    strTemp = CStr(disctionaryForValues.GetByIndex(iCounterDiscionaryForValues))
                    layoutStringFinal.Append(strTemp)
                Next
            End If

            'Ein oder kein addiertes Statement leer? --> Kein Wert
            Dim intern_strMain = layoutStringFinal.ToString
            ' The final layout is the AnyCD header, the resolved PD part, the attribute blocks, a
            ' "%nbsp;" line and the AnyCD footer, separated by newlines.
            Dim LayoutString = New StringBuilder
            LayoutString.Append(strProcessHeader)
            LayoutString.Append(strProcessPd)
            LayoutString.Append(Environment.NewLine)
            LayoutString.Append(intern_strMain)
            LayoutString.Append(Environment.NewLine)
            LayoutString.Append("%nbsp;")
            LayoutString.Append(Environment.NewLine)
            LayoutString.Append(strProcessFooter)

            'Reportprocess
            reportProcess.LayoutString = LayoutString.ToString

            ' The Weltadex string uses strProcessMain in place of the attribute blocks, followed
            ' by one ratingPercentPractice field per shown attribute. strProcessMain is the
            ' unresolved AnyPD.PD main part unless a level "1" attribute replaced it.
            reportProcess.WeltadexLayoutString = strProcessHeader + Environment.NewLine + strProcessMain + Environment.NewLine + strSliderPercentPractice + Environment.NewLine + "%nbsp;" + Environment.NewLine + strProcessFooter

            ' Each string is parsed into its own tree, each starting from a new LayoutNode.
            reportProcess.RootNode = htmlParser.ParseLayoutTextToTree(reportProcess.LayoutString, New GuiParsing.LayoutNode)
            reportProcess.WeltadexNode = htmlParser.ParseLayoutTextToTree(reportProcess.WeltadexLayoutString, New GuiParsing.LayoutNode)


            htmlParser = Nothing
        Else
            MessageBox.Show("We have no layout information")
        End If

        Return reportProcess
    End Function
End Class
