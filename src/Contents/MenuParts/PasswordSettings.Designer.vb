Namespace Contents.MenuParts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PasswordSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PasswordSettings))
        Me.pnlAutoScroll = New System.Windows.Forms.Panel()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlPasswordLinks = New System.Windows.Forms.Panel()
        Me.linkLabelChangePassword = New System.Windows.Forms.LinkLabel()
        Me.linkLabelSetPassword = New System.Windows.Forms.LinkLabel()
        Me.lblPasswordInfo = New System.Windows.Forms.Label()
        Me.linkLabelRemovePassword = New System.Windows.Forms.LinkLabel()
        Me.pnlPasswordText = New System.Windows.Forms.Panel()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblNewPassword = New System.Windows.Forms.Label()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.lblEnterPassword = New System.Windows.Forms.Label()
        Me.lblOldPassword = New System.Windows.Forms.Label()
        Me.txtPasswordConfirm = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtOldPassword = New System.Windows.Forms.TextBox()
        Me.lblPasswordConfirm = New System.Windows.Forms.Label()
        Me.pnlAutoScroll.SuspendLayout()
        Me.tableLayoutMain.SuspendLayout()
        Me.pnlPasswordLinks.SuspendLayout()
        Me.pnlPasswordText.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAutoScroll
        '
        resources.ApplyResources(Me.pnlAutoScroll, "pnlAutoScroll")
        Me.pnlAutoScroll.Controls.Add(Me.tableLayoutMain)
        Me.pnlAutoScroll.Name = "pnlAutoScroll"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.pnlPasswordLinks, 0, 8)
        Me.tableLayoutMain.Controls.Add(Me.lblPasswordInfo, 0, 10)
        Me.tableLayoutMain.Controls.Add(Me.linkLabelRemovePassword, 1, 8)
        Me.tableLayoutMain.Controls.Add(Me.pnlPasswordText, 0, 5)
        Me.tableLayoutMain.Controls.Add(Me.lblHeader, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.lblEnterPassword, 0, 2)
        Me.tableLayoutMain.Controls.Add(Me.lblOldPassword, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.txtPasswordConfirm, 1, 6)
        Me.tableLayoutMain.Controls.Add(Me.txtPassword, 1, 5)
        Me.tableLayoutMain.Controls.Add(Me.txtOldPassword, 1, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblPasswordConfirm, 0, 6)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'pnlPasswordLinks
        '
        resources.ApplyResources(Me.pnlPasswordLinks, "pnlPasswordLinks")
        Me.pnlPasswordLinks.Controls.Add(Me.linkLabelChangePassword)
        Me.pnlPasswordLinks.Controls.Add(Me.linkLabelSetPassword)
        Me.pnlPasswordLinks.Name = "pnlPasswordLinks"
        '
        'linkLabelChangePassword
        '
        resources.ApplyResources(Me.linkLabelChangePassword, "linkLabelChangePassword")
        Me.linkLabelChangePassword.Name = "linkLabelChangePassword"
        Me.linkLabelChangePassword.TabStop = True
        '
        'linkLabelSetPassword
        '
        resources.ApplyResources(Me.linkLabelSetPassword, "linkLabelSetPassword")
        Me.linkLabelSetPassword.Name = "linkLabelSetPassword"
        Me.linkLabelSetPassword.TabStop = True
        '
        'lblPasswordInfo
        '
        Me.tableLayoutMain.SetColumnSpan(Me.lblPasswordInfo, 2)
        resources.ApplyResources(Me.lblPasswordInfo, "lblPasswordInfo")
        Me.lblPasswordInfo.Name = "lblPasswordInfo"
        '
        'linkLabelRemovePassword
        '
        resources.ApplyResources(Me.linkLabelRemovePassword, "linkLabelRemovePassword")
        Me.linkLabelRemovePassword.Name = "linkLabelRemovePassword"
        Me.linkLabelRemovePassword.TabStop = True
        '
        'pnlPasswordText
        '
        resources.ApplyResources(Me.pnlPasswordText, "pnlPasswordText")
        Me.pnlPasswordText.Controls.Add(Me.lblPassword)
        Me.pnlPasswordText.Controls.Add(Me.lblNewPassword)
        Me.pnlPasswordText.Name = "pnlPasswordText"
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'lblNewPassword
        '
        resources.ApplyResources(Me.lblNewPassword, "lblNewPassword")
        Me.lblNewPassword.Name = "lblNewPassword"
        '
        'lblHeader
        '
        resources.ApplyResources(Me.lblHeader, "lblHeader")
        Me.tableLayoutMain.SetColumnSpan(Me.lblHeader, 2)
        Me.lblHeader.Name = "lblHeader"
        '
        'lblEnterPassword
        '
        Me.tableLayoutMain.SetColumnSpan(Me.lblEnterPassword, 2)
        resources.ApplyResources(Me.lblEnterPassword, "lblEnterPassword")
        Me.lblEnterPassword.Name = "lblEnterPassword"
        '
        'lblOldPassword
        '
        resources.ApplyResources(Me.lblOldPassword, "lblOldPassword")
        Me.lblOldPassword.Name = "lblOldPassword"
        '
        'txtPasswordConfirm
        '
        resources.ApplyResources(Me.txtPasswordConfirm, "txtPasswordConfirm")
        Me.txtPasswordConfirm.Name = "txtPasswordConfirm"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        '
        'txtOldPassword
        '
        resources.ApplyResources(Me.txtOldPassword, "txtOldPassword")
        Me.txtOldPassword.Name = "txtOldPassword"
        '
        'lblPasswordConfirm
        '
        resources.ApplyResources(Me.lblPasswordConfirm, "lblPasswordConfirm")
        Me.lblPasswordConfirm.Name = "lblPasswordConfirm"
        '
        'PasswordSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlAutoScroll)
        Me.Name = "PasswordSettings"
        Me.pnlAutoScroll.ResumeLayout(False)
        Me.pnlAutoScroll.PerformLayout()
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.pnlPasswordLinks.ResumeLayout(False)
        Me.pnlPasswordLinks.PerformLayout()
        Me.pnlPasswordText.ResumeLayout(False)
        Me.pnlPasswordText.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlAutoScroll As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblNewPassword As System.Windows.Forms.Label
    Friend WithEvents txtOldPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblOldPassword As System.Windows.Forms.Label
    Friend WithEvents txtPasswordConfirm As System.Windows.Forms.TextBox
    Friend WithEvents lblPasswordConfirm As System.Windows.Forms.Label
    Friend WithEvents lblEnterPassword As System.Windows.Forms.Label
    Friend WithEvents lblPasswordInfo As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents linkLabelSetPassword As System.Windows.Forms.LinkLabel
    Friend WithEvents linkLabelChangePassword As System.Windows.Forms.LinkLabel
    Friend WithEvents linkLabelRemovePassword As System.Windows.Forms.LinkLabel
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlPasswordLinks As System.Windows.Forms.Panel
    Friend WithEvents pnlPasswordText As System.Windows.Forms.Panel
End Class
End Namespace
