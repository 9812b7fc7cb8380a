Namespace Contents
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportsContent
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportsContent))
        Me.pnlReports = New System.Windows.Forms.Panel()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlRightContent = New System.Windows.Forms.Panel()
        Me.grpBoxReportPreview = New System.Windows.Forms.GroupBox()
        Me.lblNotImplementedYet = New System.Windows.Forms.Label()
        Me.PicReportPreview = New System.Windows.Forms.PictureBox()
        Me.PnlReportNotesHolder = New System.Windows.Forms.Panel()
        Me.LblReportNoteWord = New System.Windows.Forms.Label()
        Me.LblReportSelectTemplate = New System.Windows.Forms.Label()
        Me.TabReportTemplates = New System.Windows.Forms.TabControl()
        Me.TabReportWordTemplates = New System.Windows.Forms.TabPage()
        Me.pnlRCGenReport = New System.Windows.Forms.Panel()
        Me.pnlRCGenReportLeft = New System.Windows.Forms.Panel()
        Me.btnReportGenerateWordReport = New System.Windows.Forms.Button()
        Me.pnlRCGenReportRight = New System.Windows.Forms.Panel()
        Me.pnlRCGenReportRightRatingChecked = New System.Windows.Forms.Panel()
        Me.lblReportRightAssessmentRatedOK = New System.Windows.Forms.Label()
        Me.lblReportRightAssessmentRatedNotOK = New System.Windows.Forms.Label()
        Me.LblReportRightAssessmentComplete = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblReportRightRulesChecked = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblReportRightAssessmentSaved = New System.Windows.Forms.Label()
        Me.pnlRCGenReportRightRulesChecked = New System.Windows.Forms.Panel()
        Me.lblReportRightRulesCheckedNotOK = New System.Windows.Forms.Label()
        Me.lblReportRightRulesCheckedOK = New System.Windows.Forms.Label()
        Me.pnlRCGenReportRightAssSaved = New System.Windows.Forms.Panel()
        Me.lblReportRightAssessmentSavedNotOK = New System.Windows.Forms.Label()
        Me.lblReportRightAssessmentSavedOK = New System.Windows.Forms.Label()
        Me.tableLayoutWord = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCustomTemplatesWordInfo = New System.Windows.Forms.Label()
        Me.FlexGridReportWordTemplateList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnRefreshWordTemplates = New System.Windows.Forms.Button()
        Me.TabReportPowerPointTemplates = New System.Windows.Forms.TabPage()
        Me.tableLayoutPowerPoint = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCustomTemplatesPowerPointInfo = New System.Windows.Forms.Label()
        Me.FlexGridReportPowerPointTemplateList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnRefreshPowerPointTemplates = New System.Windows.Forms.Button()
        Me.btnReportGeneratePowerPointReport = New System.Windows.Forms.Button()
        Me.TabReportHTMLSettings = New System.Windows.Forms.TabPage()
        Me.pnlHtmlSettings = New System.Windows.Forms.Panel()
        Me.btnGetTextForIdentifier = New System.Windows.Forms.Button()
        Me.btnGetIdentifiers = New System.Windows.Forms.Button()
        Me.ChkReportHTMLIncludeCharts = New System.Windows.Forms.CheckBox()
        Me.CmbReportHTMLWhichProcesses = New System.Windows.Forms.ComboBox()
        Me.ChkReportHTMLIncludeGeneralQuestions = New System.Windows.Forms.CheckBox()
        Me.LblReportHtml = New System.Windows.Forms.Label()
        Me.btnReportGenerateHTMLReport = New System.Windows.Forms.Button()
        Me.TabReportExcelTemplates = New System.Windows.Forms.TabPage()
        Me.btnReportGenerateExcelReport = New System.Windows.Forms.Button()
        Me.FlexGridReportExcelTemplateList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlReports.SuspendLayout()
        Me.tableLayoutMain.SuspendLayout()
        Me.pnlRightContent.SuspendLayout()
        Me.grpBoxReportPreview.SuspendLayout()
        CType(Me.PicReportPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlReportNotesHolder.SuspendLayout()
        Me.TabReportTemplates.SuspendLayout()
        Me.TabReportWordTemplates.SuspendLayout()
        Me.pnlRCGenReport.SuspendLayout()
        Me.pnlRCGenReportLeft.SuspendLayout()
        Me.pnlRCGenReportRight.SuspendLayout()
        Me.pnlRCGenReportRightRatingChecked.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlRCGenReportRightRulesChecked.SuspendLayout()
        Me.pnlRCGenReportRightAssSaved.SuspendLayout()
        Me.tableLayoutWord.SuspendLayout()
        CType(Me.FlexGridReportWordTemplateList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabReportPowerPointTemplates.SuspendLayout()
        Me.tableLayoutPowerPoint.SuspendLayout()
        CType(Me.FlexGridReportPowerPointTemplateList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabReportHTMLSettings.SuspendLayout()
        Me.pnlHtmlSettings.SuspendLayout()
        Me.TabReportExcelTemplates.SuspendLayout()
        CType(Me.FlexGridReportExcelTemplateList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlReports
        '
        Me.pnlReports.BackColor = System.Drawing.Color.Transparent
        Me.pnlReports.Controls.Add(Me.tableLayoutMain)
        resources.ApplyResources(Me.pnlReports, "pnlReports")
        Me.pnlReports.Name = "pnlReports"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.pnlRightContent, 1, 0)
        Me.tableLayoutMain.Controls.Add(Me.LblReportSelectTemplate, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.TabReportTemplates, 0, 2)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'pnlRightContent
        '
        Me.pnlRightContent.Controls.Add(Me.grpBoxReportPreview)
        Me.pnlRightContent.Controls.Add(Me.PnlReportNotesHolder)
        resources.ApplyResources(Me.pnlRightContent, "pnlRightContent")
        Me.pnlRightContent.Name = "pnlRightContent"
        Me.tableLayoutMain.SetRowSpan(Me.pnlRightContent, 3)
        '
        'grpBoxReportPreview
        '
        Me.grpBoxReportPreview.Controls.Add(Me.lblNotImplementedYet)
        Me.grpBoxReportPreview.Controls.Add(Me.PicReportPreview)
        resources.ApplyResources(Me.grpBoxReportPreview, "grpBoxReportPreview")
        Me.grpBoxReportPreview.Name = "grpBoxReportPreview"
        Me.grpBoxReportPreview.TabStop = False
        '
        'lblNotImplementedYet
        '
        Me.lblNotImplementedYet.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblNotImplementedYet, "lblNotImplementedYet")
        Me.lblNotImplementedYet.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.lblNotImplementedYet.Name = "lblNotImplementedYet"
        '
        'PicReportPreview
        '
        Me.PicReportPreview.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.PicReportPreview, "PicReportPreview")
        Me.PicReportPreview.Name = "PicReportPreview"
        Me.PicReportPreview.TabStop = False
        '
        'PnlReportNotesHolder
        '
        Me.PnlReportNotesHolder.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.PnlReportNotesHolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlReportNotesHolder.Controls.Add(Me.LblReportNoteWord)
        resources.ApplyResources(Me.PnlReportNotesHolder, "PnlReportNotesHolder")
        Me.PnlReportNotesHolder.Name = "PnlReportNotesHolder"
        '
        'LblReportNoteWord
        '
        resources.ApplyResources(Me.LblReportNoteWord, "LblReportNoteWord")
        Me.LblReportNoteWord.Name = "LblReportNoteWord"
        '
        'LblReportSelectTemplate
        '
        resources.ApplyResources(Me.LblReportSelectTemplate, "LblReportSelectTemplate")
        Me.LblReportSelectTemplate.Name = "LblReportSelectTemplate"
        '
        'TabReportTemplates
        '
        Me.TabReportTemplates.Controls.Add(Me.TabReportWordTemplates)
        Me.TabReportTemplates.Controls.Add(Me.TabReportPowerPointTemplates)
        Me.TabReportTemplates.Controls.Add(Me.TabReportHTMLSettings)
        Me.TabReportTemplates.Controls.Add(Me.TabReportExcelTemplates)
        resources.ApplyResources(Me.TabReportTemplates, "TabReportTemplates")
        Me.TabReportTemplates.Name = "TabReportTemplates"
        Me.TabReportTemplates.SelectedIndex = 0
        '
        'TabReportWordTemplates
        '
        Me.TabReportWordTemplates.BackColor = System.Drawing.Color.Transparent
        Me.TabReportWordTemplates.Controls.Add(Me.pnlRCGenReport)
        Me.TabReportWordTemplates.Controls.Add(Me.tableLayoutWord)
        resources.ApplyResources(Me.TabReportWordTemplates, "TabReportWordTemplates")
        Me.TabReportWordTemplates.Name = "TabReportWordTemplates"
        '
        'pnlRCGenReport
        '
        resources.ApplyResources(Me.pnlRCGenReport, "pnlRCGenReport")
        Me.pnlRCGenReport.Controls.Add(Me.pnlRCGenReportLeft)
        Me.pnlRCGenReport.Controls.Add(Me.pnlRCGenReportRight)
        Me.pnlRCGenReport.Name = "pnlRCGenReport"
        '
        'pnlRCGenReportLeft
        '
        resources.ApplyResources(Me.pnlRCGenReportLeft, "pnlRCGenReportLeft")
        Me.pnlRCGenReportLeft.Controls.Add(Me.btnReportGenerateWordReport)
        Me.pnlRCGenReportLeft.Name = "pnlRCGenReportLeft"
        '
        'btnReportGenerateWordReport
        '
        resources.ApplyResources(Me.btnReportGenerateWordReport, "btnReportGenerateWordReport")
        Me.btnReportGenerateWordReport.Name = "btnReportGenerateWordReport"
        Me.btnReportGenerateWordReport.UseVisualStyleBackColor = True
        '
        'pnlRCGenReportRight
        '
        Me.pnlRCGenReportRight.Controls.Add(Me.pnlRCGenReportRightRatingChecked)
        Me.pnlRCGenReportRight.Controls.Add(Me.LblReportRightAssessmentComplete)
        Me.pnlRCGenReportRight.Controls.Add(Me.Panel2)
        Me.pnlRCGenReportRight.Controls.Add(Me.Panel1)
        Me.pnlRCGenReportRight.Controls.Add(Me.pnlRCGenReportRightRulesChecked)
        Me.pnlRCGenReportRight.Controls.Add(Me.pnlRCGenReportRightAssSaved)
        resources.ApplyResources(Me.pnlRCGenReportRight, "pnlRCGenReportRight")
        Me.pnlRCGenReportRight.Name = "pnlRCGenReportRight"
        '
        'pnlRCGenReportRightRatingChecked
        '
        resources.ApplyResources(Me.pnlRCGenReportRightRatingChecked, "pnlRCGenReportRightRatingChecked")
        Me.pnlRCGenReportRightRatingChecked.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlRCGenReportRightRatingChecked.Controls.Add(Me.lblReportRightAssessmentRatedOK)
        Me.pnlRCGenReportRightRatingChecked.Controls.Add(Me.lblReportRightAssessmentRatedNotOK)
        Me.pnlRCGenReportRightRatingChecked.Name = "pnlRCGenReportRightRatingChecked"
        '
        'lblReportRightAssessmentRatedOK
        '
        Me.lblReportRightAssessmentRatedOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        resources.ApplyResources(Me.lblReportRightAssessmentRatedOK, "lblReportRightAssessmentRatedOK")
        Me.lblReportRightAssessmentRatedOK.ForeColor = System.Drawing.Color.White
        Me.lblReportRightAssessmentRatedOK.Name = "lblReportRightAssessmentRatedOK"
        '
        'lblReportRightAssessmentRatedNotOK
        '
        Me.lblReportRightAssessmentRatedNotOK.BackColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.lblReportRightAssessmentRatedNotOK, "lblReportRightAssessmentRatedNotOK")
        Me.lblReportRightAssessmentRatedNotOK.ForeColor = System.Drawing.Color.White
        Me.lblReportRightAssessmentRatedNotOK.Name = "lblReportRightAssessmentRatedNotOK"
        '
        'LblReportRightAssessmentComplete
        '
        resources.ApplyResources(Me.LblReportRightAssessmentComplete, "LblReportRightAssessmentComplete")
        Me.LblReportRightAssessmentComplete.Name = "LblReportRightAssessmentComplete"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblReportRightRulesChecked)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'lblReportRightRulesChecked
        '
        resources.ApplyResources(Me.lblReportRightRulesChecked, "lblReportRightRulesChecked")
        Me.lblReportRightRulesChecked.Name = "lblReportRightRulesChecked"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblReportRightAssessmentSaved)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'lblReportRightAssessmentSaved
        '
        resources.ApplyResources(Me.lblReportRightAssessmentSaved, "lblReportRightAssessmentSaved")
        Me.lblReportRightAssessmentSaved.Name = "lblReportRightAssessmentSaved"
        '
        'pnlRCGenReportRightRulesChecked
        '
        resources.ApplyResources(Me.pnlRCGenReportRightRulesChecked, "pnlRCGenReportRightRulesChecked")
        Me.pnlRCGenReportRightRulesChecked.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlRCGenReportRightRulesChecked.Controls.Add(Me.lblReportRightRulesCheckedNotOK)
        Me.pnlRCGenReportRightRulesChecked.Controls.Add(Me.lblReportRightRulesCheckedOK)
        Me.pnlRCGenReportRightRulesChecked.Name = "pnlRCGenReportRightRulesChecked"
        '
        'lblReportRightRulesCheckedNotOK
        '
        resources.ApplyResources(Me.lblReportRightRulesCheckedNotOK, "lblReportRightRulesCheckedNotOK")
        Me.lblReportRightRulesCheckedNotOK.ForeColor = System.Drawing.Color.White
        Me.lblReportRightRulesCheckedNotOK.Name = "lblReportRightRulesCheckedNotOK"
        '
        'lblReportRightRulesCheckedOK
        '
        resources.ApplyResources(Me.lblReportRightRulesCheckedOK, "lblReportRightRulesCheckedOK")
        Me.lblReportRightRulesCheckedOK.ForeColor = System.Drawing.Color.White
        Me.lblReportRightRulesCheckedOK.Name = "lblReportRightRulesCheckedOK"
        '
        'pnlRCGenReportRightAssSaved
        '
        resources.ApplyResources(Me.pnlRCGenReportRightAssSaved, "pnlRCGenReportRightAssSaved")
        Me.pnlRCGenReportRightAssSaved.BackColor = System.Drawing.Color.Red
        Me.pnlRCGenReportRightAssSaved.Controls.Add(Me.lblReportRightAssessmentSavedNotOK)
        Me.pnlRCGenReportRightAssSaved.Controls.Add(Me.lblReportRightAssessmentSavedOK)
        Me.pnlRCGenReportRightAssSaved.Name = "pnlRCGenReportRightAssSaved"
        '
        'lblReportRightAssessmentSavedNotOK
        '
        resources.ApplyResources(Me.lblReportRightAssessmentSavedNotOK, "lblReportRightAssessmentSavedNotOK")
        Me.lblReportRightAssessmentSavedNotOK.ForeColor = System.Drawing.Color.White
        Me.lblReportRightAssessmentSavedNotOK.Name = "lblReportRightAssessmentSavedNotOK"
        '
        'lblReportRightAssessmentSavedOK
        '
        resources.ApplyResources(Me.lblReportRightAssessmentSavedOK, "lblReportRightAssessmentSavedOK")
        Me.lblReportRightAssessmentSavedOK.ForeColor = System.Drawing.Color.White
        Me.lblReportRightAssessmentSavedOK.Name = "lblReportRightAssessmentSavedOK"
        '
        'tableLayoutWord
        '
        resources.ApplyResources(Me.tableLayoutWord, "tableLayoutWord")
        Me.tableLayoutWord.Controls.Add(Me.lblCustomTemplatesWordInfo, 0, 0)
        Me.tableLayoutWord.Controls.Add(Me.FlexGridReportWordTemplateList, 0, 1)
        Me.tableLayoutWord.Controls.Add(Me.btnRefreshWordTemplates, 1, 0)
        Me.tableLayoutWord.Name = "tableLayoutWord"
        '
        'lblCustomTemplatesWordInfo
        '
        Me.lblCustomTemplatesWordInfo.AutoEllipsis = True
        resources.ApplyResources(Me.lblCustomTemplatesWordInfo, "lblCustomTemplatesWordInfo")
        Me.lblCustomTemplatesWordInfo.Name = "lblCustomTemplatesWordInfo"
        '
        'FlexGridReportWordTemplateList
        '
        Me.FlexGridReportWordTemplateList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.FlexGridReportWordTemplateList.AllowEditing = False
        Me.FlexGridReportWordTemplateList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.FlexGridReportWordTemplateList.BackColor = System.Drawing.Color.Beige
        Me.FlexGridReportWordTemplateList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        resources.ApplyResources(Me.FlexGridReportWordTemplateList, "FlexGridReportWordTemplateList")
        Me.tableLayoutWord.SetColumnSpan(Me.FlexGridReportWordTemplateList, 2)
        Me.FlexGridReportWordTemplateList.ExtendLastCol = True
        Me.FlexGridReportWordTemplateList.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.FlexGridReportWordTemplateList.Name = "FlexGridReportWordTemplateList"
        Me.FlexGridReportWordTemplateList.Rows.Count = 1
        Me.FlexGridReportWordTemplateList.Rows.DefaultSize = 19
        Me.FlexGridReportWordTemplateList.Rows.Fixed = 0
        Me.FlexGridReportWordTemplateList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FlexGridReportWordTemplateList.StyleInfo = resources.GetString("FlexGridReportWordTemplateList.StyleInfo")
        '
        'btnRefreshWordTemplates
        '
        resources.ApplyResources(Me.btnRefreshWordTemplates, "btnRefreshWordTemplates")
        Me.btnRefreshWordTemplates.FlatAppearance.BorderSize = 0
        Me.btnRefreshWordTemplates.Name = "btnRefreshWordTemplates"
        Me.btnRefreshWordTemplates.TabStop = False
        Me.btnRefreshWordTemplates.UseVisualStyleBackColor = True
        '
        'TabReportPowerPointTemplates
        '
        Me.TabReportPowerPointTemplates.BackColor = System.Drawing.Color.Transparent
        Me.TabReportPowerPointTemplates.Controls.Add(Me.tableLayoutPowerPoint)
        Me.TabReportPowerPointTemplates.Controls.Add(Me.btnReportGeneratePowerPointReport)
        resources.ApplyResources(Me.TabReportPowerPointTemplates, "TabReportPowerPointTemplates")
        Me.TabReportPowerPointTemplates.Name = "TabReportPowerPointTemplates"
        '
        'tableLayoutPowerPoint
        '
        resources.ApplyResources(Me.tableLayoutPowerPoint, "tableLayoutPowerPoint")
        Me.tableLayoutPowerPoint.Controls.Add(Me.lblCustomTemplatesPowerPointInfo, 0, 0)
        Me.tableLayoutPowerPoint.Controls.Add(Me.FlexGridReportPowerPointTemplateList, 0, 1)
        Me.tableLayoutPowerPoint.Controls.Add(Me.btnRefreshPowerPointTemplates, 1, 0)
        Me.tableLayoutPowerPoint.Name = "tableLayoutPowerPoint"
        '
        'lblCustomTemplatesPowerPointInfo
        '
        Me.lblCustomTemplatesPowerPointInfo.AutoEllipsis = True
        resources.ApplyResources(Me.lblCustomTemplatesPowerPointInfo, "lblCustomTemplatesPowerPointInfo")
        Me.lblCustomTemplatesPowerPointInfo.Name = "lblCustomTemplatesPowerPointInfo"
        '
        'FlexGridReportPowerPointTemplateList
        '
        Me.FlexGridReportPowerPointTemplateList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.FlexGridReportPowerPointTemplateList.AllowEditing = False
        Me.FlexGridReportPowerPointTemplateList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.FlexGridReportPowerPointTemplateList.BackColor = System.Drawing.Color.Beige
        Me.FlexGridReportPowerPointTemplateList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        resources.ApplyResources(Me.FlexGridReportPowerPointTemplateList, "FlexGridReportPowerPointTemplateList")
        Me.tableLayoutPowerPoint.SetColumnSpan(Me.FlexGridReportPowerPointTemplateList, 2)
        Me.FlexGridReportPowerPointTemplateList.ExtendLastCol = True
        Me.FlexGridReportPowerPointTemplateList.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.FlexGridReportPowerPointTemplateList.Name = "FlexGridReportPowerPointTemplateList"
        Me.FlexGridReportPowerPointTemplateList.Rows.Count = 1
        Me.FlexGridReportPowerPointTemplateList.Rows.DefaultSize = 19
        Me.FlexGridReportPowerPointTemplateList.Rows.Fixed = 0
        Me.FlexGridReportPowerPointTemplateList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FlexGridReportPowerPointTemplateList.StyleInfo = resources.GetString("FlexGridReportPowerPointTemplateList.StyleInfo")
        '
        'btnRefreshPowerPointTemplates
        '
        resources.ApplyResources(Me.btnRefreshPowerPointTemplates, "btnRefreshPowerPointTemplates")
        Me.btnRefreshPowerPointTemplates.FlatAppearance.BorderSize = 0
        Me.btnRefreshPowerPointTemplates.Name = "btnRefreshPowerPointTemplates"
        Me.btnRefreshPowerPointTemplates.TabStop = False
        Me.btnRefreshPowerPointTemplates.UseVisualStyleBackColor = True
        '
        'btnReportGeneratePowerPointReport
        '
        resources.ApplyResources(Me.btnReportGeneratePowerPointReport, "btnReportGeneratePowerPointReport")
        Me.btnReportGeneratePowerPointReport.Name = "btnReportGeneratePowerPointReport"
        Me.btnReportGeneratePowerPointReport.UseVisualStyleBackColor = True
        '
        'TabReportHTMLSettings
        '
        Me.TabReportHTMLSettings.BackColor = System.Drawing.Color.Transparent
        Me.TabReportHTMLSettings.Controls.Add(Me.pnlHtmlSettings)
        Me.TabReportHTMLSettings.Controls.Add(Me.btnReportGenerateHTMLReport)
        resources.ApplyResources(Me.TabReportHTMLSettings, "TabReportHTMLSettings")
        Me.TabReportHTMLSettings.Name = "TabReportHTMLSettings"
        '
        'pnlHtmlSettings
        '
        Me.pnlHtmlSettings.BackColor = System.Drawing.Color.Beige
        Me.pnlHtmlSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHtmlSettings.Controls.Add(Me.btnGetTextForIdentifier)
        Me.pnlHtmlSettings.Controls.Add(Me.btnGetIdentifiers)
        Me.pnlHtmlSettings.Controls.Add(Me.ChkReportHTMLIncludeCharts)
        Me.pnlHtmlSettings.Controls.Add(Me.CmbReportHTMLWhichProcesses)
        Me.pnlHtmlSettings.Controls.Add(Me.ChkReportHTMLIncludeGeneralQuestions)
        Me.pnlHtmlSettings.Controls.Add(Me.LblReportHtml)
        resources.ApplyResources(Me.pnlHtmlSettings, "pnlHtmlSettings")
        Me.pnlHtmlSettings.Name = "pnlHtmlSettings"
        '
        'btnGetTextForIdentifier
        '
        resources.ApplyResources(Me.btnGetTextForIdentifier, "btnGetTextForIdentifier")
        Me.btnGetTextForIdentifier.Name = "btnGetTextForIdentifier"
        Me.btnGetTextForIdentifier.UseVisualStyleBackColor = True
        '
        'btnGetIdentifiers
        '
        resources.ApplyResources(Me.btnGetIdentifiers, "btnGetIdentifiers")
        Me.btnGetIdentifiers.Name = "btnGetIdentifiers"
        Me.btnGetIdentifiers.UseVisualStyleBackColor = True
        '
        'ChkReportHTMLIncludeCharts
        '
        resources.ApplyResources(Me.ChkReportHTMLIncludeCharts, "ChkReportHTMLIncludeCharts")
        Me.ChkReportHTMLIncludeCharts.Checked = True
        Me.ChkReportHTMLIncludeCharts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkReportHTMLIncludeCharts.Name = "ChkReportHTMLIncludeCharts"
        Me.ChkReportHTMLIncludeCharts.UseVisualStyleBackColor = True
        '
        'CmbReportHTMLWhichProcesses
        '
        resources.ApplyResources(Me.CmbReportHTMLWhichProcesses, "CmbReportHTMLWhichProcesses")
        Me.CmbReportHTMLWhichProcesses.BackColor = System.Drawing.SystemColors.Window
        Me.CmbReportHTMLWhichProcesses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbReportHTMLWhichProcesses.FormattingEnabled = True
        Me.CmbReportHTMLWhichProcesses.Name = "CmbReportHTMLWhichProcesses"
        '
        'ChkReportHTMLIncludeGeneralQuestions
        '
        resources.ApplyResources(Me.ChkReportHTMLIncludeGeneralQuestions, "ChkReportHTMLIncludeGeneralQuestions")
        Me.ChkReportHTMLIncludeGeneralQuestions.Checked = True
        Me.ChkReportHTMLIncludeGeneralQuestions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkReportHTMLIncludeGeneralQuestions.Name = "ChkReportHTMLIncludeGeneralQuestions"
        Me.ChkReportHTMLIncludeGeneralQuestions.UseVisualStyleBackColor = True
        '
        'LblReportHtml
        '
        resources.ApplyResources(Me.LblReportHtml, "LblReportHtml")
        Me.LblReportHtml.Name = "LblReportHtml"
        '
        'btnReportGenerateHTMLReport
        '
        resources.ApplyResources(Me.btnReportGenerateHTMLReport, "btnReportGenerateHTMLReport")
        Me.btnReportGenerateHTMLReport.Name = "btnReportGenerateHTMLReport"
        Me.btnReportGenerateHTMLReport.UseVisualStyleBackColor = True
        '
        'TabReportExcelTemplates
        '
        Me.TabReportExcelTemplates.Controls.Add(Me.btnReportGenerateExcelReport)
        Me.TabReportExcelTemplates.Controls.Add(Me.FlexGridReportExcelTemplateList)
        resources.ApplyResources(Me.TabReportExcelTemplates, "TabReportExcelTemplates")
        Me.TabReportExcelTemplates.Name = "TabReportExcelTemplates"
        Me.TabReportExcelTemplates.UseVisualStyleBackColor = True
        '
        'btnReportGenerateExcelReport
        '
        resources.ApplyResources(Me.btnReportGenerateExcelReport, "btnReportGenerateExcelReport")
        Me.btnReportGenerateExcelReport.Name = "btnReportGenerateExcelReport"
        Me.btnReportGenerateExcelReport.UseVisualStyleBackColor = True
        '
        'FlexGridReportExcelTemplateList
        '
        Me.FlexGridReportExcelTemplateList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.FlexGridReportExcelTemplateList.AllowEditing = False
        Me.FlexGridReportExcelTemplateList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.FlexGridReportExcelTemplateList.BackColor = System.Drawing.Color.Beige
        Me.FlexGridReportExcelTemplateList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        resources.ApplyResources(Me.FlexGridReportExcelTemplateList, "FlexGridReportExcelTemplateList")
        Me.FlexGridReportExcelTemplateList.ExtendLastCol = True
        Me.FlexGridReportExcelTemplateList.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.FlexGridReportExcelTemplateList.Name = "FlexGridReportExcelTemplateList"
        Me.FlexGridReportExcelTemplateList.Rows.Count = 1
        Me.FlexGridReportExcelTemplateList.Rows.DefaultSize = 20
        Me.FlexGridReportExcelTemplateList.Rows.Fixed = 0
        Me.FlexGridReportExcelTemplateList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FlexGridReportExcelTemplateList.StyleInfo = resources.GetString("FlexGridReportExcelTemplateList.StyleInfo")
        '
        'ReportsContent
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.pnlReports)
        Me.Name = "ReportsContent"
        Me.pnlReports.ResumeLayout(false)
        Me.pnlReports.PerformLayout
        Me.tableLayoutMain.ResumeLayout(false)
        Me.tableLayoutMain.PerformLayout
        Me.pnlRightContent.ResumeLayout(false)
        Me.grpBoxReportPreview.ResumeLayout(false)
        CType(Me.PicReportPreview,System.ComponentModel.ISupportInitialize).EndInit
        Me.PnlReportNotesHolder.ResumeLayout(false)
        Me.TabReportTemplates.ResumeLayout(false)
        Me.TabReportWordTemplates.ResumeLayout(false)
        Me.pnlRCGenReport.ResumeLayout(false)
        Me.pnlRCGenReportLeft.ResumeLayout(false)
        Me.pnlRCGenReportRight.ResumeLayout(false)
        Me.pnlRCGenReportRightRatingChecked.ResumeLayout(false)
        Me.Panel2.ResumeLayout(false)
        Me.Panel1.ResumeLayout(false)
        Me.pnlRCGenReportRightRulesChecked.ResumeLayout(false)
        Me.pnlRCGenReportRightAssSaved.ResumeLayout(false)
        Me.tableLayoutWord.ResumeLayout(false)
        Me.tableLayoutWord.PerformLayout
        CType(Me.FlexGridReportWordTemplateList,System.ComponentModel.ISupportInitialize).EndInit
        Me.TabReportPowerPointTemplates.ResumeLayout(false)
        Me.tableLayoutPowerPoint.ResumeLayout(false)
        Me.tableLayoutPowerPoint.PerformLayout
        CType(Me.FlexGridReportPowerPointTemplateList,System.ComponentModel.ISupportInitialize).EndInit
        Me.TabReportHTMLSettings.ResumeLayout(false)
        Me.pnlHtmlSettings.ResumeLayout(false)
        Me.pnlHtmlSettings.PerformLayout
        Me.TabReportExcelTemplates.ResumeLayout(false)
        CType(Me.FlexGridReportExcelTemplateList,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents pnlReports As System.Windows.Forms.Panel
    Friend WithEvents grpBoxReportPreview As System.Windows.Forms.GroupBox
    Friend WithEvents lblNotImplementedYet As System.Windows.Forms.Label
    Friend WithEvents PicReportPreview As System.Windows.Forms.PictureBox
    Friend WithEvents LblReportSelectTemplate As System.Windows.Forms.Label
    Friend WithEvents PnlReportNotesHolder As System.Windows.Forms.Panel
    Friend WithEvents LblReportNoteWord As System.Windows.Forms.Label
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlRightContent As System.Windows.Forms.Panel
    Friend WithEvents TabReportTemplates As System.Windows.Forms.TabControl
    Friend WithEvents TabReportWordTemplates As System.Windows.Forms.TabPage
    Friend WithEvents pnlRCGenReport As System.Windows.Forms.Panel
    Friend WithEvents pnlRCGenReportLeft As System.Windows.Forms.Panel
    Friend WithEvents btnReportGenerateWordReport As System.Windows.Forms.Button
    Friend WithEvents pnlRCGenReportRight As System.Windows.Forms.Panel
    Friend WithEvents pnlRCGenReportRightRatingChecked As System.Windows.Forms.Panel
    Friend WithEvents lblReportRightAssessmentRatedOK As System.Windows.Forms.Label
    Friend WithEvents lblReportRightAssessmentRatedNotOK As System.Windows.Forms.Label
    Friend WithEvents LblReportRightAssessmentComplete As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblReportRightRulesChecked As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblReportRightAssessmentSaved As System.Windows.Forms.Label
    Friend WithEvents pnlRCGenReportRightRulesChecked As System.Windows.Forms.Panel
    Friend WithEvents lblReportRightRulesCheckedNotOK As System.Windows.Forms.Label
    Friend WithEvents lblReportRightRulesCheckedOK As System.Windows.Forms.Label
    Friend WithEvents pnlRCGenReportRightAssSaved As System.Windows.Forms.Panel
    Friend WithEvents lblReportRightAssessmentSavedNotOK As System.Windows.Forms.Label
    Friend WithEvents lblReportRightAssessmentSavedOK As System.Windows.Forms.Label
    Friend WithEvents tableLayoutWord As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCustomTemplatesWordInfo As System.Windows.Forms.Label
    Friend WithEvents FlexGridReportWordTemplateList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnRefreshWordTemplates As System.Windows.Forms.Button
    Friend WithEvents TabReportPowerPointTemplates As System.Windows.Forms.TabPage
    Friend WithEvents tableLayoutPowerPoint As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCustomTemplatesPowerPointInfo As System.Windows.Forms.Label
    Friend WithEvents FlexGridReportPowerPointTemplateList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnRefreshPowerPointTemplates As System.Windows.Forms.Button
    Friend WithEvents btnReportGeneratePowerPointReport As System.Windows.Forms.Button
    Friend WithEvents TabReportHTMLSettings As TabPage
    Friend WithEvents pnlHtmlSettings As System.Windows.Forms.Panel
    Friend WithEvents btnGetTextForIdentifier As System.Windows.Forms.Button
    Friend WithEvents btnGetIdentifiers As System.Windows.Forms.Button
    Friend WithEvents ChkReportHTMLIncludeCharts As CheckBox
    Friend WithEvents CmbReportHTMLWhichProcesses As System.Windows.Forms.ComboBox
    Friend WithEvents ChkReportHTMLIncludeGeneralQuestions As CheckBox
    Friend WithEvents LblReportHtml As System.Windows.Forms.Label
    Friend WithEvents btnReportGenerateHTMLReport As System.Windows.Forms.Button
    Friend WithEvents TabReportExcelTemplates As System.Windows.Forms.TabPage
    Friend WithEvents btnReportGenerateExcelReport As System.Windows.Forms.Button
    Friend WithEvents FlexGridReportExcelTemplateList As C1.Win.C1FlexGrid.C1FlexGrid
End Class
End Namespace
