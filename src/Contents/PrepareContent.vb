' Code behind the prepare view: a split container whose right panel width is kept in step with the
' main window's docked command panel, a scrollable description picture box, and three flex grids
' whose edit, click, key and drag events are mostly passed to the shared FlexGridGui helpers. The
' constructor must run InitializeComponent before updateToolBox, because updateToolBox sizes the
' splitter from the dock's width. The split container's mouse enter and leave handlers set
' _SplitterFocus, and splitterMoved writes a new width back to the user settings and registry only
' while that flag is set. COMBO_BOXING is a public switch that stops the description pane from
' being drawn.
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1SuperTooltip
Imports Torrelio.QuestTool.Constants

Namespace Contents
Public Class PrepareContent

    ''' <summary>
    ''' While True, picDescription_Paint skips drawDescriptionPane, so the description pane is not
    ''' redrawn.
    ''' </summary>
    Public COMBO_BOXING As Boolean = False

    Private resizedings As EventHandler

    ''' <summary>
    ''' True only between the split container's MouseEnter and MouseLeave, so a SplitterMoved raised
    ''' while the pointer is elsewhere, such as one caused by the SplitterDistance assignments in
    ''' updateToolBox, saves no width.
    ''' </summary>
    Dim _SplitterFocus As Boolean = False

    ''' <summary>
    ''' Wires the splitter handlers after the designer controls exist, lays out the splitter once,
    ''' then binds the label font to the shared caption font so later font changes reach the label.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        splitContainerPrepare.BackgroundImage = ImageNameConstants.getImage("splitBackground.png")
        splitContainerPrepare.BackgroundImageLayout = ImageLayout.Tile
        AddHandler splitContainerPrepare.MouseEnter, AddressOf Me.splitterMouseEnter
        AddHandler splitContainerPrepare.MouseLeave, AddressOf Me.splitterMouseLeave
        AddHandler splitContainerPrepare.SplitterMoved, AddressOf Me.splitterMoved

        updateToolBox()

        LblProcessesToAssess.DataBindings.Add(New Binding("Font", ToolSettings.ColorManager.Instance.FontMenuCaption, "Font"))
    End Sub

    Private Sub splitterMouseEnter(sender As Object, e As EventArgs)
        Logging.Logger.log(Me).Debug("###### PREPARE SPLITTER MOUSE ENTER ##############")
        Me._SplitterFocus = True
    End Sub

    Private Sub splitterMouseLeave(sender As Object, e As EventArgs)
        Logging.Logger.log(Me).Debug("###### PREPARE SPLITTER MOUSE LEAVE ##############")
        Me._SplitterFocus = False
    End Sub

    ''' <summary>
    ''' On a splitter drag, rebuilds the preview and copies Panel2's width to the command dock. For
    ''' example, a Panel2 width of 250 sets the dock width to 250 and stores "250" in both the user
    ''' settings and the registry key.
    ''' </summary>
    Private Sub splitterMoved(sender As Object, e As SplitterEventArgs)
        If Not Me._SplitterFocus Then
            Return
        End If
        Logging.Logger.log(Me).Debug("###### PREPARE SPLITTER MOVED ##############")
        ' Both PrepareGui and an open Assessment must exist; otherwise the move is ignored and
        ' nothing is saved.
        If IsNothing(MainWindowModule.PrepareGui) = False Then     'even if its nothing the program shouldn't continue
            If IsNothing(MainWindowModule.AssessmentTool.Assessment) = False Then
                MainWindowModule.PrepareGui.redefinePreview()
                If IsNothing(MainWindow.C1DockingTab1) = False Then
                    MainWindow.C1CommandDock1.Width = splitContainerPrepare.Panel2.Width
                    Dim boilerWidth As String = MainWindow.C1CommandDock1.Width.ToString
                    MainWindowModule.AssessmentTool.UserSettings.BoilerPlatesDocListWidth = boilerWidth.ToString
                    MainWindowModule.ChangedUserSetting(RegistryName.KeyBoilerPlatesDocLinkWidth, boilerWidth.ToString)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always hides and disables the boiler plate doc list, then fits the splitter to the dock.
    ''' With no dock, Panel2 is collapsed and the splitter is fixed, and the method returns before
    ''' the container is made visible. Any exception inside the Try is swallowed by the empty Catch,
    ''' which also skips Visible = True.
    ''' </summary>
    Public Sub updateToolBox()
        If IsNothing(MainWindowModule.ToolBoxDocListBoilerPlates) = False Then
            Try
                MainWindowModule.ToolBoxDocListBoilerPlates.Visible = False
                MainWindowModule.ToolBoxDocListBoilerPlates.Enabled = False
                ' A zero minimum lets Panel2 shrink to nothing, which the collapsed and
                ' auto-hiding cases rely on.
                splitContainerPrepare.Panel2MinSize = 0
                If IsNothing(MainWindow.C1CommandDock1) = True Then
                    splitContainerPrepare.Panel2Collapsed = True
                    splitContainerPrepare.IsSplitterFixed = True
                    Return
                Else
                    If MainWindow.C1DockingTab1.AutoHiding = False Then
                        splitContainerPrepare.IsSplitterFixed = False
                        ' Worked case: a container width of 1000 and a dock width of 250 give 750.
                        ' If that is above Panel1MinSize, the distance becomes 744; otherwise the
                        ' distance is pinned to Panel1MinSize + 1.
                        Dim designexpectedwidth = splitContainerPrepare.Width - MainWindow.C1CommandDock1.Width
                        If designexpectedwidth > splitContainerPrepare.Panel1MinSize Then
                            splitContainerPrepare.SplitterDistance = designexpectedwidth - 6
                        Else
                            splitContainerPrepare.SplitterDistance = splitContainerPrepare.Panel1MinSize + 1
                        End If
                    Else
                        ' When the docking tab auto-hides, the splitter is locked and pushed past
                        ' the container's right edge so Panel2 takes no room.
                        splitContainerPrepare.IsSplitterFixed = True
                        splitContainerPrepare.SplitterDistance = splitContainerPrepare.Width + 1
                    End If
                End If
                splitContainerPrepare.Visible = True
            Catch ex As Exception
            End Try
        End If
    End Sub


#Region "scrolling preview"
    ''' <summary>
    ''' Moves the picture box up by the scroll value. For example, NewValue 120 sets Top to -120,
    ''' which shows the image from its 120th pixel row.
    ''' </summary>
    Private Sub ScrollBarPrepareWindow_Scroll(sender As Object, e As ScrollEventArgs) Handles ScrollBarPrepareWindow.Scroll
        picDescription.Top = -(e.NewValue)
    End Sub
    Private Sub picDescription_Paint(sender As Object, e As PaintEventArgs) Handles picDescription.Paint
        If Not COMBO_BOXING Then
            MainWindowModule.PicBoxDrawing.drawDescriptionPane(e)
        End If
    End Sub
    ''' <summary>
    ''' Scrolls only when the pointer is inside the box horizontally and inside the visible band
    ''' running from the current scroll value to that value plus the pane height. Delta is negated,
    ''' so a wheel-down turn (negative Delta) moves the scroll position forward.
    ''' </summary>
    Private Sub picDescription_MouseWheel(sender As Object, e As MouseEventArgs) Handles picDescription.MouseWheel
        If (e.X > picDescription.Left And e.X < (picDescription.Left + picDescription.Width) And e.Y > ScrollBarPrepareWindow.Value And e.Y < (ScrollBarPrepareWindow.Value + PicDescriptionPane.Height)) Then
            MainWindowModule.MainWindowGui.scrollPictureBox(ScrollBarPrepareWindow, picDescription, -e.Delta)
        End If
    End Sub

