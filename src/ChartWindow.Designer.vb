<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChartWindow
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChartWindow))
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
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
        Me.ribbonGroupCloseFullScreen = New C1.Win.C1Ribbon.RibbonGroup()
        Me.ribbonButtonCloseFullScreen = New C1.Win.C1Ribbon.RibbonButton()
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me.StatusLabelFontSizeText = New C1.Win.C1Ribbon.RibbonLabel()
        Me.StatusLabelFontSize = New C1.Win.C1Ribbon.RibbonLabel()
        Me.StatusLabelCurrentChartId = New C1.Win.C1Ribbon.RibbonLabel()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.ChartingComponent = New C1.Win.C1Chart.C1Chart()
        Me.HlpProviderChartsFullscreen = New System.Windows.Forms.HelpProvider()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.ChartingComponent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Ribbon1
        '
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.HlpProviderChartsFullscreen.SetShowHelp(Me.C1Ribbon1, CType(resources.GetObject("C1Ribbon1.ShowHelp"), Boolean))
        Me.C1Ribbon1.Size = New System.Drawing.Size(773, 149)
        Me.C1Ribbon1.Tabs.Add(Me.ribbonTabStep3)
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        Me.RibbonApplicationMenu1.Visible = False
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        '
        'RibbonQat1
        '
        Me.RibbonQat1.Name = "RibbonQat1"
        Me.RibbonQat1.Visible = False
        '
        'ribbonTabStep3
        '
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeNavigation)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeShowValues)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeOrientation)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeAppearance)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeFontSize)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupAnalyzeOptions)
        Me.ribbonTabStep3.Groups.Add(Me.ribbonGroupCloseFullScreen)
        Me.ribbonTabStep3.Name = "ribbonTabStep3"
        resources.ApplyResources(Me.ribbonTabStep3, "ribbonTabStep3")
        '
        'ribbonGroupAnalyzeNavigation
        '
        Me.ribbonGroupAnalyzeNavigation.Items.Add(Me.ribbonButtonAnalyzeNavFirst)
        Me.ribbonGroupAnalyzeNavigation.Items.Add(Me.ribbonButtonAnalyzeNavBack)
        Me.ribbonGroupAnalyzeNavigation.Items.Add(Me.ribbonButtonAnalyzeNavNext)
        Me.ribbonGroupAnalyzeNavigation.Items.Add(Me.ribbonButtonAnalyzeNavLast)
        Me.ribbonGroupAnalyzeNavigation.Name = "ribbonGroupAnalyzeNavigation"
        resources.ApplyResources(Me.ribbonGroupAnalyzeNavigation, "ribbonGroupAnalyzeNavigation")
        '
        'ribbonButtonAnalyzeNavFirst
        '
        Me.ribbonButtonAnalyzeNavFirst.LargeImage = CType(resources.GetObject("ribbonButtonAnalyzeNavFirst.LargeImage"), System.Drawing.Image)
        Me.ribbonButtonAnalyzeNavFirst.Name = "ribbonButtonAnalyzeNavFirst"
        Me.ribbonButtonAnalyzeNavFirst.SmallImage = CType(resources.GetObject("ribbonButtonAnalyzeNavFirst.SmallImage"), System.Drawing.Image)
        Me.ribbonButtonAnalyzeNavFirst.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        resources.ApplyResources(Me.ribbonButtonAnalyzeNavFirst, "ribbonButtonAnalyzeNavFirst")
        Me.ribbonButtonAnalyzeNavFirst.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonButtonAnalyzeNavBack
        '
        Me.ribbonButtonAnalyzeNavBack.LargeImage = CType(resources.GetObject("ribbonButtonAnalyzeNavBack.LargeImage"), System.Drawing.Image)
        Me.ribbonButtonAnalyzeNavBack.Name = "ribbonButtonAnalyzeNavBack"
        resources.ApplyResources(Me.ribbonButtonAnalyzeNavBack, "ribbonButtonAnalyzeNavBack")
        Me.ribbonButtonAnalyzeNavBack.SmallImage = CType(resources.GetObject("ribbonButtonAnalyzeNavBack.SmallImage"), System.Drawing.Image)
        Me.ribbonButtonAnalyzeNavBack.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        Me.ribbonButtonAnalyzeNavBack.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonButtonAnalyzeNavNext
        '
        Me.ribbonButtonAnalyzeNavNext.LargeImage = CType(resources.GetObject("ribbonButtonAnalyzeNavNext.LargeImage"), System.Drawing.Image)
        Me.ribbonButtonAnalyzeNavNext.Name = "ribbonButtonAnalyzeNavNext"
        resources.ApplyResources(Me.ribbonButtonAnalyzeNavNext, "ribbonButtonAnalyzeNavNext")
        Me.ribbonButtonAnalyzeNavNext.SmallImage = CType(resources.GetObject("ribbonButtonAnalyzeNavNext.SmallImage"), System.Drawing.Image)
        Me.ribbonButtonAnalyzeNavNext.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        Me.ribbonButtonAnalyzeNavNext.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonButtonAnalyzeNavLast
        '
        Me.ribbonButtonAnalyzeNavLast.LargeImage = CType(resources.GetObject("ribbonButtonAnalyzeNavLast.LargeImage"), System.Drawing.Image)
        Me.ribbonButtonAnalyzeNavLast.Name = "ribbonButtonAnalyzeNavLast"
        Me.ribbonButtonAnalyzeNavLast.SmallImage = CType(resources.GetObject("ribbonButtonAnalyzeNavLast.SmallImage"), System.Drawing.Image)
        Me.ribbonButtonAnalyzeNavLast.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        resources.ApplyResources(Me.ribbonButtonAnalyzeNavLast, "ribbonButtonAnalyzeNavLast")
        Me.ribbonButtonAnalyzeNavLast.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'ribbonGroupAnalyzeShowValues
        '
        Me.ribbonGroupAnalyzeShowValues.Items.Add(Me.ribbonToggleButtonAnalyzeValuesPercent)
        Me.ribbonGroupAnalyzeShowValues.Items.Add(Me.ribbonToggleButtonAnalyzeValuesRating)
        Me.ribbonGroupAnalyzeShowValues.Name = "ribbonGroupAnalyzeShowValues"
        resources.ApplyResources(Me.ribbonGroupAnalyzeShowValues, "ribbonGroupAnalyzeShowValues")
        '
        'ribbonToggleButtonAnalyzeValuesPercent
        '
        Me.ribbonToggleButtonAnalyzeValuesPercent.Name = "ribbonToggleButtonAnalyzeValuesPercent"
        Me.ribbonToggleButtonAnalyzeValuesPercent.SmallImage = CType(resources.GetObject("ribbonToggleButtonAnalyzeValuesPercent.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonToggleButtonAnalyzeValuesPercent, "ribbonToggleButtonAnalyzeValuesPercent")
        Me.ribbonToggleButtonAnalyzeValuesPercent.ToggleGroupName = "Values"
        '
        'ribbonToggleButtonAnalyzeValuesRating
        '
        Me.ribbonToggleButtonAnalyzeValuesRating.Name = "ribbonToggleButtonAnalyzeValuesRating"
        Me.ribbonToggleButtonAnalyzeValuesRating.SmallImage = CType(resources.GetObject("ribbonToggleButtonAnalyzeValuesRating.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonToggleButtonAnalyzeValuesRating, "ribbonToggleButtonAnalyzeValuesRating")
        Me.ribbonToggleButtonAnalyzeValuesRating.ToggleGroupName = "Values"
        '
        'ribbonGroupAnalyzeOrientation
        '
        Me.ribbonGroupAnalyzeOrientation.Items.Add(Me.ribbonToggleButtonAnalyzeHorizontal)
        Me.ribbonGroupAnalyzeOrientation.Items.Add(Me.ribbonToggleButtonAnalyzeVertical)
        Me.ribbonGroupAnalyzeOrientation.Name = "ribbonGroupAnalyzeOrientation"
        resources.ApplyResources(Me.ribbonGroupAnalyzeOrientation, "ribbonGroupAnalyzeOrientation")
        '
        'ribbonToggleButtonAnalyzeHorizontal
        '
        Me.ribbonToggleButtonAnalyzeHorizontal.Name = "ribbonToggleButtonAnalyzeHorizontal"
        Me.ribbonToggleButtonAnalyzeHorizontal.SmallImage = CType(resources.GetObject("ribbonToggleButtonAnalyzeHorizontal.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonToggleButtonAnalyzeHorizontal, "ribbonToggleButtonAnalyzeHorizontal")
        Me.ribbonToggleButtonAnalyzeHorizontal.ToggleGroupName = "ChartOrientation"
        '
        'ribbonToggleButtonAnalyzeVertical
        '
        Me.ribbonToggleButtonAnalyzeVertical.Name = "ribbonToggleButtonAnalyzeVertical"
        Me.ribbonToggleButtonAnalyzeVertical.SmallImage = CType(resources.GetObject("ribbonToggleButtonAnalyzeVertical.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonToggleButtonAnalyzeVertical, "ribbonToggleButtonAnalyzeVertical")
        Me.ribbonToggleButtonAnalyzeVertical.ToggleGroupName = "ChartOrientation"
        '
        'ribbonGroupAnalyzeAppearance
        '
        Me.ribbonGroupAnalyzeAppearance.Items.Add(Me.ribbonComboBoxAnalyzeWhatToShow)
        Me.ribbonGroupAnalyzeAppearance.Items.Add(Me.RibbonToolBar1)
        Me.ribbonGroupAnalyzeAppearance.Name = "ribbonGroupAnalyzeAppearance"
        resources.ApplyResources(Me.ribbonGroupAnalyzeAppearance, "ribbonGroupAnalyzeAppearance")
        '
        'ribbonComboBoxAnalyzeWhatToShow
        '
        Me.ribbonComboBoxAnalyzeWhatToShow.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList
        Me.ribbonComboBoxAnalyzeWhatToShow.MaxDropDownItems = 3
        Me.ribbonComboBoxAnalyzeWhatToShow.Name = "ribbonComboBoxAnalyzeWhatToShow"
        resources.ApplyResources(Me.ribbonComboBoxAnalyzeWhatToShow, "ribbonComboBoxAnalyzeWhatToShow")
        '
        'RibbonToolBar1
        '
        Me.RibbonToolBar1.Items.Add(Me.RibbonSeparator51)
        Me.RibbonToolBar1.Items.Add(Me.ribbonToggleButtonAnalyzeShow3D)
        Me.RibbonToolBar1.Items.Add(Me.RibbonSeparator5)
        Me.RibbonToolBar1.Items.Add(Me.ribbonToggleButtonAnalyzeShowFilled)
        resources.ApplyResources(Me.RibbonToolBar1, "RibbonToolBar1")
        Me.RibbonToolBar1.Name = "RibbonToolBar1"
        '
        'RibbonSeparator51
        '
        Me.RibbonSeparator51.Name = "RibbonSeparator51"
        '
        'ribbonToggleButtonAnalyzeShow3D
        '
        Me.ribbonToggleButtonAnalyzeShow3D.Name = "ribbonToggleButtonAnalyzeShow3D"
        Me.ribbonToggleButtonAnalyzeShow3D.SmallImage = CType(resources.GetObject("ribbonToggleButtonAnalyzeShow3D.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonToggleButtonAnalyzeShow3D, "ribbonToggleButtonAnalyzeShow3D")
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'ribbonToggleButtonAnalyzeShowFilled
        '
        Me.ribbonToggleButtonAnalyzeShowFilled.Name = "ribbonToggleButtonAnalyzeShowFilled"
        Me.ribbonToggleButtonAnalyzeShowFilled.SmallImage = CType(resources.GetObject("ribbonToggleButtonAnalyzeShowFilled.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonToggleButtonAnalyzeShowFilled, "ribbonToggleButtonAnalyzeShowFilled")
        '
        'ribbonGroupAnalyzeFontSize
        '
        Me.ribbonGroupAnalyzeFontSize.Items.Add(Me.ribbonButtonAnalyzeFontBigger)
        Me.ribbonGroupAnalyzeFontSize.Items.Add(Me.ribbonButtonAnalyzeFontSmaller)
        Me.ribbonGroupAnalyzeFontSize.Name = "ribbonGroupAnalyzeFontSize"
        resources.ApplyResources(Me.ribbonGroupAnalyzeFontSize, "ribbonGroupAnalyzeFontSize")
        '
        'ribbonButtonAnalyzeFontBigger
        '
        Me.ribbonButtonAnalyzeFontBigger.Name = "ribbonButtonAnalyzeFontBigger"
        Me.ribbonButtonAnalyzeFontBigger.SmallImage = CType(resources.GetObject("ribbonButtonAnalyzeFontBigger.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonButtonAnalyzeFontBigger, "ribbonButtonAnalyzeFontBigger")
        '
        'ribbonButtonAnalyzeFontSmaller
        '
        Me.ribbonButtonAnalyzeFontSmaller.Name = "ribbonButtonAnalyzeFontSmaller"
        Me.ribbonButtonAnalyzeFontSmaller.SmallImage = CType(resources.GetObject("ribbonButtonAnalyzeFontSmaller.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonButtonAnalyzeFontSmaller, "ribbonButtonAnalyzeFontSmaller")
        '
        'ribbonGroupAnalyzeOptions
        '
        Me.ribbonGroupAnalyzeOptions.Items.Add(Me.ribbonButtonAnalyzeCopyToClipboard)
        Me.ribbonGroupAnalyzeOptions.Items.Add(Me.ribbonToggleButtonUseAliasAsHeader)
        Me.ribbonGroupAnalyzeOptions.Name = "ribbonGroupAnalyzeOptions"
        resources.ApplyResources(Me.ribbonGroupAnalyzeOptions, "ribbonGroupAnalyzeOptions")
        '
        'ribbonButtonAnalyzeCopyToClipboard
        '
        Me.ribbonButtonAnalyzeCopyToClipboard.Name = "ribbonButtonAnalyzeCopyToClipboard"
        Me.ribbonButtonAnalyzeCopyToClipboard.SmallImage = CType(resources.GetObject("ribbonButtonAnalyzeCopyToClipboard.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonButtonAnalyzeCopyToClipboard, "ribbonButtonAnalyzeCopyToClipboard")
        '
        'ribbonToggleButtonUseAliasAsHeader
        '
        Me.ribbonToggleButtonUseAliasAsHeader.Name = "ribbonToggleButtonUseAliasAsHeader"
        Me.ribbonToggleButtonUseAliasAsHeader.SmallImage = CType(resources.GetObject("ribbonToggleButtonUseAliasAsHeader.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.ribbonToggleButtonUseAliasAsHeader, "ribbonToggleButtonUseAliasAsHeader")
        '
        'ribbonGroupCloseFullScreen
        '
        Me.ribbonGroupCloseFullScreen.Items.Add(Me.ribbonButtonCloseFullScreen)
        Me.ribbonGroupCloseFullScreen.Name = "ribbonGroupCloseFullScreen"
        '
        'ribbonButtonCloseFullScreen
        '
        Me.ribbonButtonCloseFullScreen.LargeImage = CType(resources.GetObject("ribbonButtonCloseFullScreen.LargeImage"), System.Drawing.Image)
        Me.ribbonButtonCloseFullScreen.Name = "ribbonButtonCloseFullScreen"
        Me.ribbonButtonCloseFullScreen.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.LargeImageOnly
        resources.ApplyResources(Me.ribbonButtonCloseFullScreen, "ribbonButtonCloseFullScreen")
        Me.ribbonButtonCloseFullScreen.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.LeftPaneItems.Add(Me.StatusLabelFontSizeText)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.StatusLabelFontSize)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.StatusLabelCurrentChartId)
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 547)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.HlpProviderChartsFullscreen.SetShowHelp(Me.C1StatusBar1, CType(resources.GetObject("C1StatusBar1.ShowHelp"), Boolean))
        Me.C1StatusBar1.Size = New System.Drawing.Size(773, 23)
        '
        'StatusLabelFontSizeText
        '
        Me.StatusLabelFontSizeText.Name = "StatusLabelFontSizeText"
        resources.ApplyResources(Me.StatusLabelFontSizeText, "StatusLabelFontSizeText")
        '
        'StatusLabelFontSize
        '
        Me.StatusLabelFontSize.Name = "StatusLabelFontSize"
        '
        'StatusLabelCurrentChartId
        '
        Me.StatusLabelCurrentChartId.Name = "StatusLabelCurrentChartId"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.ChartingComponent)
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.Name = "pnlMain"
        Me.HlpProviderChartsFullscreen.SetShowHelp(Me.pnlMain, CType(resources.GetObject("pnlMain.ShowHelp"), Boolean))
        '
        'ChartingComponent
        '
        Me.ChartingComponent.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ChartingComponent, "ChartingComponent")
        Me.ChartingComponent.Name = "ChartingComponent"
        Me.ChartingComponent.PropBag = resources.GetString("ChartingComponent.PropBag")
        Me.HlpProviderChartsFullscreen.SetShowHelp(Me.ChartingComponent, CType(resources.GetObject("ChartingComponent.ShowHelp"), Boolean))
        '
        'ChartWindow
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Name = "ChartWindow"
        Me.HlpProviderChartsFullscreen.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.ShowIcon = False
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Custom
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        CType(Me.ChartingComponent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents C1Ribbon1 As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents C1StatusBar1 As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents ribbonTabStep3 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents ribbonGroupAnalyzeNavigation As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonButtonAnalyzeNavFirst As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonAnalyzeNavBack As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonAnalyzeNavNext As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonAnalyzeNavLast As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonGroupAnalyzeShowValues As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonToggleButtonAnalyzeValuesPercent As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonAnalyzeValuesRating As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonGroupAnalyzeOrientation As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonToggleButtonAnalyzeHorizontal As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonAnalyzeVertical As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonGroupAnalyzeAppearance As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonComboBoxAnalyzeWhatToShow As C1.Win.C1Ribbon.RibbonComboBox
    Friend WithEvents RibbonToolBar1 As C1.Win.C1Ribbon.RibbonToolBar
    Friend WithEvents RibbonSeparator51 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents ribbonToggleButtonAnalyzeShow3D As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents ribbonToggleButtonAnalyzeShowFilled As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonGroupAnalyzeFontSize As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonButtonAnalyzeFontBigger As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonAnalyzeFontSmaller As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonCloseFullScreen As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonGroupAnalyzeOptions As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonGroupCloseFullScreen As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonButtonAnalyzeCopyToClipboard As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents StatusLabelFontSizeText As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents StatusLabelFontSize As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents StatusLabelCurrentChartId As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents ChartingComponent As C1.Win.C1Chart.C1Chart
    Friend WithEvents HlpProviderChartsFullscreen As System.Windows.Forms.HelpProvider
    Friend WithEvents ribbonToggleButtonUseAliasAsHeader As C1.Win.C1Ribbon.RibbonToggleButton
End Class
