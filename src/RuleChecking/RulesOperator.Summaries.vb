' Turns the module's rule-check results into text for the rule-details grid and for exports.
' GetDictionaryString reads one shared count dictionary or entry list, chosen by a key string, and
' joins it into a list with optional "(Nx)" repeat counts, or strips tags from grid and clipboard
' entry texts. AddflexgridRuleDetailsListEntry chooses a summary mode, sets the shared
' tempPercentage fields, builds tagged text from those lists and appends two rows to
' MainWindow.flexgridRuleDetails, each with an image in column 0. The dictionaries, lists and
' strings it reads must already be filled by the rule check before either method is called.
Imports System.Text.RegularExpressions

Namespace RuleChecking
Partial Public Module RulesOperator

#Region "Additional needed methods"
    ''' <summary>
    ''' Returns one comma-separated list built from the module dictionary that type names, such as
    ''' "Error", "Warning" or "AP_Errors". A key gets a "(Nx)" suffix only when its count is above 1
    ''' and includeAmountInBrackets is True. For example, Error entries {R1:1, R2:3} with True give
    ''' "R1, R2 (3x)", and with False give "R1, R2". A type that matches no case returns "".
    ''' </summary>
    Private Function GetDictionaryString(type As String, includeAmountInBrackets As Boolean) As String
        GetDictionaryString = ""

        Dim resultDescription As String = ""

        Select Case type
            Case "Error"
                For Each entry In ListAmountofErrors
                    ' A count of 1 never shows "(1x)"; with the flag False, no count is ever
                    ' shown.
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key & ", "
                    End If
                Next
            Case "Warning"
                For Each entry In ListAmountofWarnings
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key & ", "
                    End If
                Next
            Case "Ignored"
                For Each entry In ListAmountofIgnores
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        ' Ignored keys are pairs printed as Item1/Item2, so a key ("A","B") seen
                        ' twice gives "A/B (2x), ".
                        resultDescription = resultDescription & entry.Key.Item1 & "/" & entry.Key.Item2 & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key.Item1 & "/" & entry.Key.Item2 & ", "
                    End If
                Next
            Case "Indetermined"
                For Each entry In ListAmountofIndetermined
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key & ", "
                    End If
                Next
            Case "AP_Ignored"
                ' Uses the same pair format as "Ignored", but reads the AP_ dictionary.
                For Each entry In AP_ListAmountofIgnored
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key.Item1 & "/" & entry.Key.Item2 & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key.Item1 & "/" & entry.Key.Item2 & ", "
                    End If
                Next
            Case "AP_Indetermined"
                For Each entry In AP_ListAmountofIndetermined
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key & ", "
                    End If
                Next
            Case "AP_CheckedAndPassed"
                For Each entry In AP_RulesPassedList
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key & ", "
                    End If
                Next
            Case "AP_NotApplicable"
                For Each entry In AP_RulesNotApplicableInXml
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key & ", "
                    End If
                Next
            Case "AP_Applicable"
                For Each entry In AP_RulesApplicableList
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key & ", "
                    End If
                Next
            Case "AP_Errors"
                For Each entry In AP_ListAmountofErrors
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key & ", "
                    End If
                Next
            Case "AP_Warnings"
                For Each entry In AP_ListAmountofWarnings
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key & ", "
                    End If
                Next
            Case "AP_ProcessesWithRules"
                ' With no processes the result is "", so a singular or plural prefix never stands
                ' alone with nothing after it.
                If AP_ListOfProcessesWithRules.Count = 0 Then
                    Return ""
                End If

                ' Picks the singular prefix for exactly one process and the plural one otherwise.
                ' The prefix stays in front of the list, so one entry "P1" gives " " &
                ' rulChkAtProcess & " P1" after the final trim.
                Select Case AP_ListOfProcessesWithRules.Count
                    Case 1
                        resultDescription = " " & My.Resources.rulChkAtProcess & " "
                    Case Else
                        resultDescription = " " & My.Resources.rulChkAtProcesses & " "
                End Select

                For Each entry In AP_ListOfProcessesWithRules
                    If entry.Value > 1 And includeAmountInBrackets = True Then
                        resultDescription = resultDescription & entry.Key & " (" & entry.Value.ToString & "x), "
                    Else
                        resultDescription = resultDescription & entry.Key & ", "
                    End If
                Next
            Case "AP_FlexGridEntries"
                ' Each entry contributes the part after its first '|', with every tag removed by
                ' the lazy pattern "<.*?>". For example, "|<b>R1</b> text|x" gives "R1 text". Each
                ' FlexGridContent must contain a '|'. When no rule was violated, nothing is added
                ' and the empty string reaches the final trim unchanged.
                If AP_RulesViolatedList.Count > 0 Then

                    'add rule entries with respective description (according severity) to export file
                    For Each entry In AP_FlexGridEntriesList
                        resultDescription &= Regex.Replace(entry.Value.FlexGridContent.Split("|"c)(1), "<.*?>", "") & vbCrLf
                    Next

                    ' Returns here so the final trim is skipped, which keeps the trailing vbCrLf
                    ' on the last line.
                    Return resultDescription
                End If
            Case "AP_ClipboardEntries"
                If AP_RulesViolatedList.Count > 0 Then

                    ' Same extraction as the grid entries, but it reads the clipboard entry list.
                    ' It still depends on AP_RulesViolatedList being non-empty.
                    For Each entry In AP_ClipboardEntriesList
                        resultDescription &= Regex.Replace(entry.Value.FlexGridContent.Split("|"c)(1), "<.*?>", "") & vbCrLf

                    Next

                    Return resultDescription
                End If
        End Select

        ' Cuts the trailing ", " that every list case leaves behind, so "R1, R2, " becomes "R1,
        ' R2". A string of zero or one character is returned as it is.
        If resultDescription.Length > 1 Then
            Return resultDescription.Substring(0, resultDescription.Length - 2)
        Else
            Return resultDescription
        End If
    End Function