#End Region

#Region "reset focus"
    ''' <summary>
    ''' Depth-first search that returns True as soon as the control or any descendant has focus. It
    ''' returns False only after every child has been checked.
    ''' </summary>
    Function checkForFocusRecursive(ctrl As Control) As Boolean
        If ctrl.Focused Then
            Return True
        End If

        ' Check children.
        If ctrl.HasChildren Then
            For Each childCtrl As Control In ctrl.Controls
                If checkForFocusRecursive(childCtrl) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
#End Region
    ''' <summary>
    ''' Focus on the picture box is also what lets its PreviewKeyDown handler receive the arrow and
    ''' page keys used for scrolling.
    ''' </summary>
    Private Sub picDescription_Click(sender As Object, e As EventArgs) Handles picDescription.Click 'needed for focus to get focused
        Dim picBox As PictureBox = sender
        picBox.Focus()
    End Sub

#Region "flexgrid moving"
    Private Sub FlexGridAllPrepare_AfterDragRow(sender As Object, e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles FlexGridAllPrepare.AfterDragRow
        Logging.Logger.log(Me).Debug("Row dragged")
    End Sub

    Private Sub FlexGridAllPrepare_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGridAllPrepare.AfterEdit
        ' An edit in column 6 first updates the instance counter. Every edit is then saved, the
        ' prepare navigation trees are refreshed, and the assessment is marked as changed.
        Select Case e.Col
            Case 6
                MainWindowModule.FlexGridGui.UpdateInstanceCounter(sender, e, True)
        End Select
        MainWindowModule.FlexGridGui.saveProcessUserValue(sender, e)
        MainWindowModule.FlexGridGui.updatePrepareNavigationTrees(True)
        If IsNothing(MainWindowModule.AssessmentTool) = False Then
            MainWindowModule.AssessmentTool.CurrentAssessmentUserValueChanged = True
        End If
    End Sub

    Private Sub FlexGridAllPrepare_Click(sender As Object, e As EventArgs) Handles FlexGridAllPrepare.Click
        Logging.Logger.log(Me).Debug("mouse click event")
        MainWindowModule.FlexGridGui.flexGridPrepareSelected(sender)
    End Sub

    ''' <summary>
    ''' MouseRow is -1 when the pointer is not over a row, so such a drop does nothing. The cursor
    ''' is reset to Default in both cases, undoing the Hand cursor set in MouseMove.
    ''' </summary>
    Private Sub FlexGridAllPrepare_DragDrop(sender As Object, e As DragEventArgs) Handles FlexGridAllPrepare.DragDrop
        Dim destRow As Integer = FlexGridAllPrepare.MouseRow
        Dim sourceRow As Integer = FlexGridAllPrepare.RowSel
        If (destRow > -1) Then
            MainWindowModule.FlexGridGui.doDragDropForFlex(destRow, sourceRow, e)
        End If
        CType(sender, C1.Win.C1FlexGrid.C1FlexGrid).Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Accepts the drag only while the pointer is over the current row, that is, the row the drag
    ''' started from. Over any other row the effect is None, and checkDragDropForFlex is not called.
    ''' </summary>
    Private Sub FlexGridAllPrepare_DragEnter(sender As Object, e As DragEventArgs) Handles FlexGridAllPrepare.DragEnter 'mark process
        Dim destRow As Integer = FlexGridAllPrepare.MouseRow
        Dim sourceRow As Integer = FlexGridAllPrepare.Row
        Logging.Logger.log(Me).Debug("Check drag: " & sourceRow & ", " & destRow)
        If destRow <> sourceRow Then
            e.Effect = DragDropEffects.None
            Return
        End If
        MainWindowModule.FlexGridGui.checkDragDropForFlex(sender, e)
    End Sub

    Private Sub FlexGridAllPrepare_DragLeave(sender As Object, e As EventArgs) Handles FlexGridAllPrepare.DragLeave
        MainWindowModule.FlexGridGui.flexGridPrepareSelected(sender)
    End Sub

    Private Sub FlexGridAllPrepare_KeyUp(sender As Object, e As KeyEventArgs) Handles FlexGridAllPrepare.KeyUp
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Enter Then
            MainWindowModule.FlexGridGui.flexGridPrepareSelected(sender)
        End If
    End Sub

    ''' <summary>
    ''' The key in column 3 of the current row is read before any drag starts. A drag starts only
    ''' from column 1 of a row that is not a node, and DoDragDrop returns only when the drag ends.
    ''' The first row holding the same key is then selected again, so the selection follows that
    ''' item if the row order has changed.
    ''' </summary>
    Private Sub FlexGridAllPrepare_MouseDown(sender As Object, e As MouseEventArgs) Handles FlexGridAllPrepare.MouseDown
        Dim clickedGuid As String = FlexGridAllPrepare(FlexGridAllPrepare.Row, 3)
        If (FlexGridAllPrepare.MouseRow > -1 And FlexGridAllPrepare.MouseCol = 1) AndAlso FlexGridAllPrepare.Rows(FlexGridAllPrepare.Row).IsNode = False Then
            FlexGridAllPrepare.DoDragDrop("Not important what to drag", DragDropEffects.Move)
        End If
        If Not String.IsNullOrEmpty(clickedGuid) Then
            For i As Integer = 0 To FlexGridAllPrepare.Rows.Count - 1
                ' Convert.ToString turns empty cells into strings so the comparison works on rows
                ' with no key.
                If Convert.ToString(FlexGridAllPrepare(i, 3)) = clickedGuid Then
                    FlexGridAllPrepare.Row = i
                    FlexGridAllPrepare.RowSel = i
                    Exit For
                End If
            Next
        End If
        MainWindowModule.FlexGridGui.flexGridPrepareSelected(sender)
    End Sub

    ''' <summary>
    ''' Shows the Hand cursor only over column 1 of the selected row when that row is not a node,
    ''' which are the same conditions MouseDown uses to start a drag. Anywhere else the cursor is
    ''' Default.
    ''' </summary>
    Private Sub FlexGridAllPrepare_MouseMove(sender As Object, e As MouseEventArgs) Handles FlexGridAllPrepare.MouseMove
        MainWindowModule.FlexGridGui.showToolTipLabel(sender, e.Button)
        MainWindowModule.FlexGridGui.showMovingButtons(sender, e.Button)
        Dim grid As C1FlexGrid = sender
        If (grid.MouseRow > -1 And grid.MouseCol = 1) Then
            Try
                If (grid.MouseRow = grid.RowSel) Then
                    If grid.Rows(grid.MouseRow).IsNode = False Then
                        grid.Cursor = Cursors.Hand
                    Else
                        grid.Cursor = Cursors.Default
                    End If
                Else
                    grid.Cursor = Cursors.Default
                End If
            Catch ex As Exception
            End Try
        Else
            grid.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Same edit path as the all-processes grid, including the column 6 instance counter update.
    ''' </summary>
    Private Sub FlexGridCategoryPrepare_AfterEdit(sender As Object, e As RowColEventArgs) Handles FlexGridCategoryPrepare.AfterEdit
        Select Case e.Col
            Case 6
                MainWindowModule.FlexGridGui.UpdateInstanceCounter(sender, e, True)
        End Select
        MainWindowModule.FlexGridGui.saveProcessUserValue(sender, e)
        MainWindowModule.FlexGridGui.updatePrepareNavigationTrees(True)
        If IsNothing(MainWindowModule.AssessmentTool) = False Then
            MainWindowModule.AssessmentTool.CurrentAssessmentUserValueChanged = True
        End If
    End Sub

    Private Sub FlexGridCategoryPrepare_MouseMove(sender As Object, e As MouseEventArgs) Handles FlexGridCategoryPrepare.MouseMove
        MainWindowModule.FlexGridGui.showToolTipLabel(sender, e.Button)
    End Sub

    Private Sub FlexGridCategoryPrepare_Click(sender As Object, e As EventArgs) Handles FlexGridCategoryPrepare.Click
        MainWindowModule.FlexGridGui.flexGridPrepareSelected(sender)
    End Sub

    Private Sub FlexGridCategoryPrepare_KeyUp(sender As Object, e As KeyEventArgs) Handles FlexGridCategoryPrepare.KeyUp
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Enter Then
            MainWindowModule.FlexGridGui.flexGridPrepareSelected(sender)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other two grids, edits here never update an instance counter. They are only
    ''' saved, followed by a tree refresh and the changed flag.
    ''' </summary>
    Private Sub FlexGridGQPrepare_AfterEdit(sender As Object, e As RowColEventArgs) Handles FlexGridGQPrepare.AfterEdit
        MainWindowModule.FlexGridGui.saveProcessUserValue(sender, e)
        MainWindowModule.FlexGridGui.updatePrepareNavigationTrees(True)
        If IsNothing(MainWindowModule.AssessmentTool) = False Then
            MainWindowModule.AssessmentTool.CurrentAssessmentUserValueChanged = True
        End If
    End Sub

    Private Sub FlexGridGQPrepare_MouseMove(sender As Object, e As MouseEventArgs) Handles FlexGridGQPrepare.MouseMove
        MainWindowModule.FlexGridGui.showToolTipLabel(sender, e.Button)
    End Sub

    Private Sub FlexGridGQPrepare_Click(sender As Object, e As EventArgs) Handles FlexGridGQPrepare.Click
        MainWindowModule.FlexGridGui.flexGridPrepareSelected(sender)
    End Sub

    Private Sub FlexGridGQPrepare_KeyUp(sender As Object, e As KeyEventArgs) Handles FlexGridGQPrepare.KeyUp
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Enter Then
            MainWindowModule.FlexGridGui.flexGridPrepareSelected(sender)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Resets the sorted prepare tree, then mirrors the chosen level into the fill-in view's combo.
    ''' The other combo is assigned only when its index differs, so it is not set again once both
    ''' already match.
    ''' </summary>
    Private Sub CmbHierarchyLevels_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbHierarchyLevels.SelectedIndexChanged
        MainWindowModule.FlexGridGui.resetSortedPrepareTree()
        Logging.Logger.log(Me).Debug("cmb - prepare called")
        Dim cb As ComboBox = sender
        If cb.SelectedIndex <> MainWindow.FillinContent.CmbHierarchiesFillin.SelectedIndex Then
            MainWindow.FillinContent.CmbHierarchiesFillin.SelectedIndex = cb.SelectedIndex
        End If
    End Sub

    Private Sub TabProcessChoice_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabProcessChoice.SelectedIndexChanged
        MainWindowModule.FlexGridGui.prepareTabChanged(TabProcessChoice.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Only the arrow and page keys are forwarded, together with the scroll bar, so the shared
    ''' routine can move both the bar and the picture box.
    ''' </summary>
    Private Sub picDescription_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles picDescription.PreviewKeyDown
        If (e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp) Then
            MainWindowModule.MainWindowGui.scrollPicByKeyEvent(sender, e, ScrollBarPrepareWindow)
        End If
    End Sub

    Private Sub btnTestSomethingNew_Click(sender As Object, e As EventArgs)
        MainWindowModule.FlexGridGui.hideUnselectedProcesses()
    End Sub

    Private Sub picBoxButtonToolBox_picClicked(sender As SupportingControls.PicBoxButton, e As EventArgs) Handles picBoxButtonToolBox.picClicked

    End Sub

    Private Sub picBoxButtonToolBox_picEntered(sender As SupportingControls.PicBoxButton) Handles picBoxButtonToolBox.picEntered

    End Sub

    Private Sub picBoxButtonToolBox_picLeaved(sender As SupportingControls.PicBoxButton) Handles picBoxButtonToolBox.picLeaved

    End Sub

End Class
End Namespace
