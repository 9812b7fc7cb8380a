' Builds and refreshes the C1FlexGrid navigation trees of the main window's Prepare, Fill-in,
' Analyze and Reports tabs from the data held by the IQuestToolOperator given to the constructor,
' and turns user edits in those grids back into per-process user values saved through that same
' operator. Each row is added with AddItem as a pipe-separated string. Prepare grids keep the
' process id in column 3, fill-in grids in column 4, and both keep the assessment order in column
' 5, padded to five digits so that an ascending sort on that column restores assessment order.
' initializeNavigationTrees has to run before the build methods, which keep or expect a first row
' in several grids. Every edit handler (checkbox, CL max, instances, move buttons, drag and drop)
' saves through the operator and then rebuilds the trees that show the changed values.
Imports C1.Win.C1FlexGrid
Imports System.Drawing
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Reporting
Imports log4net
Imports Torrelio.QuestTool.Assessment.Languages
Imports Torrelio.QuestTool.SupportingControls

Namespace MainWindowDependent
    Public Class FlexGridGui
        ''' <summary>
        ''' Source of all assessment data and target of all saved user values; set once by the
        ''' constructor and used by every build and update method.
        ''' </summary>
        Private assTool As IQuestToolOperator
        'Variables needed to provide move controls of assessment order (to keep track over which flexgrid row the user is) 
        Private currentMouseOverProcess As String = ""
        ''' <summary>
        ''' Order number parsed from column 5 of the hovered row; 0 when the pointer is not over a
        ''' usable row. Compared with 1 and with the total process and GQ count to decide which move
        ''' buttons to show.
        ''' </summary>
        Private currentMouseOverAssessmentOrder As Integer = 0
        ''' <summary>
        ''' Copies of the hovered process and order taken at the end of every showMovingButtons
        ''' call. assessmentOrderChanged reads these copies because the click on a move button
        ''' arrives after the last hover update.
        ''' </summary>
        Private oldMouseOverProcess As String = ""
        Private oldMouseOverAssessmentOrder As Integer = 0
        ''' <summary>
        ''' Becomes True once initializeMovingButtons has added BtnUp and BtnDown; hideMovingButtons
        ''' only touches the buttons when it is set, so hiding before the first hover does nothing.
        ''' </summary>
        Private initizedButtons As Boolean = False
        Private stylesCounter As Integer = 1
        ''' <summary>
        ''' Plain storage behind the TreeState_WORD and TreeState_PP properties; nothing in this
        ''' class reads or changes them apart from those properties.
        ''' </summary>
        Private treestateword, treestatepowerpoint As String
        ''' <summary>
        ''' Plain storage behind Template_Added; this class only sets and returns it through the
        ''' property.
        ''' </summary>
        Private templateAdded As Boolean = False
