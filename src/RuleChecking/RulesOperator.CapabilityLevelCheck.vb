' Runs the capability-level rule check for one process and publishes the results to the rule-check
' grids and the summary text. CheckCLLevelofCurrentRules walks every rule in
' RulesForCurrentProcess and makes sure the rule has an AppliedAt entry for this process. It then
' sorts the rule into passed, violated, indetermined, not applicable or ignored by evaluating its
' RaiseIf and ApplyIf conditions. Each outcome is written into the module's shared result lists,
' counters and violation records, and CheckAppliedAtBeforeAdding adds the grid row. The remaining
' members build the summary views, the violation and save-state messages, and the clipboard text.
Imports System.Drawing

Imports C1.Win.C1FlexGrid

Imports Torrelio.QuestTool.Model
Imports Torrelio.QuestTool.Assessment

Namespace RuleChecking

Partial Public Module RulesOperator

    ' checks the maxcl against the rules clmin and if it is higher than the clmin 
    ' the rules are checked and then sorted out and the ones >=CLmin are taken into
    ' the next check level
    Public Sub CheckCLLevelofCurrentRules(ByVal maxcllevel As String, ByVal currentProcess As StandardTextsProcessDimension.Process,
                                           ByVal processid As String)
        ' With no process there is nothing to check, and the shared result state is left exactly
        ' as it was.
        If currentProcess Is Nothing Then Return

        ' Only the per-process flag and the two per-process ID lists are reset here; the
        ' AllRulesCheck strings, the amount counters and the rule dictionaries carry over from
        ' earlier calls.
        Dim thisRuleRaised As Boolean = False
        ProcessPassedAllRules = False
        RulesPassedList = ""
        RulesNotApplicableList = ""

        For Each currentRule In RulesForCurrentProcess

            ' A fresh row object replaces the shared templateFlexGridRow for each rule, so it
            ' always holds the current rule and process.
            templateFlexGridRow = New RuleCheckFlexGridRow
            templateFlexGridRow.ProcessAcr = AssessmentTool.GetProcessSpecificText(currentProcess, "ProcessAcr", currentProcess.ProcessId, currentProcess.ProcessId).ProcSpecText
            templateFlexGridRow.ProcessName = AssessmentTool.GetProcessSpecificText(currentProcess, "ProcessName", currentProcess.ProcessId, currentProcess.ProcessId).ProcSpecText

            templateFlexGridRow.RelatedRule = currentRule
            ' The checks below count a rule only at the processes it has an entry for, so a rule
            ' met here for the first time gets its entry before them; CheckAppliedAtBeforeAdding
            ' then gives it its first status.
            If Not currentRule.AppliedAtList.Exists(Function(a) a.ProcessID = currentProcess.ProcessId) Then
                Dim newAppliedAt As New AppliedAt With {.ProcessID = currentProcess.ProcessId}
                ' apply ruleset mapping
                If Not String.IsNullOrEmpty(currentRule.RuleSet) AndAlso EnvironmentMapping.ContainsKey(currentRule.RuleSet) Then
                    ' A rule whose RuleSet has a mapping is ignored ("1") unless the mapped
                    ' specific environment is switched on; without a mapping, Ignored keeps the
                    ' AppliedAt default.
                    newAppliedAt.Ignored = If(SpecificEnvironmentsField(EnvironmentMapping(currentRule.RuleSet)), "0", "1")
                End If
                currentRule.AppliedAtList.Add(newAppliedAt)
            End If
            ' The levels are compared as strings, so for example maxcllevel "3" against
            ' PreconditionCLmin "2" gives 1 and the rule is evaluated, while "1" against "2" gives
            ' -1 and the rule drops to the not-applicable branch at the end.
            If maxcllevel.CompareTo(currentRule.PreconditionCLmin) >= 0 Then
                thisRuleRaised = False
                ' In this branch a true RaiseIf combined with no matching ApplyIf counts as
                ' passed; a matching ApplyIf makes the rule not applicable.
                If CheckElementCompare(currentRule.RaiseIf, currentProcess, currentRule.ID, currentRule) Then

                    For Each condition In currentRule.ApplyIfsList
                        ' The first ApplyIf that matches decides the outcome; the ApplyIfs after
                        ' it are not evaluated.
                        If CheckElementCompare(condition, currentProcess, currentRule) Then
                            For Each aa In currentRule.AppliedAtList
                                If aa.ProcessID = currentProcess.ProcessId Then
                                    If aa.Ignored = "1" Then
                                        AddViolation("AP_Ignored", currentRule.ID, AssessmentTool.getProcessNameForProcessId(aa.ProcessID, False))
                                        ' This Continue For moves on to the next AppliedAt entry,
                                        ' not the next ApplyIf.
                                        Continue For
                                    End If

                                    ' The not-applicable bookkeeping for this case is finished
                                    ' further down, once thisRuleRaised is True.
                                    RulesNotApplicableInXml.Add(currentRule)
                                End If
                            Next
                            thisRuleRaised = True
                            Exit For
                        End If
                    Next

                    'Here it is checked if applyifs passed or if there are none defined
                    If thisRuleRaised = False Then
                        For Each aa In currentRule.AppliedAtList
                            If aa.ProcessID = currentProcess.ProcessId Then
                                ' The Status is set before the Ignored test, so an ignored entry
                                ' still records Satisfied even though nothing else is counted for
                                ' it.
                                aa.Status = RuleStatus.Satisfied.ToString

                                If aa.Ignored = "1" Then
                                    AddViolation("AP_Ignored", currentRule.ID, AssessmentTool.getProcessNameForProcessId(aa.ProcessID, False))
                                    Continue For
                                End If

                                AddViolation("AP_RulePassed", currentRule.ID)
                                AddViolation("AP_RuleApplicable", currentRule.ID)
                                AddViolation(processid, currentRule.ID)
                                RulesApplicableInXml.Add(currentRule)
                                RulesListPassed.Add(currentRule.ID, "RaiseIf,ApplyIf")
                                ' The per-process and the all-rules ID strings are both
                                ' comma-separated with a trailing ", " after every ID.
                                RulesPassedList = RulesPassedList + currentRule.ID + ", "
                                RulesPassedListAllRulesCheck = RulesPassedListAllRulesCheck + currentRule.ID + ", "
                                If Not AP_RulesPassedList.ContainsKey(currentRule.ID) Then
                                    RulesAmountOfPassedForAllProcesses = RulesAmountOfPassedForAllProcesses + 1
                                End If
                                If Not AP_RulesApplicableList.ContainsKey(currentRule.ID) Then
                                    RulesApplicableForAllProcesses = RulesApplicableForAllProcesses + 1
                                End If
                            End If
                        Next
                        ' Status was already set just above, so CheckAppliedAtBeforeAdding finds
                        ' the entry and uses its Comment; the Satisfied argument only matters if
                        ' no matching entry carried a Status.
                        CheckAppliedAtBeforeAdding(currentRule.Type, currentRule, currentProcess, processid, RuleStatus.Satisfied)
                    End If

                    'Here it is checked if the rule probably should not be applied
                    If thisRuleRaised = True Then
                        For Each aa In currentRule.AppliedAtList
                            If aa.ProcessID = currentProcess.ProcessId Then
                                If aa.Ignored = "1" Then
                                    AddViolation("AP_Ignored", currentRule.ID, AssessmentTool.getProcessNameForProcessId(aa.ProcessID, False))
                                    Continue For
                                End If

                                If Not AP_RulesNotApplicableInXml.ContainsKey(currentRule.ID) Then
                                    RulesAmountOfNotApplicableForAllProcesses = RulesAmountOfNotApplicableForAllProcesses + 1
                                End If

                                AddViolation("AP_RuleNotApplicable", currentRule.ID)
                                RulesNotApplicableList = RulesNotApplicableList + currentRule.ID + ", "
                            End If
                        Next
                        ' This branch never touches Status, so only an entry still without one
                        ' receives Satisfied here.
                        CheckAppliedAtBeforeAdding("NotApplicable", currentRule, currentProcess, processid, RuleStatus.Satisfied)
                    End If

                Else
                    'Here it is checked if at least one applyif is passed or if there are no applyifs at all
                    For Each condition In currentRule.ApplyIfsList
                        If CheckElementCompare(condition, currentProcess, currentRule) Then
                            thisRuleRaised = True
                            Exit For
                        End If
                    Next
                    ' Without any ApplyIf nothing can exempt the rule, so a failed RaiseIf counts
                    ' directly as a violation.
                    If currentRule.ApplyIfsList.Count = 0 Then
                        For Each aa In currentRule.AppliedAtList
                            If aa.ProcessID = currentProcess.ProcessId Then
                                'if determinable
                                If CBool(currentRule.Determinable) Then
                                    ' Determinable rules are recorded as Raised; the others become
                                    ' Indetermined and wait for the user's verdict in UserStatus.
                                    aa.Status = RuleStatus.Raised.ToString

                                Else
                                    aa.Status = RuleStatus.Indetermined.ToString

                                End If

                                If aa.Ignored = "1" Then
                                    AddViolation("AP_Ignored", currentRule.ID, AssessmentTool.getProcessNameForProcessId(aa.ProcessID, False))
                                    Continue For
                                End If

                                If Not AP_RulesApplicableList.ContainsKey(currentRule.ID) Then
                                    RulesApplicableForAllProcesses = RulesApplicableForAllProcesses + 1
                                End If
                                If Not RulesListAP_Violated.ContainsKey(currentRule.ID) Then
                                    ' RulesListAP_Violated keeps the first reason recorded for a
                                    ' rule ID, so a later process does not overwrite it.
                                    RulesListAP_Violated.Add(currentRule.ID, "RaiseIf_WithoutApplyIfs")
                                End If

                                RulesListViolated.Add(currentRule.ID, "RaiseIf_WithoutApplyIfs")

                                RulesApplicableInXml.Add(currentRule)

                                AddViolation("AP_RuleApplicable", currentRule.ID)
                                AddViolation("AP_RuleViolated", currentRule.ID)
                                AddViolation(processid, currentRule.ID)

                                ' For a non-determinable rule the user's verdict replaces the rule
                                ' type; for example, an empty UserStatus produces
                                ' "AP_RuleIndetermined", a Satisfied one produces "AP_RulePassed",
                                ' and Raised keeps "AP_Rule" followed by the type.
                                Dim statusString As String = currentRule.Type
                                If Not CBool(currentRule.Determinable) Then
                                    Select Case aa.UserStatus
                                        Case RuleUserStatus.Satisfied.ToString
                                            statusString = "Passed"
                                        Case RuleUserStatus.Indetermined.ToString, ""
                                            statusString = RuleStatus.Indetermined.ToString
                                        Case RuleUserStatus.Raised.ToString
                                            ' do nothing
                                    End Select
                                    ' if not determinable
                                End If

                                AddViolation("AP_Rule" & statusString, currentRule.ID)
                            End If
                        Next
                        ' The status passed here mirrors the Status set on the entry above, so
                        ' both paths agree for newly created entries.
                        CheckAppliedAtBeforeAdding(currentRule.Type, currentRule, currentProcess, processid, If(CBool(currentRule.Determinable), RuleStatus.Raised, RuleStatus.Indetermined))

                    ElseIf thisRuleRaised Then
                        'Here it is checked if the rule probably should not be applied
                        For Each aa In currentRule.AppliedAtList
                            If aa.ProcessID = currentProcess.ProcessId Then
                                ' Only a Raised status from an earlier run is turned into
                                ' Satisfied; an Indetermined status is kept as it is.
                                If aa.Status = RuleStatus.Raised.ToString Then
                                    aa.Status = RuleStatus.Satisfied.ToString
                                End If

                                If aa.Ignored = "1" Then
                                    AddViolation("AP_Ignored", currentRule.ID, AssessmentTool.getProcessNameForProcessId(aa.ProcessID, False))
                                    Continue For
                                End If

                                AddViolation("AP_RuleNotApplicable", currentRule.ID)
                                RulesNotApplicableInXml.Add(currentRule)
                                RulesNotApplicableList = RulesNotApplicableList + currentRule.ID + ", "
                                If Not AP_RulesNotApplicableInXml.ContainsKey(currentRule.ID) Then
                                    RulesAmountOfNotApplicableForAllProcesses = RulesAmountOfNotApplicableForAllProcesses + 1
                                End If
                            End If
                        Next
                        ' Non-determinable rules pass Indetermined, which only affects entries
                        ' that still had no Status.
                        CheckAppliedAtBeforeAdding("NotApplicable", currentRule, currentProcess, processid, If(CBool(currentRule.Determinable), RuleStatus.Satisfied, RuleStatus.Indetermined))
                    Else
                        'Here it is checked if raiseif was true and applyif fails

                        For Each aa In currentRule.AppliedAtList
                            If aa.ProcessID = currentProcess.ProcessId Then
                                If CBool(currentRule.Determinable) Then
                                    ' This case has the same bookkeeping as the no-ApplyIf case
                                    ' above, but it records the reason "RaiseIf_PassedApplyIfs".
                                    aa.Status = RuleStatus.Raised.ToString

                                Else
                                    aa.Status = RuleStatus.Indetermined.ToString

                                End If

                                If aa.Ignored = "1" Then
                                    AddViolation("AP_Ignored", currentRule.ID, AssessmentTool.getProcessNameForProcessId(aa.ProcessID, False))
                                    Continue For
                                End If

                                RulesApplicableInXml.Add(currentRule)

                                AddViolation("AP_RuleApplicable", currentRule.ID)
                                AddViolation("AP_RuleViolated", currentRule.ID)
                                AddViolation(processid, currentRule.ID)

                                Dim statusString As String = currentRule.Type
                                If Not CBool(currentRule.Determinable) Then
                                    Select Case aa.UserStatus
                                        Case RuleUserStatus.Satisfied.ToString
                                            statusString = "Passed"
                                        Case RuleUserStatus.Indetermined.ToString, ""
                                            statusString = RuleStatus.Indetermined.ToString
                                        Case RuleUserStatus.Raised.ToString
                                            ' do nothing
                                    End Select
                                    ' if not determinable
                                End If

                                AddViolation("AP_Rule" & statusString, currentRule.ID)
                                ' As above, the first recorded reason for the rule ID is kept.
                                If Not RulesListAP_Violated.ContainsKey(currentRule.ID) Then
                                    RulesListAP_Violated.Add(currentRule.ID, "RaiseIf_PassedApplyIfs")
                                End If

                                RulesListViolated.Add(currentRule.ID, "RaiseIf_PassedApplyIfs")
                                If Not AP_RulesApplicableList.ContainsKey(currentRule.ID) Then
                                    RulesApplicableForAllProcesses = RulesApplicableForAllProcesses + 1
                                End If
                            End If
                        Next
                        CheckAppliedAtBeforeAdding(currentRule.Type, currentRule, currentProcess, processid,
                                                   If(CBool(currentRule.Determinable), RuleStatus.Raised, RuleStatus.Indetermined))
                    End If

                End If
                ' the rule is for a higher cl so it is not applicable
            Else
                ' The rule demands a higher capability level than maxcllevel, so it is counted as
                ' not applicable without any of its conditions being evaluated.
                For Each aa In currentRule.AppliedAtList
                    If aa.ProcessID = currentProcess.ProcessId Then
                        If aa.Ignored = "1" Then
                            AddViolation("AP_Ignored", currentRule.ID, AssessmentTool.getProcessNameForProcessId(aa.ProcessID, False))
                            Continue For
                        End If

                        AddViolation("AP_RuleNotApplicable", currentRule.ID)
                        RulesNotApplicableInXml.Add(currentRule)
                        RulesNotApplicableList = RulesNotApplicableList + currentRule.ID + ", "
                        RulesNotApplicableListAllRulesCheck = RulesNotApplicableListAllRulesCheck + currentRule.ID + ", "
                        If Not AP_RulesNotApplicableInXml.ContainsKey(currentRule.ID) Then
                            RulesAmountOfNotApplicableForAllProcesses = RulesAmountOfNotApplicableForAllProcesses + 1
                        End If
                    End If
                Next
                ' Status is not set in this branch, so a new entry only receives Satisfied through
                ' this call.
                CheckAppliedAtBeforeAdding("NotApplicable", currentRule, currentProcess, processid, RuleStatus.Satisfied)
            End If
        Next

        ' RulesListViolated is not cleared in this method, so this test sees whatever it held on
        ' entry plus this run's additions; the "PassedAll" row is added only when checking a
        ' single process.
        If RulesListViolated.Count = 0 And
                Not RulesOperator.CheckAllProcessesToAssess Then
            AddflexgridAllRulesListEntry("PassedAll", "sfd", New Rule, processid, "", currentProcess)
        End If

        ' The flag is derived from the same violation count as the "PassedAll" row, so the two
        ' always agree.
        If RulesListViolated.Count > 0 Then
            ProcessPassedAllRules = False
        Else
            ProcessPassedAllRules = True
        End If

        'updatevisiblerows should only be called once per process
        UpdateVisibleRows()
    End Sub

    ''' <summary>
    ''' Marks the rule's AppliedAt entry for this process as applicable or not applicable, and fills
    ''' in the status if the checks left none. It then adds the rule's row to the all-rules grid
    ''' using the entry's comment.
    ''' </summary>
    Private Sub CheckAppliedAtBeforeAdding(ByVal type As String, ByVal rulefield As Rule,
                                           ByVal currentProcess As StandardTextsProcessDimension.Process,
                                           ByVal processid As String, ByVal status As RuleStatus)
        Dim found As Boolean = False
        ' This fresh AppliedAt is used only when no entry matches the process; it is never added
        ' to AppliedAtList, so values written to it go only into this call's grid row.
        Dim appliedAtField As New AppliedAt

        ' The loop does not stop at the first match, so if several entries share the process ID,
        ' the last one wins.
        For Each entry In rulefield.AppliedAtList
            If entry.ProcessID = currentProcess.ProcessId Then
                ' An entry that exists but has an empty Status counts as not found, so it receives
                ' the status argument.
                found = Not String.IsNullOrEmpty(entry.Status)
                appliedAtField = entry
            End If
        Next

        ' Any type other than "NotApplicable" marks the entry as applicable ("1").
        If type = "NotApplicable" Then
            appliedAtField.Applicable = "0"
        Else
            appliedAtField.Applicable = "1"
        End If

        ' The status argument only reaches newly created entries that the checks left without a
        ' Status. Entries that already have one keep their own Status.
        If Not found Then
            appliedAtField.ProcessID = currentProcess.ProcessId
            appliedAtField.Status = status.ToString()

            ' A newly filled entry gets an empty comment in the grid row.
            AddflexgridAllRulesListEntry(type, "", rulefield, processid, "", currentProcess)
        Else
            AddflexgridAllRulesListEntry(type, "", rulefield, processid, appliedAtField.Comment, currentProcess)
        End If
    End Sub

    ''' <summary>
    ''' Hands the single-process summary mode to the rule-details grid builder.
    ''' </summary>
    Public Sub ShowRuleCheckSummary()
        AddflexgridRuleDetailsListEntry("ShowSummarySingleProcess")

    End Sub

    ''' <summary>
    ''' Hands the all-processes summary mode to the rule-details grid builder.
    ''' </summary>
    Public Sub ShowRuleCheckSummaryAllProcesses()
        AddflexgridRuleDetailsListEntry("ShowSummaryAllProcesses")

    End Sub

    ''' <summary>
    ''' Builds the violation message. The argument only selects between the zero case and the
    ''' others, and the wording comes from the error and warning counts in AP_ListAmountofErrors and
    ''' AP_ListAmountofWarnings.
    ''' </summary>
    Private Function GetAPViolationString(ByVal amountofviolations As Integer) As String
        Select Case amountofviolations
            Case 0
                Return My.Resources.rulChkWereNoViolationOfRulesDetected
            Case Else
                ' The branches cover every pairing of 0, 1 and more than 1 errors and warnings
                ' except 0 and 0. For example, 2 errors and 1 warning joins rulChkWere, "2",
                ' rulChkErrorsAnd and rulChk1Warningdetected.
                If (AP_ListAmountofErrors.Count = 0 And AP_ListAmountofWarnings.Count > 1) Then
                    Return My.Resources.rulChkWere0ErrorsAnd & " " & AP_ListAmountofWarnings.Count.ToString & " " & My.Resources.rulChkWarningsDetected
                ElseIf (AP_ListAmountofErrors.Count = 0 And AP_ListAmountofWarnings.Count = 1) Then
                    Return My.Resources.rulChkWere0ErrorsAnd & " " & My.Resources.rulChk1Warningdetected
                ElseIf (AP_ListAmountofErrors.Count = 1 And AP_ListAmountofWarnings.Count = 0) Then
                    Return My.Resources.rulChkWere1ErrorAnd & " " & My.Resources.rulChk0WarningsDetected
                ElseIf (AP_ListAmountofErrors.Count = 1 And AP_ListAmountofWarnings.Count > 1) Then
                    Return My.Resources.rulChkWere1ErrorAnd & " " & AP_ListAmountofWarnings.Count.ToString & " " & My.Resources.rulChkWarningsDetected
                ElseIf (AP_ListAmountofErrors.Count = 1 And AP_ListAmountofWarnings.Count = 1) Then
                    Return My.Resources.rulChkWere1ErrorAnd & " " & My.Resources.rulChk1Warningdetected
                ElseIf (AP_ListAmountofErrors.Count > 1 And AP_ListAmountofWarnings.Count > 1) Then
                    Return My.Resources.rulChkWere & " " & AP_ListAmountofErrors.Count.ToString & " " & My.Resources.rulChkErrorsAnd & " " & AP_ListAmountofWarnings.Count.ToString & " " & My.Resources.rulChkWarningsDetected
                ElseIf (AP_ListAmountofErrors.Count > 1 And AP_ListAmountofWarnings.Count = 0) Then
                    Return My.Resources.rulChkWere & " " & AP_ListAmountofErrors.Count.ToString & My.Resources.rulChkErrorsAnd & " " & My.Resources.rulChk0WarningsDetected
                ElseIf (AP_ListAmountofErrors.Count > 1 And AP_ListAmountofWarnings.Count = 1) Then
                    Return My.Resources.rulChkWere & " " & AP_ListAmountofErrors.Count.ToString & My.Resources.rulChkErrorsAnd & " " & My.Resources.rulChk1Warningdetected
                Else
                    ' Reached only when both lists are empty while the argument is non-zero, so
                    ' the message falls back to the raw violation count.
                    Return My.Resources.rulChkWere & " " & amountofviolations.ToString & " " & My.Resources.rulChkViolationsOfRulesDetected
                End If
        End Select
    End Function

    ''' <summary>
    ''' Builds the save-state line from the unsaved-changes flag and the assessment file's last
    ''' write time.
    ''' </summary>
    Private Function GetAPStatusString() As String
        If AssessmentTool.CurrentAssessmentUserValueChanged Then
            ' With unsaved changes the text says "not saved" even though the file's last write
            ' time is still shown.
            If IO.File.Exists(AssessmentTool.Assessment.AssessmentPath) Then
                Return My.Resources.rulChkNotSavedLastSavedAt & " " & IO.File.GetLastWriteTime(AssessmentTool.Assessment.AssessmentPath)
            Else
                Return My.Resources.rulChkNotSavedLastSavedAt & " " & My.Resources.rulChkNotSavedYet
            End If
        Else
            If IO.File.Exists(AssessmentTool.Assessment.AssessmentPath) Then
                Return My.Resources.rulChkSavedLastSavedAt & " " & IO.File.GetLastWriteTime(AssessmentTool.Assessment.AssessmentPath)
            Else
                ' Without changes and without a file, the text is the same as for unsaved changes
                ' with no file, because there is no save time to report.
                Return My.Resources.rulChkNotSavedLastSavedAt & " " & My.Resources.rulChkNotSavedYet
            End If
        End If
    End Function

    ''' <summary>
    ''' This overload always passes False as the second argument to the two-argument form.
    ''' </summary>
    Public Function GetCheckResultForClipBoard(ByVal font As Font) As String
        Return GetCheckResultForClipBoard(font, False)
    End Function

End Module

End Namespace
