' Drives the rule-checker pane of the main window: buttons run the rule check either across all
' assessed processes or only the current one, fill flexgridAllRules, and then size its rows so
' each result's text fits. flexgridAllRules is read as pairs of rows: an even row carries UserData
' that identifies a result, and the odd row after it holds its text in column 1. Selecting either
' row of a pair loads that entry into flexgridRuleDetails through RulesOperator.
' RulesOperator.RulesCheckRefreshed is raised only around the programmatic selection reset after a
' check, so the selection handler skips reloading details, and is cleared again at once. The
' docking handlers move the rule-checker dock between the main panel and the Prepare or Fill-in
' split containers, and store its expanded state in the user settings.
Imports C1.Win.C1Ribbon
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1SuperTooltip
Imports CoreAssessmentData
Imports Torrelio.QuestTool.AssessmentCenter
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.RuleChecking
Imports Torrelio.QuestTool.Contents
Imports Torrelio.QuestTool.Controls

Partial Public Class MainWindow
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Private Sub ribbonButtonRuleCheckAllProcesses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonButtonRuleCheckAllProcesses.Click
        ' Suspends repainting until EndUpdate, so the rows filled by the check and the height
        ' changes appear in one redraw.
        flexgridAllRules.BeginUpdate()

        ruleCheckAllProcesses(sender, e)

        ' i walks odd indices 1, 3, 5 and so on; with five rows (0 to 4), i takes 1 and 3, so row
        ' 4 keeps its height. The even partner i-1 gets the default size, and the odd row gets the
        ' font height when its text is empty, or otherwise the height calculated for that text in
        ' this grid.
        For i As Integer = 1 To flexgridAllRules.Rows.Count - 1 Step 2
            flexgridAllRules.Rows.Item(i - 1).Height = flexgridAllRules.Rows.DefaultSize
            If flexgridAllRules.GetData(i, 1).ToString = "" Then
                flexgridAllRules.Rows.Item(i).Height = flexgridAllRules.Font.Height
            Else
                flexgridAllRules.Rows.Item(i).Height = CInt(RulesOperator.calculateTextHeight(flexgridAllRules.GetData(i, 1).ToString, flexgridAllRules))
            End If
        Next

        flexgridAllRules.EndUpdate()
    End Sub

    Private Sub C1CommandDock1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1CommandDock1.Resize

    End Sub

    Private Sub C1CommandDock1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1CommandDock1.SizeChanged


        Try
            If (CurrentContent IsNot Nothing) Then
                ' Re-lays out the current assessment step for the new dock size; nothing happens
                ' while there is no current content.
                assessmentStepsTabChangedv2(CurrentContent)
            End If
        Catch ex As Exception ' to avoid  wrong "sizechanged"-Events to throw an error 
        End Try


    End Sub

    Private Sub C1DockingTab1_AutoHidingChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1DockingTab1.AutoHidingChanged
        ' When neither step tab is selected, the dock is only taken out of the form's controls and
        ' is not placed anywhere else. Clearing Panel2 first leaves the dock as that panel's only
        ' control, stretched to the panel's width.
        If C1DockingTab1.AutoHiding = False Then ' If c1DockingTab of Rulechecker is not auto hiding it must be docked in the client area
            Me.Controls.Remove(C1CommandDock1)
            If ribbonTabStep1.Selected Then
                PrepareContent.splitContainerPrepare.Panel2.Controls.Clear()
                PrepareContent.splitContainerPrepare.Panel2.Controls.Add(C1CommandDock1)
                C1CommandDock1.Width = PrepareContent.splitContainerPrepare.Panel2.Width
            ElseIf ribbonTabStep2.Selected Then
                FillinContent.splitContainerFillin.Panel2.Controls.Clear()
                FillinContent.splitContainerFillin.Panel2.Controls.Add(C1CommandDock1)
                C1CommandDock1.Width = FillinContent.splitContainerFillin.Panel2.Width
            End If
        Else
            ' With auto-hide on, the dock goes back into pnlMain.
            pnlMain.Controls.Add(C1CommandDock1)
            pnlMain.BringToFront()
        End If

        ' Stores the expanded state as the string form of a Boolean, the opposite of AutoHiding,
        ' and hands it to ChangedUserSetting under the registry key; this is skipped while the
        ' tool or its settings are not yet available.
        If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.UserSettings) Then
            AssessmentTool.UserSettings.BoilerPlatesDocListExpanded = CStr(Not C1DockingTab1.AutoHiding)
            ChangedUserSetting(RegistryName.KeyBoilerPlatesDocLinkExpanded, AssessmentTool.UserSettings.BoilerPlatesDocListExpanded)
        End If
        ' Beim Click auf den Reiter oder den Fadenkreuz-Button ist dann auch sofort die Größe der c1dockingtabpagecontent richtig 
        If (CurrentContent IsNot Nothing) Then
            assessmentStepsTabChangedv2(CurrentContent)
        End If

    End Sub

    'makes the text wrapped and broken in multiple lines in a cell of the flexgridAllRules
    Private Sub flexgridAllRules_OwnerDrawCell(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs) Handles flexgridAllRules.OwnerDrawCell
        ' A new label is made on each draw call. Only column 1 is drawn here; every other column
        ' keeps the grid's default drawing because Handled stays False.
        Dim cellLabel As New C1SuperLabel

        If e.Col = 1 Then


            ' Background, then label text, then border are drawn in that order, so the border lies
            ' on top of the text; Handled then stops the grid from drawing the cell content itself
            ' over it.
            e.DrawCell(DrawCellFlags.Background)

            Dim rc = e.Bounds

            ' Cells with no width or height skip the label but still get their background and
            ' border; otherwise the display text wraps inside e.Bounds on a transparent back
            ' colour.
            If rc.Width > 0 And rc.Height > 0 Then
                cellLabel.Text = flexgridAllRules.GetDataDisplay(e.Row, 1)
                cellLabel.BackColor = Color.Transparent
                cellLabel.DrawToGraphics(e.Graphics, e.Bounds)

            End If

            e.DrawCell(DrawCellFlags.Border)

            e.Handled = True
        End If
    End Sub

    'makes the text wrapped and broken in multiple lines in a cell of the flexgridRuleDetails
    Private Sub flexgridRuleDetails_OwnerDrawCell_1(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs) Handles flexgridRuleDetails.OwnerDrawCell
        ' Same drawing as for flexgridAllRules, applied to column 1 of the details grid.
        Dim cellLabel As New C1SuperLabel

        If e.Col = 1 Then

            e.DrawCell(DrawCellFlags.Background)

            Dim rc = e.Bounds

            If rc.Width > 0 And rc.Height > 0 Then
                cellLabel.Text = flexgridRuleDetails.GetDataDisplay(e.Row, 1)
                cellLabel.BackColor = Color.Transparent
                cellLabel.DrawToGraphics(e.Graphics, e.Bounds)

            End If

            e.DrawCell(DrawCellFlags.Border)

            e.Handled = True
        End If
    End Sub


    ' when there's a new selection of a row (one field) in the allRules flexgrid, add rule details of the rule to the Rule details flexgrid!
    Private Sub flexgridAllRules_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles flexgridAllRules.SelChange

        flexgridAllRules.BeginUpdate()

        ' RowSel is -1 after a check resets the selection, so no details are loaded then.
        If flexgridAllRules.RowSel >= 0 Then


            Dim indexSelectedRule As Integer = flexgridAllRules.RowSel

            ' Rounds down to the even row of the pair: row 5 becomes 4 and row 4 stays 4, so
            ' picking either the rule or its message row reads the same UserData.
            indexSelectedRule -= indexSelectedRule Mod 2 ' if a row contains two data records, for example a rule and an error message it is important to make sure their own RuleCheckFlexGridRow_ID is taken

            If Not flexgridAllRules.Rows(indexSelectedRule).UserData Is Nothing Then ' if a row contains UserData, use the UserData string as RuleCheckFlexGridRow_ID of the RuleCheckFlexGridRow object to display

                If RulesOperator.RulesCheckRefreshed = False Then 'when row in allRules flexgrid is not selected because the refresh button was pressed

                    flexgridRuleDetails.Rows.RemoveRange(0, flexgridRuleDetails.Rows.Count) ' remove all elements from flexgridRuleDetails to display the rule details of the newly selected rule

                    ' UserData is either a string id or a RuleCheckFlexGridRow; the runtime type
                    ' name decides which overload of AddflexgridRuleDetailsListEntry receives it.
                    If (flexgridAllRules.Rows(indexSelectedRule).UserData).GetType().ToString().Equals("System.String") Then
                        RulesOperator.AddflexgridRuleDetailsListEntry(CStr(flexgridAllRules.Rows(indexSelectedRule).UserData))
                    Else
                        RulesOperator.AddflexgridRuleDetailsListEntry(CType(flexgridAllRules.Rows(indexSelectedRule).UserData, RuleCheckFlexGridRow))
                    End If

                    ' The details rows are sized only after the new entry is added, and then the
                    ' first row of the rules grid is deselected.
                    flexgridRuleDetails_updateRowHeight()
                    flexgridAllRules.Rows(0).Selected = False
                End If

                ' Cleared whether or not details were loaded, so the flag suppresses just the one
                ' selection change that follows a check.
                RulesOperator.RulesCheckRefreshed = False

            End If
        End If

        flexgridAllRules.EndUpdate()
    End Sub

    'adjust displayed text of rule details in flexgridRuleDetails when window is resized 
    Private Sub flexgridRuleDetails_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles flexgridRuleDetails.Resize
        ' Row heights depend on the grid's width, so they are recalculated on every resize inside
        ' one update block.
        flexgridRuleDetails.BeginUpdate()
        flexgridRuleDetails_updateRowHeight()


        flexgridRuleDetails.EndUpdate()
    End Sub

    Private Sub btnRuleCheckerRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRuleCheckerRefresh.Click
        'Rule - Check - Refresh without shift pressed or with shift pressed
        flexgridAllRules.BeginUpdate()
        ' Ctrl+Shift forces the rule file to be parsed again before checking. The whole modifier
        ' value is compared, so Ctrl alone, or Ctrl+Shift with Alt added, does not force the
        ' parse.
        If CInt(Control.ModifierKeys).Equals(CInt(Keys.Control Or Keys.Shift)) Then
            RulesOperator.TryParseXMLRuleFileForced(AssessmentConfiguration.QuestionnaireFileRules)
        End If
        ' A refresh repeats the kind of check run last: all processes, unless the previous check
        ' was for a single process.
        If Not RulesOperator.LastRuleCheckWasSingleProcess Then
            ' This flag is set only while CheckAllProcesses and its summary run, and is cleared
            ' again after the summary.
            RulesOperator.CheckAllProcessesToAssess = True

            C1DockingTabPageRuleChecker.Show()

            ' With exactly Ctrl held and the Fill-in tab as the stored tab, the questionnaire's
            ' rule file is checked first.
            If ribbonTabStep2.Equals(_tmpTab) AndAlso CInt(Control.ModifierKeys).Equals(CInt(Keys.Control)) Then
                AssessmentTool.CheckIfQuestionnaireContainsValidRuleFile()
            End If

            ' An empty string is passed when the combo box has no text.
            Dim highestCapabilityLevel As String = ""
            If ribbonComboBoxPrepareHighestCapabilityLevel.Text IsNot Nothing Then
                highestCapabilityLevel = ribbonComboBoxPrepareHighestCapabilityLevel.Text
            End If

            ' Both grids are emptied before the check, so the new results replace the old ones
            ' rather than being added to them.
            flexgridAllRules.Rows.RemoveRange(0, flexgridAllRules.Rows.Count)
            flexgridRuleDetails.Rows.RemoveRange(0, flexgridRuleDetails.Rows.Count)


            RulesOperator.CheckAllProcesses(AssessmentTool.AllProcessesToAssess, highestCapabilityLevel)

            ' Only the all-processes path marks the results as current and enables copying them to
            ' the clipboard.
            RulesOperator.RulesCheckedAndNoUserValueHasChanged = True
            ribbonButtonCopyRuleCheckResultToClipboard.Enabled = True

            ' Raised only while HighLight, RowSel and the first row's selection are reset, so any
            ' SelChange caused by these resets leaves the details grid empty.
            RulesOperator.RulesCheckRefreshed = True

            flexgridAllRules.HighLight = HighLightEnum.Never
            flexgridAllRules.RowSel = -1

            If flexgridAllRules.Rows.Count > 0 Then
                flexgridAllRules.Rows(0).Selected = False
            End If
            RulesOperator.RulesCheckRefreshed = False

            RulesOperator.ShowRuleCheckSummaryAllProcesses()

            RulesOperator.CheckAllProcessesToAssess = False

            RulesOperator.LastRuleCheckWasSingleProcess = False

        Else
            ' A single-process check disables copying and marks the results as not current.
            ribbonButtonCopyRuleCheckResultToClipboard.Enabled = False
            RulesOperator.RulesCheckedAndNoUserValueHasChanged = False

            If ribbonTabStep2.Equals(_tmpTab) AndAlso CInt(Control.ModifierKeys).Equals(CInt(Keys.Control)) Then
                AssessmentTool.CheckIfQuestionnaireContainsValidRuleFile()
            End If
            flexgridAllRules.Rows.RemoveRange(0, flexgridAllRules.Rows.Count)
            flexgridRuleDetails.Rows.RemoveRange(0, flexgridRuleDetails.Rows.Count)
            ' The process to check is looked up from the current process id.
            Dim processToCheck As Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.Process = AssessmentTool.RuleCheckTestFunction(AssessmentTool.CurrentProcess.ProcessId)

            Dim highestCapabilityLevel As String = ""
            If ribbonComboBoxPrepareHighestCapabilityLevel.Text IsNot Nothing Then
                highestCapabilityLevel = ribbonComboBoxPrepareHighestCapabilityLevel.Text
            End If

            ' Only the text before the first space of the process name is passed, together with
            ' the process and the capability level; a name such as "A1 Some Name" gives "A1".
            RulesOperator.CheckCurrentProcess(AssessmentTool.getProcessNameForProcessId(AssessmentTool.CurrentProcess.ProcessId, False).Split(New Char(0) {CChar(" ")})(0), processToCheck, highestCapabilityLevel)


            ' The same guarded selection reset as in the all-processes path.
            RulesOperator.RulesCheckRefreshed = True

            flexgridAllRules.HighLight = HighLightEnum.Never
            flexgridAllRules.RowSel = -1
            flexgridAllRules.Rows(0).Selected = False
            RulesOperator.RulesCheckRefreshed = False

            RulesOperator.ShowRuleCheckSummary()


        End If
        ' The same pairwise row sizing as after the ribbon button, run after either kind of check.
        For i As Integer = 1 To flexgridAllRules.Rows.Count - 1 Step 2

            flexgridAllRules.Rows.Item(i - 1).Height = flexgridAllRules.Rows.DefaultSize
            If flexgridAllRules.GetData(i, 1).ToString = "" Then
                flexgridAllRules.Rows.Item(i).Height = flexgridAllRules.Font.Height
            Else
                flexgridAllRules.Rows.Item(i).Height = CInt(RulesOperator.calculateTextHeight(flexgridAllRules.GetData(i, 1).ToString, flexgridAllRules))
            End If
        Next

        flexgridAllRules.EndUpdate()


    End Sub


    ''' <summary>
    ''' Switches to single-cell selection, turns on editing and opens the editor on column 1 of the
    ''' odd row of the clicked pair.
    ''' </summary>
    Private Sub flexgridAllRules_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles flexgridAllRules.DoubleClick

        If Me.flexgridAllRules.Rows.Count > 0 Then
            Me.flexgridAllRules.SelectionMode = SelectionModeEnum.Cell
            flexgridAllRules.AllowEditing = True
            ' If Row is 4, (5 Mod 2) gives 1, so row 5 is used; if Row is 5, this gives 0 and row
            ' 5 is kept.
            Dim index1 As Integer = (flexgridAllRules.Row + 1) Mod 2

            index1 = index1 + flexgridAllRules.Row
            If (index1 < Me.flexgridAllRules.Rows.Count) Then
                ' The row is made at least 80 pixels high so the editor has room. Nothing is
                ' edited if the computed index is past the last row.
                If (Me.flexgridAllRules.Rows(index1).Height < 80) Then
                    Me.flexgridAllRules.Rows(index1).Height = 80
                End If
                Me.flexgridAllRules.StartEditing(index1, 1)
            End If
            Return
        End If

    End Sub

End Class