#Region "Public and Protected Methods"

        ''' <summary>
        ''' Keeps the operator for the lifetime of this object; no grid is touched until one of the
        ''' initialize or build methods is called.
        ''' </summary>
        Sub New(ByRef assTool As IQuestToolOperator)
            Me.assTool = assTool
        End Sub
        ''' <summary>
        ''' Used to store the given hierarchy. Is saved to template accordingly
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TreeState_WORD As String
            Get
                Return treestateword
            End Get
            Set(value As String)
                treestateword = value
            End Set
        End Property
        ''' <summary>
        ''' Used to store the selected hierarchy in powerpoint, to compare with template content 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TreeState_PP As String
            Get
                Return treestatepowerpoint
            End Get
            Set(value As String)
                treestatepowerpoint = value
            End Set
        End Property
        Public Property Template_Added As Boolean
            Get
                Return templateAdded
            End Get
            Set(value As Boolean)
                templateAdded = value
            End Set
        End Property
        ''' <summary>
        ''' Puts every navigation grid into a known empty state with a single bold header row.
        ''' Prepare grids have a leading checkbox column, so their header strings start with "|";
        ''' fill-in grids start with the name. For example, with a maximum capability level setting
        ''' of "3" the prepare header becomes "|&lt;all processes text&gt;|CL 3||".
        ''' </summary>
        Public Sub initializeNavigationTrees()
            'initialize prepare grids
            Dim firstEntry As String = ""
            firstEntry = "|" & My.Resources.navTreeAllProcesses & "|CL " & assTool.UserSettings.MaxAssessedCapabilityLevel & "||"


            ' True for the prepare grids: their "inAssessment" column holds the checkbox, and its
            ' image is centred.
            setInitialNavigationTree(MainWindow.PrepareContent.FlexGridAllPrepare, True, firstEntry)
            setInitialNavigationTree(MainWindow.PrepareContent.FlexGridCategoryPrepare, True, firstEntry)

            firstEntry = "|" & My.Resources.navTreeGeneralQs & "| | |"
            setInitialNavigationTree(MainWindow.PrepareContent.FlexGridGQPrepare, True, firstEntry)

            'initialize the fillin grids and columns

            firstEntry = My.Resources.navTreeAllProcesses & "|" + "CL max" + "|CL|State"
            setInitialNavigationTree(MainWindow.FillinContent.FlexGridAllFillin, False, firstEntry)

            firstEntry = My.Resources.navTreeAllProcesses & "|" + "CL max" + "|CL|State"
            setInitialNavigationTree(MainWindow.FillinContent.FlexGridCategoryFillin, False, firstEntry)

            firstEntry = My.Resources.navTreeGeneralQs & "|" + "CL max" + "|CL|State"
            setInitialNavigationTree(MainWindow.FillinContent.FlexGridGQFillin, False, firstEntry)

            ' Column 3 of each fill-in grid is the state column. createFillInListEntry and
            ' updateFillInEntry put both an image and a text there, and the Stack display mode
            ' lets both show.
            CType(MainWindow.FillinContent.FlexGridAllFillin.Cols(3), C1.Win.C1FlexGrid.RowCol).StyleDisplay.Display = C1.Win.C1FlexGrid.DisplayEnum.Stack
            CType(MainWindow.FillinContent.FlexGridCategoryFillin.Cols(3), C1.Win.C1FlexGrid.RowCol).StyleDisplay.Display = C1.Win.C1FlexGrid.DisplayEnum.Stack
            CType(MainWindow.FillinContent.FlexGridGQFillin.Cols(3), C1.Win.C1FlexGrid.RowCol).StyleDisplay.Display = C1.Win.C1FlexGrid.DisplayEnum.Stack

            ' An empty first entry adds no header row, so the charts and findings grids start with
            ' no rows at all and buildChartsTree can use list positions as row indexes.
            firstEntry = ""
            setInitialNavigationTree(MainWindow.AnalyzeContent.FlexGridCharts, False, firstEntry)
            setInitialNavigationTree(MainWindow.C1FlexGridFindings, False, firstEntry)
        End Sub
        ''' <summary>
        ''' Clears the grid, sets up the tree in column 0 and adds firstEntry as row 0 when it is
        ''' not empty. ClipSeparators "|;" makes AddItem split its string into columns at each "|",
        ''' which every row string in this class depends on. When no header is added, the bold call
        ''' below finds no row 0; formatRow catches that and only logs it.
        ''' </summary>
        Private Sub setInitialNavigationTree(ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal firstColAsBool As Boolean, ByVal firstEntry As String)

            ' Every row is removed here, so the later Rows.Count check finds an empty grid; the
            ' row that is then bolded is the one added from firstEntry.
            flex.Rows.RemoveRange(0, flex.Rows.Count)
            If firstColAsBool Then
                flex.Cols("inAssessment").ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
            End If

            flex.Tree.Column = 0
            ' show tree symbols on all child levels
            flex.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Symbols Or C1.Win.C1FlexGrid.TreeStyleFlags.Lines Or C1.Win.C1FlexGrid.TreeStyleFlags.ButtonBar Or C1.Win.C1FlexGrid.TreeStyleFlags.Leaf
            flex.Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
            flex.Styles.Normal.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            flex.Styles.Normal.WordWrap = False


            If flex.Rows.Count > 0 Then
                flex.Rows.Remove(0)
            End If

            flex.ClipSeparators = "|;"

            If Not String.IsNullOrEmpty(firstEntry) Then
                flex.AddItem(firstEntry)
            End If

            flexgrid_setrowstylebold(flex, 0)

            flex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
            ' Collapses the tree to its top level so that only the header node shows until the
            ' build methods add rows.
            flex.Tree.Show(0)
            flex.Redraw = True
        End Sub
        ''' <summary>
        ''' Sets up and fills the Word, PowerPoint and Excel template lists in turn.
        ''' fillFlexGridReportWithTemplates clears and sets up its grid again itself, so it also
        ''' works when called on its own.
        ''' </summary>
        Public Sub initializeReportFlexGrids()
            initializeFlexGridReportTemplates(MainWindow.ReportsContent.FlexGridReportWordTemplateList)
            fillFlexGridReportWithTemplates(MainWindow.ReportsContent.FlexGridReportWordTemplateList)

            initializeFlexGridReportTemplates(MainWindow.ReportsContent.FlexGridReportPowerPointTemplateList)
            fillFlexGridReportWithTemplates(MainWindow.ReportsContent.FlexGridReportPowerPointTemplateList)

            initializeFlexGridReportTemplates(MainWindow.ReportsContent.FlexGridReportExcelTemplateList)
            fillFlexGridReportWithTemplates(MainWindow.ReportsContent.FlexGridReportExcelTemplateList)
        End Sub

        ''' <summary>
        ''' Rebuilds every navigation tree, in an order that matters. The hierarchy combo boxes are
        ''' filled first because both sorted trees read their SelectedIndex. buildSortedPrepareTree
        ''' ends by calling updatePrepareNavigationTrees, which reads the all-process and GQ prepare
        ''' grids, so those two are rebuilt before it.
        ''' </summary>
        Sub buildNavigationTrees()
            setHierarchyLevelBoxes()
            buildUnsortedPrepareTree()
            buildUnsortedPrepareGQTree()
            buildSortedPrepareTree()
            buildUnsortedFillInTree()
            buildUnsortedGQFillInTree()
            buildSortedFillInTree()
            buildChartsTree()
        End Sub
        ''' <summary>
        ''' fills the Hierarchy Level Comboboxes in Prepare and Fillin tab with available hierarchy levels. 
        ''' </summary>
        ''' <remarks></remarks>
        Sub setHierarchyLevelBoxes()
            ' The same list fills both combo boxes, so a given index means the same hierarchy
            ' level in Prepare and in Fill-in. Setting SelectedIndex to 0 needs at least one
            ' level; on an empty list it throws.
            Dim hierarchyLevels As ArrayList = assTool.ReceiveHierarchyLevels()

            MainWindow.PrepareContent.CmbHierarchyLevels.Items.Clear()
            MainWindow.FillinContent.CmbHierarchiesFillin.Items.Clear()

            For i = 0 To hierarchyLevels.Count - 1
                MainWindow.PrepareContent.CmbHierarchyLevels.Items.Add(CType(hierarchyLevels.Item(i), String))
                MainWindow.FillinContent.CmbHierarchiesFillin.Items.Add(CType(hierarchyLevels.Item(i), String))
            Next
            MainWindow.PrepareContent.CmbHierarchyLevels.SelectedIndex = 0
            MainWindow.FillinContent.CmbHierarchiesFillin.SelectedIndex = 0
        End Sub
        ''' <summary>
        ''' Builds the combo list for the CLmax column from the ribbon's capability level buttons,
        ''' putting a "|" between entries but not after the last one. For buttons "1", "2" and "3"
        ''' the result is "CL 1|CL 2|CL 3"; with no buttons it is an empty string.
        ''' </summary>
        Private Function getComboListAsString() As String
            Dim sb As New System.Text.StringBuilder()
            Dim ribbonItem As C1.Win.C1Ribbon.RibbonItem
            Dim ribbonButton As C1.Win.C1Ribbon.RibbonButton

            For clcount = 0 To MainWindow.ribbonComboBoxPrepareHighestCapabilityLevel.Items.Count - 1
                sb.Append("CL ")
                ribbonItem = MainWindow.ribbonComboBoxPrepareHighestCapabilityLevel.Items.Item(clcount)
                ribbonButton = CType(ribbonItem, C1.Win.C1Ribbon.RibbonButton)

                sb.Append(ribbonButton.Text)

                If clcount < MainWindow.ribbonComboBoxPrepareHighestCapabilityLevel.Items.Count - 1 Then
                    sb.Append("|")
                End If

            Next

            Return sb.ToString
        End Function
        ''' <summary>
        ''' builds a hierarchy (parent, child, child) of available processes in the Prepare's "Overview" (Standard) Tab, Node: A|A1|A11 1 (A = Acronym, A1 = Name, A11 = ID, 1 = assessment order, (1) = instance number)
        ''' an additional perception is to hide ASPICE-GQs 
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub buildUnsortedPrepareTree()
            ' Rebuilds the all-processes prepare grid below its header row. Process rows come
            ' first and GQ rows after them. Columns are: 0 checkbox, 1 name, 2 CL max, 3 id, 4
            ' original order, 5 assessment order, 6 instance count. The grid is then sorted on
            ' column 5, and the preview process is selected again.
            Dim reqAssessedStr, strukt, comboboxAsString, assOrderStr, instancesStr As String

            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = MainWindow.PrepareContent.FlexGridAllPrepare

            'Get Capability Level selection as string
            comboboxAsString = getComboListAsString()

            ' Row 0 is the header node added by initializeNavigationTrees; every row after it is
            ' removed and rebuilt.
            flex.Rows.RemoveRange(1, flex.Rows.Count - 1)
            flex.Rows(0).IsNode = True
            CType(flex.Cols.Item("CLmax"), C1.Win.C1FlexGrid.RowCol).ComboList = comboboxAsString
            CType(flex.Cols.Item("InstancesNumber"), C1.Win.C1FlexGrid.RowCol).ComboList = "(1)|(2)|(3)|(4)|(5)"
            ' SortedProcesses is read with the keys 1 to Count, so the loop depends on those keys
            ' being consecutive from 1.
            For i = 1 To assTool.SortedProcesses.Count
                Dim processId As String = assTool.SortedProcesses.Item(i)
                Dim processObj As Process = CType(assTool.Assessment.StandardTextsPD.Processes.Item(processId), Process)
                Dim acronym = assTool.getProcessNameForProcessId(processObj.ProcessId, False)
                Dim orderNr As String = (processObj.OriginalOrderNr)
                ' Padding with D5 turns "7" into "00007". The grid sort on column 5 compares text,
                ' and without padding "12" would sort before "7". Values that are not numeric are
                ' left as they are.
                If IsNumeric(orderNr) Then
                    orderNr = CInt(processObj.OriginalOrderNr).ToString("D5")
                End If
                assOrderStr = assTool.GetProcessUserValue("assessedOrder", processId)
                If IsNumeric(assOrderStr) Then
                    assOrderStr = CInt(assOrderStr).ToString("D5")
                End If
                instancesStr = assTool.GetProcessUserValue("instances", processId)
                If IsNumeric(instancesStr) Then
                    instancesStr = CInt(instancesStr).ToString
                End If
                ' A process with no stored instance count is shown as "(1)", which matches the
                ' "(1)" to "(5)" combo list.
                If instancesStr.Equals("") Then instancesStr = "1"
                reqAssessedStr = assTool.GetProcessUserValue("assessed", processObj.ProcessId)
                ' A process with no stored "assessed" value counts as selected, so newly loaded
                ' processes appear checked.
                If String.IsNullOrEmpty(reqAssessedStr) Then
                    reqAssessedStr = "1"
                End If

                ' For example, name "ABC", maximum setting "3", id "P1", original order "00002",
                ' assessment order "00005" and 2 instances give "|ABC|CL 3|P1|00002|00005|(2)".
                ' Column 2 always shows the settings maximum at this point;
                ' updatePrepareNavigationTrees later writes any stored CLmax over it.
                strukt = "|" + acronym + "|CL " + assTool.UserSettings.MaxAssessedCapabilityLevel + "|" + processId + "|" + orderNr + "|" + assOrderStr + "|(" + instancesStr + ")"
                flex.AddItem(strukt)
                ' formatLastRow colours the grid's last row, so it has to run right after AddItem
                ' and before any other row is added.
                formatLastRow(processObj, flex)
                If reqAssessedStr = "1" Then
                    flex.SetCellCheck(flex.Rows.Count - 1, 0, CheckEnum.Checked)
                Else
                    flex.SetCellCheck(flex.Rows.Count - 1, 0, CheckEnum.Unchecked)
                End If

            Next

            'ASPICE GQs are not sorted normally into the full-assessment process list. Therefore,
            'they won't get a new assOrderId according to their original list position. Instead, they get values 
            'appended according to the case they're loaded from database or project file. They *maybe* have a lower
            'assOrderStr than unnasssessed proecsses - and will thus appear at the wrong location. 
            ' Here, their assOrderStr value is corrected. (Otherwise, they would be appended first in the sorted tree)
            For i = (1 + assTool.SortedProcesses.Count) To assTool.SortedGQs.Count + assTool.SortedProcesses.Count
                ' GQ rows follow the process rows. i counts on from SortedProcesses.Count + 1, and
                ' subtracting that count maps it back to the keys 1 to SortedGQs.Count of
                ' SortedGQs.
                Dim processId As String = assTool.SortedGQs.Item(i - assTool.SortedProcesses.Count)
                assOrderStr = assTool.GetProcessUserValue("assessedOrder", processId)
                If IsNumeric(assOrderStr) Then
                    assOrderStr = CInt(assOrderStr).ToString("D5")
                End If
                ' Unlike process rows, a GQ with an empty "assessed" value gets no default, so its
                ' box stays unchecked unless the stored value is exactly "1".
                reqAssessedStr = assTool.GetProcessUserValue("assessed", processId)
                ' GQ rows have an empty CL column and the fixed original order "1". Their display
                ' name comes from getPrepareTreeIDGQ.
                strukt = "|" + getPrepareTreeIDGQ(processId) + "||" + processId + "|1|" + assOrderStr
                flex.AddItem(strukt)
                If reqAssessedStr = "1" Then
                    flex.SetCellCheck(flex.Rows.Count - 1, 0, CheckEnum.Checked)
                Else
                    flex.SetCellCheck(flex.Rows.Count - 1, 0, CheckEnum.Unchecked)
                End If
            Next

            'Next we set the cel style in the capability level column to display control objectives
            'Shifting over the delete capability levels, so CL colum changes from 2 to 1
            'For all rows in the construct list we set the CL column to no combobox if the process is a control objective
            'This has to be the last thing

            'formating of the Capability Level Column
            Dim stylex As C1.Win.C1FlexGrid.CellStyle = flex.Styles.Add("NoComboListStyle")
            ' A style whose combo list is a single space. It is put on the CL and instance cells
            ' of the GQ rows so those cells do not offer the column's CL or "(1)" to "(5)" lists.
            stylex.ComboList = " "

            ' Column 2 is CL max and column 6 (col1 + 4) is the instance count. Before sorting,
            ' the GQ rows sit at rows Count+1 to Count+GQCount; for example, 10 processes and 3
            ' GQs give rows 11 to 13.
            Dim col1 As Integer = 2
            Dim col2 As Integer = col1 + 4
            Dim cellRange1 As C1.Win.C1FlexGrid.CellRange = flex.GetCellRange(1 + assTool.SortedProcesses.Count, col1, assTool.SortedProcesses.Count + assTool.SortedGQs.Count, col1)
            Dim cellRange2 As C1.Win.C1FlexGrid.CellRange = flex.GetCellRange(1 + assTool.SortedProcesses.Count, col2, assTool.SortedProcesses.Count + assTool.SortedGQs.Count, col2)
            cellRange2.Style = stylex
            cellRange1.Style = stylex

            'sort it first, get the process that was selected
            'then we look for this process and set data + focus again

            flex.Sort(SortFlags.Ascending, 5)

            flex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row

            ' Any exception in the search is swallowed, and updatePrepareSortButtons is then skipped.
            Try
                ' Finds the current preview process by its id in column 3 so the user's selection
                ' survives the rebuild. With no preview process, the first row after the header is
                ' selected.
                If Not IsNothing(assTool.CurrentPreviewProcess) Then
                    For i = 0 To flex.Rows.Count - 1
                        If Convert.ToString(flex.Item(i, 3)) = (assTool.CurrentPreviewProcess.ProcessId) Then
                            flex.Row = i
                            flex.RowSel = i
                            Exit For
                        End If
                    Next
                Else
                    flex.Row = 1
                    flex.RowSel = 1
                End If

                updatePrepareSortButtons()
            Catch ex As Exception
            End Try
            ' Opens the tree to level 1 so that all process and GQ rows under the header node are
            ' visible.
            flex.Tree.Show(1)
        End Sub

        ''' <summary>
        ''' Builds a hierarchy of available processes grouped by parent element and sorted by assessment order
        ''' </summary>
        ''' <remarks>Possibly the appended ASPICE GQs are placed after a unnassessed process - but in this
        ''' "sorted" case, they should appear *before*, to remain ASPICE conform.</remarks>
        Private Sub buildSortedPrepareTree()
            ' Rebuilds the grouped prepare grid. It has one node row per hierarchy of the level
            ' chosen in CmbHierarchyLevels, followed by that hierarchy's processes, and no
            ' separate header row. Node rows carry the hierarchy id in column 3 and the
            ' hierarchy's instance count in column 6. Process rows use the same layout as the
            ' all-process grid. Checkboxes and CL max values are only written by the
            ' updatePrepareNavigationTrees call at the end.
            Dim strukt, comboboxAsString As String
            Dim colOfProcessId As Integer = 3

            'store the selected process in the tree
            Dim selectedProcess As String = ""
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = MainWindow.PrepareContent.FlexGridCategoryPrepare
            ' The selected row's id is read before the grid is cleared. Row 0 is not remembered.
            If flex.RowSel > 0 Then
                selectedProcess = CStr(flex.Item(flex.RowSel, colOfProcessId))
            End If

            ' All rows are removed, including row 0, because in this grid row 0 is simply the
            ' first hierarchy node.
            flex.Rows.RemoveRange(0, flex.Rows.Count)

            comboboxAsString = getComboListAsString()
            'MODEL
            CType(flex.Cols.Item("CLmax"), C1.Win.C1FlexGrid.RowCol).ComboList = comboboxAsString
            CType(flex.Cols.Item("InstancesNumber"), C1.Win.C1FlexGrid.RowCol).ComboList = "(1)|(2)|(3)|(4)|(5)"

            ' The combo box index is used directly as the index into HierarchyLevelList.
            Dim seletedItem As HierarchyLevel = CType(assTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel(MainWindow.PrepareContent.CmbHierarchyLevels.SelectedIndex), HierarchyLevel)
            Dim hierarchyLevelId As String = seletedItem.HierarchyLevelId
            Dim instancesStr As String
            Dim countCurrentLine As Integer = 0

            'iterate over all first level hierarchy elements (Acronym|HierarchyName|CapabilityLevel||
            For i = 0 To assTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy.Count - 1
                Dim hierarchyItem As Hierarchy = CType(assTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy.Item(i), Hierarchy)
                If hierarchyItem.HierarchyLevel.Equals(hierarchyLevelId) Then 'If the hierarchy is the selected level
                    Dim hierarchyName As String = assTool.GetHierarchyText(hierarchyItem, "Name")
                    Dim hierarchyAcronym As String = assTool.GetHierarchyText(hierarchyItem, "Acronym")
                    Dim hierarchyId As String = hierarchyItem.HierarchieId
                    Dim hierarchyInstancesStr As String = hierarchyItem.InstancesOfElements
                    ' A hierarchy with no instance count is given "1" both in the grid and in the
                    ' hierarchy object itself, so the default stays on the model after this method
                    ' returns.
                    If String.IsNullOrEmpty(hierarchyInstancesStr) Then
                        hierarchyInstancesStr = "1"
                        hierarchyItem.InstancesOfElements = "1"
                    End If
                    ' For example, acronym "AB", name "Group" and maximum setting "3" give "|AB
                    ' Group|CL 3|<hierarchy id>|||(1)"; the empty columns 4 and 5 mark this as a
                    ' node row.
                    strukt = "|" + hierarchyAcronym + " " + hierarchyName + "|CL " + assTool.UserSettings.MaxAssessedCapabilityLevel + "|" + hierarchyId + "|||(" + hierarchyInstancesStr + ")"
                    flex.AddItem(strukt)
                    ' The grid started empty, so countCurrentLine always equals the index of the
                    ' row just added. It is counted up for process rows too, so the next node row
                    ' is found correctly.
                    flex.Rows.Item(countCurrentLine).IsNode = True
                    flexgrid_setrowstylebold(MainWindow.PrepareContent.FlexGridCategoryPrepare, countCurrentLine)
                    countCurrentLine = countCurrentLine + 1

                    'iterate over processes grouped by hierarchy (Acronym |ProcessName|CapabilityLevel|||ProcessId|Original Order Nr|ass Order Nr (selected instances))
                    If Not (hierarchyItem.ContainedElements Is Nothing) Then
                        For j = 0 To hierarchyItem.ContainedElements.HierarchyElements.Count - 1
                            Dim hierarchyElement As HierarchyElement = CType(hierarchyItem.ContainedElements.HierarchyElements.Item(j), HierarchyElement)
                            Dim processId As String = hierarchyElement.ElementId
                            Dim proc As Process = CType(assTool.Assessment.StandardTextsPD.Processes.Item(processId), Process)
                            Dim processName As String = assTool.getProcessNameForProcessId(CType(proc, Process).ProcessId, False)
                            Dim processOrderNr As String = CType(proc, Process).OriginalOrderNr
                            If IsNumeric(processOrderNr) Then
                                processOrderNr = CInt(processOrderNr).ToString("D5")
                            End If
                            ' Process rows get the same five-digit assessment order as in the
                            ' unsorted tree, so the sort below orders them the same way.
                            Dim assOrderStr As String = assTool.GetProcessUserValue("assessedOrder", processId)
                            If IsNumeric(assOrderStr) Then
                                assOrderStr = CInt(assOrderStr).ToString("D5")
                            End If
                            instancesStr = assTool.GetProcessUserValue("instances", processId)
                            If IsNumeric(instancesStr) Then
                                instancesStr = CInt(instancesStr).ToString
                            End If
                            If instancesStr.Equals("") Then instancesStr = "1"
                            strukt = "|" + processName + "|CL " + assTool.UserSettings.MaxAssessedCapabilityLevel + "|" + processId + "|" + processOrderNr + "|" + assOrderStr + "|(" + instancesStr + ")"
                            flex.AddItem(strukt)
                            formatLastRow(proc, flex)
                            countCurrentLine = countCurrentLine + 1

                        Next 'process Id list for hierarchy elements
                    End If ' if contained elements of Hierarchies are not nothing
                End If 'if hierarchy level of hierarchy is the selected
            Next 'next hierarchy

            'resort it
            flex.Sort(SortFlags.Ascending, 5)
            'look for the process that was selected last
            For r = 0 To flex.Rows.Count - 1
                ' Selects the row whose column 3 equals the id remembered before the rebuild. When
                ' nothing was remembered, the selection is left where it is.
                If (CType(flex.Rows(r).Item(colOfProcessId), String)).Equals(selectedProcess) Then
                    flex.Row = r
                    flex.RowSel = r
                    Exit For
                End If
            Next
            ' True keeps a stored CLmax even when it is at or above the settings maximum; with
            ' False such a value would be reset.
            updatePrepareNavigationTrees(True)
        End Sub

        ''' <summary>
        ''' Builds a hierarchy (root, (general questions)) of available general questions
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub buildUnsortedPrepareGQTree()
            ' Rebuilds the GQ prepare grid below its header node and checks every row. The real
            ' checkbox states are written later by updatePrepareNavigationTrees. Column 4 stays
            ' empty here, while the all-process grid puts "1" there.
            Dim assOrderStr As String

            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = MainWindow.PrepareContent.FlexGridGQPrepare
            flex.Rows.RemoveRange(1, flex.Rows.Count - 1)
            flex.Rows(0).IsNode = True
            For i = 1 To assTool.SortedGQs.Count
                Dim processId As String = assTool.SortedGQs.Item(i)
                assOrderStr = assTool.GetProcessUserValue("assessedOrder", processId)
                If IsNumeric(assOrderStr) Then
                    assOrderStr = CInt(assOrderStr).ToString("D5")
                End If
                Dim strukt As String = "|" + getPrepareTreeIDGQ(processId) + "||" + processId + "||" + assOrderStr
                flex.AddItem(strukt)
                flex.SetCellCheck(flex.Rows.Count - 1, 0, CheckEnum.Checked)
            Next

            flex.Sort(SortFlags.Ascending, 5)
            flex.Tree.Show(1)
        End Sub

        ''' <summary>
        ''' Builds the FillinContent.flexgridallfillin component.
        ''' </summary>
        ''' <remarks></remarks>
        ''' <history>
        ''' 2013-10-15: Updated this method so it does no more calculate the value the amount is progressing. 
        ''' </history>
        Private Sub buildUnsortedFillInTree()
            'clean up
            MainWindow.FillinContent.FlexGridAllFillin.Rows.RemoveRange(1, MainWindow.FillinContent.FlexGridAllFillin.Rows.Count - 1)
            ' The header row stays as the tree's root node. Fixed = 0 makes it an ordinary row
            ' that scrolls and sorts like the others.
            MainWindow.FillinContent.FlexGridAllFillin.Rows(0).IsNode = True
            MainWindow.FillinContent.FlexGridAllFillin.Rows.Fixed = 0

            ' AllProcessesToAssess is read with the keys 1 to Count. Only processes whose
            ' "assessed" value converts to True are listed; CBool turns "1" into True and "0" into
            ' False.
            For index = 1 To assTool.AllProcessesToAssess.Count
                Dim processId As String = DirectCast((assTool.AllProcessesToAssess.Item(index)), String)
                Dim processObj As Process = CType(assTool.Assessment.StandardTextsPD.Processes.Item(processId), Process)
                Dim isAssessed As Boolean
                ' If ASPICE GQ, then exclude adding item
                If Not (processId = ".GQ") Then
                    isAssessed = CBool(assTool.GetProcessUserValue("assessed", processId))
                    If isAssessed Then
                        createFillInListEntry(processObj, processId, MainWindow.FillinContent.FlexGridAllFillin)

                        ' Ids that are not in Processes still get a list entry, but they are not
                        ' coloured, since formatLastRow needs the process object.
                        If Not IsNothing(processObj) Then
                            formatLastRow(processObj, MainWindow.FillinContent.FlexGridAllFillin)
                        End If
                    End If
                End If
            Next
            MainWindow.FillinContent.FlexGridAllFillin.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
            Try
                ' Row 1 is the first entry after the header; it is selected only when at least one
                ' process row was added. The sort that follows can then move that entry to another
                ' index.
                If (MainWindow.FillinContent.FlexGridAllFillin.Rows.Count > 1) Then
                    MainWindow.FillinContent.FlexGridAllFillin.Row = 1
                    MainWindow.FillinContent.FlexGridAllFillin.RowSel = 1
                End If

            Catch ex As Exception
            End Try
            MainWindow.FillinContent.FlexGridAllFillin.Sort(SortFlags.Ascending, 5)
        End Sub

        ''' <summary>
        ''' Builds a hierarchy of available processes grouped by parent element and sorted by assessment order
        ''' </summary>
        ''' <remarks>
        ''' <history>
        ''' 2013-10-15: Updated this method so it does no more calculate the value the amount is progressing. 
        ''' </history>
        ''' </remarks>
        Private Sub buildSortedFillInTree()
            ' Rebuilds the grouped fill-in grid: a header row, then a merged node row per
            ' hierarchy of the level chosen in CmbHierarchiesFillin, followed by that hierarchy's
            ' assessed processes. Hierarchies with no assessed process are dropped. The row whose
            ' column 4 matched the previous selection is selected again.
            Dim strukt As String

            ' get parent id (to restore after change)
            Dim colOfProcessId As Integer = 4
            ' The selected row's column 4 value is read before the grid is cleared, so the same
            ' process can be selected again afterwards.
            Dim parentId As String = CStr(MainWindow.FillinContent.FlexGridCategoryFillin.Item(MainWindow.FillinContent.FlexGridCategoryFillin.RowSel, colOfProcessId))

            MainWindow.FillinContent.FlexGridCategoryFillin.Rows.RemoveRange(0, MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count)

            'MODEL
            Dim selectedItem As HierarchyLevel = CType(assTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel(MainWindow.FillinContent.CmbHierarchiesFillin.SelectedIndex), HierarchyLevel)
            Dim hierarchyName As String = assTool.GetHierarchyLevelText(selectedItem, "Name")
            ' The header names the chosen hierarchy level and labels the CL max, CL and state
            ' columns; the two empty trailing fields give columns 4 and 5 empty text.
            strukt = hierarchyName + "|CLmax|CL|State||"
            MainWindow.FillinContent.FlexGridCategoryFillin.AddItem(strukt)
            flexgrid_setrowstylebold(MainWindow.FillinContent.FlexGridCategoryFillin, 0) 'Only seldom necessary for task "flexgrid_setrowstylebold(FlexGridCategoryFillin, FlexGridCategoryFillin.Rows.Count - 1)"
            MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Fixed = 0

            'iterate over all first level hierarchy elements (HierarchyName|CapabilityLevel||)
            For i = 0 To assTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy.Count - 1
                Dim hierarchyItem As Hierarchy = CType(assTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy.Item(i), Hierarchy)
                If hierarchyItem.HierarchyLevel.Equals(selectedItem.HierarchyLevelId) Then
                    Dim anyContained As Boolean = False
                    ' An empty node row is added first and then filled by writing the same title
                    ' into columns 0 to 5. With AllowMerging on the row, the equal cells can be
                    ' shown as one title cell across the grid.
                    MainWindow.FillinContent.FlexGridCategoryFillin.AddItem("")
                    MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Item(MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count - 1).IsNode = True
                    flexgrid_setrowstylebold(MainWindow.FillinContent.FlexGridCategoryFillin, MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count - 1)
                    CType(MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Item(MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count - 1), C1.Win.C1FlexGrid.Row).AllowMerging = True
                    Dim currentHierarchyName As String = assTool.GetHierarchyText(hierarchyItem, "Name")
                    Dim concatText As String = assTool.GetHierarchyText(hierarchyItem, "Acronym")
                    Dim range1 As C1.Win.C1FlexGrid.CellRange = MainWindow.FillinContent.FlexGridCategoryFillin.GetCellRange(MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count - 1, 0, MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count - 1, 5)
                    range1.Data = concatText + " " + currentHierarchyName
                    If Not (hierarchyItem.ContainedElements Is Nothing) Then
                        'iterate over processes grouped by hierarchy (Acronym |ProcessName|CapabilityLevel|||ProcessId|Original Order Nr|ass Order Nr (selected instances))
                        For j = 0 To hierarchyItem.ContainedElements.HierarchyElements.Count - 1
                            Dim hierarchyElement As HierarchyElement = CType(hierarchyItem.ContainedElements.HierarchyElements.Item(j), HierarchyElement)
                            Dim processId As String = hierarchyElement.ElementId
                            Dim processObj As Process = CType(assTool.Assessment.StandardTextsPD.Processes.Item(processId), Process)
                            Dim assessedStr As String = assTool.GetProcessUserValue("assessed", processId)
                            ' Here an empty "assessed" value counts as selected.
                            ' buildUnsortedFillInTree instead passes the value straight to CBool.
                            Dim isAssessed As Boolean = String.IsNullOrEmpty(assessedStr) OrElse CBool(assessedStr)
                            If isAssessed Then
                                anyContained = True
                                createFillInListEntry(processObj, processId, MainWindow.FillinContent.FlexGridCategoryFillin)
                                formatLastRow(processObj, MainWindow.FillinContent.FlexGridCategoryFillin)
                            End If
                        Next
                    End If
                    ' When no process followed the node row, that node is still the last row, so
                    ' removing the last row removes exactly the empty hierarchy.
                    If Not anyContained Then
                        MainWindow.FillinContent.FlexGridCategoryFillin.RemoveItem(MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count - 1)
                    End If
                End If
            Next
            MainWindow.FillinContent.FlexGridCategoryFillin.Sort(SortFlags.Ascending, 5)
            ' make changes and resort, also select the row
            For m = 0 To MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count - 1
                If (CType(MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Item(m).Item(colOfProcessId), String)).Equals(parentId) Then
                    MainWindow.FillinContent.FlexGridCategoryFillin.Row = m
                    MainWindow.FillinContent.FlexGridCategoryFillin.RowSel = m
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds a hierarchy (root, (general questions)) of available general questions
        ''' </summary>
        ''' <remarks>
        ''' <history>
        ''' 2013-10-15: Updated this method so it does no more calculate the value the amount is progressing. 
        ''' </history>
        ''' </remarks>
        Private Sub buildUnsortedGQFillInTree()
            'clean up
            MainWindow.FillinContent.FlexGridGQFillin.Rows.RemoveRange(1, MainWindow.FillinContent.FlexGridGQFillin.Rows.Count - 1)
            ' Keeps the header row as root node and makes it an ordinary non-fixed row, as in the
            ' all-process fill-in grid.
            MainWindow.FillinContent.FlexGridGQFillin.Rows(0).IsNode = True
            MainWindow.FillinContent.FlexGridGQFillin.Rows.Fixed = 0
            For index = 1 To assTool.AllProcessesToAssess.Count
                Dim processId As String = DirectCast((assTool.AllProcessesToAssess.Item(index)), String)
                Dim isAssessed As Boolean
                ' Only ids ending in ".GQ", other than the bare ".GQ" id, are listed. They are
                ' passed with no process object, so createFillInListEntry takes the GQ progress
                ' path and no colouring is applied.
                If Not (processId = ".GQ") And processId.EndsWith(".GQ") Then
                    isAssessed = CBool(assTool.GetProcessUserValue("assessed", processId))
                    If isAssessed Then
                        createFillInListEntry(Nothing, processId, (MainWindow.FillinContent.FlexGridGQFillin))
                    End If
                End If
            Next
            MainWindow.FillinContent.FlexGridGQFillin.Sort(SortFlags.Ascending, 5)
            MainWindow.FillinContent.FlexGridGQFillin.Refresh()
        End Sub

        ''' <summary>
        ''' Rebuilds the charts grid from getAllChartIds: one row per entry, with the display text,
        ''' group id and chart id in columns 0 to 2. The grid is emptied first and has no header, so
        ''' row i is always list entry i, which the IsNode and bold calls rely on.
        ''' </summary>
        Private Sub buildChartsTree()
            If (MainWindow.AnalyzeContent.FlexGridCharts.Rows.Count > 0) Then
                MainWindow.AnalyzeContent.FlexGridCharts.Rows.RemoveRange(0, MainWindow.AnalyzeContent.FlexGridCharts.Rows.Count)
            End If
            ' Puts the "what to show" ribbon combo back on its first entry whenever the chart list
            ' is rebuilt.
            MainWindow.ribbonComboBoxAnalyzeWhatToShow.SelectedIndex = 0
            Dim listChartNames As ArrayList = MainWindowModule.getAllChartIds(False)
            'For each item in the tree which can be a chart or a group, add it to the FlexgridCharts
            For i = 0 To listChartNames.Count - 1
                Dim item As ChartNavListEntry = CType(listChartNames(i), ChartNavListEntry)
                MainWindow.AnalyzeContent.FlexGridCharts.AddItem(item.TextToDisplay + "|" + item.GroupId + "|" + item.ChartId)

                If item.isNode Then
                    MainWindow.AnalyzeContent.FlexGridCharts.Rows.Item(i).IsNode = True
                    flexgrid_setrowstylebold(MainWindow.AnalyzeContent.FlexGridCharts, i)
                ElseIf item.GroupId.Equals("PRC") Then
                    ' For a chart in group "PRC", everything from the fifth character of the chart
                    ' id on is taken as the process id; it is used to colour the row like that
                    ' process in the other trees.
                    Dim processId = item.ChartId.Substring(4)
                    Dim proc As Process = CType(assTool.Assessment.StandardTextsPD.Processes.Item(processId), Process)
                    formatLastRow(proc, MainWindow.AnalyzeContent.FlexGridCharts)
                End If
            Next
            MainWindow.AnalyzeContent.FlexGridCharts.Tree.Show(1)
            With MainWindow.AnalyzeContent.FlexGridCharts
                ' Selects the first non-node row whose chart id in column 2 is "PAC.ALL". An empty
                ' cell gives Nothing, and the Equals call on it throws; that exception is
                ' swallowed, so such rows are simply skipped.
                For r As Integer = 0 To .Rows.Count - 1
                    'set the control object type to bold
                    If Not CType(.Rows.Item(r), Row).IsNode Then
                        Try
                            If CStr(.Rows.Item(r).Item(2)).Equals("PAC.ALL") Then
                                .Row = r
                                .RowSel = r
                                Exit For
                            End If
                        Catch ex As Exception 'NOP
                        End Try

                    End If
                Next
            End With
        End Sub
        ''' <summary>
        ''' Appends one fill-in row with the layout name, CL max, CL reached, state, id and
        ''' assessment order in columns 0 to 5. The state column gets an image and a text. The CL
        ''' max column is filled after AddItem, either from the stored CLmax or from the settings
        ''' maximum.
        ''' </summary>
        Private Sub createFillInListEntry(ByVal processObject As Process, ByVal processId As String, ByVal flexi As C1.Win.C1FlexGrid.C1FlexGrid)

            Dim strukt, assStr, resultsStr, notClearStr, processName, assOrderStr As String
            processName = assTool.getProcessNameForProcessId(processId, False)
            assOrderStr = assTool.GetProcessUserValue("assessedOrder", processId)

            If IsNumeric(assOrderStr) Then
                assOrderStr = CInt(assOrderStr).ToString("D5")
            End If
            Dim processWasAnswered As Boolean = CBool(assTool.GetProcessUserValue("answered", processId))
            Dim clMax As String = assTool.GetProcessUserValue("CLmax", processId)
            Dim clStr As String = assTool.GetProcessUserValue("CLreached", processId)

            'There are some old Projects where CL = -1
            If Not String.IsNullOrEmpty(clStr) Then
                ' A stored "2" is shown as "CL 2". An empty value stays empty, and the "-1" case
                ' is cleared on the next step.
                clStr = "CL " + clStr
            End If
            If clStr = "CL -1" Then
                clStr = ""
            End If
            strukt = processName + "||" + clStr + "||" + processId + "|" + assOrderStr
            flexi.AddItem(strukt)


            ' The first non-empty value among NotApplicable, NotRateable and NotClear decides
            ' whether the process counts as finished. For example, NotApplicable "" and
            ' NotRateable "1" give True, and NotClear is never read. A NotApplicable of "0" ends
            ' the chain with False.
            Dim assessed As Boolean = False
            assStr = assTool.GetProcessUserValue("NotApplicable", processId)

            If String.IsNullOrEmpty(assStr) Then
                notClearStr = assTool.GetProcessUserValue("NotRateable", processId)
                If String.IsNullOrEmpty(notClearStr) Then
                    resultsStr = assTool.GetProcessUserValue("NotClear", processId)
                    If Not String.IsNullOrEmpty(resultsStr) Then
                        assessed = CBool(resultsStr)
                    End If
                Else
                    assessed = CBool(notClearStr)
                End If
            Else
                assessed = CBool(assStr)
            End If

            Dim fillProgress As IQuestToolOperator.FillInProgress
            ' Ids containing ".GQ" are checked with the GQ progress function. Only the progress
            ' state is used here; the counts are used by updateFillInEntry.
            If processId.Contains(".GQ") Then
                fillProgress = assTool.CheckFillInProgressGQ(processId).Item1
            Else
                fillProgress = assTool.CheckFillInProgress(processId).Item1
            End If

            ' A finished process shows the "all answered" image and text whatever its progress
            ' state is.
            If assessed Then
                flexi.SetCellImage(CInt(flexi.Rows.Count - 1), 3, ImageNameConstants.getImage("assessed.png"))
                flexi.SetData(CInt(flexi.Rows.Count - 1), 3, My.Resources.allAnsw)
            Else
                Select Case fillProgress
                    Case IQuestToolOperator.FillInProgress.AllAnswered
                        flexi.SetCellImage(CInt(flexi.Rows.Count - 1), 3, ImageNameConstants.getImage("assessed.png"))
                        flexi.SetData(CInt(flexi.Rows.Count - 1), 3, My.Resources.allAnsw)
                    Case IQuestToolOperator.FillInProgress.ratingComplete
                        flexi.SetCellImage(CInt(flexi.Rows.Count - 1), 3, ImageNameConstants.getImage("ratingComplete.png"))
                        flexi.SetData(CInt(flexi.Rows.Count - 1), 3, My.Resources.RatingCompleteAnsw)
                    Case IQuestToolOperator.FillInProgress.ratingInProgress
                        flexi.SetCellImage(CInt(flexi.Rows.Count - 1), 3, ImageNameConstants.getImage("ratingInProgress.png"))
                        flexi.SetData(CInt(flexi.Rows.Count - 1), 3, My.Resources.RatingInProgressAnsw)
                    Case IQuestToolOperator.FillInProgress.notAnswered
                        flexi.SetCellImage(CInt(flexi.Rows.Count - 1), 3, ImageNameConstants.getImage("NotAnswered.png"))
                        flexi.SetData(CInt(flexi.Rows.Count - 1), 3, My.Resources.notAnsw)
                End Select
            End If

            If Not String.IsNullOrEmpty(clMax) Then
                flexi.Item(CInt(flexi.Rows.Count - 1), 1) = "CL " + clMax
            Else
                flexi.Item(CInt(flexi.Rows.Count - 1), 1) = "CL " + (assTool.UserSettings.MaxAssessedCapabilityLevel)
            End If
            ' The stored or default CL max may be "-1"; that comes out as "CL -1", which is
            ' cleared so the cell stays empty.
            If CStr(flexi.Item(CInt(flexi.Rows.Count - 1), 1)) = "CL -1" Then
                flexi.Item(CInt(flexi.Rows.Count - 1), 1) = ""
            End If
        End Sub

        ''' <summary>
        ''' Uses the header back colour's name as the style name, so within one grid every bold
        ''' header row shares a single style that formatRow creates once.
        ''' </summary>
        Private Sub flexgrid_setrowstylebold(ByVal flexgrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer)
            Dim bcolor As System.Drawing.Color = ColorManager.Instance().FlexGridHeaderBackColor
            Dim stylesName As String = bcolor.Name
            formatRow(flexgrid, row, True, bcolor, stylesName)
        End Sub
        ''' <summary>
        ''' Same as flexgrid_setrowstylebold, but with the second-level header colour, used for the
        ''' sub-nodes in the report template lists.
        ''' </summary>
        Private Sub flexgrid_setrowstyleboldsecondlevel(ByVal flexGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer)
            Dim bcolor As System.Drawing.Color = ColorManager.Instance().FlexGridHeaderSecondBackColor
            formatRow(flexGrid, row, True, bcolor, bcolor.Name)
        End Sub


        ''' <summary>
        ''' Gets or creates a named style, sets its back colour and a bold or regular copy of the
        ''' Normal font on it, then gives the style to the row. Style and font are set again on
        ''' every call, so all rows that share a style name show the settings of the last call that
        ''' used that name. An invalid row index is caught and only logged at debug level.
        ''' </summary>
        Private Sub formatRow(ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal rowNum As Integer, ByVal bold As Boolean, ByVal backColor As Color, ByVal stylesName As String)
            If IsNothing(flex.Styles.Item(stylesName)) Then
                ' A new style starts as a copy of Normal, so text alignment and borders match the
                ' other rows.
                flex.Styles.Add(stylesName, flex.Styles.Item("Normal"))
            End If
            flex.Styles.Item(stylesName).BackColor = backColor
            If bold Then
                flex.Styles.Item(stylesName).Font = New Font(flex.Styles.Item("Normal").Font, flex.Styles.Item("Normal").Font.Style Or FontStyle.Bold)
            Else
                flex.Styles.Item(stylesName).Font = New Font(flex.Styles.Item("Normal").Font, flex.Styles.Item("Normal").Font.Style)
            End If
            Try
                flex.Rows.Item(rowNum).Style = flex.Styles.Item(stylesName)
            Catch e As Exception
                Logger.log(Me).Debug("Could not set Style in formatRow (flex: " & flex.Name & ")")
            End Try

        End Sub

        ''' <summary>
        ''' Only processes whose DisplayType is "2" are coloured. The colour comes from a
        ''' "red,green,blue" setting; for example "255,230,200" becomes Color.FromArgb(255, 255,
        ''' 230, 200). The setting must have at least three parts that convert to integers. The row
        ''' keeps its normal font weight, and every such row shares the style "DisplayType2".
        ''' </summary>
        Private Sub formatLastRow(ByRef processObject As Process, ByRef flex As C1FlexGrid)
            If Not String.IsNullOrEmpty(processObject.DisplayType) Then
                Dim dispType As String = processObject.DisplayType
                If dispType = "2" Then
                    Dim colorStr As String() = assTool.UserSettings.ControlObjectiveBackgroundColor.Split(","c)
                    Dim customColor As Color
                    customColor = Color.FromArgb(255, CInt((colorStr(0))), CInt((colorStr(1))), CInt((colorStr(2))))
                    formatRow(flex, flex.Rows.Count - 1, False, customColor, "DisplayType2")
                End If
            End If
        End Sub

        ''' <summary>
        ''' The GQ prepare grid is rebuilt before the sorted one because buildSortedPrepareTree
        ''' finishes by updating the checkboxes in all three prepare grids.
        ''' </summary>
        Sub resetPrepareTrees()
            buildUnsortedPrepareTree()
            buildUnsortedPrepareGQTree()
            buildSortedPrepareTree()
        End Sub

        ''' <summary>
        ''' The sorted fill-in tree is rebuilt last; it selects its row again by process id, so the
        ''' order of the three calls does not change the selection in the other two grids.
        ''' </summary>
        Sub resetFillInTrees()
            buildUnsortedFillInTree()
            buildUnsortedGQFillInTree()
            buildSortedFillInTree()
        End Sub

        Sub resetChartsTree()
            buildChartsTree()
        End Sub

        Sub resetUnsortedPrepareTree()
            buildUnsortedPrepareTree()
        End Sub
        ''' <summary>
        ''' called when assessment order will be changed
        ''' </summary>
        ''' <remarks></remarks>
        Sub resetSortedPrepareTree()
            buildSortedPrepareTree()
        End Sub
        Sub resetSortedFillInTree()
            buildSortedFillInTree()
        End Sub

        ''' <summary>
        ''' Updates the values of CLMax for each process in the Navigation Trees.
        ''' </summary>
        ''' <remarks>CL MAX is in the navigation trees representing the maximal CL of the subprocesses</remarks>
        ''' <history>
        ''' </history>
        Sub updatePrepareNavigationTrees(setManually As Boolean)
            ' Writes CL max values and checkbox states into the three prepare grids from the
            ' stored user values, and sets each parent node's checkbox from its children. A parent
            ' is Checked when every child is selected, TSGrayed when only some are, and Unchecked
            ' when none are. All three passes run only when the all-process grid has more than its
            ' header row.
            Dim flexGrid As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
            Dim atLeastOneProcessSelected As Boolean
            Dim allProcessesSelected As Boolean

            ' update "ALL" TAB; Checkbox and CLmax (stays 5 - or other max CL as defined in settings) and instances which can't be changed (only controlled by parent hierarchies)
            flexGrid = MainWindow.PrepareContent.FlexGridAllPrepare

            atLeastOneProcessSelected = False
            allProcessesSelected = True
            ' No need to set ProcessNames, Assessed Order or  Instances - all is set manually in other places
            If flexGrid.Rows.Count > 1 Then
                For r = 0 To (flexGrid.Rows.Count - 1)
                    Dim processId As String = CStr(flexGrid.Item(r, 3))
                    Dim processObject = CType(assTool.Assessment.StandardTextsPD.Processes.Item(processId), Process)
                    Dim selectionValue = ""

                    If Not (processObject Is Nothing) Then

                        ' set new CLmax
                        Dim clMaxValue As String = assTool.GetProcessUserValue("CLmax", processObject.ProcessId)
                        selectionValue = assTool.GetProcessUserValue("assessed", processObject.ProcessId)

                        If Not String.IsNullOrEmpty(clMaxValue) Then
                            'Only reset if assTools CL ListCount is lower than the UserSettings.MaxAssessedCapabilityLevel
                            If CInt(clMaxValue) >= CInt(assTool.UserSettings.MaxAssessedCapabilityLevel) And Not setManually Then
                                flexGrid.Item(r, "CLmax") = "CL " + assTool.UserSettings.MaxAssessedCapabilityLevel
                                assTool.SaveProcessUserValue(processId, "CLmax", "")
                            Else
                                flexGrid.Item(r, "CLmax") = "CL " + clMaxValue
                            End If
                        Else
                            flexGrid.Item(r, "CLmax") = "CL " + assTool.UserSettings.MaxAssessedCapabilityLevel
                        End If

                        'do not change process name

                        If String.IsNullOrEmpty(selectionValue) Then
                            selectionValue = "1"
                        End If
                        'do not change OriginalOrderNr and hence not the Assessed Order Nr ... 

                        'Set checkbox
                        If selectionValue = "0" Then
                            flexGrid.SetCellCheck(r, 0, CheckEnum.Unchecked)
                        Else
                            flexGrid.SetCellCheck(r, 0, CheckEnum.Checked)
                        End If
                    ElseIf processId.EndsWith(".GQ") Then
                        ' GQ exists with "GQ" not with "General Questions", nextSibling ... is "General Questions"
                        'the text "instances are not related to hierarchy element .GQ"
                        ' assign one GQ - to assign them in the flex grid too.
                        selectionValue = assTool.GetProcessUserValue("assessed", processId)

                        'do not change name

                        flexGrid.Item(r, "CLmax") = ""

                        ' do not change ass Order Nr
                        'do not change Instance Nr

                        'Set checkbox
                        If selectionValue = "0" Then
                            flexGrid.SetCellCheck(r, 0, CheckEnum.Unchecked)
                        Else
                            flexGrid.SetCellCheck(r, 0, CheckEnum.Checked)
                        End If
                    End If

                    ' Processes with no stored "assessed" value were already set to "1" above. GQ
                    ' rows get no such default, so an empty GQ value marks the root as not fully
                    ' selected.
                    If selectionValue = "1" Then
                        atLeastOneProcessSelected = True
                    ElseIf Not String.IsNullOrEmpty(processId) Then
                        allProcessesSelected = False
                    End If
                Next
                ' The root row always shows the settings maximum, whatever its children's values
                ' are.
                flexGrid.Item(0, "CLmax") = "CL " + assTool.UserSettings.MaxAssessedCapabilityLevel
                'set the parent state accordingly
                If (atLeastOneProcessSelected) Then
                    If allProcessesSelected Then
                        flexGrid.SetCellCheck(0, 0, CheckEnum.Checked)
                    Else
                        flexGrid.SetCellCheck(0, 0, CheckEnum.TSGrayed)
                    End If
                Else
                    flexGrid.SetCellCheck(0, 0, CheckEnum.Unchecked)
                End If

                'same for GQs
                flexGrid = MainWindow.PrepareContent.FlexGridGQPrepare
                ' GQ pass: the loop starts at 1 to skip the root. A GQ is selected only when its
                ' stored value is exactly "1", and the CL max cells stay empty.
                atLeastOneProcessSelected = False
                allProcessesSelected = True
                'Start with 1 as 0 is the parent
                For r2 = 1 To (flexGrid.Rows.Count - 1)
                    Dim processId As String = CStr(flexGrid.Item(r2, 3))

                    Dim selectionValue = assTool.GetProcessUserValue("assessed", processId)


                    flexGrid.Item(r2, "CLmax") = ""

                    If selectionValue = "1" Then
                        flexGrid.SetCellCheck(r2, 0, CheckEnum.Checked)
                    Else
                        flexGrid.SetCellCheck(r2, 0, CheckEnum.Unchecked)
                    End If

                    If selectionValue = "1" Then
                        atLeastOneProcessSelected = True
                    Else
                        allProcessesSelected = False
                    End If
                Next
                flexGrid.Item(0, "CLmax") = ""
                'set the parent state accordingly
                If (atLeastOneProcessSelected) Then
                    If allProcessesSelected Then
                        flexGrid.SetCellCheck(0, 0, CheckEnum.Checked)
                    Else
                        flexGrid.SetCellCheck(0, 0, CheckEnum.TSGrayed)
                    End If
                Else
                    flexGrid.SetCellCheck(0, 0, CheckEnum.Unchecked)
                End If

                'same for the chapter trees

                flexGrid = MainWindow.PrepareContent.FlexGridCategoryPrepare
                ' The grouped grid has no separate header. Any row whose column 3 is not a known
                ' process id is treated as a hierarchy node. Reaching one writes the collected
                ' state and the highest CL max to the previous node and then resets the counters.
                ' The last node is finished after the loop.
                atLeastOneProcessSelected = False
                allProcessesSelected = True
                Dim parentRow As Integer = -1
                Dim maxCL As Integer = 0

                For r = 0 To flexGrid.Rows.Count - 1
                    Dim processId As String = CStr(flexGrid.Item(r, 3))
                    Dim processObject = CType(assTool.Assessment.StandardTextsPD.Processes.Item(processId), Process)
                    Dim maxCLStr As String
                    Dim selectionValue As String
                    If Not processObject Is Nothing Then
                        maxCLStr = assTool.GetProcessUserValue("CLmax", processObject.ProcessId)
                        selectionValue = assTool.GetProcessUserValue("assessed", processObject.ProcessId)


                        If Not String.IsNullOrEmpty(maxCLStr) Then
                            If CInt(maxCLStr) >= CInt(assTool.UserSettings.MaxAssessedCapabilityLevel) And Not setManually Then
                                flexGrid.Item(r, "CLmax") = "CL " + assTool.UserSettings.MaxAssessedCapabilityLevel
                                assTool.SaveProcessUserValue(processId, "CLmax", "")
                            Else
                                flexGrid.Item(r, "CLmax") = "CL " + maxCLStr
                            End If
                        Else
                            maxCLStr = assTool.UserSettings.MaxAssessedCapabilityLevel
                            flexGrid.Item(r, "CLmax") = "CL " + maxCLStr
                        End If
                        'set the maximal CL 
                        If (maxCL < CInt(maxCLStr)) Then
                            maxCL = CInt(maxCLStr)
                        End If

                        If String.IsNullOrEmpty(selectionValue) Then
                            selectionValue = "1"
                        End If
                        'Set checkbox
                        If selectionValue = "1" Then
                            flexGrid.SetCellCheck(r, 0, CheckEnum.Checked)
                        Else
                            flexGrid.SetCellCheck(r, 0, CheckEnum.Unchecked)
                        End If
                        ' Otherweise set the parent state to 
                        If selectionValue = "1" Then
                            atLeastOneProcessSelected = True
                        Else
                            allProcessesSelected = False
                        End If
                    Else
                        'We are done with a chapter. Now try to set the data in the node row
                        'We save the last row with the node data
                        If parentRow > -1 Then
                            'set the parent state accordingly
                            If (atLeastOneProcessSelected) Then
                                If allProcessesSelected Then
                                    flexGrid.SetCellCheck(parentRow, 0, CheckEnum.Checked)
                                Else
                                    flexGrid.SetCellCheck(parentRow, 0, CheckEnum.TSGrayed)
                                End If
                            Else
                                flexGrid.SetCellCheck(parentRow, 0, CheckEnum.Unchecked)
                            End If
                            ' set the max CL
                            flexGrid.Item(parentRow, "CLmax") = "CL " + CStr(maxCL)
                        End If
                        ' set the new parent row variable
                        parentRow = r
                        atLeastOneProcessSelected = False
                        allProcessesSelected = True
                        maxCL = 0
                    End If
                Next
                If parentRow > -1 Then
                    'The last one
                    'set the parent state accordingly
                    If (atLeastOneProcessSelected) Then
                        If allProcessesSelected Then
                            flexGrid.SetCellCheck(parentRow, 0, CheckEnum.Checked)
                        Else
                            flexGrid.SetCellCheck(parentRow, 0, CheckEnum.TSGrayed)
                        End If
                    Else
                        flexGrid.SetCellCheck(parentRow, 0, CheckEnum.Unchecked)
                    End If
                    ' set the max CL
                    flexGrid.Item(parentRow, "CLmax") = "CL " + CStr(maxCL)
                End If
            End If

        End Sub


        ''' <summary>
        ''' Refreshes the first row whose column 4 equals processId in the all-process and grouped
        ''' fill-in grids. The GQ fill-in grid is not searched.
        ''' </summary>
        Sub updateProcessFillInNavigationTrees(ByVal processId As String)
            Dim t As Integer
            For t = 0 To MainWindow.FillinContent.FlexGridAllFillin.Rows.Count - 1
                Dim ID As String = CStr(MainWindow.FillinContent.FlexGridAllFillin(t, 4))
                If Not ID Is Nothing Then
                    If ID.Equals(processId) Then
                        updateFillInEntry(ID, t, (MainWindow.FillinContent.FlexGridAllFillin))
                        Exit For
                    End If
                End If
            Next

            For j = 0 To MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count - 1
                Dim ID As String = CStr(MainWindow.FillinContent.FlexGridCategoryFillin(j, 4))
                If Not ID Is Nothing Then

                    If ID.Equals(processId) Then
                        updateFillInEntry(ID, j, MainWindow.FillinContent.FlexGridCategoryFillin)
                        Exit For
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Refreshes every fill-in row whose column 4 holds a value, then repaints all three grids.
        ''' Header and node rows also reach updateFillInEntry, but their column 4 is not a known
        ''' process id, so they are left unchanged.
        ''' </summary>
        Sub updateFillInNavigationTrees()
            Dim t As Integer
            For t = 0 To MainWindow.FillinContent.FlexGridAllFillin.Rows.Count - 1
                Dim processId As String = CStr(MainWindow.FillinContent.FlexGridAllFillin(t, 4))
                If Not processId Is Nothing Then
                    updateFillInEntry(processId, t, MainWindow.FillinContent.FlexGridAllFillin)
                End If
            Next

            For j = 0 To MainWindow.FillinContent.FlexGridCategoryFillin.Rows.Count - 1
                Dim processId As String = CStr(MainWindow.FillinContent.FlexGridCategoryFillin(j, 4))
                If Not processId Is Nothing Then
                    updateFillInEntry(processId, j, MainWindow.FillinContent.FlexGridCategoryFillin)
                End If
            Next

            For k = 0 To MainWindow.FillinContent.FlexGridGQFillin.Rows.Count - 1
                Dim processId As String = CStr(MainWindow.FillinContent.FlexGridGQFillin(k, 4))
                If Not processId Is Nothing Then
                    updateFillInEntry(processId, k, MainWindow.FillinContent.FlexGridGQFillin)
                End If
            Next
            MainWindow.FillinContent.FlexGridAllFillin.Refresh()
            MainWindow.FillinContent.FlexGridCategoryFillin.Refresh()
            MainWindow.FillinContent.FlexGridGQFillin.Refresh()
        End Sub
        ''' <summary>
        ''' Rewrites the CL reached, state and CL max cells of an existing fill-in row at index g.
        ''' It uses the same finished-state and progress rules as createFillInListEntry. For
        ''' processes whose rating is complete or in progress, it also appends a percentage and
        ''' counts. GQ rows only get their state image and text.
        ''' </summary>
        Sub updateFillInEntry(ByVal rowProcessId As String, ByVal g As Integer, ByVal flexi As C1.Win.C1FlexGrid.C1FlexGrid)
            Dim progressMessage As String
            Dim total As Integer
            Dim max As Integer
            Dim fillProgress As IQuestToolOperator.FillInProgress
            Dim clStr As String
            'Get reachedCl
            If Not rowProcessId.EndsWith(".GQ") Then
                Dim proc As Process = CType(assTool.Assessment.StandardTextsPD.Processes.Item(rowProcessId), Process)
                If Not proc Is Nothing Then

                    Dim processWasAnswered As Boolean = CBool(assTool.GetProcessUserValue("answered", rowProcessId))

                    Dim clMax As String = assTool.GetProcessUserValue("CLmax", rowProcessId)
                    clStr = assTool.GetProcessUserValue("CLreached", rowProcessId)
                    If Not String.IsNullOrEmpty(clStr) Then
                        clStr = "CL " + clStr
                    End If

                    ' The CL reached column is overwritten on every refresh, so clearing a stored
                    ' value also clears the cell.
                    flexi.Item(g, 2) = clStr
                    'get the finished state
                    Dim assessed As Boolean = False
                    Dim assStr As String = assTool.GetProcessUserValue("NotApplicable", rowProcessId)


                    'some processes map to "NotRateable" or "NotClear"
                    If String.IsNullOrEmpty(assStr) Then
                        Dim notRateStr As String = assTool.GetProcessUserValue("NotRateable", rowProcessId)
                        If String.IsNullOrEmpty(notRateStr) Then
                            'some processes are just nto clear

                            Dim resultsStr As String = assTool.GetProcessUserValue("NotClear", rowProcessId)
                            If Not String.IsNullOrEmpty(resultsStr) Then
                                assessed = CBool(resultsStr)
                            End If
                        Else
                            assessed = CBool(notRateStr)
                        End If
                    Else
                        assessed = CBool(assStr)
                    End If
                    Dim fillInProgressTuple = assTool.CheckFillInProgress(rowProcessId)
                    fillProgress = fillInProgressTuple.Item1
                    total = fillInProgressTuple.Item2 'Amount of maximally to be answered/rated questions
                    max = fillInProgressTuple.Item3 'Amount of questions answered but not rated
                    progressMessage = fillInProgressTuple.Item4

                    If assessed Then
                        flexi.SetCellImage(g, 3, ImageNameConstants.getImage("assessed.png"))
                        flexi.SetData(g, 3, My.Resources.allAnsw)
                    Else
                        Select Case fillProgress
                            Case IQuestToolOperator.FillInProgress.AllAnswered
                                flexi.SetCellImage(g, 3, ImageNameConstants.getImage("assessed.png"))
                                flexi.SetData(g, 3, My.Resources.allAnsw)
                            Case IQuestToolOperator.FillInProgress.ratingComplete
                                flexi.SetCellImage(g, 3, ImageNameConstants.getImage("ratingComplete.png"))
                                ' For example, counts of 6 out of 10 give the rating text, then ",
                                ' ", then 60 percent formatted with no decimals, then " (6/10)"
                                ' and the message returned by CheckFillInProgress.
                                flexi.SetData(g, 3, My.Resources.RatingCompleteAnsw & ", " & FormatPercent(max / total, 0) & " (" & max & "/" & total & ")" & progressMessage)
                            Case IQuestToolOperator.FillInProgress.ratingInProgress
                                flexi.SetCellImage(g, 3, ImageNameConstants.getImage("ratingInProgress.png"))
                                flexi.SetData(g, 3, My.Resources.RatingInProgressAnsw & ", " & FormatPercent(max / total, 0) & " (" & max & "/" & total & ")" & progressMessage)
                            Case IQuestToolOperator.FillInProgress.notAnswered
                                flexi.SetCellImage(g, 3, ImageNameConstants.getImage("NotAnswered.png"))
                                flexi.SetData(g, 3, My.Resources.notAnsw)
                        End Select
                    End If

                    If Not String.IsNullOrEmpty(clMax) Then
                        flexi.Item(g, 1) = "CL " + clMax
                    Else
                        flexi.Item(g, 1) = "CL " + (assTool.UserSettings.MaxAssessedCapabilityLevel)
                    End If
                End If 'List or Levels


            Else            'GQs
                ' GQ progress is shown without counts, and the CL columns of GQ rows are left as
                ' they are.
                Dim progressTuple As Tuple(Of IQuestToolOperator.FillInProgress, Integer, Integer, String) = assTool.CheckFillInProgressGQ(rowProcessId)
                Select Case progressTuple.Item1
                    Case IQuestToolOperator.FillInProgress.AllAnswered
                        flexi.SetCellImage(g, 3, ImageNameConstants.getImage("assessed.png"))
                        flexi.SetData(g, 3, My.Resources.allAnsw)
                    Case IQuestToolOperator.FillInProgress.ratingComplete
                        flexi.SetCellImage(g, 3, ImageNameConstants.getImage("ratingComplete.png"))
                        flexi.SetData(g, 3, My.Resources.RatingCompleteAnsw)
                    Case IQuestToolOperator.FillInProgress.ratingInProgress
                        flexi.SetCellImage(g, 3, ImageNameConstants.getImage("ratingInProgress.png"))
                        flexi.SetData(g, 3, My.Resources.RatingInProgressAnsw)
                    Case IQuestToolOperator.FillInProgress.notAnswered
                        flexi.SetCellImage(g, 3, ImageNameConstants.getImage("NotAnswered.png"))
                        flexi.SetData(g, 3, My.Resources.notAnsw)
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Returns the index of the next flex grid row that is not a node
        ''' </summary>
        ''' <param name="navigrid">The flexgrid that is browsed for a new row</param>
        ''' <returns>index of the next flex grid row that is not a node, -1 if there is no such row</returns>
        ''' <remarks></remarks>
        Function getNextRowNumber(ByVal navigrid As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
            Dim rowNumGot As Integer = -1
            If Not navigrid.Row = navigrid.Rows.Count - 1 Then
                For i = navigrid.Row + 1 To navigrid.Rows.Count - 1
                    If Not CType(navigrid.Rows.Item(i), Row).IsNode Then
                        rowNumGot = i
                        Exit For
                    End If
                Next 'i - assessment process list
            End If
            Return rowNumGot
        End Function

        ''' <summary>
        ''' Searches backward but never below row 1, since row 0 is the header or root node in the
        ''' grids it is used on. For the same rows with Row = 3, the result is 1. From row 0 the
        ''' loop does not run and -1 is returned.
        ''' </summary>
        Function getPreviousRowNumber(ByVal navigrid As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
            Dim rowNumGot As Integer = -1
            If Not navigrid.Row = 1 Then
                For i = navigrid.Row - 1 To 1 Step -1
                    If Not CType(navigrid.Rows.Item(i), Row).IsNode Then
                        rowNumGot = i
                        Exit For
                    End If
                Next 'i - assessment process list
            End If
            Return rowNumGot
        End Function

        ''' <summary>
        ''' Returns the last row that is not a node, or -1 when every row is a node or the grid is
        ''' empty.
        ''' </summary>
        Function getLastRowNumber(ByVal navigrid As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
            Dim rowNumGot As Integer = -1
            For i = (navigrid.Rows.Count - 1) To 0 Step -1
                If Not CType(navigrid.Rows.Item(i), Row).IsNode Then
                    rowNumGot = i
                    Exit For
                End If
            Next 'i - assessment process list
            Return rowNumGot
        End Function
        ''' <summary>
        ''' Unlike getPreviousRowNumber, this search includes row 0, so a grid whose first row is
        ''' not a node returns 0.
        ''' </summary>
        Function getFirstRowNumber(ByVal navigrid As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
            Dim rowNumGot As Integer = -1
            For i = 0 To (navigrid.Rows.Count - 1)
                If Not CType(navigrid.Rows.Item(i), Row).IsNode Then
                    rowNumGot = i
                    Exit For
                End If
            Next 'i - assessment process list
            Return rowNumGot
        End Function
        ''' <summary>
        ''' Returns the display name of a general question process
        ''' </summary>
        ''' <remarks></remarks>
        Private Function getPrepareTreeIDGQ(ByVal processid As String) As String
            If Not processid.EndsWith(".GQ") Then
                processid = processid + ".GQ"
            End If

            Return assTool.getProcessNameForProcessId(processid, False)
        End Function

        ''' <summary>
        ''' Initializes the up and down buttons as well as their location above the flexgrid AllPrepare 
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub initializeMovingButtons()
            Dim btnUp As New System.Windows.Forms.Button()
            Dim btnDown As New System.Windows.Forms.Button()

            With btnUp
                .Visible = False
                .Name = "BtnUp"
                .FlatAppearance.BorderSize = 2
                .FlatAppearance.BorderColor = System.Drawing.Color.DarkGreen
                .FlatStyle = Windows.Forms.FlatStyle.Flat
                .BackgroundImage = ImageNameConstants.getImage(("moveUp.gif"))
                .BackgroundImageLayout = Windows.Forms.ImageLayout.Center
                .BackColor = Color.White
            End With
            With btnDown
                .Visible = False
                .Name = "BtnDown"
                .FlatAppearance.BorderSize = 2
                .FlatAppearance.BorderColor = System.Drawing.Color.DarkGreen
                .BackgroundImage = ImageNameConstants.getImage("moveDown.gif")
                .BackgroundImageLayout = Windows.Forms.ImageLayout.Center
                .FlatStyle = Windows.Forms.FlatStyle.Flat
                .BackColor = Color.White
            End With

            AddHandler btnUp.MouseClick, AddressOf assessmentOrderChanged
            AddHandler btnDown.MouseClick, AddressOf assessmentOrderChanged
            MainWindow.PrepareContent.FlexGridAllPrepare.Controls.Add(btnUp)
            MainWindow.PrepareContent.FlexGridAllPrepare.Controls.Add(btnDown)
            initizedButtons = True
        End Sub
        ''' <summary>
        ''' Since buttons will not be shown when mouse leaves the hovered flexgrid cell, there always must be only one button shown at most. Hence, no additional button clicked is detected.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="mouseButton"></param>
        ''' <remarks></remarks>
        Public Sub showMovingButtons(ByVal sender As Object, ByVal mouseButton As MouseButtons)
            Dim cellRectangle As System.Drawing.Rectangle = Rectangle.Empty
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid

            flex = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            If mouseButton <> Windows.Forms.MouseButtons.None Then Exit Sub

            'is the mouse over a new row
            Dim currentRow As Integer = flex.MouseRow
            Dim currentCol As Integer = flex.MouseCol

            If currentRow >= 0 And currentCol = 1 Then
                currentMouseOverProcess = CType(flex.Item(currentRow, 3), String)
                If Integer.TryParse(CStr(flex.Item(currentRow, 5)), currentMouseOverAssessmentOrder) AndAlso Not String.IsNullOrEmpty(currentMouseOverProcess) Then
                    cellRectangle = flex.GetCellRect(currentRow, currentCol, False)
                    If Not initizedButtons Then
                        'initialize two buttons with assessmentOrderChanged as event handler
                        initializeMovingButtons()
                    End If
                    Dim btnUp As System.Windows.Forms.Button = CType(flex.Controls.Item("BtnUp"), Windows.Forms.Button)
                    Dim btnDown As System.Windows.Forms.Button = CType(flex.Controls.Item("BtnDown"), Windows.Forms.Button)

                    'An up button should only be displayed when the current process is not the FIRST in the order configuration, otherwise no process could be moved upwards
                    If Not currentMouseOverAssessmentOrder.Equals(1) Then
                        With btnUp
                            .Visible = True
                            .SetBounds(cellRectangle.Left + cellRectangle.Width - 2, cellRectangle.Top - 15, 25, 25)
                        End With
                    Else
                        btnUp.Visible = False
                    End If
                    'A down button should only be displayed when the current process is not the LAST in the order configuration, otherwise no process could be moved downwards
                    If Not currentMouseOverAssessmentOrder.Equals(AssessmentConfiguration.TotalProcessAmount + AssessmentConfiguration.TotalGQAmount) Then
                        With btnDown
                            .Visible = True
                            .SetBounds(cellRectangle.Left + cellRectangle.Width - 2, cellRectangle.Top + cellRectangle.Height - 10, 25, 25)
                        End With
                    Else
                        btnDown.Visible = False
                    End If
                Else
                    hideMovingButtons(flex)
                End If

                'If assessment order could not be determined or process is empty
            Else
                hideMovingButtons(flex)
                currentMouseOverProcess = ""
                currentMouseOverAssessmentOrder = 0
            End If

            ' The state is copied every time, including the cleared values, so a click after the
            ' pointer has left any usable row finds an empty process id.
            oldMouseOverProcess = currentMouseOverProcess
            oldMouseOverAssessmentOrder = currentMouseOverAssessmentOrder
        End Sub

        ''' <summary>
        ''' Does nothing until the buttons exist; after that it hides both on the given grid.
        ''' </summary>
        Public Sub hideMovingButtons(ByVal flexi As C1.Win.C1FlexGrid.C1FlexGrid)
            If initizedButtons Then
                flexi.Controls.Item("BtnUp").Visible = False
                flexi.Controls.Item("BtnDown").Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Click in the check box, or value in any column in the prepare grid -> add process to user list
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="rowColEvent"></param>
        ''' <remarks></remarks>
        Sub saveProcessUserValue(ByVal sender As Object, ByVal rowColEvent As C1.Win.C1FlexGrid.RowColEventArgs)
            Dim row As Integer, col As Integer
            Dim flexGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            row = rowColEvent.Row
            col = rowColEvent.Col

            Select Case col
                Case 0
                    'checkbox changed - Task A.3
                    Dim assessedString As String = ""
                    ' The check state is read from the grid's current row. Checked and TSChecked
                    ' both mean "1"; every other state, including TSGrayed, means "0".
                    Dim checkstate As C1.Win.C1FlexGrid.CheckEnum = flexGrid.GetCellCheck(flexGrid.Row, 0)
                    Select Case checkstate
                        Case C1.Win.C1FlexGrid.CheckEnum.Checked
                            assessedString = "1"
                        Case C1.Win.C1FlexGrid.CheckEnum.TSChecked
                            assessedString = "1"
                        Case C1.Win.C1FlexGrid.CheckEnum.Grayed
                            assessedString = "0"
                        Case C1.Win.C1FlexGrid.CheckEnum.Unchecked
                            assessedString = "0"
                        Case Else
                            assessedString = "0"
                    End Select
                    If Not flexGrid.Rows.Item(row).IsNode Then ' if row is not a parent process (= ULA state etc.)
                        Dim processId As String = CType(flexGrid.Item(row, 3), String)
                        If Not String.IsNullOrEmpty(processId) Then
                            'Saving the process items userdata
                            assTool.SaveProcessUserValue(processId, "assessed", assessedString)
                        End If
                    Else ' if row is a parent node (and not a process)
                        Select Case flexGrid.Name
                            'If ULA, FileList, FavList is changed, save all processids for each row in clicked grid
                            Case MainWindow.PrepareContent.FlexGridAllPrepare.Name, MainWindow.PrepareContent.FlexGridGQPrepare.Name
                                Dim rowi As Integer
                                For rowi = 0 To flexGrid.Rows.Count - 1
                                    Dim processId As String = CType(flexGrid.Item(rowi, 3), String)
                                    If Not String.IsNullOrEmpty(processId) Then
                                        'Saving the process items userdata
                                        assTool.SaveProcessUserValue(processId, "assessed", assessedString)
                                    End If
                                Next
                            Case MainWindow.PrepareContent.FlexGridCategoryPrepare.Name
                                Dim rowi As Integer
                                ' In the grouped grid the range starts at the node row itself and
                                ' ends at the last row or just before the next node. For example,
                                ' with a node at row 4, processes at rows 5 and 6 and a node at
                                ' row 7, rows 4 to 6 are saved.
                                For rowi = row To flexGrid.Rows.Count - 1
                                    Dim processId As String = CType(flexGrid.Item(rowi, 3), String)
                                    If Not String.IsNullOrEmpty(processId) Then
                                        'Saving the process items userdata
                                        assTool.SaveProcessUserValue(processId, "assessed", assessedString)

                                    End If
                                    ' check wether the row + 1 contains a parent node
                                    If rowi > flexGrid.Rows.Count - 2 Then
                                        Exit For
                                    End If
                                    If flexGrid.Rows(rowi + 1).IsNode Then
                                        Exit For
                                    End If


                                Next
                        End Select
                        'processes that were newly added add 1 to each colSel and to colrow
                        flexGrid.ColSel = flexGrid.ColSel + 1
                        flexGrid.Col = flexGrid.Col + 1
                    End If

                    ' Checkbox changes change which processes are assessed, so the fill-in and
                    ' chart trees are rebuilt and the process count is recalculated.
                    assTool.ProcessesInAssessmentChanged()

                    resetFillInTrees()
                    resetChartsTree()
                    assTool.CalculateAmountProcessesInAssessment()

                Case 2 'MODEL click in the CLMax Column
                    'clmax changed - tooltipevent for maxCL changes - pe
                    Dim clMAxStr As String = CType(flexGrid.Item(row, col), String)

                    'remove the captions
                    Dim stringlen As Integer = clMAxStr.Length
                    Dim clMAx As Integer = -1
                    Try
                        ' The cell holds text like "CL 4". Everything after the first three
                        ' characters is converted, giving 4. Text that does not convert is logged
                        ' and the edit is ignored.
                        clMAx = CInt(clMAxStr.Substring(3, stringlen - 3))

                    Catch ex As Exception
                        Logger.log(Me).Debug("Cannot get the right CL Value, exit changing")
                        Exit Select
                    End Try
                    If Not flexGrid.Rows.Item(row).IsNode Then
                        Dim processId As String = CType(flexGrid.Item(row, 3), String)
                        If Not String.IsNullOrEmpty(processId) Then
                            'Save the clmax for a process
                            assTool.SaveProcessUserValue(processId, "CLmax", CStr(clMAx))
                            ' When the changed process is the one open in the fill-in view,
                            ' sliders above the new CL max are hidden right away.
                            If Not IsNothing(assTool.CurrentProcess) AndAlso processId.Equals(assTool.CurrentProcess.ProcessId) Then
                                MainWindowModule.FillInGui.hideUnusedSliders(clMAx)
                            End If

                            'We have to update the microGui when it is visible
                            updateProcessFillInNavigationTrees(processId)
                        End If
                    Else ' if row is a parent node (and not a process)
                        Select Case flexGrid.Name 'The user did [Set highest capability level to be assessed] for a ...
                            '... hierarchy element
                            Case MainWindow.PrepareContent.FlexGridAllPrepare.Name
                                ' A CL max change on the root of the all-process grid is passed to
                                ' the ribbon's capability level combo when that combo contains the
                                ' same value.
                                If (MainWindow.ribbonComboBoxPrepareHighestCapabilityLevel.Items.Contains(clMAx.ToString())) Then
                                    MainWindow.ribbonComboBoxPrepareHighestCapabilityLevel.SelectedIndex = MainWindow.ribbonComboBoxPrepareHighestCapabilityLevel.Items.IndexOf(clMAx.ToString())
                                End If
                            Case MainWindow.PrepareContent.FlexGridCategoryPrepare.Name
                                Dim rowi As Integer
                                For rowi = row To flexGrid.Rows.Count - 1
                                    Dim processId As String = CType(flexGrid.Item(rowi, 3), String)
                                    If Not String.IsNullOrEmpty(processId) Then
                                        'Saving the process items userdata
                                        assTool.SaveProcessUserValue(processId, "CLmax", CStr(clMAx))
                                    End If
                                    ' check wether the row + 1 contains a parent node
                                    If rowi > flexGrid.Rows.Count - 2 Then
                                        Exit For
                                    End If
                                    If flexGrid.Rows(rowi + 1).IsNode Then
                                        Exit For
                                    End If
                                Next
                                MainWindowModule.FlexGridGui.updateFillInNavigationTrees()
                                MainWindowModule.FillInGui.hideUnusedSliders(clMAx)
                        End Select
                    End If
                Case 6 ' MODEL handle Change of instances column
                    Dim instanceNumberStr As String = CType(flexGrid.Item(row, col), String)
                    ' Remove brackets
                    instanceNumberStr = instanceNumberStr.Trim("()".ToCharArray())

                    If Not flexGrid.Rows.Item(row).IsNode Then
                        Dim processId As String = CType(flexGrid.Item(row, 3), String)
                        ' The count is saved for every id in SortedProcesses that equals this
                        ' row's id once trailing letters a to d are removed from both. For example
                        ' "X.1b" is trimmed to "X.1", so every id with that stem gets the same count.
                        For Each sortedProcess In MainWindowModule.AssessmentTool.SortedProcesses
                            ' take only the process with right assessment order
                            If sortedProcess.Value.TrimEnd("abcd".ToCharArray()).Equals(processId.TrimEnd("abcd".ToCharArray())) Then
                                If Not String.IsNullOrEmpty(sortedProcess.Value) Then
                                    assTool.SaveProcessUserValue(sortedProcess.Value, "instances", instanceNumberStr)
                                End If
                            End If
                        Next
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' respective assessment order was increased or decreased
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub assessmentOrderChanged(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim pressedButton As Button = CType(sender, Button)
            hideMovingButtons(MainWindow.PrepareContent.FlexGridAllPrepare)
            Select Case pressedButton.Name
                Case "BtnUp"
                    doPrepareSort(oldMouseOverProcess, oldMouseOverAssessmentOrder, -1)
                Case "BtnDown"
                    doPrepareSort(oldMouseOverProcess, oldMouseOverAssessmentOrder, 1)
            End Select

            oldMouseOverProcess = ""
        End Sub

        ''' <summary>
        ''' Shows a label with the full text of a cell whose text is wider than its visible area,
        ''' placed over that cell. The static row and column make it act only when the pointer
        ''' enters a new cell; they are kept per instance, across all grids. Prepare grids skip the
        ''' checkbox column, fill-in and charts grids skip row 0, and other grids allow any cell at
        ''' row 0 or higher.
        ''' </summary>
        Public Sub showToolTipLabel(ByVal sender As Object, ByVal mouseButton As MouseButtons)
            Static _lastRow As Integer
            Static _lastCol As Integer

            Dim row As Integer
            Dim col As Integer
            Dim txt As String = Nothing
            Dim specialKey As String = Nothing
            Dim lbl As SuperLabel = Nothing
            Dim fs As CellStyle = Nothing
            Dim rc As Rectangle = Rectangle.Empty
            Dim w As Double = 0
            Dim cleft As Integer = 0

            Dim flexi As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

            If mouseButton <> Windows.Forms.MouseButtons.None Then Exit Sub

            row = flexi.MouseRow
            col = flexi.MouseCol

            'make sure we are on a new cell

            If row = _lastRow And col = _lastCol Then Exit Sub
            _lastRow = row
            _lastCol = col

            'is the mouse over text?

            Dim hitColumn As Integer = -1
            Dim hitRow As Integer = -1

            'we only display the tooltips on about column 1 or 5 in prepare / fillIn navTree or for the completeLabel column in charts navTree
            Select Case flexi.Name
                Case MainWindow.PrepareContent.FlexGridAllPrepare.Name, MainWindow.PrepareContent.FlexGridCategoryPrepare.Name, MainWindow.PrepareContent.FlexGridGQPrepare.Name
                    hitColumn = 0
                Case MainWindow.FillinContent.FlexGridAllFillin.Name, MainWindow.FillinContent.FlexGridCategoryFillin.Name, MainWindow.FillinContent.FlexGridGQFillin.Name
                    hitRow = 0
                Case MainWindow.AnalyzeContent.FlexGridCharts.Name
                    hitRow = 0
            End Select

            If row > hitRow And col > hitColumn Then
                'mouse must be over something
                txt = flexi.GetDataDisplay(row, col)
                specialKey = CStr(row)

                rc = flexi.GetCellRect(row, col, False)
                cleft = rc.Left

                rc.Intersect(flexi.ClientRectangle)

                Using g As System.Drawing.Graphics = flexi.CreateGraphics
                    fs = flexi.GetCellStyleDisplay(row, col)
                    ' The needed width is the measured text plus 3, plus the cell's left and right
                    ' margins and border; charts cells get 10 more. No label is shown when this
                    ' fits within the visible part of the cell.
                    w = g.MeasureString(txt, fs.Font).Width + 3
                    w += fs.Margins.Left + fs.Margins.Right + fs.Border.Width
                    If flexi.Name = MainWindow.AnalyzeContent.FlexGridCharts.Name Then
                        w += 10
                    End If

                    If w < rc.Width Then
                        'we aren't clipping, so we dont need a tooltip
                        txt = Nothing
                    End If
                End Using
            End If

            'see if we already have a tip
            lbl = Nothing
            ' Each grid gets one label, named "ToolTipLabel", created on first use. Its colours
            ' stay bound to ColorManager, and clicking it selects the row beneath it.
            If flexi.Controls.ContainsKey("ToolTipLabel") Then
                lbl = CType(flexi.Controls.Item("ToolTipLabel"), SuperLabel)
            Else
                lbl = New SuperLabel

                lbl.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", ColorManager.Instance, "FlexGridLabelBackColor"))
                lbl.DataBindings.Add(New System.Windows.Forms.Binding("ForeColor", ColorManager.Instance, "FlexGridLabelForeColor"))

                lbl.Visible = False
                AddHandler lbl.MouseLeave, AddressOf _lbl_mouseLeave
                lbl.BorderStyle = BorderStyle.FixedSingle
                lbl.TextAlign = ContentAlignment.MiddleLeft
                lbl.Name = "ToolTipLabel"
                AddHandler lbl.Click, AddressOf _lbl_Click

                lbl.BringToFront()
                'add it to flexgrid
                flexi.Controls.Add(lbl)
            End If

            'position the tooltip and add it to flexgrid
            If Not lbl Is Nothing Then
                lbl.Visible = False
                If Not txt Is Nothing Then
                    'if we are off the screen to the right, change the direction
                    If w > flexi.Width - cleft - 22 Then
                        rc.Width = CInt(w) - 5
                        rc.Offset(-CInt(w) + flexi.Width - cleft - 17, -1)
                    Else
                        rc.Width = CInt(w)
                        rc.Offset(0, -1)
                    End If

                    lbl.Text = txt

                    ' The hovered row index is stored as text, so a click on the label can select
                    ' that exact row.
                    lbl.SpecialKey = specialKey

                    rc.Width += 3
                    lbl.Bounds = rc

                    lbl.Font = fs.Font
                    lbl.Visible = True
                    lbl.BringToFront()
                End If
            End If
        End Sub

        Private Sub _lbl_mouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Visible = False
        End Sub

        ''' <summary>
        ''' Hides the label and selects its row. A row whose "processName" cell equals the label
        ''' text is used first, but the numeric SpecialKey set by showToolTipLabel takes priority.
        ''' If the search throws, the row under the pointer is used. Then the selection handler of
        ''' the grid's tab runs, as a normal click would.
        ''' </summary>
        Private Sub _lbl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim lbl As Torrelio.QuestTool.SupportingControls.SuperLabel = CType(sender, SuperLabel)
            lbl.Visible = False
            Dim flexi As C1.Win.C1FlexGrid.C1FlexGrid = CType(lbl.Parent, C1.Win.C1FlexGrid.C1FlexGrid)

            If flexi.MouseRow > -1 Then
                Dim mouseRow As Integer = flexi.MouseRow
                Try
                    Dim foundIndex As Integer = -1
                    Dim gridRow As Row
                    For Each gridRow In flexi.Rows
                        Dim txt As String = CStr(gridRow.Item("processName"))
                        If txt.Equals(lbl.Text) Then
                            foundIndex = False
                            foundIndex = gridRow.Index
                            Exit For
                        End If
                    Next

                    If IsNumeric(lbl.SpecialKey) Then
                        Logger.log(Me).Debug("We have found a SPECIAL KEY!!!! JUHU!")
                        foundIndex = CInt(lbl.SpecialKey)
                    End If

                    If foundIndex > -1 Then
                        Logger.log(Me).Debug("Right row found")
                        flexi.Row = foundIndex
                        flexi.RowSel = foundIndex
                    Else
                        Logger.log(Me).Debug("The right wasn't found - take mouserow")
                        flexi.Row = mouseRow
                        flexi.RowSel = mouseRow
                    End If
                Catch ex As Exception 'The processname with the given label text could not be found.
                    Logger.log(Me).Debug("the processname with the given label text could not be found, so take the mouseRow ..")
                    flexi.Row = mouseRow
                    flexi.RowSel = mouseRow
                End Try

                Select Case flexi.Name
                    Case MainWindow.FillinContent.FlexGridAllFillin.Name, MainWindow.FillinContent.FlexGridCategoryFillin.Name, MainWindow.FillinContent.FlexGridGQFillin.Name
                        flexGridFillInSelected(flexi)
                        flexi.Focus()
                    Case MainWindow.AnalyzeContent.FlexGridCharts.Name
                        flexGridChartsSelected(flexi)
                        flexi.Focus()
                    Case MainWindow.PrepareContent.FlexGridAllPrepare.Name, MainWindow.PrepareContent.FlexGridCategoryPrepare.Name, MainWindow.PrepareContent.FlexGridGQPrepare.Name
                        flexGridPrepareSelected(flexi)
                        flexi.Focus()
                End Select
            End If
        End Sub
        ''' <summary>
        ''' Loads the clicked prepare row into the preview when it is a process or GQ row other than
        ''' the current preview. Rows with index 0 or below and node rows only refresh the sort
        ''' buttons. A current preview process has to exist, because its id is read for the
        ''' comparison.
        ''' </summary>
        Public Sub flexGridPrepareSelected(ByVal sender As Object)
            Dim colOfProcessId = 3
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid
            flex = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            Try
                flex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
                flex.RowSel = flex.Row
            Catch ex As Exception
            End Try
            Dim row As Integer = flex.RowSel

            If row > 0 Then

                If Not (flex.Rows.Item(row).IsNode) Then
                    If Not (CStr(flex.Item(row, colOfProcessId)).Equals(assTool.CurrentPreviewProcess.ProcessId)) Then
                        If CStr(flex.Item(row, colOfProcessId)).EndsWith(".GQ") Then
                            assTool.LoadCurrentPreviewGQ(CStr(flex.Item(row, colOfProcessId)))
                        Else
                            Logger.log(Me).Debug(CStr(flex.Item(row, colOfProcessId)))
                            assTool.LoadCurrentPreviewProcess(CStr(flex.Item(row, colOfProcessId)))
                        End If
                    End If
                End If
            End If

            updatePrepareSortButtons()
        End Sub

        ''' <summary>
        ''' Loads the clicked fill-in row as the current process or GQ unless it is already the
        ''' current one, and clears the search results first. For the GQ grid the row index is also
        ''' stored in CurrentfillinGQrow. Any exception is logged and the selection is kept.
        ''' </summary>
        Public Sub flexGridFillInSelected(ByVal sender As Object)
            Try
                Dim colOfProcessId = 4
                Dim flex = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
                flex.RowSel = flex.Row
                Dim row As Integer = flex.RowSel


                If row > 0 And Not (flex.Rows.Item(row).IsNode) Then
                    If IsNothing(assTool.CurrentProcess) OrElse Not (CStr(flex.Item(row, colOfProcessId)).Equals(assTool.CurrentProcess.ProcessId)) Then
                        MainWindowModule.SearchGui.clearAllLists() 'remove the search results, as we are switching to another process anyway
                        If CStr(flex.Item(row, colOfProcessId)).EndsWith(".GQ") Then
                            assTool.LoadCurrentFillGQ(CStr(flex.Item(row, colOfProcessId)))
                            If flex.Name = MainWindow.FillinContent.FlexGridGQFillin.Name Then
                                assTool.CurrentfillinGQrow = flex.Row
                            End If
                        Else
                            Logger.log(Me).Debug("have to load process: " + CStr(flex.Item(row, colOfProcessId)))
                            assTool.LoadCurrentFillInProcess(CStr(flex.Item(row, colOfProcessId)))
                        End If
                    End If
                End If
            Catch ex As Exception
                Logger.log(Me).Debug("ERROR in FlexGridFillInSelected")
            End Try
        End Sub

        ''' <summary>
        ''' A node row disables the annotation, alias and include-in-report controls and clears the
        ''' chart. A chart row displays the chart given by its group id in column 1 and chart id in
        ''' column 2, both in the Analyze tab and in the full-screen window when that window is
        ''' open.
        ''' </summary>
        Public Sub flexGridChartsSelected(ByVal sender As Object)
            Dim flex = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            flex.RowSel = flex.Row
            Dim row As Integer = flex.RowSel
            Const colOfProcessId = 1

            If row >= 0 Then
                If flex.Rows.Item(row).IsNode Then
                    MainWindow.AnalyzeContent.RTFChartAnnotation.Enabled = False
                    MainWindow.AnalyzeContent.txtAliasname.Enabled = False
                    MainWindow.AnalyzeContent.chkChartinReport.Enabled = False
                    assTool.ChartingEngine.ResetChartData()
                    MainWindow.StatusLabelAnalyzeCurrentChartId.Text = ""
                Else
                    flex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
                    flex.RowSel = flex.Row
                    If Not (CType(flex.Rows.Item(flex.Row), Row).IsNode) Then
                        assTool.DisplayChart(CStr(flex.Item(row, colOfProcessId)), CStr(flex.Item(row, 2)), MainWindow.AnalyzeContent.ChartingComponent)
                        MainWindow.StatusLabelAnalyzeCurrentChartId.Text = CStr(flex.Item(row, 2))
                        If Not IsNothing(MainWindow.ChartsFullScreenWindow) Then
                            assTool.DisplayChart(CStr(flex.Item(row, colOfProcessId)), CStr(flex.Item(row, 2)), MainWindow.ChartsFullScreenWindow.ChartingComponent)
                            MainWindow.ChartsFullScreenWindow.updateStatusLabels()
                        End If
                    Else
                        assTool.ChartingEngine.ResetChartData()
                        MainWindow.StatusLabelAnalyzeCurrentChartId.Text = ""

                        If Not IsNothing(MainWindow.ChartsFullScreenWindow) Then
                            MainWindow.ChartsFullScreenWindow.updateStatusLabels()
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Enables the matching Generate button only while a non-node template row is selected,
        ''' then refreshes the preview. The grid has to be one of the three template lists, because
        ''' only for those is a button found.
        ''' </summary>
        Public Sub flexGridReportClicked(ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid)
            Dim buttonSave As Button = Nothing
            Select Case flex.Name
                Case MainWindow.ReportsContent.FlexGridReportWordTemplateList.Name
                    buttonSave = MainWindow.ReportsContent.btnReportGenerateWordReport
                Case MainWindow.ReportsContent.FlexGridReportPowerPointTemplateList.Name
                    buttonSave = MainWindow.ReportsContent.btnReportGeneratePowerPointReport
                Case MainWindow.ReportsContent.FlexGridReportExcelTemplateList.Name
                    buttonSave = MainWindow.ReportsContent.btnReportGenerateExcelReport
            End Select
            buttonSave.Enabled = False

            If flex.Row > -1 Then
                flex.RowSel = flex.Row
                If Not CType(flex.Rows.Item(flex.RowSel), Row).IsNode Then
                    buttonSave.Enabled = True
                End If
            End If
            reportShowPreview(flex)
        End Sub

        ''' <summary>
        ''' Finds the preview picture for the selected template. First it looks for a mapping entry
        ''' for the same application whose base path plus file name equals the row's "templatePath".
        ''' The description combo then picks the picture name: 0 all, 1 few, 2 most important. If no
        ''' picture loads, the template path with its extension changed to ".gif" is tried; for
        ''' example "C:\t\report.dotx" becomes "C:\t\report.gif". The "not implemented" label stays
        ''' visible until a picture loads.
        ''' </summary>
        Public Sub reportShowPreview(ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid)
            Dim basicPath As String
            Dim previewImage As Image
            If Not IsNothing(flex) AndAlso flex.RowSel > -1 Then
                If Not CType(flex.Rows.Item(flex.RowSel), Row).IsNode Then

                    previewImage = Nothing
                    Dim reportApplication = ""
                    Select Case flex.Name
                        Case MainWindow.ReportsContent.FlexGridReportWordTemplateList.Name
                            reportApplication = "WinWord"
                        Case MainWindow.ReportsContent.FlexGridReportPowerPointTemplateList.Name
                            reportApplication = "PowerPoint"
                        Case MainWindow.ReportsContent.FlexGridReportExcelTemplateList.Name
                            reportApplication = "Excel"
                    End Select

                    MainWindow.ReportsContent.lblNotImplementedYet.Visible = True
                    For Each reportTemplate As ReportMappingEntry In assTool.ReportMappingData.TemplateList.Values
                        basicPath = flex.Item(flex.Row, "basicPath").ToString
                        If reportTemplate.ForApplication.Equals(reportApplication) And flex.Item(flex.Row, "templatePath").Equals(basicPath + reportTemplate.FileName) Then
                            Dim previewImagePath As String = basicPath
                            Select Case MainWindow.ribbonComboBoxReportsDescription.SelectedIndex
                                Case 0
                                    previewImagePath = previewImagePath & "\" & reportTemplate.PreviewPictureNameAll
                                Case 1
                                    previewImagePath = previewImagePath & "\" & reportTemplate.PreviewPictureNameFew
                                Case 2
                                    previewImagePath = previewImagePath & "\" & reportTemplate.PreviewPictureNameMostImp
                            End Select
                            Try
                                ' The drawing library opens the literal path, so on Mono the
                                ' backslashes have to become the platform's separator.
                                previewImage = Image.FromFile(previewImagePath.Replace("\"c, IO.Path.DirectorySeparatorChar))
                                MainWindow.ReportsContent.lblNotImplementedYet.Visible = False
                            Catch ex As Exception
                                'no worries
                                Logger.log(Me).Debug("Preview file not found")
                            End Try
                        End If
                    Next

                    'If no settings file there - look for the preview.gif file
                    If IsNothing(previewImage) Then
                        Try
                            Dim previewFile As String = CStr(flex.Item(flex.Row, "templatePath"))
                            If Not String.IsNullOrEmpty(previewFile) Then
                                ' LastIndexOf finds the final occurrence of the extension, so only
                                ' the file's own extension is cut off even when a folder name
                                ' contains the same text.
                                Dim lastIndexExt As Integer = previewFile.LastIndexOf(IO.Path.GetExtension(previewFile))
                                previewFile = previewFile.Substring(0, lastIndexExt)
                                previewFile = previewFile & ".gif"
                                previewImage = Image.FromFile(previewFile.Replace("\"c, IO.Path.DirectorySeparatorChar))
                                MainWindow.ReportsContent.lblNotImplementedYet.Visible = False
                            End If
                        Catch ex As Exception
                            'no worries
                            Logger.log(Me).Debug("preview custom file not found")
                        End Try
                    End If

                    replacePreviewImage(previewImage)
                    MainWindow.ReportsContent.PicReportPreview.Refresh()
                Else
                    replacePreviewImage(Nothing)
                    MainWindow.ReportsContent.lblNotImplementedYet.Visible = True
                    MainWindow.ReportsContent.PicReportPreview.Refresh()
                End If
            Else
                replacePreviewImage(Nothing)
                MainWindow.ReportsContent.lblNotImplementedYet.Visible = True
                MainWindow.ReportsContent.PicReportPreview.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' Swaps in the new picture and then disposes the old one, unless it is the same object.
        ''' Image.FromFile keeps its file open until the image is disposed.
        ''' </summary>
        Private Sub replacePreviewImage(ByVal newImage As Image)
            Dim oldImage As Image = MainWindow.ReportsContent.PicReportPreview.BackgroundImage
            MainWindow.ReportsContent.PicReportPreview.BackgroundImage = newImage
            If Not IsNothing(oldImage) AndAlso Not oldImage Is newImage Then
                oldImage.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Keeps the fill-in selection in step when the user switches tabs. It selects the current
        ''' process's row in the newly shown grid. Failing that, it selects and loads the first
        ''' non-node row from row 1 on. Failing that too, it selects row 0. With no current process,
        ''' the id becomes empty and only the second or third step can apply.
        ''' </summary>
        Public Sub fillInTabChanged(ByVal index As String)
            Dim currentProcessColumn As Integer = 4
            Dim CheckedProcessId As String
            Dim rowProcessId As String
            Dim flexi As C1.Win.C1FlexGrid.C1FlexGrid = New C1FlexGrid

            Select Case index
                Case MainWindow.FillinContent.TabNavigation.TabPages.IndexOf(MainWindow.FillinContent.TabNavigationAll)
                    flexi = MainWindow.FillinContent.FlexGridAllFillin
                Case MainWindow.FillinContent.TabNavigation.TabPages.IndexOf(MainWindow.FillinContent.TabNavigationSorted)
                    flexi = MainWindow.FillinContent.FlexGridCategoryFillin
                Case MainWindow.FillinContent.TabNavigation.TabPages.IndexOf(MainWindow.FillinContent.TabNavigationGQ)
                    flexi = MainWindow.FillinContent.FlexGridGQFillin
            End Select

            Try
                CheckedProcessId = assTool.CurrentProcess.ProcessId
            Catch ex As Exception
                CheckedProcessId = ""
            End Try


            'check to see if the current process is in the navigation tree
            For i As Integer = 0 To flexi.Rows.Count - 1
                rowProcessId = CStr(flexi.Item(i, currentProcessColumn))
                If IsNothing(rowProcessId) Then rowProcessId = "abcdkskdrojdje"
                If CheckedProcessId = rowProcessId Then
                    flexi.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
                    flexi.Row = CInt(i)
                    flexi.RowSel = CInt(i)
                    Exit Sub
                End If
            Next
            Dim sibId As String
            For i As Integer = 1 To flexi.Rows.Count - 1
                If Not CType(flexi.Rows.Item(i), Row).IsNode Then
                    sibId = CStr(flexi.Item(i, currentProcessColumn))
                    flexi.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
                    flexi.Row = CInt(i)
                    flexi.RowSel = CInt(i)
                    If sibId.EndsWith(".GQ") Then
                        assTool.LoadCurrentFillGQ(sibId)
                    Else
                        assTool.LoadCurrentFillInProcess((sibId))
                    End If
                    Exit Sub
                End If
            Next

            'ugly case
            flexi.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
            flexi.Row = 0
            flexi.RowSel = 0
        End Sub

        ''' <summary>
        ''' Enables the ribbon sort buttons under the same rule as the hover move buttons: up unless
        ''' the order is 1, down unless it equals the number of processes plus GQs. Both stay
        ''' disabled for node rows, rows without an id and rows whose column 5 does not convert to
        ''' an integer.
        ''' </summary>
        Public Sub updatePrepareSortButtons()
            MainWindow.ribbonButtonPrepareSortUp.Enabled = False
            MainWindow.ribbonButtonPrepareSortDown.Enabled = False

            'if the row is not a node and has an assessment order, we can enable the buttons
            Dim colOfArrPos As Integer = 3
            Dim colOfOrderNr As Integer = 5
            Dim flexi As C1.Win.C1FlexGrid.C1FlexGrid = MainWindow.PrepareContent.FlexGridAllPrepare
            If flexi.Row >= 0 Then
                Dim checkedProcessId As String = CStr(flexi.Item(flexi.Row, colOfArrPos))
                Dim processOrderNr As Integer
                'process not selected when empty
                If Integer.TryParse(CStr(flexi.Item(flexi.Row, colOfOrderNr)), processOrderNr) AndAlso Not String.IsNullOrEmpty(checkedProcessId) Then


                    If Not processOrderNr.Equals(1) Then
                        MainWindow.ribbonButtonPrepareSortUp.Enabled = True
                    Else
                        MainWindow.ribbonButtonPrepareSortUp.Enabled = False
                    End If

                    If Not processOrderNr.Equals(AssessmentConfiguration.TotalProcessAmount + AssessmentConfiguration.TotalGQAmount) Then
                        MainWindow.ribbonButtonPrepareSortDown.Enabled = True
                    Else
                        MainWindow.ribbonButtonPrepareSortDown.Enabled = False
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Moves the selected all-process row by direction. CInt turns the padded "00005" back into
        ''' 5. Errors, such as a non-numeric order, are logged and nothing changes.
        ''' </summary>
        Public Sub doPrepareSort(ByVal direction As Integer)
            Try

                Dim flexi As C1.Win.C1FlexGrid.C1FlexGrid = MainWindow.PrepareContent.FlexGridAllPrepare
                Dim processId As String = CStr(flexi.Item(flexi.Row, 3))
                Dim orderId As Integer = CInt(flexi.Item(flexi.Row, 5))

                doPrepareSort(processId, orderId, direction)

            Catch ex As Exception
                Logger.log(Me).Debug("Exception at sorting the prepare tab: " + ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Changes the order in the model, then rebuilds the fill-in, chart and unsorted prepare
        ''' trees; the last of these reselects the preview process and refreshes the sort buttons.
        ''' It then marks the assessment as having unsaved user values.
        ''' </summary>
        Private Sub doPrepareSort(procId As String, orderId As Integer, ByVal direction As Integer)
            assTool.ChangeAssessmentOrder(procId, orderId, direction)
            resetFillInTrees()
            resetChartsTree()
            resetUnsortedPrepareTree()
            If Not IsNothing(MainWindowModule.AssessmentTool) Then
                MainWindowModule.AssessmentTool.CurrentAssessmentUserValueChanged = True
            End If

        End Sub

        ''' <summary>
        ''' Enables Reset Order only on the All tab and disables the sort buttons on the other tabs.
        ''' It then selects the current preview process's row in the newly shown prepare grid, or
        ''' row 0 when that process is not listed. A current preview process has to exist.
        ''' </summary>
        Public Sub prepareTabChanged(ByVal index As String)
            Dim currentProcessColumn As Integer = 3
            Dim CheckedProcessId As String
            Dim rowProcessId As String
            Dim flex As C1FlexGrid = New C1FlexGrid

            Select Case index
                Case MainWindow.PrepareContent.TabProcessChoice.TabPages.IndexOf(MainWindow.PrepareContent.tabAll)
                    MainWindow.ribbonButtonPrepareResetOrder.Enabled = True
                Case Else
                    MainWindow.ribbonButtonPrepareResetOrder.Enabled = False
                    MainWindow.ribbonButtonPrepareSortUp.Enabled = False
                    MainWindow.ribbonButtonPrepareSortDown.Enabled = False
            End Select

            Select Case index
                Case MainWindow.PrepareContent.TabProcessChoice.TabPages.IndexOf(MainWindow.PrepareContent.tabAll)
                    flex = MainWindow.PrepareContent.FlexGridAllPrepare
                Case MainWindow.PrepareContent.TabProcessChoice.TabPages.IndexOf(MainWindow.PrepareContent.tabSortedBy)
                    flex = MainWindow.PrepareContent.FlexGridCategoryPrepare
                Case MainWindow.PrepareContent.TabProcessChoice.TabPages.IndexOf(MainWindow.PrepareContent.tabgq)
                    flex = MainWindow.PrepareContent.FlexGridGQPrepare
            End Select

            CheckedProcessId = assTool.CurrentPreviewProcess.ProcessId
            For i As Integer = 0 To flex.Rows.Count - 1
                rowProcessId = CStr(flex.Item(i, currentProcessColumn))
                If CheckedProcessId = rowProcessId Then
                    flex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
                    flex.Row = CInt(i)
                    flex.RowSel = CInt(i)
                    Exit Sub
                End If
            Next

            Try
                flex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
                flex.Row = 0
                flex.RowSel = 0

            Catch ex As Exception
                Logger.log(Me).Debug("There is an index out of bounds exception thrown in FlexGridGui.prepareTabChanged.")
            End Try
        End Sub

        ''' <summary>
        ''' Accepts a drop only when the data offers text and the allowed effect is exactly Move;
        ''' any other combination shows the no-drop effect.
        ''' </summary>
        Public Sub checkDragDropForFlex(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
            If (e.Data.GetDataPresent(DataFormats.Text)) Then
                If e.AllowedEffect = DragDropEffects.Move Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If
            Else
                e.Effect = DragDropEffects.None
            End If
        End Sub

        ''' <summary>
        ''' Moves the dragged process by the row distance, taking one step off when the target is
        ''' two or more rows above. For example, dragging from row 8 to row 3 gives -5, which
        ''' becomes -4; dragging from row 3 to row 8 gives +5. The id and order come from the
        ''' flexRowSel row, and the same trees are rebuilt as in doPrepareSort.
        ''' </summary>
        Public Sub doDragDropForFlex(ByVal flexMouseRow As Integer, ByVal flexRowSel As Integer, ByVal e As System.Windows.Forms.DragEventArgs)
            Dim flexi As C1.Win.C1FlexGrid.C1FlexGrid = MainWindow.PrepareContent.FlexGridAllPrepare

            If Not (flexMouseRow = flexi.RowSel) Then
                Dim Direction As Integer = flexMouseRow - flexi.RowSel
                If Direction < -1 Then
                    Direction = Direction + 1
                End If

                Dim processId As String = CStr(flexi.Item(flexRowSel, 3))
                Dim orderId As String = CStr(flexi.Item(flexRowSel, 5))

                assTool.ChangeAssessmentOrder(processId, CInt(orderId), Direction)

                resetFillInTrees()
                resetChartsTree()
                resetUnsortedPrepareTree()

                If Not IsNothing(MainWindowModule.AssessmentTool) Then
                    MainWindowModule.AssessmentTool.CurrentAssessmentUserValueChanged = True
                End If

            End If

            e.Effect = DragDropEffects.None
        End Sub
        ''' <summary>
        ''' Depending on the mouse reaction the fillin UI this Method will 
        ''' add creates or deletes processInstances
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="flexgridInfo"></param>
        ''' <param name="buildTrees"></param>
        ''' <remarks></remarks>
        Sub UpdateInstanceCounter(ByVal sender As Object, ByVal flexgridInfo As C1.Win.C1FlexGrid.RowColEventArgs, ByVal buildTrees As Boolean)
            Dim flexi As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)

            If flexi.Rows.Item(flexgridInfo.Row).IsNode Then
                UpdateAllInstances(flexi, flexgridInfo)
            Else
                Dim oldProcessInstanceNumberStr As String = assTool.GetProcessUserValue("instances", flexi.Item(flexgridInfo.Row, 3).ToString())
                If String.IsNullOrEmpty(oldProcessInstanceNumberStr) Then
                    oldProcessInstanceNumberStr = "1"
                    ' When no count was stored yet, the edited cell is saved first and the old
                    ' count is taken as 1.
                    MainWindowModule.FlexGridGui.saveProcessUserValue(sender, flexgridInfo)
                End If

                Dim oldNumber As Integer
                Dim processInstanceNumberStr As String
                Dim newNumber As Integer

                Try
                    oldNumber = CInt(oldProcessInstanceNumberStr)
                    processInstanceNumberStr = flexi.Item(flexgridInfo.Row, flexgridInfo.Col).ToString()
                    processInstanceNumberStr = processInstanceNumberStr.Trim("()".ToCharArray())
                    newNumber = CInt(processInstanceNumberStr)
                Catch ex As Exception
                    Logger.log(Me).Debug("ERROR; could not convert the instance count to integer")
                End Try

                If Not IsNothing(oldNumber) Then
                    'This is the scenario for adding new instances
                    'newly added instance needs user data deleted from original

                    Dim pos As Integer
                    If assTool.GetProcessUserValue("assessedOrder", flexi.Item(flexgridInfo.Row, 3).ToString()) = "" Then
                        pos = 1
                    Else
                        ' pos is the row that is selected afterwards. For example, assessment
                        ' order 7, old count 1 and new count 3 give 9; with no stored order it is
                        ' 1.
                        pos = CInt(assTool.GetProcessUserValue("assessedOrder", flexi.Item(flexgridInfo.Row, 3).ToString())) + newNumber - oldNumber
                    End If

                    ' checks wether the newNumber is bigger than the old one
                    Select Case True
                        ' A new count that is higher adds instances, an equal count only rewrites
                        ' the cell as "(n)", and a lower count above zero deletes instances. Zero
                        ' or a negative count ends the method with nothing saved. If the typed
                        ' text does not convert, the new count stays 0, so for example an old
                        ' count of 1 also ends here.
                        Case newNumber > oldNumber
                            assTool.addProcessesInUserData(newNumber, oldNumber, flexi, flexgridInfo)
                        Case newNumber = oldNumber
                            flexi.Item(flexgridInfo.Row, flexgridInfo.Col) = "(" & CStr(newNumber) & ")"
                            Exit Sub
                        'When the user decreases the instance number this will be detected here and processes will be deleted
                        Case (newNumber < oldNumber) And (newNumber > 0)
                            assTool.deleteProcessesInUserData(newNumber, oldNumber, flexi, flexgridInfo)
                        Case Else
                            Exit Sub
                    End Select

                    MainWindowModule.FlexGridGui.saveProcessUserValue(sender, flexgridInfo)

                    If buildTrees Then
                        buildUnsortedPrepareTree()

                        buildUnsortedFillInTree()

                        buildSortedPrepareTree()

                        buildSortedFillInTree()

                        'Sets the curser in the new inserted row. First make an int for that row
                        flexi.Select(pos, 6)
                        assTool.CalculateAmountProcessesInAssessment()
                    End If
                End If 'Not IsNothing(oldNumber)
            End If
        End Sub

        ''' <summary>
        ''' Updates InstanceCounter of processes in given hierarchy or hierarchies
        ''' </summary>
        ''' <param name="flexGrid">The grid control where the Instance Counter was changed</param>
        ''' <param name="flexgridInfo">Info from the change event on prepare Tab</param>
        ''' <remarks></remarks>
        Public Sub UpdateAllInstances(ByVal flexGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal flexgridInfo As C1.Win.C1FlexGrid.RowColEventArgs)
            ' Applies a count typed into a node row to the processes under it, skipping GQ rows.
            ' Each process goes through UpdateInstanceCounter without a rebuild, and the four
            ' trees are rebuilt once at the end. In the grouped grid the hierarchy's own count is
            ' updated first; if it is unchanged, the method returns with no rebuild.
            Dim instancesStr As String = flexGrid.Item(flexgridInfo.Row, flexgridInfo.Col).ToString()
            instancesStr = instancesStr.Trim("()".ToCharArray())
            'Iterates over all listed processes (sorted by assessment configuration = one hierarchy)
            Select Case flexGrid.Name 'Switch case for the corresponding flex grid when instance counter has a change in Prepare tab
                Case MainWindow.PrepareContent.FlexGridAllPrepare.Name
                    ' start at the bottom of the list so that the cascading sorting will could be greatly skipped
                    For t As Integer = flexGrid.Rows.Count - 1 To 0 Step -1
                        If Not (flexGrid.Rows.Item(t).IsNode) Then
                            Dim processIdStr As String = CStr(flexGrid.Item(t, 3))
                            If Not processIdStr.EndsWith(".GQ") Then
                                flexGrid.Item(t, 6) = instancesStr
                                Dim colInstCount As New C1.Win.C1FlexGrid.RowColEventArgs(t, 6)
                                UpdateInstanceCounter(flexGrid, colInstCount, False)
                            End If
                        End If
                    Next
                Case MainWindow.PrepareContent.FlexGridCategoryPrepare.Name
                    'We could have a group outlining here. To avoid instancecounters from being displayd twice, we have to tell through user settings what was selected previously
                    'We have to iterate after selection has been done in the hierarchies.
                    'First we have to find out the hierarchyId, which is in column of FlexGridCategoryPrepare Cell 3
                    For Each hierarchyItem As Hierarchy In assTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy
                        If hierarchyItem.HierarchieId = (flexGrid.Item(flexgridInfo.Row, 3)).ToString() Then
                            If Not hierarchyItem.InstancesOfElements = instancesStr.ToString() Then
                                hierarchyItem.InstancesOfElements = instancesStr.ToString()
                            Else
                                Exit Sub 'If already the same number, do nothing
                            End If
                        End If
                    Next

                    ' Here, we search for the next group element (i.e. hierarchy element), as the next grouped processes are to be updated and not ones in another group.
                    Dim nextGroupRow As Integer = flexgridInfo.Row + 1
                    Dim nextNodeRow As Integer
                    For rowi = nextGroupRow To flexGrid.Rows.Count - 1
                        If flexGrid.Rows.Item(rowi).IsNode Then
                            nextNodeRow = rowi - 1
                            Exit For
                        Else
                            'If there is no Hierarchy under our flexgridInfo.Row, use the end of the list as the end that should be updated 
                            If rowi = flexGrid.Rows.Count - 1 Then
                                nextNodeRow = rowi
                            End If
                        End If
                    Next

                    If IsNothing(nextNodeRow) Then
                        nextNodeRow = flexGrid.Rows.Count
                    End If

                    For t As Integer = nextNodeRow To flexgridInfo.Row Step -1
                        If Not (flexGrid.Rows.Item(t).IsNode) Then
                            Dim processIdStr As String = CStr(flexGrid.Item(t, 3))
                            'GQ processes are sorted that they "do not fit" in any particular hierarchy
                            If Not processIdStr.EndsWith(".GQ") Then
                                flexGrid.Item(t, 6) = instancesStr
                                Dim colInstCount As New C1.Win.C1FlexGrid.RowColEventArgs(t, 6)
                                UpdateInstanceCounter(flexGrid, colInstCount, False)
                            End If
                        End If
                    Next
            End Select

            buildUnsortedPrepareTree()
            buildUnsortedFillInTree()
            buildSortedPrepareTree()
            buildSortedFillInTree()
        End Sub

        ''' <summary>
        ''' Gives node rows of the findings grid the bold header style and every other row the
        ''' normal-weight grid background style.
        ''' </summary>
        Public Sub formatFlexGridFindings()
            With MainWindow.C1FlexGridFindings
                For r As Integer = 0 To .Rows.Count - 1
                    If CType(.Rows.Item(r), Row).IsNode Then
                        flexgrid_setrowstylebold(MainWindow.C1FlexGridFindings, r)
                    Else
                        Dim bcolor As Color = ColorManager.Instance().FlexGridBackColor
                        formatRow(MainWindow.C1FlexGridFindings, r, False, bcolor, bcolor.Name)
                    End If
                Next
            End With
        End Sub
        Public Sub hideUnselectedProcesses()
            Dim hideunselected As Boolean = False

        End Sub


        ''' <summary>
        ''' Sets up a template list as a tree without the button bar and empties it. The "|"
        ''' separator lets template rows be added as pipe-separated strings.
        ''' </summary>
        Private Sub initializeFlexGridReportTemplates(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid)
            flex.Tree.Column = 0
            flex.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Symbols Or C1.Win.C1FlexGrid.TreeStyleFlags.Lines Or C1.Win.C1FlexGrid.TreeStyleFlags.Leaf
            flex.Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
            flex.Styles.Normal.TextAlign = TextAlignEnum.LeftCenter
            flex.Styles.Normal.WordWrap = False

            If flex.Rows.Count > 0 Then
                flex.Rows.RemoveRange(0, flex.Rows.Count)
            End If

            flex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
            flex.ClipSeparators = "|;"
            flex.Redraw = True
        End Sub
        ''' <summary>
        ''' Fills one template list with one section per GUI language, in order of language id. Each
        ''' section has a language node, a standard-templates node with the mapped templates for
        ''' this grid's application, and, when custom templates are enabled and the folder exists, a
        ''' custom-templates node with the files found there. Template rows hold the display text,
        ''' the full path and the base path. The standard node of the current language is expanded
        ''' and scrolled into view.
        ''' </summary>
        Public Sub fillFlexGridReportWithTemplates(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid)

            Const WORD_TEMPLATE = "WinWord"
            Const EXCEL_TEMPLATE = "Excel"
            Const POWERPOINT_TEMPLATE = "PowerPoint"
            initializeFlexGridReportTemplates(flex)
            Dim hightlightRow As Integer = -1
            ' To sort the guis here => will correspond to the menu configuration
            Dim sortedLangs As New SortedList(Of String, Languages.GuiLanguage)
            For Each guiLang As Languages.GuiLanguage In assTool.ToolSettings.GuiLanguages.Values
                ' SortedList keeps the languages ordered by id; two languages with the same id
                ' make Add throw.
                sortedLangs.Add(guiLang.GuiLanguageId, guiLang)
            Next


            For Each currentGUILang As Languages.GuiLanguage In sortedLangs.Values

                ' The section title below takes the language's name in the current GUI language; a
                ' language without that entry fails there.
                ' The platform's separator, as in GetResourcePathInCurrentLanguage, which it is compared with.
                Dim basePath As String = Constants.PathConstants.Instance().ResourcePath + currentGUILang.FolderName + IO.Path.DirectorySeparatorChar
                Dim customPath As String = Constants.PathConstants.Instance().CustomTemplatesPath + currentGUILang.FolderName + "\"


                'Only add those language specific folders which are set in the settings (whose graphical interface text has been configured)
                Dim langEntry As Lang = CType(currentGUILang.LanguageSpecificNames(ToolConfiguration.CurrentToolLanguage.GuiLanguageId), Lang)

                flex.AddItem("|" + langEntry.ContentList.LangText + My.Resources.reportLangSpecificTemplateSuffix + "|" + basePath)
                CType(flex.Rows.Item(flex.Rows.Count - 1), Row).AllowEditing = False
                flex.Rows.Item(flex.Rows.Count - 1).IsNode = True
                flex.Rows.Item(flex.Rows.Count - 1).Node.Level = 0
                flexgrid_setrowstylebold(flex, flex.Rows.Count - 1)

                flex.AddItem("|" + My.Resources.reportStandardTemplates + "|" + basePath)
                CType(flex.Rows.Item(flex.Rows.Count - 1), Row).AllowEditing = False
                flex.Rows.Item(flex.Rows.Count - 1).IsNode = True
                flex.Rows.Item(flex.Rows.Count - 1).Node.Level = 1
                flexgrid_setrowstyleboldsecondlevel(flex, flex.Rows.Count - 1)

                ' When this language's base path equals the current language's resource path, the
                ' row index of its standard-templates node is remembered for expanding at the end.
                If basePath.Equals(PathConstants.Instance().GetResourcePathInCurrentLanguage) Then
                    hightlightRow = flex.Rows.Count - 1
                End If


                Dim customTemps As Boolean = False
                Dim reportApp As String = WORD_TEMPLATE
                ' The defaults are Word's. The Excel branch never turns on custom templates, so
                ' the Excel list only shows standard templates.
                Dim templateExtension As String = ".dot"
                Dim newerTemplateExtension As String = ".dotx"
                Dim previewImageName As String = ""

                Select Case flex.Name
                    Case MainWindow.ReportsContent.FlexGridReportWordTemplateList.Name
                        MainWindow.ReportsContent.btnReportGenerateWordReport.Enabled = False
                        reportApp = WORD_TEMPLATE
                        templateExtension = ".dot"
                        newerTemplateExtension = ".dotx"
                        previewImageName = "reportWinWordTemplate.gif"
                        If Activation.ActivationFeatures.FeatureReportCustomWordTemplates Then customTemps = True
                    Case MainWindow.ReportsContent.FlexGridReportPowerPointTemplateList.Name
                        MainWindow.ReportsContent.btnReportGeneratePowerPointReport.Enabled = False
                        reportApp = POWERPOINT_TEMPLATE
                        templateExtension = ".pot"
                        newerTemplateExtension = ".potx"
                        previewImageName = "reportPowerPointTemplate.gif"
                        If Activation.ActivationFeatures.FeatureReportCustomPowerPointTemplates Then customTemps = True
                    Case MainWindow.ReportsContent.FlexGridReportExcelTemplateList.Name
                        MainWindow.ReportsContent.btnReportGenerateExcelReport.Enabled = False
                        reportApp = EXCEL_TEMPLATE
                        templateExtension = ".xls"
                        newerTemplateExtension = ".xlsx"
                        previewImageName = "reportExcel.gif"
                End Select

                'MODEL
                'Add standard template items to treeview
                Dim sortedList = New SortedList
                ' Keyed by full template path, so standard templates appear sorted by path, not by
                ' their display text, and two entries with the same path make Add throw.
                For Each mapEntry As ReportMappingEntry In assTool.ReportMappingData.TemplateList.Values
                    If mapEntry.ForApplication.Equals(reportApp) Then
                        Dim languageSpecfic = CType(mapEntry.TextToDisplay(ToolConfiguration.CurrentToolLanguage.GuiLanguageId), Lang)
                        Dim descriptiveText = languageSpecfic.ContentList.LangText
                        'The name of the template should be put in the last column so it can be retrieved through calling the .getItemText(row, 4); command
                        sortedList.Add(key:=basePath + mapEntry.FileName, value:=descriptiveText)
                    End If
                Next
                For Each mapEntry As DictionaryEntry In sortedList
                    flex.AddItem("|" + CStr(mapEntry.Value) + "|" + CStr(mapEntry.Key) + "|" & basePath)
                    flex.SetCellImage(flex.Rows.Count - 1, 0, ImageNameConstants.getImage(previewImageName))
                    flex.Cols.Item(0).ImageAlign = ImageAlignEnum.Stretch
                Next


                'Add custom template items to treeview
                If customTemps And System.IO.Directory.Exists(customPath) Then
                    Logger.log(Me).Debug("Custom Templates existing...")
                    Dim dinfo As New System.IO.DirectoryInfo(customPath)
                    ' A three-letter pattern such as "*.dot" also matches longer extensions like
                    ' ".dotx" on Windows, so each file's extension is checked against both forms.
                    ' Names starting with "~$", which Office uses for owner files, are skipped.
                    Dim filesInfo As System.IO.FileInfo() = dinfo.GetFiles("*" + templateExtension, System.IO.SearchOption.AllDirectories)
                    sortedList = New SortedList
                    For Each file As System.IO.FileInfo In filesInfo
                        If file.Extension.Equals(templateExtension) Or file.Extension.Equals(newerTemplateExtension) Then
                            If Not file.Name.StartsWith("~$") Then
                                sortedList.Add(key:=file.FullName, value:=file.Name)
                            End If
                        End If
                    Next
                    If sortedList.Count > 0 Then
                        flex.AddItem("|" + My.Resources.reportCustomTemplates + "|" & customPath)
                        flex.Rows.Item(flex.Rows.Count - 1).IsNode = True
                        flex.Rows.Item(flex.Rows.Count - 1).Node.Level = 1
                        flexgrid_setrowstyleboldsecondlevel(flex, flex.Rows.Count - 1)

                        For Each mapEntry As DictionaryEntry In sortedList

                            Dim templateLongName = CStr(mapEntry.Value)
                            flex.AddItem("|" + templateLongName + "|" + CStr(mapEntry.Key) + "|" & basePath)
                            flex.SetCellImage(flex.Rows.Count - 1, 0, ImageNameConstants.getImage(previewImageName))
                            flex.Cols.Item(0).ImageAlign = ImageAlignEnum.Stretch

                        Next
                    End If
                Else
                    Logger.log(Me).Debug("No CustomTemplates directory")
                End If

            Next
            ' Tree.Show(1) and then Tree.Show(0) leave every section collapsed to its language
            ' node; only the remembered standard node is then expanded and scrolled into view.
            flex.Select(0, 2)

            flex.Tree.Show(1)
            flex.Tree.Show(0)
            If (hightlightRow > -1) Then
                flex.Rows.Item(hightlightRow).Node.Expanded = True
                flex.Rows.Item(hightlightRow).Node.EnsureVisible()
            End If

        End Sub

#End Region

    End Class
End Namespace
