' After a cell in the all-rules grid is edited, the handler rewrites line breaks in that cell,
' stores the comment row's text as the comment on the matching rule for its process, and redraws
' the rule's status icon and the row heights. The grid is read as pairs of rows: a rule row whose
' UserData holds a RuleCheckFlexGridRow or a marker string, followed by the comment row whose
' column 1 holds the comment. The icon depends on the rule's Type, the AppliedAt Status, whether
' Determinable is "1" and whether a comment exists, and a later match on UserStatus can replace
' it. The same icon is set on column 0 of the rule row and of the last row of the details grid.
' All changes sit between BeginUpdate and EndUpdate, so the grid does not repaint for each one.
Imports Torrelio.QuestTool.RuleChecking
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Help
Imports C1.Win.C1Ribbon
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports log4net
Imports Torrelio.QuestTool.Util
Imports System.Windows.Forms
Imports Torrelio.CoreAssessmentData
Imports NetOffice.WordApi
Imports Torrelio.QuestTool.MainWindowModule

Partial Public Class MainWindow
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' The edited row is taken to be a comment row whose rule row sits directly above it at Row -
    ''' 1, so Row must be at least 1 for the indexing below to work.
    ''' </summary>
    Private Sub flexgridAllRules_AfterEdit(sender As Object, e As EventArgs) Handles flexgridAllRules.AfterEdit
        ' Painting is suspended from here until EndUpdate, so the text change, both icon changes
        ' and all height changes appear together.
        flexgridAllRules.BeginUpdate()
        ' Each CR LF pair in the edited cell becomes "<br>", so text typed over several lines is
        ' kept on one line; for example "a", CR LF, "b" is stored as "a<br>b". The cell must not
        ' hold Nothing, since ToString is called on it.
        flexgridAllRules.SetData(flexgridAllRules.Row, flexgridAllRules.Col, flexgridAllRules.GetData(flexgridAllRules.Row, flexgridAllRules.Col).ToString().Replace(vbCrLf, "<br>"))
        ' The comment is stored only on the AppliedAt entry of the row's own process. Other
        ' processes keep their own comments.
        ' Marker rows for rules passed everywhere carry a string in UserData instead of a rule and
        ' are skipped. UserData must not be Nothing here, because ToString is called on it. With
        ' no detail rows there is no detail cell to draw an icon on.
        If flexgridAllRules.Rows(flexgridAllRules.Row - 1).UserData.ToString() <> "PassedAllCheckAllProcesses" And flexgridAllRules.Rows(flexgridAllRules.Row - 1).UserData.ToString() <> "PassedAll" And flexgridRuleDetails.Rows.Count > 0 Then
            Dim ruleRow As RuleCheckFlexGridRow
            ' The rule row's UserData is taken as a RuleCheckFlexGridRow, which carries the rule
            ' and the process this pair of rows was built for.
            ruleRow = flexgridAllRules.Rows(flexgridAllRules.Row - 1).UserData
            If Not ruleRow Is Nothing Then
                Dim rule As Rule = ruleRow.RelatedRule
                ' The first AppliedAt whose ProcessId equals the row's process is picked. The rule
                ' needs such an entry, since Find returns Nothing when none matches and setting
                ' Comment on Nothing then throws.
                Dim appliedAt As AppliedAt = rule.AppliedAtList.Find(Function(a As AppliedAt)
                                                                         Return a.ProcessId = ruleRow.RelatedProcess.ProcessId
                                                                     End Function)
                ' Column 1 of the current row is read whatever column was edited; when column 1
                ' was the one edited, this is already the "<br>" text. An empty string counts as
                ' no comment in every icon choice below.
                appliedAt.Comment = flexgridAllRules.GetData(flexgridAllRules.Row, 1).ToString()
                ' Only the types "Error" and "Warning" are handled; for any other type the comment
                ' is still stored but neither icon changes.
                Select Case rule.Type
                    Case "Error"
                        ' The first icon comes from the Status the rule check set; the UserStatus
                        ' match after this block runs next and can overwrite it.
                        Select Case appliedAt.Status
                            ' An Indetermined status gets the same icon whether or not there is a
                            ' comment and whatever Determinable holds.
                            Case RulesOperator.RuleStatus.Indetermined.ToString()
                                flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_36x36.png"))
                                flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_36x36.png"))
                            ' For Raised, the comment picks the commented or plain icon, and
                            ' Determinable "1" picks the plain error icon over the indetermined
                            ' variant. For example an Error rule with Determinable "0" and comment
                            ' "ok" gets RuleIndetermined_error_commented.
                            Case RulesOperator.RuleStatus.Raised.ToString()
                                If Not String.IsNullOrEmpty(appliedAt.Comment) Then
                                    If rule.Determinable = "1" Then
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleError_commented_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleError_commented_36x36.png"))
                                    Else
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_error_commented_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_error_commented_36x36.png"))
                                    End If
                                Else
                                    If rule.Determinable = "1" Then
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleError_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleError_36x36.png"))
                                    Else
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_error_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_error_36x36.png"))
                                    End If
                                End If
                            ' For Satisfied the comment makes no difference to the icon. When
                            ' Determinable is not "1", UserStatus is cleared to "", so the
                            ' UserStatus match below finds no case and the weak-satisfied icon
                            ' stays.
                            Case RulesOperator.RuleStatus.Satisfied.ToString()
                                If Not String.IsNullOrEmpty(appliedAt.Comment) Then
                                    If rule.Determinable = "1" Then
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleSatisfied_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleSatisfied_36x36.png"))
                                    Else
                                        appliedAt.UserStatus = ""
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleWeakSatisfied_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleWeakSatisfied_36x36.png"))
                                    End If
                                Else
                                    If rule.Determinable = "1" Then
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleSatisfied_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleSatisfied_36x36.png"))
                                    Else
                                        appliedAt.UserStatus = ""
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleWeakSatisfied_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleWeakSatisfied_36x36.png"))
                                    End If
                                End If
                        End Select
                        ' This match runs after the Status match and replaces its icon whenever
                        ' UserStatus names one of these three states; an empty or other UserStatus
                        ' leaves the first icon. For example Status Raised, Determinable "1", no
                        ' comment and UserStatus "Satisfied" first sets RuleError and then
                        ' RuleIndetermined_satisfied.
                        Select Case appliedAt.UserStatus
                            Case RulesOperator.RuleUserStatus.Indetermined.ToString()
                                flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_36x36.png"))
                                flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_36x36.png"))
                            ' A Raised user status keeps the error colour in the indetermined
                            ' variant, with or without the commented mark.
                            Case RulesOperator.RuleStatus.Raised.ToString()
                                If Not String.IsNullOrEmpty(appliedAt.Comment) Then
                                    flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_error_commented_36x36.png"))
                                    flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_error_commented_36x36.png"))
                                Else
                                    flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_error_36x36.png"))
                                    flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_error_36x36.png"))
                                End If
                            ' A Satisfied user status gets the indetermined-satisfied icon,
                            ' commented when the comment is not empty.
                            Case RulesOperator.RuleStatus.Satisfied.ToString()
                                If Not String.IsNullOrEmpty(appliedAt.Comment) Then
                                    flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_satisfied_commented_36x36.png"))
                                    flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_satisfied_commented_36x36.png"))
                                Else
                                    flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_satisfied_36x36.png"))
                                    flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_satisfied_36x36.png"))
                                End If
                        End Select
                    ' The Warning branch follows the same steps as the Error branch, with warning
                    ' icons in place of error icons; the satisfied, weak-satisfied and
                    ' indetermined icons are the same ones.
                    Case "Warning"
                        ' As for errors, this first choice can be overwritten by the UserStatus
                        ' match further down.
                        Select Case appliedAt.Status
                            Case RulesOperator.RuleStatus.Indetermined.ToString()
                                flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_36x36.png"))
                                flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_36x36.png"))
                            Case RulesOperator.RuleStatus.Raised.ToString()
                                If Not String.IsNullOrEmpty(appliedAt.Comment) Then
                                    If rule.Determinable = "1" Then
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleWarning_commented_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleWarning_commented_36x36.png"))
                                    Else
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_warning_commented_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_warning_commented_36x36.png"))
                                    End If
                                Else
                                    If rule.Determinable = "1" Then
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleWarning_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleWarning_36x36.png"))
                                    Else
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_warning_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_warning_36x36.png"))
                                    End If
                                End If
                            ' As for errors, a Satisfied rule whose Determinable is not "1" has
                            ' UserStatus cleared, which keeps the weak-satisfied icon from being
                            ' overwritten below.
                            Case RulesOperator.RuleStatus.Satisfied.ToString()
                                If Not String.IsNullOrEmpty(appliedAt.Comment) Then
                                    If rule.Determinable = "1" Then
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleSatisfied_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleSatisfied_36x36.png"))
                                    Else
                                        appliedAt.UserStatus = ""
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleWeakSatisfied_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleWeakSatisfied_36x36.png"))
                                    End If
                                Else
                                    If rule.Determinable = "1" Then
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleSatisfied_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleSatisfied_36x36.png"))
                                    Else
                                        appliedAt.UserStatus = ""
                                        flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleWeakSatisfied_36x36.png"))
                                        flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleWeakSatisfied_36x36.png"))
                                    End If
                                End If
                        End Select
                        ' The same override as for errors, with the warning variants for a Raised
                        ' user status.
                        Select Case appliedAt.UserStatus
                            Case RulesOperator.RuleUserStatus.Indetermined.ToString()
                                flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_36x36.png"))
                                flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_36x36.png"))
                            Case RulesOperator.RuleStatus.Raised.ToString()
                                If Not String.IsNullOrEmpty(appliedAt.Comment) Then
                                    flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_warning_commented_36x36.png"))
                                    flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_warning_commented_36x36.png"))
                                Else
                                    flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_warning_36x36.png"))
                                    flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_warning_36x36.png"))
                                End If
                            Case RulesOperator.RuleStatus.Satisfied.ToString()
                                If Not String.IsNullOrEmpty(appliedAt.Comment) Then
                                    flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_satisfied_commented_36x36.png"))
                                    flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_satisfied_commented_36x36.png"))
                                Else
                                    flexgridRuleDetails.SetCellImage(flexgridRuleDetails.Rows.Count - 1, 0, ImageNameConstants.getImage("RuleIndetermined_satisfied_36x36.png"))
                                    flexgridAllRules.SetCellImage(flexgridAllRules.Row - 1, 0, ImageNameConstants.getImage("RuleIndetermined_satisfied_36x36.png"))
                                End If
                        End Select
                End Select
            End If
            ' Whole-row selection is set again once the edit has been handled.
            flexgridAllRules.SelectionMode = SelectionModeEnum.Row
            ' The loop walks the grid two rows at a time: i - 1 is a rule row reset to the default
            ' height and i is its comment row. With 6 rows, i takes 1, 3 and 5; with 5 rows, i
            ' takes 1 and 3, so the last row is not visited.
            For i As Integer = 1 To flexgridAllRules.Rows.Count - 1 Step 2
                flexgridAllRules.Rows(i - 1).Height = flexgridAllRules.Rows.DefaultSize
                ' An empty comment row shrinks to one line of the grid's font. Column 1 of each
                ' comment row must not hold Nothing, since ToString is called on it.
                If flexgridAllRules.GetData(i, 1).ToString() = "" Then
                    flexgridAllRules.Rows(i).Height = flexgridAllRules.Font.Height
                Else
                    ' A non-empty comment gets the height calculateTextHeight returns for that
                    ' text in this grid, rounded to an Integer by CInt.
                    flexgridAllRules.Rows(i).Height = CInt(RulesOperator.calculateTextHeight(flexgridAllRules.GetData(i, 1).ToString(), flexgridAllRules))
                End If
            Next
        End If
        ' This sits outside the If, so painting resumes even when the edited row is a marker row
        ' or the details grid is empty.
        flexgridAllRules.EndUpdate()
    End Sub

End Class
