<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleCheckerMenu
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleCheckerMenu))
        Me.ToolStripRule = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButtonRule = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItemError = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemWarning = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemIndetermined = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemSatisfied = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemNA = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemIgnored = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemSpecificEnvironments = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMBD = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAGE = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDID = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTPS = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemPLS = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAPA = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemActions = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemRecToSat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemRulToSat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemRecToRaised = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemRulToRaised = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemRecToIndet = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemRulToIndet = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripRule.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripRule
        '
        Me.ToolStripRule.CanOverflow = False
        Me.ToolStripRule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripRule.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStripRule.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButtonRule})
        Me.ToolStripRule.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripRule.Name = "ToolStripRule"
        Me.ToolStripRule.Size = New System.Drawing.Size(300, 40)
        Me.ToolStripRule.TabIndex = 0
        Me.ToolStripRule.Text = "ToolStripError"
        '
        'ToolStripDropDownButtonRule
        '
        Me.ToolStripDropDownButtonRule.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButtonRule.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemError, Me.ToolStripMenuItemWarning, Me.ToolStripMenuItemIndetermined, Me.ToolStripMenuItemSatisfied, Me.ToolStripMenuItemNA, Me.ToolStripMenuItemIgnored, Me.ToolStripSeparator1, Me.ToolStripMenuItemSelectAll, Me.ToolStripSeparator2, Me.ToolStripMenuItemSpecificEnvironments, Me.ToolStripSeparator3, Me.ToolStripSeparator4, Me.ToolStripMenuItemActions})
        Me.ToolStripDropDownButtonRule.Image = CType(resources.GetObject("ToolStripDropDownButtonRule.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonRule.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonRule.Name = "ToolStripDropDownButtonRule"
        Me.ToolStripDropDownButtonRule.Size = New System.Drawing.Size(256, 37)
        Me.ToolStripDropDownButtonRule.Text = "Rules and recommendations"
        '
        'ToolStripMenuItemError
        '
        Me.ToolStripMenuItemError.Checked = True
        Me.ToolStripMenuItemError.CheckOnClick = True
        Me.ToolStripMenuItemError.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItemError.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItemError.Name = "ToolStripMenuItemError"
        Me.ToolStripMenuItemError.Size = New System.Drawing.Size(269, 30)
        Me.ToolStripMenuItemError.Text = "Errors"
        '
        'ToolStripMenuItemWarning
        '
        Me.ToolStripMenuItemWarning.Checked = True
        Me.ToolStripMenuItemWarning.CheckOnClick = True
        Me.ToolStripMenuItemWarning.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItemWarning.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItemWarning.Name = "ToolStripMenuItemWarning"
        Me.ToolStripMenuItemWarning.Size = New System.Drawing.Size(269, 30)
        Me.ToolStripMenuItemWarning.Text = "Warnings"
        '
        'ToolStripMenuItemIndetermined
        '
        Me.ToolStripMenuItemIndetermined.CheckOnClick = True
        Me.ToolStripMenuItemIndetermined.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItemIndetermined.Name = "ToolStripMenuItemIndetermined"
        Me.ToolStripMenuItemIndetermined.Size = New System.Drawing.Size(269, 30)
        Me.ToolStripMenuItemIndetermined.Text = "indetermined"
        '
        'ToolStripMenuItemSatisfied
        '
        Me.ToolStripMenuItemSatisfied.CheckOnClick = True
        Me.ToolStripMenuItemSatisfied.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItemSatisfied.Name = "ToolStripMenuItemSatisfied"
        Me.ToolStripMenuItemSatisfied.Size = New System.Drawing.Size(269, 30)
        Me.ToolStripMenuItemSatisfied.Text = "satisfied"
        '
        'ToolStripMenuItemNA
        '
        Me.ToolStripMenuItemNA.CheckOnClick = True
        Me.ToolStripMenuItemNA.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItemNA.Name = "ToolStripMenuItemNA"
        Me.ToolStripMenuItemNA.Size = New System.Drawing.Size(269, 30)
        Me.ToolStripMenuItemNA.Text = "not applicable"
        '
        'ToolStripMenuItemIgnored
        '
        Me.ToolStripMenuItemIgnored.CheckOnClick = True
        Me.ToolStripMenuItemIgnored.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItemIgnored.Name = "ToolStripMenuItemIgnored"
        Me.ToolStripMenuItemIgnored.Size = New System.Drawing.Size(269, 30)
        Me.ToolStripMenuItemIgnored.Text = "ignored"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(266, 6)
        '
        'ToolStripMenuItemSelectAll
        '
        Me.ToolStripMenuItemSelectAll.CheckOnClick = True
        Me.ToolStripMenuItemSelectAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItemSelectAll.Name = "ToolStripMenuItemSelectAll"
        Me.ToolStripMenuItemSelectAll.Size = New System.Drawing.Size(269, 30)
        Me.ToolStripMenuItemSelectAll.Text = "all"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(266, 6)
        '
        'ToolStripMenuItemSpecificEnvironments
        '
        Me.ToolStripMenuItemSpecificEnvironments.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemMBD, Me.ToolStripMenuItemAGE, Me.ToolStripMenuItemDID, Me.ToolStripMenuItemTPS, Me.ToolStripMenuItemPLS, Me.ToolStripMenuItemAPA})
        Me.ToolStripMenuItemSpecificEnvironments.Name = "ToolStripMenuItemSpecificEnvironments"
        Me.ToolStripMenuItemSpecificEnvironments.Size = New System.Drawing.Size(269, 30)
        Me.ToolStripMenuItemSpecificEnvironments.Text = "Specific Environments"
        Me.ToolStripMenuItemSpecificEnvironments.ToolTipText = "Chapter 2.2 of the VDA guidelines: Application in specific environments" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Unchecked ru" & _
        "le sets will be set on the ignored list."
        '
        'ToolStripMenuItemMBD
        '
        Me.ToolStripMenuItemMBD.CheckOnClick = True
        Me.ToolStripMenuItemMBD.Name = "ToolStripMenuItemMBD"
        Me.ToolStripMenuItemMBD.Size = New System.Drawing.Size(493, 30)
        Me.ToolStripMenuItemMBD.Text = "MBD Model based development"
        '
        'ToolStripMenuItemAGE
        '
        Me.ToolStripMenuItemAGE.CheckOnClick = True
        Me.ToolStripMenuItemAGE.Name = "ToolStripMenuItemAGE"
        Me.ToolStripMenuItemAGE.Size = New System.Drawing.Size(493, 30)
        Me.ToolStripMenuItemAGE.Text = "AGE Agile environments"
        '
        'ToolStripMenuItemDID
        '
        Me.ToolStripMenuItemDID.CheckOnClick = True
        Me.ToolStripMenuItemDID.Name = "ToolStripMenuItemDID"
        Me.ToolStripMenuItemDID.Size = New System.Drawing.Size(493, 30)
        Me.ToolStripMenuItemDID.Text = "DID Distributed development"
        '
        'ToolStripMenuItemTPS
        '
        Me.ToolStripMenuItemTPS.CheckOnClick = True
        Me.ToolStripMenuItemTPS.Name = "ToolStripMenuItemTPS"
        Me.ToolStripMenuItemTPS.Size = New System.Drawing.Size(493, 30)
        Me.ToolStripMenuItemTPS.Text = "TPS Management of third party software"
        '
        'ToolStripMenuItemPLS
        '
        Me.ToolStripMenuItemPLS.CheckOnClick = True
        Me.ToolStripMenuItemPLS.Name = "ToolStripMenuItemPLS"
        Me.ToolStripMenuItemPLS.Size = New System.Drawing.Size(493, 30)
        Me.ToolStripMenuItemPLS.Text = "PLS Management of platform and legacy software"
        '
        'ToolStripMenuItemAPA
        '
        Me.ToolStripMenuItemAPA.CheckOnClick = True
        Me.ToolStripMenuItemAPA.Name = "ToolStripMenuItemAPA"
        Me.ToolStripMenuItemAPA.Size = New System.Drawing.Size(493, 30)
        Me.ToolStripMenuItemAPA.Text = "APA Application parameters"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(266, 6)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(266, 6)
        '
        'ToolStripMenuItemActions
        '
        Me.ToolStripMenuItemActions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemRecToSat, Me.ToolStripMenuItemRulToSat, Me.ToolStripSeparator5, Me.ToolStripMenuItemRecToRaised, Me.ToolStripMenuItemRulToRaised, Me.ToolStripSeparator6, Me.ToolStripMenuItemRecToIndet, Me.ToolStripMenuItemRulToIndet})
        Me.ToolStripMenuItemActions.Name = "ToolStripMenuItemActions"
        Me.ToolStripMenuItemActions.Size = New System.Drawing.Size(269, 30)
        Me.ToolStripMenuItemActions.Text = "Actions"
        '
        'ToolStripMenuItemRecToSat
        '
        Me.ToolStripMenuItemRecToSat.Name = "ToolStripMenuItemRecToSat"
        Me.ToolStripMenuItemRecToSat.Size = New System.Drawing.Size(494, 30)
        Me.ToolStripMenuItemRecToSat.Text = "Set all indetermined recommendations to satisfied"
        '
        'ToolStripMenuItemRulToSat
        '
        Me.ToolStripMenuItemRulToSat.Name = "ToolStripMenuItemRulToSat"
        Me.ToolStripMenuItemRulToSat.Size = New System.Drawing.Size(494, 30)
        Me.ToolStripMenuItemRulToSat.Text = "Set all indetermined rules to satisfied"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(491, 6)
        '
        'ToolStripMenuItemRecToRaised
        '
        Me.ToolStripMenuItemRecToRaised.Name = "ToolStripMenuItemRecToRaised"
        Me.ToolStripMenuItemRecToRaised.Size = New System.Drawing.Size(494, 30)
        Me.ToolStripMenuItemRecToRaised.Text = "Set all indetermined recommendations to raised"
        '
        'ToolStripMenuItemRulToRaised
        '
        Me.ToolStripMenuItemRulToRaised.Name = "ToolStripMenuItemRulToRaised"
        Me.ToolStripMenuItemRulToRaised.Size = New System.Drawing.Size(494, 30)
        Me.ToolStripMenuItemRulToRaised.Text = "Set all indetermined rules to raised"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(491, 6)
        '
        'ToolStripMenuItemRecToIndet
        '
        Me.ToolStripMenuItemRecToIndet.Name = "ToolStripMenuItemRecToIndet"
        Me.ToolStripMenuItemRecToIndet.Size = New System.Drawing.Size(494, 30)
        Me.ToolStripMenuItemRecToIndet.Text = "Reset all indetermined recommendations"
        '
        'ToolStripMenuItemRulToIndet
        '
        Me.ToolStripMenuItemRulToIndet.Name = "ToolStripMenuItemRulToIndet"
        Me.ToolStripMenuItemRulToIndet.Size = New System.Drawing.Size(494, 30)
        Me.ToolStripMenuItemRulToIndet.Text = "Reset all indetermined rules"
        '
        'RuleCheckerMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripRule)
        Me.Name = "RuleCheckerMenu"
        Me.Size = New System.Drawing.Size(300, 40)
        Me.ToolStripRule.ResumeLayout(False)
        Me.ToolStripRule.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStripRule As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButtonRule As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItemError As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemWarning As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemIndetermined As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSatisfied As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemNA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemIgnored As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemSpecificEnvironments As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemMBD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAGE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDID As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemTPS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemPLS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAPA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemActions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRecToSat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRulToSat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRecToRaised As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRulToRaised As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRecToIndet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRulToIndet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator

End Class
