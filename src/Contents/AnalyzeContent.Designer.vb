Namespace Contents
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnalyzeContent
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnalyzeContent))
        Me.pnlAnalyse = New System.Windows.Forms.Panel()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlChartContainer = New System.Windows.Forms.Panel()
        Me.LblChooseChart = New System.Windows.Forms.Label()
        Me.ChartingComponent = New C1.Win.C1Chart.C1Chart()
        Me.LblCharts = New System.Windows.Forms.Label()
        Me.FlexGridCharts = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblChartsHeader = New System.Windows.Forms.Label()
        Me.grp_legend = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblAliasName = New System.Windows.Forms.Label()
        Me.chkChartinReport = New System.Windows.Forms.CheckBox()
        Me.txtAliasname = New System.Windows.Forms.TextBox()
        Me.lblSpacer = New System.Windows.Forms.Label()
        Me.RTFChartAnnotation = New System.Windows.Forms.RichTextBox()
        Me.pnlAnalyse.SuspendLayout()
        Me.tableLayoutMain.SuspendLayout()
        Me.pnlChartContainer.SuspendLayout()
        CType(Me.ChartingComponent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FlexGridCharts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp_legend.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAnalyse
        '
        Me.pnlAnalyse.BackColor = System.Drawing.Color.Transparent
        Me.pnlAnalyse.Controls.Add(Me.tableLayoutMain)
        resources.ApplyResources(Me.pnlAnalyse, "pnlAnalyse")
        Me.pnlAnalyse.Name = "pnlAnalyse"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.pnlChartContainer, 1, 2)
        Me.tableLayoutMain.Controls.Add(Me.LblCharts, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.FlexGridCharts, 0, 2)
        Me.tableLayoutMain.Controls.Add(Me.lblChartsHeader, 1, 0)
        Me.tableLayoutMain.Controls.Add(Me.grp_legend, 0, 3)
        Me.tableLayoutMain.Controls.Add(Me.GroupBox1, 1, 3)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'pnlChartContainer
        '
        Me.pnlChartContainer.Controls.Add(Me.LblChooseChart)
        Me.pnlChartContainer.Controls.Add(Me.ChartingComponent)
        resources.ApplyResources(Me.pnlChartContainer, "pnlChartContainer")
        Me.pnlChartContainer.Name = "pnlChartContainer"
        '
        'LblChooseChart
        '
        resources.ApplyResources(Me.LblChooseChart, "LblChooseChart")
        Me.LblChooseChart.BackColor = System.Drawing.Color.White
        Me.LblChooseChart.Name = "LblChooseChart"
        '
        'ChartingComponent
        '
        Me.ChartingComponent.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ChartingComponent, "ChartingComponent")
        Me.ChartingComponent.Name = "ChartingComponent"
        Me.ChartingComponent.PropBag = resources.GetString("ChartingComponent.PropBag")
        '
        'LblCharts
        '
        resources.ApplyResources(Me.LblCharts, "LblCharts")
        Me.LblCharts.Name = "LblCharts"
        '
        'FlexGridCharts
        '
        Me.FlexGridCharts.AllowEditing = True
        Me.FlexGridCharts.BackColor = System.Drawing.Color.Beige
        Me.FlexGridCharts.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        resources.ApplyResources(Me.FlexGridCharts, "FlexGridCharts")
        Me.FlexGridCharts.ExtendLastCol = True
        Me.FlexGridCharts.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.FlexGridCharts.Name = "FlexGridCharts"
        Me.FlexGridCharts.Rows.Count = 1
        Me.FlexGridCharts.Rows.DefaultSize = 17
        Me.FlexGridCharts.Rows.Fixed = 0
        Me.FlexGridCharts.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.FlexGridCharts.StyleInfo = resources.GetString("FlexGridCharts.StyleInfo")
        Me.FlexGridCharts.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf
        '
        'lblChartsHeader
        '
        resources.ApplyResources(Me.lblChartsHeader, "lblChartsHeader")
        Me.lblChartsHeader.Name = "lblChartsHeader"
        '
        'grp_legend
        '
        Me.grp_legend.Controls.Add(Me.Label15)
        Me.grp_legend.Controls.Add(Me.Label14)
        Me.grp_legend.Controls.Add(Me.Label13)
        Me.grp_legend.Controls.Add(Me.Label12)
        Me.grp_legend.Controls.Add(Me.Label11)
        Me.grp_legend.Controls.Add(Me.Label10)
        Me.grp_legend.Controls.Add(Me.Label9)
        Me.grp_legend.Controls.Add(Me.Label8)
        resources.ApplyResources(Me.grp_legend, "grp_legend")
        Me.grp_legend.Name = "grp_legend"
        Me.grp_legend.TabStop = False
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Lime
        Me.Label15.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Gold
        Me.Label14.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.DarkOrange
        Me.Label13.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Red
        Me.Label12.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.lblAliasName)
        Me.GroupBox1.Controls.Add(Me.chkChartinReport)
        Me.GroupBox1.Controls.Add(Me.txtAliasname)
        Me.GroupBox1.Controls.Add(Me.lblSpacer)
        Me.GroupBox1.Controls.Add(Me.RTFChartAnnotation)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblAliasName
        '
        resources.ApplyResources(Me.lblAliasName, "lblAliasName")
        Me.lblAliasName.Name = "lblAliasName"
        '
        'chkChartinReport
        '
        resources.ApplyResources(Me.chkChartinReport, "chkChartinReport")
        Me.chkChartinReport.Name = "chkChartinReport"
        Me.chkChartinReport.UseVisualStyleBackColor = True
        '
        'txtAliasname
        '
        Me.txtAliasname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtAliasname, "txtAliasname")
        Me.txtAliasname.Name = "txtAliasname"
        '
        'lblSpacer
        '
        resources.ApplyResources(Me.lblSpacer, "lblSpacer")
        Me.lblSpacer.Name = "lblSpacer"
        '
        'RTFChartAnnotation
        '
        Me.RTFChartAnnotation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.RTFChartAnnotation, "RTFChartAnnotation")
        Me.RTFChartAnnotation.Name = "RTFChartAnnotation"
        '
        'AnalyzeContent
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.pnlAnalyse)
        Me.Name = "AnalyzeContent"
        Me.pnlAnalyse.ResumeLayout(False)
        Me.pnlAnalyse.PerformLayout()
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.pnlChartContainer.ResumeLayout(False)
        CType(Me.ChartingComponent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FlexGridCharts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp_legend.ResumeLayout(False)
        Me.grp_legend.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlAnalyse As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RTFChartAnnotation As System.Windows.Forms.RichTextBox
    Friend WithEvents txtAliasname As TextBox
    Friend WithEvents chkChartinReport As CheckBox
    Friend WithEvents grp_legend As GroupBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents LblChooseChart As Label
    Friend WithEvents LblCharts As Label
    Friend WithEvents FlexGridCharts As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ChartingComponent As C1.Win.C1Chart.C1Chart
    Friend WithEvents lblChartsHeader As System.Windows.Forms.Label
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlChartContainer As System.Windows.Forms.Panel
    Friend WithEvents lblSpacer As System.Windows.Forms.Label
    Friend WithEvents lblAliasName As System.Windows.Forms.Label
End Class
End Namespace
