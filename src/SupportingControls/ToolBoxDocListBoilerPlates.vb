' Side panel with two editable grids. One holds boilerplate texts (id, plain text, RTF). The other
' holds document links (id, document id, shortened link, helper columns). Both are kept in step
' with the BoilerPlateList and DocumentList properties. Loading copies a list into its grid. Each
' edit, menu action, drop or import changes the grid first, then calls updateBoilerPlates or
' updateDocumentList, which rebuild the list from the rows and raise the matching changed event.
' Link checks run on a worker thread that reads cells through Invoke while the UI thread pumps
' messages and shows progress. A timer hides the panel when the mouse stays outside.
Imports System.Text.RegularExpressions
Imports C1.Win.C1FlexGrid
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.DocumentList
Imports Torrelio.QuestTool.Assessment.MinimumCommitmentList
Imports Torrelio.QuestTool.BoilerPlates
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Dialogs
Imports Torrelio.QuestTool.TorrelioTextbox
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.SupportingControls.Constants
Imports Torrelio.QuestTool.ToolSettings

Namespace SupportingControls
Public Class ToolBoxDocListBoilerPlates
    ''' <summary>
    ''' Milliseconds the mouse has been outside the control. tmrMoveIt_Tick adds to it and resets it
    ''' whenever the mouse is back inside or closing is blocked.
    ''' </summary>
    Private _MoveDelay As Integer = 0
    ''' <summary>
    ''' Threshold for _MoveDelay; once the sum is above it, the control hides itself. With a 100 ms
    ''' timer interval, the 16th tick outside reaches 1600 and hides it. The 15th tick (1500) does
    ''' not, because the test is strictly greater.
    ''' </summary>
    Private _MoveDelayBeforeCompress As Integer = 1500

    ''' <summary>
    ''' Arrow image drawn in the menu column of the row under the mouse. Clicking on it opens that
    ''' row's context menu, as tested by checkMouseOverMenuImage.
    ''' </summary>
    Private _MenuImage As Image = Nothing
    Private _FileChooseImage As Image = Nothing
    ''' <summary>
    ''' Blank bitmap the same size as _MenuImage, set on every other row so that clearing the arrow
    ''' does not change the cell layout. It stays Nothing if the arrow image could not be loaded.
    ''' </summary>
    Private _MenuEmptyImage As Image = Nothing
    ''' <summary>
    ''' Menu currently shown for a grid row. The item handlers set it back to Nothing, and
    ''' checkMeForClosing and both MouseLeave handlers test whether it is Visible.
    ''' </summary>
    Private _ContextMenu As ContextMenuStrip = Nothing
    ''' <summary>
    ''' Keeps the last built menu after _ContextMenu has been cleared, so that showContextMenu can
    ''' dispose it before building the next one.
    ''' </summary>
    Private _LastContextMenu As ContextMenuStrip = Nothing
    Private _LastMouseMovedRow As Integer = -1

    ''' <summary>
    ''' Set when a grid cell starts editing and cleared in the AfterEdit handlers. While it is True,
    ''' the auto-hide timer keeps the panel open.
    ''' </summary>
    Private _AnyFlexIsInEditMode As Boolean = False
    ''' <summary>
    ''' Set before any dialog this control shows and cleared after the dialog closes, so the panel
    ''' cannot hide while a modal window has the mouse.
    ''' </summary>
    Private _AnyDialogIsOpened As Boolean = False

    ''' <summary>
    ''' True only while flexGridDocList_SizeChanged runs. During that time updateDocumentList treats
    ''' column 2 of every row as the link, not only the rows flagged in CheckChange.
    ''' </summary>
    Private _DocListColumnSizeChanged As Boolean = False

    'Custom events for changed boilerplates and document list
    Public Event boilerPlatesChanged(ByVal boilerPlates As List(Of BoilerPlate), ByVal path As String)
    ''' <summary>
    ''' Raised by updateDocumentList with the list it has just rebuilt from the grid rows.
    ''' </summary>
    Public Event documentListChanged(ByVal documentList As List(Of DocumentListEntry))

    'This is used for the fix MenuButtonClick
    Public Event menuFixedClicked(ByVal fixed As Boolean)

    Private _IsMenuFixed As Boolean
    ''' <summary>
    ''' Grid row numbers that updateDocumentList paints with the Highlight style. If it is Nothing,
    ''' the styling loop throws, the error is logged, and the remaining rows keep their old styles.
    ''' </summary>
    Public Shared SearchHighlightsDocList As List(Of Integer)
    ''' <summary>
    ''' Pinned state. When True, the auto-hide timer leaves the panel alone, and the setter hides
    ''' the resize strip, so a pinned panel cannot be dragged wider or narrower.
    ''' </summary>
    Public Property IsMenuFixed() As Boolean
        Get
            Return _IsMenuFixed
        End Get
        Set(ByVal value As Boolean)
            _IsMenuFixed = value
            'We need to update the Emulatedsplit as it can not be retrieved from here at the moment
            pnlEmulateSplitScreen.Visible = Not value
        End Set
    End Property

    ''' <summary>
    ''' When True, the auto-hide timer returns early, so the panel stays visible whatever the mouse
    ''' does.
    ''' </summary>
    Public Property DontClose As Boolean = False
    ''' <summary>
    ''' Progress fields shared with the link check. checkDocLinksThreaded writes them on the worker
    ''' thread (the path being checked, the row count, the current row), and the polling loop in
    ''' checkDocLinksIfBroken reads them into the status strip.
    ''' </summary>
    Private _CheckDocLinksItem As String = ""
    Private _CheckDocLinksMaximum As Integer = 100
    Private _CheckdocLinksCurrent As Integer = 0
    ''' <summary>
    ''' Worker running checkDocLinksThreaded. It is non-Nothing from its start until the polling
    ''' loop in checkDocLinksIfBroken ends; while set, a new check request aborts it instead of
    ''' starting another.
    ''' </summary>
    Private _CheckDocLinksThread As System.Threading.Thread = Nothing
    Public ReadOnly Property DocLinksThread() As System.Threading.Thread
        Get
            Return _CheckDocLinksThread
        End Get
    End Property

    ''' <summary>
    ''' Boilerplates as last rebuilt from the grid. loadBoilerPlates reads this list;
    ''' updateBoilerPlates replaces it with a new list object each time.
    ''' </summary>
    Private _BoilerPlateList As List(Of Torrelio.QuestTool.BoilerPlates.BoilerPlate) = Nothing
    Public Property BoilerPlateList() As List(Of Torrelio.QuestTool.BoilerPlates.BoilerPlate)
        Get
            Return _BoilerPlateList
        End Get
        Set(ByVal value As List(Of Torrelio.QuestTool.BoilerPlates.BoilerPlate))
            _BoilerPlateList = value
        End Set
    End Property

    ''' <summary>
    ''' Document list entries. loadDocumentList reads them into the grid, and updateDocumentList
    ''' replaces the list with a new one built from the rows, so a list reference held by a caller
    ''' no longer reflects later edits.
    ''' </summary>
    Private _DocumentList As List(Of Torrelio.QuestTool.Assessment.DocumentList.DocumentListEntry) = Nothing
    Public Property DocumentList() As List(Of Torrelio.QuestTool.Assessment.DocumentList.DocumentListEntry)
        Get
            Return _DocumentList
        End Get
        Set(ByVal value As List(Of Torrelio.QuestTool.Assessment.DocumentList.DocumentListEntry))
            _DocumentList = value
        End Set
    End Property


#Region "Initialization"
    ''' <summary>
    ''' Binds back colors and fonts of the panel, tool strips, helper labels, split panels, status
    ''' strip and grids to the shared ColorManager instance, so these controls take their values
    ''' from that object's properties rather than holding copies.
    ''' </summary>
    Private Sub setColors()
        Me.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "ControlBackColor"))

        Me.toolStripBoilerPlates.RenderMode = ToolStripRenderMode.ManagerRenderMode
        Me.toolStripBoilerPlates.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "PicBoxBackColor"))

        Me.toolStripDocList.RenderMode = ToolStripRenderMode.ManagerRenderMode
        Me.toolStripDocList.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "PicBoxBackColor"))
        Me._hackLabel1.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "PicBoxBackColor"))
        Me._hackLabel2.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "PicBoxBackColor"))

        Me.pnlHackBP.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "PicBoxBackColor"))
        Me.pnlHack.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "PicBoxBackColor"))

        Me.MainSplitContainer.Panel1.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "PicBoxBackColor"))
        Me.MainSplitContainer.Panel2.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "PicBoxBackColor"))
        Me.MainSplitContainer.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "PicBoxBackColor"))

        Me.fixMenuButton.DataBindings.Add(New Binding("MyBackColor", ColorManager.Instance, "ControlBackColor"))

        Me.flexGridBoilerPlates.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "Font"))
        Me.flexGridDocList.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "Font"))

        Me.toolStripBoilerPlates.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "Font"))
        Me.toolStripDocList.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "Font"))
        Me.StatusStrip1.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "Font"))
        Me.StatusStrip1.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "PicBoxBackColor"))

        ' The status labels are transparent so the strip's bound back color shows behind the
        ' status text.
        statusLabel.BackColor = Color.Transparent
        statusLabelSecond.BackColor = Color.Transparent
        spacerLabel.BackColor = Color.Transparent

    End Sub

    ''' <summary>
    ''' Fills menu and button captions from the localized resources. The items with the DL suffix
    ''' belong to the document list strip and reuse the same texts as their boilerplate
    ''' counterparts.
    ''' </summary>
    Private Sub setResources()
        Dim msgResult As Boolean = False

        ToolStripDropDownButtonBoilerPlates.Text = My.Resources.boilerPlates
        ToolStripDropDownButtonDocList.Text = My.Resources.documentList

        'BOILERPLATES Tool strip Items
        DeleteListToolStripMenuItem.Text = My.Resources.toolStripBtnDeleteList
        DeleteListToolStripMenuItemDL.Text = My.Resources.toolStripBtnDeleteList

        ImportListToolStripMenuItem.Text = My.Resources.toolStripBtnImportList
        ImportListToolStripMenuItemDL.Text = My.Resources.toolStripBtnImportList
        CopyToClipboardStripMenuItem.Text = My.Resources.toolStripBtnSaveToClipboard
        LoadFromClipboardStripMenuItem.Text = My.Resources.toolStripBtnLoadFromClipboard
        ExportListToolStripMenuItem.Text = My.Resources.toolStripBtnExportList
        ExportListToolStripMenuItemDL.Text = My.Resources.toolStripBtnExportList

        LocationOfFileToolStripMenuItemForBP.Text = My.Resources.toolStripBtnLocOfFile

        'DocList Tool strip Items
        RepairBrokenLinksToolStripMenuItem.Text = My.Resources.toolStripBtnRepairBrokenLinks

        ToolStripMenuItemCheckDocLinks.Text = My.Resources.toolStripBtnCheckDocLinks

        'Context menu Items
        CopyListToClipboardToolStripMenuItem.Text = My.Resources.toolStripBtnDocListCopy
        AppendListFromClipboardToolStripMenuItem.Text = My.Resources.toolStripBtnLoadFromClipboard
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first because every later step touches controls it creates. The
    ''' timer starts last, so auto-hide only polls a fully built control.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        setResources()
        setColors()
        initialize()

        Me.tmrMoveIt.Start()
    End Sub


    Private Sub initialize()

        initFlexGridBoilerPlates()
        initFlexGridDocList()

        ' getImage may return Nothing. The blank twin is created only when the arrow exists, so
        ' both images are either set or Nothing together.
        _MenuImage = ImageNameConstants.getImage("moveDown.gif")
        If Not IsNothing(_MenuImage) Then
            _MenuEmptyImage = New Bitmap(_MenuImage.Width, _MenuImage.Height)
        End If

        _FileChooseImage = ImageNameConstants.getImage("new.png")

        Dim fgBoilerPlates As C1.Win.C1FlexGrid.C1FlexGrid = Me.flexGridBoilerPlates
        Dim fgDocList As C1.Win.C1FlexGrid.C1FlexGrid = Me.flexGridDocList

        fgBoilerPlates.AutoSizeRows()
        Try

            Dim hackLabel1 As Label = Me._hackLabel1
            ' A label already named hackLabel1 in the panel is reused; otherwise the field label
            ' is configured and added. This way repeated initialization does not stack copies.
            If pnlHackBP.Controls.ContainsKey("hackLabel1") Then
                hackLabel1 = pnlHackBP.Controls("hackLabel1")
            Else
                hackLabel1.Name = "hackLabel1"
                hackLabel1.Text = ""
                hackLabel1.AutoSize = False
                hackLabel1.Height = 25
                hackLabel1.Width = 20
                hackLabel1.BackColor = Me.BackColor
                pnlHackBP.Controls.Add(hackLabel1)
            End If
            hackLabel1.BringToFront()
            ' The label is placed 2 pixels left of the tool strip's right edge and 2 pixels above
            ' its top, overlapping the strip's corner. doTheHack repeats this placement and also
            ' matches the label's height to the strip.
            hackLabel1.Location = New System.Drawing.Point(toolStripBoilerPlates.Right - 2, toolStripBoilerPlates.Top - 2)

            Dim hackLabel2 As Label = Me._hackLabel2
            If pnlHack.Controls.ContainsKey("hackLabel2") Then
                hackLabel2 = pnlHack.Controls("hackLabel2")
            Else
                hackLabel2.Name = "hackLabel2"
                hackLabel2.Text = ""
                hackLabel2.AutoSize = False
                hackLabel2.Height = 25
                hackLabel2.Width = 20
                hackLabel2.BackColor = Me.BackColor
                pnlHack.Controls.Add(hackLabel2)
            End If
            hackLabel2.BringToFront()
            hackLabel2.Location = New System.Drawing.Point(toolStripDocList.Right - 2, toolStripDocList.Top - 2)
        Catch ex As Exception
            Logger.log(Me).Debug("There was an error with the hacklabels: " & ex.Message)
        End Try

        ' Column 2 gets the width left after the id and doc id columns, less 27 pixels, with a
        ' floor of 50. Example: a 300-pixel grid with columns of 30 and 80 gives 300-30-80-10-17 =
        ' 163; a 150-pixel grid would give 13, which is raised to 50.
        Dim colWidth = fgDocList.Width - fgDocList.Cols(0).Width - fgDocList.Cols(1).Width - 10 - 17
        If colWidth < 50 Then
            colWidth = 50
        End If
        fgDocList.Cols(2).Width = colWidth

        fgDocList.AutoSizeRows()
        AddHandler fixMenuButton.Click, AddressOf updateFixMenu
        fgBoilerPlates.BringToFront()
        fgDocList.BringToFront()

    End Sub

