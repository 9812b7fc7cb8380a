Namespace Contents.MenuParts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LanguageSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LanguageSettings))
        Me.pnlAutoScroll = New System.Windows.Forms.Panel()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.cmbAssessmentLanguage = New System.Windows.Forms.ComboBox()
        Me.cmbToolLanguage = New System.Windows.Forms.ComboBox()
        Me.cmbSpellCheckerLanguage = New System.Windows.Forms.ComboBox()
        Me.lblChangeToolLangInfo = New System.Windows.Forms.Label()
        Me.lblAssessmentLanguage = New System.Windows.Forms.Label()
        Me.lblSpellLanguage = New System.Windows.Forms.Label()
        Me.lblToolLanguage = New System.Windows.Forms.Label()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlAutoScroll.SuspendLayout()
        Me.tableLayoutMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAutoScroll
        '
        resources.ApplyResources(Me.pnlAutoScroll, "pnlAutoScroll")
        Me.pnlAutoScroll.Controls.Add(Me.tableLayoutMain)
        Me.pnlAutoScroll.Name = "pnlAutoScroll"
        '
        'lblHeader
        '
        resources.ApplyResources(Me.lblHeader, "lblHeader")
        Me.tableLayoutMain.SetColumnSpan(Me.lblHeader, 2)
        Me.lblHeader.Name = "lblHeader"
        '
        'cmbAssessmentLanguage
        '
        resources.ApplyResources(Me.cmbAssessmentLanguage, "cmbAssessmentLanguage")
        Me.cmbAssessmentLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAssessmentLanguage.FormattingEnabled = True
        Me.cmbAssessmentLanguage.Items.AddRange(New Object() {resources.GetString("cmbAssessmentLanguage.Items"), resources.GetString("cmbAssessmentLanguage.Items1")})
        Me.cmbAssessmentLanguage.Name = "cmbAssessmentLanguage"
        '
        'cmbToolLanguage
        '
        resources.ApplyResources(Me.cmbToolLanguage, "cmbToolLanguage")
        Me.cmbToolLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToolLanguage.FormattingEnabled = True
        Me.cmbToolLanguage.Items.AddRange(New Object() {resources.GetString("cmbToolLanguage.Items"), resources.GetString("cmbToolLanguage.Items1")})
        Me.cmbToolLanguage.Name = "cmbToolLanguage"
        '
        'cmbSpellCheckerLanguage
        '
        resources.ApplyResources(Me.cmbSpellCheckerLanguage, "cmbSpellCheckerLanguage")
        Me.cmbSpellCheckerLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpellCheckerLanguage.FormattingEnabled = True
        Me.cmbSpellCheckerLanguage.Items.AddRange(New Object() {resources.GetString("cmbSpellCheckerLanguage.Items"), resources.GetString("cmbSpellCheckerLanguage.Items1")})
        Me.cmbSpellCheckerLanguage.Name = "cmbSpellCheckerLanguage"
        '
        'lblChangeToolLangInfo
        '
        resources.ApplyResources(Me.lblChangeToolLangInfo, "lblChangeToolLangInfo")
        Me.tableLayoutMain.SetColumnSpan(Me.lblChangeToolLangInfo, 2)
        Me.lblChangeToolLangInfo.Name = "lblChangeToolLangInfo"
        '
        'lblAssessmentLanguage
        '
        resources.ApplyResources(Me.lblAssessmentLanguage, "lblAssessmentLanguage")
        Me.lblAssessmentLanguage.Name = "lblAssessmentLanguage"
        '
        'lblSpellLanguage
        '
        resources.ApplyResources(Me.lblSpellLanguage, "lblSpellLanguage")
        Me.lblSpellLanguage.Name = "lblSpellLanguage"
        '
        'lblToolLanguage
        '
        resources.ApplyResources(Me.lblToolLanguage, "lblToolLanguage")
        Me.lblToolLanguage.Name = "lblToolLanguage"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.lblHeader, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.cmbAssessmentLanguage, 1, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblToolLanguage, 0, 2)
        Me.tableLayoutMain.Controls.Add(Me.cmbSpellCheckerLanguage, 1, 3)
        Me.tableLayoutMain.Controls.Add(Me.cmbToolLanguage, 1, 2)
        Me.tableLayoutMain.Controls.Add(Me.lblSpellLanguage, 0, 3)
        Me.tableLayoutMain.Controls.Add(Me.lblAssessmentLanguage, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblChangeToolLangInfo, 0, 6)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'LanguageSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlAutoScroll)
        Me.Name = "LanguageSettings"
        Me.pnlAutoScroll.ResumeLayout(False)
        Me.pnlAutoScroll.PerformLayout()
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlAutoScroll As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As Label
    Friend WithEvents cmbAssessmentLanguage As ComboBox
    Friend WithEvents cmbToolLanguage As ComboBox
    Friend WithEvents cmbSpellCheckerLanguage As ComboBox
    Friend WithEvents lblChangeToolLangInfo As Label
    Friend WithEvents lblAssessmentLanguage As Label
    Friend WithEvents lblSpellLanguage As Label
    Friend WithEvents lblToolLanguage As Label
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
End Class
End Namespace
