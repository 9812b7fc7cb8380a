Namespace Contents.MenuParts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NoteDescSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NoteDescSettings))
        Me.pnlAutoScroll = New System.Windows.Forms.Panel()
        Me.lblHeader2 = New System.Windows.Forms.Label()
        Me.cmbNotesShowInformation = New System.Windows.Forms.ComboBox()
        Me.pnlNotesFonts = New System.Windows.Forms.Panel()
        Me.optNotesExtraLarge = New System.Windows.Forms.RadioButton()
        Me.optNotesLarge = New System.Windows.Forms.RadioButton()
        Me.optNotesNormal = New System.Windows.Forms.RadioButton()
        Me.optNotesSmall = New System.Windows.Forms.RadioButton()
        Me.optNotesVerySmall = New System.Windows.Forms.RadioButton()
        Me.pnlDescFonts = New System.Windows.Forms.Panel()
        Me.optDescExtraLarge = New System.Windows.Forms.RadioButton()
        Me.optDescLarge = New System.Windows.Forms.RadioButton()
        Me.optDescNormal = New System.Windows.Forms.RadioButton()
        Me.optDescSmall = New System.Windows.Forms.RadioButton()
        Me.optDescVerySmall = New System.Windows.Forms.RadioButton()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.cmbDescShowInformation = New System.Windows.Forms.ComboBox()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlAutoScroll.SuspendLayout()
        Me.pnlNotesFonts.SuspendLayout()
        Me.pnlDescFonts.SuspendLayout()
        Me.tableLayoutMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAutoScroll
        '
        resources.ApplyResources(Me.pnlAutoScroll, "pnlAutoScroll")
        Me.pnlAutoScroll.Controls.Add(Me.tableLayoutMain)
        Me.pnlAutoScroll.Name = "pnlAutoScroll"
        '
        'lblHeader2
        '
        resources.ApplyResources(Me.lblHeader2, "lblHeader2")
        Me.lblHeader2.Name = "lblHeader2"
        '
        'cmbNotesShowInformation
        '
        resources.ApplyResources(Me.cmbNotesShowInformation, "cmbNotesShowInformation")
        Me.cmbNotesShowInformation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNotesShowInformation.FormattingEnabled = True
        Me.cmbNotesShowInformation.Name = "cmbNotesShowInformation"
        '
        'pnlNotesFonts
        '
        resources.ApplyResources(Me.pnlNotesFonts, "pnlNotesFonts")
        Me.pnlNotesFonts.Controls.Add(Me.optNotesExtraLarge)
        Me.pnlNotesFonts.Controls.Add(Me.optNotesLarge)
        Me.pnlNotesFonts.Controls.Add(Me.optNotesNormal)
        Me.pnlNotesFonts.Controls.Add(Me.optNotesSmall)
        Me.pnlNotesFonts.Controls.Add(Me.optNotesVerySmall)
        Me.pnlNotesFonts.Name = "pnlNotesFonts"
        '
        'optNotesExtraLarge
        '
        resources.ApplyResources(Me.optNotesExtraLarge, "optNotesExtraLarge")
        Me.optNotesExtraLarge.FlatAppearance.BorderSize = 0
        Me.optNotesExtraLarge.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.optNotesExtraLarge.Name = "optNotesExtraLarge"
        Me.optNotesExtraLarge.TabStop = True
        Me.optNotesExtraLarge.UseVisualStyleBackColor = True
        '
        'optNotesLarge
        '
        resources.ApplyResources(Me.optNotesLarge, "optNotesLarge")
        Me.optNotesLarge.FlatAppearance.BorderSize = 0
        Me.optNotesLarge.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.optNotesLarge.Name = "optNotesLarge"
        Me.optNotesLarge.TabStop = True
        Me.optNotesLarge.UseVisualStyleBackColor = True
        '
        'optNotesNormal
        '
        resources.ApplyResources(Me.optNotesNormal, "optNotesNormal")
        Me.optNotesNormal.FlatAppearance.BorderSize = 0
        Me.optNotesNormal.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.optNotesNormal.Name = "optNotesNormal"
        Me.optNotesNormal.TabStop = True
        Me.optNotesNormal.UseVisualStyleBackColor = True
        '
        'optNotesSmall
        '
        resources.ApplyResources(Me.optNotesSmall, "optNotesSmall")
        Me.optNotesSmall.FlatAppearance.BorderSize = 0
        Me.optNotesSmall.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.optNotesSmall.Name = "optNotesSmall"
        Me.optNotesSmall.TabStop = True
        Me.optNotesSmall.UseVisualStyleBackColor = True
        '
        'optNotesVerySmall
        '
        resources.ApplyResources(Me.optNotesVerySmall, "optNotesVerySmall")
        Me.optNotesVerySmall.FlatAppearance.BorderSize = 0
        Me.optNotesVerySmall.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.optNotesVerySmall.Name = "optNotesVerySmall"
        Me.optNotesVerySmall.TabStop = True
        Me.optNotesVerySmall.UseVisualStyleBackColor = True
        '
        'pnlDescFonts
        '
        resources.ApplyResources(Me.pnlDescFonts, "pnlDescFonts")
        Me.pnlDescFonts.Controls.Add(Me.optDescExtraLarge)
        Me.pnlDescFonts.Controls.Add(Me.optDescLarge)
        Me.pnlDescFonts.Controls.Add(Me.optDescNormal)
        Me.pnlDescFonts.Controls.Add(Me.optDescSmall)
        Me.pnlDescFonts.Controls.Add(Me.optDescVerySmall)
        Me.pnlDescFonts.Name = "pnlDescFonts"
        '
        'optDescExtraLarge
        '
        resources.ApplyResources(Me.optDescExtraLarge, "optDescExtraLarge")
        Me.optDescExtraLarge.FlatAppearance.BorderSize = 0
        Me.optDescExtraLarge.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.optDescExtraLarge.Name = "optDescExtraLarge"
        Me.optDescExtraLarge.TabStop = True
        Me.optDescExtraLarge.UseVisualStyleBackColor = True
        '
        'optDescLarge
        '
        resources.ApplyResources(Me.optDescLarge, "optDescLarge")
        Me.optDescLarge.FlatAppearance.BorderSize = 0
        Me.optDescLarge.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.optDescLarge.Name = "optDescLarge"
        Me.optDescLarge.TabStop = True
        Me.optDescLarge.UseVisualStyleBackColor = True
        '
        'optDescNormal
        '
        resources.ApplyResources(Me.optDescNormal, "optDescNormal")
        Me.optDescNormal.FlatAppearance.BorderSize = 0
        Me.optDescNormal.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.optDescNormal.Name = "optDescNormal"
        Me.optDescNormal.TabStop = True
        Me.optDescNormal.UseVisualStyleBackColor = True
        '
        'optDescSmall
        '
        resources.ApplyResources(Me.optDescSmall, "optDescSmall")
        Me.optDescSmall.FlatAppearance.BorderSize = 0
        Me.optDescSmall.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.optDescSmall.Name = "optDescSmall"
        Me.optDescSmall.TabStop = True
        Me.optDescSmall.UseVisualStyleBackColor = True
        '
        'optDescVerySmall
        '
        resources.ApplyResources(Me.optDescVerySmall, "optDescVerySmall")
        Me.optDescVerySmall.FlatAppearance.BorderSize = 0
        Me.optDescVerySmall.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.optDescVerySmall.Name = "optDescVerySmall"
        Me.optDescVerySmall.TabStop = True
        Me.optDescVerySmall.UseVisualStyleBackColor = True
        '
        'lblHeader
        '
        resources.ApplyResources(Me.lblHeader, "lblHeader")
        Me.lblHeader.Name = "lblHeader"
        '
        'cmbDescShowInformation
        '
        resources.ApplyResources(Me.cmbDescShowInformation, "cmbDescShowInformation")
        Me.cmbDescShowInformation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDescShowInformation.FormattingEnabled = True
        Me.cmbDescShowInformation.Name = "cmbDescShowInformation"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.lblHeader, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.pnlNotesFonts, 1, 4)
        Me.tableLayoutMain.Controls.Add(Me.cmbNotesShowInformation, 1, 2)
        Me.tableLayoutMain.Controls.Add(Me.pnlDescFonts, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblHeader2, 1, 0)
        Me.tableLayoutMain.Controls.Add(Me.cmbDescShowInformation, 0, 2)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'NoteDescSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlAutoScroll)
        Me.Name = "NoteDescSettings"
        Me.pnlAutoScroll.ResumeLayout(False)
        Me.pnlAutoScroll.PerformLayout()
        Me.pnlNotesFonts.ResumeLayout(False)
        Me.pnlNotesFonts.PerformLayout()
        Me.pnlDescFonts.ResumeLayout(False)
        Me.pnlDescFonts.PerformLayout()
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlAutoScroll As System.Windows.Forms.Panel
    Friend WithEvents optNotesExtraLarge As System.Windows.Forms.RadioButton
    Friend WithEvents optNotesLarge As System.Windows.Forms.RadioButton
    Friend WithEvents optNotesNormal As System.Windows.Forms.RadioButton
    Friend WithEvents optNotesSmall As System.Windows.Forms.RadioButton
    Friend WithEvents optNotesVerySmall As System.Windows.Forms.RadioButton
    Friend WithEvents cmbNotesShowInformation As System.Windows.Forms.ComboBox
    Friend WithEvents optDescExtraLarge As System.Windows.Forms.RadioButton
    Friend WithEvents optDescLarge As System.Windows.Forms.RadioButton
    Friend WithEvents optDescNormal As System.Windows.Forms.RadioButton
    Friend WithEvents optDescVerySmall As System.Windows.Forms.RadioButton
    Friend WithEvents cmbDescShowInformation As System.Windows.Forms.ComboBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents optDescSmall As System.Windows.Forms.RadioButton
    Friend WithEvents pnlDescFonts As System.Windows.Forms.Panel
    Friend WithEvents pnlNotesFonts As System.Windows.Forms.Panel
    Friend WithEvents lblHeader2 As System.Windows.Forms.Label
    Friend WithEvents tableLayoutMain As TableLayoutPanel
End Class
End Namespace
