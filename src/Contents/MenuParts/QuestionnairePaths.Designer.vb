Namespace Contents.MenuParts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class QuestionnairePaths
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QuestionnairePaths))
        Me.pnlAutoScroll = New System.Windows.Forms.Panel()
        Me.flexGridQuestionnaireList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlLinks = New System.Windows.Forms.Panel()
        Me.linkLabelResetToDefault = New System.Windows.Forms.LinkLabel()
        Me.linkLabelEditOutside = New System.Windows.Forms.LinkLabel()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlFlexContainer = New System.Windows.Forms.Panel()
        Me.pnlAutoScroll.SuspendLayout()
        CType(Me.flexGridQuestionnaireList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLinks.SuspendLayout()
        Me.pnlFlexContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAutoScroll
        '
        resources.ApplyResources(Me.pnlAutoScroll, "pnlAutoScroll")
        Me.pnlAutoScroll.Controls.Add(Me.pnlFlexContainer)
        Me.pnlAutoScroll.Controls.Add(Me.pnlLinks)
        Me.pnlAutoScroll.Controls.Add(Me.lblHeader)
        Me.pnlAutoScroll.Name = "pnlAutoScroll"
        '
        'flexGridQuestionnaireList
        '
        Me.flexGridQuestionnaireList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flexGridQuestionnaireList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.flexGridQuestionnaireList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flexGridQuestionnaireList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        resources.ApplyResources(Me.flexGridQuestionnaireList, "flexGridQuestionnaireList")
        Me.flexGridQuestionnaireList.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexGridQuestionnaireList.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.flexGridQuestionnaireList.ExtendLastCol = True
        Me.flexGridQuestionnaireList.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.flexGridQuestionnaireList.Name = "flexGridQuestionnaireList"
        Me.flexGridQuestionnaireList.Rows.Count = 1
        Me.flexGridQuestionnaireList.Rows.DefaultSize = 17
        Me.flexGridQuestionnaireList.Rows.Fixed = 0
        Me.flexGridQuestionnaireList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.flexGridQuestionnaireList.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.flexGridQuestionnaireList.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.flexGridQuestionnaireList.StyleInfo = resources.GetString("flexGridQuestionnaireList.StyleInfo")
        '
        'pnlLinks
        '
        Me.pnlLinks.Controls.Add(Me.linkLabelResetToDefault)
        Me.pnlLinks.Controls.Add(Me.linkLabelEditOutside)
        resources.ApplyResources(Me.pnlLinks, "pnlLinks")
        Me.pnlLinks.Name = "pnlLinks"
        '
        'linkLabelResetToDefault
        '
        resources.ApplyResources(Me.linkLabelResetToDefault, "linkLabelResetToDefault")
        Me.linkLabelResetToDefault.Name = "linkLabelResetToDefault"
        Me.linkLabelResetToDefault.TabStop = True
        '
        'linkLabelEditOutside
        '
        resources.ApplyResources(Me.linkLabelEditOutside, "linkLabelEditOutside")
        Me.linkLabelEditOutside.Name = "linkLabelEditOutside"
        Me.linkLabelEditOutside.TabStop = True
        '
        'lblHeader
        '
        resources.ApplyResources(Me.lblHeader, "lblHeader")
        Me.lblHeader.Name = "lblHeader"
        '
        'pnlFlexContainer
        '
        Me.pnlFlexContainer.Controls.Add(Me.flexGridQuestionnaireList)
        resources.ApplyResources(Me.pnlFlexContainer, "pnlFlexContainer")
        Me.pnlFlexContainer.Name = "pnlFlexContainer"
        '
        'QuestionnairePaths
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlAutoScroll)
        Me.Name = "QuestionnairePaths"
        Me.pnlAutoScroll.ResumeLayout(False)
        Me.pnlAutoScroll.PerformLayout()
        CType(Me.flexGridQuestionnaireList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLinks.ResumeLayout(False)
        Me.pnlFlexContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlAutoScroll As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents linkLabelEditOutside As System.Windows.Forms.LinkLabel
    Friend WithEvents linkLabelResetToDefault As System.Windows.Forms.LinkLabel
    Friend WithEvents flexGridQuestionnaireList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlLinks As System.Windows.Forms.Panel
    Friend WithEvents pnlFlexContainer As System.Windows.Forms.Panel

End Class
End Namespace
