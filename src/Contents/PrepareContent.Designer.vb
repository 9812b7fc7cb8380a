Namespace Contents
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrepareContent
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrepareContent))
        Me.pnlPrepare = New System.Windows.Forms.Panel()
        Me.tableLayoutPrepare = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.lblDemoVersionPrepare = New System.Windows.Forms.Label()
        Me.PicDescriptionPane = New System.Windows.Forms.PictureBox()
        Me.picDescription = New System.Windows.Forms.PictureBox()
        Me.ScrollBarPrepareWindow = New System.Windows.Forms.VScrollBar()
        Me.pnlSelectedBar = New System.Windows.Forms.Panel()
        Me.PicBarSelected = New System.Windows.Forms.PictureBox()
        Me.LblSelectedBarAll = New System.Windows.Forms.Label()
        Me.TabProcessChoice = New System.Windows.Forms.TabControl()
        Me.tabAll = New System.Windows.Forms.TabPage()
        Me.FlexGridAllPrepare = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tabSortedBy = New System.Windows.Forms.TabPage()
        Me.FlexGridCategoryPrepare = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlSortedHeader = New System.Windows.Forms.Panel()
        Me.CmbHierarchyLevels = New System.Windows.Forms.ComboBox()
        Me.LblSortedBy = New System.Windows.Forms.Label()
        Me.tabgq = New System.Windows.Forms.TabPage()
        Me.FlexGridGQPrepare = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlSelectedTexts = New System.Windows.Forms.Panel()
        Me.LblAmountNotSelected = New System.Windows.Forms.Label()
        Me.LblNotselectedBar = New System.Windows.Forms.Label()
        Me.LblAmountSelected = New System.Windows.Forms.Label()
        Me.LblSelected = New System.Windows.Forms.Label()
        Me.LblProcessesToAssess = New System.Windows.Forms.Label()
        Me.splitContainerPrepare = New System.Windows.Forms.SplitContainer()
        Me.pnlPrepare.SuspendLayout()
        Me.tableLayoutPrepare.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        CType(Me.PicDescriptionPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PicDescriptionPane.SuspendLayout()
        CType(Me.picDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSelectedBar.SuspendLayout()
        CType(Me.PicBarSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabProcessChoice.SuspendLayout()
        Me.tabAll.SuspendLayout()
        CType(Me.FlexGridAllPrepare, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSortedBy.SuspendLayout()
        CType(Me.FlexGridCategoryPrepare, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSortedHeader.SuspendLayout()
        Me.tabgq.SuspendLayout()
        CType(Me.FlexGridGQPrepare, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSelectedTexts.SuspendLayout()
        CType(Me.splitContainerPrepare, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitContainerPrepare.Panel1.SuspendLayout()
        Me.splitContainerPrepare.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPrepare
        '
        Me.pnlPrepare.BackColor = System.Drawing.Color.Transparent
        Me.pnlPrepare.Controls.Add(Me.tableLayoutPrepare)
        resources.ApplyResources(Me.pnlPrepare, "pnlPrepare")
        Me.pnlPrepare.Name = "pnlPrepare"
        '
        'tableLayoutPrepare
        '
        resources.ApplyResources(Me.tableLayoutPrepare, "tableLayoutPrepare")
        Me.tableLayoutPrepare.Controls.Add(Me.pnlContent, 1, 2)
        Me.tableLayoutPrepare.Controls.Add(Me.pnlSelectedBar, 1, 1)
        Me.tableLayoutPrepare.Controls.Add(Me.TabProcessChoice, 0, 2)
        Me.tableLayoutPrepare.Controls.Add(Me.pnlSelectedTexts, 1, 0)
        Me.tableLayoutPrepare.Controls.Add(Me.LblProcessesToAssess, 0, 0)
        Me.tableLayoutPrepare.Name = "tableLayoutPrepare"
        '
        'pnlContent
        '
        Me.pnlContent.Controls.Add(Me.lblDemoVersionPrepare)
        Me.pnlContent.Controls.Add(Me.PicDescriptionPane)
        Me.pnlContent.Controls.Add(Me.ScrollBarPrepareWindow)
        resources.ApplyResources(Me.pnlContent, "pnlContent")
        Me.pnlContent.Name = "pnlContent"
        '
        'lblDemoVersionPrepare
        '
        resources.ApplyResources(Me.lblDemoVersionPrepare, "lblDemoVersionPrepare")
        Me.lblDemoVersionPrepare.BackColor = System.Drawing.Color.Transparent
        Me.lblDemoVersionPrepare.ForeColor = System.Drawing.Color.DarkRed
        Me.lblDemoVersionPrepare.Name = "lblDemoVersionPrepare"
        '
        'PicDescriptionPane
        '
        Me.PicDescriptionPane.BackColor = System.Drawing.Color.Beige
        Me.PicDescriptionPane.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicDescriptionPane.Controls.Add(Me.picDescription)
        resources.ApplyResources(Me.PicDescriptionPane, "PicDescriptionPane")
        Me.PicDescriptionPane.Name = "PicDescriptionPane"
        Me.PicDescriptionPane.TabStop = False
        '
        'picDescription
        '
        resources.ApplyResources(Me.picDescription, "picDescription")
        Me.picDescription.BackColor = System.Drawing.Color.Beige
        Me.picDescription.Name = "picDescription"
        Me.picDescription.TabStop = False
        '
        'ScrollBarPrepareWindow
        '
        resources.ApplyResources(Me.ScrollBarPrepareWindow, "ScrollBarPrepareWindow")
        Me.ScrollBarPrepareWindow.Name = "ScrollBarPrepareWindow"
        Me.ScrollBarPrepareWindow.SmallChange = 10
        '
        'pnlSelectedBar
        '
        Me.pnlSelectedBar.Controls.Add(Me.PicBarSelected)
        Me.pnlSelectedBar.Controls.Add(Me.LblSelectedBarAll)
        resources.ApplyResources(Me.pnlSelectedBar, "pnlSelectedBar")
        Me.pnlSelectedBar.Name = "pnlSelectedBar"
        '
        'PicBarSelected
        '
        Me.PicBarSelected.BackColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.PicBarSelected, "PicBarSelected")
        Me.PicBarSelected.Name = "PicBarSelected"
        Me.PicBarSelected.TabStop = False
        '
        'LblSelectedBarAll
        '
        Me.LblSelectedBarAll.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblSelectedBarAll, "LblSelectedBarAll")
        Me.LblSelectedBarAll.Name = "LblSelectedBarAll"
        '
        'TabProcessChoice
        '
        Me.TabProcessChoice.Controls.Add(Me.tabAll)
        Me.TabProcessChoice.Controls.Add(Me.tabSortedBy)
        Me.TabProcessChoice.Controls.Add(Me.tabgq)
        resources.ApplyResources(Me.TabProcessChoice, "TabProcessChoice")
        Me.TabProcessChoice.Name = "TabProcessChoice"
        Me.TabProcessChoice.SelectedIndex = 0
        '
        'tabAll
        '
        Me.tabAll.Controls.Add(Me.FlexGridAllPrepare)
        resources.ApplyResources(Me.tabAll, "tabAll")
        Me.tabAll.Name = "tabAll"
        Me.tabAll.UseVisualStyleBackColor = True
        '
        'FlexGridAllPrepare
        '
        Me.FlexGridAllPrepare.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.FlexGridAllPrepare.BackColor = System.Drawing.Color.Beige
        Me.FlexGridAllPrepare.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        resources.ApplyResources(Me.FlexGridAllPrepare, "FlexGridAllPrepare")
        Me.FlexGridAllPrepare.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.FlexGridAllPrepare.EditOptions = C1.Win.C1FlexGrid.EditFlags.None
        Me.FlexGridAllPrepare.ExtendLastCol = True
        Me.FlexGridAllPrepare.Name = "FlexGridAllPrepare"
        Me.FlexGridAllPrepare.Rows.Count = 1
        Me.FlexGridAllPrepare.Rows.DefaultSize = 20
        Me.FlexGridAllPrepare.Rows.Fixed = 0
        Me.FlexGridAllPrepare.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FlexGridAllPrepare.StyleInfo = resources.GetString("FlexGridAllPrepare.StyleInfo")
        '
        'tabSortedBy
        '
        Me.tabSortedBy.Controls.Add(Me.FlexGridCategoryPrepare)
        Me.tabSortedBy.Controls.Add(Me.pnlSortedHeader)
        resources.ApplyResources(Me.tabSortedBy, "tabSortedBy")
        Me.tabSortedBy.Name = "tabSortedBy"
        Me.tabSortedBy.UseVisualStyleBackColor = True
        '
        'FlexGridCategoryPrepare
        '
        Me.FlexGridCategoryPrepare.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.FlexGridCategoryPrepare.BackColor = System.Drawing.Color.Beige
        Me.FlexGridCategoryPrepare.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        resources.ApplyResources(Me.FlexGridCategoryPrepare, "FlexGridCategoryPrepare")
        Me.FlexGridCategoryPrepare.EditOptions = C1.Win.C1FlexGrid.EditFlags.None
        Me.FlexGridCategoryPrepare.ExtendLastCol = True
        Me.FlexGridCategoryPrepare.Name = "FlexGridCategoryPrepare"
        Me.FlexGridCategoryPrepare.Rows.Count = 1
        Me.FlexGridCategoryPrepare.Rows.DefaultSize = 19
        Me.FlexGridCategoryPrepare.Rows.Fixed = 0
        Me.FlexGridCategoryPrepare.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FlexGridCategoryPrepare.StyleInfo = resources.GetString("FlexGridCategoryPrepare.StyleInfo")
        '
        'pnlSortedHeader
        '
        resources.ApplyResources(Me.pnlSortedHeader, "pnlSortedHeader")
        Me.pnlSortedHeader.Controls.Add(Me.CmbHierarchyLevels)
        Me.pnlSortedHeader.Controls.Add(Me.LblSortedBy)
        Me.pnlSortedHeader.Name = "pnlSortedHeader"
        '
        'CmbHierarchyLevels
        '
        resources.ApplyResources(Me.CmbHierarchyLevels, "CmbHierarchyLevels")
        Me.CmbHierarchyLevels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbHierarchyLevels.FormattingEnabled = True
        Me.CmbHierarchyLevels.Name = "CmbHierarchyLevels"
        '
        'LblSortedBy
        '
        resources.ApplyResources(Me.LblSortedBy, "LblSortedBy")
        Me.LblSortedBy.Name = "LblSortedBy"
        '
        'tabgq
        '
        Me.tabgq.Controls.Add(Me.FlexGridGQPrepare)
        resources.ApplyResources(Me.tabgq, "tabgq")
        Me.tabgq.Name = "tabgq"
        Me.tabgq.UseVisualStyleBackColor = True
        '
        'FlexGridGQPrepare
        '
        Me.FlexGridGQPrepare.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.FlexGridGQPrepare.BackColor = System.Drawing.Color.Beige
        Me.FlexGridGQPrepare.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        resources.ApplyResources(Me.FlexGridGQPrepare, "FlexGridGQPrepare")
        Me.FlexGridGQPrepare.ExtendLastCol = True
        Me.FlexGridGQPrepare.Name = "FlexGridGQPrepare"
        Me.FlexGridGQPrepare.Rows.Count = 1
        Me.FlexGridGQPrepare.Rows.DefaultSize = 19
        Me.FlexGridGQPrepare.Rows.Fixed = 0
        Me.FlexGridGQPrepare.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FlexGridGQPrepare.StyleInfo = resources.GetString("FlexGridGQPrepare.StyleInfo")
        '
        'pnlSelectedTexts
        '
        resources.ApplyResources(Me.pnlSelectedTexts, "pnlSelectedTexts")
        Me.pnlSelectedTexts.Controls.Add(Me.LblAmountNotSelected)
        Me.pnlSelectedTexts.Controls.Add(Me.LblNotselectedBar)
        Me.pnlSelectedTexts.Controls.Add(Me.LblAmountSelected)
        Me.pnlSelectedTexts.Controls.Add(Me.LblSelected)
        Me.pnlSelectedTexts.Name = "pnlSelectedTexts"
        '
        'LblAmountNotSelected
        '
        resources.ApplyResources(Me.LblAmountNotSelected, "LblAmountNotSelected")
        Me.LblAmountNotSelected.Name = "LblAmountNotSelected"
        '
        'LblNotselectedBar
        '
        resources.ApplyResources(Me.LblNotselectedBar, "LblNotselectedBar")
        Me.LblNotselectedBar.Name = "LblNotselectedBar"
        '
        'LblAmountSelected
        '
        resources.ApplyResources(Me.LblAmountSelected, "LblAmountSelected")
        Me.LblAmountSelected.Name = "LblAmountSelected"
        '
        'LblSelected
        '
        resources.ApplyResources(Me.LblSelected, "LblSelected")
        Me.LblSelected.Name = "LblSelected"
        '
        'LblProcessesToAssess
        '
        resources.ApplyResources(Me.LblProcessesToAssess, "LblProcessesToAssess")
        Me.LblProcessesToAssess.Name = "LblProcessesToAssess"
        Me.tableLayoutPrepare.SetRowSpan(Me.LblProcessesToAssess, 2)
        '
        'splitContainerPrepare
        '
        Me.splitContainerPrepare.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.splitContainerPrepare, "splitContainerPrepare")
        Me.splitContainerPrepare.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitContainerPrepare.Name = "splitContainerPrepare"
        '
        'splitContainerPrepare.Panel1
        '
        Me.splitContainerPrepare.Panel1.Controls.Add(Me.pnlPrepare)
        Me.splitContainerPrepare.TabStop = False
        '
        'PrepareContent
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.splitContainerPrepare)
        Me.Name = "PrepareContent"
        Me.pnlPrepare.ResumeLayout(False)
        Me.pnlPrepare.PerformLayout()
        Me.tableLayoutPrepare.ResumeLayout(False)
        Me.tableLayoutPrepare.PerformLayout()
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContent.PerformLayout()
        CType(Me.PicDescriptionPane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PicDescriptionPane.ResumeLayout(False)
        CType(Me.picDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSelectedBar.ResumeLayout(False)
        CType(Me.PicBarSelected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabProcessChoice.ResumeLayout(False)
        Me.tabAll.ResumeLayout(False)
        CType(Me.FlexGridAllPrepare, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSortedBy.ResumeLayout(False)
        Me.tabSortedBy.PerformLayout()
        CType(Me.FlexGridCategoryPrepare, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSortedHeader.ResumeLayout(False)
        Me.pnlSortedHeader.PerformLayout()
        Me.tabgq.ResumeLayout(False)
        CType(Me.FlexGridGQPrepare, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSelectedTexts.ResumeLayout(False)
        Me.pnlSelectedTexts.PerformLayout()
        Me.splitContainerPrepare.Panel1.ResumeLayout(False)
        CType(Me.splitContainerPrepare, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitContainerPrepare.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPrepare As System.Windows.Forms.Panel
    Friend WithEvents lblDemoVersionPrepare As System.Windows.Forms.Label
    Friend WithEvents PicBarSelected As System.Windows.Forms.PictureBox
    Friend WithEvents LblAmountNotSelected As System.Windows.Forms.Label
    Friend WithEvents LblAmountSelected As System.Windows.Forms.Label
    Friend WithEvents LblSelectedBarAll As System.Windows.Forms.Label
    Friend WithEvents ScrollBarPrepareWindow As System.Windows.Forms.VScrollBar
    Friend WithEvents TabProcessChoice As System.Windows.Forms.TabControl
    Friend WithEvents tabAll As TabPage
    Friend WithEvents tabSortedBy As TabPage
    Friend WithEvents LblSortedBy As Label
    Friend WithEvents CmbHierarchyLevels As ComboBox
    Friend WithEvents tabgq As TabPage
    Friend WithEvents LblNotselectedBar As System.Windows.Forms.Label
    Friend WithEvents LblSelected As System.Windows.Forms.Label
    Friend WithEvents LblProcessesToAssess As System.Windows.Forms.Label
    Friend WithEvents PicDescriptionPane As System.Windows.Forms.PictureBox
    Friend WithEvents picDescription As System.Windows.Forms.PictureBox
    Friend WithEvents splitContainerPrepare As System.Windows.Forms.SplitContainer
    Friend WithEvents picBoxButtonToolBox As SupportingControls.PicBoxButton
    Friend WithEvents pnlSortedHeader As System.Windows.Forms.Panel
    Friend WithEvents pnlSelectedBar As System.Windows.Forms.Panel
    Friend WithEvents tableLayoutPrepare As TableLayoutPanel
    Friend WithEvents pnlSelectedTexts As Panel
    Friend WithEvents pnlContent As Panel
    Friend WithEvents FlexGridGQPrepare As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents FlexGridAllPrepare As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents FlexGridCategoryPrepare As C1.Win.C1FlexGrid.C1FlexGrid
End Class
End Namespace
