Imports Torrelio.QuestTool
Namespace Global.Torrelio.Activation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Activation
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Activation))
        Me.lblActivationInfo = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.txtCompany = New System.Windows.Forms.TextBox()
        Me.lblActivationKey = New System.Windows.Forms.Label()
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.lblPrivacy = New System.Windows.Forms.Label()
        Me.lblLoginInfo = New System.Windows.Forms.Label()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.pnlWhiteBg = New System.Windows.Forms.Panel()
        Me.lnkOptions = New System.Windows.Forms.LinkLabel()
        Me.btnTestAdmin = New System.Windows.Forms.Button()
        Me.lblIsAdmin = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.LogoPictureBox,System.ComponentModel.ISupportInitialize).BeginInit
        Me.pnlWhiteBg.SuspendLayout
        Me.pnlButtons.SuspendLayout
        Me.tableLayoutMain.SuspendLayout
        Me.SuspendLayout
        '
        'lblActivationInfo
        '
        resources.ApplyResources(Me.lblActivationInfo, "lblActivationInfo")
        Me.lblActivationInfo.Name = "lblActivationInfo"
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.tableLayoutMain.SetColumnSpan(Me.lblStatus, 2)
        Me.lblStatus.Name = "lblStatus"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = true
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = true
        '
        'txtKey
        '
        resources.ApplyResources(Me.txtKey, "txtKey")
        Me.txtKey.Name = "txtKey"
        '
        'txtCompany
        '
        resources.ApplyResources(Me.txtCompany, "txtCompany")
        Me.txtCompany.Name = "txtCompany"
        '
        'lblActivationKey
        '
        resources.ApplyResources(Me.lblActivationKey, "lblActivationKey")
        Me.lblActivationKey.Name = "lblActivationKey"
        '
        'lblCompanyName
        '
        resources.ApplyResources(Me.lblCompanyName, "lblCompanyName")
        Me.lblCompanyName.Name = "lblCompanyName"
        '
        'lblPrivacy
        '
        resources.ApplyResources(Me.lblPrivacy, "lblPrivacy")
        Me.tableLayoutMain.SetColumnSpan(Me.lblPrivacy, 2)
        Me.lblPrivacy.Name = "lblPrivacy"
        '
        'lblLoginInfo
        '
        Me.lblLoginInfo.AutoEllipsis = true
        resources.ApplyResources(Me.lblLoginInfo, "lblLoginInfo")
        Me.tableLayoutMain.SetColumnSpan(Me.lblLoginInfo, 2)
        Me.lblLoginInfo.Name = "lblLoginInfo"
        '
        'LogoPictureBox
        '
        resources.ApplyResources(Me.LogoPictureBox, "LogoPictureBox")
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.TabStop = false
        '
        'pnlWhiteBg
        '
        resources.ApplyResources(Me.pnlWhiteBg, "pnlWhiteBg")
        Me.pnlWhiteBg.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.pnlWhiteBg.Controls.Add(Me.lblActivationInfo)
        Me.pnlWhiteBg.Controls.Add(Me.lnkOptions)
        Me.pnlWhiteBg.Name = "pnlWhiteBg"
        '
        'lnkOptions
        '
        resources.ApplyResources(Me.lnkOptions, "lnkOptions")
        Me.lnkOptions.Name = "lnkOptions"
        Me.lnkOptions.TabStop = true
        '
        'btnTestAdmin
        '
        resources.ApplyResources(Me.btnTestAdmin, "btnTestAdmin")
        Me.btnTestAdmin.Name = "btnTestAdmin"
        Me.btnTestAdmin.UseVisualStyleBackColor = true
        '
        'lblIsAdmin
        '
        resources.ApplyResources(Me.lblIsAdmin, "lblIsAdmin")
        Me.tableLayoutMain.SetColumnSpan(Me.lblIsAdmin, 2)
        Me.lblIsAdmin.Name = "lblIsAdmin"
        '
        'pnlButtons
        '
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.tableLayoutMain.SetColumnSpan(Me.pnlButtons, 2)
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.btnTestAdmin)
        Me.pnlButtons.Controls.Add(Me.cmdOK)
        Me.pnlButtons.Name = "pnlButtons"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.txtKey, 1, 6)
        Me.tableLayoutMain.Controls.Add(Me.pnlButtons, 0, 12)
        Me.tableLayoutMain.Controls.Add(Me.lblLoginInfo, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.lblStatus, 0, 8)
        Me.tableLayoutMain.Controls.Add(Me.txtCompany, 1, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblIsAdmin, 0, 10)
        Me.tableLayoutMain.Controls.Add(Me.lblPrivacy, 0, 2)
        Me.tableLayoutMain.Controls.Add(Me.lblCompanyName, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblActivationKey, 0, 6)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'Activation
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.tableLayoutMain)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.pnlWhiteBg)
        Me.Name = "Activation"
        CType(Me.LogoPictureBox,System.ComponentModel.ISupportInitialize).EndInit
        Me.pnlWhiteBg.ResumeLayout(false)
        Me.pnlWhiteBg.PerformLayout
        Me.pnlButtons.ResumeLayout(false)
        Me.pnlButtons.PerformLayout
        Me.tableLayoutMain.ResumeLayout(false)
        Me.tableLayoutMain.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents lblActivationInfo As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblPrivacy As System.Windows.Forms.Label
    Friend WithEvents lblLoginInfo As System.Windows.Forms.Label
    Friend WithEvents lblActivationKey As System.Windows.Forms.Label
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents pnlWhiteBg As System.Windows.Forms.Panel
    Friend WithEvents lnkOptions As System.Windows.Forms.LinkLabel
    Friend WithEvents btnTestAdmin As System.Windows.Forms.Button
    Friend WithEvents lblIsAdmin As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel

End Class
End Namespace