#End Region

#Region "Click Events"


    Private Sub updateFixMenu(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Shows the pinned state on the button. When settings are loaded, it also stores the state as
    ''' the text True or False, both in UserSettings and through ChangedUserSetting under the
    ''' expanded key.
    ''' </summary>
    Private Sub updateFixMenuIcon()
        If IsMenuFixed Then
            fixMenuButton.State = Torrelio.QuestTool.SupportingControls.FixMenuButton.States.Fixed
        Else
            fixMenuButton.State = Torrelio.QuestTool.SupportingControls.FixMenuButton.States.Unfixed
        End If
        If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.UserSettings) Then
            AssessmentTool.UserSettings.BoilerPlatesDocListExpanded = IsMenuFixed.ToString
            ChangedUserSetting(RegistryName.KeyBoilerPlatesDocLinkExpanded, IsMenuFixed.ToString)
        End If
    End Sub


    ''' <summary>
    ''' Auto-hide poll: adds up the time the mouse spends outside the control and hides the control
    ''' once that total passes _MoveDelayBeforeCompress milliseconds.
    ''' </summary>
    Private Sub tmrMoveIt_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMoveIt.Tick
        ' The user control itself should (also) be hidden (nor only its children because if the Toolbox is hidden the 
        ' StatusStrip would also be visible!
        If Not Visible Then Exit Sub

        ' Hide this tool if the user does not move into it anymore (only while the menu is not fixed).
        If IsMenuFixed Then Exit Sub
        If DontClose Then Exit Sub

        ' first check if the mouse is over this control
        Dim tempControl As New Rectangle(Me.PointToClient(MousePosition), New System.Drawing.Size(1, 1))
        Dim moveOut As Boolean = Not (New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, Me.ClientRectangle.Height).IntersectsWith(tempControl))
        ' A visible menu, a pressed drop-down, an open dialog or an active edit counts as the
        ' mouse being inside, which also resets the delay.
        If checkMeForClosing() = False Then
            moveOut = False
        End If
        If moveOut = False Then
            ' Mouse is over this control. Reset the timer and exit sub.
            _MoveDelay = 0
            Exit Sub
        End If

        ' At this point, the mouse is not on this control.
        ' determine how far the control should progress in hiding

        If tmrMoveIt.Interval < 20 Then
            _MoveDelay = _MoveDelay + 20
        Else
            _MoveDelay = _MoveDelay + tmrMoveIt.Interval
        End If

        If _MoveDelay > _MoveDelayBeforeCompress Then
            _MoveDelay = 0
            ' The delay is reset before hiding, so when the control is shown again the countdown
            ' starts from zero.
            Me.Visible = False
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns False (keep open) when the context menu is visible, either tool strip drop-down is
    ''' pressed, a dialog is open or a cell is being edited; otherwise it returns True.
    ''' </summary>
    Private Function checkMeForClosing() As Boolean
        Dim close As Boolean = True

        If Not IsNothing(_ContextMenu) AndAlso _ContextMenu.Visible Then
            close = False
        End If

        If ToolStripDropDownButtonBoilerPlates.Pressed Then close = False
        If ToolStripDropDownButtonDocList.Pressed Then close = False

        If _AnyDialogIsOpened Then close = False
        If _AnyFlexIsInEditMode Then close = False

        Return close
    End Function

    ''' <summary>
    ''' Context-menu Add: inserts an empty row at the row the menu was opened on, pushing that row
    ''' down, and opens the new text cell for editing.
    ''' </summary>
    Private Sub addEntry(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tSender As Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem = CType(sender, Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem)
        ' The menu item carries the grid name and the clicked row as strings in CustomParams. The
        ' grid is looked up by name in the first split panel and, if not found there, in the
        ' second.
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = Me.MainSplitContainer.Panel1.Controls(tSender.CustomParams.Item("FlexGridName"))
        If IsNothing(flex) Then
            flex = Me.MainSplitContainer.Panel2.Controls(tSender.CustomParams.Item("FlexGridName"))
        End If
        flex.AddItem("", CInt(tSender.CustomParams.Item("mouseRow")))
        ' The new text cell starts with the Normal style. For boilerplates, updateBoilerPlates
        ' later gives it a per-row style once the row has RTF.
        flex.SetCellStyle(CInt(tSender.CustomParams.Item("mouseRow")), 1, flex.Styles.Normal)
        _ContextMenu = Nothing

        ' The list is rebuilt before editing starts, so ids are renumbered and listeners already
        ' see the inserted row. AfterEdit rebuilds it again with the typed text.
        If flex.Name = flexGridBoilerPlates.Name Then
            updateBoilerPlates()
        Else
            updateDocumentList(False)
        End If
        flex.StartEditing(CInt(tSender.CustomParams.Item("mouseRow")), 1)
        ' Marks edit mode so the auto-hide timer cannot hide the panel while the editor is open.
        _AnyFlexIsInEditMode = True
    End Sub

    ''' <summary>
    ''' Context-menu Delete: removes the clicked row and rebuilds the matching list, which renumbers
    ''' the remaining ids from the row order.
    ''' </summary>
    Private Sub deleteItem(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tSender As Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem = CType(sender, Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem)
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = Me.MainSplitContainer.Panel1.Controls(tSender.CustomParams.Item("FlexGridName"))
        If IsNothing(flex) Then
            flex = Me.MainSplitContainer.Panel2.Controls(tSender.CustomParams.Item("FlexGridName"))
        End If
        flex.RemoveItem(CInt(tSender.CustomParams.Item("mouseRow")))
        _ContextMenu = Nothing

        If flex.Name = flexGridBoilerPlates.Name Then
            updateBoilerPlates()
        Else
            updateDocumentList(False)
        End If
    End Sub

    ''' <summary>
    ''' Context-menu move: finds the target row by the id in column 0, relative to the clicked row's
    ''' id, moves the clicked row there, then rebuilds the list so the ids follow the new order.
    ''' </summary>
    Private Sub moveItem(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tSender As Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem = CType(sender, Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem)
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = Me.MainSplitContainer.Panel1.Controls(tSender.CustomParams.Item("FlexGridName"))
        If IsNothing(flex) Then
            flex = Me.MainSplitContainer.Panel2.Controls(tSender.CustomParams.Item("FlexGridName"))
        End If


        ' The position arrives as the numeric enum value, stored as text by showContextMenu.
        Dim moveToPos As SupportingControls.Constants.ParameterConst.Positions = CInt(tSender.CustomParams.Item("moveToPos"))
        Dim idStr As String = ""
        If Not IsNothing(flex.Item(CInt(tSender.CustomParams.Item("mouseRow")), 0)) Then
            idStr = flex.Item(CInt(tSender.CustomParams.Item("mouseRow")), 0).ToString
        End If
        ' Despite its name, this is the first row to scan: 1 for the document list, which skips
        ' its header row, and 0 for boilerplates.
        Dim firstCol As Integer = 0
        If flex.Name = flexGridDocList.Name Then
            firstCol = 1
        End If
        ' Rows without an id, such as the blank last row, cannot be moved.
        If String.IsNullOrEmpty(idStr) Then
            Exit Sub
        End If

        Dim checkRow As Integer = -1
        Select Case moveToPos
            Case SupportingControls.Constants.ParameterConst.Positions.First
                ' First targets the row holding id 1, Last the last row with a numeric id, and Up
                ' and Down the row whose id is one less or one more. Example: clicking id 3 and
                ' choosing Up finds id 2; the row moves into that position and renumbering then
                ' gives it id 2.
                For rowNum As Integer = firstCol To flex.Rows.Count - 1
                    If IsNumeric(flex.Item(rowNum, 0)) Then
                        If CInt(flex.Item(rowNum, 0)) = 1 Then
                            checkRow = rowNum
                            Exit For
                        End If
                    End If
                Next
            Case SupportingControls.Constants.ParameterConst.Positions.Last
                For rowNum As Integer = firstCol To flex.Rows.Count - 1
                    If IsNumeric(flex.Item(rowNum, 0)) Then
                        checkRow = rowNum
                    End If
                Next
            Case SupportingControls.Constants.ParameterConst.Positions.Up
                For rowNum As Integer = firstCol To flex.Rows.Count - 1
                    If IsNumeric(flex.Item(rowNum, 0)) AndAlso CInt(flex.Item(rowNum, 0)) = CInt(idStr) - 1 Then
                        checkRow = rowNum
                        Exit For
                    End If
                Next
            Case SupportingControls.Constants.ParameterConst.Positions.Down
                For rowNum As Integer = firstCol To flex.Rows.Count - 1
                    If IsNumeric(flex.Item(rowNum, 0)) AndAlso CInt(flex.Item(rowNum, 0)) = CInt(idStr) + 1 Then
                        checkRow = rowNum
                        Exit For
                    End If
                Next
        End Select
        ' When there is no target, for example Up on id 1 or Down on the last id, the grid is left
        ' unchanged.
        If checkRow = -1 Then Exit Sub

        flex.Rows.Move(CInt(tSender.CustomParams.Item("mouseRow")), checkRow)
        _ContextMenu = Nothing

        If flex.Name = flexGridBoilerPlates.Name Then
            updateBoilerPlates()
        Else
            updateDocumentList(False)
        End If
    End Sub

    ''' <summary>
    ''' Document-list menu item: lets the user pick a file and writes its path into the clicked row.
    ''' A doc id is derived if the row has none, then the list is rebuilt with a link check.
    ''' </summary>
    Private Sub addFileFromFileDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tSender As Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem = CType(sender, Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem)
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = Me.MainSplitContainer.Panel1.Controls(CType(tSender.CustomParams.Item("FlexGridName"), String))
        If IsNothing(flex) Then
            flex = Me.MainSplitContainer.Panel2.Controls(tSender.CustomParams.Item("FlexGridName"))
        End If
        Dim fileDialog As New OpenFileDialog
        ' Set before ShowDialog so the auto-hide timer keeps the panel open while the modal dialog
        ' is up.
        _AnyDialogIsOpened = True
        Dim path As String = ""
        Select Case fileDialog.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                path = fileDialog.FileName
            Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
                _AnyDialogIsOpened = False
                Exit Sub
        End Select

        fileDialog.Dispose()
        fileDialog = Nothing

        If Not IsNothing(path) Then
            ' The row index travels as a string in CustomParams and is converted implicitly to the
            ' Integer parameter.
            addPathToDocList(path, tSender.CustomParams.Item("mouseRow"))

            ' True requests a broken-link check after the list has been rebuilt.
            updateDocumentList(True)
        End If
        _AnyDialogIsOpened = False
    End Sub

    ''' <summary>
    ''' Appends dropped paths at the end. Each pass adds a new empty row and fills the row before
    ''' it, so the grid keeps its blank last row. Example: with 4 rows, the first path fills row 3
    ''' and row 4 becomes the blank one.
    ''' </summary>
    Private Sub addPathsToDocList(ByVal pathList As List(Of String))
        Dim flexDocList As C1.Win.C1FlexGrid.C1FlexGrid = flexGridDocList
        Dim rowNum As Integer = flexDocList.Rows.Count - 1
        For Each path As String In pathList
            flexDocList.AddItem("")
            addPathToDocList(path, rowNum)
            rowNum = rowNum + 1
        Next
        ' The list is rebuilt once, with a link check, after all paths have been added rather than
        ' once per file.
        updateDocumentList(True)
    End Sub

    ''' <summary>
    ''' Writes a path into a row. When the row's doc id is empty, it derives one from the file name,
    ''' made unique against DocumentList. The row is flagged in CheckChange, so updateDocumentList
    ''' moves the path into the full-path column and shortens the display.
    ''' </summary>
    Private Sub addPathToDocList(ByVal path As String, ByVal rowIndex As Integer)
        Dim flexDocList As C1.Win.C1FlexGrid.C1FlexGrid = flexGridDocList
        ' Filling the last row first appends a fresh blank row, so an empty row stays at the end.
        If flexDocList.Rows.Count = rowIndex + 1 Then
            flexDocList.AddItem("")
        End If

        If Not String.IsNullOrEmpty(path) Then

            flexDocList.Item(rowIndex, 2) = path
            Dim docId As String = IO.Path.GetFileNameWithoutExtension(path)
            ' An existing doc id is kept; only an empty cell gets a generated one.
            If IsNothing(flexDocList.Item(rowIndex, 1)) OrElse String.IsNullOrEmpty(flexDocList.Item(rowIndex, 1).ToString) Then
                Dim docIdList As New List(Of String)
                Dim docIndex As Integer = 1
                ' Ids that start with the base name (case-insensitive) are collected, and the
                ' largest numeric suffix above 1 is kept. Example: base Report with Report and
                ' Report3 present gives 3 and the new id Report4. With only Report present, the
                ' empty suffix does not parse, the index stays 1 and the id becomes Report2. With
                ' no match the id stays Report.
                For Each listEntry As DocumentListEntry In DocumentList
                    If listEntry.DocId.ToLower.StartsWith(docId.ToLower) Then
                        Dim numString As String = listEntry.DocId.ToLower.Substring(docId.Length)
                        Dim num As Integer
                        If Integer.TryParse(numString, num) AndAlso num > docIndex Then docIndex = num
                        docIdList.Add(listEntry.DocId.ToLower)
                    End If
                Next
                If docIdList.Count > 0 Then docId = docId & (docIndex + 1).ToString
                flexDocList.Item(rowIndex, 1) = docId
            End If

            ' Marks the link as new, so the next updateDocumentList takes column 2 as the full
            ' path.
            flexDocList.Item(rowIndex, "checkChange") = "True"
        End If
    End Sub


    ''' <summary>
    ''' Boilerplate menu item: puts the clipboard text into the clicked row and, when the clipboard
    ''' also holds valid RTF, puts the RTF into column 2 so the plate keeps its formatting.
    ''' </summary>
    Private Sub insertFormattedText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Clipboard.ContainsText Then
            Dim tSender As Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem = CType(sender, Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem)
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = Me.flexGridBoilerPlates
            ' On the blank last row, a new row is first inserted at that index, so the blank row
            ' stays last.
            If tSender.CustomParams.Item("mouseRow") = flex.Rows.Count - 1 Then
                flex.AddItem("", CInt(tSender.CustomParams.Item("mouseRow")))
            End If
            _ContextMenu = Nothing
            ' Selecting the row makes flex.Row point to it for the assignments below.
            flex.Select(CInt(tSender.CustomParams.Item("mouseRow")), 1)
            Dim rtb As RichTextBox = New RichTextBox
            flex(flex.Row, 1) = Clipboard.GetData(System.Windows.Forms.DataFormats.StringFormat).ToString()
            Try
                ' Loading the RTF into a RichTextBox first acts as a check: missing or invalid RTF
                ' throws here, the error is logged, and column 2 is left as it was.
                rtb.Rtf = Clipboard.GetData(System.Windows.Forms.DataFormats.Rtf).ToString
                flex(flex.Row, 2) = Clipboard.GetData(System.Windows.Forms.DataFormats.Rtf).ToString
            Catch ex As Exception
                Logger.log(Me).Debug("could not format text from clipboard to rtf")
            End Try
            rtb.Dispose()
            updateBoilerPlates()
        End If
    End Sub

    ''' <summary>
    ''' Same as insertFormattedText, except that column 2 gets RTF generated by a RichTextBox from
    ''' the plain text, which drops any formatting from the source.
    ''' </summary>
    Private Sub insertUnformattedText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Clipboard.ContainsText Then
            Dim tSender As Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem = CType(sender, Torrelio.QuestTool.SupportingControls.ExtendedToolStripMenuItem)
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = Me.flexGridBoilerPlates
            If tSender.CustomParams.Item("mouseRow") = flex.Rows.Count - 1 Then
                flex.AddItem("", CInt(tSender.CustomParams.Item("mouseRow")))
            End If
            _ContextMenu = Nothing
            flex.Select(CInt(tSender.CustomParams.Item("mouseRow")), 1)
            Dim rtb As RichTextBox = New RichTextBox
            flex(flex.Row, 1) = Clipboard.GetData(System.Windows.Forms.DataFormats.StringFormat).ToString()
            rtb.Text = Clipboard.GetData(System.Windows.Forms.DataFormats.StringFormat).ToString
            flex(flex.Row, 2) = rtb.Rtf
            rtb.Dispose()
            updateBoilerPlates()
        End If

    End Sub

    ''' <summary>
    ''' Builds a fresh row menu for the grid that raised the mouse event: Add and Delete, then a
    ''' file picker (document list) or two clipboard insert items (boilerplates), then the four move
    ''' items. The menu is shown one pixel below and right of the pointer.
    ''' </summary>
    Private Sub showContextMenu(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mouseArgs As MouseEventArgs = CType(e, MouseEventArgs)
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        If flex.Name = flexGridBoilerPlates.Name Then
            ' Column 1 holds the arrow for boilerplates; column 2 holds it for the document list.
            updateMenuImage(flex, 1)
        Else
            updateMenuImage(flex, 2)
        End If

        ' The menu from the previous call is disposed here, so at most one built menu stays alive
        ' at a time.
        If Not IsNothing(_LastContextMenu) Then
            _LastContextMenu.Dispose()
        End If
        Dim menuStrip As New ContextMenuStrip

        ' Each item is created with the grid. The handlers read the grid name and the clicked row
        ' from its CustomParams, and the move items add their target position.
        Dim addMenuItem As ExtendedToolStripMenuItem = New ExtendedToolStripMenuItem(flex)
        addMenuItem.Text = My.Resources.contextMenuAddEntry
        AddHandler addMenuItem.Click, AddressOf addEntry

        Dim deleteMenuItem As ExtendedToolStripMenuItem = New ExtendedToolStripMenuItem(flex)
        deleteMenuItem.Text = My.Resources.contextMenuDeleteEntry
        AddHandler deleteMenuItem.Click, AddressOf deleteItem

        Dim moveFirstMenuItem = New ExtendedToolStripMenuItem(flex)
        moveFirstMenuItem.Text = My.Resources.contextMenuMoveFirst
        moveFirstMenuItem.CustomParams.Add("moveToPos", CInt(ParameterConst.Positions.First).ToString)
        AddHandler moveFirstMenuItem.Click, AddressOf moveItem

        Dim moveLastMenuItem = New ExtendedToolStripMenuItem(flex)
        moveLastMenuItem.Text = My.Resources.contextMenuMoveLast
        moveLastMenuItem.CustomParams.Add("moveToPos", CInt(ParameterConst.Positions.Last).ToString)
        AddHandler moveLastMenuItem.Click, AddressOf moveItem

        Dim moveUpMenuItem = New ExtendedToolStripMenuItem(flex)
        moveUpMenuItem.Text = My.Resources.contextMenuMoveUp
        moveUpMenuItem.CustomParams.Add("moveToPos", CInt(ParameterConst.Positions.Up).ToString)
        AddHandler moveUpMenuItem.Click, AddressOf moveItem

        Dim moveDownMenuItem = New ExtendedToolStripMenuItem(flex)
        moveDownMenuItem.Text = My.Resources.contextMenuMoveDown
        moveDownMenuItem.CustomParams.Add("moveToPos", CInt(ParameterConst.Positions.Down).ToString)
        AddHandler moveDownMenuItem.Click, AddressOf moveItem

        Dim openFileDialogMenuItem As ExtendedToolStripMenuItem = New ExtendedToolStripMenuItem(flex)
        openFileDialogMenuItem.Text = My.Resources.contextMenuSelectFile
        AddHandler openFileDialogMenuItem.Click, AddressOf addFileFromFileDialog

        Dim insertFormattedTextMenuItem As ExtendedToolStripMenuItem = New ExtendedToolStripMenuItem(flex)
        insertFormattedTextMenuItem.Text = My.Resources.insertFormattedText
        AddHandler insertFormattedTextMenuItem.Click, AddressOf insertFormattedText

        Dim insertUnformattedTextMenuItem As ExtendedToolStripMenuItem = New ExtendedToolStripMenuItem(flex)
        insertUnformattedTextMenuItem.Text = My.Resources.insertUnformattedText
        AddHandler insertUnformattedTextMenuItem.Click, AddressOf insertUnformattedText

        ' The insert items are disabled rather than hidden when the clipboard holds no text.
        If Not Clipboard.ContainsText() Then
            insertFormattedTextMenuItem.Enabled = False
            insertUnformattedTextMenuItem.Enabled = False
        End If

        menuStrip.Items.Clear()
        menuStrip.RightToLeft = Windows.Forms.RightToLeft.No
        menuStrip.DropShadowEnabled = True
        menuStrip.DefaultDropDownDirection = ToolStripDropDownDirection.Right
        menuStrip.Items.Add(addMenuItem)
        menuStrip.Items.Add(deleteMenuItem)
        menuStrip.Items.Add(New ToolStripSeparator)
        If flex.Name = flexGridDocList.Name Then
            menuStrip.Items.Add(openFileDialogMenuItem)
            menuStrip.Items.Add(New ToolStripSeparator)
        Else
            menuStrip.Items.Add(insertFormattedTextMenuItem)
            menuStrip.Items.Add(insertUnformattedTextMenuItem)
            menuStrip.Items.Add(New ToolStripSeparator)
        End If
        menuStrip.Items.Add(moveFirstMenuItem)
        menuStrip.Items.Add(moveUpMenuItem)
        menuStrip.Items.Add(moveDownMenuItem)
        menuStrip.Items.Add(moveLastMenuItem)
        menuStrip.Show(flex, New Point(mouseArgs.X + 1, mouseArgs.Y + 1))
        ' _ContextMenu lets the timer and the MouseLeave handlers see the open menu.
        ' _LastContextMenu survives the handlers clearing _ContextMenu, so the menu can still be
        ' disposed on the next call.
        _ContextMenu = menuStrip
        _LastContextMenu = menuStrip
    End Sub
#End Region

#Region "Functions for Boilerplates"
    ''' <summary>
    ''' Rebuilds BoilerPlateList from every row except the blank last one and renumbers column 0
    ''' from 1. It restyles each text cell from the first character of its RTF, then raises
    ''' boilerPlatesChanged with the list and the configured boilerplate path.
    ''' </summary>
    Private Sub updateBoilerPlates()
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = Me.flexGridBoilerPlates
        Dim rtb As RichTextBox = New RichTextBox
        BoilerPlateList = New List(Of BoilerPlate)
        Dim displayStyle As CellStyle
        Dim plateEntry As BoilerPlate
        ' Covers rows 0 to Count-2; the last row is the blank entry row and is never stored.
        For rowNum As Integer = 0 To (flex.Rows.Count - 1) - 1
            flex(rowNum, 0) = rowNum + 1

            plateEntry = New BoilerPlate
            plateEntry.Id = rowNum + 1
            plateEntry.Text = ""
            plateEntry.Rtf = ""
            ' Without RTF in column 2, the plate gets RTF generated from its text in the standard
            ' user-field color. An empty text cell gives empty Text and Rtf.
            If Not IsNothing(flex.Item(rowNum, 1)) Then
                plateEntry.Text = flex.Item(rowNum, 1).ToString
                rtb.Clear()
                rtb.Text = plateEntry.Text
                rtb.SelectAll()
                rtb.SelectionColor = Torrelio.QuestTool.TorrelioTextbox.Constants.TorrelioTextBoxConstants.STD_USERFIELD_COLOR
                plateEntry.Rtf = rtb.Rtf
                If Not IsNothing(flex.Item(rowNum, 2)) Then
                    rtb.Rtf = flex.Item(rowNum, 2).ToString
                    ' The first character's formatting is read below and applied to the whole
                    ' cell, because a grid cell shows a single style.
                    rtb.Select(0, 1)
                    ' If the text was edited in the grid, the edited text replaces the text stored
                    ' in the RTF.
                    If Not plateEntry.Text = rtb.Text Then rtb.Text = plateEntry.Text

                    displayStyle = flex.GetCellStyleDisplay(rowNum, 1)
                    ' Convert.ToInt32 turns True into 1 (CInt would give -1), so each term is
                    ' either the flag value or 0. Example: bold and underline set, italic not: 1*1
                    ' Or 0*2 Or 1*4 = 5, which is Bold Or Underline.
                    Dim cellFont As New System.Drawing.Font(displayStyle.Font.Name, displayStyle.Font.Size, _
                                  CType(Convert.ToInt32(rtb.SelectionFont.Bold) * _
                                  Convert.ToInt32(FontStyle.Bold) Or _
                                  Convert.ToInt32(rtb.SelectionFont.Italic) * _
                                  Convert.ToInt32(FontStyle.Italic) Or _
                                  Convert.ToInt32(rtb.SelectionFont.Underline) * _
                                  Convert.ToInt32(FontStyle.Underline), _
                                  FontStyle))
                    displayStyle.Font = cellFont
                    displayStyle.BackColor = rtb.SelectionBackColor
                    displayStyle.ForeColor = rtb.SelectionColor
                    ' Each row gets its own style named by its index, replaced if it already
                    ' exists, so one row's colors never carry over to another.
                    If flex.Styles.Contains(rowNum.ToString) Then flex.Styles.Remove(rowNum.ToString)


                    flex.Styles.Add(rowNum.ToString, displayStyle)
                    flex.SetCellStyle(rowNum, 1, rowNum.ToString)

                    plateEntry.Rtf = rtb.Rtf
                End If
            End If
            BoilerPlateList.Add(plateEntry)
        Next

        ' The Highlight and Focus colors are reapplied after the per-row styles have been set.
        flex.Styles("Highlight").BackColor = ColorManager.Instance.FlexGridHighlightBackColor
        flex.Styles("Highlight").ForeColor = ColorManager.Instance.FlexGridHighlightForeColor
        flex.Styles("Focus").BackColor = ColorManager.Instance.FlexGridHighlightBackColor
        flex.Styles("Focus").ForeColor = ColorManager.Instance.FlexGridHighlightForeColor

        ' The blank last row's text cell gets the Alternate style instead of the per-row styling
        ' above.
        flex.SetCellStyle(flex.Rows.Count - 1, 1, flex.Styles("Alternate"))
        rtb.Dispose()

        ' Needs AssessmentTool.UserSettings to be set. The rows are autosized only after listeners
        ' have received the new list.
        RaiseEvent boilerPlatesChanged(BoilerPlateList, AssessmentTool.UserSettings.BoilerPlatesPath)
        flex.AutoSizeRows()

    End Sub
#End Region

#Region "Check Doclinks"
    ''' <summary>
    ''' Rebuilds DocumentList from rows 1 to Count-2, leaving out the header and the blank last row,
    ''' and renumbers the ids. Newly entered links are moved to the full-path column with a
    ''' shortened display. It then raises documentListChanged, optionally checks the links, and
    ''' finally restyles the rows for search highlights.
    ''' </summary>
    Public Sub updateDocumentList(ByVal checkDocLinks As Boolean)
        Dim flexdocList As C1.Win.C1FlexGrid.C1FlexGrid = Me.flexGridDocList

        Dim allDocsList As List(Of DocumentListEntry) = DocumentList
        DocumentList = New List(Of DocumentListEntry)
        Dim link As String
        Dim doclistEntry As DocumentListEntry
        For rowNum As Integer = 1 To flexdocList.Rows.Count - 2

            flexdocList.Item(rowNum, 0) = rowNum
            Dim checkChange As Boolean = False
            ' CheckChange holds the text True or False. True means column 2 contains a newly
            ' entered full path rather than a shortened display.
            If Not IsNothing(flexdocList.Item(rowNum, "checkChange")) Then
                checkChange = CBool(flexdocList.Item(rowNum, "checkChange"))

            End If
            doclistEntry = New DocumentListEntry
            doclistEntry.Id = rowNum
            doclistEntry.DocId = ""
            If Not IsNothing(flexdocList.Item(rowNum, 1)) Then
                doclistEntry.DocId = flexdocList.Item(rowNum, 1).ToString
            End If

            doclistEntry.Link = ""
            ' For flagged rows, or any row during a resize, column 2 is taken as the link: it is
            ' stored in full-path and replaced by its shortened form. The flag is then cleared, so
            ' later calls read full-path instead.
            If checkChange Or _DocListColumnSizeChanged Then
                If Not IsNothing(flexdocList.Item(rowNum, 2)) Then
                    link = flexdocList.Item(rowNum, 2).ToString
                    doclistEntry.Link = link
                    flexdocList.Item(rowNum, "fullPath") = link
                    link = getShortenedLinkToDisplay(link, rowNum)
                    flexdocList.Item(rowNum, 2) = link
                End If
                flexdocList.Item(rowNum, "checkChange") = "False"
            ElseIf Not IsNothing(flexdocList.Item(rowNum, "fullPath")) Then

                ' Unflagged rows keep their stored full path; a row with neither a flag nor a full
                ' path gets an empty link.
                Dim longLink As String = flexdocList.Item(rowNum, "fullPath").ToString
                doclistEntry.Link = longLink

            End If
            DocumentList.Add(doclistEntry)
        Next

        'Pass the documentlist to the main Window
        RaiseEvent documentListChanged(DocumentList)

        flexdocList.AutoSizeRows()

        ' The check starts after the event, so listeners have the new list before the polling loop
        ' runs.
        If checkDocLinks Then
            checkDocLinksIfBroken()
        End If

        Try
            ' Rows listed in SearchHighlightsDocList get Highlight. All other rows alternate,
            ' counting from the header at 0: even rows get Normal and odd rows get Alternate.
            For rowNum As Integer = 1 To flexdocList.Rows.Count - 1
                If SearchHighlightsDocList.Contains(rowNum) Then
                    flexdocList.Rows(rowNum).Style = flexdocList.Styles.Highlight
                Else
                    If rowNum Mod 2 = 0 Then
                        flexdocList.Rows(rowNum).Style = flexdocList.Styles.Normal
                    Else
                        flexdocList.Rows(rowNum).Style = flexdocList.Styles.Alternate
                    End If
                End If
            Next
        Catch ex As Exception
            Logger.log(Me).Debug("Error at highlighting search results in document list")
        End Try

    End Sub

    ''' <summary>
    ''' Stops a running link check with Thread.Abort and, in Finally, clears the status strip and
    ''' the progress fields. Any exception from either step is swallowed.
    ''' </summary>
    Public Sub checkDocLinksThread()
        If Not IsNothing(DocLinksThread) Then
            Try
                DocLinksThread.Abort()
            Catch ex As Exception

            Finally
                Try
                    resetStatusBar()
                    statusLabel.Text = ""
                    statusLabelSecond.Text = ""
                    _CheckDocLinksItem = ""
                    _CheckdocLinksCurrent = 0
                    _CheckDocLinksMaximum = 0
                Catch ex As Exception
                End Try
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Fits a link into the link column. Paths under the assessment's folder become relative to it
    ''' with a .. prefix, and links that fit are returned unchanged. Longer links become the first
    ''' six characters, then ..., then the tail of the middle part and the file name. Example:
    ''' C:\Data\Projects\Report\file.docx in a narrow column can become
    ''' C:\Dat...ts\Report\file.docx.
    ''' </summary>
    Private Function getShortenedLinkToDisplay(ByVal link As String, ByVal Row As Integer) As String
        ' The width budget is the column width, but at least 80 pixels.
        Dim maxWidth As Integer = Math.Max(flexGridDocList.Cols(2).Width, 80)
        If Not String.IsNullOrEmpty(AssessmentTool.Assessment.AssessmentPath) Then
            Dim dirPath As String = IO.Path.GetDirectoryName(AssessmentTool.Assessment.AssessmentPath)
            If link.StartsWith(dirPath) AndAlso link.Length > dirPath.Length Then
                ' Example: with the assessment file in D:\Work, the link D:\Work\docs\x.pdf
                ' becomes ..\docs\x.pdf.
                link = ".." & link.Substring(dirPath.Length)
            End If
        End If


        Dim displayStyle As CellStyle = flexGridDocList.GetCellStyleDisplay(Row, 2)

        Dim startSize As Integer = 6

        Dim textSize As Size = TextRenderer.MeasureText(link, displayStyle.Font)
        ' Cell margins and border width are added to the measured text, so the test matches what
        ' the cell draws.
        textSize.Width = textSize.Width + (displayStyle.Margins.Left + displayStyle.Margins.Right + displayStyle.Border.Width)
        ' Text narrower than the budget less 20 pixels is shown whole.
        If textSize.Width < maxWidth - 20 Then
            Return link
        End If
        Dim startString As String = link.Substring(0, startSize)
        Dim startSizeF As Size = TextRenderer.MeasureText(startString, displayStyle.Font)

        Dim endString As String = ""
        ' The end part is the last backslash and everything after it, for example \file.docx. It
        ' is empty when there is no backslash or the only one is at index 0.
        If link.LastIndexOf("\") >= 1 Then
            endString = link.Substring(link.LastIndexOf("\"), link.Length - link.LastIndexOf("\"))
        End If

        Dim endSizeF As Size = TextRenderer.MeasureText(endString, displayStyle.Font)

        ' For UNC paths, the middle part starts after \\machine\ when the machine name is narrower
        ' than the budget. Example: \\srv01\share\a.doc gives a startSize of 2+5+1 = 8.
        If link.StartsWith("\\") Then
            Dim remains As String = link.Substring(2)
            remains = remains.Substring(0, remains.IndexOf("\"))
            Dim machineSizeF As Size = TextRenderer.MeasureText(remains, displayStyle.Font)
            If machineSizeF.Width < maxWidth Then
                startSize = 2 + remains.Length + 1
            End If
        End If
        Dim middlePart As String
        ' The middle is the text between startSize and the last backslash, of length
        ' lastIndex-startSize. If that length is under 1, the whole link is used as the middle.
        If link.Length - (startSize + link.Length - link.LastIndexOf("\")) < 1 Then
            middlePart = link
        Else
            middlePart = link.Substring(startSize, link.Length - (startSize + link.Length - link.LastIndexOf("\")))
        End If


        Dim middleSizeF As Size = TextRenderer.MeasureText(middlePart, displayStyle.Font)

        If Not middlePart Is "" Then
            ' Characters are dropped from the front of the middle part until start, middle and
            ' end, less 12 pixels, fit within the budget less 20 pixels and the width of "...".
            ' This keeps the part nearest the file name.
            While middleSizeF.Width + startSizeF.Width + endSizeF.Width - 12 > maxWidth - (20 + TextRenderer.MeasureText("...", displayStyle.Font).Width) And middlePart.Length > 0
                middlePart = middlePart.Substring(1, middlePart.Length - 1)
                middleSizeF = TextRenderer.MeasureText(middlePart, displayStyle.Font)
            End While
        End If

        startString += "..."
        startString += middlePart
        startString += endString
        Return startString

    End Function

    ''' <summary>
    ''' Worker body. For each data row it reads the full path through Invoke, tests it with
    ''' linkExists, and then, again through Invoke, gives the link cell a per-row okLink or
    ''' notOkLink style. Grid access is marshaled because the controls belong to the UI thread, and
    ''' Invoke blocks until that thread has run the delegate.
    ''' </summary>
    Private Sub checkDocLinksThreaded()
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = flexGridDocList

        Try
            Dim rowCount As Integer = CInt(Me.Invoke(New Func(Of Object)(Function() flex.Rows.Count)))
            ' The maximum is the number of rows after the header. The blank last row is counted
            ' but has no path and is skipped.
            _CheckDocLinksMaximum = rowCount - 1

            For rowNum As Integer = 1 To rowCount - 1
                Dim path As String = ""
                ' Copied into a local inside the loop, so each lambda captures this iteration's
                ' row.
                Dim row As Integer = rowNum
                Dim cellValue As Object = Me.Invoke(New Func(Of Object)(Function() flexGridDocList(row, "fullPath")))
                If Not IsNothing(cellValue) Then
                    path = cellValue.ToString
                End If
                If Not String.IsNullOrEmpty(path) Then
                    ' Style names carry the row number, so every row has its own style object.
                    Dim styleName As String = "okLink" & rowNum
                    ' Published for the UI polling loop before the slow existence check, so the
                    ' status strip names the path being tested.
                    _CheckDocLinksItem = path
                    _CheckdocLinksCurrent = rowNum

                    If Not linkExists(path) Then
                        styleName = "notOkLink" & rowNum
                    End If
                    Me.Invoke(New MethodInvoker(Sub() updateStyle(flex, flex.GetCellRange(row, 2), styleName)))
                End If
            Next
        Catch ex As Exception
            Logger.log(Me).Debug("Error in checkDocLinksThreaded")
        End Try
    End Sub

    ''' <summary>
    ''' When the CheckDocLinks setting is True, starts a link check on a worker thread, then loops
    ''' on the UI thread until the worker ends, pumping messages and copying progress into the
    ''' status strip. Afterwards it resets the strip and clears the thread field. If a check is
    ''' already running, that check is aborted instead. So a call made during the loop, such as an
    ''' edit handled inside DoEvents, cancels the current check rather than starting a second.
    ''' </summary>
    Private Sub checkDocLinksIfBroken()

        If Not IsNothing(_CheckDocLinksThread) Then
            _CheckDocLinksThread.Abort()
        Else
            If CBool(AssessmentTool.UserSettings.CheckDocLinks) Then
                useStatusBar(_CheckdocLinksCurrent, _CheckDocLinksMaximum, 1)
                statusLabel.Text = My.Resources.docListCheckingLinks

                _CheckDocLinksThread = New System.Threading.Thread(AddressOf checkDocLinksThreaded)
                _CheckDocLinksThread.CurrentUICulture = My.Application.UICulture
                _CheckDocLinksThread.TrySetApartmentState(Threading.ApartmentState.STA)
                _CheckDocLinksThread.Name = "CheckDocLinksThread"
                _CheckDocLinksThread.Start()
                Dim startTime As Date = Date.Now
                Logger.log(Me).Debug("Started check Doclinks at: " & startTime.Minute & ":" & startTime.Second)
                ' DoEvents is needed because the worker's Invoke calls wait for this thread to
                ' process messages; without it, both threads would block.
                While _CheckDocLinksThread.IsAlive
                    Windows.Forms.Application.DoEvents()
                    ' Errors while setting the bar, such as a Value outside the current range, are
                    ' logged and the loop continues.
                    Try
                        progressBar.Maximum = _CheckDocLinksMaximum
                        progressBar.Value = _CheckdocLinksCurrent
                        statusLabel.Text = My.Resources.docListCheckDocLink
                        statusLabelSecond.Text = _CheckDocLinksItem
                    Catch ex As Exception
                        Logger.log(Me).Debug("There was an error during report thread for powerpoint is alive")
                    End Try
                End While
                resetStatusBar()
                statusLabel.Text = ""
                statusLabelSecond.Text = ""
                _CheckDocLinksItem = ""
                _CheckdocLinksCurrent = 0
                _CheckDocLinksMaximum = 0
                Logger.log(Me).Debug("Stopped check doclinks at: " & Date.Now.Minute & ":" & Date.Now.Second)
                Logger.log(Me).Debug("Check Doclinks lasted: " & Date.Now.Subtract(startTime).Minutes & ":" & Date.Now.Subtract(startTime).Seconds)
                ' Clearing the field lets the next call start a new check instead of aborting.
                _CheckDocLinksThread = Nothing
            End If
        End If
    End Sub

    Private Function linkExists(ByVal link As String) As Boolean
        Dim exists As Boolean = False

        Dim path As String = link.Replace("%20", " ")
        If IO.File.Exists(path) Then Return True
        If IO.Directory.Exists(path) Then Return True
        If path.StartsWith("www") Or path.StartsWith("http://") Or path.StartsWith("https://") Or path.StartsWith("ftp://") Or path.StartsWith("hugo_") Then
            Return True
        End If

        Return exists
    End Function

    ''' <summary>
    ''' Asks for a folder. For each entry whose link fails linkExists and whose file name contains a
    ''' dot, it searches that folder (and its subfolders if chosen) for a file of the same name and
    ''' uses the first hit. The grid is then reloaded from the list and rebuilt with a link check.
    ''' Example: missing D:\old\plan.pdf with a match at E:\new\x\plan.pdf becomes
    ''' E:\new\x\plan.pdf.
    ''' </summary>
    Private Sub repairBrokenLinks()
        If Not IsNothing(_DocumentList) Then
            Dim startDirectory As String = ""
            Dim searchMode As System.IO.SearchOption = IO.SearchOption.TopDirectoryOnly
            Dim linkForm As New RepairLinkForm
            Select Case linkForm.ShowDialog
                Case Windows.Forms.DialogResult.OK
                    startDirectory = linkForm.FolderPath
                    If linkForm.IncludeSubFolders Then searchMode = IO.SearchOption.AllDirectories
                Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
                    Exit Sub
            End Select
            ' A folder path that does not exist shows an error and changes nothing.
            If Not IO.Directory.Exists(startDirectory) = True Then
                MessageBoxes.showErrorMessageBox(My.Resources.msgErrorAtRepairBrokenLinks)
                Exit Sub
            End If
            SetMouseWaiting()
            Dim fileName As String
            For Each docListEntry As DocumentListEntry In _DocumentList
                If Not linkExists(docListEntry.Link) Then
                    fileName = IO.Path.GetFileName(docListEntry.Link)
                    If fileName.IndexOf(".") > -1 Then
                        Dim newFullPath As String = docListEntry.Link

                        Dim dInfo As IO.DirectoryInfo = New IO.DirectoryInfo(startDirectory)
                        ' The file name is used as the search pattern; entries with no match keep
                        ' their old link.
                        Dim FoundFiles() As IO.FileInfo = dInfo.GetFiles(fileName, searchMode)
                        Dim fiOffice As IO.FileInfo
                        For Each fiOffice In FoundFiles
                            newFullPath = fiOffice.FullName
                            Exit For
                        Next

                        docListEntry.Link = newFullPath
                    End If
                End If
            Next

            ' The grid is reloaded from the repaired entries before updateDocumentList runs. That
            ' method rebuilds the list from the grid and would otherwise discard the repairs.
            loadDocumentList(False)
            updateDocumentList(True)
            SetMouseNormal()
        End If
    End Sub
#End Region

#Region "Handle Data for FlexGrids"

#Region "Handle Data for Boilerplate grid"
    ''' <summary>
    ''' Clears the boilerplate grid and inserts one row per plate as id|text|rtf, each before the
    ''' last row, so a blank entry row stays at the end. It does not raise boilerPlatesChanged;
    ''' callers follow with updateBoilerPlates when the list has changed.
    ''' </summary>
    Public Sub loadBoilerPlates()
        initFlexGridBoilerPlates()
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = Me.flexGridBoilerPlates
        For Each plateEntry As BoilerPlate In BoilerPlateList
            ' On an empty grid, a blank row is added first to serve as that trailing row.
            If flex.Rows.Count = 0 Then
                flex.AddItem("")
            End If
            Dim r As Row = flex.AddItem(plateEntry.Id.ToString & "|" & plateEntry.Text & "|" & plateEntry.Rtf, flex.Rows.Count - 1)
        Next
        flex.AutoSizeRows()
    End Sub

    ''' <summary>
    ''' Rebuilds the document list grid from DocumentList: the header row, then one row per entry
    ''' inserted before the last row. The columns are id, doc id, shortened link, the doc id again
    ''' as the accepted TempDocId, CheckChange False, full link, and the relative-link flag. A
    ''' Nothing list leaves only the header, and no changed event is raised.
    ''' </summary>
    Public Sub loadDocumentList(ByVal checkDocLinks As Boolean)
        initFlexGridDocList()
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = Me.flexGridDocList
        If Not IsNothing(DocumentList) Then
            For Each docListEntry As DocumentListEntry In DocumentList
                Dim link As String = getShortenedLinkToDisplay(docListEntry.Link, docListEntry.Id)
                Dim isRelativePath As Boolean = False
                ' IsRelativeLink may be Nothing, which is read as False.
                If Not IsNothing(docListEntry.IsRelativeLink) Then isRelativePath = docListEntry.IsRelativeLink
                Dim r As Row = flex.AddItem(docListEntry.Id.ToString & "|" & _
                                                docListEntry.DocId & "|" & _
                                                link & "|" & _
                                                docListEntry.DocId & "|False|" & _
                                                docListEntry.Link & "|" & isRelativePath, flex.Rows.Count - 1)

            Next

            If checkDocLinks Then
                checkDocLinksIfBroken()
            End If
        End If
        flex.AutoSizeRows()
    End Sub


    ''' <summary>
    ''' Shows the progress bar with the given step and range; Maximum is set before Minimum.
    ''' checkDocLinksIfBroken passes the current progress as the minimum, which is 0 after a reset.
    ''' </summary>
    Private Sub useStatusBar(ByVal minimumValue As Integer, ByVal maximumValue As Integer, ByVal stepLength As Integer)
        progressBar.Visible = True
        progressBar.Step = stepLength
        progressBar.Maximum = maximumValue
        progressBar.Minimum = minimumValue
    End Sub

    Private Sub setStatusBarText(ByVal statusText As String)
        statusLabel.Visible = True
        statusLabel.Text = statusText
        StatusStrip1.Refresh()
    End Sub

    ''' <summary>
    ''' Hides the progress bar and sets its value back to 0; the callers clear the labels.
    ''' </summary>
    Private Sub resetStatusBar()
        progressBar.Visible = False
        progressBar.Value = 0
    End Sub

    ''' <summary>
    ''' Labels placed at the right end of each tool strip by initialize and doTheHack; their back
    ''' color is bound in setColors.
    ''' </summary>
    Private _hackLabel1 As New Label
    Private _hackLabel2 As New Label

    ''' <summary>
    ''' Repeats the helper-label placement from initialize and sets each label's height to its tool
    ''' strip's height plus 3, for example 28 for a 25-pixel strip. It runs every time the
    ''' boilerplate grid is initialized, and any error is logged.
    ''' </summary>
    Private Sub doTheHack()
        Try

            Dim hackLabel1 As Label = Me._hackLabel1
            If pnlHackBP.Controls.ContainsKey("hackLabel1") Then
                hackLabel1 = pnlHackBP.Controls("hackLabel1")
            Else
                hackLabel1.Name = "hackLabel1"
                hackLabel1.Text = ""
                hackLabel1.AutoSize = False
                hackLabel1.Height = 25
                hackLabel1.Width = 20
                pnlHackBP.Controls.Add(hackLabel1)
            End If
            hackLabel1.BringToFront()
            hackLabel1.Height = toolStripBoilerPlates.Height + 3
            hackLabel1.Location = New System.Drawing.Point(toolStripBoilerPlates.Right - 2, toolStripBoilerPlates.Top - 2)

            Dim hackLabel2 As Label = Me._hackLabel2
            If pnlHack.Controls.ContainsKey("hackLabel2") Then
                hackLabel2 = pnlHack.Controls("hackLabel2")
            Else
                hackLabel2.Name = "hackLabel2"
                hackLabel2.Text = ""
                hackLabel2.AutoSize = False
                hackLabel2.Height = 25
                hackLabel2.Width = 20
                pnlHack.Controls.Add(hackLabel2)
            End If
            hackLabel2.BringToFront()
            hackLabel2.Height = toolStripDocList.Height + 3
            hackLabel2.Location = New System.Drawing.Point(toolStripDocList.Right - 2, toolStripDocList.Top - 2)
        Catch ex As Exception
            Logger.log(Me).Debug("There was an error with the hacklabels: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the boilerplate grid: colors from ColorManager, shared behavior and emptied rows via
    ''' initFlexGridPart, then a selection on cell (0,2). Any error from that selection, for example
    ''' on an empty grid, is logged.
    ''' </summary>
    Private Sub initFlexGridBoilerPlates()
        doTheHack()
        Dim flexBoilerPlates As C1.Win.C1FlexGrid.C1FlexGrid = Me.flexGridBoilerPlates
        flexBoilerPlates.ForeColor = ColorManager.Instance.BoilerPlatesForeColor
        flexBoilerPlates.Styles.EmptyArea.BackColor = ColorManager.Instance.BoilerPlatesEvenRowBackColor
        flexBoilerPlates.Styles.Normal.BackColor = ColorManager.Instance.BoilerPlatesEvenRowBackColor
        flexBoilerPlates.Styles.Alternate.BackColor = ColorManager.Instance.BoilerPlatesOddRowBackColor

        initFlexGridPart(flexBoilerPlates)
        Try
            flexGridBoilerPlates.Select(0, 2)
        Catch ex As Exception
            Logger.log(Me).Debug("error at selecting bp")
        End Try
    End Sub
#End Region

#Region "Handle Data for DocLinks grid"
    ''' <summary>
    ''' Resets the document list grid and adds row 0 as a fixed, bold header. The header holds the
    ''' three visible captions and the four helper columns TempDocId, CheckChange, FullPath and
    ''' IsRelativeLink.
    ''' </summary>
    Private Sub initFlexGridDocList()
        Dim flexDocList As C1.Win.C1FlexGrid.C1FlexGrid = Me.flexGridDocList
        flexDocList.ForeColor = ColorManager.Instance.DocListForeColor
        flexDocList.Styles.EmptyArea.BackColor = ColorManager.Instance.DocListEvenRowBackColor
        flexDocList.Styles.Normal.BackColor = ColorManager.Instance.DocListEvenRowBackColor
        flexDocList.Styles.Alternate.BackColor = ColorManager.Instance.DocListOddRowBackColor
        initFlexGridPart(flexDocList)

        Dim columnInfo As String = My.Resources.docListHeaderID & "|" & My.Resources.docListHeaderDocId & "|" & My.Resources.docListHeaderDocLink & "|"
        columnInfo += "TempDocId|CheckChange|FullPath|IsRelativeLink"
        flexDocList.AddItem(columnInfo, 0)

        Dim headerBackColor As Color = ColorManager.Instance.DocListHeaderBackColor
        ' The header style is named after the header color; formatRow then appends the row number.
        Dim styleName As String = headerBackColor.Name

        flexDocList.Rows.Fixed = 1
        formatRow(flexDocList, 0, True, headerBackColor, styleName)

        Try
            flexGridDocList.Select(0, 3)
        Catch ex As Exception
            Logger.log(Me).Debug("error at selecting DL")
        End Try
    End Sub

#End Region

#Region "General functions to handle FlexGrids"
    ''' <summary>
    ''' Shows the arrow in the menu column of the row under the mouse and the blank image in every
    ''' other row, and records that row in _LastMouseMovedRow. The grid is refreshed only for the
    ''' mouse row.
    ''' </summary>
    Private Sub updateMenuImage(ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal menuColIndex As Integer)
        For rowCount As Integer = 0 To (flex.Rows.Count - 1)

            If flex.MouseRow = rowCount Then
                _LastMouseMovedRow = rowCount
                ' The arrow is set only when the cell has no image or a different one.
                If IsNothing(flex.GetCellImage(rowCount, menuColIndex)) OrElse Not flex.GetCellImage(rowCount, menuColIndex).Equals(_MenuImage) Then
                    flex.SetCellImage(rowCount, menuColIndex, _MenuImage)
                End If
                flex.Refresh()
            Else
                flex.SetCellImage(rowCount, menuColIndex, _MenuEmptyImage)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Gives a row its own named style: the name plus the row index, so a header color named Silver
    ''' on row 0 yields Silver0. The style is created from the row's current style, or from Normal
    ''' if it has none. Its back color is then set, along with a bold or normal copy of the Normal
    ''' font.
    ''' </summary>
    Private Sub formatRow(ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal rowNum As Integer, ByVal bold As Boolean, ByVal rowBackColor As Color, ByVal stylesName As String)
        stylesName += rowNum.ToString
        If IsNothing(flex.Styles(stylesName)) Then
            If Not IsNothing(flex.Rows(rowNum).Style) Then
                flex.Styles.Add(stylesName, flex.Styles(flex.Rows(rowNum).Style.Name))
            Else
                flex.Styles.Add(stylesName, flex.Styles("Normal"))
            End If
        End If
        flex.Styles(stylesName).BackColor = rowBackColor

        If bold Then
            flex.Styles(stylesName).Font = New System.Drawing.Font(flex.Styles("Normal").Font, flex.Styles("Normal").Font.Style Or Drawing.FontStyle.Bold)
        Else
            flex.Styles(stylesName).Font = New System.Drawing.Font(flex.Styles("Normal").Font, flex.Styles("Normal").Font.Style)
        End If
        Try
            flex.Rows(rowNum).Style = flex.Styles(stylesName)
        Catch ex As Exception
            Logger.log(Me).Debug("Could not set Style in formatRow (flex: " & flex.Name & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Shared grid setup: Tab leaves the grid, Enter moves down, only columns can be resized, and
    ''' text wraps from the top left. Focus and highlight use the ColorManager colors. Finally, all
    ''' rows are removed.
    ''' </summary>
    Private Sub initFlexGridPart(ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid)
        flex.KeyActionTab = KeyActionEnum.MoveAcrossOut
        flex.KeyActionEnter = KeyActionEnum.MoveDown
        flex.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
        flex.Styles.Normal.TextAlign = TextAlignEnum.LeftTop
        flex.Styles.Normal.WordWrap = True
        ' The AddItem strings built in this class are split into columns on these separators.
        flex.ClipSeparators = "|;"
        flex.Styles.Focus.BackColor = Color.Transparent
        flex.Styles.Highlight.BackColor = ColorManager.Instance.FlexGridHighlightBackColor
        flex.Styles.Highlight.ForeColor = ColorManager.Instance.FlexGridHighlightForeColor
        flex.Styles.Focus.BackColor = ColorManager.Instance.FlexGridHighlightBackColor
        flex.Styles.Focus.ForeColor = ColorManager.Instance.FlexGridHighlightForeColor

        Dim totalRows As Integer = flex.Rows.Count
        ' Rows are removed from the bottom up so the remaining indexes stay valid.
        For rowNum As Integer = totalRows - 1 To 0 Step -1
            flex.RemoveItem(rowNum)
        Next
        If flex.Rows.Count = 0 Then
            flex.AddItem("")
        End If
        flex.RemoveItem(0)
    End Sub

    ''' <summary>
    ''' Applies a named style to a cell range, creating the style on first use. Names starting with
    ''' notOkLink get red text; all others get the grid's fore color. The link-check worker calls it
    ''' on the UI thread through Invoke.
    ''' </summary>
    Private Sub updateStyle(ByRef flexGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByRef cellRange As C1.Win.C1FlexGrid.CellRange, ByVal styleName As String)
        Dim linkStyle As CellStyle = Nothing
        Dim linkForeColor As Color = flexGrid.ForeColor
        If styleName.StartsWith("notOkLink") Then
            linkForeColor = Color.Red
        End If
        If Not IsNothing(flexGrid.Styles(styleName)) Then
            linkStyle = flexGrid.Styles(styleName)
        Else
            linkStyle = flexGrid.Styles.Add(styleName)
        End If
        linkStyle.ForeColor = linkForeColor
        cellRange.Style = linkStyle
    End Sub

#End Region
#End Region







#Region "Events Label"
#End Region

#Region "Events PanelEmulateSplitScreen"
    ''' <summary>
    ''' Resize-drag state: whether a drag is active, the width at mouse down, and the latest pointer
    ''' X relative to the strip.
    ''' </summary>
    Private moveIt As Boolean = False
    Private moveCurrentWidth As Integer = 0
    Private moveDifference As Integer = 0


    Private Sub pnlEmulateSplitScreen_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles pnlEmulateSplitScreen.LostFocus
    End Sub

    Private Sub pnlEmulateSplitScreen_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles pnlEmulateSplitScreen.MouseEnter
        Me.Cursor = Cursors.VSplit
    End Sub

    Private Sub pnlEmulateSplitScreen_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
 Handles pnlEmulateSplitScreen.Paint
    End Sub

    ''' <summary>
    ''' Starts a width drag and records the current width.
    ''' </summary>
    Private Sub pnlEmulateSplitScreen_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlEmulateSplitScreen.MouseDown
        moveIt = True
        moveCurrentWidth = Me.Size.Width
        moveDifference = 0
        Me.Cursor = Cursors.VSplit
    End Sub

    Private Sub pnlEmulateSplitScreen_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlEmulateSplitScreen.MouseMove
        If moveIt Then
            ' e.X is relative to the strip, so dragging to the left gives a negative value.
            moveDifference = e.X
        End If
    End Sub

    ''' <summary>
    ''' Ends the drag. The control shrinks by the pointer offset and moves right by the same amount,
    ''' so its right edge stays fixed. The width is clamped between 50 pixels and the parent form
    ''' width less 50. Example: width 300 dropped at X=-100 gives width 400 and a Left 100 smaller;
    ''' in an 800-pixel form, X=-500 would give 800, which is clamped to 750. The width is saved in
    ''' UserSettings and through ChangedUserSetting.
    ''' </summary>
    Private Sub pnlEmulateSplitScreen_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlEmulateSplitScreen.MouseUp
        moveIt = False
        Logger.log(Me).Debug("Difference: " & moveDifference)

        Dim oldWidth As Integer = moveCurrentWidth - moveDifference
        Dim parentWidth As Integer = 0
        Try
            parentWidth = Me.ParentForm.Width
        Catch ex As Exception
            Logger.log(Me).Debug("Could not obtain value from parent")
        End Try
        ' Without a parent form width, no clamping is done.
        If parentWidth > 0 Then
            If Me.Width - moveDifference < 50 Then
                moveDifference = Me.Width - 50
            End If
            If Me.Width - moveDifference > parentWidth - 50 Then
                moveDifference = Me.Width - parentWidth + 50
            End If
        End If
        Me.Width() = Me.Width - moveDifference
        Me.Left() = Me.Left + moveDifference

        Dim widthText As String = Me.Width.ToString()

        If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.UserSettings) Then
            AssessmentTool.UserSettings.BoilerPlatesDocListWidth = widthText

            ChangedUserSetting(RegistryName.KeyBoilerPlatesDocLinkWidth, Me.Width.ToString)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub pnlEmulateSplitScreen_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlEmulateSplitScreen.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "Events FlexGrid BoilerPlates"
    ''' <summary>
    ''' After a boilerplate edit: ends edit mode, gives a non-empty row its id, resizes that row,
    ''' and rebuilds the list.
    ''' </summary>
    Private Sub flexGridBoilerPlates_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexGridBoilerPlates.AfterEdit
        Dim flexBoilerPlates As C1.Win.C1FlexGrid.C1FlexGrid = sender
        Logger.log(Me).Debug("After EDIT in BoilerPlates is called.")
        _AnyFlexIsInEditMode = False
        If Not IsNothing(flexBoilerPlates.Item(flexBoilerPlates.Row, 1)) AndAlso Not String.IsNullOrEmpty(flexBoilerPlates.Item(flexBoilerPlates.Row, 1).ToString) Then
            flexBoilerPlates.Item(flexBoilerPlates.Row, 0) = CStr(flexBoilerPlates.Row + 1)
        End If


        flexBoilerPlates.AutoSizeRow(flexBoilerPlates.Row)

        updateBoilerPlates()

        Logger.log(Me).Debug("BP: after edit")
    End Sub

    ''' <summary>
    ''' A double-click starts editing, so auto-hide is blocked from here until AfterEdit.
    ''' </summary>
    Private Sub flexGridBoilerPlates_BeforeDoubleClick(ByVal sender As Object, ByVal e As BeforeMouseDownEventArgs) Handles flexGridBoilerPlates.BeforeDoubleClick
        Logger.log(Me).Debug("before doubleclick")
        _AnyFlexIsInEditMode = True
    End Sub

    ''' <summary>
    ''' When the grid loses focus, the selection moves to cell (0,2); errors, such as on an empty
    ''' grid, are logged.
    ''' </summary>
    Private Sub flexGridBoilerPlates_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexGridBoilerPlates.LostFocus
        Logger.log(Me).Debug("FlexGrid BP lost its focus.")
        Try
            flexGridBoilerPlates.Select(0, 2)
        Catch ex As Exception
            Logger.log(Me).Debug("error at selecting bp")
        End Try
    End Sub


    ''' <summary>
    ''' Handles single clicks only; double clicks are left to editing. A right click selects the
    ''' cell and opens the menu, and a left click on the arrow in column 1 opens the menu too. Any
    ''' other click on a filled row starts a drag carrying the RTF if present, otherwise the plain
    ''' text.
    ''' </summary>
    Private Sub flexGridBoilerPlates_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flexGridBoilerPlates.MouseDown
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
        If e.Clicks.Equals(2) Then Exit Sub

        Dim selCol As Integer = flex.MouseCol
        Dim selRow As Integer = flex.MouseRow

        If selRow >= 0 And selCol >= 0 Then
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                Dim range As CellRange = flex.GetCellRange(selRow, selCol)
                Rem Perform actions on selected cell range.
                flex.Select(range, True)
                showContextMenu(sender, e)
            ElseIf selCol = 1 Then
                If checkMouseOverMenuImage(flex, e) Then
                    showContextMenu(flex, e)
                Else
                    If Not IsNothing(flex.Item(selRow, 1)) Then
                        Dim data As String = flex.Item(selRow, 1).ToString
                        If Not IsNothing(flex.Item(selRow, 2)) Then
                            data = flex.Item(selRow, 2).ToString
                        End If

                        flex.DoDragDrop(data, DragDropEffects.Move)
                    End If
                End If
            Else
                If Not IsNothing(flex.Item(selRow, 1)) Then
                    Dim data As String = flex.Item(selRow, 1).ToString
                    If Not IsNothing(flex.Item(selRow, 2)) Then
                        data = flex.Item(selRow, 2).ToString
                    End If

                    flex.DoDragDrop(data, DragDropEffects.Move)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears all arrows when the mouse leaves, unless the menu is open, so the clicked row keeps
    ''' its arrow while the menu is showing.
    ''' </summary>
    Private Sub flexGridBoilerPlates_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexGridBoilerPlates.MouseLeave
        If Not IsNothing(_ContextMenu) AndAlso _ContextMenu.Visible = True Then
            Exit Sub
        End If
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
        For rowCount As Integer = 0 To (flex.Rows.Count - 1)
            flex.SetCellImage(rowCount, 1, _MenuEmptyImage)
        Next
    End Sub

    Private Sub flexGridBoilerPlates_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flexGridBoilerPlates.MouseMove
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
        updateMenuImage(flex, 1)

    End Sub

#End Region

#Region "Events FlexGrid DocLinks"
    ''' <summary>
    ''' Validates a doc id edited in column 1. An unchanged id ends here without rebuilding the
    ''' list. Characters other than ASCII letters, digits, -, _ and . restore the previous id, show
    ''' an error and reopen the editor; so does an id already present in DocumentList. An accepted
    ''' id becomes the new TempDocId. Link edits in column 2 are flagged in CheckChange, and the
    ''' list is then rebuilt with a link check.
    ''' </summary>
    Private Sub flexGridDocList_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexGridDocList.AfterEdit
        Dim flexDocList As C1.Win.C1FlexGrid.C1FlexGrid = sender

        Logger.log(Me).Debug("After EDIT in DocumentList is called.")
        _AnyFlexIsInEditMode = False
        If e.Col = 1 And Not IsNothing(flexDocList.Item(e.Row, e.Col)) Then
            Dim docId As String = flexDocList.Item(e.Row, e.Col).ToString
            Dim tempDocId As String = ""
            If Not IsNothing(flexDocList.Item(e.Row, "tempDocId")) Then tempDocId = flexDocList.Item(e.Row, "tempDocId").ToString
            If Not String.IsNullOrEmpty(tempDocId) Then
                If tempDocId = docId Then
                    Exit Sub
                End If
            End If
            For Each index As Char In docId.ToCharArray()
                Dim ascii As Integer = Asc(index)
                ' Example: Spec-01.v2 passes, while Spec 01 fails on the space (32).
                If Not (ascii >= 97 AndAlso ascii <= 122) And Not (ascii >= 48 AndAlso ascii <= 57) And Not (ascii >= 65 AndAlso ascii <= 90) Then
                    Select Case ascii
                        Case 45, 95
                        Case 46
                        Case Else
                            flexDocList.Rows(flexDocList.RowSel)(1) = tempDocId
                            MessageBoxes.showErrorMessageBox(My.Resources.msgErrorDocIdNoSpecialCharsAllowed)
                            flexDocList.Select(e.Row, e.Col)
                            ' Editing restarts with a space as the first typed character, so the
                            ' user enters the id again.
                            flexDocList.StartEditing(e.Row, e.Col, " "c)
                            e.Cancel = True
                            Exit Sub
                    End Select
                End If
            Next

            ' The comparison is case-sensitive. It runs against the list from before this edit,
            ' which still holds this row's previous id, so the row does not match itself.
            For Each listEntry As DocumentListEntry In DocumentList
                If Not String.IsNullOrEmpty(docId) And listEntry.DocId.Equals(docId) Then
                    flexDocList.Rows(flexDocList.RowSel)(1) = tempDocId
                    MessageBoxes.showErrorMessageBox(My.Resources.msgErrorDocIdKeyAlreadyGiven)
                    flexDocList.Select(e.Row, e.Col)
                    flexDocList.StartEditing(flexDocList.RowSel, 1, " "c)
                    e.Cancel = True
                    Exit Sub
                End If
            Next
            flexDocList.Item(e.Row, "tempDocId") = docId
        End If


        If e.Col = 2 Then
            flexDocList.Item(e.Row, "checkChange") = "True"
        End If
        flexDocList.AutoSizeRow(flexDocList.Row)

        updateDocumentList(True)
        Logger.log(Me).Debug("after edit")


        ' Rows 1 to the last are autosized by columns 1 and 2, with 1 pixel of extra space and
        ' merged cells ignored.
        flexDocList.AutoSizeRows(1, 1, flexDocList.Rows.Count - 1, 2, 1, AutoSizeFlags.IgnoreMerged)
    End Sub

    ''' <summary>
    ''' When focus leaves, the selection moves to cell (0,3) in the header row; errors are logged.
    ''' </summary>
    Private Sub flexGridDocLinks_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexGridDocList.LostFocus
        Logger.log(Me).Debug("FlexGrid DL lost its focus.")

        Try
            flexGridDocList.Select(0, 3)
        Catch ex As Exception
            Logger.log(Me).Debug("error at selecting DL")
        End Try
    End Sub

    Private Sub flexGridDocList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexGridDocList.MouseLeave
        If Not IsNothing(_ContextMenu) AndAlso _ContextMenu.Visible = True Then
            Exit Sub
        End If
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
        For rowCount As Integer = 0 To (flex.Rows.Count - 1)
            flex.SetCellImage(rowCount, 2, _MenuEmptyImage)
        Next
    End Sub

    Private Sub flexGridDocList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flexGridDocList.MouseMove
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
        ' Row 0 is the header and never shows the arrow.
        If flex.MouseRow <> 0 Then
            updateMenuImage(flex, 2)
        End If

    End Sub

    ''' <summary>
    ''' Handles single clicks on data rows. A right click selects the cell and opens the menu, and a
    ''' left click on the arrow in column 2 opens it too. Otherwise a row with a doc id starts a
    ''' drag of a space followed by the doc id between &gt;&gt; and &lt;&lt;, for example "
    ''' &gt;&gt;Spec01&lt;&lt;".
    ''' </summary>
    Private Sub flexGridDocList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flexGridDocList.MouseDown
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
        If e.Clicks.Equals(2) Then Exit Sub
        Dim selCol As Integer = flex.MouseCol
        Dim selRow As Integer = flex.MouseRow

        If selRow >= 1 And selCol >= 0 Then
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                Dim range As CellRange = flex.GetCellRange(selRow, selCol)
                Rem Perform actions on selected cell range.
                flex.Select(range, True)
                showContextMenu(sender, e)
            ElseIf selCol = 2 And checkMouseOverMenuImage(flex, e) Then
                showContextMenu(flex, e)
            ElseIf Not IsNothing(flex.Item(selRow, 1)) Then
                Dim data As String = ""
                Dim docId As String = ""
                If Not IsNothing(flex.Item(selRow, 1)) Then
                    docId = flex.Item(selRow, 1).ToString
                End If
                If String.IsNullOrEmpty(docId) Then
                    Exit Sub
                End If

                data = ">>" & docId & "<<"
                data = data.Insert(0, " ")

                flex.DoDragDrop(data, DragDropEffects.Move)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Before the link column is edited, the shortened display is swapped for the stored full path,
    ''' so the editor shows and saves the complete link. AfterEdit then flags the row in
    ''' CheckChange.
    ''' </summary>
    Private Sub flexGridDocList_BeforeDoubleClick(ByVal sender As Object, ByVal e As BeforeMouseDownEventArgs) Handles flexGridDocList.BeforeDoubleClick


        Logger.log(Me).Debug("before doubleclick")
        _AnyFlexIsInEditMode = True
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
        If flex.MouseCol = 2 Then
            Dim link As String = ""
            If Not IsNothing(flex.Item(flex.MouseRow, "fullPath")) Then
                link = flex.Item(flex.MouseRow, "fullPath").ToString
            End If
            flex.Item(flex.MouseRow, flex.MouseCol) = link
        End If
    End Sub


    ''' <summary>
    ''' Only file drops are accepted, with the Link effect; any other data is shown as not
    ''' droppable.
    ''' </summary>
    Private Sub flexGridDocList_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles flexGridDocList.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            e.Effect = DragDropEffects.Link
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub


    ''' <summary>
    ''' Collects all dropped file paths and appends them to the end of the list through
    ''' addPathsToDocList, with a wait cursor on the main window meanwhile.
    ''' </summary>
    Private Sub flexGridDocList_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles flexGridDocList.DragDrop
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
        Dim pathList As New List(Of String)
        Dim rowNum As Integer = flexGridDocList.MouseRow

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Try
                Dim data = e.Data.GetData(DataFormats.FileDrop)
                Dim Files As String() = CType(data, String())
                For Each newFile As String In Files
                    pathList.Add(newFile)
                Next
            Catch ex As Exception
                Logger.log(Me).Debug("Exception occured in MainWindow at dragdrop")
            End Try
        End If
        If pathList.Count <> 0 Then
            MainWindow.Cursor = Cursors.WaitCursor
            MainWindow.Refresh()
            Dim createFromAnotherList As Boolean = False

            addPathsToDocList(pathList)


            MainWindow.Cursor = Cursors.Default
        Else
            Logger.log(Me).Debug("FILE(S) COULD NOT BE ADDED ")
        End If
    End Sub

    ''' <summary>
    ''' On resize, the link column takes the width left after columns 0 and 1, less 20 pixels. The
    ''' grid is then reloaded from DocumentList so every link is shortened for the new width. The
    ''' resize flag is cleared in Finally even if this fails.
    ''' </summary>
    Private Sub flexGridDocList_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexGridDocList.SizeChanged
        Try


            _DocListColumnSizeChanged = True

            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
            Dim colWidth = flex.Width - flex.Cols(0).Width - flex.Cols(1).Width - 20
            flex.Cols(2).Width = colWidth
            Logger.log(Me).Debug("----Size changed of flexDocList to: " & colWidth.ToString)

            flexGridDocList.AutoSizeRows()
            loadDocumentList(False)
            _DocListColumnSizeChanged = False
        Catch ex As Exception
            Logger.log(Me).Debug("Error at size change of flexDocList: " & ex.Message)
        Finally
            _DocListColumnSizeChanged = False
        End Try

    End Sub

    ''' <summary>
    ''' True when the pointer is on the arrow, which is drawn at the right edge of the cell,
    ''' vertically centered. Example: a cell at left 100 and top 40, sized 200x30, with a 16x16
    ''' arrow puts the arrow's square at 284,47.
    ''' </summary>
    Private Function checkMouseOverMenuImage(ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid, ByRef e As MouseEventArgs) As Boolean
        Dim rec = flex.GetCellRect(flex.MouseRow, flex.MouseCol, True)
        Dim mouseRect = New Rectangle(e.Location, New Size(1, 1))

        Dim mrLeft = rec.Left + rec.Width - _MenuImage.Width
        Dim mrTop = rec.Top + CInt(rec.Height / 2) - CInt(_MenuImage.Height / 2)
        Dim menuImageRect = New Rectangle(mrLeft, mrTop, _MenuImage.Width, _MenuImage.Height)
        If menuImageRect.IntersectsWith(mouseRect) Then
            Return True
        End If

        Return False
    End Function

#End Region

#Region "Events ToolStrip BoilerPlates"
    ''' <summary>
    ''' After confirmation, replaces the boilerplates with an empty list, clears the grid, and
    ''' raises the change with the empty list. The dialog flag keeps the panel open while the
    ''' question is shown.
    ''' </summary>
    Private Sub DeleteListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles DeleteListToolStripMenuItem.Click

        Dim msgResult As Boolean = False
        Dim msgText As String = My.Resources.msgBPQuestionDelete
        Dim msgHeader As String = My.Resources.msgHeaderDeleteList
        _AnyDialogIsOpened = True
        Select Case MessageBoxes.showQuestionMessageBox(msgText, msgHeader)
            Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                BoilerPlateList = New List(Of BoilerPlate)
                loadBoilerPlates()
                updateBoilerPlates()
            Case Windows.Forms.DialogResult.No
        End Select
        _AnyDialogIsOpened = False
    End Sub

    ''' <summary>
    ''' Loads boilerplates from a chosen .bmq file through AssessmentTool.getBoilerPlates, refills
    ''' the grid, and raises boilerPlatesChanged.
    ''' </summary>
    Private Sub ImportListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportListToolStripMenuItem.Click

        Dim fileDialog As New OpenFileDialog
        Dim fileEnding As String = "bmq"
        fileDialog.Filter = My.Resources.boilerPlates & " (*." & fileEnding & ")|*." & fileEnding
        _AnyDialogIsOpened = True
        Dim filename = ""
        Select Case fileDialog.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                filename = fileDialog.FileName
            Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
                _AnyDialogIsOpened = False
                Exit Sub
        End Select
        BoilerPlateList = AssessmentTool.getBoilerPlates(filename).BoilerPlatesList

        loadBoilerPlates()
        updateBoilerPlates()
        _AnyDialogIsOpened = False
    End Sub

    ''' <summary>
    ''' Saves the current BoilerPlateList, as last rebuilt from the grid, to the chosen .bmq file.
    ''' </summary>
    Private Sub ExportListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportListToolStripMenuItem.Click

        Dim saveDialog As New SaveFileDialog
        Dim filter As String = ""
        Dim fileEnding As String = "bmq"
        filter = My.Resources.boilerPlates & " (*." & fileEnding & ")|*." & fileEnding
        saveDialog.Filter = filter
        saveDialog.DefaultExt = "." & fileEnding
        saveDialog.FilterIndex = 2
        saveDialog.RestoreDirectory = True

        _AnyDialogIsOpened = True
        Select Case saveDialog.ShowDialog()
            Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
            Case Windows.Forms.DialogResult.OK
                Dim fileName As String = saveDialog.FileName

                AssessmentTool.saveBoilerPlates(BoilerPlateList, fileName)
            Case Else

        End Select
        _AnyDialogIsOpened = False
    End Sub

    ''' <summary>
    ''' Chooses the boilerplate file. The dialog opens at the current path, and the choice is stored
    ''' in UserSettings and through ChangedUserSetting before the plates are loaded from it. This
    ''' item is visible only when Ctrl+Shift are held as the drop-down opens.
    ''' </summary>
    Private Sub LocationOfFileToolStripMenuItemForBP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocationOfFileToolStripMenuItemForBP.Click
        Dim fileDialog As New OpenFileDialog
        Dim fileEnding As String = "bmq"
        Dim filePath As String = AssessmentTool.UserSettings.BoilerPlatesPath
        If Not String.IsNullOrEmpty(filePath) Then
            fileDialog.FileName = filePath
        End If
        fileDialog.Filter = My.Resources.boilerPlates & " (*." & fileEnding & ")|*." & fileEnding
        _AnyDialogIsOpened = True
        Dim filename = ""
        Select Case fileDialog.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                filename = fileDialog.FileName
            Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
                _AnyDialogIsOpened = False
                Exit Sub
        End Select
        If Not String.IsNullOrEmpty(filename) Then
            AssessmentTool.UserSettings.BoilerPlatesPath = filename
            ChangedUserSetting(RegistryName.KeyBoilerPlatesPath, filename)
        End If

        BoilerPlateList = AssessmentTool.getBoilerPlates(filename).BoilerPlatesList
        loadBoilerPlates()
        updateBoilerPlates()
        _AnyDialogIsOpened = False
    End Sub

#End Region

#Region "Events toolbar DocLinks "
    ''' <summary>
    ''' After confirmation, empties DocumentList, resets the grid to its header, and raises
    ''' documentListChanged with the empty list, without a link check.
    ''' </summary>
    Private Sub DeleteListToolStripMenuItemDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles DeleteListToolStripMenuItemDL.Click
        Dim msgResult As Boolean = False
        Dim msgText As String = My.Resources.msgDLQuestionDelete
        Dim msgHeader As String = My.Resources.msgHeaderDeleteList

        _AnyDialogIsOpened = True
        Select Case MessageBoxes.showQuestionMessageBox(msgText, msgHeader)
            Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                DocumentList = New List(Of DocumentListEntry)
                loadDocumentList(False)
                updateDocumentList(False)
            Case Windows.Forms.DialogResult.No
        End Select
        _AnyDialogIsOpened = False
    End Sub

    ''' <summary>
    ''' Imports a .dmq or .xml list through AssessmentTool.getDocumentList, refills the grid, and
    ''' rebuilds the list with a link check.
    ''' </summary>
    Private Sub ImportListToolStripMenuItemDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportListToolStripMenuItemDL.Click
        Dim fileDialog As New OpenFileDialog
        Dim fileEnding As String = "dmq"
        fileDialog.Filter = My.Resources.documentList & " (*." & fileEnding & ", *.xml)|*." & fileEnding & ";*.xml"
        _AnyDialogIsOpened = True
        Dim filename = ""
        Select Case fileDialog.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                filename = fileDialog.FileName
            Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
                _AnyDialogIsOpened = False
                Exit Sub
        End Select

        DocumentList = AssessmentTool.getDocumentList(filename)

        loadDocumentList(False)
        updateDocumentList(True)
        _AnyDialogIsOpened = False
    End Sub

    ''' <summary>
    ''' Saves the current DocumentList, as last rebuilt from the grid, to the chosen file.
    ''' </summary>
    Private Sub ExportListToolStripMenuItemDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportListToolStripMenuItemDL.Click
        Dim saveDialog As New SaveFileDialog
        Dim filter As String = ""
        Dim fileEnding As String = "dmq"
        filter = My.Resources.documentList & " (*." & fileEnding & ", *.xml)|*." & fileEnding & ";*.xml"
        saveDialog.Filter = filter
        saveDialog.DefaultExt = "." & fileEnding
        saveDialog.FilterIndex = 2
        saveDialog.RestoreDirectory = True
        _AnyDialogIsOpened = True
        Select Case saveDialog.ShowDialog()
            Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
            Case Windows.Forms.DialogResult.OK
                Dim fileName As String = saveDialog.FileName
                AssessmentTool.saveDocumentList(DocumentList, fileName)
            Case Else

        End Select
        _AnyDialogIsOpened = False
    End Sub

    ''' <summary>
    ''' The dialog flag covers both the folder dialog and the wait while files are searched.
    ''' </summary>
    Private Sub RepairBrokenLinksToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepairBrokenLinksToolStripMenuItem.Click
        _AnyDialogIsOpened = True
        repairBrokenLinks()
        _AnyDialogIsOpened = False
    End Sub

    Private Sub ToolStripDropDownButtonBoilerPlates_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButtonBoilerPlates.DropDownOpening
        ' Only exactly Ctrl+Shift reveals the item; with Alt also held, the modifier value differs
        ' and the item stays hidden.
        If CType(ModifierKeys, Integer).Equals(Keys.Control Or Keys.Shift) Then
            ToolStripSeparatorBPLocOfFile.Visible = True
            LocationOfFileToolStripMenuItemForBP.Visible = True
        End If
    End Sub

    Private Sub ToolStripDropDownButtonBoilerPlates_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButtonBoilerPlates.DropDownClosed

        ' Hidden again when the drop-down closes, so Ctrl+Shift is needed each time.
        ToolStripSeparatorBPLocOfFile.Visible = False
        LocationOfFileToolStripMenuItemForBP.Visible = False



    End Sub
    Private Sub ToolStripDropDownButtonDocList_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButtonDocList.DropDownClosed


    End Sub
    Private Sub ToolStripDropDownButtonDocList_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButtonDocList.DropDownOpening

    End Sub
    ''' <summary>
    ''' Passes the new checked state to the main window and, when the item is checked, starts a
    ''' check at once. Whether a check runs still depends on the CheckDocLinks user setting tested
    ''' in checkDocLinksIfBroken.
    ''' </summary>
    Private Sub ToolStripCheckDocLinks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCheckDocLinks.Click
        If Not IsNothing(MainWindowGui) Then
            MainWindowGui.checkDocLinksChanged(CType(sender, ToolStripMenuItem).Checked)
            If CType(sender, ToolStripMenuItem).Checked Then
                checkDocLinksIfBroken()
            End If
        End If
    End Sub


#End Region

    Private Sub SplitContainer1_SplitterMoved(sender As System.Object, e As System.Windows.Forms.SplitterEventArgs) Handles MainSplitContainer.SplitterMoved

    End Sub


    ''' <summary>
    ''' Copies the list as text: one line per entry, with id, doc id and link separated by tabs and
    ''' each line ending in CR LF. Line breaks inside fields are removed so each entry stays on one
    ''' line. AppendListFromClipboard reads this format back.
    ''' </summary>
    Private Sub CopyListToClipboardToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyListToClipboardToolStripMenuItem.Click
        If Not IsNothing(Torrelio.QuestTool.MainWindowGui) Then
            Dim content As String = ""
            For Each listEntry As Torrelio.QuestTool.Assessment.DocumentList.DocumentListEntry In _DocumentList
                content = content & listEntry.Id & vbTab
                content = content & listEntry.DocId.Replace(vbLf, "").Replace(vbCr, "") & vbTab
                content = content & listEntry.Link.Replace(vbLf, "").Replace(vbCr, "") & vbCrLf
            Next
            If Not System.String.IsNullOrEmpty(content) Then
                Clipboard.SetText(content)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scrolls the document list so the given row is visible, at column 1.
    ''' </summary>
    Public Sub goToRowFlexGridDocList(row As Integer)
        flexGridDocList.ShowCell(row, 1)
    End Sub

    ''' <summary>
    ''' Ctrl+V while editing a boilerplate puts into column 2 either the clipboard RTF or RTF
    ''' generated from the plain text, so updateBoilerPlates can use the formatting once the edit
    ''' ends. The editor itself still receives the pasted text.
    ''' </summary>
    Private Sub flexGridBoilerPlates_KeyDownEdit(sender As System.Object, e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles flexGridBoilerPlates.KeyDownEdit
        If e.Control And e.KeyCode = Keys.V Then
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
            Dim rtb As New RichTextBox
            If Clipboard.ContainsData(DataFormats.Rtf) Then
                rtb.Rtf = Clipboard.GetData(DataFormats.Rtf)
                flex.Item(flex.Row, 2) = rtb.Rtf
            Else
                rtb.Text = Clipboard.GetText()
                flex.Item(flex.Row, 2) = rtb.Rtf
            End If
            rtb.Dispose()
        End If
    End Sub

    Private Sub flexGridBoilerPlates_KeyUpEdit(sender As System.Object, e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles flexGridBoilerPlates.KeyUpEdit
        ' Ctrl+C while editing: if the cell text still matches its RTF, the first occurrence of
        ' the copied string is found in a temporary RichTextBox loaded with that RTF and cut from
        ' it. This puts the formatted selection on the clipboard in place of the plain copy; the
        ' grid is not changed. Example: copying world from hello world yields world with its RTF
        ' formatting.
        If e.Control And e.KeyCode = Keys.C Then
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
            If Not IsNothing(flex.Item(flex.Row, 2)) Then
                Dim rtb As New RichTextBox
                rtb.Rtf = flex.Item(flex.Row, 2).ToString
                Dim before As String = flex.Item(flex.Row, 1).ToString
                If before = rtb.Text Then
                    Dim copiedString As String = Clipboard.GetData(DataFormats.StringFormat).ToString
                    If rtb.Text.Contains(copiedString) Then
                        rtb.Select(rtb.Text.IndexOf(copiedString), copiedString.Length)
                        rtb.Cut()
                    End If

                End If
                rtb.Dispose()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Puts all boilerplates on the clipboard as one rich text. Each RTF is appended in row order
    ''' with a | and a line break between plates, then everything is cut from the temporary box.
    ''' LoadFromClipboardStripMenuItem splits on the same | character.
    ''' </summary>
    Private Sub CopyToClipboardStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToClipboardStripMenuItem.Click
        Dim rtb As New Torrelio.QuestTool.TorrelioTextbox.hmstextbox
        For bpIndex As Integer = 0 To flexGridBoilerPlates.Rows.Count - 2
            If Not IsNothing(flexGridBoilerPlates.Item(bpIndex, 2)) Then
                If Not bpIndex = 0 Then
                    rtb.AppendText("|" & vbCrLf)
                End If
                rtb.Select(rtb.TextLength, 0)
                rtb.insertText(flexGridBoilerPlates.Item(bpIndex, 2).ToString, True)
            End If
        Next
        rtb.SelectAll()
        rtb.Cut()
        rtb.Dispose()
    End Sub

    ''' <summary>
    ''' Loads boilerplates from clipboard RTF, appending one row per |-separated piece with its
    ''' plain text and the RTF of that piece, then rebuilds the list.
    ''' </summary>
    Private Sub LoadFromClipboardStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LoadFromClipboardStripMenuItem.Click
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = flexGridBoilerPlates
        If Clipboard.ContainsData(DataFormats.Rtf) Then
            Dim rtb As New RichTextBox
            rtb.Rtf = Clipboard.GetData(DataFormats.Rtf).ToString
            ' Removes \cellx followed by four digits, and any remaining \cell words, so table
            ' cells no longer split the text.
            rtb.Rtf = Regex.Replace(rtb.Rtf, "\\cellx\d{4}|\\cell", "")
            Dim arrays As String() = rtb.Text.Split("|")
            Dim index As Integer = 0

            For Each line As String In arrays
                ' Each boilerplate after the first starts with the line break written after its
                ' "|". That character is skipped. Under Mono the rich text also ends each one with
                ' line breaks of its own, which are left out.
                If line.StartsWith(vbLf) Then
                    ' index is where this piece starts in the box's text; each piece adds its
                    ' length plus 1 for the |. Example: the text A|\nB gives the pieces A and \nB.
                    ' The first selects (0,1) and index becomes 2; the second skips its line break
                    ' and selects (3,1), which is B.
                    rtb.Select(index + 1, line.Substring(1).TrimEnd(CChar(vbLf)).Length)
                Else
                    rtb.Select(index, line.TrimEnd(CChar(vbLf)).Length)
                End If
                index += (line.Length + 1)
                ' The id written here is provisional; updateBoilerPlates renumbers all rows.
                flex.AddItem(flex.Rows.Count.ToString & "|" & rtb.SelectedText & "|" & rtb.SelectedRtf, flex.Rows.Count - 1)

            Next

            updateBoilerPlates()
            rtb.Dispose()

        End If

    End Sub
    ''' <summary>
    ''' Parses text in the CopyListToClipboard format: lines are split on CR or LF and fields on
    ''' tabs, dropping empty parts in both cases. A line with at least three fields becomes an entry
    ''' with the doc id from field 1, the link from field 2, and the next free id. Example:
    ''' 3&lt;tab&gt;Spec&lt;tab&gt;C:\a.pdf appends Spec with that link, while a line with an empty
    ''' doc id keeps only two fields and is skipped.
    ''' </summary>
    Private Sub AppendListFromClipboardToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AppendListFromClipboardToolStripMenuItem.Click
        If Clipboard.ContainsData(DataFormats.Text) Then
            Dim copiedString As String = Clipboard.GetData(DataFormats.StringFormat).ToString
            Dim lineArray As String() = copiedString.Split(New [Char]() {ChrW(10), ChrW(13)}, _
                                                            StringSplitOptions.RemoveEmptyEntries)
            Dim wordArray As String()
            Dim listEntry As Torrelio.QuestTool.Assessment.DocumentList.DocumentListEntry
            For Each line As String In lineArray
                wordArray = line.Split(New [Char]() {ChrW(9)}, _
                                                            StringSplitOptions.RemoveEmptyEntries)
                If wordArray.Length >= 3 Then
                    listEntry = New Torrelio.QuestTool.Assessment.DocumentList.DocumentListEntry
                    listEntry.DocId = wordArray.GetValue(1).ToString
                    listEntry.Id = DocumentList.Count + 1
                    listEntry.IsRelativeLink = False
                    listEntry.Link = wordArray.GetValue(2).ToString
                    DocumentList.Add(listEntry)
                End If
            Next
            ' Only the grid is refreshed here; documentListChanged is not raised by this handler.
            loadDocumentList(False)

        End If

    End Sub


End Class
End Namespace
