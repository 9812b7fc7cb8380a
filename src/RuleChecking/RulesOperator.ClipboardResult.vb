' Turns the stored rule-check results into a formatted RTF report, and keeps the rule grid and the
' Ignored flags of application points in line with user settings. GetCheckResultForClipBoard
' appends the report text piece by piece to the shared RichTextBox tmpRTF and notes start and end
' offsets in pairs. It styles all those ranges only once the text is complete. GetRuleCheckResult
' builds each category section and records its gray and italic ranges in the shared
' descriptionstops and commentstops lists, offset by the box's current length, so its result must
' be appended right away. UpdateSpecificEnvironments sets the Ignored flags that
' GetRuleCheckResult filters on.
Imports Torrelio.QuestTool.Assessment

Namespace RuleChecking
Partial Public Module RulesOperator

#Region "Enumerations"

    Enum ElementCompareType                 'All element types in which rules can be found (e.g. IIC.Strength or PA2.1.1.Note).
        PA
        BP
        GP
        Strength
        Weakness
        Improve
        Note
        PANote
        BPNote
        GPNote
        Value
        Process
    End Enum

    Enum ElementfieldIDs
        BPNote
        NotePA
        GPNote
        NotRateable
        NotClear
        NotApplicable
        assessed
        assessedOrder
        LastChangedDate
        locked
        CLmax
        CLreached
        ratingPercentPractice
        RatingPercentP
        RatingGPs
        RatingBPs
        NoteWeakness
        NoteStrengths
        NoteNote
        NoteImprove
        NoteInputWP
        NoteOutputWP
    End Enum

    ''' <summary>
    ''' The member order matters: GetRuleCheckResult compares granularities with &gt;=, so each
    ''' later level writes everything the earlier ones do and more; reordering the members changes
    ''' what a report contains.
    ''' </summary>
    Enum ReportGranularity              'Defines the level of granularity 
        Name
        NameWithDescription
        NameWithDescriptionAndComment
    End Enum


    ''' <summary>
    ''' Each member has its own filter in GetRuleCheckResult and its own section in the clipboard
    ''' report.
    ''' </summary>
    Enum RuleCategory
        Warning             'warning when rule is raised
        [Error]             'error when rule is raised
        Indetermined        'Not all elements are set while checking
        Satisfied
        NotApplicable       'rule is not applicable at this specific application point
        IgnoredWithComment  'Comment is available but application point is ignored
    End Enum

    ''' <summary>
    ''' Member names are compared as text through ToString with the Status and UserStatus strings of
    ''' application points and with grid cells in UpdateVisibleRows, so renaming a member changes
    ''' which entries match.
    ''' </summary>
    Enum RuleStatus
        Indetermined
        Satisfied
        Raised
    End Enum
    Enum RuleUserStatus                     'contains user input
        Indetermined
        Satisfied
        Raised
    End Enum


#End Region

#Region "Private fields"

    'counts

