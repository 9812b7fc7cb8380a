<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecondScreenWindow
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SecondScreenWindow))
        Me.splitContainerSecondScreen = New System.Windows.Forms.SplitContainer()
        Me.scrollBarScreenOne = New System.Windows.Forms.VScrollBar()
        Me.picBoxScreenOne = New System.Windows.Forms.PictureBox()
        Me.scrollBarScreenTwo = New System.Windows.Forms.VScrollBar()
        Me.picBoxScreenTwo = New System.Windows.Forms.PictureBox()
        Me.ribbonMain = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.ribbonLabelProcessName = New C1.Win.C1Ribbon.RibbonLabel()
        Me.ribbonLabelSpacer = New C1.Win.C1Ribbon.RibbonLabel()
        Me.ribbonToggleButtonSplitmode1 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonSplitMode2 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonSplitMode3 = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.toolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolStripButtonNoSplit = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripButtonHorizontalSplit = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripButtonVerticalSplit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.toolStripLabelProcessName = New System.Windows.Forms.ToolStripLabel()
        CType(Me.splitContainerSecondScreen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitContainerSecondScreen.Panel1.SuspendLayout()
        Me.splitContainerSecondScreen.Panel2.SuspendLayout()
        Me.splitContainerSecondScreen.SuspendLayout()
        CType(Me.picBoxScreenOne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBoxScreenTwo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ribbonMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tableLayoutMain.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitContainerSecondScreen
        '
        Me.splitContainerSecondScreen.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.splitContainerSecondScreen, "splitContainerSecondScreen")
        Me.splitContainerSecondScreen.Name = "splitContainerSecondScreen"
        '
        'splitContainerSecondScreen.Panel1
        '
        Me.splitContainerSecondScreen.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.splitContainerSecondScreen.Panel1.Controls.Add(Me.scrollBarScreenOne)
        Me.splitContainerSecondScreen.Panel1.Controls.Add(Me.picBoxScreenOne)
        '
        'splitContainerSecondScreen.Panel2
        '
        Me.splitContainerSecondScreen.Panel2.Controls.Add(Me.scrollBarScreenTwo)
        Me.splitContainerSecondScreen.Panel2.Controls.Add(Me.picBoxScreenTwo)
        '
        'scrollBarScreenOne
        '
        resources.ApplyResources(Me.scrollBarScreenOne, "scrollBarScreenOne")
        Me.scrollBarScreenOne.Name = "scrollBarScreenOne"
        Me.scrollBarScreenOne.SmallChange = 10
        '
        'picBoxScreenOne
        '
        resources.ApplyResources(Me.picBoxScreenOne, "picBoxScreenOne")
        Me.picBoxScreenOne.BackColor = System.Drawing.Color.Beige
        Me.picBoxScreenOne.Name = "picBoxScreenOne"
        Me.picBoxScreenOne.TabStop = False
        '
        'scrollBarScreenTwo
        '
        resources.ApplyResources(Me.scrollBarScreenTwo, "scrollBarScreenTwo")
        Me.scrollBarScreenTwo.Name = "scrollBarScreenTwo"
        Me.scrollBarScreenTwo.SmallChange = 10
        '
        'picBoxScreenTwo
        '
        resources.ApplyResources(Me.picBoxScreenTwo, "picBoxScreenTwo")
        Me.picBoxScreenTwo.BackColor = System.Drawing.Color.Beige
        Me.picBoxScreenTwo.Name = "picBoxScreenTwo"
        Me.picBoxScreenTwo.TabStop = False
        '
        'ribbonMain
        '
        Me.ribbonMain.AllowContextMenu = False
        Me.ribbonMain.AllowMinimize = False
        Me.ribbonMain.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.ribbonMain.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.ribbonMain.Location = New System.Drawing.Point(0, 0)
        Me.ribbonMain.Name = "ribbonMain"
        Me.ribbonMain.QatHolder = Me.RibbonQat1
        Me.ribbonMain.Size = New System.Drawing.Size(792, 146)
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.Enabled = False
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        Me.RibbonApplicationMenu1.Visible = False
        Me.RibbonApplicationMenu1.Win7Look = True
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Items.Add(Me.ribbonLabelProcessName)
        Me.RibbonConfigToolBar1.Items.Add(Me.ribbonLabelSpacer)
        Me.RibbonConfigToolBar1.Items.Add(Me.ribbonToggleButtonSplitmode1)
        Me.RibbonConfigToolBar1.Items.Add(Me.ribbonToggleButtonSplitMode2)
        Me.RibbonConfigToolBar1.Items.Add(Me.ribbonToggleButtonSplitMode3)
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        Me.RibbonConfigToolBar1.Visible = False
        '
        'ribbonLabelProcessName
        '
        resources.ApplyResources(Me.ribbonLabelProcessName, "ribbonLabelProcessName")
        Me.ribbonLabelProcessName.Name = "ribbonLabelProcessName"
        '
        'ribbonLabelSpacer
        '
        resources.ApplyResources(Me.ribbonLabelSpacer, "ribbonLabelSpacer")
        Me.ribbonLabelSpacer.Name = "ribbonLabelSpacer"
        '
        'ribbonToggleButtonSplitmode1
        '
        Me.ribbonToggleButtonSplitmode1.Name = "ribbonToggleButtonSplitmode1"
        Me.ribbonToggleButtonSplitmode1.SmallImage = CType(resources.GetObject("ribbonToggleButtonSplitmode1.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonToggleButtonSplitmode1, "ribbonToggleButtonSplitmode1")
        Me.ribbonToggleButtonSplitmode1.ToggleGroupName = "SplitModeSecondScreen"
        '
        'ribbonToggleButtonSplitMode2
        '
        Me.ribbonToggleButtonSplitMode2.Name = "ribbonToggleButtonSplitMode2"
        Me.ribbonToggleButtonSplitMode2.SmallImage = CType(resources.GetObject("ribbonToggleButtonSplitMode2.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonToggleButtonSplitMode2, "ribbonToggleButtonSplitMode2")
        Me.ribbonToggleButtonSplitMode2.ToggleGroupName = "SplitModeSecondScreen"
        '
        'ribbonToggleButtonSplitMode3
        '
        Me.ribbonToggleButtonSplitMode3.Name = "ribbonToggleButtonSplitMode3"
        Me.ribbonToggleButtonSplitMode3.SmallImage = CType(resources.GetObject("ribbonToggleButtonSplitMode3.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonToggleButtonSplitMode3, "ribbonToggleButtonSplitMode3")
        Me.ribbonToggleButtonSplitMode3.ToggleGroupName = "SplitModeSecondScreen"
        '
        'RibbonQat1
        '
        Me.RibbonQat1.Enabled = False
        Me.RibbonQat1.Name = "RibbonQat1"
        Me.RibbonQat1.Visible = False
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 572)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.Size = New System.Drawing.Size(792, 22)
        resources.ApplyResources(Me.C1StatusBar1, "C1StatusBar1")
        '
        'pnlMain
        '
        Me.tableLayoutMain.SetColumnSpan(Me.pnlMain, 2)
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.Name = "pnlMain"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.ToolStrip2, 1, 0)
        Me.tableLayoutMain.Controls.Add(Me.pnlMain, 0, 1)
        Me.tableLayoutMain.Controls.Add(Me.ToolStrip1, 0, 0)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        resources.ApplyResources(Me.ToolStrip2, "ToolStrip2")
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripSplitButton})
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'toolStripSplitButton
        '
        Me.toolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripButtonNoSplit, Me.toolStripButtonHorizontalSplit, Me.toolStripButtonVerticalSplit})
        resources.ApplyResources(Me.toolStripSplitButton, "toolStripSplitButton")
        Me.toolStripSplitButton.Name = "toolStripSplitButton"
        Me.toolStripSplitButton.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        '
        'toolStripButtonNoSplit
        '
        Me.toolStripButtonNoSplit.Name = "toolStripButtonNoSplit"
        resources.ApplyResources(Me.toolStripButtonNoSplit, "toolStripButtonNoSplit")
        '
        'toolStripButtonHorizontalSplit
        '
        Me.toolStripButtonHorizontalSplit.Name = "toolStripButtonHorizontalSplit"
        resources.ApplyResources(Me.toolStripButtonHorizontalSplit, "toolStripButtonHorizontalSplit")
        '
        'toolStripButtonVerticalSplit
        '
        Me.toolStripButtonVerticalSplit.Name = "toolStripButtonVerticalSplit"
        resources.ApplyResources(Me.toolStripButtonVerticalSplit, "toolStripButtonVerticalSplit")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ToolStrip1.CanOverflow = False
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripLabelProcessName})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'toolStripLabelProcessName
        '
        resources.ApplyResources(Me.toolStripLabelProcessName, "toolStripLabelProcessName")
        Me.toolStripLabelProcessName.Name = "toolStripLabelProcessName"
        '
        'SecondScreenWindow
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.Beige
        Me.Controls.Add(Me.tableLayoutMain)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Controls.Add(Me.ribbonMain)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SecondScreenWindow"
        Me.ShowIcon = False
        Me.VisualStyleHolder = CType(7, C1.Win.C1Ribbon.VisualStyle)
        Me.splitContainerSecondScreen.Panel1.ResumeLayout(False)
        Me.splitContainerSecondScreen.Panel2.ResumeLayout(False)
        CType(Me.splitContainerSecondScreen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitContainerSecondScreen.ResumeLayout(False)
        CType(Me.picBoxScreenOne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBoxScreenTwo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ribbonMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents C1StatusBar1 As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents ribbonMain As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents splitContainerSecondScreen As System.Windows.Forms.SplitContainer
    Friend WithEvents scrollBarScreenOne As System.Windows.Forms.VScrollBar
    Friend WithEvents picBoxScreenOne As System.Windows.Forms.PictureBox
    Friend WithEvents scrollBarScreenTwo As System.Windows.Forms.VScrollBar
    Friend WithEvents picBoxScreenTwo As System.Windows.Forms.PictureBox
    Friend WithEvents ribbonToggleButtonSplitmode1 As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonSplitMode2 As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonSplitMode3 As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonLabelProcessName As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents ribbonLabelSpacer As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents toolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolStripButtonNoSplit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripButtonHorizontalSplit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripButtonVerticalSplit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents toolStripLabelProcessName As System.Windows.Forms.ToolStripLabel
End Class
