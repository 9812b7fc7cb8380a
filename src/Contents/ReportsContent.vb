' Backs the reports page of the main window: four template tabs (Word, PowerPoint, HTML settings,
' Excel), buttons that hand report generation to ReportGui, and template grids whose selection
' changes go to FlexGridGui. When the matching activation feature is on, right-clicking a Word or
' PowerPoint grid selects the clicked cell and builds a context menu. Its items edit, copy, or
' open the folder of the selected template; each one finds its grid again through the item's
' "FlexGridName" parameter and reads the path from column 2 of the grid's RowSel. Switching tabs
' sets which ribbon controls are visible, refills the grid, and restores the tree expansion state
' saved in FlexGridGui when the Word or PowerPoint tab was left. A status panel beside the
' generate buttons shows red or green for rule checking, saving and rating of the current
' assessment.
Imports System.IO
Imports Torrelio.Activation
Imports Torrelio.Activation.ActivationFeatures
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.MainWindowDependent
Imports Torrelio.QuestTool.Reporting
Imports Torrelio.QuestTool.SupportingControls
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.RuleChecking
Imports C1.Win.C1FlexGrid

Namespace Contents
Public Class ReportsContent

    ''' <summary>
    ''' Holds the menu shown last. showContextMenu disposes it before building the next one, so this
    ''' class holds at most one menu at a time.
    ''' </summary>
    Private templateContextMenu As ContextMenuStrip

    ''' <summary>
    ''' The status panel is laid out right after InitializeComponent, because it sizes and colours
    ''' controls that InitializeComponent creates.
    ''' </summary>
    Sub New()
        InitializeComponent()
        AdjustGenerateReportButtonPanel()
        ' Binds the label's Font property to the Font property of the shared caption font object,
        ' so the label takes its font from that object rather than from the designer.
        LblReportSelectTemplate.DataBindings.Add("Font", ColorManager.Instance.FontMenuCaption, "Font")
    End Sub

