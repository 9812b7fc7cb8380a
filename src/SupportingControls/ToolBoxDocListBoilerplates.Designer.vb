Imports Torrelio.QuestTool.SupportingControls.Constants

Namespace SupportingControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolBoxDocListBoilerPlates
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ToolBoxDocListBoilerPlates))
        Me.toolStripBoilerPlates = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButtonBoilerPlates = New System.Windows.Forms.ToolStripDropDownButton()
        Me.DeleteListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToClipboardStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadFromClipboardStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorBPLocOfFile = New System.Windows.Forms.ToolStripSeparator()
        Me.LocationOfFileToolStripMenuItemForBP = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripDocList = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButtonDocList = New System.Windows.Forms.ToolStripDropDownButton()
        Me.DeleteListToolStripMenuItemDL = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyListToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AppendListFromClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportListToolStripMenuItemDL = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportListToolStripMenuItemDL = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorDLRepairBrokenLinks = New System.Windows.Forms.ToolStripSeparator()
        Me.RepairBrokenLinksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemCheckDocLinks = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.spacerLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.progressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.statusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusLabelSecond = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlEmulateSplitScreen = New System.Windows.Forms.Panel()
        Me.flexGridBoilerPlates = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.flexGridDocList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlHack = New System.Windows.Forms.Panel()
        Me.pnlHackBP = New System.Windows.Forms.Panel()
        Me.fixMenuButton = New Torrelio.QuestTool.SupportingControls.FixMenuButton()
        Me.tmrMoveIt = New System.Windows.Forms.Timer(Me.components)
        Me.MainSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.toolStripBoilerPlates.SuspendLayout()
        Me.toolStripDocList.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.flexGridBoilerPlates, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flexGridDocList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHack.SuspendLayout()
        Me.pnlHackBP.SuspendLayout()
        CType(Me.MainSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainSplitContainer.Panel1.SuspendLayout()
        Me.MainSplitContainer.Panel2.SuspendLayout()
        Me.MainSplitContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolStripBoilerPlates
        '
        Me.toolStripBoilerPlates.CanOverflow = False
        Me.toolStripBoilerPlates.Dock = System.Windows.Forms.DockStyle.None
        Me.toolStripBoilerPlates.GripMargin = New System.Windows.Forms.Padding(10)
        Me.toolStripBoilerPlates.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolStripBoilerPlates.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolStripBoilerPlates.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButtonBoilerPlates})
        Me.toolStripBoilerPlates.Location = New System.Drawing.Point(4, 0)
        Me.toolStripBoilerPlates.Margin = New System.Windows.Forms.Padding(4, 4, 0, 0)
        Me.toolStripBoilerPlates.Name = "toolStripBoilerPlates"
        Me.toolStripBoilerPlates.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.toolStripBoilerPlates.Size = New System.Drawing.Size(119, 32)
        Me.toolStripBoilerPlates.TabIndex = 11
        Me.toolStripBoilerPlates.Text = "ToolStrip1"
        '
        'ToolStripDropDownButtonBoilerPlates
        '
        Me.ToolStripDropDownButtonBoilerPlates.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButtonBoilerPlates.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteListToolStripMenuItem, Me.ToolStripSeparator1, Me.ImportListToolStripMenuItem, Me.ExportListToolStripMenuItem, Me.ToolStripSeparator3, Me.CopyToClipboardStripMenuItem, Me.LoadFromClipboardStripMenuItem, Me.ToolStripSeparatorBPLocOfFile, Me.LocationOfFileToolStripMenuItemForBP})
        Me.ToolStripDropDownButtonBoilerPlates.Image = CType(resources.GetObject("ToolStripDropDownButtonBoilerPlates.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonBoilerPlates.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonBoilerPlates.Name = "ToolStripDropDownButtonBoilerPlates"
        Me.ToolStripDropDownButtonBoilerPlates.Size = New System.Drawing.Size(115, 29)
        Me.ToolStripDropDownButtonBoilerPlates.Text = "BoilerPlates"
        '
        'DeleteListToolStripMenuItem
        '
        Me.DeleteListToolStripMenuItem.Name = "DeleteListToolStripMenuItem"
        Me.DeleteListToolStripMenuItem.Size = New System.Drawing.Size(281, 30)
        Me.DeleteListToolStripMenuItem.Text = "Delete List ..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(278, 6)
        '
        'ImportListToolStripMenuItem
        '
        Me.ImportListToolStripMenuItem.Name = "ImportListToolStripMenuItem"
        Me.ImportListToolStripMenuItem.Size = New System.Drawing.Size(281, 30)
        Me.ImportListToolStripMenuItem.Text = "Import List ..."
        '
        'ExportListToolStripMenuItem
        '
        Me.ExportListToolStripMenuItem.Name = "ExportListToolStripMenuItem"
        Me.ExportListToolStripMenuItem.Size = New System.Drawing.Size(281, 30)
        Me.ExportListToolStripMenuItem.Text = "Export List ..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(278, 6)
        '
        'CopyToClipboardStripMenuItem
        '
        Me.CopyToClipboardStripMenuItem.Name = "CopyToClipboardStripMenuItem"
        Me.CopyToClipboardStripMenuItem.Size = New System.Drawing.Size(281, 30)
        Me.CopyToClipboardStripMenuItem.Text = "Copy List to Clipboard"
        '
        'LoadFromClipboardStripMenuItem
        '
        Me.LoadFromClipboardStripMenuItem.Name = "LoadFromClipboardStripMenuItem"
        Me.LoadFromClipboardStripMenuItem.Size = New System.Drawing.Size(281, 30)
        Me.LoadFromClipboardStripMenuItem.Text = "Load List from Clipboard"
        '
        'ToolStripSeparatorBPLocOfFile
        '
        Me.ToolStripSeparatorBPLocOfFile.Name = "ToolStripSeparatorBPLocOfFile"
        Me.ToolStripSeparatorBPLocOfFile.Size = New System.Drawing.Size(278, 6)
        Me.ToolStripSeparatorBPLocOfFile.Visible = False
        '
        'LocationOfFileToolStripMenuItemForBP
        '
        Me.LocationOfFileToolStripMenuItemForBP.Name = "LocationOfFileToolStripMenuItemForBP"
        Me.LocationOfFileToolStripMenuItemForBP.Size = New System.Drawing.Size(281, 30)
        Me.LocationOfFileToolStripMenuItemForBP.Text = "Location of File ..."
        Me.LocationOfFileToolStripMenuItemForBP.Visible = False
        '
        'toolStripDocList
        '
        Me.toolStripDocList.CanOverflow = False
        Me.toolStripDocList.Dock = System.Windows.Forms.DockStyle.None
        Me.toolStripDocList.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolStripDocList.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolStripDocList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButtonDocList})
        Me.toolStripDocList.Location = New System.Drawing.Point(4, 0)
        Me.toolStripDocList.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.toolStripDocList.Name = "toolStripDocList"
        Me.toolStripDocList.Padding = New System.Windows.Forms.Padding(0)
        Me.toolStripDocList.Size = New System.Drawing.Size(172, 32)
        Me.toolStripDocList.TabIndex = 13
        Me.toolStripDocList.Text = "ToolStrip1"
        '
        'ToolStripDropDownButtonDocList
        '
        Me.ToolStripDropDownButtonDocList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButtonDocList.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteListToolStripMenuItemDL, Me.ToolStripSeparator2, Me.CopyListToClipboardToolStripMenuItem, Me.AppendListFromClipboardToolStripMenuItem, Me.ToolStripSeparator4, Me.ImportListToolStripMenuItemDL, Me.ExportListToolStripMenuItemDL, Me.ToolStripSeparatorDLRepairBrokenLinks, Me.RepairBrokenLinksToolStripMenuItem, Me.ToolStripMenuItemCheckDocLinks})
        Me.ToolStripDropDownButtonDocList.Image = CType(resources.GetObject("ToolStripDropDownButtonDocList.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonDocList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonDocList.Name = "ToolStripDropDownButtonDocList"
        Me.ToolStripDropDownButtonDocList.Size = New System.Drawing.Size(139, 29)
        Me.ToolStripDropDownButtonDocList.Text = "Document List"
        '
        'DeleteListToolStripMenuItemDL
        '
        Me.DeleteListToolStripMenuItemDL.Name = "DeleteListToolStripMenuItemDL"
        Me.DeleteListToolStripMenuItemDL.Size = New System.Drawing.Size(303, 30)
        Me.DeleteListToolStripMenuItemDL.Text = "Delete List ..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(300, 6)
        '
        'CopyListToClipboardToolStripMenuItem
        '
        Me.CopyListToClipboardToolStripMenuItem.Name = "CopyListToClipboardToolStripMenuItem"
        Me.CopyListToClipboardToolStripMenuItem.Size = New System.Drawing.Size(303, 30)
        Me.CopyListToClipboardToolStripMenuItem.Text = "Copy List to clipboard"
        '
        'AppendListFromClipboardToolStripMenuItem
        '
        Me.AppendListFromClipboardToolStripMenuItem.Name = "AppendListFromClipboardToolStripMenuItem"
        Me.AppendListFromClipboardToolStripMenuItem.Size = New System.Drawing.Size(303, 30)
        Me.AppendListFromClipboardToolStripMenuItem.Text = "Append List from clipboard"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(300, 6)
        '
        'ImportListToolStripMenuItemDL
        '
        Me.ImportListToolStripMenuItemDL.Name = "ImportListToolStripMenuItemDL"
        Me.ImportListToolStripMenuItemDL.Size = New System.Drawing.Size(303, 30)
        Me.ImportListToolStripMenuItemDL.Text = "Import List ..."
        '
        'ExportListToolStripMenuItemDL
        '
        Me.ExportListToolStripMenuItemDL.Name = "ExportListToolStripMenuItemDL"
        Me.ExportListToolStripMenuItemDL.Size = New System.Drawing.Size(303, 30)
        Me.ExportListToolStripMenuItemDL.Text = "Export List ..."
        '
        'ToolStripSeparatorDLRepairBrokenLinks
        '
        Me.ToolStripSeparatorDLRepairBrokenLinks.Name = "ToolStripSeparatorDLRepairBrokenLinks"
        Me.ToolStripSeparatorDLRepairBrokenLinks.Size = New System.Drawing.Size(300, 6)
        '
        'RepairBrokenLinksToolStripMenuItem
        '
        Me.RepairBrokenLinksToolStripMenuItem.Name = "RepairBrokenLinksToolStripMenuItem"
        Me.RepairBrokenLinksToolStripMenuItem.Size = New System.Drawing.Size(303, 30)
        Me.RepairBrokenLinksToolStripMenuItem.Text = "Repair broken Links ..."
        '
        'ToolStripMenuItemCheckDocLinks
        '
        Me.ToolStripMenuItemCheckDocLinks.Checked = True
        Me.ToolStripMenuItemCheckDocLinks.CheckOnClick = True
        Me.ToolStripMenuItemCheckDocLinks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItemCheckDocLinks.Name = "ToolStripMenuItemCheckDocLinks"
        Me.ToolStripMenuItemCheckDocLinks.Size = New System.Drawing.Size(303, 30)
        Me.ToolStripMenuItemCheckDocLinks.Text = "Check DocLinks"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.spacerLabel, Me.progressBar, Me.statusLabel, Me.statusLabelSecond})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 570)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(2, 0, 21, 0)
        Me.StatusStrip1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusStrip1.Size = New System.Drawing.Size(339, 30)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 39
        Me.StatusStrip1.Text = "statusStrip"
        '
        'spacerLabel
        '
        Me.spacerLabel.AutoSize = False
        Me.spacerLabel.Name = "spacerLabel"
        Me.spacerLabel.Size = New System.Drawing.Size(12, 25)
        '
        'progressBar
        '
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(90, 24)
        Me.progressBar.Visible = False
        '
        'statusLabel
        '
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(0, 25)
        '
        'statusLabelSecond
        '
        Me.statusLabelSecond.Name = "statusLabelSecond"
        Me.statusLabelSecond.Size = New System.Drawing.Size(0, 25)
        '
        'pnlEmulateSplitScreen
        '
        Me.pnlEmulateSplitScreen.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.pnlEmulateSplitScreen.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlEmulateSplitScreen.Location = New System.Drawing.Point(0, 0)
        Me.pnlEmulateSplitScreen.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlEmulateSplitScreen.Name = "pnlEmulateSplitScreen"
        Me.pnlEmulateSplitScreen.Size = New System.Drawing.Size(6, 570)
        Me.pnlEmulateSplitScreen.TabIndex = 40
        '
        'flexGridBoilerPlates
        '
        Me.flexGridBoilerPlates.AllowAddNew = True
        Me.flexGridBoilerPlates.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Rows
        Me.flexGridBoilerPlates.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flexGridBoilerPlates.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.flexGridBoilerPlates.ColumnInfo = "3,1,0,0,0,85,Columns:0{Width:25;Name:""id"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:150" & _
    ";Name:""text"";Style:""ImageAlign:RightCenter;"";StyleFixed:""ImageAlign:RightCenter;"";}" & _
    "" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Name:""rtf"";Visible:False;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.flexGridBoilerPlates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexGridBoilerPlates.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.flexGridBoilerPlates.ExtendLastCol = True
        Me.flexGridBoilerPlates.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.flexGridBoilerPlates.Location = New System.Drawing.Point(0, 39)
        Me.flexGridBoilerPlates.Margin = New System.Windows.Forms.Padding(4)
        Me.flexGridBoilerPlates.Name = "flexGridBoilerPlates"
        Me.flexGridBoilerPlates.Rows.Count = 1
        Me.flexGridBoilerPlates.Rows.DefaultSize = 25
        Me.flexGridBoilerPlates.Rows.Fixed = 0
        Me.flexGridBoilerPlates.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.flexGridBoilerPlates.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.flexGridBoilerPlates.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.flexGridBoilerPlates.Size = New System.Drawing.Size(333, 246)
        Me.flexGridBoilerPlates.StyleInfo = resources.GetString("flexGridBoilerPlates.StyleInfo")
        Me.flexGridBoilerPlates.TabIndex = 12
        '
        'flexGridDocList
        '
        Me.flexGridDocList.AllowAddNew = True
        Me.flexGridDocList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Rows
        Me.flexGridDocList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flexGridDocList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.flexGridDocList.ColumnInfo = resources.GetString("flexGridDocList.ColumnInfo")
        Me.flexGridDocList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexGridDocList.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.flexGridDocList.ExtendLastCol = True
        Me.flexGridDocList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.flexGridDocList.Location = New System.Drawing.Point(0, 39)
        Me.flexGridDocList.Margin = New System.Windows.Forms.Padding(4)
        Me.flexGridDocList.Name = "flexGridDocList"
        Me.flexGridDocList.Rows.Count = 1
        Me.flexGridDocList.Rows.DefaultSize = 25
        Me.flexGridDocList.Rows.Fixed = 0
        Me.flexGridDocList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.flexGridDocList.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.flexGridDocList.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.flexGridDocList.Size = New System.Drawing.Size(333, 238)
        Me.flexGridDocList.StyleInfo = resources.GetString("flexGridDocList.StyleInfo")
        Me.flexGridDocList.TabIndex = 14
        '
        'pnlHack
        '
        Me.pnlHack.BackColor = System.Drawing.Color.Transparent
        Me.pnlHack.Controls.Add(Me.toolStripDocList)
        Me.pnlHack.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHack.Location = New System.Drawing.Point(0, 0)
        Me.pnlHack.Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.pnlHack.Name = "pnlHack"
        Me.pnlHack.Size = New System.Drawing.Size(333, 39)
        Me.pnlHack.TabIndex = 16
        '
        'pnlHackBP
        '
        Me.pnlHackBP.BackColor = System.Drawing.Color.Transparent
        Me.pnlHackBP.Controls.Add(Me.fixMenuButton)
        Me.pnlHackBP.Controls.Add(Me.toolStripBoilerPlates)
        Me.pnlHackBP.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHackBP.Location = New System.Drawing.Point(0, 0)
        Me.pnlHackBP.Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.pnlHackBP.Name = "pnlHackBP"
        Me.pnlHackBP.Size = New System.Drawing.Size(333, 39)
        Me.pnlHackBP.TabIndex = 17
        '
        'fixMenuButton
        '
        Me.fixMenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fixMenuButton.BackColor = System.Drawing.SystemColors.Control
        Me.fixMenuButton.BackgroundImage = CType(resources.GetObject("fixMenuButton.BackgroundImage"), System.Drawing.Image)
        Me.fixMenuButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.fixMenuButton.Location = New System.Drawing.Point(304, 9)
        Me.fixMenuButton.Margin = New System.Windows.Forms.Padding(4, 9, 4, 4)
        Me.fixMenuButton.MyBackColor = System.Drawing.SystemColors.Control
        Me.fixMenuButton.Name = "fixMenuButton"
        Me.fixMenuButton.Size = New System.Drawing.Size(24, 24)
        Me.fixMenuButton.State = Torrelio.QuestTool.SupportingControls.FixMenuButton.States.Unfixed
        Me.fixMenuButton.TabIndex = 15
        '
        'tmrMoveIt
        '
        Me.tmrMoveIt.Interval = 20
        '
        'MainSplitContainer
        '
        Me.MainSplitContainer.BackColor = System.Drawing.Color.Transparent
        Me.MainSplitContainer.BackgroundImage = CType(resources.GetObject("MainSplitContainer.BackgroundImage"), System.Drawing.Image)
        Me.MainSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainSplitContainer.Location = New System.Drawing.Point(6, 0)
        Me.MainSplitContainer.Margin = New System.Windows.Forms.Padding(4)
        Me.MainSplitContainer.Name = "MainSplitContainer"
        Me.MainSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'MainSplitContainer.Panel1
        '
        Me.MainSplitContainer.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.MainSplitContainer.Panel1.Controls.Add(Me.flexGridBoilerPlates)
        Me.MainSplitContainer.Panel1.Controls.Add(Me.pnlHackBP)
        '
        'MainSplitContainer.Panel2
        '
        Me.MainSplitContainer.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.MainSplitContainer.Panel2.Controls.Add(Me.flexGridDocList)
        Me.MainSplitContainer.Panel2.Controls.Add(Me.pnlHack)
        Me.MainSplitContainer.Size = New System.Drawing.Size(333, 570)
        Me.MainSplitContainer.SplitterDistance = 285
        Me.MainSplitContainer.SplitterWidth = 8
        Me.MainSplitContainer.TabIndex = 42
        Me.MainSplitContainer.TabStop = False
        '
        'ToolBoxDocListBoilerPlates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.MainSplitContainer)
        Me.Controls.Add(Me.pnlEmulateSplitScreen)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(225, 0)
        Me.Name = "ToolBoxDocListBoilerPlates"
        Me.Size = New System.Drawing.Size(339, 600)
        Me.toolStripBoilerPlates.ResumeLayout(False)
        Me.toolStripBoilerPlates.PerformLayout()
        Me.toolStripDocList.ResumeLayout(False)
        Me.toolStripDocList.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.flexGridBoilerPlates, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flexGridDocList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHack.ResumeLayout(False)
        Me.pnlHack.PerformLayout()
        Me.pnlHackBP.ResumeLayout(False)
        Me.pnlHackBP.PerformLayout()
        Me.MainSplitContainer.Panel1.ResumeLayout(False)
        Me.MainSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.MainSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainSplitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents toolStripBoilerPlates As ToolStrip
    Friend WithEvents ToolStripDropDownButtonBoilerPlates As ToolStripDropDownButton
    Friend WithEvents DeleteListToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ImportListToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportListToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorBPLocOfFile As ToolStripSeparator
    Friend WithEvents LocationOfFileToolStripMenuItemForBP As ToolStripMenuItem
    Friend WithEvents toolStripDocList As ToolStrip
    Friend WithEvents ToolStripDropDownButtonDocList As ToolStripDropDownButton
    Friend WithEvents DeleteListToolStripMenuItemDL As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ImportListToolStripMenuItemDL As ToolStripMenuItem
    Friend WithEvents ExportListToolStripMenuItemDL As ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorDLRepairBrokenLinks As ToolStripSeparator
    Friend WithEvents RepairBrokenLinksToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCheckDocLinks As ToolStripMenuItem
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents spacerLabel As ToolStripStatusLabel
    Friend WithEvents progressBar As ToolStripProgressBar
    Friend WithEvents statusLabel As ToolStripStatusLabel
    Friend WithEvents statusLabelSecond As ToolStripStatusLabel
    Friend WithEvents pnlEmulateSplitScreen As Panel
    Friend WithEvents tmrMoveIt As Timer
    Friend WithEvents fixMenuButton As FixMenuButton
    Friend WithEvents pnlHack As Panel
    Friend WithEvents pnlHackBP As System.Windows.Forms.Panel
    Friend WithEvents CopyListToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents flexGridBoilerPlates As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents flexGridDocList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents CopyToClipboardStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LoadFromClipboardStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AppendListFromClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace
