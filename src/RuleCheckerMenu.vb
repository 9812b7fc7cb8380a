''' <summary>
''' Connects the rule checker's drop-down menu to shared state on RuleChecking.RulesOperator. Status
''' items copy their tick into the matching Show flag, resync the Select All item, then have the
''' operator refresh its visible rows, while Select All pushes its own tick out to those items.
''' Environment items write their tick into one slot of SpecificEnvironments, then notify both the
''' rules operator and the assessment tool. Bulk status items rewrite indeterminable rules of one
''' kind, then replay the main window's refresh button.
''' </summary>
Public Class RuleCheckerMenu
    Private Sub ToolStripMenuItemError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemError.Click
        ' The flag is set first, then Select All is resynced, then UpdateVisibleRows filters the
        ' grid with the new flag; the other status handlers follow the same order.
        RuleChecking.RulesOperator.ShowErrors = Me.ToolStripMenuItemError.Checked
        UpdateSelectAll()
        RuleChecking.RulesOperator.UpdateVisibleRows()
    End Sub

    Private Sub ToolStripMenuItemIgnored_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemIgnored.Click
        ' Ignored is one of the items UpdateSelectAll skips, so this flag changes the row filter
        ' without ever changing Select All's tick.
        RuleChecking.RulesOperator.ShowIgnored = Me.ToolStripMenuItemIgnored.Checked
        UpdateSelectAll()
        RuleChecking.RulesOperator.UpdateVisibleRows()
    End Sub

    Private Sub ToolStripMenuItemIndetermined_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemIndetermined.Click
        RuleChecking.RulesOperator.ShowIndetermined = Me.ToolStripMenuItemIndetermined.Checked
        UpdateSelectAll()
        RuleChecking.RulesOperator.UpdateVisibleRows()
    End Sub

    Private Sub ToolStripMenuItemNA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemNA.Click
        RuleChecking.RulesOperator.ShowNotApplicable = Me.ToolStripMenuItemNA.Checked
        UpdateSelectAll()
        RuleChecking.RulesOperator.UpdateVisibleRows()
    End Sub

    Private Sub ToolStripMenuItemSatisfied_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSatisfied.Click
        RuleChecking.RulesOperator.ShowSatisfied = Me.ToolStripMenuItemSatisfied.Checked
        UpdateSelectAll()
        RuleChecking.RulesOperator.UpdateVisibleRows()
    End Sub

    Private Sub ToolStripMenuItemSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSelectAll.Click
        ' Entries that are not ToolStripMenuItem, such as separators, are skipped.
        For Each itm In ToolStripDropDownButtonRule.DropDownItems
            If TypeOf (itm) Is ToolStripMenuItem Then
                With CType(itm, ToolStripMenuItem)
                    ' Select All itself, Ignored, the Specific Environments submenu and Actions
                    ' are left alone; every other menu item in the drop-down takes Select All's
                    ' state, so a plain item added to this list later would be toggled too.
                    If Not (.Name = ToolStripMenuItemSelectAll.Name Or .Name = ToolStripMenuItemIgnored.Name Or .Name = ToolStripMenuItemSpecificEnvironments.Name Or .Name = ToolStripMenuItemActions.Name) Then
                        .Checked = ToolStripMenuItemSelectAll.Checked
                    End If
                End With
            End If
        Next

        ' The flags are read back from the items just set rather than from Select All directly;
        ' ShowIgnored is not touched, matching the exclusion above.
        RuleChecking.RulesOperator.ShowErrors = ToolStripMenuItemError.Checked
        RuleChecking.RulesOperator.ShowIndetermined = ToolStripMenuItemIndetermined.Checked
        RuleChecking.RulesOperator.ShowNotApplicable = ToolStripMenuItemNA.Checked
        RuleChecking.RulesOperator.ShowSatisfied = ToolStripMenuItemSatisfied.Checked
        RuleChecking.RulesOperator.ShowWarnings = ToolStripMenuItemWarning.Checked

        ' One refresh after all five flags are set, instead of one per flag.
        RuleChecking.RulesOperator.UpdateVisibleRows()
    End Sub

    Private Sub ToolStripMenuItemWarning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemWarning.Click
        RuleChecking.RulesOperator.ShowWarnings = Me.ToolStripMenuItemWarning.Checked
        UpdateSelectAll()
        RuleChecking.RulesOperator.UpdateVisibleRows()
    End Sub

    ''' <summary>
    ''' Select All ends up ticked only if every scanned item is ticked: with Error, Warning,
    ''' Indetermined and Satisfied ticked but NA not, saChecked becomes False. It uses the same
    ''' exclusion list as the Select All handler, and if no item qualifies it stays True.
    ''' </summary>
    Private Sub UpdateSelectAll()
        Dim saChecked As Boolean = True
        For Each itm In ToolStripDropDownButtonRule.DropDownItems
            If TypeOf (itm) Is ToolStripMenuItem Then
                With CType(itm, ToolStripMenuItem)
                    If Not (.Name = ToolStripMenuItemSelectAll.Name Or .Name = ToolStripMenuItemIgnored.Name Or .Name = ToolStripMenuItemSpecificEnvironments.Name Or .Name = ToolStripMenuItemActions.Name) Then
                        If Not .Checked Then saChecked = False
                    End If
                End With
            End If
        Next
        Me.ToolStripMenuItemSelectAll.Checked = saChecked
    End Sub

    Private Sub ToolStripDropDownButtonRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButtonRule.Click
        ' Every detail row is removed, from index 0 over the current Count, so details from a
        ' previously selected rule do not stay under the summary.
        MainWindow.flexgridRuleDetails.Rows.RemoveRange(0, MainWindow.flexgridRuleDetails.Rows.Count)
        ' The summary view follows the kind of the last rule check, either a single process or all
        ' processes.
        If RuleChecking.RulesOperator.LastRuleCheckWasSingleProcess Then
            RuleChecking.RulesOperator.ShowRuleCheckSummary()
        Else
            RuleChecking.RulesOperator.ShowRuleCheckSummaryAllProcesses()
        End If
    End Sub

    Private Sub ToolStripMenuItemMBD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMBD.Click
        ' Each environment item writes a fixed index of SpecificEnvironments: MBD 0, AGE 1, DID 2,
        ' TPS 3, PLS 4, APA 5. When the array is too short for that index the write is skipped,
        ' but both update calls still run.
        Dim specs = RuleChecking.RulesOperator.SpecificEnvironments
        If specs.Length > 0 Then specs(0) = ToolStripMenuItemMBD.Checked
        RuleChecking.RulesOperator.UpdateSpecificEnvironments()
        ' The rules operator is updated before the assessment tool, so both see the array as it
        ' stands after the write.
        MainWindowModule.AssessmentTool.UpdateGQSpecificEnvironments()
    End Sub

    Private Sub ToolStripMenuItemAGE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAGE.Click
        Dim specs = RuleChecking.RulesOperator.SpecificEnvironments
        If specs.Length > 1 Then specs(1) = ToolStripMenuItemAGE.Checked
        RuleChecking.RulesOperator.UpdateSpecificEnvironments()
        MainWindowModule.AssessmentTool.UpdateGQSpecificEnvironments()
    End Sub

    Private Sub ToolStripMenuItemDID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDID.Click
        Dim specs = RuleChecking.RulesOperator.SpecificEnvironments
        If specs.Length > 2 Then specs(2) = ToolStripMenuItemDID.Checked
        RuleChecking.RulesOperator.UpdateSpecificEnvironments()
        MainWindowModule.AssessmentTool.UpdateGQSpecificEnvironments()
    End Sub

    Private Sub ToolStripMenuItemTPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemTPS.Click
        Dim specs = RuleChecking.RulesOperator.SpecificEnvironments
        If specs.Length > 3 Then specs(3) = ToolStripMenuItemTPS.Checked
        RuleChecking.RulesOperator.UpdateSpecificEnvironments()
        MainWindowModule.AssessmentTool.UpdateGQSpecificEnvironments()
    End Sub

    Private Sub ToolStripMenuItemPLS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPLS.Click
        Dim specs = RuleChecking.RulesOperator.SpecificEnvironments
        If specs.Length > 4 Then specs(4) = ToolStripMenuItemPLS.Checked
        RuleChecking.RulesOperator.UpdateSpecificEnvironments()
        MainWindowModule.AssessmentTool.UpdateGQSpecificEnvironments()
    End Sub

    Private Sub ToolStripMenuItemAPA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAPA.Click
        Dim specs = RuleChecking.RulesOperator.SpecificEnvironments
        If specs.Length > 5 Then specs(5) = ToolStripMenuItemAPA.Checked
        RuleChecking.RulesOperator.UpdateSpecificEnvironments()
        MainWindowModule.AssessmentTool.UpdateGQSpecificEnvironments()
    End Sub

    Private Sub ToolStripMenuItemRecToSat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRecToSat.Click
        ' Items named Rec pass "Warning" and items named Rul pass "Error"; the second argument
        ' gives the status to apply, here Satisfied.
        RuleChecking.RulesOperator.SetAllIndeterminableToSomething("Warning", RuleChecking.RulesOperator.RuleUserStatus.Satisfied)
        ' PerformClick runs the main window's own refresh handler, so the grid picks up the
        ' changed statuses the same way a manual refresh would.
        MainWindow.btnRuleCheckerRefresh.PerformClick()
    End Sub

    Private Sub ToolStripMenuItemRulToSat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRulToSat.Click
        RuleChecking.RulesOperator.SetAllIndeterminableToSomething("Error", RuleChecking.RulesOperator.RuleUserStatus.Satisfied)
        MainWindow.btnRuleCheckerRefresh.PerformClick()
    End Sub

    Private Sub ToolStripMenuItemRecToRaised_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRecToRaised.Click
        ' Same as the Satisfied case, but warnings are set to Raised.
        RuleChecking.RulesOperator.SetAllIndeterminableToSomething("Warning", RuleChecking.RulesOperator.RuleUserStatus.Raised)
        MainWindow.btnRuleCheckerRefresh.PerformClick()
    End Sub

    Private Sub ToolStripMenuItemRulToRaised_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRulToRaised.Click
        ' Errors are set to Raised, then the same refresh follows.
        RuleChecking.RulesOperator.SetAllIndeterminableToSomething("Error", RuleChecking.RulesOperator.RuleUserStatus.Raised)
        MainWindow.btnRuleCheckerRefresh.PerformClick()
    End Sub

    Private Sub ToolStripMenuItemRecToIndet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRecToIndet.Click
        ' Warnings are set to Indetermined.
        RuleChecking.RulesOperator.SetAllIndeterminableToSomething("Warning", RuleChecking.RulesOperator.RuleUserStatus.Indetermined)
        MainWindow.btnRuleCheckerRefresh.PerformClick()
    End Sub

    Private Sub ToolStripMenuItemRulToIndet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRulToIndet.Click
        ' Errors are set to Indetermined, followed by the same refresh.
        RuleChecking.RulesOperator.SetAllIndeterminableToSomething("Error", RuleChecking.RulesOperator.RuleUserStatus.Indetermined)
        MainWindow.btnRuleCheckerRefresh.PerformClick()
    End Sub
End Class