#Region " Reports "

    Private Sub btnGenerateHTMLReport_Click(sender As Object, e As EventArgs) Handles btnReportGenerateHTMLReport.Click
        ReportGui.generateHTMLReport()
    End Sub

    Private Sub btnGetIdentifiers_Click(sender As Object, e As EventArgs) Handles btnGetIdentifiers.Click
    End Sub

    Private Sub btnGetTextForIdentifier_Click(sender As Object, e As EventArgs) Handles btnGetTextForIdentifier.Click
    End Sub

    Private Sub btnReportGenerateWordReport_Click(sender As Object, e As EventArgs) Handles btnReportGenerateWordReport.Click
        ReportGui.generateWordReport()
    End Sub

    ''' <summary>
    ''' Forwards selection changes only while the step-4 ribbon tab is enabled and the grid has a
    ''' row beyond row 0 (Rows.Count &gt; 1), so an empty grid never reaches flexGridReportClicked.
    ''' </summary>
    Private Sub FlexGridReportWordTemplateList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles FlexGridReportWordTemplateList.SelChange
        If MainWindow.ribbonTabStep4.Enabled Then
            Dim fg As C1FlexGrid = CType(sender, C1FlexGrid)
            If fg.Rows.Count > 1 Then
                FlexGridGui.flexGridReportClicked(fg)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Right-clicking first selects the cell under the mouse, so RowSel, which the menu and its
    ''' handlers read, is the clicked row rather than the earlier selection. Without the custom Word
    ''' template feature, no menu appears.
    ''' </summary>
    Private Sub FlexGridReportWordTemplateList_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles FlexGridReportWordTemplateList.MouseDown
        Dim fg As C1FlexGrid = CType(sender, C1FlexGrid)
        Dim currentColumn As Integer = fg.MouseCol
        Dim currentRow As Integer = fg.MouseRow

        If ActivationFeatures.FeatureReportCustomWordTemplates = True Then
            If (e.Button = MouseButtons.Right) Then
                Dim rg As CellRange = fg.GetCellRange(currentRow, currentColumn)
                fg.Select(rg, True)
                showContextMenu(fg, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like the Word grid's handler, but is gated by the custom PowerPoint template feature
    ''' instead.
    ''' </summary>
    Private Sub FlexGridReportPowerPointTemplateList_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles FlexGridReportPowerPointTemplateList.MouseDown
        Dim fg As C1FlexGrid = CType(sender, C1FlexGrid)
        Dim currentColumn As Integer = fg.MouseCol
        Dim currentRow As Integer = fg.MouseRow

        If ActivationFeatures.FeatureReportCustomPowerPointTemplates = True Then
            If (e.Button = MouseButtons.Right) Then
                Dim rg As CellRange = fg.GetCellRange(currentRow, currentColumn)
                fg.Select(rg, True)
                showContextMenu(fg, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh menu on each right-click with three items: edit, copy and open folder. Each
    ''' item is given the grid, and its handler later reads the grid's name back from
    ''' CustomParams("FlexGridName"). Nothing happens when RowSel is -1, meaning no row is selected.
    ''' </summary>
    Private Sub showContextMenu(ByVal flex As C1FlexGrid, ByVal e As MouseEventArgs)
        If flex.RowSel > -1 Then

            Dim isMsgSentRow As Boolean
            ' Rows that are not tree nodes are template files, and node rows are folders. Edit and
            ' copy act on files only, so both start disabled on a node row.
            isMsgSentRow = Not (flex.Rows(flex.RowSel).IsNode)
            Dim row As Row = flex.Rows(flex.RowSel)

            If templateContextMenu IsNot Nothing Then
                templateContextMenu.Dispose()
            End If
            Dim contextMenuOptions = New ContextMenuStrip()
            templateContextMenu = contextMenuOptions
            contextMenuOptions.Items.Clear()
            contextMenuOptions.RightToLeft = RightToLeft.No

            contextMenuOptions.DropShadowEnabled = True
            contextMenuOptions.DefaultDropDownDirection = ToolStripDropDownDirection.Right

            Dim item As New Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem(flex)
            item.Text = My.Resources.contextMenuCustomTemplatesEdit 'CustomTemplatesEdit
            AddHandler item.Click, AddressOf editItem
            contextMenuOptions.Items.Add(item)
            ' Edit stays enabled only for a file row whose column-2 path contains
            ' "CustomTemplates". A template stored elsewhere can therefore be copied but not
            ' edited.
            item.Enabled = isMsgSentRow
            If item.Enabled Then
                If Not row.Item(2).ToString().Contains("CustomTemplates") Then
                    item.Enabled = False
                End If
            End If

            item = New Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem(flex)
            item.Text = My.Resources.contextMenuCustomTemplatesCopy 'CustomTemplatesCopy
            AddHandler item.Click, AddressOf copyItem
            contextMenuOptions.Items.Add(item)
            item.Enabled = isMsgSentRow

            ' Open folder has no Enabled rule, because openExplorer handles both folder rows and
            ' file rows.
            item = New Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem(flex)
            item.Text = My.Resources.contextMenuCustomTemplatesOpenExplorer 'CustomTemplatesOpenExplorer
            AddHandler item.Click, AddressOf openExplorer
            contextMenuOptions.Items.Add(item)

            ' Opens the menu one pixel right of and below the click point, in the grid's
            ' coordinates.
            contextMenuOptions.Show(flex, New System.Drawing.Point(e.X + 1, e.Y + 1))
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected template in Word or PowerPoint, choosing the program by the grid the menu
    ''' item came from; any grid name other than the Word grid's falls to PowerPoint. If the
    ''' column-2 path is not an existing file, nothing happens and no message shows.
    ''' </summary>
    Private Sub editItem(ByVal sender As Object, ByVal e As EventArgs)
        Dim fileName As String = ""
        Dim proc As String = ""
        Dim tempItem As ExtendedToolStripMenuItem = CType(sender, ExtendedToolStripMenuItem)
        Dim fg As C1FlexGrid = Nothing
        If CType(tempItem.CustomParams("FlexGridName"), String) = FlexGridReportWordTemplateList.Name Then
            fg = FlexGridReportWordTemplateList
            proc = "WINWORD.EXE"
        Else
            fg = FlexGridReportPowerPointTemplateList
            proc = "POWERPNT.EXE"
        End If

        fileName = fg.Item(fg.RowSel, 2).ToString()
        If System.IO.File.Exists(fileName) Then
            Dim psi As New System.Diagnostics.ProcessStartInfo
            psi.FileName = proc
            ' The path is quoted after the /t switch so that a name with spaces, such as /t "My
            ' Template.dot", reaches the program as one argument.
            psi.Arguments = "/t """ + fileName + """"
            Try
                System.Diagnostics.Process.Start(psi)
            Catch ex As Exception
                ' Where the desktop lacks the program, the error shows, as the exception dialog of
                ' Windows Forms does; Mono ends the program on an exception from a menu click instead.
                MessageBoxes.showErrorMessageBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected template under a name ending in " - Kopie", numbered when such copies
    ''' already exist, then refills the grid and selects the new copy. Any failure along the way,
    ''' including creating the folder or the copy itself, ends in a single error box.
    ''' </summary>
    Private Sub copyItem(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim fileName As String = ""
            Dim tempItem As ExtendedToolStripMenuItem = CType(sender, ExtendedToolStripMenuItem)
            Dim fg As C1FlexGrid = Nothing
            If CType(tempItem.CustomParams("FlexGridName"), String) = FlexGridReportWordTemplateList.Name Then
                fg = FlexGridReportWordTemplateList
            Else
                fg = FlexGridReportPowerPointTemplateList
            End If

            fileName = fg.Item(fg.RowSel, 2).ToString()
            If System.IO.File.Exists(fileName) Then
                Dim sFileNameDeleteAfterCopyFrom As String = ""
                Dim sFileNameDeleteAfterCopyTo As String = ""
                Dim fi As New System.IO.FileInfo(fileName)
                Dim sFileName As String = System.IO.Path.GetFileNameWithoutExtension(fi.Name)
                ' Cuts the name at the last " - Kopie" so a copy of a copy starts from the base
                ' name. For example, "Report - Kopie (2)" becomes "Report", and the suffix and
                ' number are added again below.
                If sFileName.IndexOf(" - Kopie") > -1 Then
                    sFileName = sFileName.Substring(0, sFileName.LastIndexOf(" - Kopie"))
                End If
                Dim sFileExtension = fi.Extension
                Dim sDirectory As String = fi.DirectoryName
                ' A template outside any CustomTemplates folder is first passed through
                ' getDecrypt, and its copy goes under the custom templates path. Its extension is
                ' mapped from .syw to .dot and from .syp to .pot, and its name comes from column 1
                ' of the grid rather than from the file name.
                If Not sDirectory.Contains("CustomTemplates") Then
                    sFileNameDeleteAfterCopyFrom = Torrelio.QuestTool.Reporting.ReportGenerator.getDecrypt(fileName)
                    If sFileExtension = ".syw" Then
                        sFileExtension = ".dot"
                    End If
                    If sFileExtension = ".syp" Then
                        sFileExtension = ".pot"
                    End If
                    sFileName = fg.Item(fg.RowSel, 1).ToString()
                    sDirectory = PathConstants.Instance().CustomTemplatesPath
                    ' Keeps only the source's last folder name, so a template in a folder named
                    ' Standard is copied into the custom templates path plus "Standard\".
                    Dim sCustomDirLastPart As String = fi.DirectoryName
                    If sCustomDirLastPart.EndsWith("\") Then
                        sCustomDirLastPart = sCustomDirLastPart.Substring(0, sCustomDirLastPart.Length - 1)
                    End If
                    ' The platform's separator too, which Mono puts in FileInfo paths.
                    sCustomDirLastPart = sCustomDirLastPart.Substring(sCustomDirLastPart.LastIndexOfAny({"\"c, IO.Path.DirectorySeparatorChar}) + 1)
                    sDirectory = sDirectory + sCustomDirLastPart + "\"
                End If
                ' A custom template is copied into its own folder. Both branches end with the " -
                ' Kopie" suffix and a directory ending in a backslash.
                sFileName = sFileName + " - Kopie"
                If Not sDirectory.EndsWith("\") Then
                    sDirectory = sDirectory + "\"
                End If
                ' Creates the target folder when it is missing, as it can be on the first copy of
                ' a template into its custom folder.
                If Not System.IO.Directory.Exists(sDirectory) Then
                    System.IO.Directory.CreateDirectory(sDirectory)
                End If
                Dim dir As New System.IO.DirectoryInfo(sDirectory)
                Dim fiListInDir As List(Of String) = New List(Of String)
                Dim currentNumber As Integer = 1
                ' Finds the highest number among existing files with the same extension whose
                ' names start with the new base name, compared case-insensitively. With base
                ' "Report - Kopie" and files "Report - Kopie.dot" and "Report - Kopie (3).dot",
                ' the first leaves "", which does not parse. The second leaves " 3" once the
                ' parentheses are removed, which Integer.TryParse reads as 3.
                For Each fileInDir As System.IO.FileInfo In dir.GetFiles("*" + sFileExtension, System.IO.SearchOption.TopDirectoryOnly)
                    Dim sFileInDir As String = System.IO.Path.GetFileNameWithoutExtension(fileInDir.Name)
                    If sFileInDir.ToLower.StartsWith(sFileName.ToLower) Then
                        Dim sFileInDirLastPart As String = sFileInDir.Substring(sFileName.Length)
                        sFileInDirLastPart = sFileInDirLastPart.Replace("(", "")
                        sFileInDirLastPart = sFileInDirLastPart.Replace(")", "")
                        Dim tempNumberFile As Integer
                        If Integer.TryParse(sFileInDirLastPart, tempNumberFile) Then
                            If tempNumberFile > currentNumber Then
                                currentNumber = tempNumberFile
                            End If
                        End If
                        fiListInDir.Add(sFileInDir)
                    End If
                Next
                ' Any match at all forces a number one above the highest found, or 2 when no match
                ' carried a number. With the files above, the new name is "Report - Kopie
                ' (4).dot"; with only "Report - Kopie.dot" it is "Report - Kopie (2).dot"; with no
                ' match it is "Report - Kopie.dot".
                If fiListInDir.Count > 0 Then
                    sFileName = sFileName + " (" + (currentNumber + 1).ToString() + ")"
                End If
                sFileName = sFileName + sFileExtension
                sFileNameDeleteAfterCopyTo = sDirectory + sFileName
                If Not String.IsNullOrEmpty(sFileNameDeleteAfterCopyFrom) Then
                    ' The intermediate file from getDecrypt is deleted after copying, even if the
                    ' copy fails. A failed delete is ignored so the copy still counts.
                    Try
                        File.Copy(sFileNameDeleteAfterCopyFrom, sFileNameDeleteAfterCopyTo, True)
                    Finally
                        Try
                            File.Delete(sFileNameDeleteAfterCopyFrom)
                        Catch ex As Exception
                        End Try
                    End Try
                Else
                    ' A custom template is copied straight from its own path, with no getDecrypt
                    ' step.
                    File.Copy(fileName, sFileNameDeleteAfterCopyTo, True)
                End If
                ' Refills the grid so the new file appears, then searches from row 1 for the row
                ' whose column 2 equals the new path. That row is selected and, when it has a tree
                ' node, expanded and scrolled into view.
                FlexGridGui.Template_Added = True
                FlexGridGui.fillFlexGridReportWithTemplates(fg)
                For y = 1 To fg.Rows.Count - 1
                    Dim itemsRow1 = Not IsNothing(fg.Item(y, 2)) AndAlso fg.Item(y, 2).ToString().Equals(sFileNameDeleteAfterCopyTo)
                    If (itemsRow1) Then
                        fg.Row = y
                        fg.RowSel = y
                        Dim row As Row = fg.Rows(y)
                        If Not IsNothing(row.Node) Then
                            fg.Rows(y).Node.Expanded = True
                            fg.Rows(y).Node.EnsureVisible()
                        End If
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' The error text joins the resource message and the exception message with a space.
            MessageBoxes.showErrorMessageBox(My.Resources.msgErrorCannotCopyFile + " " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Windows Explorer on a folder. A node row's column 2 is taken as the folder itself, and
    ''' a file row's column 2 as a file whose directory is opened. If the path does not exist, no
    ''' process is started.
    ''' </summary>
    Private Sub openExplorer(ByVal sender As Object, ByVal e As EventArgs)
        Dim fileName As String = ""
        Dim proc As String = ""
        Dim tempItem As ExtendedToolStripMenuItem = CType(sender, ExtendedToolStripMenuItem)
        Dim fg As C1FlexGrid = Nothing
        If CType(tempItem.CustomParams("FlexGridName"), String) = FlexGridReportWordTemplateList.Name Then
            fg = FlexGridReportWordTemplateList
            proc = "WINWORD.EXE"
        Else
            fg = FlexGridReportPowerPointTemplateList
            proc = "POWERPNT.EXE"
        End If

        Dim sDir As String = ""
        Dim s As String = fg.Item(fg.RowSel, 2).ToString()
        Dim row As Row = fg.Rows(fg.RowSel)
        If row.IsNode Then
            If System.IO.Directory.Exists(s) Then
                sDir = s
            End If
        Else
            If System.IO.File.Exists(s) Then
                Dim fi As New System.IO.FileInfo(s)
                sDir = fi.DirectoryName
            End If
        End If
        If Not String.IsNullOrEmpty(sDir) Then
            Try
                System.Diagnostics.Process.Start("explorer.exe", sDir)
            Catch ex As Exception
                ' Where the desktop lacks the program, the error shows, as the exception dialog of
                ' Windows Forms does; Mono ends the program on an exception from a menu click instead.
                MessageBoxes.showErrorMessageBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rule as the Word grid's selection handler.
    ''' </summary>
    Private Sub FlexGridReportPowerPointTemplateList_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles FlexGridReportPowerPointTemplateList.SelChange
        If MainWindow.ribbonTabStep4.Enabled Then
            Dim fg As C1FlexGrid = CType(sender, C1FlexGrid)
            If fg.Rows.Count > 1 Then
                FlexGridGui.flexGridReportClicked(fg)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each tab sets which ribbon controls show. The options group appears only on the Word tab,
    ''' the charts toggle and description combo on every tab but Excel, the Excel toggle only on
    ''' Excel, and show-values on all four. The Word and PowerPoint grids are refilled and
    ''' previewed, then get back the node state stored by their tab's Leave handler.
    ''' </summary>
    Private Sub TabReportTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabReportTemplates.SelectedIndexChanged

        Dim tab As TabControl = CType(sender, TabControl)
        Dim index As Integer = tab.SelectedIndex
        If index = tab.TabPages.IndexOf(TabReportWordTemplates) Then
            MainWindow.ribbonGroupReportsOptions.Visible = True
            MainWindow.ribbonGroupReportingShowValues.Visible = True
            MainWindow.ribbonToggleButtonReportsIncludeCharts.Visible = True
            MainWindow.ribbonComboBoxReportsDescription.Visible = True
            MainWindow.ribbonToggleButtonReportsShowExcel.Visible = False

            FlexGridGui.fillFlexGridReportWithTemplates(FlexGridReportWordTemplateList)
            FlexGridGui.reportShowPreview(FlexGridReportWordTemplateList)
            ReportTreeStates.loadNodeState(MainWindow.ReportsContent.FlexGridReportWordTemplateList, FlexGridGui.TreeState_WORD)
            ' Only the Word tab runs the status panel layout again.
            AdjustGenerateReportButtonPanel()
        ElseIf index = tab.TabPages.IndexOf(TabReportPowerPointTemplates) Then
            MainWindow.ribbonGroupReportsOptions.Visible = False
            MainWindow.ribbonGroupReportingShowValues.Visible = True
            MainWindow.ribbonToggleButtonReportsIncludeCharts.Visible = True
            MainWindow.ribbonComboBoxReportsDescription.Visible = True
            MainWindow.ribbonToggleButtonReportsShowExcel.Visible = False

            FlexGridGui.fillFlexGridReportWithTemplates(FlexGridReportPowerPointTemplateList)
            FlexGridGui.reportShowPreview(FlexGridReportPowerPointTemplateList)
            ReportTreeStates.loadNodeState(MainWindow.ReportsContent.FlexGridReportPowerPointTemplateList, FlexGridGui.TreeState_PP)
        ElseIf index = tab.TabPages.IndexOf(TabReportHTMLSettings) Then
            MainWindow.ribbonGroupReportsOptions.Visible = False
            MainWindow.ribbonGroupReportingShowValues.Visible = True
            MainWindow.ribbonToggleButtonReportsIncludeCharts.Visible = True
            MainWindow.ribbonComboBoxReportsDescription.Visible = True
            MainWindow.ribbonToggleButtonReportsShowExcel.Visible = False

            ' The HTML tab has no template grid, so the preview is called with Nothing.
            FlexGridGui.reportShowPreview(Nothing)
        ElseIf index = tab.TabPages.IndexOf(TabReportExcelTemplates) Then
            MainWindow.ribbonGroupReportsOptions.Visible = False
            MainWindow.ribbonGroupReportingShowValues.Visible = True
            MainWindow.ribbonToggleButtonReportsIncludeCharts.Visible = False
            MainWindow.ribbonComboBoxReportsDescription.Visible = False
            MainWindow.ribbonToggleButtonReportsShowExcel.Visible = True
            ' The Excel grid is refilled without a preview call or a saved tree state.
            FlexGridGui.fillFlexGridReportWithTemplates(FlexGridReportExcelTemplateList)
        End If

    End Sub

    ''' <summary>
    ''' Stores the Word grid's node state in FlexGridGui.TreeState_WORD whenever the Word tab loses
    ''' focus, for the Word branch of SelectedIndexChanged to restore.
    ''' </summary>
    Private Sub TabReportTemplates_SaveTreeStateWORDbeforeIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabReportWordTemplates.Leave
        FlexGridGui.TreeState_WORD = ReportTreeStates.saveNodeState(MainWindow.ReportsContent.FlexGridReportWordTemplateList, "")
    End Sub

    ''' <summary>
    ''' Stores the PowerPoint grid's node state in FlexGridGui.TreeState_PP, in the same way as the
    ''' Word tab.
    ''' </summary>
    Private Sub TabReportTemplates_SaveTreeStatePPbeforeIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabReportPowerPointTemplates.Leave
        FlexGridGui.TreeState_PP = ReportTreeStates.saveNodeState(MainWindow.ReportsContent.FlexGridReportPowerPointTemplateList, "")
    End Sub

    Private Sub btnReportGeneratePowerPointReport_Click(sender As Object, e As EventArgs) Handles btnReportGeneratePowerPointReport.Click
        ReportGui.generatePowerPointReport()
    End Sub

    Private Sub ToolStripGetIdentifiers_Click(ByVal sender As Object, ByVal e As EventArgs)
        ReportGui.getAllIdentifiers()
    End Sub

    ''' <summary>
    ''' Public entry point that redraws the preview for the selected Word or PowerPoint tab. When
    ''' any other tab is selected, nothing is done.
    ''' </summary>
    Public Sub descriptionChanged()
        Dim tab As TabControl = Me.TabReportTemplates
        Dim index As Integer = tab.SelectedIndex
        If index = tab.TabPages.IndexOf(TabReportWordTemplates) Then
            FlexGridGui.reportShowPreview(FlexGridReportWordTemplateList)
        ElseIf index = tab.TabPages.IndexOf(TabReportPowerPointTemplates) Then
            FlexGridGui.reportShowPreview(FlexGridReportPowerPointTemplateList)
        End If
    End Sub

    ''' <summary>
    ''' Refills and previews the Word grid, then gives it focus again.
    ''' </summary>
    Private Sub btnRefreshWordTemplates_Click(sender As Object, e As EventArgs) Handles btnRefreshWordTemplates.Click
        FlexGridGui.fillFlexGridReportWithTemplates(FlexGridReportWordTemplateList)
        FlexGridGui.reportShowPreview(FlexGridReportWordTemplateList)
        FlexGridReportWordTemplateList.Focus()
    End Sub

    ''' <summary>
    ''' Refills and previews the PowerPoint grid, then gives it focus again.
    ''' </summary>
    Private Sub btnRefreshPowerPointTemplates_Click(sender As Object, e As EventArgs) Handles btnRefreshPowerPointTemplates.Click
        FlexGridGui.fillFlexGridReportWithTemplates(FlexGridReportPowerPointTemplateList)
        FlexGridGui.reportShowPreview(FlexGridReportPowerPointTemplateList)
        FlexGridReportPowerPointTemplateList.Focus()
    End Sub

#Region " Add variables "

#End Region

    ''' <summary>
    ''' Lays out and colours the status panel. The right part is fixed at 240 pixels and the left
    ''' part gets the rest, so a 900-pixel panel gives 660 to the left. Each indicator shows green
    ''' (0, 192, 0) with its OK label, or red with its not-OK label.
    ''' </summary>
    Public Sub AdjustGenerateReportButtonPanel()

        pnlRCGenReportRight.Width = 240
        pnlRCGenReportLeft.Width = pnlRCGenReport.Width - pnlRCGenReportRight.Width

        'Implement new rule checking
        If FeatureRuleChecking And RulesOperator.RuleFileIsValid Then

            ' The rules indicator appears only when the rule-checking feature is on and the rule
            ' file is valid; And evaluates both sides. Green means the rules were checked and no
            ' user value has changed since.
            pnlRCGenReportRightRulesChecked.Visible = True
            lblReportRightRulesChecked.Visible = True

            If RulesOperator.RulesCheckedAndNoUserValueHasChanged Then
                pnlRCGenReportRightRulesChecked.BackColor = Color.FromArgb(0, 192, 0)
                lblReportRightRulesCheckedNotOK.Visible = False
                lblReportRightRulesCheckedOK.Visible = True
            Else
                pnlRCGenReportRightRulesChecked.BackColor = Color.Red
                lblReportRightRulesCheckedNotOK.Visible = True
                lblReportRightRulesCheckedOK.Visible = False
            End If
        Else
            ' Without rule checking, all four rule controls are hidden, so no earlier status stays
            ' visible.
            lblReportRightRulesCheckedOK.Visible = False
            lblReportRightRulesCheckedNotOK.Visible = False
            pnlRCGenReportRightRulesChecked.Visible = False
            lblReportRightRulesChecked.Visible = False
        End If


        'implement bg colors for assSaved-pnl
        If Not IsNothing(AssessmentTool) Then
            ' When AssessmentTool is Nothing, the saved and rated indicators keep whatever state
            ' they had.
            If (AssessmentTool.CurrentAssessmentUserValueChanged = False) Then
                pnlRCGenReportRightAssSaved.BackColor = Color.FromArgb(0, 192, 0)
                lblReportRightAssessmentSavedNotOK.Visible = False
                lblReportRightAssessmentSavedOK.Visible = True
            Else
                pnlRCGenReportRightAssSaved.BackColor = Color.Red
                lblReportRightAssessmentSavedOK.Visible = False
                lblReportRightAssessmentSavedNotOK.Visible = True
            End If
        End If

        'implement bg colors for rated-pnl
        If Not IsNothing(AssessmentTool) Then
            ' CheckAllFilledOut is called before AllFilledOut is read, on every layout pass.
            AssessmentTool.CheckAllFilledOut()

            If (AssessmentTool.AllFilledOut = True) Then
                pnlRCGenReportRightRatingChecked.BackColor = Color.FromArgb(0, 192, 0)
                lblReportRightAssessmentRatedNotOK.Visible = False
                lblReportRightAssessmentRatedOK.Visible = True
            Else
                pnlRCGenReportRightRatingChecked.BackColor = Color.Red
                lblReportRightAssessmentRatedNotOK.Visible = True
                lblReportRightAssessmentRatedOK.Visible = False
            End If
        End If


    End Sub

    Private Sub btnReportGenerateExcelReport_Click(sender As Object, e As EventArgs) Handles btnReportGenerateExcelReport.Click
        ReportGui.generateMSExcelReport()
    End Sub

    ''' <summary>
    ''' The Excel grid follows the same selection rule as the Word grid.
    ''' </summary>
    Private Sub FlexGridReportExcelTemplateList_SelChanged(sender As Object, e As EventArgs) Handles FlexGridReportExcelTemplateList.SelChange
        If MainWindow.ribbonTabStep4.Enabled Then
            Dim fg As C1FlexGrid = CType(sender, C1FlexGrid)
            If fg.Rows.Count > 1 Then
                FlexGridGui.flexGridReportClicked(fg)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Calls generateExcelReport, which is separate from the generateMSExcelReport used by the
    ''' Excel button.
    ''' </summary>
    Private Sub btnReportGenerateOldExcelReport_Click(sender As Object, e As EventArgs)
        ReportGui.generateExcelReport()
    End Sub
#End Region

End Class
End Namespace
