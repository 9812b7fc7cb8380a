<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BackupFilesDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackupFilesDialog))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.btnOpenFolder = New System.Windows.Forms.Button()
        Me.lblTextToDisplay = New System.Windows.Forms.Label()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.MenuHeader1 = New Torrelio.QuestTool.Contents.MenuHeader()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tableLayoutMain.SuspendLayout()
        Me.SuspendLayout
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.tableLayoutMain.SetColumnSpan(Me.TableLayoutPanel1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnNo, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnOpenFolder, 4, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Name = "OK_Button"
        '
        'btnNo
        '
        resources.ApplyResources(Me.btnNo, "btnNo")
        Me.btnNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnNo.Name = "btnNo"
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'btnOpenFolder
        '
        resources.ApplyResources(Me.btnOpenFolder, "btnOpenFolder")
        Me.btnOpenFolder.Name = "btnOpenFolder"
        '
        'lblTextToDisplay
        '
        resources.ApplyResources(Me.lblTextToDisplay, "lblTextToDisplay")
        Me.tableLayoutMain.SetColumnSpan(Me.lblTextToDisplay, 2)
        Me.lblTextToDisplay.Name = "lblTextToDisplay"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.lblTextToDisplay, 0, 1)
        Me.tableLayoutMain.Controls.Add(Me.TableLayoutPanel1, 0, 3)
        Me.tableLayoutMain.Controls.Add(Me.MenuHeader1, 0, 0)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'MenuHeader1
        '
        Me.MenuHeader1.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutMain.SetColumnSpan(Me.MenuHeader1, 5)
        resources.ApplyResources(Me.MenuHeader1, "MenuHeader1")
        Me.MenuHeader1.Name = "MenuHeader1"
        '
        'BackupFilesDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.tableLayoutMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "BackupFilesDialog"
        Me.ShowInTaskbar = false
        Me.TableLayoutPanel1.ResumeLayout(false)
        Me.TableLayoutPanel1.PerformLayout
        Me.tableLayoutMain.ResumeLayout(false)
        Me.tableLayoutMain.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblTextToDisplay As System.Windows.Forms.Label
    Friend WithEvents tableLayoutMain As TableLayoutPanel
    Friend WithEvents btnNo As Button
    Friend WithEvents btnOpenFolder As Button
    Friend WithEvents MenuHeader1 As Torrelio.QuestTool.Contents.MenuHeader
End Class
