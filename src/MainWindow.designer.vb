Partial Class MainWindow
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ribbonMain = New C1.Win.C1Ribbon.C1Ribbon()
        Me.ribbonApplicationMenu = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.ribbonButtonNew = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonMenuNewList = New C1.Win.C1Ribbon.RibbonMenu()
        Me.ribbonButtonOpen = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonOpenDemoFile = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonButtonSave = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonSaveAs = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonSaveAsSpecial = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonButtonClose = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonMenuOptions = New C1.Win.C1Ribbon.RibbonMenu()
        Me.ribbonMenuLanguageSettings = New C1.Win.C1Ribbon.RibbonMenu()
        Me.ribbonButtonOptions = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator9 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonMenuInfo = New C1.Win.C1Ribbon.RibbonMenu()
        Me.ribbonMenuInfoHelp = New C1.Win.C1Ribbon.RibbonMenu()
        Me.ribbonButtonHomepageInfo = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonHelp = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonManual = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonTORRELIOInfo = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonRegistration = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonActivatePlease = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator10 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonMenuButtonHolder = New C1.Win.C1Ribbon.RibbonMenu()
        Me.RibbonSeparator11 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonButtonExit = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonListItemHeader = New C1.Win.C1Ribbon.RibbonListItem()
        Me.ribbonLabelRecentFiles = New C1.Win.C1Ribbon.RibbonLabel()
        Me.ribbonListItemHeaderLine = New C1.Win.C1Ribbon.RibbonListItem()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonConfigToolbar = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.ribbonLabelPAM = New C1.Win.C1Ribbon.RibbonLabel()
        Me.ribbonLabelBaseQuestionnaire = New C1.Win.C1Ribbon.RibbonLabel()
        Me.ribbonButtonNewForShortCut = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.ribbonTabStep1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.ribbonGroupPrepareOptions = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonComboBoxPrepareAssessmentLanguage = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.ribbonComboBoxPrepareHighestCapabilityLevel = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.ribbonGroupPrepareRatingType = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonToggleButtonPrepareStepcaleRating = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonPrepareCheckboxRating = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonGroupPrepareRatingCalculation = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonToggleButtonPrepareDirectRating = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonPrepareRatingSuggestion = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonGroupPrepareSort = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonToolBar2 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.ribbonButtonPrepareSortUp = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator6 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonButtonPrepareSortDown = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonPrepareResetOrder = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonGroupPrepareAssessmentNotes = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonTabStep2 = New C1.Win.C1Ribbon.RibbonTab()
        Me.ribbonGroupFillinNavigation = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonButtonFillinNavFirst = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonFillinNavBack = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonFillinNavNext = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonFillinNavLast = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonGroupFillinDisplay = New C1.Win.C1Ribbon.RibbonGroup()
        Me.RibbonToolBar4 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.ribbonComboBoxFillinDescription = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.RibbonSeparator8 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonButtonFillinDescFontBigger = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonFillinDescFontSmaller = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonToolBar41 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.ribbonComboBoxFillinNotes = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.RibbonSeparator81 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonButtonFillinNotesFontBigger = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonFillinNotesFontSmaller = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator7 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonToggleButtonFillinShowSplitScreen = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonFillinToolbarRightAligned = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonShowSecondScreen = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonGroupOptions = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonComboBoxFillinAssessmentLanguage = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.RibbonToolBarFillinSpellingMergin = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.ribbonButtonFillinSpellCheck = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator12 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonButtonFillinMerge = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonGroupRuleChecker = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonButtonRuleCheckCurrentProcess = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonRuleCheckAllProcesses = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonCopyRuleCheckResultToClipboard = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonGroupFillinTestOptions = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonButtonFillinTestFillSliedersRare = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonFillinTestFillSliedersMedium = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonFillinTestFillSliedersProper = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonFillinTestCreateDemoFile = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonFillinTestCreateTextFile = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonTabStep3 = New C1.Win.C1Ribbon.RibbonTab()
        Me.ribbonGroupAnalyzeNavigation = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonButtonAnalyzeNavFirst = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonAnalyzeNavBack = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonAnalyzeNavNext = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonAnalyzeNavLast = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonGroupAnalyzeShowValues = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonToggleButtonAnalyzeValuesPercent = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonAnalyzeValuesRating = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonGroupAnalyzeOrientation = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonToggleButtonAnalyzeHorizontal = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonAnalyzeVertical = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonGroupAnalyzeAppearance = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonComboBoxAnalyzeWhatToShow = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.RibbonToolBar1 = New C1.Win.C1Ribbon.RibbonToolBar()
        Me.RibbonSeparator51 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonToggleButtonAnalyzeShow3D = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.ribbonToggleButtonAnalyzeShowFilled = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonGroupAnalyzeFontSize = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonButtonAnalyzeFontBigger = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonButtonAnalyzeFontSmaller = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonGroupAnalyzeOptions = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonButtonAnalyzeCopyToClipboard = New C1.Win.C1Ribbon.RibbonButton()
        Me.ribbonToggleButtonUseAliasAsHeader = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonAnalyzeFullScreen = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonTabStep4 = New C1.Win.C1Ribbon.RibbonTab()
        Me.ribbonGroupReportsContent = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonComboBoxReportsDescription = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.ribbonToggleButtonReportsIncludeNotesInReport = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonReportsIncludeCharts = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonReportsShowExcel = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonGroupReportingShowValues = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonToggleButtonReportingValuesPercent = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonReportingValuesRating = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonGroupReportsSequence = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonToggleButtonReportsSequenceRefModel = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonReportsSequenceOwn = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonGroupReportsOptions = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonToggleButtonReportsShowMSWord = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonReportsEnableMacros = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonToggleButtonReportsFormatNotes = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.ribbonButtonReportsCreateIdentifiers = New C1.Win.C1Ribbon.RibbonButton()
        Me.StatusStrip = New C1.Win.C1Ribbon.C1StatusBar()
        Me.StatusBarLabel = New C1.Win.C1Ribbon.RibbonLabel()
        Me.StatusBarProgress = New C1.Win.C1Ribbon.RibbonProgressBar()
        Me.StatusBarLabelOptional = New C1.Win.C1Ribbon.RibbonLabel()
        Me.StatusLabelFillInSpellChecker = New C1.Win.C1Ribbon.RibbonLabel()
        Me.StatusLabelFillInSpellCheckerCurrentLanguageKey = New C1.Win.C1Ribbon.RibbonLabel()
        Me.StatusLabelAnalyzeFontSizeText = New C1.Win.C1Ribbon.RibbonLabel()
        Me.StatusLabelAnalyzeFontSize = New C1.Win.C1Ribbon.RibbonLabel()
        Me.StatusLabelAnalyzeCurrentChartId = New C1.Win.C1Ribbon.RibbonLabel()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.picBoxBackground = New System.Windows.Forms.PictureBox()
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock()
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPageboilerplates = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1DockingTabPageRuleChecker = New C1.Win.C1Command.C1DockingTabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.flexgridAllRules = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlRuleCheckerAllRulesHeader = New System.Windows.Forms.Panel()
        Me.toolstripAllRules = New RuleCheckerMenu()
        Me.btnRuleCheckerRefresh = New C1.Win.C1Input.C1Button()
        Me.flexgridRuleDetails = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1SuperLabel1 = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.lbldetailedRule = New System.Windows.Forms.Label()
        Me.C1DockingTabPageSearch = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1FlexGridFindings = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.SearchPanel = New System.Windows.Forms.Panel()
        Me.PanelSearchBar = New System.Windows.Forms.Panel()
        Me.SearchBox = New System.Windows.Forms.ComboBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.RadioButtonThisProcess = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAllProcesses = New System.Windows.Forms.RadioButton()
        Me.CheckBoxPAM = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNotes = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDocList = New System.Windows.Forms.CheckBox()
        Me.SearchInfoLabel = New System.Windows.Forms.Label()
        Me.ToolStripQuestTool = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton5 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.DescDisplayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotesDisplayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonSuggestedRating = New System.Windows.Forms.ToolStripButton()
        Me.miniToolStrip = New System.Windows.Forms.ToolStrip()
        Me.btnCancelReport = New System.Windows.Forms.Button()
        Me.pnlTeest = New System.Windows.Forms.Panel()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.btnTest2 = New System.Windows.Forms.Button()
        Me.MbColorPickerButton1 = New Torrelio.QuestTool.MBColorPickerButton()
        Me.pnlTmpContainer = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AsdfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerHidePicInfoNotesPane = New System.Windows.Forms.Timer(Me.components)
        Me.TimerHidePicPrepare = New System.Windows.Forms.Timer(Me.components)
        Me.TimerBackUp = New System.Windows.Forms.Timer(Me.components)
        Me.C1Spell1 = New C1.Win.C1SpellChecker.C1SpellChecker()
        Me.toolTipProviderForAnalyze = New System.Windows.Forms.ToolTip(Me.components)
        Me.HlpProviderMainWindow = New System.Windows.Forms.HelpProvider()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.FBDHtmlReports = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.ribbonMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusStrip, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.picBoxBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.C1DockingTab1.SuspendLayout()
        Me.C1DockingTabPageRuleChecker.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.flexgridAllRules, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRuleCheckerAllRulesHeader.SuspendLayout()
        CType(Me.flexgridRuleDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPageSearch.SuspendLayout()
        CType(Me.C1FlexGridFindings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SearchPanel.SuspendLayout()
        Me.PanelSearchBar.SuspendLayout()
        Me.ToolStripQuestTool.SuspendLayout()
        Me.pnlTeest.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ribbonMain
        '
        Me.ribbonMain.AllowContextMenu = False
        Me.ribbonMain.AllowMinimize = False
        Me.ribbonMain.ApplicationMenuHolder = Me.ribbonApplicationMenu
        Me.ribbonMain.ConfigToolBarHolder = Me.ribbonConfigToolbar
        Me.ribbonMain.Location = New System.Drawing.Point(0, 0)
        Me.ribbonMain.Name = "ribbonMain"
        Me.ribbonMain.QatHolder = Me.RibbonQat1
        Me.ribbonMain.Size = New System.Drawing.Size(1280, 150)
        Me.ribbonMain.Tabs.Add(Me.ribbonTabStep1)
        Me.ribbonMain.Tabs.Add(Me.ribbonTabStep2)
        Me.ribbonMain.Tabs.Add(Me.ribbonTabStep3)
        Me.ribbonMain.Tabs.Add(Me.ribbonTabStep4)
        '
        'ribbonApplicationMenu
        '
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonNew)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonMenuNewList)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonOpen)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonOpenDemoFile)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.RibbonSeparator1)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonSave)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonSaveAs)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonSaveAsSpecial)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.RibbonSeparator2)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonClose)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.RibbonSeparator3)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonMenuOptions)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonMenuLanguageSettings)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonOptions)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.RibbonSeparator9)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonMenuInfo)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonMenuInfoHelp)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonRegistration)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonActivatePlease)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.RibbonSeparator10)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonMenuButtonHolder)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.RibbonSeparator11)
        Me.ribbonApplicationMenu.LeftPaneItems.Add(Me.ribbonButtonExit)
        Me.ribbonApplicationMenu.Name = "ribbonApplicationMenu"
        Me.ribbonApplicationMenu.RightPaneItems.Add(Me.ribbonListItemHeader)
        Me.ribbonApplicationMenu.RightPaneItems.Add(Me.ribbonListItemHeaderLine)
        Me.ribbonApplicationMenu.Text = "File"
        '
        'ribbonButtonNew
        '
        Me.ribbonButtonNew.Name = "ribbonButtonNew"
        Me.ribbonButtonNew.Text = "New"
        '
        'ribbonMenuNewList
        '
        Me.ribbonMenuNewList.Name = "ribbonMenuNewList"
        Me.ribbonMenuNewList.Text = "New"
        Me.ribbonMenuNewList.Visible = False
        '
        'ribbonButtonOpen
        '
        Me.ribbonButtonOpen.Name = "ribbonButtonOpen"
        Me.ribbonButtonOpen.Text = "Open"
        '
        'ribbonButtonOpenDemoFile
        '
        Me.ribbonButtonOpenDemoFile.Name = "ribbonButtonOpenDemoFile"
        Me.ribbonButtonOpenDemoFile.Text = "Open demo assessment"
        Me.ribbonButtonOpenDemoFile.Visible = False
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'ribbonButtonSave
        '
        Me.ribbonButtonSave.Enabled = False
        Me.ribbonButtonSave.Name = "ribbonButtonSave"
        Me.ribbonButtonSave.Text = "Save"
        '
        'ribbonButtonSaveAs
        '
        Me.ribbonButtonSaveAs.Enabled = False
        Me.ribbonButtonSaveAs.Name = "ribbonButtonSaveAs"
        Me.ribbonButtonSaveAs.Text = "Save as"
        '
        'ribbonButtonSaveAsSpecial
        '
        Me.ribbonButtonSaveAsSpecial.Enabled = False
        Me.ribbonButtonSaveAsSpecial.Name = "ribbonButtonSaveAsSpecial"
        Me.ribbonButtonSaveAsSpecial.Text = "Save numbered"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'ribbonButtonClose
        '
        Me.ribbonButtonClose.Enabled = False
        Me.ribbonButtonClose.Name = "ribbonButtonClose"
        Me.ribbonButtonClose.Text = "Close"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'ribbonMenuOptions
        '
        Me.ribbonMenuOptions.Name = "ribbonMenuOptions"
        Me.ribbonMenuOptions.Text = "Options"
        '
        'ribbonMenuLanguageSettings
        '
        Me.ribbonMenuLanguageSettings.Name = "ribbonMenuLanguageSettings"
        Me.ribbonMenuLanguageSettings.Text = "Language settings"
        Me.ribbonMenuLanguageSettings.Visible = False
        '
        'ribbonButtonOptions
        '
        Me.ribbonButtonOptions.Name = "ribbonButtonOptions"
        Me.ribbonButtonOptions.Text = "Options"
        Me.ribbonButtonOptions.Visible = False
        '
        'RibbonSeparator9
        '
        Me.RibbonSeparator9.Name = "RibbonSeparator9"
        '
        'ribbonMenuInfo
        '
        Me.ribbonMenuInfo.Name = "ribbonMenuInfo"
        Me.ribbonMenuInfo.Text = "Info"
        '
        'ribbonMenuInfoHelp
        '
        Me.ribbonMenuInfoHelp.Items.Add(Me.ribbonButtonHomepageInfo)
        Me.ribbonMenuInfoHelp.Items.Add(Me.ribbonButtonHelp)
        Me.ribbonMenuInfoHelp.Items.Add(Me.ribbonButtonManual)
        Me.ribbonMenuInfoHelp.Items.Add(Me.ribbonButtonTORRELIOInfo)
        Me.ribbonMenuInfoHelp.Name = "ribbonMenuInfoHelp"
        Me.ribbonMenuInfoHelp.Text = "Help"
        '
        'ribbonButtonHomepageInfo
        '
        Me.ribbonButtonHomepageInfo.Name = "ribbonButtonHomepageInfo"
        Me.ribbonButtonHomepageInfo.Text = "Homepage"
        '
        'ribbonButtonHelp
        '
        Me.ribbonButtonHelp.Name = "ribbonButtonHelp"
        Me.ribbonButtonHelp.Text = "Help"
        '
        'ribbonButtonManual
        '
        Me.ribbonButtonManual.Name = "ribbonButtonManual"
        Me.ribbonButtonManual.Text = "Manual"
        '
        'ribbonButtonTORRELIOInfo
        '
        Me.ribbonButtonTORRELIOInfo.Name = "ribbonButtonTORRELIOInfo"
        Me.ribbonButtonTORRELIOInfo.Text = "About"
        '
        'ribbonButtonRegistration
        '
        Me.ribbonButtonRegistration.Name = "ribbonButtonRegistration"
        Me.ribbonButtonRegistration.Text = "Activation"
        '
        'ribbonButtonActivatePlease
        '
        Me.ribbonButtonActivatePlease.Name = "ribbonButtonActivatePlease"
        Me.ribbonButtonActivatePlease.Text = "Activate demo version"
        Me.ribbonButtonActivatePlease.Visible = False
        '
        'RibbonSeparator10
        '
        Me.RibbonSeparator10.Name = "RibbonSeparator10"
        '
        'ribbonMenuButtonHolder
        '
        Me.ribbonMenuButtonHolder.Name = "ribbonMenuButtonHolder"
        Me.ribbonMenuButtonHolder.Visible = False
        '
        'RibbonSeparator11
        '
        Me.RibbonSeparator11.Name = "RibbonSeparator11"
        Me.RibbonSeparator11.Visible = False
        '
        'ribbonButtonExit
        '
        Me.ribbonButtonExit.Name = "ribbonButtonExit"
        Me.ribbonButtonExit.Text = "Exit"
        '
        'ribbonListItemHeader
        '
        Me.ribbonListItemHeader.Items.Add(Me.ribbonLabelRecentFiles)
        Me.ribbonListItemHeader.Name = "ribbonListItemHeader"
        '
        'ribbonLabelRecentFiles
        '
        Me.ribbonLabelRecentFiles.Name = "ribbonLabelRecentFiles"
        Me.ribbonLabelRecentFiles.Text = "Recent files"
        '
        'ribbonListItemHeaderLine
        '
        Me.ribbonListItemHeaderLine.Items.Add(Me.RibbonSeparator4)
        Me.ribbonListItemHeaderLine.Name = "ribbonListItemHeaderLine"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'ribbonConfigToolbar
        '
        Me.ribbonConfigToolbar.Items.Add(Me.ribbonLabelPAM)
        Me.ribbonConfigToolbar.Items.Add(Me.ribbonLabelBaseQuestionnaire)
        Me.ribbonConfigToolbar.Items.Add(Me.ribbonButtonNewForShortCut)
        Me.ribbonConfigToolbar.Name = "ribbonConfigToolbar"
        '
        'ribbonLabelPAM
        '
        Me.ribbonLabelPAM.Name = "ribbonLabelPAM"
        Me.ribbonLabelPAM.Visible = False
        '
        'ribbonLabelBaseQuestionnaire
        '
        Me.ribbonLabelBaseQuestionnaire.Name = "ribbonLabelBaseQuestionnaire"
        Me.ribbonLabelBaseQuestionnaire.Text = "Base questionnaire"
        '
        'ribbonButtonNewForShortCut
        '
        Me.ribbonButtonNewForShortCut.Name = "ribbonButtonNewForShortCut"
        Me.ribbonButtonNewForShortCut.Text = "New"
        '
        'RibbonQat1
        '
        Me.RibbonQat1.Name = "RibbonQat1"
        Me.RibbonQat1.Visible = False
        '
        'ribbonTabStep1
        '
        Me.ribbonTabStep1.Groups.Add(Me.ribbonGroupPrepareOptions)
        Me.ribbonTabStep1.Groups.Add(Me.ribbonGroupPrepareRatingType)
        Me.ribbonTabStep1.Groups.Add(Me.ribbonGroupPrepareRatingCalculation)
        Me.ribbonTabStep1.Groups.Add(Me.ribbonGroupPrepareSort)
        Me.ribbonTabStep1.Groups.Add(Me.ribbonGroupPrepareAssessmentNotes)
        Me.ribbonTabStep1.Name = "ribbonTabStep1"
        Me.ribbonTabStep1.Text = "1. Prepare"
        '
        'ribbonGroupPrepareOptions
        '
        Me.ribbonGroupPrepareOptions.Items.Add(Me.ribbonComboBoxPrepareAssessmentLanguage)
        Me.ribbonGroupPrepareOptions.Items.Add(Me.ribbonComboBoxPrepareHighestCapabilityLevel)
        Me.ribbonGroupPrepareOptions.Name = "ribbonGroupPrepareOptions"
        Me.ribbonGroupPrepareOptions.Text = "Options"
        '
        'ribbonComboBoxPrepareAssessmentLanguage
        '
        Me.ribbonComboBoxPrepareAssessmentLanguage.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList
        Me.ribbonComboBoxPrepareAssessmentLanguage.Label = "Language"
        Me.ribbonComboBoxPrepareAssessmentLanguage.Name = "ribbonComboBoxPrepareAssessmentLanguage"
        '
        'ribbonComboBoxPrepareHighestCapabilityLevel
        '
        Me.ribbonComboBoxPrepareHighestCapabilityLevel.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList
        Me.ribbonComboBoxPrepareHighestCapabilityLevel.Label = "Highest capability level"
        Me.ribbonComboBoxPrepareHighestCapabilityLevel.Name = "ribbonComboBoxPrepareHighestCapabilityLevel"
        '
        'ribbonGroupPrepareRatingType
        '
        Me.ribbonGroupPrepareRatingType.Items.Add(Me.ribbonToggleButtonPrepareStepcaleRating)
        Me.ribbonGroupPrepareRatingType.Items.Add(Me.ribbonToggleButtonPrepareCheckboxRating)
        Me.ribbonGroupPrepareRatingType.Name = "ribbonGroupPrepareRatingType"
        Me.ribbonGroupPrepareRatingType.Text = "Rating type"
        '
        'ribbonToggleButtonPrepareStepcaleRating
        '
        Me.ribbonToggleButtonPrepareStepcaleRating.Name = "ribbonToggleButtonPrepareStepcaleRating"
        Me.ribbonToggleButtonPrepareStepcaleRating.Text = "Step scale"
        Me.ribbonToggleButtonPrepareStepcaleRating.ToggleGroupName = "PrepareRatingType"
        '
        'ribbonToggleButtonPrepareCheckboxRating
        '
        Me.ribbonToggleButtonPrepareCheckboxRating.Name = "ribbonToggleButtonPrepareCheckboxRating"
        Me.ribbonToggleButtonPrepareCheckboxRating.Text = "Check boxes"
        Me.ribbonToggleButtonPrepareCheckboxRating.ToggleGroupName = "PrepareRatingType"
        '
        'ribbonGroupPrepareRatingCalculation
        '
        Me.ribbonGroupPrepareRatingCalculation.Items.Add(Me.ribbonToggleButtonPrepareDirectRating)
        Me.ribbonGroupPrepareRatingCalculation.Items.Add(Me.ribbonToggleButtonPrepareRatingSuggestion)
        Me.ribbonGroupPrepareRatingCalculation.Name = "ribbonGroupPrepareRatingCalculation"
        Me.ribbonGroupPrepareRatingCalculation.Text = "Rating calculation"
        '
        'ribbonToggleButtonPrepareDirectRating
        '
        Me.ribbonToggleButtonPrepareDirectRating.Name = "ribbonToggleButtonPrepareDirectRating"
        Me.ribbonToggleButtonPrepareDirectRating.Text = "Direct rating"
        Me.ribbonToggleButtonPrepareDirectRating.ToggleGroupName = "PrepareRatingCalculation"
        '
        'ribbonToggleButtonPrepareRatingSuggestion
        '
        Me.ribbonToggleButtonPrepareRatingSuggestion.Name = "ribbonToggleButtonPrepareRatingSuggestion"
        Me.ribbonToggleButtonPrepareRatingSuggestion.Text = "Rating with suggestions"
        Me.ribbonToggleButtonPrepareRatingSuggestion.ToggleGroupName = "PrepareRatingCalculation"
        '
        'ribbonGroupPrepareSort
        '
        Me.ribbonGroupPrepareSort.Items.Add(Me.RibbonToolBar2)
        Me.ribbonGroupPrepareSort.Items.Add(Me.ribbonButtonPrepareResetOrder)
        Me.ribbonGroupPrepareSort.Name = "ribbonGroupPrepareSort"
        Me.ribbonGroupPrepareSort.Text = "Assessment order"
        '
        'RibbonToolBar2
        '
        Me.RibbonToolBar2.Items.Add(Me.ribbonButtonPrepareSortUp)
        Me.RibbonToolBar2.Items.Add(Me.RibbonSeparator6)
        Me.RibbonToolBar2.Items.Add(Me.ribbonButtonPrepareSortDown)
        Me.RibbonToolBar2.Name = "RibbonToolBar2"
        '
        'ribbonButtonPrepareSortUp
        '
        Me.ribbonButtonPrepareSortUp.Enabled = False
        Me.ribbonButtonPrepareSortUp.Name = "ribbonButtonPrepareSortUp"
        Me.ribbonButtonPrepareSortUp.Text = "Up"
        '
        'RibbonSeparator6
        '
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        '
        'ribbonButtonPrepareSortDown
        '
        Me.ribbonButtonPrepareSortDown.Enabled = False
        Me.ribbonButtonPrepareSortDown.Name = "ribbonButtonPrepareSortDown"
        Me.ribbonButtonPrepareSortDown.Text = "Down"
        '
        'ribbonButtonPrepareResetOrder
        '
        Me.ribbonButtonPrepareResetOrder.Name = "ribbonButtonPrepareResetOrder"
        Me.ribbonButtonPrepareResetOrder.Text = "Reset order"
        '
        'ribbonGroupPrepareAssessmentNotes
        '
        Me.ribbonGroupPrepareAssessmentNotes.Name = "ribbonGroupPrepareAssessmentNotes"
        Me.ribbonGroupPrepareAssessmentNotes.Text = "Note for the assessment"
        '
        'ribbonTabStep2
        '
        Me.ribbonTabStep2.Groups.Add(Me.ribbonGroupFillinNavigation)
        Me.ribbonTabStep2.Groups.Add(Me.ribbonGroupFillinDisplay)
        Me.ribbonTabStep2.Groups.Add(Me.ribbonGroupOptions)
        Me.ribbonTabStep2.Groups.Add(Me.ribbonGroupRuleChecker)
        Me.ribbonTabStep2.Groups.Add(Me.ribbonGroupFillinTestOptions)
        Me.ribbonTabStep2.Name = "ribbonTabStep2"
        Me.ribbonTabStep2.Text = "2. Fill in"
        '
        'ribbonGroupFillinNavigation
        '
        Me.ribbonGroupFillinNavigation.Items.Add(Me.ribbonButtonFillinNavFirst)
        Me.ribbonGroupFillinNavigation.Items.Add(Me.ribbonButtonFillinNavBack)
        Me.ribbonGroupFillinNavigation.Items.Add(Me.ribbonButtonFillinNavNext)
        Me.ribbonGroupFillinNavigation.Items.Add(Me.ribbonButtonFillinNavLast)
        Me.ribbonGroupFillinNavigation.Name = "ribbonGroupFillinNavigation"
        Me.ribbonGroupFillinNavigation.Text = "Navigation"
        '
        'ribbonButtonFillinNavFirst
        '
        Me.ribbonButtonFillinNavFirst.Name = "ribbonButtonFillinNavFirst"
        Me.ribbonButtonFillinNavFirst.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        Me.ribbonButtonFillinNavFirst.Text = "First"
        Me.ribbonButtonFillinNavFirst.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonButtonFillinNavBack
        '
        Me.ribbonButtonFillinNavBack.Name = "ribbonButtonFillinNavBack"
        Me.ribbonButtonFillinNavBack.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        Me.ribbonButtonFillinNavBack.Text = "Back"
        Me.ribbonButtonFillinNavBack.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonButtonFillinNavNext
        '
        Me.ribbonButtonFillinNavNext.Name = "ribbonButtonFillinNavNext"
        Me.ribbonButtonFillinNavNext.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        Me.ribbonButtonFillinNavNext.Text = "Next"
        Me.ribbonButtonFillinNavNext.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonButtonFillinNavLast
        '
        Me.ribbonButtonFillinNavLast.Name = "ribbonButtonFillinNavLast"
        Me.ribbonButtonFillinNavLast.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        Me.ribbonButtonFillinNavLast.Text = "Last"
        Me.ribbonButtonFillinNavLast.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonGroupFillinDisplay
        '
        Me.ribbonGroupFillinDisplay.Items.Add(Me.RibbonToolBar4)
        Me.ribbonGroupFillinDisplay.Items.Add(Me.RibbonToolBar41)
        Me.ribbonGroupFillinDisplay.Items.Add(Me.RibbonSeparator7)
        Me.ribbonGroupFillinDisplay.Items.Add(Me.ribbonToggleButtonFillinShowSplitScreen)
        Me.ribbonGroupFillinDisplay.Items.Add(Me.ribbonToggleButtonFillinToolbarRightAligned)
        Me.ribbonGroupFillinDisplay.Items.Add(Me.ribbonToggleButtonShowSecondScreen)
        Me.ribbonGroupFillinDisplay.Name = "ribbonGroupFillinDisplay"
        Me.ribbonGroupFillinDisplay.Text = "Display"
        '
        'RibbonToolBar4
        '
        Me.RibbonToolBar4.Items.Add(Me.ribbonComboBoxFillinDescription)
        Me.RibbonToolBar4.Items.Add(Me.RibbonSeparator8)
        Me.RibbonToolBar4.Items.Add(Me.ribbonButtonFillinDescFontBigger)
        Me.RibbonToolBar4.Items.Add(Me.ribbonButtonFillinDescFontSmaller)
        Me.RibbonToolBar4.Name = "RibbonToolBar4"
        '
        'ribbonComboBoxFillinDescription
        '
        Me.ribbonComboBoxFillinDescription.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList
        Me.ribbonComboBoxFillinDescription.Label = "Description"
        Me.ribbonComboBoxFillinDescription.Name = "ribbonComboBoxFillinDescription"
        '
        'RibbonSeparator8
        '
        Me.RibbonSeparator8.Name = "RibbonSeparator8"
        '
        'ribbonButtonFillinDescFontBigger
        '
        Me.ribbonButtonFillinDescFontBigger.Name = "ribbonButtonFillinDescFontBigger"
        Me.ribbonButtonFillinDescFontBigger.Text = "A+"
        Me.ribbonButtonFillinDescFontBigger.ToolTip = "Bigger description font"
        '
        'ribbonButtonFillinDescFontSmaller
        '
        Me.ribbonButtonFillinDescFontSmaller.Name = "ribbonButtonFillinDescFontSmaller"
        Me.ribbonButtonFillinDescFontSmaller.Text = "A-"
        Me.ribbonButtonFillinDescFontSmaller.ToolTip = "Smaller description font"
        '
        'RibbonToolBar41
        '
        Me.RibbonToolBar41.Items.Add(Me.ribbonComboBoxFillinNotes)
        Me.RibbonToolBar41.Items.Add(Me.RibbonSeparator81)
        Me.RibbonToolBar41.Items.Add(Me.ribbonButtonFillinNotesFontBigger)
        Me.RibbonToolBar41.Items.Add(Me.ribbonButtonFillinNotesFontSmaller)
        Me.RibbonToolBar41.Name = "RibbonToolBar41"
        '
        'ribbonComboBoxFillinNotes
        '
        Me.ribbonComboBoxFillinNotes.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList
        Me.ribbonComboBoxFillinNotes.Label = "Notes"
        Me.ribbonComboBoxFillinNotes.Name = "ribbonComboBoxFillinNotes"
        '
        'RibbonSeparator81
        '
        Me.RibbonSeparator81.Name = "RibbonSeparator81"
        '
        'ribbonButtonFillinNotesFontBigger
        '
        Me.ribbonButtonFillinNotesFontBigger.Name = "ribbonButtonFillinNotesFontBigger"
        Me.ribbonButtonFillinNotesFontBigger.Text = "A+"
        Me.ribbonButtonFillinNotesFontBigger.ToolTip = "Bigger notes font"
        '
        'ribbonButtonFillinNotesFontSmaller
        '
        Me.ribbonButtonFillinNotesFontSmaller.Name = "ribbonButtonFillinNotesFontSmaller"
        Me.ribbonButtonFillinNotesFontSmaller.Text = "A-"
        Me.ribbonButtonFillinNotesFontSmaller.ToolTip = "Smaller notes font"
        '
        'RibbonSeparator7
        '
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        '
        'ribbonToggleButtonFillinShowSplitScreen
        '
        Me.ribbonToggleButtonFillinShowSplitScreen.Name = "ribbonToggleButtonFillinShowSplitScreen"
        Me.ribbonToggleButtonFillinShowSplitScreen.Text = "Split screen"
        '
        'ribbonToggleButtonFillinToolbarRightAligned
        '
        Me.ribbonToggleButtonFillinToolbarRightAligned.Name = "ribbonToggleButtonFillinToolbarRightAligned"
        Me.ribbonToggleButtonFillinToolbarRightAligned.Text = "Notes tool bar on the right"
        '
        'ribbonToggleButtonShowSecondScreen
        '
        Me.ribbonToggleButtonShowSecondScreen.Enabled = False
        Me.ribbonToggleButtonShowSecondScreen.Name = "ribbonToggleButtonShowSecondScreen"
        Me.ribbonToggleButtonShowSecondScreen.Text = "Second screen"
        '
        'ribbonGroupOptions
        '
        Me.ribbonGroupOptions.Items.Add(Me.ribbonComboBoxFillinAssessmentLanguage)
        Me.ribbonGroupOptions.Items.Add(Me.RibbonToolBarFillinSpellingMergin)
        Me.ribbonGroupOptions.Name = "ribbonGroupOptions"
        Me.ribbonGroupOptions.Text = "Options"
        '
        'ribbonComboBoxFillinAssessmentLanguage
        '
        Me.ribbonComboBoxFillinAssessmentLanguage.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList
        Me.ribbonComboBoxFillinAssessmentLanguage.Label = "Language"
        Me.ribbonComboBoxFillinAssessmentLanguage.Name = "ribbonComboBoxFillinAssessmentLanguage"
        '
        'RibbonToolBarFillinSpellingMergin
        '
        Me.RibbonToolBarFillinSpellingMergin.Items.Add(Me.ribbonButtonFillinSpellCheck)
        Me.RibbonToolBarFillinSpellingMergin.Items.Add(Me.RibbonSeparator12)
        Me.RibbonToolBarFillinSpellingMergin.Items.Add(Me.ribbonButtonFillinMerge)
        Me.RibbonToolBarFillinSpellingMergin.Name = "RibbonToolBarFillinSpellingMergin"
        '
        'ribbonButtonFillinSpellCheck
        '
        Me.ribbonButtonFillinSpellCheck.Enabled = False
        Me.ribbonButtonFillinSpellCheck.Name = "ribbonButtonFillinSpellCheck"
        Me.ribbonButtonFillinSpellCheck.Text = "Check spelling"
        '
        'RibbonSeparator12
        '
        Me.RibbonSeparator12.Name = "RibbonSeparator12"
        '
        'ribbonButtonFillinMerge
        '
        Me.ribbonButtonFillinMerge.Enabled = False
        Me.ribbonButtonFillinMerge.Name = "ribbonButtonFillinMerge"
        Me.ribbonButtonFillinMerge.Text = "Merge assessments"
        '
        'ribbonGroupRuleChecker
        '
        Me.ribbonGroupRuleChecker.Items.Add(Me.ribbonButtonRuleCheckCurrentProcess)
        Me.ribbonGroupRuleChecker.Items.Add(Me.ribbonButtonRuleCheckAllProcesses)
        Me.ribbonGroupRuleChecker.Items.Add(Me.ribbonButtonCopyRuleCheckResultToClipboard)
        Me.ribbonGroupRuleChecker.Enabled = False
        Me.ribbonGroupRuleChecker.Name = "ribbonGroupRuleChecker"
        Me.ribbonGroupRuleChecker.Text = "Rule checker"
        '
        'ribbonButtonRuleCheckCurrentProcess
        '
        Me.ribbonButtonRuleCheckCurrentProcess.Name = "ribbonButtonRuleCheckCurrentProcess"
        Me.ribbonButtonRuleCheckCurrentProcess.Text = "Check this process"
        '
        'ribbonButtonRuleCheckAllProcesses
        '
        Me.ribbonButtonRuleCheckAllProcesses.Name = "ribbonButtonRuleCheckAllProcesses"
        Me.ribbonButtonRuleCheckAllProcesses.Text = "Check all processes"
        '
        'ribbonButtonCopyRuleCheckResultToClipboard
        '
        Me.ribbonButtonCopyRuleCheckResultToClipboard.Enabled = False
        Me.ribbonButtonCopyRuleCheckResultToClipboard.Name = "ribbonButtonCopyRuleCheckResultToClipboard"
        Me.ribbonButtonCopyRuleCheckResultToClipboard.Text = "Copy result to clipboard"
        '
        'ribbonGroupFillinTestOptions
        '
        Me.ribbonGroupFillinTestOptions.Items.Add(Me.ribbonButtonFillinTestFillSliedersRare)
        Me.ribbonGroupFillinTestOptions.Items.Add(Me.ribbonButtonFillinTestFillSliedersMedium)
        Me.ribbonGroupFillinTestOptions.Items.Add(Me.ribbonButtonFillinTestFillSliedersProper)
        Me.ribbonGroupFillinTestOptions.Items.Add(Me.ribbonButtonFillinTestCreateDemoFile)
        Me.ribbonGroupFillinTestOptions.Items.Add(Me.ribbonButtonFillinTestCreateTextFile)
        Me.ribbonGroupFillinTestOptions.Name = "ribbonGroupFillinTestOptions"
        Me.ribbonGroupFillinTestOptions.Text = "Test"
        '
        'ribbonButtonFillinTestFillSliedersRare
        '
        Me.ribbonButtonFillinTestFillSliedersRare.Name = "ribbonButtonFillinTestFillSliedersRare"
        Me.ribbonButtonFillinTestFillSliedersRare.Text = "Fill sliders (rare)"
        '
        'ribbonButtonFillinTestFillSliedersMedium
        '
        Me.ribbonButtonFillinTestFillSliedersMedium.Name = "ribbonButtonFillinTestFillSliedersMedium"
        Me.ribbonButtonFillinTestFillSliedersMedium.Text = "Fill sliders (medium)"
        '
        'ribbonButtonFillinTestFillSliedersProper
        '
        Me.ribbonButtonFillinTestFillSliedersProper.Name = "ribbonButtonFillinTestFillSliedersProper"
        Me.ribbonButtonFillinTestFillSliedersProper.Text = "Fill sliders (all)"
        '
        'ribbonButtonFillinTestCreateDemoFile
        '
        Me.ribbonButtonFillinTestCreateDemoFile.Name = "ribbonButtonFillinTestCreateDemoFile"
        Me.ribbonButtonFillinTestCreateDemoFile.Text = "Create demo file"
        '
        'ribbonButtonFillinTestCreateTextFile
        '
        Me.ribbonButtonFillinTestCreateTextFile.Name = "ribbonButtonFillinTestCreateTextFile"
        Me.ribbonButtonFillinTestCreateTextFile.Text = "Create text file"
        '
        'ribbonTabStep3
        '
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeNavigation)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeShowValues)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeOrientation)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeAppearance)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeFontSize)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeOptions)
        Me.ribbonTabStep3.Name = "ribbonTabStep3"
        Me.ribbonTabStep3.Text = "3. Analyse"
        '
        'ribbonGroupAnalyzeNavigation
        '
        Me.ribbonGroupAnalyzeNavigation.Items.Add(Me.ribbonButtonAnalyzeNavFirst)
        Me.ribbonGroupAnalyzeNavigation.Items.Add(Me.ribbonButtonAnalyzeNavBack)
        Me.ribbonGroupAnalyzeNavigation.Items.Add(Me.ribbonButtonAnalyzeNavNext)
        Me.ribbonGroupAnalyzeNavigation.Items.Add(Me.ribbonButtonAnalyzeNavLast)
        Me.ribbonGroupAnalyzeNavigation.Name = "ribbonGroupAnalyzeNavigation"
        Me.ribbonGroupAnalyzeNavigation.Text = "Navigation"
        '
        'ribbonButtonAnalyzeNavFirst
        '
        Me.ribbonButtonAnalyzeNavFirst.Name = "ribbonButtonAnalyzeNavFirst"
        Me.ribbonButtonAnalyzeNavFirst.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        Me.ribbonButtonAnalyzeNavFirst.Text = "First"
        Me.ribbonButtonAnalyzeNavFirst.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonButtonAnalyzeNavBack
        '
        Me.ribbonButtonAnalyzeNavBack.Name = "ribbonButtonAnalyzeNavBack"
        Me.ribbonButtonAnalyzeNavBack.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        Me.ribbonButtonAnalyzeNavBack.Text = "Back"
        Me.ribbonButtonAnalyzeNavBack.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonButtonAnalyzeNavNext
        '
        Me.ribbonButtonAnalyzeNavNext.Name = "ribbonButtonAnalyzeNavNext"
        Me.ribbonButtonAnalyzeNavNext.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        Me.ribbonButtonAnalyzeNavNext.Text = "Next"
        Me.ribbonButtonAnalyzeNavNext.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonButtonAnalyzeNavLast
        '
        Me.ribbonButtonAnalyzeNavLast.Name = "ribbonButtonAnalyzeNavLast"
        Me.ribbonButtonAnalyzeNavLast.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        Me.ribbonButtonAnalyzeNavLast.Text = "Last"
        Me.ribbonButtonAnalyzeNavLast.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonGroupAnalyzeShowValues
        '
        Me.ribbonGroupAnalyzeShowValues.Items.Add(Me.ribbonToggleButtonAnalyzeValuesPercent)
        Me.ribbonGroupAnalyzeShowValues.Items.Add(Me.ribbonToggleButtonAnalyzeValuesRating)
        Me.ribbonGroupAnalyzeShowValues.Name = "ribbonGroupAnalyzeShowValues"
        Me.ribbonGroupAnalyzeShowValues.Text = "Show values"
        '
        'ribbonToggleButtonAnalyzeValuesPercent
        '
        Me.ribbonToggleButtonAnalyzeValuesPercent.Name = "ribbonToggleButtonAnalyzeValuesPercent"
        Me.ribbonToggleButtonAnalyzeValuesPercent.Text = "Percent"
        Me.ribbonToggleButtonAnalyzeValuesPercent.ToggleGroupName = "AnalyzeValues"
        '
        'ribbonToggleButtonAnalyzeValuesRating
        '
        Me.ribbonToggleButtonAnalyzeValuesRating.Name = "ribbonToggleButtonAnalyzeValuesRating"
        Me.ribbonToggleButtonAnalyzeValuesRating.Text = "Rating"
        Me.ribbonToggleButtonAnalyzeValuesRating.ToggleGroupName = "AnalyzeValues"
        '
        'ribbonGroupAnalyzeOrientation
        '
        Me.ribbonGroupAnalyzeOrientation.Items.Add(Me.ribbonToggleButtonAnalyzeHorizontal)
        Me.ribbonGroupAnalyzeOrientation.Items.Add(Me.ribbonToggleButtonAnalyzeVertical)
        Me.ribbonGroupAnalyzeOrientation.Name = "ribbonGroupAnalyzeOrientation"
        Me.ribbonGroupAnalyzeOrientation.Text = "Orientation"
        '
        'ribbonToggleButtonAnalyzeHorizontal
        '
        Me.ribbonToggleButtonAnalyzeHorizontal.Name = "ribbonToggleButtonAnalyzeHorizontal"
        Me.ribbonToggleButtonAnalyzeHorizontal.Text = "Horizontal"
        Me.ribbonToggleButtonAnalyzeHorizontal.ToggleGroupName = "AnalyzeOrientation"
        '
        'ribbonToggleButtonAnalyzeVertical
        '
        Me.ribbonToggleButtonAnalyzeVertical.Name = "ribbonToggleButtonAnalyzeVertical"
        Me.ribbonToggleButtonAnalyzeVertical.Text = "Vertical"
        Me.ribbonToggleButtonAnalyzeVertical.ToggleGroupName = "AnalyzeOrientation"
        '
        'ribbonGroupAnalyzeAppearance
        '
        Me.ribbonGroupAnalyzeAppearance.Items.Add(Me.ribbonComboBoxAnalyzeWhatToShow)
        Me.ribbonGroupAnalyzeAppearance.Items.Add(Me.RibbonToolBar1)
        Me.ribbonGroupAnalyzeAppearance.Name = "ribbonGroupAnalyzeAppearance"
        Me.ribbonGroupAnalyzeAppearance.Text = "Appearance"
        '
        'ribbonComboBoxAnalyzeWhatToShow
        '
        Me.ribbonComboBoxAnalyzeWhatToShow.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList
        Me.ribbonComboBoxAnalyzeWhatToShow.Label = "Show"
        Me.ribbonComboBoxAnalyzeWhatToShow.MaxDropDownItems = 3
        Me.ribbonComboBoxAnalyzeWhatToShow.Name = "ribbonComboBoxAnalyzeWhatToShow"
        '
        'RibbonToolBar1
        '
        Me.RibbonToolBar1.Items.Add(Me.RibbonSeparator51)
        Me.RibbonToolBar1.Items.Add(Me.ribbonToggleButtonAnalyzeShow3D)
        Me.RibbonToolBar1.Items.Add(Me.RibbonSeparator5)
        Me.RibbonToolBar1.Items.Add(Me.ribbonToggleButtonAnalyzeShowFilled)
        Me.RibbonToolBar1.Name = "RibbonToolBar1"
        '
        'RibbonSeparator51
        '
        Me.RibbonSeparator51.Name = "RibbonSeparator51"
        '
        'ribbonToggleButtonAnalyzeShow3D
        '
        Me.ribbonToggleButtonAnalyzeShow3D.Name = "ribbonToggleButtonAnalyzeShow3D"
        Me.ribbonToggleButtonAnalyzeShow3D.Text = "3D"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'ribbonToggleButtonAnalyzeShowFilled
        '
        Me.ribbonToggleButtonAnalyzeShowFilled.Name = "ribbonToggleButtonAnalyzeShowFilled"
        Me.ribbonToggleButtonAnalyzeShowFilled.Text = "Filled"
        '
        'ribbonGroupAnalyzeFontSize
        '
        Me.ribbonGroupAnalyzeFontSize.Items.Add(Me.ribbonButtonAnalyzeFontBigger)
        Me.ribbonGroupAnalyzeFontSize.Items.Add(Me.ribbonButtonAnalyzeFontSmaller)
        Me.ribbonGroupAnalyzeFontSize.Name = "ribbonGroupAnalyzeFontSize"
        Me.ribbonGroupAnalyzeFontSize.Text = "Font size"
        '
        'ribbonButtonAnalyzeFontBigger
        '
        Me.ribbonButtonAnalyzeFontBigger.Name = "ribbonButtonAnalyzeFontBigger"
        Me.ribbonButtonAnalyzeFontBigger.Text = "Bigger"
        '
        'ribbonButtonAnalyzeFontSmaller
        '
        Me.ribbonButtonAnalyzeFontSmaller.Name = "ribbonButtonAnalyzeFontSmaller"
        Me.ribbonButtonAnalyzeFontSmaller.Text = "Smaller"
        '
        'ribbonGroupAnalyzeOptions
        '
        Me.ribbonGroupAnalyzeOptions.Items.Add(Me.ribbonButtonAnalyzeCopyToClipboard)
        Me.ribbonGroupAnalyzeOptions.Items.Add(Me.ribbonToggleButtonUseAliasAsHeader)
        Me.ribbonGroupAnalyzeOptions.Items.Add(Me.ribbonToggleButtonAnalyzeFullScreen)
        Me.ribbonGroupAnalyzeOptions.Name = "ribbonGroupAnalyzeOptions"
        Me.ribbonGroupAnalyzeOptions.Text = "Options"
        '
        'ribbonButtonAnalyzeCopyToClipboard
        '
        Me.ribbonButtonAnalyzeCopyToClipboard.Name = "ribbonButtonAnalyzeCopyToClipboard"
        Me.ribbonButtonAnalyzeCopyToClipboard.Text = "Copy to clipboard"
        '
        'ribbonToggleButtonUseAliasAsHeader
        '
        Me.ribbonToggleButtonUseAliasAsHeader.Name = "ribbonToggleButtonUseAliasAsHeader"
        Me.ribbonToggleButtonUseAliasAsHeader.Text = "Alias as header"
        '
        'ribbonToggleButtonAnalyzeFullScreen
        '
        Me.ribbonToggleButtonAnalyzeFullScreen.Name = "ribbonToggleButtonAnalyzeFullScreen"
        Me.ribbonToggleButtonAnalyzeFullScreen.Text = "Full screen"
        '
        'ribbonTabStep4
        '
        Me.ribbonTabStep4.Groups.Add(Me.ribbonGroupReportsContent)
        Me.ribbonTabStep4.Groups.Add(Me.ribbonGroupReportingShowValues)
        Me.ribbonTabStep4.Groups.Add(Me.ribbonGroupReportsSequence)
        Me.ribbonTabStep4.Groups.Add(Me.ribbonGroupReportsOptions)
        Me.ribbonTabStep4.Name = "ribbonTabStep4"
        Me.ribbonTabStep4.Text = "4. Report"
        '
        'ribbonGroupReportsContent
        '
        Me.ribbonGroupReportsContent.Items.Add(Me.ribbonComboBoxReportsDescription)
        Me.ribbonGroupReportsContent.Items.Add(Me.ribbonToggleButtonReportsIncludeNotesInReport)
        Me.ribbonGroupReportsContent.Items.Add(Me.ribbonToggleButtonReportsIncludeCharts)
        Me.ribbonGroupReportsContent.Items.Add(Me.ribbonToggleButtonReportsShowExcel)
        Me.ribbonGroupReportsContent.Name = "ribbonGroupReportsContent"
        Me.ribbonGroupReportsContent.Text = "Content"
        '
        'ribbonComboBoxReportsDescription
        '
        Me.ribbonComboBoxReportsDescription.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList
        Me.ribbonComboBoxReportsDescription.Label = "Description"
        Me.ribbonComboBoxReportsDescription.Name = "ribbonComboBoxReportsDescription"
        '
        'ribbonToggleButtonReportsIncludeNotesInReport
        '
        Me.ribbonToggleButtonReportsIncludeNotesInReport.Name = "ribbonToggleButtonReportsIncludeNotesInReport"
        Me.ribbonToggleButtonReportsIncludeNotesInReport.Text = "Include notes"
        '
        'ribbonToggleButtonReportsIncludeCharts
        '
        Me.ribbonToggleButtonReportsIncludeCharts.Name = "ribbonToggleButtonReportsIncludeCharts"
        Me.ribbonToggleButtonReportsIncludeCharts.Text = "Include charts and legend"
        '
        'ribbonToggleButtonReportsShowExcel
        '
        Me.ribbonToggleButtonReportsShowExcel.Name = "ribbonToggleButtonReportsShowExcel"
        Me.ribbonToggleButtonReportsShowExcel.Text = "Show Excel"
        Me.ribbonToggleButtonReportsShowExcel.Visible = False
        '
        'ribbonGroupReportingShowValues
        '
        Me.ribbonGroupReportingShowValues.Items.Add(Me.ribbonToggleButtonReportingValuesPercent)
        Me.ribbonGroupReportingShowValues.Items.Add(Me.ribbonToggleButtonReportingValuesRating)
        Me.ribbonGroupReportingShowValues.Name = "ribbonGroupReportingShowValues"
        Me.ribbonGroupReportingShowValues.Text = "Show values"
        '
        'ribbonToggleButtonReportingValuesPercent
        '
        Me.ribbonToggleButtonReportingValuesPercent.Name = "ribbonToggleButtonReportingValuesPercent"
        Me.ribbonToggleButtonReportingValuesPercent.Text = "Percent"
        Me.ribbonToggleButtonReportingValuesPercent.ToggleGroupName = "ReportingValues"
        '
        'ribbonToggleButtonReportingValuesRating
        '
        Me.ribbonToggleButtonReportingValuesRating.Name = "ribbonToggleButtonReportingValuesRating"
        Me.ribbonToggleButtonReportingValuesRating.Text = "Rating"
        Me.ribbonToggleButtonReportingValuesRating.ToggleGroupName = "ReportingValues"
        '
        'ribbonGroupReportsSequence
        '
        Me.ribbonGroupReportsSequence.Items.Add(Me.ribbonToggleButtonReportsSequenceRefModel)
        Me.ribbonGroupReportsSequence.Items.Add(Me.ribbonToggleButtonReportsSequenceOwn)
        Me.ribbonGroupReportsSequence.Name = "ribbonGroupReportsSequence"
        Me.ribbonGroupReportsSequence.Text = "Sequence"
        '
        'ribbonToggleButtonReportsSequenceRefModel
        '
        Me.ribbonToggleButtonReportsSequenceRefModel.Name = "ribbonToggleButtonReportsSequenceRefModel"
        Me.ribbonToggleButtonReportsSequenceRefModel.Text = "Reference model"
        Me.ribbonToggleButtonReportsSequenceRefModel.ToggleGroupName = "ReportsSequence"
        '
        'ribbonToggleButtonReportsSequenceOwn
        '
        Me.ribbonToggleButtonReportsSequenceOwn.Name = "ribbonToggleButtonReportsSequenceOwn"
        Me.ribbonToggleButtonReportsSequenceOwn.Text = "Own sequence"
        Me.ribbonToggleButtonReportsSequenceOwn.ToggleGroupName = "ReportsSequence"
        '
        'ribbonGroupReportsOptions
        '
        Me.ribbonGroupReportsOptions.Items.Add(Me.ribbonToggleButtonReportsShowMSWord)
        Me.ribbonGroupReportsOptions.Items.Add(Me.ribbonToggleButtonReportsEnableMacros)
        Me.ribbonGroupReportsOptions.Items.Add(Me.ribbonToggleButtonReportsFormatNotes)
        Me.ribbonGroupReportsOptions.Items.Add(Me.ribbonButtonReportsCreateIdentifiers)
        Me.ribbonGroupReportsOptions.Name = "ribbonGroupReportsOptions"
        Me.ribbonGroupReportsOptions.Text = "Word"
        '
        'ribbonToggleButtonReportsShowMSWord
        '
        Me.ribbonToggleButtonReportsShowMSWord.Name = "ribbonToggleButtonReportsShowMSWord"
        Me.ribbonToggleButtonReportsShowMSWord.Text = "Show Word"
        '
        'ribbonToggleButtonReportsEnableMacros
        '
        Me.ribbonToggleButtonReportsEnableMacros.Name = "ribbonToggleButtonReportsEnableMacros"
        Me.ribbonToggleButtonReportsEnableMacros.Text = "Enable macros"
        '
        'ribbonToggleButtonReportsFormatNotes
        '
        Me.ribbonToggleButtonReportsFormatNotes.Name = "ribbonToggleButtonReportsFormatNotes"
        Me.ribbonToggleButtonReportsFormatNotes.Text = "Format notes as user value"
        '
        'ribbonButtonReportsCreateIdentifiers
        '
        Me.ribbonButtonReportsCreateIdentifiers.Name = "ribbonButtonReportsCreateIdentifiers"
        Me.ribbonButtonReportsCreateIdentifiers.Text = "Create identifiers"
        '
        'StatusStrip
        '
        Me.StatusStrip.LeftPaneItems.Add(Me.StatusBarLabel)
        Me.StatusStrip.LeftPaneItems.Add(Me.StatusBarProgress)
        Me.StatusStrip.LeftPaneItems.Add(Me.StatusBarLabelOptional)
        Me.StatusStrip.Location = New System.Drawing.Point(0, 837)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.RightPaneItems.Add(Me.StatusLabelFillInSpellChecker)
        Me.StatusStrip.RightPaneItems.Add(Me.StatusLabelFillInSpellCheckerCurrentLanguageKey)
        Me.StatusStrip.RightPaneItems.Add(Me.StatusLabelAnalyzeFontSizeText)
        Me.StatusStrip.RightPaneItems.Add(Me.StatusLabelAnalyzeFontSize)
        Me.StatusStrip.RightPaneItems.Add(Me.StatusLabelAnalyzeCurrentChartId)
        Me.StatusStrip.Size = New System.Drawing.Size(1280, 23)
        '
        'StatusBarLabel
        '
        Me.StatusBarLabel.Name = "StatusBarLabel"
        '
        'StatusBarProgress
        '
        Me.StatusBarProgress.Name = "StatusBarProgress"
        Me.StatusBarProgress.Visible = False
        '
        'StatusBarLabelOptional
        '
        Me.StatusBarLabelOptional.Name = "StatusBarLabelOptional"
        '
        'StatusLabelFillInSpellChecker
        '
        Me.StatusLabelFillInSpellChecker.Name = "StatusLabelFillInSpellChecker"
        Me.StatusLabelFillInSpellChecker.Text = "Spelling language:"
        Me.StatusLabelFillInSpellChecker.Visible = False
        '
        'StatusLabelFillInSpellCheckerCurrentLanguageKey
        '
        Me.StatusLabelFillInSpellCheckerCurrentLanguageKey.Name = "StatusLabelFillInSpellCheckerCurrentLanguageKey"
        Me.StatusLabelFillInSpellCheckerCurrentLanguageKey.Visible = False
        '
        'StatusLabelAnalyzeFontSizeText
        '
        Me.StatusLabelAnalyzeFontSizeText.Name = "StatusLabelAnalyzeFontSizeText"
        Me.StatusLabelAnalyzeFontSizeText.Text = "Font size:"
        Me.StatusLabelAnalyzeFontSizeText.Visible = False
        '
        'StatusLabelAnalyzeFontSize
        '
        Me.StatusLabelAnalyzeFontSize.Name = "StatusLabelAnalyzeFontSize"
        Me.StatusLabelAnalyzeFontSize.Visible = False
        '
        'StatusLabelAnalyzeCurrentChartId
        '
        Me.StatusLabelAnalyzeCurrentChartId.Name = "StatusLabelAnalyzeCurrentChartId"
        Me.StatusLabelAnalyzeCurrentChartId.ToolTip = "Click to copy the chart id"
        Me.StatusLabelAnalyzeCurrentChartId.Visible = False
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.C1CommandDock1)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 175)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(1280, 662)
        Me.pnlMain.TabIndex = 1
        '
        'picBoxBackground
        '
        Me.picBoxBackground.BackColor = System.Drawing.Color.White
        Me.picBoxBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picBoxBackground.Location = New System.Drawing.Point(0, 175)
        Me.picBoxBackground.Name = "picBoxBackground"
        Me.picBoxBackground.Size = New System.Drawing.Size(1280, 662)
        Me.picBoxBackground.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picBoxBackground.TabIndex = 0
        Me.picBoxBackground.TabStop = False
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1DockingTab1)
        Me.C1CommandDock1.Dock = System.Windows.Forms.DockStyle.Right
        Me.C1CommandDock1.Location = New System.Drawing.Point(980, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(300, 662)
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPageboilerplates)
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPageRuleChecker)
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPageSearch)
        Me.C1DockingTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1DockingTab1.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.Size = New System.Drawing.Size(300, 662)
        Me.C1DockingTab1.TabIndex = 0
        '
        'C1DockingTabPageboilerplates
        '
        Me.C1DockingTabPageboilerplates.Name = "C1DockingTabPageboilerplates"
        Me.C1DockingTabPageboilerplates.Text = "Documents and boilerplates"
        '
        'C1DockingTabPageRuleChecker
        '
        Me.C1DockingTabPageRuleChecker.Controls.Add(Me.SplitContainer1)
        Me.C1DockingTabPageRuleChecker.Name = "C1DockingTabPageRuleChecker"
        Me.C1DockingTabPageRuleChecker.Text = "Rule checker"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.flexgridAllRules)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlRuleCheckerAllRulesHeader)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.flexgridRuleDetails)
        Me.SplitContainer1.Panel2.Controls.Add(Me.C1SuperLabel1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lbldetailedRule)
        Me.SplitContainer1.Size = New System.Drawing.Size(300, 630)
        Me.SplitContainer1.SplitterDistance = 380
        Me.SplitContainer1.TabIndex = 0
        '
        'flexgridAllRules
        '
        Me.flexgridAllRules.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flexgridAllRules.AllowEditing = False
        Me.flexgridAllRules.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.flexgridAllRules.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flexgridAllRules.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.flexgridAllRules.ColumnInfo = "3,0,0,0,0,55,Columns:0{Name:""ruleIcon"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Name:""ruleText"";}" & _
    Global.Microsoft.VisualBasic.ChrW(9) & "2{Name:""ruleStatus"";Visible:False;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.flexgridAllRules.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexgridAllRules.ExtendLastCol = True
        Me.flexgridAllRules.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.flexgridAllRules.Location = New System.Drawing.Point(0, 40)
        Me.flexgridAllRules.Name = "flexgridAllRules"
        Me.flexgridAllRules.Rows.Count = 0
        Me.flexgridAllRules.Rows.DefaultSize = 60
        Me.flexgridAllRules.Rows.Fixed = 0
        Me.flexgridAllRules.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.flexgridAllRules.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.flexgridAllRules.Size = New System.Drawing.Size(300, 340)
        Me.flexgridAllRules.TabIndex = 1
        '
        'pnlRuleCheckerAllRulesHeader
        '
        Me.pnlRuleCheckerAllRulesHeader.Controls.Add(Me.toolstripAllRules)
        Me.pnlRuleCheckerAllRulesHeader.Controls.Add(Me.btnRuleCheckerRefresh)
        Me.pnlRuleCheckerAllRulesHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRuleCheckerAllRulesHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlRuleCheckerAllRulesHeader.Name = "pnlRuleCheckerAllRulesHeader"
        Me.pnlRuleCheckerAllRulesHeader.Size = New System.Drawing.Size(300, 40)
        Me.pnlRuleCheckerAllRulesHeader.TabIndex = 0
        '
        'toolstripAllRules
        '
        Me.toolstripAllRules.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolstripAllRules.Location = New System.Drawing.Point(0, 0)
        Me.toolstripAllRules.Name = "toolstripAllRules"
        Me.toolstripAllRules.Size = New System.Drawing.Size(220, 40)
        Me.toolstripAllRules.TabIndex = 0
        '
        'btnRuleCheckerRefresh
        '
        Me.btnRuleCheckerRefresh.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRuleCheckerRefresh.Location = New System.Drawing.Point(220, 0)
        Me.btnRuleCheckerRefresh.Name = "btnRuleCheckerRefresh"
        Me.btnRuleCheckerRefresh.Size = New System.Drawing.Size(80, 40)
        Me.btnRuleCheckerRefresh.TabIndex = 1
        Me.btnRuleCheckerRefresh.Text = "Refresh"
        Me.btnRuleCheckerRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRuleCheckerRefresh.UseVisualStyleBackColor = True
        '
        'flexgridRuleDetails
        '
        Me.flexgridRuleDetails.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flexgridRuleDetails.AllowEditing = False
        Me.flexgridRuleDetails.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.flexgridRuleDetails.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flexgridRuleDetails.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.flexgridRuleDetails.ColumnInfo = "2,0,0,0,0,55,Columns:0{Name:""detailIcon"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Name:""detailText"";}" & _
    Global.Microsoft.VisualBasic.ChrW(9)
        Me.flexgridRuleDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexgridRuleDetails.ExtendLastCol = True
        Me.flexgridRuleDetails.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.flexgridRuleDetails.Location = New System.Drawing.Point(0, 20)
        Me.flexgridRuleDetails.Name = "flexgridRuleDetails"
        Me.flexgridRuleDetails.Rows.Count = 0
        Me.flexgridRuleDetails.Rows.DefaultSize = 60
        Me.flexgridRuleDetails.Rows.Fixed = 0
        Me.flexgridRuleDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.flexgridRuleDetails.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.CellRange
        Me.flexgridRuleDetails.Size = New System.Drawing.Size(300, 226)
        Me.flexgridRuleDetails.TabIndex = 1
        '
        'C1SuperLabel1
        '
        Me.C1SuperLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1SuperLabel1.Location = New System.Drawing.Point(0, 20)
        Me.C1SuperLabel1.Name = "C1SuperLabel1"
        Me.C1SuperLabel1.Size = New System.Drawing.Size(300, 20)
        Me.C1SuperLabel1.Visible = False
        '
        'lbldetailedRule
        '
        Me.lbldetailedRule.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbldetailedRule.Location = New System.Drawing.Point(0, 0)
        Me.lbldetailedRule.Name = "lbldetailedRule"
        Me.lbldetailedRule.Size = New System.Drawing.Size(300, 20)
        Me.lbldetailedRule.TabIndex = 0
        Me.lbldetailedRule.Text = "Rule details"
        Me.lbldetailedRule.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'C1DockingTabPageSearch
        '
        Me.C1DockingTabPageSearch.Controls.Add(Me.C1FlexGridFindings)
        Me.C1DockingTabPageSearch.Controls.Add(Me.SearchPanel)
        Me.C1DockingTabPageSearch.Name = "C1DockingTabPageSearch"
        Me.C1DockingTabPageSearch.TabVisible = False
        Me.C1DockingTabPageSearch.Text = "Search"
        '
        'C1FlexGridFindings
        '
        Me.C1FlexGridFindings.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.C1FlexGridFindings.AllowEditing = False
        Me.C1FlexGridFindings.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.C1FlexGridFindings.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.C1FlexGridFindings.ColumnInfo = "3,0,0,0,0,85,Columns:0{Width:90;Name:""matchLocation"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Name:""matchText"";}" & _
    Global.Microsoft.VisualBasic.ChrW(9) & "2{Name:""matchTarget"";Visible:False;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.C1FlexGridFindings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1FlexGridFindings.ExtendLastCol = True
        Me.C1FlexGridFindings.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FlexGridFindings.Location = New System.Drawing.Point(0, 110)
        Me.C1FlexGridFindings.Name = "C1FlexGridFindings"
        Me.C1FlexGridFindings.Rows.Count = 0
        Me.C1FlexGridFindings.Rows.DefaultSize = 20
        Me.C1FlexGridFindings.Rows.Fixed = 0
        Me.C1FlexGridFindings.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.C1FlexGridFindings.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.C1FlexGridFindings.Size = New System.Drawing.Size(300, 520)
        Me.C1FlexGridFindings.TabIndex = 1
        '
        'SearchPanel
        '
        Me.SearchPanel.Controls.Add(Me.SearchInfoLabel)
        Me.SearchPanel.Controls.Add(Me.CheckBoxDocList)
        Me.SearchPanel.Controls.Add(Me.CheckBoxNotes)
        Me.SearchPanel.Controls.Add(Me.CheckBoxPAM)
        Me.SearchPanel.Controls.Add(Me.RadioButtonAllProcesses)
        Me.SearchPanel.Controls.Add(Me.RadioButtonThisProcess)
        Me.SearchPanel.Controls.Add(Me.PanelSearchBar)
        Me.SearchPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SearchPanel.Location = New System.Drawing.Point(0, 0)
        Me.SearchPanel.Name = "SearchPanel"
        Me.SearchPanel.Size = New System.Drawing.Size(300, 110)
        Me.SearchPanel.TabIndex = 0
        '
        'PanelSearchBar
        '
        Me.PanelSearchBar.Controls.Add(Me.SearchBox)
        Me.PanelSearchBar.Controls.Add(Me.btnSearch)
        Me.PanelSearchBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSearchBar.Location = New System.Drawing.Point(0, 0)
        Me.PanelSearchBar.Name = "PanelSearchBar"
        Me.PanelSearchBar.Padding = New System.Windows.Forms.Padding(3)
        Me.PanelSearchBar.Size = New System.Drawing.Size(300, 30)
        Me.PanelSearchBar.TabIndex = 0
        '
        'SearchBox
        '
        Me.SearchBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SearchBox.FormattingEnabled = True
        Me.SearchBox.Location = New System.Drawing.Point(3, 3)
        Me.SearchBox.Name = "SearchBox"
        Me.SearchBox.Size = New System.Drawing.Size(219, 21)
        Me.SearchBox.TabIndex = 0
        Me.SearchBox.Text = "Insert search term..."
        '
        'btnSearch
        '
        Me.btnSearch.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSearch.Location = New System.Drawing.Point(222, 3)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 24)
        Me.btnSearch.TabIndex = 1
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'RadioButtonThisProcess
        '
        Me.RadioButtonThisProcess.AutoSize = True
        Me.RadioButtonThisProcess.Location = New System.Drawing.Point(6, 35)
        Me.RadioButtonThisProcess.Name = "RadioButtonThisProcess"
        Me.RadioButtonThisProcess.Size = New System.Drawing.Size(85, 17)
        Me.RadioButtonThisProcess.TabIndex = 1
        Me.RadioButtonThisProcess.Text = "This process"
        Me.RadioButtonThisProcess.UseVisualStyleBackColor = True
        '
        'RadioButtonAllProcesses
        '
        Me.RadioButtonAllProcesses.AutoSize = True
        Me.RadioButtonAllProcesses.Location = New System.Drawing.Point(120, 35)
        Me.RadioButtonAllProcesses.Name = "RadioButtonAllProcesses"
        Me.RadioButtonAllProcesses.Size = New System.Drawing.Size(87, 17)
        Me.RadioButtonAllProcesses.TabIndex = 2
        Me.RadioButtonAllProcesses.Text = "All processes"
        Me.RadioButtonAllProcesses.UseVisualStyleBackColor = True
        '
        'CheckBoxPAM
        '
        Me.CheckBoxPAM.AutoSize = True
        Me.CheckBoxPAM.Location = New System.Drawing.Point(6, 60)
        Me.CheckBoxPAM.Name = "CheckBoxPAM"
        Me.CheckBoxPAM.Size = New System.Drawing.Size(50, 17)
        Me.CheckBoxPAM.TabIndex = 3
        Me.CheckBoxPAM.Text = "PAM"
        Me.CheckBoxPAM.UseVisualStyleBackColor = True
        '
        'CheckBoxNotes
        '
        Me.CheckBoxNotes.AutoSize = True
        Me.CheckBoxNotes.Location = New System.Drawing.Point(80, 60)
        Me.CheckBoxNotes.Name = "CheckBoxNotes"
        Me.CheckBoxNotes.Size = New System.Drawing.Size(54, 17)
        Me.CheckBoxNotes.TabIndex = 4
        Me.CheckBoxNotes.Text = "Notes"
        Me.CheckBoxNotes.UseVisualStyleBackColor = True
        '
        'CheckBoxDocList
        '
        Me.CheckBoxDocList.AutoSize = True
        Me.CheckBoxDocList.Location = New System.Drawing.Point(160, 60)
        Me.CheckBoxDocList.Name = "CheckBoxDocList"
        Me.CheckBoxDocList.Size = New System.Drawing.Size(90, 17)
        Me.CheckBoxDocList.TabIndex = 5
        Me.CheckBoxDocList.Text = "Document list"
        Me.CheckBoxDocList.UseVisualStyleBackColor = True
        '
        'SearchInfoLabel
        '
        Me.SearchInfoLabel.AutoSize = True
        Me.SearchInfoLabel.Location = New System.Drawing.Point(6, 87)
        Me.SearchInfoLabel.Name = "SearchInfoLabel"
        Me.SearchInfoLabel.Size = New System.Drawing.Size(0, 13)
        Me.SearchInfoLabel.TabIndex = 6
        '
        'ToolStripQuestTool
        '
        Me.ToolStripQuestTool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripQuestTool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton5, Me.ToolStripButtonSuggestedRating})
        Me.ToolStripQuestTool.Location = New System.Drawing.Point(0, 150)
        Me.ToolStripQuestTool.Name = "ToolStripQuestTool"
        Me.ToolStripQuestTool.Size = New System.Drawing.Size(1280, 25)
        Me.ToolStripQuestTool.TabIndex = 2
        '
        'ToolStripDropDownButton5
        '
        Me.ToolStripDropDownButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.ToolStripDropDownButton5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DescDisplayToolStripMenuItem, Me.NotesDisplayToolStripMenuItem})
        Me.ToolStripDropDownButton5.Name = "ToolStripDropDownButton5"
        Me.ToolStripDropDownButton5.Size = New System.Drawing.Size(60, 22)
        Me.ToolStripDropDownButton5.Text = "Display"
        '
        'DescDisplayToolStripMenuItem
        '
        Me.DescDisplayToolStripMenuItem.Name = "DescDisplayToolStripMenuItem"
        Me.DescDisplayToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DescDisplayToolStripMenuItem.Text = "Description"
        '
        'NotesDisplayToolStripMenuItem
        '
        Me.NotesDisplayToolStripMenuItem.Name = "NotesDisplayToolStripMenuItem"
        Me.NotesDisplayToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.NotesDisplayToolStripMenuItem.Text = "Notes"
        '
        'ToolStripButtonSuggestedRating
        '
        Me.ToolStripButtonSuggestedRating.Name = "ToolStripButtonSuggestedRating"
        Me.ToolStripButtonSuggestedRating.Size = New System.Drawing.Size(110, 22)
        Me.ToolStripButtonSuggestedRating.Text = "Suggested rating"
        Me.ToolStripButtonSuggestedRating.Visible = False
        '
        'miniToolStrip
        '
        Me.miniToolStrip.AutoSize = False
        Me.miniToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.miniToolStrip.Name = "miniToolStrip"
        Me.miniToolStrip.Size = New System.Drawing.Size(100, 25)
        Me.miniToolStrip.TabIndex = 0
        Me.miniToolStrip.Visible = False
        '
        'btnCancelReport
        '
        Me.btnCancelReport.Location = New System.Drawing.Point(10, 200)
        Me.btnCancelReport.Name = "btnCancelReport"
        Me.btnCancelReport.Size = New System.Drawing.Size(150, 40)
        Me.btnCancelReport.TabIndex = 3
        Me.btnCancelReport.Text = "Cancel report"
        Me.btnCancelReport.UseVisualStyleBackColor = True
        Me.btnCancelReport.Visible = False
        '
        'pnlTeest
        '
        Me.pnlTeest.Controls.Add(Me.btnTest)
        Me.pnlTeest.Controls.Add(Me.btnTest2)
        Me.pnlTeest.Controls.Add(Me.MbColorPickerButton1)
        Me.pnlTeest.Location = New System.Drawing.Point(10, 250)
        Me.pnlTeest.Name = "pnlTeest"
        Me.pnlTeest.Size = New System.Drawing.Size(260, 35)
        Me.pnlTeest.TabIndex = 4
        Me.pnlTeest.Visible = False
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(5, 5)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(75, 25)
        Me.btnTest.TabIndex = 0
        Me.btnTest.Text = "Test"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'btnTest2
        '
        Me.btnTest2.Location = New System.Drawing.Point(90, 5)
        Me.btnTest2.Name = "btnTest2"
        Me.btnTest2.Size = New System.Drawing.Size(75, 25)
        Me.btnTest2.TabIndex = 1
        Me.btnTest2.Text = "Test 2"
        Me.btnTest2.UseVisualStyleBackColor = True
        '
        'MbColorPickerButton1
        '
        Me.MbColorPickerButton1.Location = New System.Drawing.Point(175, 5)
        Me.MbColorPickerButton1.Name = "MbColorPickerButton1"
        Me.MbColorPickerButton1.Size = New System.Drawing.Size(75, 25)
        Me.MbColorPickerButton1.TabIndex = 2
        '
        'pnlTmpContainer
        '
        Me.pnlTmpContainer.Location = New System.Drawing.Point(10, 300)
        Me.pnlTmpContainer.Name = "pnlTmpContainer"
        Me.pnlTmpContainer.Size = New System.Drawing.Size(100, 50)
        Me.pnlTmpContainer.TabIndex = 5
        Me.pnlTmpContainer.Visible = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AsdfToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(100, 26)
        '
        'AsdfToolStripMenuItem
        '
        Me.AsdfToolStripMenuItem.Name = "AsdfToolStripMenuItem"
        Me.AsdfToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.AsdfToolStripMenuItem.Text = "asdf"
        '
        'TimerHidePicInfoNotesPane
        '
        Me.TimerHidePicInfoNotesPane.Interval = 5000
        '
        'TimerHidePicPrepare
        '
        Me.TimerHidePicPrepare.Interval = 5000
        '
        'TimerBackUp
        '
        Me.TimerBackUp.Interval = 300000
        '
        'FBDHtmlReports
        '
        Me.FBDHtmlReports.Description = "Folder for the HTML report"
        '
        'MainWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1280, 860)
        Me.Controls.Add(Me.picBoxBackground)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.btnCancelReport)
        Me.Controls.Add(Me.pnlTeest)
        Me.Controls.Add(Me.pnlTmpContainer)
        Me.Controls.Add(Me.ToolStripQuestTool)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ribbonMain)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "MainWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "QuestTool"
        CType(Me.ribbonMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusStrip, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        CType(Me.picBoxBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.C1DockingTab1.ResumeLayout(False)
        Me.C1DockingTabPageRuleChecker.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.flexgridAllRules, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRuleCheckerAllRulesHeader.ResumeLayout(False)
        CType(Me.flexgridRuleDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPageSearch.ResumeLayout(False)
        CType(Me.C1FlexGridFindings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SearchPanel.ResumeLayout(False)
        Me.SearchPanel.PerformLayout()
        Me.PanelSearchBar.ResumeLayout(False)
        Me.ToolStripQuestTool.ResumeLayout(False)
        Me.ToolStripQuestTool.PerformLayout()
        Me.pnlTeest.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents HlpProviderMainWindow As System.Windows.Forms.HelpProvider
    Friend WithEvents ribbonMain As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents ribbonApplicationMenu As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents ribbonButtonOpen As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonSave As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonConfigToolbar As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents ribbonTabStep1 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents ribbonGroupPrepareOptions As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents StatusStrip As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents ribbonButtonExit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonMenuNewList As C1.Win.C1Ribbon.RibbonMenu
    Friend WithEvents picBoxBackground As System.Windows.Forms.PictureBox
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents ribbonTabStep2 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents ribbonGroupOptions As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonTabStep3 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents ribbonGroupAnalyzeNavigation As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonTabStep4 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents ribbonGroupReportsContent As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents miniToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripQuestTool As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton5 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents DescDisplayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotesDisplayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AsdfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnCancelReport As System.Windows.Forms.Button
    Friend WithEvents TimerHidePicInfoNotesPane As Timer
    Friend WithEvents TimerHidePicPrepare As Timer
    Friend WithEvents TimerBackUp As Timer
    Friend WithEvents C1Spell1 As C1.Win.C1SpellChecker.C1SpellChecker
    Friend WithEvents toolTipProviderForAnalyze As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents HelpProvider1 As HelpProvider
    Friend WithEvents FBDHtmlReports As FolderBrowserDialog
    Friend WithEvents StatusBarProgress As C1.Win.C1Ribbon.RibbonProgressBar
    Friend WithEvents StatusBarLabel As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents StatusBarLabelOptional As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents StatusLabelAnalyzeFontSize As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents StatusLabelAnalyzeCurrentChartId As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents StatusLabelAnalyzeFontSizeText As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents StatusLabelFillInSpellChecker As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents StatusLabelFillInSpellCheckerCurrentLanguageKey As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents ribbonButtonNew As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonSaveAs As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonSaveAsSpecial As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents ribbonButtonClose As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator3 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents ribbonButtonOpenDemoFile As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonListItemHeader As C1.Win.C1Ribbon.RibbonListItem
    Friend WithEvents ribbonLabelRecentFiles As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents ribbonListItemHeaderLine As C1.Win.C1Ribbon.RibbonListItem
    Friend WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents ribbonGroupPrepareRatingCalculation As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonToggleButtonPrepareDirectRating As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonPrepareRatingSuggestion As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonGroupPrepareAssessmentNotes As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonGroupPrepareRatingType As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonToggleButtonPrepareStepcaleRating As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonPrepareCheckboxRating As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonGroupPrepareSort As C1.Win.C1Ribbon.RibbonGroup
End Class