#End Region

#Region "Functions for FlexGrid"

    ''' <summary>
    ''' Appends two rows to the rule-details grid for the chosen mode: first the passed rules, then
    ''' the rest. Each row's text begins with "|", and the row is tagged with an image in column 0
    ''' through Rows.Count - 1, the row AddItem just added. The single-process modes read the
    ''' current process's lists, and the all-process modes read the AP_ and AllRulesCheck data, so
    ''' those must be filled beforehand.
    ''' </summary>
    Public Sub AddflexgridRuleDetailsListEntry(userdatarow As String)

        '** possible values for "userdatarow" are:
        '** "PassedAll": RULE CHECK for selected process (shows percentage of passed/violated rules and also gives a short list of passed and not applicable rules
        '** "ShowSummarySingleProcess": after a file has been loaded, or New Rule Check has been clicked --> current selected process has been checked by rules
        '** "PassedAllCheckAllProcesses": ALL PROCESSES (BUT NOT BASICsoftware): passed/violated list gets shown. Values get shown for all processes
        '** "ShowSummaryAllProcesses":  Show summary for all processes.

        Dim tempResultText As String

        ' An unknown userdatarow adds no rows, but the row-height update below still runs.
        Select Case userdatarow

#Region "Passed 'Selected Process'"
            Case "PassedAll"
                'RULE CHECK for selected process (shows percentage of passed/violated rules and also gives a short list of passed and not applicable rules

                tempPercentageValueCheckedandPassed = 0
                tempPercentageValueError = 0
                tempPercentageValueWarning = 0
                tempPercentageValueNotApplicable = 0
                tempPercentageValueIgnored = 0
                tempPercentageValueIndetermined = 0

                ' The percentages stay at 0 when the process has no rules, which avoids a division
                ' by zero and clears values left from an earlier call. Each value is 100 times a
                ' dictionary's entry count over the rule count, so a rule that failed twice still
                ' counts once. For example, 3 error keys out of 20 rules give 15, shown as "15.0".
                If (RulesForCurrentProcess.Count > 0) Then
                    ' calculate values
                    tempPercentageValueCheckedandPassed = 100.0F * (RulesListPassed.Count) / RulesForCurrentProcess.Count
                    tempPercentageValueError = 100.0F * (ListAmountofErrors.Count) / RulesForCurrentProcess.Count
                    tempPercentageValueWarning = 100.0F * (ListAmountofWarnings.Count) / RulesForCurrentProcess.Count
                    tempPercentageValueNotApplicable = 100.0F * (RulesNotApplicableInXml.Count) / RulesForCurrentProcess.Count
                    tempPercentageValueIgnored = 100.0F * (ListAmountofIgnores.Count) / RulesForCurrentProcess.Count
                    tempPercentageValueIndetermined = 100.0F * (ListAmountofIndetermined.Count) / RulesForCurrentProcess.Count
                End If

                'RULES PASSED (short list and number)
                If RulesListPassed.Count > 0 Then
                    ' The check uses the count of RulesListPassed, but the text comes from the
                    ' RulesPassedList string, whose last two characters (its trailing separator)
                    ' are removed. This relies on that string having at least two characters
                    ' whenever the list is non-empty.
                    tempResultText = "|<b>" & tempPercentageValueCheckedandPassed.ToString("0.0") & " % " & My.Resources.rulChkCheckedAndPassed & ":</b><br>" & RulesPassedList.Remove(RulesPassedList.Length - 2, 2)
                Else
                    ' With nothing passed, the row shows a plain "0 %" and a period instead of a
                    ' list.
                    tempResultText = "|<b>0 % " & My.Resources.rulChkCheckedAndPassed & "." & "<br>"
                End If

                MainWindow.flexgridRuleDetails.AddItem(tempResultText)
                MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleDetail)

                'NOT APPLICABLE RULES (short list and number)
                tempResultText = "|<b>" & tempPercentageValueNotApplicable.ToString("0.0") & " % " & My.Resources.rulChkNotApplicableRules & ":</b><br>" & RulesNotApplicableList
                ' The error, warning, undetermined and ignored sections each start after a blank
                ' line ("<br><br>") and list rule keys with their repeat counts.
                tempResultText = tempResultText & "<br><br><b>" & tempPercentageValueError.ToString("0.0") & " % " & My.Resources.rulChkWithErrorAtRules & ":</b><br>" & GetDictionaryString("Error", True)
                tempResultText = tempResultText & "<br><br><b>" & tempPercentageValueWarning.ToString("0.0") & " % " & My.Resources.rulChkWithWarningAtRecommendations & ":</b><br>" & GetDictionaryString("Warning", True)
                tempResultText = tempResultText & "</b><br><br><b>" & tempPercentageValueIndetermined.ToString("0.0") & " % " & My.Resources.notdetermined & ":</b><br>" & GetDictionaryString("Indetermined", True)
                tempResultText = tempResultText & "</b><br><br><b>" & tempPercentageValueIgnored.ToString("0.0") & " % " & My.Resources.ignored & ":</b><br>" & GetDictionaryString("Ignored", True) & "</b>"

                MainWindow.flexgridRuleDetails.AddItem(tempResultText)
                MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleNotApplicable)
#End Region

#Region "Show summary for a 'Single Process'"
            ' Builds the same two rows as "PassedAll", with two differences. The passed row is
            ' chosen by whether the RulesPassedList string is non-empty rather than by the list
            ' count, and error and warning percentages show two decimals.
            Case "ShowSummarySingleProcess"

                'after a file has been loaded, or New Rule Check has been clicked --> current selected process has been checked by rules

                tempPercentageValueCheckedandPassed = 0
                tempPercentageValueError = 0
                tempPercentageValueWarning = 0
                tempPercentageValueNotApplicable = 0
                tempPercentageValueIgnored = 0
                tempPercentageValueIndetermined = 0

                ' Same zero guard as in "PassedAll", so an empty rule set shows 0 for every
                ' percentage.
                If (RulesForCurrentProcess.Count > 0) Then
                    ' calculate values
                    tempPercentageValueCheckedandPassed = 100.0F * (RulesListPassed.Count) / RulesForCurrentProcess.Count
                    tempPercentageValueError = 100.0F * (ListAmountofErrors.Count) / RulesForCurrentProcess.Count
                    tempPercentageValueWarning = 100.0F * (ListAmountofWarnings.Count) / RulesForCurrentProcess.Count
                    tempPercentageValueNotApplicable = 100.0F * (RulesNotApplicableInXml.Count) / RulesForCurrentProcess.Count
                    tempPercentageValueIgnored = 100.0F * (ListAmountofIgnores.Count) / RulesForCurrentProcess.Count
                    tempPercentageValueIndetermined = 100.0F * (ListAmountofIndetermined.Count) / RulesForCurrentProcess.Count
                End If

                'RULES PASSED (short list and number)
                If String.IsNullOrEmpty(RulesPassedList) = False Then
                    tempResultText = "|<b>" & tempPercentageValueCheckedandPassed.ToString("0.0") & " % " & My.Resources.rulChkCheckedAndPassed & ":</b><br>" & RulesPassedList.Remove(RulesPassedList.Length - 2, 2)
                Else
                    tempResultText = "|<b>0 % " & My.Resources.rulChkCheckedAndPassed & "." & "<br>"
                End If
                MainWindow.flexgridRuleDetails.AddItem(tempResultText)
                MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleDetail)


                'NOT APPLICABLE RULES (short list and number)
                tempResultText = "|<b>" & tempPercentageValueNotApplicable.ToString("0.0") & " % " & My.Resources.rulChkNotApplicableRules & ":</b><br>" & RulesNotApplicableList
                ' Uses "0.00" here, so an error share of 1 rule out of 3 shows as "33.33" instead
                ' of "33.3".
                tempResultText = tempResultText & "<br><br><b>" & tempPercentageValueError.ToString("0.00") & " % " & My.Resources.rulChkWithErrorAtRules & ":</b><br>" & GetDictionaryString("Error", True)
                tempResultText = tempResultText & "<br><br><b>" & tempPercentageValueWarning.ToString("0.00") & " % " & My.Resources.rulChkWithWarningAtRecommendations & ":</b><br>" & GetDictionaryString("Warning", True)
                tempResultText = tempResultText & "</b><br><br><b>" & tempPercentageValueIndetermined.ToString("0.0") & " % " & My.Resources.notdetermined & ":</b><br>" & GetDictionaryString("Indetermined", True)
                tempResultText = tempResultText & "</b><br><br><b>" & tempPercentageValueIgnored.ToString("0.0") & " % " & My.Resources.ignored & ":</b><br>" & GetDictionaryString("Ignored", True) & "</b>"

                MainWindow.flexgridRuleDetails.AddItem(tempResultText)
                MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleNotApplicable)
#End Region

#Region "Passed 'all processes'"
            ' Shows absolute counts from the all-process totals rather than percentages, and each
            ' list drops its trailing two characters.
            Case "PassedAllCheckAllProcesses"

                'ALL PROCESSES (BUT NOT BASICsoftware): passed/violated list gets shown. Values get shown for all processes

                'RULES PASSED (short list and number)
                If String.IsNullOrEmpty(RulesPassedListAllRulesCheck) = False Then
                    ' The list ends inside the bold tag; when the string is empty, the row shows
                    ' only the heading and the count.
                    tempResultText = "|<b>" & My.Resources.rulChkCheckedAndPassedUCASE & " " & "(" & RulesAmountOfPassedForAllProcesses.ToString & "):<br>" & RulesPassedListAllRulesCheck.Remove(RulesPassedListAllRulesCheck.Length - 2, 2) & "</b>"
                Else
                    tempResultText = "|<b>" & My.Resources.rulChkCheckedAndPassedUCASE & " " & "(" & RulesAmountOfPassedForAllProcesses.ToString & "):<br>"
                End If
                MainWindow.flexgridRuleDetails.AddItem(tempResultText)
                MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleDetail)

                'NOT APPLICABLE RULES (short list and number)
                If String.IsNullOrEmpty(RulesNotApplicableListAllRulesCheck) = False Then
                    ' Same pattern for not-applicable rules: heading with count, then the trimmed
                    ' list, or just the heading when the string is empty.
                    tempResultText = "|<b>" & My.Resources.rulChkNotApplicableRulesAndRecommendationsUCASE & " " & "(" & RulesAmountOfNotApplicableForAllProcesses.ToString & "):<br>" & RulesNotApplicableListAllRulesCheck.Remove(RulesNotApplicableListAllRulesCheck.Length - 2, 2) & "</b>"

                Else
                    tempResultText = "|<b>" & My.Resources.rulChkNotApplicableRulesAndRecommendationsUCASE & " " & "(" & RulesAmountOfNotApplicableForAllProcesses.ToString & "):<br>"
                End If
                MainWindow.flexgridRuleDetails.AddItem(tempResultText)
                MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleNotApplicable)

#End Region
#Region "Show summary for 'all processes'"
            ' The percentages come from GetAPPercentages, and the lists come from the AP_
            ' dictionaries, each with "(Nx)" repeat counts.
            Case "ShowSummaryAllProcesses"

                'Show summary for all processes.

                tempPercentageValueCheckedandPassed = GetAPPercentages("CheckedAndPassed")
                tempPercentageValueError = GetAPPercentages("Errors")
                tempPercentageValueWarning = GetAPPercentages("Warnings")
                tempPercentageValueIgnored = GetAPPercentages("Ignored")
                tempPercentageValueNotApplicable = GetAPPercentages("NotApplicable")
                tempPercentageValueIndetermined = GetAPPercentages("Indetermined")

                'RULES PASSED (short list and number)
                If AP_RulesPassedList.Count > 0 Then
                    ' The passed list is built from AP_RulesPassedList through
                    ' GetDictionaryString, so it is already trimmed and no Remove is needed here.
                    tempResultText = "|<b>" & tempPercentageValueCheckedandPassed.ToString("0.0") & " % " & My.Resources.rulChkCheckedAndPassed & ":</b><br>" & GetDictionaryString("AP_CheckedAndPassed", True)
                Else
                    tempResultText = "|<b>0 % " & My.Resources.rulChkCheckedAndPassed & "." & "<br>"
                End If
                MainWindow.flexgridRuleDetails.AddItem(tempResultText)
                MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleDetail)


                'NOT APPLICABLE RULES (short list and number)
                tempResultText = "|<b>" & tempPercentageValueNotApplicable.ToString("0.0") & " % " & My.Resources.rulChkNotApplicableRulesAndRecommendations & ":</b><br>" & GetDictionaryString("AP_NotApplicable", True)
                ' Errors and warnings again use two decimals, matching the single-process summary.
                tempResultText = tempResultText & "<br><br><b>" & tempPercentageValueError.ToString("0.00") & " % " & My.Resources.rulChkWithErrorAtRules & ":</b><br>" & GetDictionaryString("AP_Errors", True)
                tempResultText = tempResultText & "<br><br><b>" & tempPercentageValueWarning.ToString("0.00") & " % " & My.Resources.rulChkWithWarningAtRecommendations & ":</b><br>" & GetDictionaryString("AP_Warnings", True)
                tempResultText = tempResultText & "</b><br><br><b>" & tempPercentageValueIndetermined.ToString("0.0") & " % " & My.Resources.notdetermined & ":</b><br>" & GetDictionaryString("AP_Indetermined", True)
                tempResultText = tempResultText & "</b><br><br><b>" & tempPercentageValueIgnored.ToString("0.0") & " % " & My.Resources.ignored & ":</b><br>" & GetDictionaryString("AP_Ignored", True) & "</b>"

                MainWindow.flexgridRuleDetails.AddItem(tempResultText)
                ' The second row gets the not-applicable image, like the second row of every other
                ' mode.
                MainWindow.flexgridRuleDetails.SetCellImage(MainWindow.flexgridRuleDetails.Rows.Count - 1, 0, ImageRuleNotApplicable)
#End Region
        End Select

        ' Runs after every mode, including an unmatched one, so the row heights match the rows
        ' added.
        MainWindow.flexgridRuleDetails_updateRowHeight()

    End Sub

#End Region
End Module
End Namespace