#End Region

    ''' <summary>
    ''' Returns the report as RTF. The given font sets the base style and must be larger than 2
    ''' points, because the smaller and italic fonts are built 2 points smaller. With shortversion
    ''' True only the header and the six summary lines are written; otherwise one section per
    ''' category follows. tmpRTF and both stop lists are replaced at the start, which
    ''' GetRuleCheckResult relies on for its offsets.
    ''' </summary>
    Public Function GetCheckResultForClipBoard(font As Font, shortversion As Boolean) As String

        tmpRTF = New RichTextBox
        tmpRTF.Text = ""
        tmpRTF.Font = font

        Dim FontBold As New Font(font.FontFamily, font.Size + 5, FontStyle.Bold)
        Dim FontSmaller As New Font(font.FontFamily, font.Size - 2)
        Dim FontItalic As New Font(font.FontFamily, font.Size - 2, FontStyle.Italic)

        ' bolds and colors hold offsets in pairs, start then end, which the styling loops below
        ' read two at a time; every Add needs its partner, or those loops index past the end of
        ' the list.
        Dim bolds As New List(Of Integer)
        descriptionstops = New List(Of Integer)
        commentstops = New List(Of Integer)

        'Colors the start for each rule with a different color
        Dim result As String
        ' Six colors for six categories. A range takes the color at its pair index modulo 6, so
        ' the six summary lines (pairs 0 to 5) and the six section headings (pairs 6 to 11) share
        ' one color per category, from red for errors to light gray for ignored.
        Dim color_start_of_rule() As Color = {Color.Red, Color.Orange, Color.Purple, Color.Green, Color.DarkGray, Color.LightGray}
        Dim colors As New List(Of Integer)

        '--- Document header ---

        'Summary of checking operation
        bolds.Add(tmpRTF.TextLength)
        ' A count of exactly one takes the singular wording; zero and every other count take the
        ' plural.
        If AP_RulesApplicableList.Count = 1 Then tmpRTF.Text &= My.Resources.rulChkCheckingOf + " " + My.Resources.rulChk1Rule
        If AP_RulesApplicableList.Count <> 1 Then tmpRTF.Text &= My.Resources.rulChkCheckingOf + " " + AP_RulesApplicableList.Count.ToString + " " + My.Resources.rulChkRules
        bolds.Add(tmpRTF.TextLength)

        tmpRTF.Text &= GetDictionaryString("AP_ProcessesWithRules", False) + " " + My.Resources.rulChkCompleted + " "

        'Summary of checking results
        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= vbCrLf + vbCrLf + My.Resources.summary

        bolds.Add(tmpRTF.TextLength)

        ' Each color range spans the count, label and percentage of one summary line but not its
        ' description: the first pair ends after the errors "– ", and the second starts after the
        ' error description, so its text includes the line break.
        colors.Add(tmpRTF.TextLength)
        bolds.Add(tmpRTF.TextLength)
        ' Each count is the sum of the values in its tally collection. Percentages come from
        ' GetAPPercentages, keyed by category name, and are shown with two decimals for errors and
        ' warnings and one decimal for the rest.
        tmpRTF.Text &= vbCrLf + AP_ListAmountofErrors.Sum(Function(x) x.Value).ToString + " " + My.Resources.rulChkErrorsAndUCASE
        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= " (" + GetAPPercentages("Errors").ToString("0.00") + "%) – "
        colors.Add(tmpRTF.TextLength)
        tmpRTF.Text &= My.Resources.errordescr
        colors.Add(tmpRTF.TextLength)

        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= vbCrLf + AP_ListAmountofWarnings.Sum(Function(x) x.Value).ToString + " " + My.Resources.rulChkWarnings
        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= " (" + GetAPPercentages("Warnings").ToString("0.00") + "%) – "
        colors.Add(tmpRTF.TextLength)
        tmpRTF.Text &= My.Resources.warningdescr
        colors.Add(tmpRTF.TextLength)

        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= vbCrLf + AP_ListAmountofIndetermined.Sum(Function(x) x.Value).ToString + " " + My.Resources.notdetermined
        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= " (" + GetAPPercentages("Indetermined").ToString("0.0") + "%) – "
        colors.Add(tmpRTF.TextLength)
        tmpRTF.Text &= My.Resources.indetermineddescr
        colors.Add(tmpRTF.TextLength)

        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= vbCrLf + AP_RulesPassedList.Sum(Function(x) x.Value).ToString + " " + My.Resources.satisfied
        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= " (" + GetAPPercentages("CheckedAndPassed").ToString("0.0") + "%) – "
        colors.Add(tmpRTF.TextLength)
        tmpRTF.Text &= My.Resources.satisfieddescr
        colors.Add(tmpRTF.TextLength)

        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= vbCrLf + AP_RulesNotApplicableInXml.Sum(Function(x) x.Value).ToString + " " + My.Resources.notApplicable
        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= " (" + GetAPPercentages("NotApplicable").ToString("0.0") + "%) – "
        colors.Add(tmpRTF.TextLength)
        tmpRTF.Text &= My.Resources.notapplicabledescr
        colors.Add(tmpRTF.TextLength)

        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= vbCrLf + AP_ListAmountofIgnored.Sum(Function(x) x.Value).ToString + " " + My.Resources.ignored
        bolds.Add(tmpRTF.TextLength)
        tmpRTF.Text &= " (" + GetAPPercentages("Ignored").ToString("0.0") + "%) – "
        colors.Add(tmpRTF.TextLength)
        ' No color offset follows the ignored description, because the sixth pair already closed
        ' before it.
        tmpRTF.Text &= My.Resources.ignoreddescr + vbCrLf

        ' Each detailed section writes a bold, colored heading and then the text from
        ' GetRuleCheckResult. The stops that call records are only correct because its text is
        ' appended straight after it reads the box length.
        If shortversion = False Then

            '-- Errors ---

            bolds.Add(tmpRTF.TextLength)
            colors.Add(tmpRTF.TextLength)
            tmpRTF.Text &= vbCrLf + My.Resources.rulChkErrorsAndUCASE.ToUpper + ":" + vbCrLf
            bolds.Add(tmpRTF.TextLength)
            colors.Add(tmpRTF.TextLength)
            ' The errors, warnings, undetermined and ignored sections include explanations and
            ' comments; the satisfied and not-applicable sections list only rule IDs and their
            ' processes.
            tmpRTF.Text &= GetRuleCheckResult(RuleCategory.Error, ReportGranularity.NameWithDescriptionAndComment)

            ' The None line depends on the category's percentage being zero, not on the returned
            ' text being empty.
            If GetAPPercentages("Errors") = 0 Then
                tmpRTF.Text &= My.Resources.rulChkNone + vbCrLf
            End If

            '-- Warnings ---

            bolds.Add(tmpRTF.TextLength)
            colors.Add(tmpRTF.TextLength)
            tmpRTF.Text &= vbCrLf + My.Resources.rulChkWarnings.ToUpper + ":" + vbCrLf
            bolds.Add(tmpRTF.TextLength)
            colors.Add(tmpRTF.TextLength)
            tmpRTF.Text &= GetRuleCheckResult(RuleCategory.Warning, ReportGranularity.NameWithDescriptionAndComment)

            If GetAPPercentages("Warnings") = 0 Then
                tmpRTF.Text &= My.Resources.rulChkNone + vbCrLf
            End If

            '-- Indetermined ---

            bolds.Add(tmpRTF.TextLength)
            colors.Add(tmpRTF.TextLength)
            tmpRTF.Text &= vbCrLf + My.Resources.notdetermined.ToUpper + ":" + vbCrLf
            bolds.Add(tmpRTF.TextLength)
            colors.Add(tmpRTF.TextLength)
            tmpRTF.Text &= GetRuleCheckResult(RuleCategory.Indetermined, ReportGranularity.NameWithDescriptionAndComment)

            If GetAPPercentages("Indetermined") = 0 Then
                tmpRTF.Text &= My.Resources.rulChkNone + vbCrLf
            End If

            '-- Rules Passed ---

            bolds.Add(tmpRTF.TextLength)
            colors.Add(tmpRTF.TextLength)
            tmpRTF.Text &= vbCrLf + My.Resources.satisfied.ToUpper + ":" + vbCrLf
            bolds.Add(tmpRTF.TextLength)
            colors.Add(tmpRTF.TextLength)
            tmpRTF.Text &= GetRuleCheckResult(RuleCategory.Satisfied, ReportGranularity.Name)

            If GetAPPercentages("CheckedAndPassed") = 0 Then
                tmpRTF.Text &= My.Resources.rulChkNone + vbCrLf
            End If

            '-- Not applicable ---

            bolds.Add(tmpRTF.TextLength)
            colors.Add(tmpRTF.TextLength)
            tmpRTF.Text &= vbCrLf + My.Resources.notApplicable.ToUpper + ":" + vbCrLf
            bolds.Add(tmpRTF.TextLength)
            colors.Add(tmpRTF.TextLength)
            tmpRTF.Text &= GetRuleCheckResult(RuleCategory.NotApplicable, ReportGranularity.Name)

            If GetAPPercentages("NotApplicable") = 0 Then
                tmpRTF.Text &= My.Resources.rulChkNone + vbCrLf
            End If

            ' The ignored section, heading included, is only written when there is at least one
            ' entry. A length over 2 treats an empty result as none. The stops of this probe are
            ' taken out again; the call below adds them where the text goes.
            Dim descriptionStopsBefore As Integer = descriptionstops.Count
            Dim commentStopsBefore As Integer = commentstops.Count
            Dim ignoredResult As String = GetRuleCheckResult(RuleCategory.IgnoredWithComment, ReportGranularity.NameWithDescriptionAndComment)
            descriptionstops.RemoveRange(descriptionStopsBefore, descriptionstops.Count - descriptionStopsBefore)
            commentstops.RemoveRange(commentStopsBefore, commentstops.Count - commentStopsBefore)
            If ignoredResult.Length > 2 Then
                '-- Ignored and with comment ---

                bolds.Add(tmpRTF.TextLength)
                colors.Add(tmpRTF.TextLength)
                tmpRTF.Text &= vbCrLf + My.Resources.ignored.ToUpper + ":" + vbCrLf
                bolds.Add(tmpRTF.TextLength)
                colors.Add(tmpRTF.TextLength)
                tmpRTF.Text &= GetRuleCheckResult(RuleCategory.IgnoredWithComment, ReportGranularity.NameWithDescriptionAndComment)
            End If
        End If

        'colored headings
        Dim k As Integer = 0
        ' k walks the pairs. For k = 14, the range runs from colors(14) to colors(15) and takes
        ' color CInt(7) Mod 6 = 1, orange, which is the warnings heading.
        While k <= colors.Count - 1
            tmpRTF.Select(colors.Item(k), colors.Item(k + 1) - colors.Item(k))
            Dim color As Integer = CInt(k / 2) Mod color_start_of_rule.Count
            tmpRTF.SelectionColor = color_start_of_rule(color)
            k += 2
        End While


        'bold headings
        Dim i As Integer = 0
        ' Bold is applied after the colors but only sets the font, so the heading colors remain.
        While i <= bolds.Count - 1
            tmpRTF.Select(bolds.Item(i), bolds.Item(i + 1) - bolds.Item(i))
            tmpRTF.SelectionFont = FontBold
            i += 2
        End While

        'gray fonts
        Dim j As Integer = 0
        ' The gray, smaller ranges come from GetRuleCheckResult: process lists at Name granularity
        ' and rule explanations at the description levels. They set both font and color.
        While j <= descriptionstops.Count - 1
            tmpRTF.Select(descriptionstops.Item(j), descriptionstops.Item(j + 1) - descriptionstops.Item(j))
            tmpRTF.SelectionFont = FontSmaller
            tmpRTF.SelectionColor = Color.DarkGray
            j += 2
        End While

        'italic fonts
        Dim l As Integer = 0
        ' Italic dark blue covers the comment block of each listed rule; an empty block gives a
        ' zero-length range that changes no visible text.
        While l <= commentstops.Count - 1
            tmpRTF.Select(commentstops.Item(l), commentstops.Item(l + 1) - commentstops.Item(l))
            tmpRTF.SelectionFont = FontItalic
            tmpRTF.SelectionColor = Color.DarkBlue
            l += 2
        End While

        ' The RTF is read before the box is disposed, and the fonts are disposed only after that,
        ' since the box used them until then.
        result = tmpRTF.Rtf
        tmpRTF.Dispose()
        FontBold.Dispose()
        FontSmaller.Dispose()
        FontItalic.Dispose()

        Return result
    End Function


    ''' <summary>
    ''' This functions produces a string that can be copied to other areas.
    ''' </summary>
    Private Function GetRuleCheckResult(category As RuleCategory, granularity As ReportGranularity) As String

        ' When no box exists, a temporary empty one is made so that offsets count from zero; it is
        ' disposed at the end.
        Dim multipart = False

        If descriptionstops Is Nothing Then descriptionstops = New List(Of Integer)
        If commentstops Is Nothing Then commentstops = New List(Of Integer)
        If tmpRTF Is Nothing Then
            tmpRTF = New RichTextBox
            multipart = True
        End If

        Dim result = ""

        ' Rules are visited in list order, and each one produces at most one entry; IsFirst,
        ' processes and Comments restart for each rule.
        For Each rule In RulesAvailableInXml

            Dim IsFirst As Boolean = True
            Dim processes As String = ""
            Dim Comments As String = ""
            Dim ProcAssessed As Boolean = False
            For Each application In rule.AppliedAtList
                Dim InsertData As Boolean = False
                'Check if AP should be included
                If (application.Ignored = "0" Or application.Ignored = "" Or (Not String.IsNullOrEmpty(application.Comment) And category = RuleCategory.IgnoredWithComment)) Then
                    Select Case category
                        Case RulesOperator.RuleCategory.NotApplicable
                            If application.Applicable = "0" Then InsertData = True : ProcAssessed = True
                        Case RulesOperator.RuleCategory.Error
                            ' The rule's Type decides between error and warning. A point counts
                            ' when the check raised it, or when the check left it undetermined and
                            ' the user marked it raised; e.g. Status Indetermined with UserStatus
                            ' Raised on a Warning rule lands among the warnings, not the
                            ' undetermined points.
                            If (rule.Type = "Error") And (application.Status = RuleStatus.Raised.ToString _
                                                          Or (application.Status = RuleStatus.Indetermined.ToString And application.UserStatus = RuleStatus.Raised.ToString)) _
                                    Then InsertData = True : ProcAssessed = True

                        Case RulesOperator.RuleCategory.Warning
                            If (rule.Type = "Warning") And (application.Status = RuleStatus.Raised.ToString _
                                                          Or (application.Status = RuleStatus.Indetermined.ToString And application.UserStatus = RuleStatus.Raised.ToString)) _
                                    Then InsertData = True : ProcAssessed = True

                        Case RulesOperator.RuleCategory.Indetermined
                            If application.Status = RuleStatus.Indetermined.ToString Then
                                ' A point counts as undetermined only while both the check and the
                                ' user leave it undetermined (an empty user status, as the rule list
                                ' counts it) and the rule applies there.
                                If application.Applicable <> "0" AndAlso (String.IsNullOrEmpty(application.UserStatus) OrElse application.UserStatus = RuleStatus.Indetermined.ToString) Then InsertData = True : ProcAssessed = True
                            End If

                        Case RulesOperator.RuleCategory.Satisfied
                            ' Either the checked status or the user status being Satisfied is
                            ' enough; applicability is not tested here.
                            If (application.Status = RuleStatus.Satisfied.ToString Or application.UserStatus = RuleStatus.Satisfied.ToString) Then InsertData = True : ProcAssessed = True

                        Case RulesOperator.RuleCategory.IgnoredWithComment
                            If Not (application.Ignored = "0" Or application.Ignored = "") And Not String.IsNullOrEmpty(application.Comment) Then InsertData = True : ProcAssessed = True
                    End Select
                End If

                If InsertData = True Then
                    ' The process is looked up by its ID in the standard texts, and its
                    ' "ProcessAcr" text is the name that gets listed.
                    Dim ProcSpecText As String = AssessmentTool.GetProcessSpecificText(DirectCast(AssessmentTool.Assessment.StandardTextsPD.Processes.item(application.ProcessID), Assessment.StandardTextsProcessDimension.Process), "ProcessAcr", application.ProcessID, application.ProcessID).ProcSpecText

                    ' add name of AP to the list of processes

                    If IsFirst = True Then
                        IsFirst = False
                    Else
                        processes = processes + ", "
                    End If

                    processes = processes + ProcSpecText

                    'comments
                    If granularity >= ReportGranularity.NameWithDescriptionAndComment Then
                        If Not String.IsNullOrEmpty(application.Comment) Then
                            ' Each comment is set off by a vertical tab and names the process it
                            ' belongs to.
                            Comments = Comments + vbVerticalTab + My.Resources.noteAt + " " + ProcSpecText + ": " + application.Comment
                        End If
                    End If
                End If
            Next


            If ProcAssessed Then
                If granularity >= ReportGranularity.Name Then result = result + rule.ID + " " + My.Resources.at + " "
                If granularity = ReportGranularity.Name Then
                    ' An offset is the box length plus the text built so far, with each vbCrLf
                    ' counted as one character as the box counts it. With 100 characters in the
                    ' box and a 10-character result holding one vbCrLf, the stop is 109.
                    descriptionstops.Add(tmpRTF.TextLength + result.Replace(vbCrLf, " ").Length)
                    result = result + processes
                    descriptionstops.Add(tmpRTF.TextLength + result.Replace(vbCrLf, " ").Length)
                Else
                    result = result + processes
                End If

                If granularity >= ReportGranularity.NameWithDescription Then
                    result = result + ": "
                    descriptionstops.Add(tmpRTF.TextLength + result.Replace(vbCrLf, " ").Length)
                    result = result + rule.ExplanationX()
                    descriptionstops.Add(tmpRTF.TextLength + result.Replace(vbCrLf, " ").Length)
                End If

                ' The comment range is recorded for every listed rule, even when Comments is
                ' empty, which keeps commentstops in pairs.
                commentstops.Add(tmpRTF.TextLength + result.Replace(vbCrLf, " ").Length)
                result = result + Comments
                commentstops.Add(tmpRTF.TextLength + result.Replace(vbCrLf, " ").Length)

                ' The description levels end each entry with a line break; at Name level the
                ' entries run on, separated by "; " and a vertical tab.
                If granularity >= ReportGranularity.NameWithDescription Then
                    result = result + vbCrLf
                Else
                    result = result + "; " + vbVerticalTab
                End If
            End If

        Next

        If multipart = True Then tmpRTF.Dispose()

        Return result
    End Function

    ''' <summary>
    ''' Grid rows come in pairs: the even row holds the category text in column 2, and the row after
    ''' it is shown or hidden with it. The loop stops at Count - 2, so i + 1 always exists. A pair
    ''' whose cell is Nothing keeps its state, and a text matching no case makes the pair visible.
    ''' </summary>
    Public Sub UpdateVisibleRows()
        MainWindow.flexgridAllRules.BeginUpdate()
        For i As Integer = 0 To MainWindow.flexgridAllRules.Rows.Count - 2 Step 2

            If Not IsNothing(MainWindow.flexgridAllRules(i, 2)) Then
                Dim visible As Boolean = True

                Dim cellValue As String = MainWindow.flexgridAllRules(i, 2).ToString

                'Replace data when column is not visible
                Select Case cellValue
                    Case "ignored"
                        visible = ShowIgnored
                    Case "na"
                        visible = ShowNotApplicable
                    Case RuleStatus.Indetermined.ToString
                        visible = ShowIndetermined
                    Case RuleStatus.Satisfied.ToString
                        visible = ShowSatisfied
                    Case "Error"
                        visible = ShowErrors
                    Case "Warning"
                        visible = ShowWarnings
                End Select

                MainWindow.flexgridAllRules.Rows(i).Visible = visible
                MainWindow.flexgridAllRules.Rows(i + 1).Visible = visible

            End If
        Next
        MainWindow.flexgridAllRules.EndUpdate()
    End Sub
    ''' <summary>
    ''' Updates the Ignored value in the AP-list objects with the configuration in SpecificEnvironments.
    ''' </summary>
    Public Sub UpdateSpecificEnvironments()
        ' Only rules whose RuleSet is mapped are changed. For those, every application point is
        ' set, overwriting any earlier Ignored value, and GetRuleCheckResult then filters on the
        ' new value.
        For Each rule In RulesAvailableInXmlfield
            If Not String.IsNullOrEmpty(rule.RuleSet) AndAlso EnvironmentMapping.ContainsKey(rule.RuleSet) Then
                For Each AP In rule.AppliedAtList
                    'Set Ignored to "0" if the specific environment is selected, else to "1"
                    AP.Ignored = If(SpecificEnvironmentsField(EnvironmentMapping.Item(rule.RuleSet)), "0", "1")
                Next
            End If
        Next
    End Sub

End Module
End Namespace
