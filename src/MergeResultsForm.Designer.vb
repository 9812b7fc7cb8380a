<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MergeResultsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MergeResultsForm))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.flexGridMergeResults = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblOverview = New System.Windows.Forms.Label()
        Me.lblDetails = New System.Windows.Forms.Label()
        Me.lblNumOfProcs = New System.Windows.Forms.Label()
        Me.lblNumOfProcsCurrent = New System.Windows.Forms.Label()
        Me.lblNumOfProcsMerge = New System.Windows.Forms.Label()
        Me.lblNumOfGQsMerge = New System.Windows.Forms.Label()
        Me.lblNumOfGQsCurrent = New System.Windows.Forms.Label()
        Me.lblNumOfGQs = New System.Windows.Forms.Label()
        Me.lblNumOfProcsValue = New System.Windows.Forms.Label()
        Me.lblNumOfProcsCurrentValue = New System.Windows.Forms.Label()
        Me.lblNumOfProcsMergeValue = New System.Windows.Forms.Label()
        Me.lblNumOfGQsMergeValue = New System.Windows.Forms.Label()
        Me.lblNumOfGQsCurrentValue = New System.Windows.Forms.Label()
        Me.lblNumOfGQsValue = New System.Windows.Forms.Label()
        Me.lblLegend = New System.Windows.Forms.Label()
        Me.lblLegendone = New System.Windows.Forms.Label()
        Me.lblLegendTwo = New System.Windows.Forms.Label()
        Me.lblLegendThree = New System.Windows.Forms.Label()
        Me.pnlLegend = New System.Windows.Forms.Panel()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.MenuHeader1 = New Torrelio.QuestTool.Contents.MenuHeader()
        CType(Me.flexGridMergeResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLegend.SuspendLayout()
        Me.tableLayoutMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.BackColor = System.Drawing.Color.Transparent
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'flexGridMergeResults
        '
        Me.flexGridMergeResults.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flexGridMergeResults.AllowEditing = False
        Me.flexGridMergeResults.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.flexGridMergeResults.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.flexGridMergeResults.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.flexGridMergeResults, "flexGridMergeResults")
        Me.flexGridMergeResults.BackColor = System.Drawing.Color.Beige
        Me.tableLayoutMain.SetColumnSpan(Me.flexGridMergeResults, 5)
        Me.flexGridMergeResults.EditOptions = C1.Win.C1FlexGrid.EditFlags.None
        Me.flexGridMergeResults.ExtendLastCol = True
        Me.flexGridMergeResults.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.flexGridMergeResults.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.flexGridMergeResults.Name = "flexGridMergeResults"
        Me.flexGridMergeResults.Rows.Count = 1
        Me.flexGridMergeResults.Rows.DefaultSize = 20
        Me.flexGridMergeResults.Rows.Fixed = 0
        Me.flexGridMergeResults.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.flexGridMergeResults.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.flexGridMergeResults.StyleInfo = resources.GetString("flexGridMergeResults.StyleInfo")
        '
        'lblOverview
        '
        resources.ApplyResources(Me.lblOverview, "lblOverview")
        Me.tableLayoutMain.SetColumnSpan(Me.lblOverview, 5)
        Me.lblOverview.Name = "lblOverview"
        '
        'lblDetails
        '
        resources.ApplyResources(Me.lblDetails, "lblDetails")
        Me.tableLayoutMain.SetColumnSpan(Me.lblDetails, 5)
        Me.lblDetails.Name = "lblDetails"
        '
        'lblNumOfProcs
        '
        resources.ApplyResources(Me.lblNumOfProcs, "lblNumOfProcs")
        Me.lblNumOfProcs.Name = "lblNumOfProcs"
        '
        'lblNumOfProcsCurrent
        '
        resources.ApplyResources(Me.lblNumOfProcsCurrent, "lblNumOfProcsCurrent")
        Me.lblNumOfProcsCurrent.Name = "lblNumOfProcsCurrent"
        '
        'lblNumOfProcsMerge
        '
        resources.ApplyResources(Me.lblNumOfProcsMerge, "lblNumOfProcsMerge")
        Me.lblNumOfProcsMerge.Name = "lblNumOfProcsMerge"
        '
        'lblNumOfGQsMerge
        '
        resources.ApplyResources(Me.lblNumOfGQsMerge, "lblNumOfGQsMerge")
        Me.lblNumOfGQsMerge.Name = "lblNumOfGQsMerge"
        '
        'lblNumOfGQsCurrent
        '
        resources.ApplyResources(Me.lblNumOfGQsCurrent, "lblNumOfGQsCurrent")
        Me.lblNumOfGQsCurrent.Name = "lblNumOfGQsCurrent"
        '
        'lblNumOfGQs
        '
        resources.ApplyResources(Me.lblNumOfGQs, "lblNumOfGQs")
        Me.lblNumOfGQs.Name = "lblNumOfGQs"
        '
        'lblNumOfProcsValue
        '
        resources.ApplyResources(Me.lblNumOfProcsValue, "lblNumOfProcsValue")
        Me.lblNumOfProcsValue.Name = "lblNumOfProcsValue"
        '
        'lblNumOfProcsCurrentValue
        '
        resources.ApplyResources(Me.lblNumOfProcsCurrentValue, "lblNumOfProcsCurrentValue")
        Me.lblNumOfProcsCurrentValue.Name = "lblNumOfProcsCurrentValue"
        '
        'lblNumOfProcsMergeValue
        '
        resources.ApplyResources(Me.lblNumOfProcsMergeValue, "lblNumOfProcsMergeValue")
        Me.lblNumOfProcsMergeValue.Name = "lblNumOfProcsMergeValue"
        '
        'lblNumOfGQsMergeValue
        '
        resources.ApplyResources(Me.lblNumOfGQsMergeValue, "lblNumOfGQsMergeValue")
        Me.lblNumOfGQsMergeValue.Name = "lblNumOfGQsMergeValue"
        '
        'lblNumOfGQsCurrentValue
        '
        resources.ApplyResources(Me.lblNumOfGQsCurrentValue, "lblNumOfGQsCurrentValue")
        Me.lblNumOfGQsCurrentValue.Name = "lblNumOfGQsCurrentValue"
        '
        'lblNumOfGQsValue
        '
        resources.ApplyResources(Me.lblNumOfGQsValue, "lblNumOfGQsValue")
        Me.lblNumOfGQsValue.Name = "lblNumOfGQsValue"
        '
        'lblLegend
        '
        resources.ApplyResources(Me.lblLegend, "lblLegend")
        Me.tableLayoutMain.SetColumnSpan(Me.lblLegend, 5)
        Me.lblLegend.Name = "lblLegend"
        '
        'lblLegendone
        '
        resources.ApplyResources(Me.lblLegendone, "lblLegendone")
        Me.lblLegendone.ForeColor = System.Drawing.Color.Purple
        Me.lblLegendone.Name = "lblLegendone"
        '
        'lblLegendTwo
        '
        resources.ApplyResources(Me.lblLegendTwo, "lblLegendTwo")
        Me.lblLegendTwo.ForeColor = System.Drawing.Color.DarkOrange
        Me.lblLegendTwo.Name = "lblLegendTwo"
        '
        'lblLegendThree
        '
        resources.ApplyResources(Me.lblLegendThree, "lblLegendThree")
        Me.lblLegendThree.ForeColor = System.Drawing.Color.DarkGray
        Me.lblLegendThree.Name = "lblLegendThree"
        '
        'pnlLegend
        '
        resources.ApplyResources(Me.pnlLegend, "pnlLegend")
        Me.pnlLegend.BackColor = System.Drawing.Color.Beige
        Me.tableLayoutMain.SetColumnSpan(Me.pnlLegend, 4)
        Me.pnlLegend.Controls.Add(Me.lblLegendThree)
        Me.pnlLegend.Controls.Add(Me.lblLegendTwo)
        Me.pnlLegend.Controls.Add(Me.lblLegendone)
        Me.pnlLegend.Name = "pnlLegend"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.MenuHeader1, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.lblOverview, 0, 1)
        Me.tableLayoutMain.Controls.Add(Me.btnOK, 4, 10)
        Me.tableLayoutMain.Controls.Add(Me.pnlLegend, 0, 10)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfProcs, 0, 2)
        Me.tableLayoutMain.Controls.Add(Me.lblLegend, 0, 9)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfProcsValue, 1, 2)
        Me.tableLayoutMain.Controls.Add(Me.flexGridMergeResults, 0, 7)
        Me.tableLayoutMain.Controls.Add(Me.lblDetails, 0, 6)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfGQsMergeValue, 4, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfProcsCurrent, 0, 3)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfGQsCurrentValue, 4, 3)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfProcsCurrentValue, 1, 3)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfGQsValue, 4, 2)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfProcsMerge, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfGQsMerge, 3, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfProcsMergeValue, 1, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfGQsCurrent, 3, 3)
        Me.tableLayoutMain.Controls.Add(Me.lblNumOfGQs, 3, 2)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'MenuHeader1
        '
        Me.MenuHeader1.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutMain.SetColumnSpan(Me.MenuHeader1, 5)
        resources.ApplyResources(Me.MenuHeader1, "MenuHeader1")
        Me.MenuHeader1.Name = "MenuHeader1"
        '
        'MergeResultsForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.tableLayoutMain)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MergeResultsForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.flexGridMergeResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLegend.ResumeLayout(False)
        Me.pnlLegend.PerformLayout()
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblOverview As System.Windows.Forms.Label
    Friend WithEvents lblDetails As System.Windows.Forms.Label
    Friend WithEvents lblNumOfProcs As System.Windows.Forms.Label
    Friend WithEvents lblNumOfProcsCurrent As System.Windows.Forms.Label
    Friend WithEvents lblNumOfProcsMerge As System.Windows.Forms.Label
    Friend WithEvents lblNumOfGQsMerge As System.Windows.Forms.Label
    Friend WithEvents lblNumOfGQsCurrent As System.Windows.Forms.Label
    Friend WithEvents lblNumOfGQs As System.Windows.Forms.Label
    Friend WithEvents lblNumOfProcsValue As System.Windows.Forms.Label
    Friend WithEvents lblNumOfProcsCurrentValue As System.Windows.Forms.Label
    Friend WithEvents lblNumOfProcsMergeValue As System.Windows.Forms.Label
    Friend WithEvents lblNumOfGQsMergeValue As System.Windows.Forms.Label
    Friend WithEvents lblNumOfGQsCurrentValue As System.Windows.Forms.Label
    Friend WithEvents lblNumOfGQsValue As System.Windows.Forms.Label
    Friend WithEvents lblLegend As System.Windows.Forms.Label
    Friend WithEvents lblLegendone As System.Windows.Forms.Label
    Friend WithEvents lblLegendTwo As System.Windows.Forms.Label
    Friend WithEvents lblLegendThree As System.Windows.Forms.Label
    Friend WithEvents pnlLegend As System.Windows.Forms.Panel
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MenuHeader1 As Torrelio.QuestTool.Contents.MenuHeader
    Private WithEvents flexGridMergeResults As C1.Win.C1FlexGrid.C1FlexGrid
End Class
