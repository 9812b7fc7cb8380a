''' <summary>
''' A second window that shows the current process's second-screen view, either in one picture box
''' filling pnlMain or in two picture boxes placed in the two panels of a split container. The
''' constructor ties colors and fonts to the shared ColorManager and sets the title. initialize must
''' be called afterwards: it restores the saved split mode, loads the process into the boxes, sets
''' the scroll ranges and only then enables redefine. Split buttons, splitter drags,
''' maximize/restore and resize end all lead to redefine, which hands the form to
''' FillInGui.redefineSecondScreen and repaints it.
''' </summary>
Public Class SecondScreenWindow
    ''' <summary>
    ''' Records that the last Resize saw the Maximized state, so that a later return to Normal runs
    ''' redefine once; other Resize events in Normal state are left to ResizeEnd.
    ''' </summary>
    Private _Maximized As Boolean = False
    ''' <summary>
    ''' Stays False until initialize has finished; redefine returns at once before that, so resize
    ''' and splitter events during setup never reach FillInGui.
    ''' </summary>
    Private _Initialized As Boolean = False
    ''' <summary>
    ''' True only while setSplitScreen rearranges the controls, so that splitter moves caused by
    ''' that code are not taken as user drags.
    ''' </summary>
    Private _SettingSplitScreen As Boolean = False

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        setColors()

        Me.Text = ToolSettings.ToolConfiguration.ToolName
        ' The PAM part is appended only when a current PAM name is set; a null or empty name
        ' leaves just the tool name.
        If Not String.IsNullOrEmpty(ToolSettings.ToolConfiguration.CurrentPAMName) Then
            Me.Text += " - PAM: " + ToolSettings.ToolConfiguration.CurrentPAMName
        End If
    End Sub

    Private Sub setColors()
        ' Bindings tie the colors to properties of the one ColorManager instance: the picture area
        ' parts use PicBoxBackColor, and both tool strips use ControlHeaderBackColor.
        Me.DataBindings.Add(New Binding("BackgroundColor", ToolSettings.ColorManager.Instance(), "PicBoxBackColor"))
        pnlMain.DataBindings.Add(New Binding("BackColor", ToolSettings.ColorManager.Instance(), "PicBoxBackColor"))
        picBoxScreenOne.DataBindings.Add(New Binding("BackColor", ToolSettings.ColorManager.Instance(), "PicBoxBackColor"))
        picBoxScreenTwo.DataBindings.Add(New Binding("BackColor", ToolSettings.ColorManager.Instance(), "PicBoxBackColor"))
        splitContainerSecondScreen.Panel1.DataBindings.Add(New Binding("BackColor", ToolSettings.ColorManager.Instance(), "PicBoxBackColor"))
        splitContainerSecondScreen.Panel2.DataBindings.Add(New Binding("BackColor", ToolSettings.ColorManager.Instance(), "PicBoxBackColor"))
        ToolStrip1.DataBindings.Add(New Binding("BackColor", ToolSettings.ColorManager.Instance(), "ControlHeaderBackColor"))
        ToolStrip2.DataBindings.Add(New Binding("BackColor", ToolSettings.ColorManager.Instance(), "ControlHeaderBackColor"))
        Me.DataBindings.Add(New Binding("Font", ToolSettings.ColorManager.Instance.FontTool, "Font"))
        ' The label font is copied once rather than bound, so it keeps the value that was current
        ' at construction.
        toolStripLabelProcessName.Font = ToolSettings.ColorManager.Instance.FontMenuCaption.Font
    End Sub

    Public Sub initialize()
        'Define the background picture of the splitter
        Dim backgroundImage As Image = Constants.ImageNameConstants.getImage("splitBackground.png")
        splitContainerSecondScreen.BackgroundImage = backgroundImage
        splitContainerSecondScreen.BackgroundImageLayout = ImageLayout.Tile

        If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.UserSettings) Then
            ' Any saved mode other than horizontal or vertical, like missing settings, falls back
            ' to no split. The splitter starts at half the panel size, and the Double from / is
            ' rounded to the Integer parameter, so a 601-pixel panel gives 300.
            Select Case AssessmentTool.UserSettings.SecondScreenSplitMode
                Case RegistryName.ValueSecondScreenSplitModeHorizontal
                    setSplitScreen(True, System.Windows.Forms.Orientation.Horizontal, pnlMain.Height / 2)
                    ' The split button's text mirrors the menu item for the active mode; the click
                    ' handlers compare texts to find the current mode, so the three item texts
                    ' must differ.
                    toolStripSplitButton.Text = toolStripButtonHorizontalSplit.Text
                Case RegistryName.ValueSecondScreenSplitModeVertical
                    setSplitScreen(True, System.Windows.Forms.Orientation.Vertical, pnlMain.Width / 2)
                    toolStripSplitButton.Text = toolStripButtonVerticalSplit.Text
                Case Else
                    setSplitScreen(False, System.Windows.Forms.Orientation.Horizontal, 0)
                    toolStripSplitButton.Text = toolStripButtonNoSplit.Text
            End Select
        Else
            setSplitScreen(False, System.Windows.Forms.Orientation.Horizontal, 0)
            toolStripSplitButton.Text = toolStripButtonNoSplit.Text
        End If

        ' Cleared first so that without a current process no earlier name is left showing.
        toolStripLabelProcessName.Text = ""
        If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.CurrentProcess) Then
            With AssessmentTool
                ' Runs after the layout is set so the loader gets the final SplitShown value; the
                ' process name is then read from CurrentSecondScreenProcess.
                .loadCurrentSecondScreenProcess(picBoxScreenOne, picBoxScreenTwo, SplitShown)
                toolStripLabelProcessName.Text = .CurrentSecondScreenProcess.ProcessName
                ribbonLabelProcessName.Text = .CurrentSecondScreenProcess.ProcessName
            End With
        End If
        ' Scroll ranges are set after loading, so they are computed from the boxes as loaded.
        setScrollBarValuesFor(scrollBarScreenOne, picBoxScreenOne)
        setScrollBarValuesFor(scrollBarScreenTwo, picBoxScreenTwo)
        ' Set only now, so the redefine call below is the first one that does any work.
        _Initialized = True
        redefine()
    End Sub

    ''' <summary>
    ''' Written only by setSplitScreen; it selects the paint routine for box one, gates the refresh
    ''' of box two and is passed to the process loader.
    ''' </summary>
    Private _splitShown As Boolean = False
    Public ReadOnly Property SplitShown As Boolean
        Get
            Return _splitShown
        End Get
    End Property
    Private Sub setSplitScreen(ByVal showIt As Boolean, ByVal orientation As System.Windows.Forms.Orientation, ByVal positionOfSplitter As Integer)
        _SettingSplitScreen = True
        ' In split mode both boxes and bars are laid out. Otherwise only box one and its bar are
        ' moved back into pnlMain, and box two is left as it was.
        _splitShown = showIt
        If showIt Then
            splitContainerSecondScreen.SplitterWidth = 6
            ' The container is docked to fill pnlMain in its new orientation before the boxes are
            ' sized, so the panel sizes read below belong to this layout.
            splitContainerSecondScreen.Visible = True
            splitContainerSecondScreen.Orientation = orientation
            splitContainerSecondScreen.Parent = pnlMain
            splitContainerSecondScreen.Dock = System.Windows.Forms.DockStyle.Fill
            scrollBarScreenOne.Parent = splitContainerSecondScreen.Panel1
            scrollBarScreenOne.Dock = DockStyle.Right
            picBoxScreenOne.Parent = splitContainerSecondScreen.Panel1
            picBoxScreenOne.Left = 0
            picBoxScreenOne.Top = -1
            ' The box starts at 0 and is 2 px wider than the space left of the scroll bar, so it
            ' reaches under the bar. BringToFront below keeps the bar on top. Top -1 and Height +2
            ' overhang one pixel at the top and bottom. The panel sizes are read through Size:
            ' Mono reports a panel's Width and Height as 0 while the window is not yet shown.
            picBoxScreenOne.Width = splitContainerSecondScreen.Panel1.Size.Width - scrollBarScreenOne.Width + 2
            picBoxScreenOne.Height = splitContainerSecondScreen.Panel1.Size.Height + 2
            picBoxScreenTwo.Left = 0
            picBoxScreenTwo.Top = -1
            picBoxScreenTwo.Width = splitContainerSecondScreen.Panel2.Size.Width - scrollBarScreenTwo.Width + 2
            picBoxScreenTwo.Height = splitContainerSecondScreen.Panel2.Size.Height + 2
            ' Both panel minimums are a quarter of the container along the split axis, and a
            ' requested splitter position below that is raised to it. For a vertical split in an
            ' 800-pixel-wide container, quarter is 200; 400 is kept, while 150 becomes 200.
            Dim quarter As Integer
            quarter = splitContainerSecondScreen.Height / 4
            If orientation = Windows.Forms.Orientation.Vertical Then
                quarter = splitContainerSecondScreen.Width / 4
            End If
            splitContainerSecondScreen.Panel1MinSize = quarter
            splitContainerSecondScreen.Panel2MinSize = quarter
            If positionOfSplitter > quarter Then
                splitContainerSecondScreen.SplitterDistance = positionOfSplitter
            Else
                splitContainerSecondScreen.SplitterDistance = quarter
            End If
            ' Each box reaches two pixels under its bar, so the bars are brought to the front to
            ' stay clickable.
            scrollBarScreenOne.BringToFront()
            scrollBarScreenTwo.BringToFront()
        Else
            ' With no split, the container is hidden and box one with its bar moves into pnlMain,
            ' using the same overhang sizing as the split case.
            splitContainerSecondScreen.Visible = False
            scrollBarScreenOne.Parent = pnlMain
            scrollBarScreenOne.Dock = DockStyle.Right
            picBoxScreenOne.Parent = pnlMain
            picBoxScreenOne.Left = 0
            picBoxScreenOne.Top = -1
            picBoxScreenOne.Width = pnlMain.Width - scrollBarScreenOne.Width + 2
            picBoxScreenOne.Height = pnlMain.Height + 2
            scrollBarScreenOne.BringToFront()
        End If
        ' Cleared only after all controls have been placed, so every SplitterMoved raised above
        ' was ignored.
        _SettingSplitScreen = False
    End Sub

    Private Sub ribbonButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub splitContainerSecondScreen_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitContainerSecondScreen.SplitterMoved
        ' Only splitter drags by the user reach redefine; moves made in code are skipped through
        ' the flag.
        If _SettingSplitScreen Then Exit Sub
        redefine()
    End Sub
    Private Sub scrollBarScreenOne_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles scrollBarScreenOne.Scroll
        ' The box is shifted up by the bar's value: a value of 120 gives Top -120, hiding its
        ' first 120 rows. This replaces the -1 offset set by setSplitScreen.
        picBoxScreenOne.Top = 0 - e.NewValue
    End Sub
    Private Sub scrollBarScreenTwo_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles scrollBarScreenTwo.Scroll
        picBoxScreenTwo.Top = 0 - e.NewValue
    End Sub
    Private Sub picBoxScreenOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picBoxScreenOne.Click
        ' Focus is taken on click so that key presses and wheel turns go to this box.
        picBoxScreenOne.Focus()
    End Sub
    Private Sub picBoxScreenTwo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picBoxScreenTwo.Click
        picBoxScreenTwo.Focus()
    End Sub
    Private Sub picBoxScreenOne_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBoxScreenOne.MouseWheel
        ' e is in box coordinates, and because the box is shifted up by the scroll value, its
        ' visible rows run from Value to Value plus the parent's height. With Value 300 and a
        ' 400-pixel parent, only Y between 300 and 700 scrolls. The wheel delta is negated before
        ' it is passed on.
        If e.X > picBoxScreenOne.Left And e.X < picBoxScreenOne.Left + picBoxScreenOne.Width And e.Y > scrollBarScreenOne.Value And e.Y < scrollBarScreenOne.Value + picBoxScreenOne.Parent.Height Then
            MainWindowGui.scrollPictureBox(scrollBarScreenOne, picBoxScreenOne, 0 - e.Delta)
        End If
    End Sub

    Private Sub picBoxScreenTwo_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBoxScreenTwo.MouseWheel
        If e.X > picBoxScreenTwo.Left And e.X < picBoxScreenTwo.Left + picBoxScreenTwo.Width And e.Y > scrollBarScreenTwo.Value And e.Y < scrollBarScreenTwo.Value + picBoxScreenTwo.Parent.Height Then
            MainWindowGui.scrollPictureBox(scrollBarScreenTwo, picBoxScreenTwo, 0 - e.Delta)
        End If
    End Sub
    Private Sub picBoxScreenOne_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picBoxScreenOne.Paint
        ' Box one is drawn by a different routine in split mode than when it alone fills the
        ' window.
        If SplitShown Then
            PicBoxDrawing.drawSecondScreenOne(e)
        Else
            PicBoxDrawing.drawSecondScreen(e)
        End If
    End Sub
    Private Sub picBoxScreenTwo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picBoxScreenTwo.Paint
        PicBoxDrawing.drawSecondScreenTwo(e)
    End Sub
    Private Sub picBoxScreenOne_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles picBoxScreenOne.PreviewKeyDown
        ' Only Up, Down, PageUp and PageDown are passed to the scroll helper; other keys are left
        ' alone.
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp Then
            MainWindowGui.scrollPicByKeyEvent(sender, e, scrollBarScreenOne)
        End If
    End Sub
    Private Sub picBoxScreenTwo_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles picBoxScreenTwo.PreviewKeyDown
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp Then
            MainWindowGui.scrollPicByKeyEvent(sender, e, scrollBarScreenTwo)
        End If
    End Sub

    Private Sub SecondScreenWindow_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Skipped once this window is closing on its own, a state FormClosing records. Only the
        ' switches into Maximized and back to Normal run redefine here, since ResizeEnd follows
        ' only a user's drag; Minimized is ignored.
        If Not MainWindow.SecondWindowClosedByOther Then
            If Me.WindowState = FormWindowState.Maximized Then
                _Maximized = True
                redefine()
            ElseIf Me.WindowState = FormWindowState.Normal Then
                If _Maximized Then
                    _Maximized = False
                    redefine()
                End If
            End If
        End If
    End Sub
    Private Sub SecondScreenWindow_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' ResizeEnd also follows a plain move, so redefine runs then as well.
        If Not MainWindow.SecondWindowClosedByOther Then
            redefine()
        End If
    End Sub

    Private Sub redefine()
        ' FillInGui lays the form out first, then box one is repainted, box two only when it is
        ' shown, and finally the panel.
        If Not _Initialized Then Exit Sub
        FillInGui.redefineSecondScreen(Me)
        picBoxScreenOne.Refresh()
        If _splitShown Then
            picBoxScreenTwo.Refresh()
        End If
        pnlMain.Refresh()
    End Sub
    Private Sub toolStripButtonNoSplit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolStripButtonNoSplit.Click
        ' sender is the menu item itself, also when the split button passes it on. Nothing happens
        ' if the button already shows this mode. Otherwise the layout is applied, the setting
        ' saved when settings exist, the form redefined, and the button text updated last.
        Dim ts As ToolStripMenuItem = sender
        If toolStripSplitButton.Text <> ts.Text Then
            setSplitScreen(False, System.Windows.Forms.Orientation.Horizontal, 0)
            If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.UserSettings) Then
                AssessmentTool.UserSettings.SecondScreenSplitMode = RegistryName.ValueSecondScreenSplitModeNone
                ChangedUserSetting(RegistryName.SecondScreenSplitMode, RegistryName.ValueSecondScreenSplitModeNone)
            End If
            redefine()
            toolStripSplitButton.Text = ts.Text
        End If
    End Sub
    Private Sub toolStripButtonHorizontalSplit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolStripButtonHorizontalSplit.Click
        Dim ts As ToolStripMenuItem = sender
        If toolStripSplitButton.Text <> ts.Text Then
            ' The splitter starts at half of pnlMain's height, subject to the quarter minimum.
            setSplitScreen(True, System.Windows.Forms.Orientation.Horizontal, pnlMain.Height / 2)
            If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.UserSettings) Then
                AssessmentTool.UserSettings.SecondScreenSplitMode = RegistryName.ValueSecondScreenSplitModeHorizontal
                ChangedUserSetting(RegistryName.SecondScreenSplitMode, RegistryName.ValueSecondScreenSplitModeHorizontal)
            End If
            redefine()
            toolStripSplitButton.Text = ts.Text
        End If
    End Sub
    Private Sub toolStripButtonVerticalSplit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolStripButtonVerticalSplit.Click
        Dim ts As ToolStripMenuItem = sender
        If toolStripSplitButton.Text <> ts.Text Then
            ' The splitter starts at half of pnlMain's width, subject to the quarter minimum.
            setSplitScreen(True, System.Windows.Forms.Orientation.Vertical, pnlMain.Width / 2)
            If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.UserSettings) Then
                AssessmentTool.UserSettings.SecondScreenSplitMode = RegistryName.ValueSecondScreenSplitModeVertical
                ChangedUserSetting(RegistryName.SecondScreenSplitMode, RegistryName.ValueSecondScreenSplitModeVertical)
            End If
            redefine()
            toolStripSplitButton.Text = ts.Text
        End If
    End Sub
    Private Sub toolStripSplitButton_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolStripSplitButton.ButtonClick
        ' The button cycles none, then horizontal, then vertical, then none again; any other text
        ' falls to none.
        If toolStripSplitButton.Text = toolStripButtonNoSplit.Text Then
            toolStripButtonHorizontalSplit_Click(toolStripButtonHorizontalSplit, New System.EventArgs)
        ElseIf toolStripSplitButton.Text = toolStripButtonHorizontalSplit.Text Then
            toolStripButtonVerticalSplit_Click(toolStripButtonVerticalSplit, New System.EventArgs)
        Else
            toolStripButtonNoSplit_Click(toolStripButtonNoSplit, New System.EventArgs)
        End If
    End Sub

    Private Sub SecondScreenWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub


    Private Sub SecondScreenWindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A close not started by the main window is recorded in the shared MainWindow flag, which
        ' the resize handlers check before calling redefine.
        If Not MainWindow.SecondWindowClosedByMainWindow Then
            MainWindow.SecondWindowClosedByOther = True
        End If
    End Sub
End Class
