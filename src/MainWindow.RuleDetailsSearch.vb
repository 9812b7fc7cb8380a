Imports System.ComponentModel
Imports C1.Win.C1Ribbon
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports C1.Win.C1Command
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices
Imports Torrelio.QuestTool.RuleChecking

'### start Part (Class or Structure) declaration/definition ###
Partial Public Class MainWindow

    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Ribbon Check Grid ****MainWindowModule.vb"
    ''' <summary>
    ''' Handles the click event of the flexgrid and shows the details of the selected rule in the rule details grid
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub flexgridAllRules_Click(sender As Object, e As EventArgs) Handles flexgridAllRules.Click

        ' BeginUpdate and EndUpdate must stay paired so the grid repaints only once after all
        ' changes.
        flexgridAllRules.BeginUpdate()
        If flexgridAllRules.RowSel >= 0 Then
            Dim currentRow As Integer = flexgridAllRules.RowSel
            ' Rules occupy two grid rows each, and the even row holds the rule's UserData.
            ' Rounding down makes a click on either row select the same rule, e.g. RowSel 5
            ' becomes 4 and RowSel 4 stays 4.
            currentRow = currentRow - currentRow Mod 2
            flexgridAllRules.HighLight = HighLightEnum.Always


            If flexgridAllRules.Rows(currentRow).UserData IsNot Nothing Then
                ' The previous rule's details are cleared before the new ones are added, so
                ' entries never pile up between clicks.
                flexgridRuleDetails.Rows.RemoveRange(0, flexgridRuleDetails.Rows.Count)


                ' String UserData adds no details. The details grid has already been emptied
                ' above, so it stays blank for such rows.
                If flexgridAllRules.Rows(currentRow).UserData.GetType().ToString.Equals("System.String") Then
                ElseIf flexgridAllRules.Rows.Count > 1 Then
                    If Not IsNothing(CType(flexgridAllRules.Rows(flexgridAllRules.Rows.Count - 1), RowCol).UserData) Then
                        ' The last row's UserData flags an all-passed result, either from checking
                        ' all processes or a single one. While that flag is present, no rule
                        ' details are listed.
                        If CType(flexgridAllRules.Rows(flexgridAllRules.Rows.Count - 1), RowCol).UserData.ToString <> "PassedAllCheckAllProcesses" And CType(flexgridAllRules.Rows(flexgridAllRules.Rows.Count - 1), RowCol).UserData.ToString <> "PassedAll" Then
                            RulesOperator.AddflexgridRuleDetailsListEntry(DirectCast(CType(flexgridAllRules.Rows(currentRow), RowCol).UserData, RuleCheckFlexGridRow))
                        End If
                    Else
                        ' If the last row has no UserData, there is no all-passed flag, so details
                        ' are listed for the selected rule. The DirectCast requires the UserData
                        ' to be a RuleCheckFlexGridRow.
                        RulesOperator.AddflexgridRuleDetailsListEntry(DirectCast(CType(flexgridAllRules.Rows(currentRow), RowCol).UserData, RuleCheckFlexGridRow))
                    End If
                End If

                flexgridRuleDetails_updateRowHeight()

                flexgridAllRules.Rows(0).Selected = False 'workaround for weird behavior of toggling selection of first row.
            End If
        End If
        flexgridAllRules.EndUpdate()

    End Sub

    ''' <summary>
    ''' Row heights in the details grid are set from the text in column 1. Empty rows get 60. The
    ''' additional-information button row gets at least one font line. All other rows get at least
    ''' 60, e.g. a computed height of 25 becomes 60 and 90 stays 90.
    ''' </summary>
    Public Sub flexgridRuleDetails_updateRowHeight()
        Dim textOfRow As String
        flexgridRuleDetails.BeginUpdate()
        For rowIndex As Integer = 0 To flexgridRuleDetails.Rows.Count - 1 Step 1
            textOfRow = ""
            ' A Nothing cell leaves the text empty, so that row gets the fixed height of 60.
            If Not IsNothing(flexgridRuleDetails.GetData(rowIndex, 1)) Then
                textOfRow = flexgridRuleDetails.GetDataDisplay(rowIndex, 1)
            End If

            If String.IsNullOrEmpty(textOfRow) Then
                flexgridRuleDetails.Rows(rowIndex).Height = 60
            Else
                If Not IsNothing(flexgridRuleDetails.GetUserData(rowIndex, 0)) AndAlso flexgridRuleDetails.GetUserData(rowIndex, 0).ToString = "additionalInformationButton" Then

                    flexgridRuleDetails.Rows(rowIndex).Height = Math.Max(CInt(RulesOperator.calculateTextHeight(textOfRow, flexgridRuleDetails)), flexgridRuleDetails.Font.Height)

                Else
                    flexgridRuleDetails.Rows(rowIndex).Height = Math.Max(CInt(RulesOperator.calculateTextHeight(textOfRow, flexgridRuleDetails)), 60)
                End If
            End If
        Next rowIndex
        flexgridRuleDetails.EndUpdate()
    End Sub


    Private Sub flexgridRuleDetails_MouseUp(sender As Object, e As EventArgs) Handles flexgridRuleDetails.MouseUp
        ' The action runs only when the mouse is released over the row that is current. A press on
        ' one button row followed by a release on another row does nothing.
        If flexgridRuleDetails.MouseRow = flexgridRuleDetails.Row Then
            flexgridAllRules.BeginUpdate()
            ' Column 0's UserData names the button on that row. Each action changes the rule's
            ' status first and then reruns whichever rule check ran last, single process or all
            ' processes, so both grids show the new status.
            If flexgridRuleDetails.Rows.Count > 0 AndAlso flexgridRuleDetails.GetUserData(flexgridRuleDetails.Row, 0) Is "ignoreButton" Then
                RulesOperator.ToggleIgnoreSelectedRule()
                If RulesOperator.LastRuleCheckWasSingleProcess Then
                    ruleCheckSingleProcess(sender, e)
                Else
                    ruleCheckAllProcesses(sender, e)
                End If
            End If
            If flexgridRuleDetails.Rows.Count > 0 AndAlso flexgridRuleDetails.GetUserData(flexgridRuleDetails.Row, 0) Is "raiseSatisfiedButton" Then
                RulesOperator.SetIndeterminedRuleTo(RulesOperator.RuleUserStatus.Satisfied.ToString)
                If RulesOperator.LastRuleCheckWasSingleProcess Then
                    ruleCheckSingleProcess(sender, e)
                Else
                    ruleCheckAllProcesses(sender, e)
                End If
            End If
            ' Both the warning and the error button set the user status to Raised.
            If flexgridRuleDetails.Rows.Count > 0 AndAlso (flexgridRuleDetails.GetUserData(flexgridRuleDetails.Row, 0) Is "raiseWarningButton" Or flexgridRuleDetails.GetUserData(flexgridRuleDetails.Row, 0) Is "raiseErrorButton") Then
                RulesOperator.SetIndeterminedRuleTo(RulesOperator.RuleUserStatus.Raised.ToString)
                If RulesOperator.LastRuleCheckWasSingleProcess Then
                    ruleCheckSingleProcess(sender, e)
                Else
                    ruleCheckAllProcesses(sender, e)
                End If
            End If
            If flexgridRuleDetails.Rows.Count > 0 AndAlso flexgridRuleDetails.GetUserData(flexgridRuleDetails.Row, 0) Is "raiseIndeterminedButton" Then
                RulesOperator.SetIndeterminedRuleTo(RulesOperator.RuleUserStatus.Indetermined.ToString)

                If RulesOperator.LastRuleCheckWasSingleProcess Then
                    ruleCheckSingleProcess(sender, e)
                Else
                    ruleCheckAllProcesses(sender, e)
                End If
            End If

            ' This button only opens a dialog, so no rule check is rerun.
            If flexgridRuleDetails.Rows.Count > 0 AndAlso flexgridRuleDetails.GetUserData(flexgridRuleDetails.Row, 0) Is "additionalInformationButton" Then
                showAdditionalInformationDialog(RulesOperator.getAdditionalInfoText)
            End If



            ' Rows are re-sized in pairs. The even row (index - 1) gets the default height, and
            ' the odd row is sized to the text in column 1, or to one font line when that text is
            ' empty. The loop starts at 1 and steps by 2, so every pass addresses one rule's pair.
            For index As Integer = 1 To flexgridAllRules.Rows.Count - 1 Step 2
                flexgridAllRules.Rows(index - 1).Height = flexgridAllRules.Rows.DefaultSize
                If flexgridAllRules.GetData(index, 1).ToString = "" Then
                    flexgridAllRules.Rows(index).Height = flexgridAllRules.Font.Height
                Else
                    flexgridAllRules.Rows(index).Height = CInt(RulesOperator.calculateTextHeight(flexgridAllRules.GetData(index, 1).ToString, flexgridAllRules))
                End If
            Next
            flexgridRuleDetails.FocusRect = FocusRectEnum.None
            ' This pairs with BeginUpdate above. Both sit inside the same If, so the grid is never
            ' left in update mode.
            flexgridAllRules.EndUpdate()
        End If


    End Sub

    Private Sub ribbonButtonCopyRuleCheckResultToClipboard_Click(sender As Object, e As EventArgs) Handles ribbonButtonCopyRuleCheckResultToClipboard.Click
        ' The RTF is loaded into a hidden RichTextBox so that Copy places it on the clipboard as
        ' formatted text. The box is disposed right after copying.
        Dim ClipboardRichTextBox As New RichTextBox
        ClipboardRichTextBox.Rtf = RulesOperator.GetCheckResultForClipBoard(SystemFonts.MenuFont)
        ' Mono's SelectAll selects nothing after the Rtf is set; Select takes the whole text on
        ' both platforms.
        ClipboardRichTextBox.Select(0, ClipboardRichTextBox.TextLength)
        ClipboardRichTextBox.Copy()
        ClipboardRichTextBox.Dispose()

    End Sub
#End Region

    Private Sub ribbonButtonFillinTestCreateTextFile_Click(sender As Object, e As EventArgs) Handles ribbonButtonFillinTestCreateTextFile.Click
        FileHandling.createTextFile()
    End Sub

    '''<summary> 
    ''' Description:
    ''' In this method, if the return key is pressed and the search text isnt empty, the method shows the
    ''' relevant search results
    '''</summary>
    Private Sub SearchBox_KeyDown(sender As Object, e As KeyEventArgs) Handles SearchBox.KeyDown
        Dim MyComboBox As System.Windows.Forms.ComboBox = DirectCast(sender, System.Windows.Forms.ComboBox)
        ' Only the English and German placeholder texts are skipped. Any other text, including
        ' text the user typed, is searched with the current process as context.
        If e.KeyCode = Keys.Enter AndAlso Not (MyComboBox.Text = "Insert search term..." Or MyComboBox.Text = "Suchbegriff eingeben...") Then
            SearchGui.performSearch(MyComboBox.Text, AssessmentTool.CurrentProcess.ProcessId)
        End If
    End Sub

    '''<summary> 
    ''' Description:
    ''' In this method, if the checked state changes in this radio button it will show/not show the 
    ''' search results in all of the processes
    '''</summary>
    Private Sub RadioButtonAllProcesses_Click(sender As Object, e As EventArgs) Handles RadioButtonAllProcesses.CheckedChanged

        Dim MyRadioButton As System.Windows.Forms.RadioButton = DirectCast(sender, System.Windows.Forms.RadioButton)
        ' The setting is stored as the string "True" or "False", both in the user settings and
        ' under its registry key.
        AssessmentTool.UserSettings.SearchAllProcesses = MyRadioButton.Checked.ToString
        ChangedUserSetting(RegistryName.KeySearchAllProcesses, MyRadioButton.Checked.ToString)

        ' Changing the search scope reruns the current search so the results match the new scope.
        ' Focus then returns to the search box.
        If Not (SearchBox.Text = "Insert search term..." Or SearchBox.Text = "Suchbegriff eingeben...") Then
            SearchGui.performSearch(SearchBox.Text, AssessmentTool.CurrentProcess.ProcessId)
            SearchBox.Focus()
        End If
    End Sub

    '''<summary> 
    ''' Description:
    ''' In this method, if the checked state changes in this radio button it will show/not show the 
    ''' search results in this process
    '''</summary>
    Private Sub RadioButtonThisProcess_Click(sender As Object, e As EventArgs) Handles RadioButtonThisProcess.CheckedChanged

        Dim MyRadioButton As System.Windows.Forms.RadioButton = DirectCast(sender, System.Windows.Forms.RadioButton)
        AssessmentTool.UserSettings.SearchThisProcess = MyRadioButton.Checked.ToString
        ChangedUserSetting(RegistryName.KeySearchThisProcess, MyRadioButton.Checked.ToString)

        If Not (SearchBox.Text = "Insert search term..." Or SearchBox.Text = "Suchbegriff eingeben...") Then
            SearchGui.performSearch(SearchBox.Text, AssessmentTool.CurrentProcess.ProcessId)
            SearchBox.Focus()
        End If
    End Sub
    '''<summary> 
    ''' Description:
    ''' In this method, if the checked state changes in this checkbox it will show/not show the 
    ''' search results in Doc-List tab
    '''</summary>
    Private Sub CheckBoxDocList_Click(sender As Object, e As EventArgs) Handles CheckBoxDocList.CheckedChanged

        Dim MyCheckBox As System.Windows.Forms.CheckBox = DirectCast(sender, System.Windows.Forms.CheckBox)
        ' This is the same pattern as the scope radio buttons: store the flag as a string, persist
        ' it, and rerun any current search.
        AssessmentTool.UserSettings.SearchDocList = MyCheckBox.Checked.ToString
        ChangedUserSetting(RegistryName.KeySearchDocList, MyCheckBox.Checked.ToString)

        If Not (SearchBox.Text = "Insert search term..." Or SearchBox.Text = "Suchbegriff eingeben...") Then
            SearchGui.performSearch(SearchBox.Text, AssessmentTool.CurrentProcess.ProcessId)
            SearchBox.Focus()
        End If
    End Sub
    '''<summary> 
    ''' Description:
    ''' In this method, if the checked state changes in this checkbox it will show/not show the 
    ''' search results in Notes tab
    '''</summary>
    Private Sub CheckBoxNotes_Click(sender As Object, e As EventArgs) Handles CheckBoxNotes.CheckedChanged

        Dim MyCheckBox As System.Windows.Forms.CheckBox = DirectCast(sender, System.Windows.Forms.CheckBox)
        AssessmentTool.UserSettings.SearchNotes = MyCheckBox.Checked.ToString
        ChangedUserSetting(RegistryName.KeySearchNotes, MyCheckBox.Checked.ToString)

        If Not (SearchBox.Text = "Insert search term..." Or SearchBox.Text = "Suchbegriff eingeben...") Then
            SearchGui.performSearch(SearchBox.Text, AssessmentTool.CurrentProcess.ProcessId)
            SearchBox.Focus()
        End If
    End Sub
    '''<summary> 
    ''' Description:
    ''' In this method, if the checked state changes in this checkbox it will show/not show the 
    ''' search results in PAM tab
    '''</summary>
    Private Sub CheckBoxPAM_Click(sender As Object, e As EventArgs) Handles CheckBoxPAM.CheckedChanged

        Dim MyCheckBox As System.Windows.Forms.CheckBox = DirectCast(sender, System.Windows.Forms.CheckBox)
        AssessmentTool.UserSettings.SearchPAM = MyCheckBox.Checked.ToString
        ChangedUserSetting(RegistryName.KeySearchPAM, MyCheckBox.Checked.ToString)

        If Not (SearchBox.Text = "Insert search term..." Or SearchBox.Text = "Suchbegriff eingeben...") Then
            SearchGui.performSearch(SearchBox.Text, AssessmentTool.CurrentProcess.ProcessId)
            SearchBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Description: 
    ''' When C1FlexGridFindings Row entry is clicked, appropriate tabs etc will be opened
    ''' </summary>
    Private Sub C1FlexGridFindings_Click(sender As Object, e As EventArgs) Handles C1FlexGridFindings.Click
        SearchGui.focusOnMatch()
    End Sub

    '''<summary> 
    ''' Description:
    ''' Selects the entered word in W4.1 category search box. Prevents a user-experienced "bug" 
    ''' that after using the search function one needs to click on the search box to insert a term.
    '''</summary>
    Private Sub C1DockingTab1_SelectedTabChanged(sender As Object, e As EventArgs) Handles C1DockingTab1.SelectedTabChanged
        ' Focus goes to the search box only when the search tab, index 2, is the one shown.
        If C1DockingTab1.SelectedIndex = 2 Then
            Try
                SearchBox.Focus()

            Catch ex As Exception

            End Try
        End If
    End Sub

    '''<summary> 
    ''' Description:
    ''' Selects the entered word in W4.1 category search box. Prevents a user-experienced "bug" 
    ''' that after using the search function one needs to click on the search box to insert a term.
    '''</summary>
    Private Sub C1DockingTab1_Enter(sender As Object, e As EventArgs) Handles C1DockingTab1.Enter
        If C1DockingTab1.SelectedIndex = 2 Then
            Try
                SearchBox.Focus()

            Catch ex As Exception

            End Try
        End If
    End Sub
    '''<summary> 
    ''' Description:
    ''' Selects the entered word in W4.1 category search box. Prevents a user-experienced "bug" 
    ''' that after using the search function one needs to click on the search box to insert a term.
    '''</summary>
    Private Sub C1DockingTabPageSearch_Enter(sender As Object, e As EventArgs) Handles C1DockingTabPageSearch.Enter
        If C1DockingTab1.SelectedIndex = 2 Then
            Try
                SearchBox.Focus()

            Catch ex As Exception

            End Try
        End If
    End Sub
    '''<summary> 
    ''' Description:
    ''' Opens the search tab and focuses the search box when Ctrl+F is pressed.
    '''</summary>
    Private Sub MainWindow_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' In Visual Basic, = binds tighter than And, so this reads as Ctrl plus F with neither
        ' Shift nor Alt. The shortcut only works while ribbonTabStep2 is selected.
        If ribbonTabStep2.Selected AndAlso (e.Control And e.KeyCode = Keys.F And Not e.Shift And Not e.Alt) Then
            Try
                ' Index 2 is the tab that holds SearchBox. Any exception from switching tabs or
                ' focusing is ignored.
                C1DockingTab1.SelectedIndex = 2
                SearchBox.Focus()

            Catch ex As Exception

            End Try
        End If
    End Sub

    '''<summary> 
    ''' Description:
    ''' In this method, the relevant search results are shown when the user clicks the search button
    '''</summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click

        If Not (SearchBox.Text = "Insert search term..." Or SearchBox.Text = "Suchbegriff eingeben...") Then
            SearchGui.performSearch(SearchBox.Text, AssessmentTool.CurrentProcess.ProcessId)
            SearchBox.Focus()
        End If
    End Sub

    '''<summary> 
    ''' Description:
    ''' If the user selects a word in the SearchBox the method perfroms the search
    ''' if its differnt then the "Insert search term..." and "Suchbegriff eingeben..."
    '''</summary>
    Private Sub SearchBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SearchBox.SelectedIndexChanged

        If Not (SearchBox.Text = "Insert search term..." Or SearchBox.Text = "Suchbegriff eingeben...") Then
            SearchGui.performSearch(SearchBox.Text, AssessmentTool.CurrentProcess.ProcessId)
        End If
    End Sub

    Private Sub flexgridRuleDetails_MouseEnterCell(sender As Object, e As RowColEventArgs) Handles flexgridRuleDetails.MouseEnterCell
        ' Only rows whose column-0 UserData contains "Button" act as clickable actions, so only
        ' those are highlighted on hover.
        If Not IsNothing(flexgridRuleDetails.GetUserData(e.Row, 0)) AndAlso flexgridRuleDetails.GetUserData(e.Row, 0).ToString.Contains("Button") Then
            flexgridRuleDetails.Rows(e.Row).Style = flexgridRuleDetails.Styles.Highlight
        End If
    End Sub

    Private Sub flexgridRuleDetails_MouseLeaveCell(sender As Object, e As RowColEventArgs) Handles flexgridRuleDetails.MouseLeaveCell
        ' Rows can disappear between entering and leaving a cell, because the whole details grid
        ' is cleared and rebuilt. The bounds check keeps Rows(e.Row) inside the current row count.
        If e.Row < flexgridRuleDetails.Rows.Count AndAlso Not IsNothing(flexgridRuleDetails.GetUserData(e.Row, 0)) AndAlso flexgridRuleDetails.GetUserData(e.Row, 0).ToString.Contains("Button") Then
            flexgridRuleDetails.Rows(e.Row).Style = flexgridRuleDetails.Styles.Normal
            flexgridRuleDetails.SelectionMode = SelectionModeEnum.CellRange
        End If
        flexgridRuleDetails.FocusRect = FocusRectEnum.None
    End Sub

    Private Sub flexgridRuleDetails_MouseDown(sender As Object, e As MouseEventArgs) Handles flexgridRuleDetails.MouseDown

        ' Any exception from reading the current row is ignored, so a mouse press on the grid
        ' never fails.
        Try
            If Not IsNothing(flexgridRuleDetails.GetUserData(flexgridRuleDetails.Row, 0)) AndAlso flexgridRuleDetails.GetUserData(flexgridRuleDetails.Row, 0).ToString.Contains("Button") Then
                flexgridRuleDetails.Rows(flexgridRuleDetails.Row).Style = flexgridRuleDetails.Styles.Focus
                flexgridRuleDetails.FocusRect = FocusRectEnum.Heavy
            End If
        Catch ex As Exception

        End Try



    End Sub

    Private Enum EnumFillAllSliders
        ReallyAll
        Selected
    End Enum

    Private Enum ShowMessageBox
        No
        Yes
    End Enum

End Class
'### End Part (Class or Structure) declaration/definition ###
