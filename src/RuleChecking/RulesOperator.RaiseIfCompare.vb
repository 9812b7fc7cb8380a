' Evaluates one compare rule of the rule checker and builds the lookup tables that evaluation
' depends on. CreateRuleTextToSoftwareStructureMapping must run first: it refills the module-level
' maps that turn rule text (process names, PA numbers, BP and GP keys, element types) into
' assessment IDs. CheckElementCompare resolves both sides of a RaiseIf through those maps and
' reads the stored user values via AssessmentTool. It brings ratings onto a common NPLF scale,
' compares them, and writes display text into the shared templateFlexGridRow along the way.
' CheckScopeListofAllRules gathers the rules whose scope list matches a process into
' RulesForCurrentProcess, and CheckLevelOneConditions runs level checks only when it finds any.
Imports System.Reflection

Imports Torrelio.QuestTool.Assessment

Imports C1.Win.C1FlexGrid

Imports log4net

Namespace RuleChecking
    Partial Public Module RulesOperator

        'Mapping Slider to NPLF (to get the same scale values)

        Public Function CheckElementCompare(ByVal actualraiseif As RaiseIf, ByVal currentProcess As StandardTextsProcessDimension.Process, ByVal ruleID As String, ByVal actualRule As Rule) As Boolean

            ' Each missing input ends the check with False, and a missing process does too (see
            ' the final Return), so an incomplete rule never raises.
            If actualraiseif Is Nothing Then Return False
            If actualRule Is Nothing Then Return False
            If ruleID = "" Then Return False
            If currentProcess Is Nothing = False Then
                Dim ActualCompareValueA As String
                Dim eleAResultValue As String
                Dim eleAFieldID As String
                Dim ActualCompareValueB As String
                Dim eleBResultValue As String
                Dim eleBFieldID As String
                Dim ActualCompareValue As String
                Dim ResultValue As String

                ' ElementAType must be one of the types registered at the end of
                ' CreateRuleTextToSoftwareStructureMapping, so that mapping has to be built before
                ' any rule is checked.
                ActualCompareValueA = ElementCompareMapping.Item(actualraiseif.ElementAType)

                'A-PROCESS
                '0) Process-ID

                Dim tempProcessID = currentProcess.ProcessId
                'End 0)

                '0) split up if other process is used
                'ProcessA

                eleAResultValue = actualraiseif.ElementAID
                ' Side A starts on the current process; a cross-process prefix in the element ID
                ' or a BP from another scope can redirect it further down.
                Dim eleAResultValueprocessID = tempProcessID
                'get lettera from processid
                Dim eleAResultValueprocessIDwithoutletter As String
                Dim eleAResultValueprocessIDonlyletter As String
                ' Splits a trailing variant letter a–d off the process ID, e.g. "X12b" gives "X12"
                ' and "b", while "X12" stays whole with an empty letter; the base part is later
                ' replaced in mapped IDs to point them at this variant.
                If InStr("abcd", Right(eleAResultValueprocessID, 1)) <= 0 Then
                    eleAResultValueprocessIDwithoutletter = eleAResultValueprocessID
                    eleAResultValueprocessIDonlyletter = ""
                Else
                    eleAResultValueprocessIDwithoutletter = Left(eleAResultValueprocessID, eleAResultValueprocessID.Length - 1)
                    eleAResultValueprocessIDonlyletter = Right(eleAResultValueprocessID, 1)
                End If

                ' An element ID with exactly two parts around RuleSeparatorOtherProcess names
                ' another process: the first part is looked up in ProcessMapping to become the
                ' process ID, and the second part becomes the element ID. Any other part count
                ' leaves both unchanged.
                tempElementIDSplittedA = eleAResultValue.Split(RuleSeparatorOtherProcess)
                If (tempElementIDSplittedA.Count = 2) Then
                    ProcessMapping.TryGetValue(tempElementIDSplittedA(0), eleAResultValueprocessID)
                    eleAResultValue = tempElementIDSplittedA(1)
                End If

                'ProcessB

                ActualCompareValueB = ElementCompareMapping.Item(actualraiseif.ElementBType)

                eleBResultValue = actualraiseif.ElementBID
                ' Side B is resolved the same way as side A but independently, so the two sides
                ' can address different processes.
                Dim eleBResultValueprocessID = currentProcess.ProcessId
                'get lettera from processid
                Dim eleBResultValueprocessIDwithoutletter As String
                Dim eleBResultValueprocessIDonlyletter As String
                If InStr("abcd", Right(eleBResultValueprocessID, 1)) <= 0 Then
                    eleBResultValueprocessIDwithoutletter = eleBResultValueprocessID
                    eleBResultValueprocessIDonlyletter = ""
                Else
                    eleBResultValueprocessIDwithoutletter = Left(eleBResultValueprocessID, eleBResultValueprocessID.Length - 1)
                    eleBResultValueprocessIDonlyletter = Right(eleBResultValueprocessID, 1)
                End If

                ' Same cross-process split as for side A; tempElementIDSplittedB is module-level
                ' and is read again by the GP branch of side B when the scope flag is set.
                tempElementIDSplittedB = eleBResultValue.Split(RuleSeparatorOtherProcess)

                If (tempElementIDSplittedB.Count = 2) Then
                    ProcessMapping.TryGetValue(tempElementIDSplittedB(0), eleBResultValueprocessID)
                    eleBResultValue = tempElementIDSplittedB(1)
                End If
                eleAFieldID = ""
                eleBFieldID = ""
                Dim ActualCompareUserValueA As String = ""
                Dim ActualCompareUserValueB As String = ""
                Dim ActualCompareUserValueANumber As Integer = 0
                Dim ActualCompareUserValueBNumber As Integer = 0
                ' Set only when an A-side BP lies outside the rule's scope; side B then overwrites
                ' the display text so that the row shows the B element instead.
                Dim istschwacheverstarkung As Boolean = False

                ' Each case turns the rule's element ID into the stored element ID and picks the
                ' field to read. The PA, GP and BP cases also fill the shared templateFlexGridRow
                ' with HTML label text for the result grid.
                Select Case actualraiseif.ElementAType

                    Case ElementCompareType.PA.ToString
                        'Pre Mapping
                        PAMapping.TryGetValue(actualraiseif.ElementAType + " " + eleAResultValue, eleAResultValue)

                        eleAFieldID = ElementfieldIDs.ratingPercentPractice.ToString
                        templateFlexGridRow.ElementID = AssessmentTool.GetProcessAttributeText(eleAResultValue, "processattributeAcr")
                        templateFlexGridRow.ProcessAttributeName = My.Resources.Resources.rulChkProcessAttribute + " <b>" + templateFlexGridRow.ElementID + ":</b> " + AssessmentTool.GetProcessAttributeText(eleAResultValue, "processattributeName") + "<br>"
                        ' The ", " prefix lets the ID be appended after other text in the row.
                        templateFlexGridRow.ElementID = ", " + templateFlexGridRow.ElementID

                    Case ElementCompareType.PANote.ToString
                        'Pre Mapping
                        PAMapping.TryGetValue(ElementCompareType.PA.ToString + " " + eleAResultValue, eleAResultValue)

                        eleAFieldID = ElementfieldIDs.NotePA.ToString

                    Case ElementCompareType.GP.ToString
                        templateFlexGridRow.ElementID = eleAResultValue
                        'Pre Mapping
                        GPMapping.TryGetValue(actualraiseif.ElementAType + " " + eleAResultValue, eleAResultValue)
                        eleAFieldID = ElementfieldIDs.RatingGPs.ToString
                        ' The mapped GP ID must be at least five characters long, or Remove
                        ' throws.
                        templateFlexGridRow.ProcessAttributeObjectName = My.Resources.Resources.rulChkGenericPractice + " <b>" + templateFlexGridRow.ElementID + ":</b> " + AssessmentTool.GetProcessAttributeObjectText(eleAResultValue, eleAResultValue.Remove(eleAResultValue.Length - 5, 5), "GPName") + "<br>"
                        templateFlexGridRow.ElementID = ", GP " + templateFlexGridRow.ElementID

                    Case ElementCompareType.GPNote.ToString
                        'Pre Mapping
                        GPMapping.TryGetValue(ElementCompareType.GP.ToString + " " + eleAResultValue, eleAResultValue)
                        eleAFieldID = ElementfieldIDs.GPNote.ToString

                    Case ElementCompareType.BP.ToString

                        'Pre Mapping

                        templateFlexGridRow.ElementID = eleAResultValue.Split(RuleSeparator)(3)

                        'Anderer Processteil ?

                        Select Case actualRule.Scope <> eleAResultValue.Split(RuleSeparator)(0) & "." & eleAResultValue.Split(RuleSeparator)(1)

                            Case True
                                istschwacheverstarkung = True
                                ProcessMapping.TryGetValue(eleAResultValue.Split(RuleSeparator)(0) & "." & eleAResultValue.Split(RuleSeparator)(1), eleAResultValueprocessID)
                        End Select

                        BPMapping.TryGetValue(eleAResultValue, eleAResultValue)
                        ' Swaps the base process ID inside the mapped BP ID for the resolved
                        ' process ID, e.g. with base "X12" and resolved "X12b", "X12.BP1" becomes
                        ' "X12b.BP1"; for a BP from another scope the ID of that process goes in.
                        eleAResultValue = Replace(eleAResultValue, eleAResultValueprocessIDwithoutletter, eleAResultValueprocessID)
                        eleAFieldID = ElementfieldIDs.RatingBPs.ToString

                        ' Processes.Item needs the resolved process ID to exist in
                        ' StandardTextsPD, or building the label fails.
                        templateFlexGridRow.BasePracticeName = My.Resources.Resources.rulChkBasePractice + " <b>" + templateFlexGridRow.ElementID + ":</b> " + AssessmentTool.GetProcessSpecificText(AssessmentTool.Assessment.StandardTextsPD.Processes.Item(eleAResultValueprocessID), "BPName", eleAResultValue, eleAResultValue).ProcSpecText + "<br>"
                        templateFlexGridRow.ElementID = ", BP " + templateFlexGridRow.ElementID
                    Case ElementCompareType.BPNote.ToString
                        'Pre Mapping
                        BPMapping.TryGetValue(eleAResultValue, eleAResultValue)
                        eleAResultValue = Replace(eleAResultValue, eleAResultValueprocessIDwithoutletter, eleAResultValueprocessID)
                        eleAFieldID = ElementfieldIDs.BPNote.ToString

                    Case ElementCompareType.Process.ToString
                        ProcessMapping.TryGetValue(eleAResultValue, eleAResultValue)
                        eleAResultValue = Replace(eleAResultValue, eleAResultValueprocessIDwithoutletter, eleAResultValueprocessID)
                        eleAFieldID = ElementfieldIDs.RatingPercentP.ToString
                        ' For a whole-process rating, the mapped element is itself the process
                        ' whose value is read.
                        eleAResultValueprocessID = eleAResultValue

                    Case ElementCompareType.Strength.ToString
                        'Pre Mapping
                        ProcessMapping.TryGetValue(eleAResultValue, eleAResultValue)
                        eleAResultValue = Replace(eleAResultValue, eleAResultValueprocessIDwithoutletter, eleAResultValueprocessID)
                        eleAFieldID = ElementfieldIDs.NoteStrengths.ToString

                    Case ElementCompareType.Weakness.ToString
                        'Pre Mapping
                        ProcessMapping.TryGetValue(eleAResultValue, eleAResultValue)
                        eleAResultValue = Replace(eleAResultValue, eleAResultValueprocessIDwithoutletter, eleAResultValueprocessID)
                        eleAFieldID = ElementfieldIDs.NoteWeakness.ToString

                    Case ElementCompareType.Improve.ToString
                        'Pre Mapping
                        ProcessMapping.TryGetValue(eleAResultValue, eleAResultValue)
                        eleAResultValue = Replace(eleAResultValue, eleAResultValueprocessIDwithoutletter, eleAResultValueprocessID)
                        eleAFieldID = ElementfieldIDs.NoteImprove.ToString

                    Case ElementCompareType.Note.ToString
                        'Pre Mapping
                        ProcessMapping.TryGetValue(eleAResultValue, eleAResultValue)
                        eleAResultValue = Replace(eleAResultValue, eleAResultValueprocessIDwithoutletter, eleAResultValueprocessID)
                        eleAFieldID = ElementfieldIDs.NoteNote.ToString

                End Select

                ' Side A is read without a Try, so a failed lookup escapes this function, whereas
                ' side B is caught below.
                ActualCompareUserValueA = AssessmentTool.GetUserValue(eleAFieldID, eleAResultValueprocessID, eleAResultValue)
                'End A-PROCESS

                'B-PROCESS
                Select Case actualraiseif.ElementBType

                    Case ElementCompareType.PA.ToString
                        'Pre Mapping

                        PAMapping.TryGetValue(actualraiseif.ElementBType + " " + eleBResultValue, eleBResultValue)

                        eleBFieldID = ElementfieldIDs.ratingPercentPractice.ToString

                    Case ElementCompareType.PANote.ToString
                        'Pre Mapping
                        PAMapping.TryGetValue(ElementCompareType.PA.ToString + " " + eleBResultValue, eleBResultValue)
                        eleBFieldID = ElementfieldIDs.NotePA.ToString

                    Case ElementCompareType.GP.ToString
                        'Pre Mapping
                        GPMapping.TryGetValue(actualraiseif.ElementBType + " " + eleBResultValue, eleBResultValue)
                        eleBFieldID = ElementfieldIDs.RatingGPs.ToString
                        ' Only when side A was an out-of-scope BP: the GP label is rebuilt from
                        ' the B prefix and the BP label is cleared, so the row reports the GP.
                        If (istschwacheverstarkung) Then
                            templateFlexGridRow.ProcessAttributeObjectName = My.Resources.Resources.rulChkGenericPractice + " <b>" + tempElementIDSplittedB(0) + ":</b> " + AssessmentTool.GetProcessAttributeObjectText(eleBResultValue, eleBResultValue.Remove(eleBResultValue.Length - 5, 5), "GPName") + "<br>"
                            templateFlexGridRow.BasePracticeName = Nothing
                            templateFlexGridRow.ElementID = ", GP " + tempElementIDSplittedB(0)
                        End If
                    Case ElementCompareType.GPNote.ToString
                        'Pre Mapping
                        GPMapping.TryGetValue(ElementCompareType.GP.ToString + " " + eleBResultValue, eleBResultValue)
                        eleBFieldID = ElementfieldIDs.GPNote.ToString

                    Case ElementCompareType.BP.ToString

                        'Pre Mapping
                        If (istschwacheverstarkung) Then
                            ' Rebuilds the BP label from the B element only in the out-of-scope
                            ' case; otherwise the label set by side A is kept.
                            templateFlexGridRow.ElementID = eleBResultValue.Split(RuleSeparator)(3)
                        End If
                        BPMapping.TryGetValue(eleBResultValue, eleBResultValue)
                        eleBResultValue = Replace(eleBResultValue, eleBResultValueprocessIDwithoutletter, eleBResultValueprocessID)
                        eleBFieldID = ElementfieldIDs.RatingBPs.ToString
                        If (istschwacheverstarkung) Then
                            templateFlexGridRow.BasePracticeName = My.Resources.Resources.rulChkBasePractice + " <b>" + templateFlexGridRow.ElementID + ":</b> " + AssessmentTool.GetProcessSpecificText(AssessmentTool.Assessment.StandardTextsPD.Processes.Item(eleBResultValueprocessID), "BPName", eleBResultValue, eleBResultValue).ProcSpecText + "<br>"
                            templateFlexGridRow.ElementID = ", BP " + templateFlexGridRow.ElementID
                        End If
                    Case ElementCompareType.BPNote.ToString
                        'Pre Mapping
                        BPMapping.TryGetValue(eleBResultValue, eleBResultValue)
                        eleBResultValue = Replace(eleBResultValue, eleBResultValueprocessIDwithoutletter, eleBResultValueprocessID)
                        eleBFieldID = ElementfieldIDs.BPNote.ToString

                    Case ElementCompareType.Process.ToString
                        'Pre Mapping
                        ProcessMapping.TryGetValue(eleBResultValue, eleBResultValue)
                        eleBResultValue = Replace(eleBResultValue, eleBResultValueprocessIDwithoutletter, eleBResultValueprocessID)
                        eleBFieldID = ElementfieldIDs.RatingPercentP.ToString
                        ' As on side A, a whole-process rating reads from the mapped process
                        ' itself.
                        eleBResultValueprocessID = eleBResultValue

                    Case ElementCompareType.Strength.ToString

                        'Pre Mapping
                        ProcessMapping.TryGetValue(eleBResultValue, eleBResultValue)
                        eleBResultValue = Replace(eleBResultValue, eleBResultValueprocessIDwithoutletter, eleBResultValueprocessID)
                        eleBFieldID = ElementfieldIDs.NoteStrengths.ToString


                    Case ElementCompareType.Weakness.ToString
                        'Pre Mapping
                        ProcessMapping.TryGetValue(eleBResultValue, eleBResultValue)
                        eleBResultValue = Replace(eleBResultValue, eleBResultValueprocessIDwithoutletter, eleBResultValueprocessID)
                        eleBFieldID = ElementfieldIDs.NoteWeakness.ToString

                    Case ElementCompareType.Improve.ToString
                        'Pre Mapping
                        ProcessMapping.TryGetValue(eleBResultValue, eleBResultValue)
                        eleBResultValue = Replace(eleBResultValue, eleBResultValueprocessIDwithoutletter, eleBResultValueprocessID)
                        eleBFieldID = ElementfieldIDs.NoteImprove.ToString

                    Case ElementCompareType.Note.ToString
                        'Pre Mapping
                        ProcessMapping.TryGetValue(eleBResultValue, eleBResultValue)
                        eleBResultValue = Replace(eleBResultValue, eleBResultValueprocessIDwithoutletter, eleBResultValueprocessID)
                        eleBFieldID = ElementfieldIDs.NoteNote.ToString

                    ' A literal value: ElementBID is the comparison value itself, so no field is
                    ' read for side B.
                    Case ElementCompareType.Value.ToString


                        eleBFieldID = actualraiseif.ElementBID
                        ActualCompareUserValueB = eleBFieldID

                        ' Against a PA, a numeric literal is taken as a slider percentage and
                        ' converted through the slider number to NPLF, the same path side A takes
                        ' below, so both sides end on one scale.
                        If actualraiseif.ElementAType = ElementCompareType.PA.ToString And IsNumeric(ActualCompareUserValueB) Then
                            ActualCompareUserValueB = AssessmentTool.getSliderNumberFromSliderPercentage(ActualCompareUserValueB)
                            ActualCompareUserValueB = SliderNumberToNPLF(CInt(ActualCompareUserValueB)).ToString

                        Else
                            ' benötigt für Vergleich NPLF-Zahlenwerte
                            If NPLFtoNumber.ContainsKey(ActualCompareUserValueB) Then
                                ' Other literals that are NPLF keys become their numeric form, so
                                ' that they can compare numerically with the NPLF-converted BP or
                                ' GP ratings.
                                ActualCompareUserValueB = NPLFtoNumber(ActualCompareUserValueB)
                            End If
                        End If

                End Select

                'B-PROCESS

                If actualraiseif.ElementBType <> ElementCompareType.Value.ToString Then

                    ' On a failed read a message box names the rule and side B keeps its empty
                    ' start value, so the comparison still runs against "".
                    Try
                        ActualCompareUserValueB = AssessmentTool.GetUserValue(eleBFieldID, eleBResultValueprocessID, eleBResultValue)
                    Catch
                        MsgBox("Could not evaluate Uservalue at Rule " & ruleID)
                    End Try
                End If

                'Vergleich

                'Übersetzung in NPLF, falls PA

                If actualraiseif.ElementAType = ElementCompareType.PA.ToString Then
                    ' A PA user value is stored as a slider percentage; it becomes a slider number
                    ' and then NPLF, and a non-integer slider number is left as text.
                    ActualCompareUserValueA = AssessmentTool.getSliderNumberFromSliderPercentage(ActualCompareUserValueA)
                    If Integer.TryParse(ActualCompareUserValueA, ActualCompareUserValueANumber) Then
                        ActualCompareUserValueA = SliderNumberToNPLF(ActualCompareUserValueANumber).ToString
                    End If

                ElseIf actualraiseif.ElementAType = ElementCompareType.BP.ToString Or actualraiseif.ElementAType = ElementCompareType.GP.ToString Then

                    ' BP and GP ratings that parse as integers are converted with
                    ' PracticeRatingsToNPLF; anything else is compared as it stands.
                    If (Integer.TryParse(ActualCompareUserValueA, ActualCompareUserValueANumber)) Then
                        ActualCompareUserValueA = PracticeRatingsToNPLF(ActualCompareUserValueANumber).ToString
                    End If

                End If

                ' Same conversion for side B; a Value-type side B was already converted in its own
                ' case and skips both branches.
                If actualraiseif.ElementBType = ElementCompareType.PA.ToString Then
                    ActualCompareUserValueB = AssessmentTool.getSliderNumberFromSliderPercentage(ActualCompareUserValueB)
                    If Integer.TryParse(ActualCompareUserValueB, ActualCompareUserValueBNumber) Then
                        ActualCompareUserValueB = SliderNumberToNPLF(ActualCompareUserValueBNumber).ToString
                    End If

                ElseIf actualraiseif.ElementBType = ElementCompareType.BP.ToString Or actualraiseif.ElementBType = ElementCompareType.GP.ToString Then

                    If (Integer.TryParse(ActualCompareUserValueB, ActualCompareUserValueBNumber)) Then
                        ActualCompareUserValueB = PracticeRatingsToNPLF(ActualCompareUserValueBNumber).ToString
                    End If

                End If

                ' The comparison is numeric only when both sides parse as integers; otherwise it
                ' falls back to a string comparison with the same operator.
                If Integer.TryParse(ActualCompareUserValueA, ActualCompareUserValueANumber) = True And Integer.TryParse(ActualCompareUserValueB, ActualCompareUserValueBNumber) = True Then
                    ' The result is negated: when the compare operator holds, the function returns
                    ' False, and it returns True only when the operator fails.
                    Return Not NumericCompare(ActualCompareUserValueANumber, ActualCompareUserValueBNumber, actualraiseif.Compare)
                Else
                    Return Not StringCompare(ActualCompareUserValueA, ActualCompareUserValueB, actualraiseif.Compare)
                End If
                'End Vergleich
            End If
            ' Reached only when currentProcess is Nothing.
            Return False
        End Function

        ''' <summary>
        ''' Rebuilds every lookup map from the loaded assessment texts; each map is cleared first so
        ''' it can be run again after the assessment changes.
        ''' </summary>
        Public Sub CreateRuleTextToSoftwareStructureMapping()

            ProcessMapping.Clear()
            ElementCompareMapping.Clear()
            PAMapping.Clear()
            BPMapping.Clear()
            GPMapping.Clear()

            ' Holds the last process without a variant letter; it supplies the process-specific GP
            ' acronyms below, and it stays an empty Process if no such process exists.
            Dim tmpLastProcess As New StandardTextsProcessDimension.Process

            For Each currentProcess As StandardTextsProcessDimension.Process In AssessmentTool.Assessment.StandardTextsPD.Processes.Values

                ' Variant processes ending in a–d are skipped, so each map holds only base IDs,
                ' and CheckElementCompare swaps in the variant afterwards.
                If InStr("abcd", Right(currentProcess.ProcessId, 1)) <= 0 Then
                    ' The key is the process name up to its first space; two processes with the
                    ' same first word would make Add throw.
                    ProcessMapping.Add(AssessmentTool.getProcessNameForProcessId(currentProcess.ProcessId, False).Split(" "c)(0), currentProcess.ProcessId)
                    For Each processobject As StandardTextsProcessDimension.ProcessObject In currentProcess.ProcessObjects.Values

                        If (processobject.ProcessObjectId.Contains("BPs")) Then
                            ' Key is the process name, ".BP." and the last two characters of the
                            ' object ID parsed as an integer, so a trailing "05" gives "5". Add
                            ' throws if two objects yield the same key.
                            BPMapping.Add(AssessmentTool.getProcessNameForProcessId(currentProcess.ProcessId, False).Split(" "c)(0) & ".BP." & String.Format(Integer.Parse(processobject.ProcessObjectId.Substring((processobject.ProcessObjectId.Length) - 2, 2)).ToString, "##"), processobject.ProcessObjectId)
                        End If
                        ' Object IDs that contain "BP" but not "BPs" get the same key shape, so
                        ' the two branches never both fire for one object.
                        If (processobject.ProcessObjectId.Contains("BP") And Not (processobject.ProcessObjectId.Contains("BPs"))) Then
                            BPMapping.Add(AssessmentTool.getProcessNameForProcessId(currentProcess.ProcessId, False).Split(" "c)(0) & ".BP." & String.Format(Integer.Parse(processobject.ProcessObjectId.Substring((processobject.ProcessObjectId.Length) - 2, 2)).ToString, "##"), processobject.ProcessObjectId)
                        End If

                    Next
                    tmpLastProcess = currentProcess
                End If
            Next

            For Each processAttrib As StandardTextsCapabilityDimension.ProcessAttrib In AssessmentTool.Assessment.StandardTextsCD.ProcessAttributes.Values
                ' Keys take the form "PA", a space and the attribute number, the same shape that
                ' CheckElementCompare builds for its PA lookups.
                PAMapping.Add("PA " + processAttrib.ProcessAttribNumber, processAttrib.ProcessAttribId)
                For Each processAttribObject As StandardTextsCapabilityDimension.ProcessAttribObject In processAttrib.ProcessAttribObjects.Values
                    If (processAttribObject.ProcessAttribObjectId.Contains(".GP")) Then
                        ' The GP key is the acronym text from tmpLastProcess, so the GP lookups
                        ' (type, space, ID) find an entry only when that text has the same form.
                        GPMapping.Add(AssessmentTool.GetProcessSpecificText(tmpLastProcess, "GPAcr", processAttribObject.ProcessAttribObjectId, processAttrib.ProcessAttribId).ProcSpecText, processAttribObject.ProcessAttribObjectId)
                    End If
                Next
            Next

            ' Maps each rule element type to the user-value field it reads; CheckElementCompare
            ' requires both sides' types to be present here.
            ElementCompareMapping.Add(ElementCompareType.PA.ToString, ElementfieldIDs.ratingPercentPractice.ToString)
            ElementCompareMapping.Add(ElementCompareType.BP.ToString, ElementfieldIDs.RatingBPs.ToString)
            ElementCompareMapping.Add(ElementCompareType.GP.ToString, ElementfieldIDs.RatingGPs.ToString)
            ElementCompareMapping.Add(ElementCompareType.Strength.ToString, ElementfieldIDs.NoteStrengths.ToString)
            ElementCompareMapping.Add(ElementCompareType.Weakness.ToString, ElementfieldIDs.NoteWeakness.ToString)
            ElementCompareMapping.Add(ElementCompareType.Improve.ToString, ElementfieldIDs.NoteImprove.ToString)
            ElementCompareMapping.Add(ElementCompareType.PANote.ToString, ElementfieldIDs.NotePA.ToString)
            ElementCompareMapping.Add(ElementCompareType.BPNote.ToString, ElementfieldIDs.BPNote.ToString)
            ElementCompareMapping.Add(ElementCompareType.GPNote.ToString, ElementfieldIDs.GPNote.ToString)
            ' Value has no field, because its operand is the literal in the rule.
            ElementCompareMapping.Add(ElementCompareType.Value.ToString, "")
            ElementCompareMapping.Add(ElementCompareType.Process.ToString, ElementfieldIDs.RatingPercentP.ToString)

            ' Logs the map sizes so that an empty or short mapping shows up in the log.
            log.Info("### RULE-CHECKER: ProcessMapping:" + ProcessMapping.Count.ToString + " PAMapping: " + PAMapping.Count.ToString + " BPMapping: " + BPMapping.Count.ToString + " GPMapping: " + GPMapping.Count.ToString)

        End Sub

        ''' <summary>
        ''' Level checks run only when at least one rule applies to the process.
        ''' </summary>
        Public Function CheckLevelOneConditions(ByVal maxcllevel As String, ByVal processid As String, ByVal currentProcess As StandardTextsProcessDimension.Process) As Boolean

            If CheckScopeListofAllRules(processid) > 0 Then
                Call CheckCLLevelofCurrentRules(maxcllevel, currentProcess, processid)
            End If

        End Function

        ''' <summary>
        ''' Appends to RulesForCurrentProcess without clearing it, so the returned count includes
        ''' entries already in the list.
        ''' </summary>
        Public Function CheckScopeListofAllRules(ByVal processname As String) As Integer
            Dim exitScopeCheck As Boolean = False

            ' Entry i of RulesListForLevelOneCheck and RulesAvailableInXml(i) must describe the
            ' same rule, since the same index is used for both.
            For i = 0 To RulesListForLevelOneCheck.Count - 1
                ' Reset for each rule so that an exclusion from one rule does not carry over to
                ' the next.
                exitScopeCheck = False
                ' A direct scope hit adds the rule and is checked before any exclusion.
                If RulesListForLevelOneCheck.Values(i).Contains(processname) Then
                    RulesForCurrentProcess.Add(RulesAvailableInXml(i))

                Else
                    ' A "!" entry for this process only blocks the wildcard below; it cannot undo
                    ' a direct hit.
                    If RulesListForLevelOneCheck.Values(i).Contains("!" & processname) Then
                        exitScopeCheck = True
                    End If

                    ' "*" matches every process that is not excluded.
                    If RulesListForLevelOneCheck.Values(i).Contains("*") And exitScopeCheck = False Then

                        RulesForCurrentProcess.Add(RulesAvailableInXml(i))
                    End If

                End If
            Next
            Return RulesForCurrentProcess.Count

        End Function

    End Module


End Namespace
