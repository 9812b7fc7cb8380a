<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProxyForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProxyForm))
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblEnterPassword = New System.Windows.Forms.Label()
        Me.txtProxyAddress = New System.Windows.Forms.TextBox()
        Me.LblProxyAddress = New System.Windows.Forms.Label()
        Me.txtDomain = New System.Windows.Forms.TextBox()
        Me.lblDomain = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.LlbPort = New System.Windows.Forms.Label()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.MenuHeader1 = New Torrelio.QuestTool.Contents.MenuHeader()
        Me.tableLayoutMain.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'UsernameLabel
        '
        resources.ApplyResources(Me.UsernameLabel, "UsernameLabel")
        Me.UsernameLabel.Name = "UsernameLabel"
        '
        'PasswordLabel
        '
        resources.ApplyResources(Me.PasswordLabel, "PasswordLabel")
        Me.PasswordLabel.Name = "PasswordLabel"
        '
        'txtUserName
        '
        Me.txtUserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtUserName, "txtUserName")
        Me.txtUserName.Name = "txtUserName"
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        '
        'lblEnterPassword
        '
        resources.ApplyResources(Me.lblEnterPassword, "lblEnterPassword")
        Me.tableLayoutMain.SetColumnSpan(Me.lblEnterPassword, 2)
        Me.lblEnterPassword.Name = "lblEnterPassword"
        '
        'txtProxyAddress
        '
        Me.txtProxyAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtProxyAddress, "txtProxyAddress")
        Me.txtProxyAddress.Name = "txtProxyAddress"
        '
        'LblProxyAddress
        '
        resources.ApplyResources(Me.LblProxyAddress, "LblProxyAddress")
        Me.LblProxyAddress.Name = "LblProxyAddress"
        '
        'txtDomain
        '
        Me.txtDomain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtDomain, "txtDomain")
        Me.txtDomain.Name = "txtDomain"
        '
        'lblDomain
        '
        resources.ApplyResources(Me.lblDomain, "lblDomain")
        Me.lblDomain.Name = "lblDomain"
        '
        'txtPort
        '
        Me.txtPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtPort, "txtPort")
        Me.txtPort.Name = "txtPort"
        '
        'LlbPort
        '
        resources.ApplyResources(Me.LlbPort, "LlbPort")
        Me.LlbPort.Name = "LlbPort"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.pnlButtons, 0, 14)
        Me.tableLayoutMain.Controls.Add(Me.MenuHeader1, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.lblEnterPassword, 0, 2)
        Me.tableLayoutMain.Controls.Add(Me.txtDomain, 1, 12)
        Me.tableLayoutMain.Controls.Add(Me.txtPort, 1, 6)
        Me.tableLayoutMain.Controls.Add(Me.lblDomain, 0, 12)
        Me.tableLayoutMain.Controls.Add(Me.LblProxyAddress, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.txtPassword, 1, 10)
        Me.tableLayoutMain.Controls.Add(Me.LlbPort, 0, 6)
        Me.tableLayoutMain.Controls.Add(Me.PasswordLabel, 0, 10)
        Me.tableLayoutMain.Controls.Add(Me.txtUserName, 1, 8)
        Me.tableLayoutMain.Controls.Add(Me.txtProxyAddress, 1, 4)
        Me.tableLayoutMain.Controls.Add(Me.UsernameLabel, 0, 8)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'pnlButtons
        '
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.tableLayoutMain.SetColumnSpan(Me.pnlButtons, 2)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOk)
        Me.pnlButtons.Name = "pnlButtons"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        '
        'MenuHeader1
        '
        Me.MenuHeader1.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutMain.SetColumnSpan(Me.MenuHeader1, 5)
        resources.ApplyResources(Me.MenuHeader1, "MenuHeader1")
        Me.MenuHeader1.Name = "MenuHeader1"
        '
        'ProxyForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.tableLayoutMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProxyForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblEnterPassword As System.Windows.Forms.Label
    Friend WithEvents txtProxyAddress As System.Windows.Forms.TextBox
    Friend WithEvents LblProxyAddress As System.Windows.Forms.Label
    Friend WithEvents txtDomain As System.Windows.Forms.TextBox
    Friend WithEvents lblDomain As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents LlbPort As System.Windows.Forms.Label
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MenuHeader1 As Torrelio.QuestTool.Contents.MenuHeader
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
