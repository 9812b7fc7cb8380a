<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuestPathsForm
    Inherits System.Windows.Forms.Form

    'Die Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QuestPathsForm))
        Me.Cancel = New System.Windows.Forms.Button()
        Me.OK = New System.Windows.Forms.Button()
        Me.linkLabelSortEntriesByName = New System.Windows.Forms.LinkLabel()
        Me.linkLabelDelInvalidPaths = New System.Windows.Forms.LinkLabel()
        Me.linkLabelDelEntry = New System.Windows.Forms.LinkLabel()
        Me.lblStdQuest = New System.Windows.Forms.Label()
        Me.chkStdQuestionnaire = New System.Windows.Forms.CheckBox()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.flexGridQuestionnaireList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.MenuHeader1 = New Torrelio.QuestTool.Contents.MenuHeader()
        Me.tableLayoutMain.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        CType(Me.flexGridQuestionnaireList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Cancel
        '
        resources.ApplyResources(Me.Cancel, "Cancel")
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Name = "Cancel"
        '
        'OK
        '
        resources.ApplyResources(Me.OK, "OK")
        Me.OK.Name = "OK"
        '
        'linkLabelSortEntriesByName
        '
        resources.ApplyResources(Me.linkLabelSortEntriesByName, "linkLabelSortEntriesByName")
        Me.linkLabelSortEntriesByName.Name = "linkLabelSortEntriesByName"
        Me.linkLabelSortEntriesByName.TabStop = True
        '
        'linkLabelDelInvalidPaths
        '
        resources.ApplyResources(Me.linkLabelDelInvalidPaths, "linkLabelDelInvalidPaths")
        Me.linkLabelDelInvalidPaths.Name = "linkLabelDelInvalidPaths"
        Me.linkLabelDelInvalidPaths.TabStop = True
        '
        'linkLabelDelEntry
        '
        resources.ApplyResources(Me.linkLabelDelEntry, "linkLabelDelEntry")
        Me.linkLabelDelEntry.Name = "linkLabelDelEntry"
        Me.linkLabelDelEntry.TabStop = True
        '
        'lblStdQuest
        '
        resources.ApplyResources(Me.lblStdQuest, "lblStdQuest")
        Me.tableLayoutMain.SetColumnSpan(Me.lblStdQuest, 2)
        Me.lblStdQuest.Name = "lblStdQuest"
        '
        'chkStdQuestionnaire
        '
        resources.ApplyResources(Me.chkStdQuestionnaire, "chkStdQuestionnaire")
        Me.chkStdQuestionnaire.Name = "chkStdQuestionnaire"
        Me.chkStdQuestionnaire.UseVisualStyleBackColor = True
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.pnlButtons, 0, 8)
        Me.tableLayoutMain.Controls.Add(Me.linkLabelSortEntriesByName, 2, 6)
        Me.tableLayoutMain.Controls.Add(Me.flexGridQuestionnaireList, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.linkLabelDelInvalidPaths, 1, 6)
        Me.tableLayoutMain.Controls.Add(Me.linkLabelDelEntry, 0, 6)
        Me.tableLayoutMain.Controls.Add(Me.chkStdQuestionnaire, 2, 2)
        Me.tableLayoutMain.Controls.Add(Me.MenuHeader1, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.lblStdQuest, 0, 2)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'pnlButtons
        '
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.tableLayoutMain.SetColumnSpan(Me.pnlButtons, 3)
        Me.pnlButtons.Controls.Add(Me.Cancel)
        Me.pnlButtons.Controls.Add(Me.OK)
        Me.pnlButtons.Name = "pnlButtons"
        '
        'flexGridQuestionnaireList
        '
        Me.flexGridQuestionnaireList.AllowAddNew = True
        Me.flexGridQuestionnaireList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Rows
        Me.flexGridQuestionnaireList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.flexGridQuestionnaireList, "flexGridQuestionnaireList")
        Me.flexGridQuestionnaireList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.tableLayoutMain.SetColumnSpan(Me.flexGridQuestionnaireList, 3)
        Me.flexGridQuestionnaireList.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexGridQuestionnaireList.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.flexGridQuestionnaireList.ExtendLastCol = True
        Me.flexGridQuestionnaireList.Name = "flexGridQuestionnaireList"
        Me.flexGridQuestionnaireList.Rows.Count = 1
        Me.flexGridQuestionnaireList.Rows.DefaultSize = 17
        Me.flexGridQuestionnaireList.Rows.Fixed = 0
        Me.flexGridQuestionnaireList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.flexGridQuestionnaireList.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.flexGridQuestionnaireList.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.flexGridQuestionnaireList.StyleInfo = resources.GetString("flexGridQuestionnaireList.StyleInfo")
        '
        'MenuHeader1
        '
        Me.MenuHeader1.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutMain.SetColumnSpan(Me.MenuHeader1, 3)
        resources.ApplyResources(Me.MenuHeader1, "MenuHeader1")
        Me.MenuHeader1.Name = "MenuHeader1"
        '
        'QuestPathsForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.tableLayoutMain)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "QuestPathsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        CType(Me.flexGridQuestionnaireList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents linkLabelSortEntriesByName As System.Windows.Forms.LinkLabel
    Friend WithEvents linkLabelDelInvalidPaths As System.Windows.Forms.LinkLabel
    Friend WithEvents linkLabelDelEntry As System.Windows.Forms.LinkLabel
    Friend WithEvents lblStdQuest As System.Windows.Forms.Label
    Friend WithEvents chkStdQuestionnaire As System.Windows.Forms.CheckBox
    Friend WithEvents MenuHeader1 As Torrelio.QuestTool.Contents.MenuHeader
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents flexGridQuestionnaireList As C1.Win.C1FlexGrid.C1FlexGrid
End Class
