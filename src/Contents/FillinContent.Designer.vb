Imports C1.Win.C1Command
Imports C1.Win.C1Ribbon
Imports Torrelio.QuestTool.SupportingControls

Namespace Contents
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FillinContent
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FillinContent))
        Me.SplitContainerForFillIn = New System.Windows.Forms.SplitContainer()
        Me.btnSplitContainerHelper = New System.Windows.Forms.Button()
        Me.ScrollbarInfoNotesPane = New System.Windows.Forms.VScrollBar()
        Me.PicInfoNotesPane = New System.Windows.Forms.PictureBox()
        Me.ScrollBarInfoNotesPaneSecond = New System.Windows.Forms.VScrollBar()
        Me.PicInfoNotesPaneSecond = New System.Windows.Forms.PictureBox()
        Me.pnlFillin = New System.Windows.Forms.Panel()
        Me.ScrollBarPurposeField = New System.Windows.Forms.VScrollBar()
        Me.PicProcessPurpose = New System.Windows.Forms.PictureBox()
        Me.pnlEmulateSplitScreen = New System.Windows.Forms.Panel()
        Me.lblDemoVersionFillIn = New System.Windows.Forms.Label()
        Me.PicFillIn = New System.Windows.Forms.PictureBox()
        Me.pnlExpandFillIn = New System.Windows.Forms.Panel()
        Me.picBoxExpandFillIn = New System.Windows.Forms.PictureBox()
        Me.btnExpandPicFillIn = New System.Windows.Forms.Button()
        Me.PicPurposeField = New System.Windows.Forms.PictureBox()
        Me.PicProcessName = New System.Windows.Forms.PictureBox()
        Me.CheckBoxNotRateable = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNotApplicable = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNotClear = New System.Windows.Forms.CheckBox()
        Me.TabNavigation = New System.Windows.Forms.TabControl()
        Me.TabNavigationAll = New System.Windows.Forms.TabPage()
        Me.FlexGridAllFillin = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.TabNavigationSorted = New System.Windows.Forms.TabPage()
        Me.FlexGridCategoryFillin = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlSortedHeader = New System.Windows.Forms.Panel()
        Me.CmbHierarchiesFillin = New System.Windows.Forms.ComboBox()
        Me.LblSortedByFillin = New System.Windows.Forms.Label()
        Me.TabNavigationGQ = New System.Windows.Forms.TabPage()
        Me.FlexGridGQFillin = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.PanelNavigationBtns = New System.Windows.Forms.Panel()
        Me.BtnFirst = New System.Windows.Forms.Button()
        Me.BtnLast = New System.Windows.Forms.Button()
        Me.BtnBack = New System.Windows.Forms.Button()
        Me.BtnForeward = New System.Windows.Forms.Button()
        Me.splitContainerFillin = New System.Windows.Forms.SplitContainer()
        Me.picBoxButtonToolBox = New Torrelio.QuestTool.SupportingControls.PicBoxButton()
        CType(Me.SplitContainerForFillIn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerForFillIn.Panel1.SuspendLayout()
        Me.SplitContainerForFillIn.Panel2.SuspendLayout()
        Me.SplitContainerForFillIn.SuspendLayout()
        CType(Me.PicInfoNotesPane, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicInfoNotesPaneSecond, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFillin.SuspendLayout()
        CType(Me.PicProcessPurpose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicFillIn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExpandFillIn.SuspendLayout()
        CType(Me.picBoxExpandFillIn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicPurposeField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicProcessName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabNavigation.SuspendLayout()
        Me.TabNavigationAll.SuspendLayout()
        CType(Me.FlexGridAllFillin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabNavigationSorted.SuspendLayout()
        CType(Me.FlexGridCategoryFillin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSortedHeader.SuspendLayout()
        Me.TabNavigationGQ.SuspendLayout()
        CType(Me.FlexGridGQFillin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelNavigationBtns.SuspendLayout()
        CType(Me.splitContainerFillin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitContainerFillin.Panel1.SuspendLayout()
        Me.splitContainerFillin.Panel2.SuspendLayout()
        Me.splitContainerFillin.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainerForFillIn
        '
        Me.SplitContainerForFillIn.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.SplitContainerForFillIn, "SplitContainerForFillIn")
        Me.SplitContainerForFillIn.Name = "SplitContainerForFillIn"
        '
        'SplitContainerForFillIn.Panel1
        '
        Me.SplitContainerForFillIn.Panel1.Controls.Add(Me.btnSplitContainerHelper)
        Me.SplitContainerForFillIn.Panel1.Controls.Add(Me.ScrollbarInfoNotesPane)
        Me.SplitContainerForFillIn.Panel1.Controls.Add(Me.PicInfoNotesPane)
        '
        'SplitContainerForFillIn.Panel2
        '
        Me.SplitContainerForFillIn.Panel2.Controls.Add(Me.ScrollBarInfoNotesPaneSecond)
        Me.SplitContainerForFillIn.Panel2.Controls.Add(Me.PicInfoNotesPaneSecond)
        Me.SplitContainerForFillIn.TabStop = False
        '
        'btnSplitContainerHelper
        '
        resources.ApplyResources(Me.btnSplitContainerHelper, "btnSplitContainerHelper")
        Me.btnSplitContainerHelper.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.btnSplitContainerHelper.Name = "btnSplitContainerHelper"
        Me.btnSplitContainerHelper.TabStop = False
        Me.btnSplitContainerHelper.UseVisualStyleBackColor = True
        '
        'ScrollbarInfoNotesPane
        '
        resources.ApplyResources(Me.ScrollbarInfoNotesPane, "ScrollbarInfoNotesPane")
        Me.ScrollbarInfoNotesPane.Name = "ScrollbarInfoNotesPane"
        Me.ScrollbarInfoNotesPane.SmallChange = 10
        '
        'PicInfoNotesPane
        '
        resources.ApplyResources(Me.PicInfoNotesPane, "PicInfoNotesPane")
        Me.PicInfoNotesPane.BackColor = System.Drawing.Color.Beige
        Me.PicInfoNotesPane.Name = "PicInfoNotesPane"
        Me.PicInfoNotesPane.TabStop = False
        '
        'ScrollBarInfoNotesPaneSecond
        '
        resources.ApplyResources(Me.ScrollBarInfoNotesPaneSecond, "ScrollBarInfoNotesPaneSecond")
        Me.ScrollBarInfoNotesPaneSecond.Name = "ScrollBarInfoNotesPaneSecond"
        Me.ScrollBarInfoNotesPaneSecond.SmallChange = 10
        '
        'PicInfoNotesPaneSecond
        '
        resources.ApplyResources(Me.PicInfoNotesPaneSecond, "PicInfoNotesPaneSecond")
        Me.PicInfoNotesPaneSecond.BackColor = System.Drawing.Color.Beige
        Me.PicInfoNotesPaneSecond.Name = "PicInfoNotesPaneSecond"
        Me.PicInfoNotesPaneSecond.TabStop = False
        '
        'pnlFillin
        '
        Me.pnlFillin.BackColor = System.Drawing.Color.Transparent
        Me.pnlFillin.Controls.Add(Me.ScrollBarPurposeField)
        Me.pnlFillin.Controls.Add(Me.PicProcessPurpose)
        Me.pnlFillin.Controls.Add(Me.pnlEmulateSplitScreen)
        Me.pnlFillin.Controls.Add(Me.SplitContainerForFillIn)
        Me.pnlFillin.Controls.Add(Me.lblDemoVersionFillIn)
        Me.pnlFillin.Controls.Add(Me.PicFillIn)
        Me.pnlFillin.Controls.Add(Me.pnlExpandFillIn)
        Me.pnlFillin.Controls.Add(Me.btnExpandPicFillIn)
        Me.pnlFillin.Controls.Add(Me.PicPurposeField)
        Me.pnlFillin.Controls.Add(Me.PicProcessName)
        Me.pnlFillin.Controls.Add(Me.CheckBoxNotRateable)
        Me.pnlFillin.Controls.Add(Me.CheckBoxNotApplicable)
        Me.pnlFillin.Controls.Add(Me.CheckBoxNotClear)
        Me.pnlFillin.Controls.Add(Me.TabNavigation)
        Me.pnlFillin.Controls.Add(Me.PanelNavigationBtns)
        resources.ApplyResources(Me.pnlFillin, "pnlFillin")
        Me.pnlFillin.Name = "pnlFillin"
        '
        'ScrollBarPurposeField
        '
        resources.ApplyResources(Me.ScrollBarPurposeField, "ScrollBarPurposeField")
        Me.ScrollBarPurposeField.Name = "ScrollBarPurposeField"
        '
        'PicProcessPurpose
        '
        Me.PicProcessPurpose.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.PicProcessPurpose, "PicProcessPurpose")
        Me.PicProcessPurpose.Name = "PicProcessPurpose"
        Me.PicProcessPurpose.TabStop = False
        '
        'pnlEmulateSplitScreen
        '
        resources.ApplyResources(Me.pnlEmulateSplitScreen, "pnlEmulateSplitScreen")
        Me.pnlEmulateSplitScreen.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.pnlEmulateSplitScreen.Name = "pnlEmulateSplitScreen"
        '
        'lblDemoVersionFillIn
        '
        resources.ApplyResources(Me.lblDemoVersionFillIn, "lblDemoVersionFillIn")
        Me.lblDemoVersionFillIn.BackColor = System.Drawing.Color.Transparent
        Me.lblDemoVersionFillIn.ForeColor = System.Drawing.Color.DarkRed
        Me.lblDemoVersionFillIn.Name = "lblDemoVersionFillIn"
        '
        'PicFillIn
        '
        resources.ApplyResources(Me.PicFillIn, "PicFillIn")
        Me.PicFillIn.BackColor = System.Drawing.Color.Beige
        Me.PicFillIn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicFillIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicFillIn.Name = "PicFillIn"
        Me.PicFillIn.TabStop = False
        '
        'pnlExpandFillIn
        '
        resources.ApplyResources(Me.pnlExpandFillIn, "pnlExpandFillIn")
        Me.pnlExpandFillIn.Controls.Add(Me.picBoxExpandFillIn)
        Me.pnlExpandFillIn.Name = "pnlExpandFillIn"
        '
        'picBoxExpandFillIn
        '
        resources.ApplyResources(Me.picBoxExpandFillIn, "picBoxExpandFillIn")
        Me.picBoxExpandFillIn.BackColor = System.Drawing.SystemColors.Control
        Me.picBoxExpandFillIn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picBoxExpandFillIn.Name = "picBoxExpandFillIn"
        Me.picBoxExpandFillIn.TabStop = False
        '
        'btnExpandPicFillIn
        '
        resources.ApplyResources(Me.btnExpandPicFillIn, "btnExpandPicFillIn")
        Me.btnExpandPicFillIn.Name = "btnExpandPicFillIn"
        Me.btnExpandPicFillIn.UseVisualStyleBackColor = True
        '
        'PicPurposeField
        '
        Me.PicPurposeField.BackColor = System.Drawing.Color.Beige
        Me.PicPurposeField.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.PicPurposeField, "PicPurposeField")
        Me.PicPurposeField.Name = "PicPurposeField"
        Me.PicPurposeField.TabStop = False
        '
        'PicProcessName
        '
        Me.PicProcessName.BackColor = System.Drawing.Color.Beige
        Me.PicProcessName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.PicProcessName, "PicProcessName")
        Me.PicProcessName.Name = "PicProcessName"
        Me.PicProcessName.TabStop = False
        '
        'CheckBoxNotRateable
        '
        resources.ApplyResources(Me.CheckBoxNotRateable, "CheckBoxNotRateable")
        Me.CheckBoxNotRateable.Name = "CheckBoxNotRateable"
        Me.CheckBoxNotRateable.UseVisualStyleBackColor = True
        '
        'CheckBoxNotApplicable
        '
        resources.ApplyResources(Me.CheckBoxNotApplicable, "CheckBoxNotApplicable")
        Me.CheckBoxNotApplicable.Name = "CheckBoxNotApplicable"
        Me.CheckBoxNotApplicable.UseVisualStyleBackColor = True
        '
        'CheckBoxNotClear
        '
        resources.ApplyResources(Me.CheckBoxNotClear, "CheckBoxNotClear")
        Me.CheckBoxNotClear.Name = "CheckBoxNotClear"
        Me.CheckBoxNotClear.UseVisualStyleBackColor = True
        '
        'TabNavigation
        '
        resources.ApplyResources(Me.TabNavigation, "TabNavigation")
        Me.TabNavigation.Controls.Add(Me.TabNavigationAll)
        Me.TabNavigation.Controls.Add(Me.TabNavigationSorted)
        Me.TabNavigation.Controls.Add(Me.TabNavigationGQ)
        Me.TabNavigation.Name = "TabNavigation"
        Me.TabNavigation.SelectedIndex = 0
        '
        'TabNavigationAll
        '
        Me.TabNavigationAll.Controls.Add(Me.FlexGridAllFillin)
        resources.ApplyResources(Me.TabNavigationAll, "TabNavigationAll")
        Me.TabNavigationAll.Name = "TabNavigationAll"
        Me.TabNavigationAll.UseVisualStyleBackColor = True
        '
        'FlexGridAllFillin
        '
        Me.FlexGridAllFillin.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.FlexGridAllFillin.AllowEditing = False
        Me.FlexGridAllFillin.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.FlexGridAllFillin.BackColor = System.Drawing.Color.Beige
        Me.FlexGridAllFillin.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        resources.ApplyResources(Me.FlexGridAllFillin, "FlexGridAllFillin")
        Me.FlexGridAllFillin.ExtendLastCol = True
        Me.FlexGridAllFillin.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.FlexGridAllFillin.Name = "FlexGridAllFillin"
        Me.FlexGridAllFillin.Rows.Count = 1
        Me.FlexGridAllFillin.Rows.DefaultSize = 20
        Me.FlexGridAllFillin.Rows.Fixed = 0
        Me.FlexGridAllFillin.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FlexGridAllFillin.StyleInfo = resources.GetString("FlexGridAllFillin.StyleInfo")
        '
        'TabNavigationSorted
        '
        Me.TabNavigationSorted.Controls.Add(Me.FlexGridCategoryFillin)
        Me.TabNavigationSorted.Controls.Add(Me.pnlSortedHeader)
        resources.ApplyResources(Me.TabNavigationSorted, "TabNavigationSorted")
        Me.TabNavigationSorted.Name = "TabNavigationSorted"
        Me.TabNavigationSorted.UseVisualStyleBackColor = True
        '
        'FlexGridCategoryFillin
        '
        Me.FlexGridCategoryFillin.AllowEditing = False
        Me.FlexGridCategoryFillin.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.FlexGridCategoryFillin.BackColor = System.Drawing.Color.Beige
        Me.FlexGridCategoryFillin.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        resources.ApplyResources(Me.FlexGridCategoryFillin, "FlexGridCategoryFillin")
        Me.FlexGridCategoryFillin.ExtendLastCol = True
        Me.FlexGridCategoryFillin.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.FlexGridCategoryFillin.Name = "FlexGridCategoryFillin"
        Me.FlexGridCategoryFillin.Rows.Count = 1
        Me.FlexGridCategoryFillin.Rows.DefaultSize = 19
        Me.FlexGridCategoryFillin.Rows.Fixed = 0
        Me.FlexGridCategoryFillin.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FlexGridCategoryFillin.StyleInfo = resources.GetString("FlexGridCategoryFillin.StyleInfo")
        '
        'pnlSortedHeader
        '
        resources.ApplyResources(Me.pnlSortedHeader, "pnlSortedHeader")
        Me.pnlSortedHeader.Controls.Add(Me.CmbHierarchiesFillin)
        Me.pnlSortedHeader.Controls.Add(Me.LblSortedByFillin)
        Me.pnlSortedHeader.Name = "pnlSortedHeader"
        '
        'CmbHierarchiesFillin
        '
        resources.ApplyResources(Me.CmbHierarchiesFillin, "CmbHierarchiesFillin")
        Me.CmbHierarchiesFillin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbHierarchiesFillin.FormattingEnabled = True
        Me.CmbHierarchiesFillin.Name = "CmbHierarchiesFillin"
        '
        'LblSortedByFillin
        '
        resources.ApplyResources(Me.LblSortedByFillin, "LblSortedByFillin")
        Me.LblSortedByFillin.Name = "LblSortedByFillin"
        '
        'TabNavigationGQ
        '
        Me.TabNavigationGQ.Controls.Add(Me.FlexGridGQFillin)
        resources.ApplyResources(Me.TabNavigationGQ, "TabNavigationGQ")
        Me.TabNavigationGQ.Name = "TabNavigationGQ"
        Me.TabNavigationGQ.UseVisualStyleBackColor = True
        '
        'FlexGridGQFillin
        '
        Me.FlexGridGQFillin.AllowEditing = False
        Me.FlexGridGQFillin.BackColor = System.Drawing.Color.Beige
        Me.FlexGridGQFillin.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        resources.ApplyResources(Me.FlexGridGQFillin, "FlexGridGQFillin")
        Me.FlexGridGQFillin.ExtendLastCol = True
        Me.FlexGridGQFillin.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.FlexGridGQFillin.Name = "FlexGridGQFillin"
        Me.FlexGridGQFillin.Rows.Count = 1
        Me.FlexGridGQFillin.Rows.DefaultSize = 19
        Me.FlexGridGQFillin.Rows.Fixed = 0
        Me.FlexGridGQFillin.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FlexGridGQFillin.StyleInfo = resources.GetString("FlexGridGQFillin.StyleInfo")
        '
        'PanelNavigationBtns
        '
        Me.PanelNavigationBtns.Controls.Add(Me.BtnFirst)
        Me.PanelNavigationBtns.Controls.Add(Me.BtnLast)
        Me.PanelNavigationBtns.Controls.Add(Me.BtnBack)
        Me.PanelNavigationBtns.Controls.Add(Me.BtnForeward)
        resources.ApplyResources(Me.PanelNavigationBtns, "PanelNavigationBtns")
        Me.PanelNavigationBtns.Name = "PanelNavigationBtns"
        '
        'BtnFirst
        '
        Me.BtnFirst.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.BtnFirst, "BtnFirst")
        Me.BtnFirst.Name = "BtnFirst"
        Me.BtnFirst.UseVisualStyleBackColor = False
        '
        'BtnLast
        '
        Me.BtnLast.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.BtnLast, "BtnLast")
        Me.BtnLast.Name = "BtnLast"
        Me.BtnLast.UseVisualStyleBackColor = False
        '
        'BtnBack
        '
        Me.BtnBack.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.BtnBack, "BtnBack")
        Me.BtnBack.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.BtnBack.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.UseVisualStyleBackColor = False
        '
        'BtnForeward
        '
        Me.BtnForeward.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.BtnForeward, "BtnForeward")
        Me.BtnForeward.Name = "BtnForeward"
        Me.BtnForeward.UseVisualStyleBackColor = False
        '
        'splitContainerFillin
        '
        Me.splitContainerFillin.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.splitContainerFillin, "splitContainerFillin")
        Me.splitContainerFillin.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitContainerFillin.Name = "splitContainerFillin"
        '
        'splitContainerFillin.Panel1
        '
        Me.splitContainerFillin.Panel1.Controls.Add(Me.pnlFillin)
        '
        'splitContainerFillin.Panel2
        '
        Me.splitContainerFillin.Panel2.Controls.Add(Me.picBoxButtonToolBox)
        Me.splitContainerFillin.TabStop = False
        '
        'picBoxButtonToolBox
        '
        Me.picBoxButtonToolBox.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.picBoxButtonToolBox, "picBoxButtonToolBox")
        Me.picBoxButtonToolBox.Name = "picBoxButtonToolBox"
        Me.picBoxButtonToolBox.PicVerticalText = "BPDL"
        '
        'FillinContent
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.splitContainerFillin)
        Me.Name = "FillinContent"
        Me.SplitContainerForFillIn.Panel1.ResumeLayout(False)
        Me.SplitContainerForFillIn.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerForFillIn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerForFillIn.ResumeLayout(False)
        CType(Me.PicInfoNotesPane, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicInfoNotesPaneSecond, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFillin.ResumeLayout(False)
        Me.pnlFillin.PerformLayout()
        CType(Me.PicProcessPurpose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicFillIn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExpandFillIn.ResumeLayout(False)
        CType(Me.picBoxExpandFillIn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicPurposeField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicProcessName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabNavigation.ResumeLayout(False)
        Me.TabNavigationAll.ResumeLayout(False)
        CType(Me.FlexGridAllFillin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabNavigationSorted.ResumeLayout(False)
        Me.TabNavigationSorted.PerformLayout()
        CType(Me.FlexGridCategoryFillin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSortedHeader.ResumeLayout(False)
        Me.pnlSortedHeader.PerformLayout()
        Me.TabNavigationGQ.ResumeLayout(False)
        CType(Me.FlexGridGQFillin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelNavigationBtns.ResumeLayout(False)
        Me.splitContainerFillin.Panel1.ResumeLayout(False)
        Me.splitContainerFillin.Panel2.ResumeLayout(False)
        CType(Me.splitContainerFillin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitContainerFillin.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlFillin As System.Windows.Forms.Panel
    Friend WithEvents ScrollBarPurposeField As System.Windows.Forms.VScrollBar
    Friend WithEvents PicProcessPurpose As System.Windows.Forms.PictureBox
    Friend WithEvents pnlEmulateSplitScreen As System.Windows.Forms.Panel
    Friend WithEvents SplitContainerForFillIn As System.Windows.Forms.SplitContainer
    Friend WithEvents btnSplitContainerHelper As System.Windows.Forms.Button
    Friend WithEvents ScrollbarInfoNotesPane As System.Windows.Forms.VScrollBar
    Friend WithEvents PicInfoNotesPane As System.Windows.Forms.PictureBox
    Friend WithEvents ScrollBarInfoNotesPaneSecond As System.Windows.Forms.VScrollBar
    Friend WithEvents PicInfoNotesPaneSecond As System.Windows.Forms.PictureBox
    Friend WithEvents lblDemoVersionFillIn As System.Windows.Forms.Label
    Friend WithEvents PicFillIn As System.Windows.Forms.PictureBox
    Friend WithEvents pnlExpandFillIn As System.Windows.Forms.Panel
    Friend WithEvents picBoxExpandFillIn As System.Windows.Forms.PictureBox
    Friend WithEvents btnExpandPicFillIn As System.Windows.Forms.Button
    Friend WithEvents PicPurposeField As System.Windows.Forms.PictureBox
    Friend WithEvents PicProcessName As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBoxNotRateable As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxNotApplicable As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxNotClear As System.Windows.Forms.CheckBox
    Friend WithEvents TabNavigation As System.Windows.Forms.TabControl
    Friend WithEvents TabNavigationAll As System.Windows.Forms.TabPage
    Friend WithEvents FlexGridAllFillin As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents TabNavigationSorted As System.Windows.Forms.TabPage
    Friend WithEvents FlexGridCategoryFillin As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents CmbHierarchiesFillin As System.Windows.Forms.ComboBox
    Friend WithEvents LblSortedByFillin As System.Windows.Forms.Label
    Friend WithEvents TabNavigationGQ As System.Windows.Forms.TabPage
    Friend WithEvents FlexGridGQFillin As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents PanelNavigationBtns As System.Windows.Forms.Panel
    Friend WithEvents BtnFirst As System.Windows.Forms.Button
    Friend WithEvents BtnLast As System.Windows.Forms.Button
    Friend WithEvents BtnBack As System.Windows.Forms.Button
    Friend WithEvents BtnForeward As System.Windows.Forms.Button
    Friend WithEvents splitContainerFillin As System.Windows.Forms.SplitContainer
    Friend WithEvents picBoxButtonToolBox As Torrelio.QuestTool.SupportingControls.PicBoxButton
    Friend WithEvents pnlSortedHeader As System.Windows.Forms.Panel

End Class
End Namespace
