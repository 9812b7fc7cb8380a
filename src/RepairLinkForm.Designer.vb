<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RepairLinkForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RepairLinkForm))
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.txtPathToDir = New System.Windows.Forms.TextBox()
        Me.chkIncludeSubFolders = New System.Windows.Forms.CheckBox()
        Me.lblInfoIncludeSubFolders = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.linkLabelSelect = New System.Windows.Forms.LinkLabel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.MenuHeader1 = New Torrelio.QuestTool.Contents.MenuHeader()
        Me.pnlButtons.SuspendLayout
        Me.tableLayoutMain.SuspendLayout
        Me.SuspendLayout
        '
        'lblHeader
        '
        resources.ApplyResources(Me.lblHeader, "lblHeader")
        Me.lblHeader.Name = "lblHeader"
        '
        'txtPathToDir
        '
        resources.ApplyResources(Me.txtPathToDir, "txtPathToDir")
        Me.txtPathToDir.Name = "txtPathToDir"
        '
        'chkIncludeSubFolders
        '
        resources.ApplyResources(Me.chkIncludeSubFolders, "chkIncludeSubFolders")
        Me.tableLayoutMain.SetColumnSpan(Me.chkIncludeSubFolders, 2)
        Me.chkIncludeSubFolders.Name = "chkIncludeSubFolders"
        Me.chkIncludeSubFolders.UseVisualStyleBackColor = true
        '
        'lblInfoIncludeSubFolders
        '
        resources.ApplyResources(Me.lblInfoIncludeSubFolders, "lblInfoIncludeSubFolders")
        Me.lblInfoIncludeSubFolders.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutMain.SetColumnSpan(Me.lblInfoIncludeSubFolders, 3)
        Me.lblInfoIncludeSubFolders.Name = "lblInfoIncludeSubFolders"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutMain.SetColumnSpan(Me.Label1, 3)
        Me.Label1.Name = "Label1"
        '
        'linkLabelSelect
        '
        resources.ApplyResources(Me.linkLabelSelect, "linkLabelSelect")
        Me.linkLabelSelect.Name = "linkLabelSelect"
        Me.linkLabelSelect.TabStop = true
        '
        'pnlButtons
        '
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.tableLayoutMain.SetColumnSpan(Me.pnlButtons, 3)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Name = "pnlButtons"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Name = "btnOK"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.lblInfoIncludeSubFolders, 0, 8)
        Me.tableLayoutMain.Controls.Add(Me.pnlButtons, 0, 10)
        Me.tableLayoutMain.Controls.Add(Me.chkIncludeSubFolders, 1, 6)
        Me.tableLayoutMain.Controls.Add(Me.linkLabelSelect, 2, 4)
        Me.tableLayoutMain.Controls.Add(Me.MenuHeader1, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.lblHeader, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.txtPathToDir, 1, 4)
        Me.tableLayoutMain.Controls.Add(Me.Label1, 0, 2)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'MenuHeader1
        '
        Me.MenuHeader1.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutMain.SetColumnSpan(Me.MenuHeader1, 3)
        resources.ApplyResources(Me.MenuHeader1, "MenuHeader1")
        Me.MenuHeader1.Name = "MenuHeader1"
        '
        'RepairLinkForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.tableLayoutMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "RepairLinkForm"
        Me.ShowInTaskbar = false
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.pnlButtons.ResumeLayout(false)
        Me.pnlButtons.PerformLayout
        Me.tableLayoutMain.ResumeLayout(false)
        Me.tableLayoutMain.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents txtPathToDir As System.Windows.Forms.TextBox
    Friend WithEvents chkIncludeSubFolders As System.Windows.Forms.CheckBox
    Friend WithEvents lblInfoIncludeSubFolders As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MenuHeader1 As Torrelio.QuestTool.Contents.MenuHeader
    Friend WithEvents linkLabelSelect As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
End Class
