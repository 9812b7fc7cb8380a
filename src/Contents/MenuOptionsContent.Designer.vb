Namespace Contents
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MenuOptionsContent
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MenuOptionsContent))
        Me.pnlMainContainer = New System.Windows.Forms.Panel()
        Me.pnlAutoScroll = New System.Windows.Forms.Panel()
        Me.pnlOptionsContainer = New System.Windows.Forms.Panel()
        Me.pnlOkCancel = New System.Windows.Forms.Panel()
        Me.linkLabelReset = New System.Windows.Forms.LinkLabel()
        Me.linkLabelApplyChanges = New System.Windows.Forms.LinkLabel()
        Me.pnlMenuHighlighter = New System.Windows.Forms.Panel()
        Me.pnlMenu = New System.Windows.Forms.Panel()
        Me.radioButtonPassword = New System.Windows.Forms.RadioButton()
        Me.radioButtonQuestionnaires = New System.Windows.Forms.RadioButton()
        Me.radioButtonLanguage = New System.Windows.Forms.RadioButton()
        Me.radioButtonNoteDesc = New System.Windows.Forms.RadioButton()
        Me.radioButtonAppearance = New System.Windows.Forms.RadioButton()
        Me.MenuHeader1 = New Torrelio.QuestTool.Contents.MenuHeader()
        Me.pnlMainContainer.SuspendLayout()
        Me.pnlAutoScroll.SuspendLayout()
        Me.pnlOkCancel.SuspendLayout()
        Me.pnlMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMainContainer
        '
        Me.pnlMainContainer.BackColor = System.Drawing.Color.Transparent
        Me.pnlMainContainer.Controls.Add(Me.pnlAutoScroll)
        resources.ApplyResources(Me.pnlMainContainer, "pnlMainContainer")
        Me.pnlMainContainer.Name = "pnlMainContainer"
        '
        'pnlAutoScroll
        '
        resources.ApplyResources(Me.pnlAutoScroll, "pnlAutoScroll")
        Me.pnlAutoScroll.Controls.Add(Me.pnlOptionsContainer)
        Me.pnlAutoScroll.Controls.Add(Me.pnlOkCancel)
        Me.pnlAutoScroll.Controls.Add(Me.pnlMenuHighlighter)
        Me.pnlAutoScroll.Controls.Add(Me.pnlMenu)
        Me.pnlAutoScroll.Name = "pnlAutoScroll"
        '
        'pnlOptionsContainer
        '
        resources.ApplyResources(Me.pnlOptionsContainer, "pnlOptionsContainer")
        Me.pnlOptionsContainer.Name = "pnlOptionsContainer"
        '
        'pnlOkCancel
        '
        Me.pnlOkCancel.Controls.Add(Me.linkLabelReset)
        Me.pnlOkCancel.Controls.Add(Me.linkLabelApplyChanges)
        resources.ApplyResources(Me.pnlOkCancel, "pnlOkCancel")
        Me.pnlOkCancel.Name = "pnlOkCancel"
        '
        'linkLabelReset
        '
        resources.ApplyResources(Me.linkLabelReset, "linkLabelReset")
        Me.linkLabelReset.Name = "linkLabelReset"
        Me.linkLabelReset.TabStop = True
        '
        'linkLabelApplyChanges
        '
        resources.ApplyResources(Me.linkLabelApplyChanges, "linkLabelApplyChanges")
        Me.linkLabelApplyChanges.Name = "linkLabelApplyChanges"
        Me.linkLabelApplyChanges.TabStop = True
        '
        'pnlMenuHighlighter
        '
        resources.ApplyResources(Me.pnlMenuHighlighter, "pnlMenuHighlighter")
        Me.pnlMenuHighlighter.Name = "pnlMenuHighlighter"
        '
        'pnlMenu
        '
        resources.ApplyResources(Me.pnlMenu, "pnlMenu")
        Me.pnlMenu.Controls.Add(Me.radioButtonPassword)
        Me.pnlMenu.Controls.Add(Me.radioButtonQuestionnaires)
        Me.pnlMenu.Controls.Add(Me.radioButtonLanguage)
        Me.pnlMenu.Controls.Add(Me.radioButtonNoteDesc)
        Me.pnlMenu.Controls.Add(Me.radioButtonAppearance)
        Me.pnlMenu.Name = "pnlMenu"
        '
        'radioButtonPassword
        '
        resources.ApplyResources(Me.radioButtonPassword, "radioButtonPassword")
        Me.radioButtonPassword.FlatAppearance.BorderSize = 0
        Me.radioButtonPassword.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.InactiveCaption
        Me.radioButtonPassword.Name = "radioButtonPassword"
        Me.radioButtonPassword.TabStop = True
        Me.radioButtonPassword.UseVisualStyleBackColor = True
        '
        'radioButtonQuestionnaires
        '
        resources.ApplyResources(Me.radioButtonQuestionnaires, "radioButtonQuestionnaires")
        Me.radioButtonQuestionnaires.FlatAppearance.BorderSize = 0
        Me.radioButtonQuestionnaires.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.InactiveCaption
        Me.radioButtonQuestionnaires.Name = "radioButtonQuestionnaires"
        Me.radioButtonQuestionnaires.TabStop = True
        Me.radioButtonQuestionnaires.UseVisualStyleBackColor = True
        '
        'radioButtonLanguage
        '
        resources.ApplyResources(Me.radioButtonLanguage, "radioButtonLanguage")
        Me.radioButtonLanguage.FlatAppearance.BorderSize = 0
        Me.radioButtonLanguage.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.InactiveCaption
        Me.radioButtonLanguage.Name = "radioButtonLanguage"
        Me.radioButtonLanguage.TabStop = True
        Me.radioButtonLanguage.UseVisualStyleBackColor = True
        '
        'radioButtonNoteDesc
        '
        resources.ApplyResources(Me.radioButtonNoteDesc, "radioButtonNoteDesc")
        Me.radioButtonNoteDesc.FlatAppearance.BorderSize = 0
        Me.radioButtonNoteDesc.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.InactiveCaption
        Me.radioButtonNoteDesc.Name = "radioButtonNoteDesc"
        Me.radioButtonNoteDesc.TabStop = True
        Me.radioButtonNoteDesc.UseVisualStyleBackColor = True
        '
        'radioButtonAppearance
        '
        resources.ApplyResources(Me.radioButtonAppearance, "radioButtonAppearance")
        Me.radioButtonAppearance.FlatAppearance.BorderSize = 0
        Me.radioButtonAppearance.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.InactiveCaption
        Me.radioButtonAppearance.Name = "radioButtonAppearance"
        Me.radioButtonAppearance.TabStop = True
        Me.radioButtonAppearance.UseVisualStyleBackColor = True
        '
        'MenuHeader1
        '
        Me.MenuHeader1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.MenuHeader1, "MenuHeader1")
        Me.MenuHeader1.Name = "MenuHeader1"
        '
        'MenuOptionsContent
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnlMainContainer)
        Me.Controls.Add(Me.MenuHeader1)
        Me.Name = "MenuOptionsContent"
        Me.pnlMainContainer.ResumeLayout(False)
        Me.pnlAutoScroll.ResumeLayout(False)
        Me.pnlAutoScroll.PerformLayout()
        Me.pnlOkCancel.ResumeLayout(False)
        Me.pnlOkCancel.PerformLayout()
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlMenu.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MenuHeader1 As Torrelio.QuestTool.Contents.MenuHeader
    Friend WithEvents pnlMainContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlAutoScroll As System.Windows.Forms.Panel
    Friend WithEvents pnlOkCancel As System.Windows.Forms.Panel
    Friend WithEvents linkLabelApplyChanges As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlMenu As System.Windows.Forms.Panel
    Friend WithEvents pnlOptionsContainer As System.Windows.Forms.Panel
    Friend WithEvents radioButtonLanguage As System.Windows.Forms.RadioButton
    Friend WithEvents radioButtonQuestionnaires As System.Windows.Forms.RadioButton
    Friend WithEvents radioButtonPassword As System.Windows.Forms.RadioButton
    Friend WithEvents radioButtonAppearance As System.Windows.Forms.RadioButton
    Friend WithEvents pnlMenuHighlighter As System.Windows.Forms.Panel
    Friend WithEvents linkLabelReset As System.Windows.Forms.LinkLabel
    Friend WithEvents radioButtonNoteDesc As System.Windows.Forms.RadioButton
End Class
End Namespace
