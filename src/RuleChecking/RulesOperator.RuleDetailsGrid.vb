' Builds the detail rows of the rule-check grid for one selected rule and process, and changes
' that rule's per-process state from user actions. AddflexgridRuleDetailsListEntry stores the row
' it is given in currentlyDisplayedRuleCheckFlexGridRow. It then appends action rows for ignoring
' and raising, an optional info row, and a formatted details row with a status icon.
' ToggleIgnoreSelectedRule, SetIndeterminedRuleTo and getAdditionalInfoText act on that stored
' row, so until a row has been displayed they do nothing or return "".
' SetAllIndeterminableToSomething does not use the stored row; it walks every rule in
' RulesAvailableInXml.
Imports C1.Win.C1FlexGrid
Imports System.Reflection
Imports log4net

Namespace RuleChecking
Partial Public Module RulesOperator

#Region "Functions"

    ''' <summary>
    ''' Appends rows to the grid without clearing it first. Only AppliedAt entries whose ProcessID
    ''' matches the row's process are used. If several match, each one adds its own action rows, and
    ''' ErrorRecommendationText keeps the value from the last match.
    ''' </summary>
    Public Sub AddflexgridRuleDetailsListEntry(userdatarow As RuleCheckFlexGridRow)

        ' Height applied only to the action rows; the info row and details row keep the grid's
        ' default height.
        Dim rowHeight As Integer = 46
        ' Stays "" when no AppliedAt entry matches the process or the Type is neither "Error" nor
        ' "Warning", so the heading then shows only the rule ID.
        Dim ErrorRecommendationText As String = ""
        ' Save the Variables of the currently selected Rule for easier access

        currentlyDisplayedRuleCheckFlexGridRow = userdatarow

        ' Add Ignore Button

        For Each at In userdatarow.RelatedRule.AppliedAtList
            If at.ProcessID = userdatarow.RelatedProcess.ProcessId Then
                '  the attributes are related to the choosen process

                If at.Ignored = "0" Or at.Ignored = "" Then


                    ' Ignored "0" or "" both mean not ignored and offer the ignore action. Any
                    ' Type other than "Error" gets the recommendation wording.
                    If userdatarow.RelatedRule.Type = "Error" Then

                        MainWindow.flexgridRuleDetails.AddItem("|" & My.Resources.Resources.rulChkClickToIgnoreRule)
                    Else
                        MainWindow.flexgridRuleDetails.AddItem("|" & My.Resources.Resources.rulChkClickToIgnoreRec)

                    End If

                    ' After AddItem, Rows.Count - 1 is the index of the row just added; every
                    ' following Rows.Count - 1 call relies on this.
                    MainWindow.flexgridRuleDetails.Rows(MainWindow.flexgridRuleDetails.Rows.Count - 1).Height = rowHeight
                    MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageIgnored)
                    ' The string in column 0's user data identifies which action the row stands
                    ' for; the unignore row below uses the same tag, so the click toggles.
                    MainWindow.flexgridRuleDetails.SetUserData(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, "ignoreButton")


                ElseIf at.Ignored = "1" Then

                    If userdatarow.RelatedRule.Type = "Error" Then

                        MainWindow.flexgridRuleDetails.AddItem("|" & My.Resources.Resources.rulChkClickToUnIgnoreRule)
                    Else
                        MainWindow.flexgridRuleDetails.AddItem("|" & My.Resources.Resources.rulChkClickToUnIgnoreRec)

                    End If
                    MainWindow.flexgridRuleDetails.Rows(MainWindow.flexgridRuleDetails.Rows.Count - 1).Height = rowHeight

                    MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageNotIgnored)
                    MainWindow.flexgridRuleDetails.SetUserData(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, "ignoreButton")
                Else
                    ' Any other Ignored value still adds an action-height row, but with no text
                    ' and an empty tag, so no ignore action is offered.
                    MainWindow.flexgridRuleDetails.AddItem("")
                    MainWindow.flexgridRuleDetails.Rows(MainWindow.flexgridRuleDetails.Rows.Count - 1).Height = rowHeight
                    MainWindow.flexgridRuleDetails.SetUserData(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, "")
                End If

                'add more entries
                Select Case at.Status
                    ' Manual status buttons appear only when the automatic Status is Indetermined;
                    ' the Raised and Satisfied cases add nothing. Example: Error rule with
                    ' UserStatus "" adds "raise satisfied" and "raise error" rows; with UserStatus
                    ' Raised it adds "raise satisfied" and "back to indetermined".
                    Case RulesOperator.RuleStatus.Indetermined.ToString
                        If at.UserStatus <> RulesOperator.RuleStatus.Satisfied.ToString Then
                            MainWindow.flexgridRuleDetails.AddItem("|" & My.Resources.Resources.rulChkClickToRaiseSatisfied)
                            MainWindow.flexgridRuleDetails.Rows(MainWindow.flexgridRuleDetails.Rows.Count - 1).Height = rowHeight
                            MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleRaiseSatisfied)
                            MainWindow.flexgridRuleDetails.SetUserData(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, "raiseSatisfiedButton")
                        End If

                        If userdatarow.RelatedRule.Type = "Error" And at.UserStatus <> RulesOperator.RuleStatus.Raised.ToString Then
                            MainWindow.flexgridRuleDetails.AddItem("|" & My.Resources.Resources.rulChkClickToRaiseError)
                            MainWindow.flexgridRuleDetails.Rows(MainWindow.flexgridRuleDetails.Rows.Count - 1).Height = rowHeight
                            MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleRaiseError)
                            MainWindow.flexgridRuleDetails.SetUserData(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, "raiseErrorButton")
                        End If

                        ' Error and Warning are checked separately, so a rule of any other Type
                        ' gets no raise button, only the satisfied and reset ones.
                        If userdatarow.RelatedRule.Type = "Warning" And at.UserStatus <> RulesOperator.RuleStatus.Raised.ToString Then
                            MainWindow.flexgridRuleDetails.AddItem("|" & My.Resources.Resources.rulChkClickToRaiseWarning)
                            MainWindow.flexgridRuleDetails.Rows(MainWindow.flexgridRuleDetails.Rows.Count - 1).Height = rowHeight
                            MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleRaiseWarning)
                            MainWindow.flexgridRuleDetails.SetUserData(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, "raiseWarningButton")
                        End If

                        If at.UserStatus = RulesOperator.RuleStatus.Raised.ToString Or at.UserStatus = RulesOperator.RuleStatus.Satisfied.ToString Then
                            MainWindow.flexgridRuleDetails.AddItem("|" & My.Resources.Resources.rulChkClickToRaiseIndetermined)
                            MainWindow.flexgridRuleDetails.Rows(MainWindow.flexgridRuleDetails.Rows.Count - 1).Height = rowHeight
                            MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleRaiseIndetermined)
                            MainWindow.flexgridRuleDetails.SetUserData(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, "raiseIndeterminedButton")
                        End If

                    Case RulesOperator.RuleStatus.Raised.ToString

                    Case RulesOperator.RuleStatus.Satisfied.ToString

                End Select

                If userdatarow.RelatedRule.Type = "Error" Then
                    ' And binds tighter than Or, so this reads Status=Raised Or
                    ' (Status=Indetermined And UserStatus=Raised). Example: Indetermined with
                    ' UserStatus Raised gives the error label; Satisfied with UserStatus Raised
                    ' gives the rule label.
                    If at.Status = RulesOperator.RuleStatus.Raised.ToString Or at.Status = RulesOperator.RuleStatus.Indetermined.ToString And at.UserStatus = RulesOperator.RuleStatus.Raised.ToString Then
                        ErrorRecommendationText = My.Resources.rulChkError
                    Else
                        ErrorRecommendationText = My.Resources.rulChkRule
                    End If
                End If
                If userdatarow.RelatedRule.Type = "Warning" Then
                    If at.Status = RulesOperator.RuleStatus.Raised.ToString Or at.Status = RulesOperator.RuleStatus.Indetermined.ToString And at.UserStatus = RulesOperator.RuleStatus.Raised.ToString Then
                        ErrorRecommendationText = My.Resources.rulChkWarning
                    Else
                        ErrorRecommendationText = My.Resources.rulChkRecommendation
                    End If
                End If
            End If
        Next


        ' The info row is added only when the rule has additional information text; its tag
        ' matches the value getAdditionalInfoText serves.
        If userdatarow.RelatedRule.AdditionalInformationX() <> "" Then
            MainWindow.flexgridRuleDetails.AddItem("Info" & " | " & My.Resources.Resources.btnAddtionalInformation & " " & userdatarow.RelatedRule.ID)
            MainWindow.flexgridRuleDetails.SetUserData(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, "additionalInformationButton")
        End If


        ' display the Error or warning
        Select Case userdatarow.RelatedRule.Type
            Case "Error"
                ' The "|" separates the column 0 text from the text that follows it. The markup
                ' holds the heading with the error/rule label and ID, then process acronym and
                ' name. Attribute, object and base practice names are joined without separators,
                ' followed by rule name and explanation.
                Dim engineErrorText = "|<u>" & My.Resources.Resources.rulChkDetailsFor &
                                     " <b>" & ErrorRecommendationText & " " & userdatarow.RelatedRule.ID.ToString() & "</u>:</b><br>" &
                                     My.Resources.Resources.rulChkProcess & " <b>" &
                                      userdatarow.ProcessAcr & ":</b> " & userdatarow.ProcessName & "<br>" &
                                      userdatarow.ProcessAttributeName & userdatarow.ProcessAttributeObjectName &
                                      userdatarow.BasePracticeName & "<br>" & "<b>" & My.Resources.Resources.rulChkRule & "</b><br>" &
                                      userdatarow.RelatedRule.NameX() & "<br><br>" & "<b>" & My.Resources.Resources.rulChkExplanation & "</b><br>" &
                                      userdatarow.RelatedRule.ExplanationX()
                MainWindow.flexgridRuleDetails.AddItem(engineErrorText)

                ' Sets the icon on the details row just added. The not-applicable check runs after
                ' the comment check, so it overrides the commented or plain icon. With several
                ' matching entries, the last one decides.
                For Each at As AppliedAt In userdatarow.RelatedRule.AppliedAtList
                    If at.ProcessID = userdatarow.RelatedProcess.ProcessId Then
                        If at.Comment <> "" Then
                            MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageErrorCommented)
                        Else
                            MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageError)
                        End If

                        'Attribute is not applicable
                        If at.Applicable = "0" Then
                            MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleNotApplicableIcon)
                        End If
                    End If
                Next

            Case "Warning"
                ' Same layout as the error text, but headed with the recommendation label; a Type
                ' other than "Error" or "Warning" gets no details row at all.
                Dim engineWarningText = "|<u>" & My.Resources.Resources.rulChkDetailsFor &
                                        " <b>" & ErrorRecommendationText & " " & userdatarow.RelatedRule.ID.ToString() & ": </b></u><br>" &
                                        My.Resources.Resources.rulChkProcess & " <b>" &
                                        userdatarow.ProcessAcr & ":</b> " & userdatarow.ProcessName & "<br>" &
                                        userdatarow.ProcessAttributeName & userdatarow.ProcessAttributeObjectName &
                                        userdatarow.BasePracticeName & "<br>" & "<b>" & My.Resources.Resources.rulChkRecommendation & "</b><br>" &
                                        userdatarow.RelatedRule.NameX() & "<br><br>" & "<b>" & My.Resources.Resources.rulChkExplanation & "</b><br>" &
                                        userdatarow.RelatedRule.ExplanationX()


                MainWindow.flexgridRuleDetails.AddItem(engineWarningText)

                For Each at As AppliedAt In userdatarow.RelatedRule.AppliedAtList
                    If at.ProcessID = userdatarow.RelatedProcess.ProcessId Then
                        If at.Comment <> "" Then
                            MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageWarningCommented)
                        Else
                            MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageWarning)
                        End If
                        ' Applicable "0" replaces the warning icon, as in the error case.
                        If at.Applicable = "0" Then
                            MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleNotApplicableIcon)
                        End If
                    End If
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Flips Ignored on each AppliedAt entry of the displayed process: "" or "0" becomes "1", and
    ''' "1" becomes "0". Any other value is left unchanged. The grid is not rebuilt here.
    ''' </summary>
    Public Sub ToggleIgnoreSelectedRule()

        If Not IsNothing(currentlyDisplayedRuleCheckFlexGridRow) Then

            For Each at In currentlyDisplayedRuleCheckFlexGridRow.RelatedRule.AppliedAtList
                If at.ProcessID = currentlyDisplayedRuleCheckFlexGridRow.RelatedProcess.ProcessId Then
                    If at.Ignored = "" Or at.Ignored = "0" Then

                        at.Ignored = "1"

                    ElseIf at.Ignored = "1" Then

                        at.Ignored = "0"

                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes the given string into UserStatus for every entry of the displayed process, whatever
    ''' its automatic Status. The display logic compares UserStatus with RuleStatus names, so other
    ''' strings match none of those checks.
    ''' </summary>
    Public Sub SetIndeterminedRuleTo(userStatus As String)
        If Not IsNothing(currentlyDisplayedRuleCheckFlexGridRow) Then

            For Each at In currentlyDisplayedRuleCheckFlexGridRow.RelatedRule.AppliedAtList
                If at.ProcessID = currentlyDisplayedRuleCheckFlexGridRow.RelatedProcess.ProcessId Then

                    at.UserStatus = userStatus
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Bulk update over all loaded rules whose Determinable is "0" and whose Type equals ruletype.
    ''' UserStatus is stored as the name of the RuleUserStatus value, not as a number.
    ''' </summary>
    Public Sub SetAllIndeterminableToSomething(ruletype As String, userStatus As RuleUserStatus)

        For Each rule In RulesAvailableInXml

            ' only set to this status when the rule is indeterminable 
            If rule.Determinable = "0" And rule.Type = ruletype Then

                For Each at In rule.AppliedAtList
                    ' the rule is for a single process only, don't try to check it for all processes
                    If LastRuleCheckWasSingleProcess = True And at.ProcessID <> AssessmentTool.CurrentProcess.ProcessId Then
                        Continue For
                    End If

                    ' Only entries that are automatically Indetermined, not ignored, and
                    ' explicitly applicable ("1") are touched; an empty Applicable is skipped.
                    If at.Status = RulesOperator.RuleStatus.Indetermined.ToString And
                        at.Ignored <> "1" And
                        at.Applicable = "1" Then
                        ' Satisfied and Raised only fill a UserStatus that is "" or Indetermined,
                        ' so an earlier manual decision is kept. Example: Raised requested, entry
                        ' already Satisfied, so it stays Satisfied. Indetermined resets any other
                        ' value, so Satisfied becomes Indetermined.
                        If userStatus = RulesOperator.RuleUserStatus.Satisfied And (at.UserStatus = RulesOperator.RuleUserStatus.Indetermined.ToString Or at.UserStatus = "") Then
                            at.UserStatus = RulesOperator.RuleUserStatus.Satisfied.ToString
                        ElseIf userStatus = RulesOperator.RuleUserStatus.Raised And (at.UserStatus = RulesOperator.RuleUserStatus.Indetermined.ToString Or at.UserStatus = "") Then
                            at.UserStatus = RulesOperator.RuleUserStatus.Raised.ToString
                        ElseIf userStatus = RulesOperator.RuleUserStatus.Indetermined And at.UserStatus <> RulesOperator.RuleUserStatus.Indetermined.ToString Then
                            at.UserStatus = RulesOperator.RuleUserStatus.Indetermined.ToString
                        End If

                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns "" when no row has been displayed; otherwise it returns the displayed rule's
    ''' additional information text.
    ''' </summary>
    Public Function getAdditionalInfoText() As String
        Dim info As String = ""
        If Not IsNothing(currentlyDisplayedRuleCheckFlexGridRow) Then

            info = currentlyDisplayedRuleCheckFlexGridRow.RelatedRule.AdditionalInformationX()

        End If

        Return info

    End Function


#End Region

End Module

End Namespace
