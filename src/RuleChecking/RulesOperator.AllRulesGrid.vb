' Appends one row to the main window's all-rules grid for a rule checked at one process, or a
' summary row at the end of a check. For each application of the rule at that process it picks an
' icon and a status, and it adds to the module's running counters and violation list. Each added
' rule row is stored with templateFlexGridRow in the row's UserData and in AP_FlexGridEntriesList
' under its row index; Error or Warning rows also go into AP_ClipboardEntriesList. The summary
' types read counters that earlier Error and Warning calls filled, so they must be called after
' the per-rule entries. Every rule row is followed by a notes row holding the comment.
Imports C1.Win.C1FlexGrid
Imports System.Resources
Imports System.Reflection
Imports Torrelio.QuestTool.Assessment

Namespace RuleChecking
Partial Public Module RulesOperator

    ''' <summary>
    ''' Adds an entry to the flexgridAllRules concerning a specific rule
    ''' </summary>
    ''' <param name="type">Determines the type of the entry (satisfied, raised, indetermined...)</param>
    ''' <param name="message">Unused</param>
    ''' <param name="currentRule">The current rule to be added</param>
    ''' <param name="currentProcess">The name of the process this rule is applied for</param>
    ''' <param name="comment">Used by type = 'commentOnCheckAll'</param>
    Private Sub AddflexgridAllRulesListEntry(type As String, message As String, currentRule As Rule, currentProcess As String, comment As String, fullCurrentProcess As Global.Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.Process)
        ' Starts empty and is set only when an application matches the process, so a rule with no
        ' matching application gets a header with no label before its ID.
        Dim ruleState As String
        Dim status As String
        Dim mainText As String
        Dim itemVisible As Boolean
        ' Decides whether the trailing notes row is written. The summary cases and a NotApplicable
        ' row refused by the size limit clear it, so those get no notes row.
        Dim rowAdded As Boolean
        Dim imageToDisplay As System.Drawing.Image

        rowAdded = True
        mainText = ""
        ruleState = ""
        ' The type string is matched exactly. Any other value adds no rule row but leaves rowAdded
        ' True, so only a lone notes row is appended.
        Select Case type

            Case "NotApplicable"    'There are no applications of this type of rule for this process. (either <determinable> is not set or there is an application without a status)
                ' mainText is filled only for Error and Warning rules. A rule of any other type
                ' gets a row whose text is empty.
                If currentRule.Type = "Error" Then  'If rule is of type Error
                    'It was raised when it should not. Therefore we add some information in the rule states.
                    mainText = "|<b>" & My.Resources.rulChkRule & " " & currentRule.ID.ToString & "</b> " & My.Resources.rulChkAtProcess & " <b>" &
                               templateFlexGridRow.ProcessAcr & templateFlexGridRow.ElementID & ":</b><br>" & currentRule.NameX     'The main text
                End If
                If currentRule.Type = "Warning" Then    'If rule is of Type Warning
                    'It was raised when it should not. Therefore we add some information in the rule states.
                    mainText = "|<b>" & My.Resources.rulChkRecommendation & " " & currentRule.ID.ToString & "</b> " & My.Resources.rulChkAtProcess & " <b>" &
                               templateFlexGridRow.ProcessAcr & templateFlexGridRow.ElementID & ":</b><br>" & currentRule.NameX     'The main text
                End If
                itemVisible = True
                status = ""
                ' Every application at this process is counted, so two matching applications add
                ' two counts. Only the last one decides the status written to the grid. With no
                ' match, status stays empty and nothing is counted.
                For Each application In currentRule.AppliedAtList
                    If application.ProcessID = fullCurrentProcess.ProcessId Then
                        If application.Ignored = "1" Then
                            AddViolation("Ignored", currentRule.ID, MainWindowModule.AssessmentTool.getProcessNameForProcessId(application.ProcessID, False))
                            AmountOfIgnores += 1
                            status = "ignored"
                        Else
                            status = "na"
                            AmountOfNotApplicable += 1
                        End If
                    End If
                Next
                ' This row limit applies only to not-applicable rows. Error and Warning rows are
                ' always added, so the grid can grow past 500 through them.
                If MainWindow.flexgridAllRules.Rows.Count < 500 Then
                    MainWindow.flexgridAllRules.AddItem(mainText)
                    ' Rows.Count - 1 is the row AddItem just appended. Column 0 holds the icon,
                    ' and column 2 holds the status string that other code can read back.
                    MainWindow.flexgridAllRules.SetCellImage(MainWindow.flexgridAllRules.Rows.Count - 1, 0, ImageRuleNotApplicableIcon)
                    MainWindow.flexgridAllRules.Rows.Item(MainWindow.flexgridAllRules.Rows.Count - 1).Visible = itemVisible
                    MainWindow.flexgridAllRules(MainWindow.flexgridAllRules.Rows.Count - 1, 2) = status
                    ' Fills the shared template with this row's text and process before storing
                    ' it, so the right-click handling can find the rule and process from the row.
                    templateFlexGridRow.FlexGridContent = mainText
                    templateFlexGridRow.RelatedProcess = fullCurrentProcess
                    ' Replaces a missing process ID with an empty string, so code reading
                    ' RelatedProcess.ProcessId from a stored row gets a string rather than
                    ' Nothing.
                    If IsNothing(templateFlexGridRow.RelatedProcess.ProcessId) Then
                        templateFlexGridRow.RelatedProcess.ProcessId = ""
                    End If
                    MainWindow.flexgridAllRules.Rows.Item(MainWindow.flexgridAllRules.Rows.Count - 1).UserData = templateFlexGridRow
                    ' Entries are keyed by grid row index. The notes row that follows is not
                    ' recorded, so the stored indices skip every second row.
                    AP_FlexGridEntriesList.Add(MainWindow.flexgridAllRules.Rows.Count - 1, templateFlexGridRow)
                Else
                    rowAdded = False
                End If

            Case "Error"
                'Adds information for rule states as well as it checks the status of the rule. It can be raised and commented, raised and uncommented or not raised. It could also be indetermined.
                itemVisible = True
                status = ""
                ' Default icon, used when no application matches or when an application's Status
                ' is none of the three known values.
                imageToDisplay = ImageError
                For Each application In currentRule.AppliedAtList
                    If application.ProcessID = fullCurrentProcess.ProcessId Then
                        ' The label reads as a plain rule unless the automatic status is Raised,
                        ' which turns it into an error label.
                        ruleState = My.Resources.rulChkRule
                        ' The first pass chooses the icon from the automatic result. The second
                        ' pass, on UserStatus, may overwrite it with a manual decision. The
                        ' Determinable flag separates definite icons from indeterminate ones.
                        Select Case application.Status
                            Case RuleStatus.Indetermined.ToString
                                imageToDisplay = ImageRuleIndetermined
                            Case RuleStatus.Raised.ToString
                                ruleState = My.Resources.rulChkError
                                If Not String.IsNullOrEmpty(application.Comment) Then
                                    If currentRule.Determinable = "1" Then
                                        imageToDisplay = ImageErrorCommented
                                    Else
                                        imageToDisplay = ImageRuleIndeterminedErrorCommented
                                    End If
                                Else
                                    If currentRule.Determinable = "1" Then
                                        imageToDisplay = ImageError
                                    Else
                                        imageToDisplay = ImageRuleIndeterminedError
                                    End If
                                End If
                            Case RuleStatus.Satisfied.ToString
                                If Not String.IsNullOrEmpty(application.Comment) Then
                                    If currentRule.Determinable = "1" Then
                                        imageToDisplay = ImageRuleSatisfied
                                    Else
                                        ' For a satisfied rule that is not determinable, any user
                                        ' override is cleared before the second pass and the
                                        ' classification below. A user "Raised" on such an
                                        ' application is therefore dropped: the icon stays
                                        ' weak-satisfied and the rule counts as Satisfied.
                                        application.UserStatus = ""
                                        imageToDisplay = ImageRuleWeakSatisfied
                                    End If
                                Else
                                    If currentRule.Determinable = "1" Then
                                        imageToDisplay = ImageRuleSatisfied
                                    Else
                                        application.UserStatus = ""
                                        imageToDisplay = ImageRuleWeakSatisfied
                                    End If
                                End If
                        End Select
                        ' A user decision takes precedence over the automatic icon. An empty or
                        ' unknown UserStatus matches no case and keeps the icon chosen above. Here
                        ' UserStatus is compared with RuleStatus names in the second and third
                        ' cases.
                        Select Case application.UserStatus
                            Case RuleUserStatus.Indetermined.ToString
                                imageToDisplay = ImageRuleIndetermined

                            Case RuleStatus.Raised.ToString
                                ruleState = My.Resources.rulChkError
                                If Not String.IsNullOrEmpty(application.Comment) Then
                                    imageToDisplay = ImageRuleIndeterminedErrorCommented
                                Else
                                    imageToDisplay = ImageRuleIndeterminedError
                                End If
                            Case RuleStatus.Satisfied.ToString
                                If Not String.IsNullOrEmpty(application.Comment) Then
                                    imageToDisplay = ImageRuleIndeterminedSatisfiedCommented
                                Else
                                    imageToDisplay = ImageRuleIndeterminedSatisfied
                                End If
                        End Select
                        ' Ignored wins over every status: the application is recorded as ignored
                        ' with its process name and is not counted as an error, warning or
                        ' satisfied.
                        If application.Ignored = "1" Then
                            AddViolation("Ignored", currentRule.ID, MainWindowModule.AssessmentTool.getProcessNameForProcessId(application.ProcessID, False))
                            AmountOfIgnores += 1
                            status = "ignored"
                        Else
                            ' The outcome combines both statuses, and a set UserStatus always
                            ' decides. When UserStatus is empty or unknown, the automatic Status
                            ' is used. For example, Raised with empty UserStatus counts one error,
                            ' and Satisfied with UserStatus Raised also counts one error.
                            Select Case application.Status
                                Case RuleStatus.Indetermined.ToString
                                    Select Case application.UserStatus
                                        Case RuleUserStatus.Indetermined.ToString
                                            AddViolation("Indetermined", currentRule.ID)
                                            AmountOfIndetermined += 1
                                            status = RuleStatus.Indetermined.ToString
                                        Case RuleUserStatus.Raised.ToString
                                            AddViolation("Error", currentRule.ID)
                                            AmountOfErrors += 1
                                            status = "Error"
                                        Case RuleUserStatus.Satisfied.ToString
                                            AddViolation("Satisfied", currentRule.ID)
                                            AmountOfSatisfied += 1
                                            status = RuleStatus.Satisfied.ToString
                                        ' Automatic indeterminate with no user decision stays
                                        ' indeterminate.
                                        Case Else
                                            AddViolation("Indetermined", currentRule.ID)
                                            AmountOfIndetermined += 1
                                            status = RuleStatus.Indetermined.ToString
                                    End Select
                                Case RuleStatus.Raised.ToString
                                    Select Case application.UserStatus
                                        Case RuleUserStatus.Indetermined.ToString
                                            AddViolation("Indetermined", currentRule.ID)
                                            AmountOfIndetermined += 1
                                            status = RuleStatus.Indetermined.ToString
                                        Case RuleUserStatus.Raised.ToString
                                            AddViolation("Error", currentRule.ID)
                                            AmountOfErrors += 1
                                            status = "Error"
                                        Case RuleUserStatus.Satisfied.ToString
                                            AddViolation("Satisfied", currentRule.ID)
                                            AmountOfSatisfied += 1
                                            status = RuleStatus.Satisfied.ToString
                                        ' Automatic raised with no user decision counts as an
                                        ' error.
                                        Case Else
                                            AddViolation("Error", currentRule.ID)
                                            AmountOfErrors += 1
                                            status = "Error"
                                    End Select
                                Case RuleStatus.Satisfied.ToString
                                    Select Case application.UserStatus
                                        Case RuleUserStatus.Indetermined.ToString
                                            AddViolation("Indetermined", currentRule.ID)
                                            AmountOfIndetermined += 1
                                            status = RuleStatus.Indetermined.ToString
                                        Case RuleUserStatus.Raised.ToString
                                            AddViolation("Error", currentRule.ID)
                                            AmountOfErrors += 1
                                            status = "Error"
                                        Case RuleUserStatus.Satisfied.ToString
                                            AddViolation("Satisfied", currentRule.ID)
                                            AmountOfSatisfied += 1
                                            status = RuleStatus.Satisfied.ToString
                                        ' Automatic satisfied with no user decision counts as
                                        ' satisfied.
                                        Case Else
                                            AddViolation("Satisfied", currentRule.ID)
                                            AmountOfSatisfied += 1
                                            status = RuleStatus.Satisfied.ToString
                                    End Select
                            End Select
                        End If
                    End If
                Next
                ' The header is built after the loop so it uses the label chosen from the last
                ' matching application. For example, a raised rule with ID 12 reads as error
                ' label, "12", the at-process text, then process acronym and element ID in bold,
                ' then the rule name.
                mainText = "|<b>" & ruleState & " " & currentRule.ID.ToString & "</b> " & My.Resources.rulChkAtProcess & " <b>" &
                   templateFlexGridRow.ProcessAcr & templateFlexGridRow.ElementID & ":</b><br>" & currentRule.NameX
                ' Unlike the not-applicable case, this row is added with no row limit.
                MainWindow.flexgridAllRules.AddItem(mainText)
                MainWindow.flexgridAllRules.Rows.Item(MainWindow.flexgridAllRules.Rows.Count - 1).Visible = itemVisible
                MainWindow.flexgridAllRules.SetCellImage(MainWindow.flexgridAllRules.Rows.Count - 1, 0, imageToDisplay)
                MainWindow.flexgridAllRules(MainWindow.flexgridAllRules.Rows.Count - 1, 2) = status
                'This is some required information for the right-click menu
                templateFlexGridRow.FlexGridContent = mainText
                templateFlexGridRow.RelatedProcess = fullCurrentProcess
                If IsNothing(templateFlexGridRow.RelatedProcess.ProcessId) Then
                    templateFlexGridRow.RelatedProcess.ProcessId = ""
                End If
                MainWindow.flexgridAllRules.Rows.Item(MainWindow.flexgridAllRules.Rows.Count - 1).UserData = templateFlexGridRow
                AP_FlexGridEntriesList.Add(MainWindow.flexgridAllRules.Rows.Count - 1, templateFlexGridRow)
                ' Only rows that ended as errors are collected for the clipboard. Ignored,
                ' satisfied and indeterminate rows are left out.
                If status = "Error" Then AP_ClipboardEntriesList.Add(MainWindow.flexgridAllRules.Rows.Count - 1, templateFlexGridRow)


            Case "Warning"
                'Same as above for type error
                itemVisible = True
                status = ""
                ' Mirrors the Error case, with recommendation and warning labels, warning icons
                ' and the Warning counter in place of the error ones.
                imageToDisplay = ImageWarning

                For Each application In currentRule.AppliedAtList
                    If application.ProcessID = fullCurrentProcess.ProcessId Then
                        ruleState = My.Resources.rulChkRecommendation
                        Select Case application.Status
                            Case RuleStatus.Indetermined.ToString
                                imageToDisplay = ImageRuleIndetermined
                            Case RuleStatus.Raised.ToString
                                ruleState = My.Resources.rulChkWarning
                                If Not String.IsNullOrEmpty(application.Comment) Then
                                    If currentRule.Determinable = "1" Then
                                        imageToDisplay = ImageWarningCommented
                                    Else
                                        imageToDisplay = ImageRuleIndeterminedWarningCommented
                                    End If
                                Else
                                    If currentRule.Determinable = "1" Then
                                        imageToDisplay = ImageWarning
                                    Else
                                        imageToDisplay = ImageRuleIndeterminedWarning
                                    End If
                                End If
                            Case RuleStatus.Satisfied.ToString
                                If Not String.IsNullOrEmpty(application.Comment) Then
                                    If currentRule.Determinable = "1" Then
                                        imageToDisplay = ImageRuleSatisfied
                                    Else
                                        ' As in the Error case, a satisfied but non-determinable
                                        ' application loses its user status here. It is then shown
                                        ' weak-satisfied and counted as Satisfied, even if the
                                        ' user had marked it raised.
                                        application.UserStatus = ""
                                        imageToDisplay = ImageRuleWeakSatisfied
                                    End If
                                Else
                                    If currentRule.Determinable = "1" Then
                                        imageToDisplay = ImageRuleSatisfied
                                    Else
                                        application.UserStatus = ""
                                        imageToDisplay = ImageRuleWeakSatisfied
                                    End If
                                End If
                        End Select
                        ' The user decision overrides the automatic icon. An empty UserStatus
                        ' leaves the icon from the first pass.
                        Select Case application.UserStatus
                            Case RuleUserStatus.Indetermined.ToString
                                imageToDisplay = ImageRuleIndetermined
                            Case RuleStatus.Raised.ToString
                                ruleState = My.Resources.rulChkWarning
                                If Not String.IsNullOrEmpty(application.Comment) Then
                                    imageToDisplay = ImageRuleIndeterminedWarningCommented
                                Else
                                    imageToDisplay = ImageRuleIndeterminedWarning
                                End If
                            Case RuleStatus.Satisfied.ToString
                                If Not String.IsNullOrEmpty(application.Comment) Then
                                    imageToDisplay = ImageRuleIndeterminedSatisfiedCommented
                                Else
                                    imageToDisplay = ImageRuleIndeterminedSatisfied
                                End If
                        End Select
                        If application.Ignored = "1" Then
                            AddViolation("Ignored", currentRule.ID, MainWindowModule.AssessmentTool.getProcessNameForProcessId(application.ProcessID, False))
                            AmountOfIgnores += 1
                            status = "ignored"
                        Else
                            ' Same combination table as for errors. A set UserStatus decides, and
                            ' otherwise the automatic Status does, with Raised counting toward
                            ' AmountOfWarnings.
                            Select Case application.Status
                                Case RuleStatus.Indetermined.ToString
                                    Select Case application.UserStatus
                                        Case RuleUserStatus.Indetermined.ToString
                                            AddViolation("Indetermined", currentRule.ID)
                                            AmountOfIndetermined += 1
                                            status = RuleStatus.Indetermined.ToString
                                        Case RuleUserStatus.Raised.ToString
                                            AddViolation("Warning", currentRule.ID)
                                            AmountOfWarnings += 1
                                            status = "Warning"
                                        Case RuleUserStatus.Satisfied.ToString
                                            AddViolation("Satisfied", currentRule.ID)
                                            AmountOfSatisfied += 1
                                            status = RuleStatus.Satisfied.ToString
                                        Case Else
                                            AddViolation("Indetermined", currentRule.ID)
                                            AmountOfIndetermined += 1
                                            status = RuleStatus.Indetermined.ToString
                                    End Select
                                Case RuleStatus.Raised.ToString
                                    Select Case application.UserStatus
                                        Case RuleUserStatus.Indetermined.ToString
                                            AddViolation("Indetermined", currentRule.ID)
                                            AmountOfIndetermined += 1
                                            status = RuleStatus.Indetermined.ToString
                                        Case RuleUserStatus.Raised.ToString
                                            AddViolation("Warning", currentRule.ID)
                                            AmountOfWarnings += 1
                                            status = "Warning"
                                        Case RuleUserStatus.Satisfied.ToString
                                            AddViolation("Satisfied", currentRule.ID)
                                            AmountOfSatisfied += 1
                                            status = RuleStatus.Satisfied.ToString
                                        ' Automatic raised with no user decision counts as a
                                        ' warning.
                                        Case Else
                                            AddViolation("Warning", currentRule.ID)
                                            AmountOfWarnings += 1
                                            status = "Warning"
                                    End Select
                                Case RuleStatus.Satisfied.ToString
                                    Select Case application.UserStatus
                                        Case RuleUserStatus.Indetermined.ToString
                                            AddViolation("Indetermined", currentRule.ID)
                                            AmountOfIndetermined += 1
                                            status = RuleStatus.Indetermined.ToString
                                        Case RuleUserStatus.Raised.ToString
                                            AddViolation("Warning", currentRule.ID)
                                            AmountOfWarnings += 1
                                            status = "Warning"
                                        Case RuleUserStatus.Satisfied.ToString
                                            AddViolation("Satisfied", currentRule.ID)
                                            AmountOfSatisfied += 1
                                            status = RuleStatus.Satisfied.ToString
                                        Case Else
                                            AddViolation("Satisfied", currentRule.ID)
                                            AmountOfSatisfied += 1
                                            status = RuleStatus.Satisfied.ToString
                                    End Select
                            End Select
                        End If
                    End If
                Next
                ' Built from the last matching application's label, in the same layout as error
                ' rows.
                mainText = "|<b>" & ruleState & " " & currentRule.ID.ToString & "</b> " & My.Resources.rulChkAtProcess & " <b>" &
                           templateFlexGridRow.ProcessAcr & templateFlexGridRow.ElementID & ":</b><br>" & currentRule.NameX
                MainWindow.flexgridAllRules.AddItem(mainText)
                MainWindow.flexgridAllRules.Rows.Item(MainWindow.flexgridAllRules.Rows.Count - 1).Visible = itemVisible
                MainWindow.flexgridAllRules.SetCellImage(MainWindow.flexgridAllRules.Rows.Count - 1, 0, imageToDisplay)
                MainWindow.flexgridAllRules(MainWindow.flexgridAllRules.Rows.Count - 1, 2) = status
                'This is some required information for the right-click menu
                templateFlexGridRow.FlexGridContent = mainText
                templateFlexGridRow.RelatedProcess = fullCurrentProcess
                If IsNothing(templateFlexGridRow.RelatedProcess.ProcessId) Then
                    templateFlexGridRow.RelatedProcess.ProcessId = ""
                End If
                MainWindow.flexgridAllRules.Rows.Item(MainWindow.flexgridAllRules.Rows.Count - 1).UserData = templateFlexGridRow
                AP_FlexGridEntriesList.Add(MainWindow.flexgridAllRules.Rows.Count - 1, templateFlexGridRow)
                ' Only rows that ended as warnings go to the clipboard list.
                If status = "Warning" Then AP_ClipboardEntriesList.Add(MainWindow.flexgridAllRules.Rows.Count - 1, templateFlexGridRow)

            Case "PassedAll"
                'Used when checking rules for a CheckSheet (not checkAll)
                If ShowWarnings Or ShowErrors Then
                    ' A single applicable rule always gets the no-violation text, whatever the
                    ' violation count. Otherwise the text uses RulesListViolated.Count.
                    If RulesApplicableInXml.Count = 1 Then
                        mainText = "|" & My.Resources.rulChkCheckingOf & " <b>1</b> " & My.Resources.rulChkRulesAtProcess & " " &
                                   templateFlexGridRow.ProcessAcr & " " & My.Resources.rulChkCompleteNoViolation
                    Else
                        ' Exactly one violation gets its own wording. Any other count, including
                        ' zero, uses the numbered form. For example, 7 rules with 2 violated gives
                        ' "Checking of 7 rules at process ABC complete, 2 violations found".
                        If RulesListViolated.Count = 1 Then
                            mainText = "|" & My.Resources.rulChkCheckingOf & " <b>" & RulesApplicableInXml.Count.ToString & "</b> " &
                                       My.Resources.rulChkRulesAtProcess & " <b>" & templateFlexGridRow.ProcessAcr & "</b> " & My.Resources.rulChkCompleteOneViolation
                        Else
                            mainText = "|" & My.Resources.rulChkCheckingOf & " <b>" & RulesApplicableInXml.Count.ToString & "</b> " &
                                       My.Resources.rulChkRulesAtProcess & " <b>" & templateFlexGridRow.ProcessAcr & "</b> " & My.Resources.rulChkComplete &
                                       "<b>" & RulesListViolated.Count.ToString & "</b> " & My.Resources.rulChkCompleteViolationsFound
                        End If
                    End If
                    MainWindow.flexgridAllRules.AddItem(mainText)
                    MainWindow.flexgridAllRules.SetCellImage(MainWindow.flexgridAllRules.Rows.Count - 1, 0, ImageAllRulesPassed)
                    templateFlexGridRow.FlexGridContent = mainText

                    ' UserData here is a marker string rather than the template row, so code
                    ' reading UserData can tell summary rows from rule rows.
                    MainWindow.flexgridAllRules.Rows.Item(MainWindow.flexgridAllRules.Rows.Count - 1).UserData = "PassedAll"
                    AP_FlexGridEntriesList.Add(MainWindow.flexgridAllRules.Rows.Count - 1, templateFlexGridRow)
                    AP_ClipboardEntriesList.Add(MainWindow.flexgridAllRules.Rows.Count - 1, templateFlexGridRow)
                End If
                ' Summary rows never get a notes row.
                rowAdded = False

            Case "PassedAllCheckAllProcesses"
                'Used when flagging CheckAll (Apply for all processes)
                If ShowWarnings Or ShowErrors Then
                    ' Only errors and warnings counted by earlier calls make up the violation
                    ' total. Ignored and indeterminate results are not included.
                    If RulesApplicableForAllProcesses = 1 Then
                        If MainWindowModule.AssessmentTool.AllProcessesToAssess.Count = 1 Then
                            mainText = "|" & My.Resources.rulChkCheckingOf & " <b>1</b> " & My.Resources.rulChkRulesAt &
                                       " <b>" & MainWindowModule.AssessmentTool.AllProcessesToAssess.Count.ToString & My.Resources.rulChkCompleteOneNoViolation
                        Else
                            mainText = "|" & My.Resources.rulChkCheckingOf & " <b>1</b> " & My.Resources.rulChkRulesAt &
                                       " <b>" & MainWindowModule.AssessmentTool.AllProcessesToAssess.Count.ToString & My.Resources.rulChkCompleteSeveralNoViolation
                        End If
                    Else
                        If MainWindowModule.AssessmentTool.AllProcessesToAssess.Count = 1 Then
                            ' For example, with AmountOfErrors 2 and AmountOfWarnings 1 the total
                            ' is 3, so the numbered wording is used with 3 as the count.
                            If AmountOfErrors + AmountOfWarnings = 1 Then
                                mainText = "|" & My.Resources.rulChkCheckingOf & " <b>" & RulesApplicableForAllProcesses.ToString & "</b> " &
                                           My.Resources.rulChkRulesAt & " <b>1</b> " & My.Resources.rulChkProcess & " " & My.Resources.rulChkCompleteOneViolation
                            Else
                                mainText = "|" & My.Resources.rulChkCheckingOf & " <b>" & RulesApplicableForAllProcesses.ToString & "</b> " &
                                           My.Resources.rulChkRulesAt & " <b>1</b> " & My.Resources.rulChkProcess & " " & My.Resources.rulChkComplete &
                                           " <b>" & (AmountOfErrors + AmountOfWarnings).ToString & "</b> " & My.Resources.rulChkCompleteViolationsFound
                            End If
                        Else
                            ' The same split between one violation and several, with the actual
                            ' number of processes assessed in the text.
                            If AmountOfErrors + AmountOfWarnings = 1 Then
                                mainText = "|" & My.Resources.rulChkCheckingOf & " <b>" & RulesApplicableForAllProcesses.ToString & "</b> " &
                                           My.Resources.rulChkRulesAt & " <b>" & MainWindowModule.AssessmentTool.AllProcessesToAssess.Count.ToString & "</b> " &
                                           My.Resources.rulChkProcesses & " " & My.Resources.rulChkCompleteOneViolation
                            Else
                                mainText = "|" & My.Resources.rulChkCheckingOf & " <b>" & RulesApplicableForAllProcesses.ToString & "</b> " &
                                           My.Resources.rulChkRulesAt & " <b>" & MainWindowModule.AssessmentTool.AllProcessesToAssess.Count.ToString & "</b> " &
                                           My.Resources.rulChkProcesses & " " & My.Resources.rulChkComplete & " <b>" & (AmountOfErrors + AmountOfWarnings).ToString &
                                           "</b> " & My.Resources.rulChkCompleteViolationsFound
                            End If
                        End If
                    End If
                    MainWindow.flexgridAllRules.AddItem(mainText)
                    MainWindow.flexgridAllRules.SetCellImage(MainWindow.flexgridAllRules.Rows.Count - 1, 0, ImageAllRulesPassed)
                    templateFlexGridRow.FlexGridContent = mainText
                    ' A marker string again, so this row is not mistaken for a rule row when its
                    ' UserData is read.
                    MainWindow.flexgridAllRules.Rows.Item(MainWindow.flexgridAllRules.Rows.Count - 1).UserData = "PassedAllCheckAllProcesses"
                    AP_FlexGridEntriesList.Add(MainWindow.flexgridAllRules.Rows.Count - 1, templateFlexGridRow)
                    AP_ClipboardEntriesList.Add(MainWindow.flexgridAllRules.Rows.Count - 1, templateFlexGridRow)
                End If
                ' Cleared whether or not a summary row was added, so no notes row follows.
                rowAdded = False

        End Select

        'If there is a comment, add it to the list. Check if the item before it was visible or not and set it the same so the user sees the comment in the right place.
        If rowAdded Then
            ' The notes row puts the notes label, the comment and the rule ID in separate columns.
            ' It is added even when the comment is empty, so each rule row is followed by exactly
            ' one notes row.
            MainWindow.flexgridAllRules.AddItem(My.Resources.notes & ": |" & comment & "|" & currentRule.ID)
            ' The row before the notes row is the rule row just added, so a hidden rule row also
            ' hides its notes row.
            MainWindow.flexgridAllRules.Rows.Item(MainWindow.flexgridAllRules.Rows.Count - 1).Visible = MainWindow.flexgridAllRules.Rows.Item(MainWindow.flexgridAllRules.Rows.Count - 2).IsVisible
        End If
    End Sub
End Module
End Namespace
