' Drives the main window's look and its preference-backed controls. It localises captions,
' restores window placement and ribbon toggles from assTool.UserSettings, applies colour schemes
' and grid renderers, scrolls the picture panes and rebuilds the views that depend on language.
' initializeGui runs the setup steps in a fixed order. Each toggle handler reads its ribbon
' button's Pressed state, then pushes it to the report classes, the settings object and
' ChangedUserSetting, so initialization sets Pressed first and then calls the handler.
' changeVisualStyle and languageChanged both reload the current fill-in and preview content,
' restore the chart row selection and refresh the PAM label through setPAM.
Imports Torrelio.QuestTool.UserControls
Imports System.IO
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.GuiParsing
Imports System.Reflection
Imports Torrelio.QuestTool.MainWindowDependent
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Assessment.GlobalSettings
Imports Torrelio.QuestTool.Assessment.Processes
Imports Torrelio.QuestTool.Assessment.Languages
Imports Torrelio.QuestTool.Reporting
Imports Torrelio.QuestTool.Rules
Imports C1.Win.C1FlexGrid
Imports Torrelio.QuestTool.SupportingResources.FlexGridRenderer
Imports Torrelio.QuestTool.TorrelioTextbox
Imports Torrelio.QuestTool.UserControls.Trees
Imports Torrelio.QuestTool.Assessment

Namespace MainWindowDependent
''' <summary>
''' State is limited to the operator, the window reference and the once-only colour flag declared at
''' the end of the class; everything else is read from or written to controls and shared
''' configuration objects.
''' </summary>
Public Class MainWindowGui


    ''' <summary>
    ''' Assigned once in the constructor. Most methods read assTool.UserSettings, assTool.Assessment
    ''' or the current processes from it without checking for Nothing, so the operator and its
    ''' UserSettings must exist before initializeGui runs.
    ''' </summary>
    Private assTool As IQuestToolOperator

    ''' <summary>
    ''' Only stores the operator and the window reference; no control is touched until initializeGui
    ''' or another method is called.
    ''' </summary>
    Sub New(ByRef assTool As IQuestToolOperator, mainWindow As MainWindow)
        Me.assTool = assTool
        _mainWindowRef = mainWindow
    End Sub

    ''' <summary>
    ''' Order matters. Texts and language come before images and style, and each ribbon toggle gets
    ''' Pressed from its stored setting before its handler runs, because the handlers read Pressed
    ''' and write it back. Example: WordIsVisible "True" presses the Word toggle, then
    ''' switchWordToVisible sets ReportWordApplication.WordShouldBeVisible to True and stores "True"
    ''' again.
    ''' </summary>
    Public Sub initializeGui()
        setMainWindowTexts()
        setToolName()
        setGuiLanguage()
        setBackgroundImage()

        ' The scheme is applied only when settings exist; changeVisualStyle also sets colours and
        ' bindings and, with an open assessment, rebuilds trees and sliders.
        If Not IsNothing(assTool) AndAlso Not IsNothing(assTool.UserSettings) Then
            changeVisualStyle(assTool.UserSettings.WindowVisualStyle)
        End If
        setWindowPosition()
        setProcessPurpose()

        With MainWindow.ribbonToggleButtonReportsShowMSWord
            ' Settings hold Booleans as the text written by ToString, such as "True". CBool
            ' accepts that text or a number, and throws on any other text, which stops
            ' initialization at this step.
            .Pressed = CBool(assTool.UserSettings.WordIsVisible)
        End With
        switchWordToVisible()
        With MainWindow.ribbonToggleButtonReportsEnableMacros
            .Pressed = CBool(assTool.UserSettings.EnableMacrosForWord)
        End With
        enableMacrosForWord()
        With MainWindow.ribbonToggleButtonReportsFormatNotes
            .Pressed = CBool(assTool.UserSettings.FormatNotesAsUserValue)
        End With

        wordFormatNotesAsUserValue()
        setInfoButtonInTool()
        setSuggestedButtonInTool()
        setIsDebugMode(False)
        ' The called changeToolBarAlignment compares with the stored text before writing, so
        ' restoring an unchanged alignment does not record a new setting.
        MainWindowModule.MainWindowGui.changeToolBarAlignment(CBool(assTool.UserSettings.NotesToolBarMenuAlignment))
        With MainWindow.ribbonToggleButtonReportsShowExcel
            .Pressed = CBool(assTool.UserSettings.ExcelIsVisible)
        End With
        switchExcelToVisible()
        setSearchButtons()
        ' Runs last, after all other setup steps, and captures the current legend height.
        rememberControlPositions()
    End Sub
    ''' <summary>
    ''' Copies the Analyze legend group box height into ControlItemConstants.GroupBoxLegendHeight so
    ''' other code can read it without reaching the control.
    ''' </summary>
    Public Sub rememberControlPositions()
        ControlItemConstants.GroupBoxLegendHeight = MainWindow.AnalyzeContent.grp_legend.Height
    End Sub
    ''' <summary>
    ''' Restores the search scope radio buttons and the search source check boxes. Each stored text
    ''' goes through CBool, so a missing or malformed value throws here.
    ''' </summary>
    Private Sub setSearchButtons()
        MainWindow.RadioButtonThisProcess.Checked = CBool(assTool.UserSettings.SearchThisProcess)
        MainWindow.RadioButtonAllProcesses.Checked = CBool(assTool.UserSettings.SearchAllProcesses)

        MainWindow.CheckBoxDocList.Checked = CBool(assTool.UserSettings.SearchDocList)
        MainWindow.CheckBoxPAM.Checked = CBool(assTool.UserSettings.SearchPAM)
        MainWindow.CheckBoxNotes.Checked = CBool(assTool.UserSettings.SearchNotes)
    End Sub
    ''' <summary>
    ''' Sets ribbon captions, labels and tooltips from My.Resources. Calling it again replaces the
    ''' texts with whatever the resources return at that moment.
    ''' </summary>
    Public Sub setMainWindowTexts()
        With MainWindow.ribbonComboBoxAnalyzeWhatToShow
            ' Emptying the combo first keeps repeated calls from appending three more items each
            ' time. The three items are added in fixed order, so item index 0–2 matches the
            ' resource number in its name.
            .Items.ClearAndDisposeItems()
            Dim item As New C1.Win.C1Ribbon.RibbonButton
            item.Text = My.Resources.mainWindowCmbWhatToShowItem0
            .Items.Add(item)
            Dim item1 As New C1.Win.C1Ribbon.RibbonButton
            item1.Text = My.Resources.mainWindowCmbWhatToShowItem1
            .Items.Add(item1)
            Dim item2 As New C1.Win.C1Ribbon.RibbonButton
            item2.Text = My.Resources.mainWindowCmbWhatToShowItem2
            .Items.Add(item2)
        End With
        MainWindow.ribbonGroupPrepareAssessmentNotes.Text = My.Resources.mainWindowLblNoteForAssessmentText
        MainWindow.PrepareContent.LblProcessesToAssess.Text = My.Resources.mainWindowLblProcessesToAssessText

        MainWindow.ribbonButtonFillinNavFirst.ToolTip = My.Resources.mainWindowMenuItemFirstText
        MainWindow.ribbonButtonFillinNavBack.ToolTip = My.Resources.mainWindowMenuItemPreviousText
        MainWindow.ribbonButtonFillinNavNext.ToolTip = My.Resources.mainWindowMenuItemNextText
        MainWindow.ribbonButtonFillinNavLast.ToolTip = My.Resources.mainWindowMenuItemLastText

        MainWindow.ribbonButtonNew.Text = My.Resources.mainWindowToolStripBtnNewText
        MainWindow.ribbonButtonNewForShortCut.Text = My.Resources.mainWindowToolStripBtnNewText
        MainWindow.ribbonMenuNewList.Text = My.Resources.mainWindowToolStripBtnNewText
        MainWindow.ribbonButtonOpen.Text = My.Resources.mainWindowToolStripBtnOpenText

        MainWindow.ribbonButtonSave.Text = My.Resources.mainWindowMenuItemSaveText
        MainWindow.ribbonButtonSaveAs.Text = My.Resources.mainWindowMenuItemSaveAsText
        MainWindow.ribbonButtonClose.Text = My.Resources.mainWindowMenuItemCloseText

        MainWindow.ribbonButtonPrepareResetOrder.ToolTip = My.Resources.mainWindowToolStripButtonPrepareResetToolTipText

        MainWindow.ribbonComboBoxPrepareAssessmentLanguage.Label = My.Resources.mainWindowToolStripBtnLanguageText
        MainWindow.ribbonComboBoxFillinAssessmentLanguage.Label = My.Resources.mainWindowToolStripBtnLanguageText

        ' One ToolTip component per refresh button, both showing the same refresh text; the
        ' components are local and not kept by this class.
        Dim toolTipWordTemplates As New ToolTip
        toolTipWordTemplates.SetToolTip(MainWindow.ReportsContent.btnRefreshWordTemplates, My.Resources.toolTipRefreshTemplates)
        Dim toolTipPowerPointTemplates As New ToolTip
        toolTipPowerPointTemplates.SetToolTip(MainWindow.ReportsContent.btnRefreshPowerPointTemplates, My.Resources.toolTipRefreshTemplates)

    End Sub

    ''' <summary>
    ''' Puts the purpose picture inside the purpose field at its top-left corner, 5 pixels narrower
    ''' than the field and equally tall, and docks the scroll bar on the field's right edge.
    ''' scrollPictureBox later moves the inner picture by changing its Top while the field stays
    ''' fixed.
    ''' </summary>
    Private Sub setProcessPurpose()
        MainWindow.FillinContent.PicProcessPurpose.Parent = MainWindow.FillinContent.PicPurposeField
        MainWindow.FillinContent.PicProcessPurpose.Location = New Point(0, 0)
        MainWindow.FillinContent.PicProcessPurpose.Width = MainWindow.FillinContent.PicPurposeField.Width - 5
        MainWindow.FillinContent.PicProcessPurpose.Height = MainWindow.FillinContent.PicPurposeField.Height

        MainWindow.FillinContent.ScrollBarPurposeField.Parent = MainWindow.FillinContent.PicPurposeField
        MainWindow.FillinContent.ScrollBarPurposeField.Dock = DockStyle.Right
    End Sub
    ''' <summary>
    ''' Uses the assembly title as the caption; when the title is empty it uses the assembly name
    ''' without extension instead. setToolnameInWindow builds a different caption and overwrites
    ''' this one whenever it is called.
    ''' </summary>
    Private Sub setToolName()
        Dim myTitle = ""
        If Not My.Application.Info.Title = "" Then
            myTitle &= My.Application.Info.Title

        Else
            myTitle &= System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)

        End If

        MainWindow.Text = myTitle
    End Sub

    ''' <summary>
    ''' Builds "file - tool", adding an asterisk when asked, and appends the demo text for demo
    ''' activations. Example: "plan.xml" with showAsterisk True gives "plan.xml * - " followed by
    ''' ToolName. An empty or Nothing file name gives only ToolName, plus the demo text if any.
    ''' </summary>
    Public Sub setToolnameInWindow(assFileName As String, showAsterisk As Boolean)
        Dim myTitle = ""
        If Not String.IsNullOrEmpty(assFileName) Then
            myTitle = assFileName
            If showAsterisk Then
                myTitle &= " * - "
            Else
                myTitle &= " - "
            End If
        End If

        myTitle = myTitle & ToolConfiguration.ToolName

        If Activation.ActivationFeatures.isDemoVersion() Then
            myTitle &= " " & My.Resources.demoVersionString
        End If

        MainWindow.Text = myTitle
    End Sub

    ''' <summary>
    ''' Stores the flag as "True" or "False" text in the settings object and passes the same text to
    ''' ChangedUserSetting under its key. The Word, Excel, macro and notes handlers below follow the
    ''' same two-write pattern.
    ''' </summary>
    Public Sub checkDocLinksChanged(selected As Boolean)
        assTool.UserSettings.CheckDocLinks = selected.ToString
        ChangedUserSetting(RegistryName.KeyCheckDocLinks, selected.ToString)
    End Sub

#Region "Gui language, values"

    ''' <summary>
    ''' Only a NullReferenceException raised inside setNewGuiLanguage falls back to "en-GB". An
    ''' exception from reading GuiLanguage happens before the Try and propagates, as does any other
    ''' exception type.
    ''' </summary>
    Private Sub setGuiLanguage()
        Dim language = assTool.UserSettings.GuiLanguage.ToString
        Try
            assTool.setNewGuiLanguage(language)
        Catch ex As NullReferenceException
            assTool.setNewGuiLanguage("en-GB")
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing until a tool language is loaded. The caption is reset with an empty file name,
    ''' so afterwards it shows only the tool name and the demo text, if any.
    ''' </summary>
    Public Sub updateGuiTexts()
        If ToolConfiguration.CurrentToolLanguage IsNot Nothing Then
            setToolnameInWindow("", False)
            setAssessmentStepTextsOnTabs()
            setToolbarImages()
            setGuiImages()
        End If
    End Sub

    ''' <summary>
    ''' The step numbers 1–4 are fixed in code and only the words come from the resources, so the
    ''' numbering stays the same in every language.
    ''' </summary>
    Public Sub setAssessmentStepTextsOnTabs()
        MainWindow.ribbonTabStep1.Text = "1. " & My.Resources.guiTextPrepare
        MainWindow.ribbonTabStep2.Text = "2. " & My.Resources.guiTextFillIn
        MainWindow.ribbonTabStep3.Text = "3. " & My.Resources.guiTextAnalyze
        MainWindow.ribbonTabStep4.Text = "4. " & My.Resources.guiTextReports
    End Sub

    ''' <summary>
    ''' Images are looked up by file name through ImageNameConstants.getImage. The four fill-in
    ''' buttons show centred background images, and the Fill-in and Analyze ribbon navigation groups
    ''' share the same first, back, next and last pictures.
    ''' </summary>
    Private Sub setToolbarImages()
        With MainWindow.FillinContent.BtnBack
            .BackgroundImage = ImageNameConstants.getImage("goBack.gif")
            .BackgroundImageLayout = ImageLayout.Center
        End With
        With MainWindow.FillinContent.BtnForeward
            .BackgroundImage = ImageNameConstants.getImage("goNext.gif")
            .BackgroundImageLayout = ImageLayout.Center
        End With
        With MainWindow.FillinContent.BtnLast
            .BackgroundImage = ImageNameConstants.getImage("goLast.gif")
            .BackgroundImageLayout = ImageLayout.Center
        End With
        With MainWindow.FillinContent.BtnFirst
            .BackgroundImage = ImageNameConstants.getImage("goFirst.gif")
            .BackgroundImageLayout = ImageLayout.Center
        End With
        MainWindow.ribbonButtonFillinNavFirst.LargeImage = ImageNameConstants.getImage("first.png")
        MainWindow.ribbonButtonFillinNavBack.LargeImage = ImageNameConstants.getImage("back.png")
        MainWindow.ribbonButtonFillinNavNext.LargeImage = ImageNameConstants.getImage("next.png")
        MainWindow.ribbonButtonFillinNavLast.LargeImage = ImageNameConstants.getImage("last.png")

        MainWindow.ribbonButtonAnalyzeNavFirst.LargeImage = ImageNameConstants.getImage("first.png")
        MainWindow.ribbonButtonAnalyzeNavBack.LargeImage = ImageNameConstants.getImage("back.png")
        MainWindow.ribbonButtonAnalyzeNavNext.LargeImage = ImageNameConstants.getImage("next.png")
        MainWindow.ribbonButtonAnalyzeNavLast.LargeImage = ImageNameConstants.getImage("last.png")

        MainWindow.ribbonToggleButtonShowSecondScreen.SmallImage = ImageNameConstants.getImage("secondScreen.png")
    End Sub

    Private Sub setGuiImages()
    End Sub

    Public Sub setBackgroundImage()
        Dim img As Image = Nothing
        If File.Exists(PathConstants.Instance.ResourcePath & "backgroundRandomizer.txt") Then
            Try

                Dim reader As New StreamReader(PathConstants.Instance.ResourcePath & "backgroundRandomizer.txt")
                Dim startBg = CInt(reader.ReadLine)
                Dim endBg = CInt(reader.ReadLine)
                Logger.log(Me).Debug("start / end: " & startBg & "/" & endBg)
                reader.Close()
                Dim x As Random = New Random()
                ' Random.Next excludes its upper bound, so endBg + 1 makes the last number in the
                ' file drawable.
                Dim randomPicNr = x.Next(startBg, endBg + 1)
                Logger.log(Me).Debug("randomPicNr.: " & randomPicNr)

                Dim filepath = "background"

                ' Numbers below 10 get a leading zero, giving two digits: 7 becomes "07" and 12
                ' stays "12".
                If randomPicNr < 10 Then
                    filepath &= "0"
                End If

                filepath &= randomPicNr

                filepath &= ".jpg"
                img = Bitmap.FromFile(PathConstants.Instance.ResourcePath & filepath)

            Catch ex As Exception
                img = Bitmap.FromFile(PathConstants.Instance.ResourcePath & "background.jpg")
            End Try
        Else
            img = Bitmap.FromFile(PathConstants.Instance.ResourcePath & "background.jpg")
        End If
        ' Only the existence of this marker file is checked, not its content; when present the
        ' window height becomes 750.
        If File.Exists(PathConstants.Instance.ResourcePath & "blub.af") Then
            MainWindow.Height = 750
        End If
        MainWindow.picBoxBackground.Image = img
        ' Tool names containing any one of these three strings scale the picture to the box
        ' (Zoom); all others show it unscaled in the centre.
        If (ToolConfiguration.ToolName.Contains("Evnodor") Or ToolConfiguration.ToolName.Contains("TORDAVEX") Or ToolConfiguration.ToolName.Contains("WeltaRo")) Then
            MainWindow.picBoxBackground.SizeMode = PictureBoxSizeMode.Zoom
        Else
            MainWindow.picBoxBackground.SizeMode = PictureBoxSizeMode.CenterImage
        End If
    End Sub

    Public Sub hidePicBackGround()
    End Sub

    Public Sub showPicBackGround()
    End Sub

#End Region

#Region "VisualStyle/ColorScheme"

    ''' <summary>
    ''' Binds fonts and back colours of the main panes to ColorManager values inside a block guarded
    ''' by _ColorsInitialized, because WinForms throws when a second binding targets a property that
    ''' is already bound. The grid colours, the two expand-panel colours and the chart label colours
    ''' below the block are plain assignments and are reapplied on every call.
    ''' </summary>
    Public Sub setColorSettings()
        Dim myForm = MainWindow
        If Not _ColorsInitialized Then

            ' Menu areas such as the status strip and the ribbon bind to the FontMenu object,
            ' while the four step panes bind to FontTool; each binding reads that object's Font
            ' property.
            myForm.StatusStrip.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenu, "Font"))
            myForm.ribbonMain.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenu, "Font"))

            myForm.PrepareContent.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontTool, "Font"))
            myForm.FillinContent.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontTool, "Font"))
            myForm.AnalyzeContent.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontTool, "Font"))
            myForm.ReportsContent.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontTool, "Font"))

            ' pnlMain and the step contents use ControlBackColor, while the docking pages and
            ' split panels use PicBoxBackColor, so a scheme can colour these two groups
            ' differently.
            myForm.pnlMain.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.C1DockingTabPageboilerplates.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.C1DockingTab1.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.C1CommandDock1.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.C1CommandDock1.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenu, "Font"))
            myForm.C1DockingTabPageSearch.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.C1DockingTabPageRuleChecker.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenu, "Font"))
            myForm.C1DockingTabPageRuleChecker.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))

            myForm.SplitContainer1.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.SplitContainer1.Panel1.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.SplitContainer1.Panel2.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))

            myForm.PrepareContent.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.PrepareContent.splitContainerPrepare.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.PrepareContent.splitContainerPrepare.Panel1.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.PrepareContent.splitContainerPrepare.Panel2.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))

            myForm.PrepareContent.picDescription.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.PrepareContent.PicDescriptionPane.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.PrepareContent.tabAll.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.PrepareContent.tabSortedBy.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.PrepareContent.tabgq.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))


            myForm.FillinContent.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.FillinContent.splitContainerFillin.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.FillinContent.splitContainerFillin.Panel1.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.FillinContent.splitContainerFillin.Panel2.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))

            myForm.FillinContent.SplitContainerForFillIn.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.FillinContent.SplitContainerForFillIn.Panel1.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.FillinContent.SplitContainerForFillIn.Panel2.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.FillinContent.PicProcessName.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.FillinContent.PicProcessPurpose.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.FillinContent.PicPurposeField.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.FillinContent.PicInfoNotesPane.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.FillinContent.PicInfoNotesPaneSecond.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.FillinContent.PicFillIn.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "PicBoxBackColor"))
            myForm.FillinContent.TabNavigationAll.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.FillinContent.TabNavigationSorted.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.FillinContent.TabNavigationGQ.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))

            myForm.AnalyzeContent.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))

            myForm.ReportsContent.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.ReportsContent.TabReportWordTemplates.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.ReportsContent.TabReportPowerPointTemplates.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.ReportsContent.TabReportHTMLSettings.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))

            ' The HTML settings panel and its labels take the grid back and fore colours instead
            ' of the control colours; the Word note label uses the separate grid label colours.
            myForm.ReportsContent.pnlHtmlSettings.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "FlexGridBackColor"))

            myForm.ReportsContent.LblReportHtml.DataBindings.Add(New Binding("ForeColor", ColorManager.Instance(), "FlexGridForeColor"))
            myForm.ReportsContent.ChkReportHTMLIncludeCharts.DataBindings.Add(New Binding("ForeColor", ColorManager.Instance(), "FlexGridForeColor"))
            myForm.ReportsContent.ChkReportHTMLIncludeGeneralQuestions.DataBindings.Add(New Binding("ForeColor", ColorManager.Instance(), "FlexGridForeColor"))
            myForm.ReportsContent.lblNotImplementedYet.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.ReportsContent.PicReportPreview.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
            myForm.ReportsContent.LblReportNoteWord.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "FlexGridLabelBackColor"))
            myForm.ReportsContent.LblReportNoteWord.DataBindings.Add(New Binding("ForeColor", ColorManager.Instance(), "FlexGridLabelForeColor"))


            ' Set only after all bindings above are added. From then on, later calls to this
            ' method skip the block and run only the assignments below.
            _ColorsInitialized = True
        End If

        setFlexColors(myForm.PrepareContent.FlexGridAllPrepare)
        setFlexColors(myForm.PrepareContent.FlexGridCategoryPrepare)
        setFlexColors(myForm.PrepareContent.FlexGridGQPrepare)

        ' Direct assignments, not bindings, so these two expand controls take the current colour
        ' on every call.
        myForm.FillinContent.pnlExpandFillIn.BackColor = ColorManager.Instance().ControlBackColor
        myForm.FillinContent.picBoxExpandFillIn.BackColor = ColorManager.Instance().ControlBackColor

        setFlexColors(myForm.FillinContent.FlexGridAllFillin)
        setFlexColors(myForm.FillinContent.FlexGridCategoryFillin)
        setFlexColors(myForm.FillinContent.FlexGridGQFillin)

        setFlexColors(myForm.AnalyzeContent.FlexGridCharts)

        ' Chart label colours go into the charting engine only when both the tool and its engine
        ' exist.
        If Not IsNothing(AssessmentTool) Then
            If Not IsNothing(AssessmentTool.ChartingEngine) Then
                AssessmentTool.ChartingEngine.LABEL_BACK_COLOR = ColorManager.Instance.ChartsLabelBackColor
                AssessmentTool.ChartingEngine.LABEL_FORE_COLOR = ColorManager.Instance.ChartsLabelForeColor
            End If
        End If
        setFlexColors(myForm.ReportsContent.FlexGridReportWordTemplateList)
        setFlexColors(myForm.ReportsContent.FlexGridReportPowerPointTemplateList)
        setFlexColors(myForm.ReportsContent.FlexGridReportExcelTemplateList)

        setFlexColors(myForm.C1FlexGridFindings)

        setFlexColors(myForm.flexgridAllRules)
        setFlexColors(myForm.flexgridRuleDetails)

    End Sub

    ''' <summary>
    ''' Each call sets the grid and empty-area background, the text colour and the highlight colours
    ''' from the current scheme. Focus-cell colours are set only for the grid whose Name is
    ''' "flexgridRuleDetails". The font is bound rather than assigned, and only when no Font binding
    ''' exists yet, so repeated calls never add a second binding.
    ''' </summary>
    Public Sub setFlexColors(ByVal flexGrid As C1.Win.C1FlexGrid.C1FlexGrid)
        flexGrid.BackColor = ColorManager.Instance().FlexGridBackColor
        flexGrid.Styles.EmptyArea.BackColor = ColorManager.Instance().FlexGridBackColor

        flexGrid.ForeColor = ColorManager.Instance().FlexGridForeColor

        flexGrid.Styles.Highlight.BackColor = ColorManager.Instance.FlexGridHighlightBackColor
        flexGrid.Styles.Highlight.ForeColor = ColorManager.Instance.FlexGridHighlightForeColor

        If flexGrid.Name = "flexgridRuleDetails" Then
            flexGrid.Styles.Focus.BackColor = ColorManager.Instance.FlexGridFocusBackColor
            flexGrid.Styles.Focus.ForeColor = ColorManager.Instance.FlexGridFocusForeColor
        End If

        ' Looking up DataBindings by property name returns Nothing when that property has no
        ' binding yet.
        If IsNothing(flexGrid.DataBindings("Font")) Then
            flexGrid.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontFlexGrid, "Font"))
        End If

    End Sub

    ''' <summary>
    ''' Gathers the info button link and text and a language suffix for the manual. Any failure
    ''' while reading them leaves the empty defaults, so the button then has an empty Tag,
    ''' Description and Text.
    ''' </summary>
    Private Sub setInfoButtonInTool()
        Dim languageSuffix As String
        Dim infoLink = ""
        Dim infoText = ""
        languageSuffix = ""
        Try
            infoLink = assTool.ToolSettings.ToolInfoButtonLink
            infoText = ToolConfiguration.CurrentToolLanguage.ToolInfoButtonText
            ' Contains, not equality: a short id such as "en" or any id containing that pair of
            ' letters selects the "_EN" suffix.
            If ToolConfiguration.CurrentToolLanguage.GuiLanguageShortId.Contains("en") Then
                languageSuffix = "_EN"
            End If
        Catch ex As Exception
        End Try
        Try
            ' Scales the icon file next to the executable into a new 40×40 bitmap for the large
            ' ribbon image. A missing or unreadable file is ignored and leaves the previous image.
            Dim iconImage As Image = Image.FromFile(Application.StartupPath & "\Quest.ico")
            Dim iconBitmap As New Bitmap(40, 40)
            Dim iconGraphics As Graphics = Graphics.FromImage(iconBitmap)
            iconGraphics.DrawImage(iconImage, 0, 0, 40, 40)
            MainWindow.ribbonButtonHomepageInfo.LargeImage = iconBitmap
        Catch ex As Exception
        End Try
        ' The link goes into both Tag and Description of the info button, and its Text becomes the
        ' language's info text.
        MainWindow.ribbonButtonHomepageInfo.Tag = infoLink
        MainWindow.ribbonButtonHomepageInfo.Description = infoLink
        MainWindow.ribbonButtonHomepageInfo.Text = infoText
        ' The manual address gets the "_EN" suffix before ".pdf" when the language check above
        ' matched; its Description repeats the Tag as text.
        MainWindow.ribbonButtonManual.Tag = "https://docs.example/Pub/tmp/Quest-Training" & languageSuffix & ".pdf"
        MainWindow.ribbonButtonManual.Description = MainWindow.ribbonButtonManual.Tag.ToString
    End Sub

    ''' <summary>
    ''' In the expanded fill-in view the suggested rating shows on a tool strip button. ToolTipHandling
    ''' finds it by the designer button's name and keeps slider id and value in its CustomParams, so
    ''' it has to be an ExtendedToolStripButton. It stays hidden until a suggestion is shown; a click
    ''' accepts the suggestion.
    ''' </summary>
    Private Sub setSuggestedButtonInTool()
        Dim designerButton As ToolStripButton = MainWindow.ToolStripButtonSuggestedRating
        ' TryCast gives Nothing when the designer button is a plain ToolStripButton or is missing,
        ' and that case triggers the replacement below.
        Dim btnSuggestedRating = TryCast(designerButton, SupportingControls.ExtendedToolStripButton)
        If IsNothing(btnSuggestedRating) Then
            btnSuggestedRating = New SupportingControls.ExtendedToolStripButton
            btnSuggestedRating.Name = "ToolStripButtonSuggestedRating"
            ' By default the replacement goes at the end of the strip. When the designer button is
            ' on the strip, the replacement takes its name and index, and the old button is
            ' removed so the new one fills the same slot.
            Dim index As Integer = MainWindow.ToolStripQuestTool.Items.Count
            If Not IsNothing(designerButton) AndAlso MainWindow.ToolStripQuestTool.Items.Contains(designerButton) Then
                btnSuggestedRating.Name = designerButton.Name
                index = MainWindow.ToolStripQuestTool.Items.IndexOf(designerButton)
                MainWindow.ToolStripQuestTool.Items.Remove(designerButton)
            End If
            MainWindow.ToolStripQuestTool.Items.Insert(index, btnSuggestedRating)
            ' Writes the replacement back to the window field, so later lookups through
            ' ToolStripButtonSuggestedRating reach the extended button.
            MainWindow.ToolStripButtonSuggestedRating = btnSuggestedRating
        End If
        btnSuggestedRating.Image = ImageNameConstants.getImage("warning.png")
        btnSuggestedRating.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
        btnSuggestedRating.Visible = False
        AddHandler btnSuggestedRating.Click, AddressOf MainWindowModule.ToolTipHandling.calculateAttributeRatingForSlider
    End Sub

    ''' <summary>
    ''' WindowPosition holds "center", "left", "right" or "x;y" coordinates, always measured against
    ''' the primary screen's working area. Example for centring: a working area 1921 wide and a
    ''' window 1200 wide give (1921 − 1200) / 2 = 360.5. CInt rounds half to even, so x is 360.
    ''' "left" is the top-left corner; "right" is the top-right corner.
    ''' </summary>
    Private Sub setWindowPosition()
        Dim xPos, yPos As Integer
        Dim positionParts As Array
        Select Case assTool.UserSettings.WindowPosition
            Case "center"
                xPos = CInt((Screen.PrimaryScreen.WorkingArea.Width - MainWindow.Width) / 2)
                yPos = CInt((Screen.PrimaryScreen.WorkingArea.Height - MainWindow.Height) / 2)
            Case "left"
                xPos = 0
                yPos = 0
            Case "right"
                xPos = Screen.PrimaryScreen.WorkingArea.Width - MainWindow.Width
                yPos = 0
            Case Else
                positionParts = assTool.UserSettings.WindowPosition.Split(";"c)
                ' Coordinates that are not two integers fall back to centring.
                Try
                    ' "100;50" gives (100, 50). Extra parts after the second are ignored.
                    xPos = CInt(positionParts.GetValue(0))
                    yPos = CInt(positionParts.GetValue(1))
                Catch ex As Exception
                    xPos = CInt((Screen.PrimaryScreen.WorkingArea.Width - MainWindow.Width) / 2)
                    yPos = CInt((Screen.PrimaryScreen.WorkingArea.Height - MainWindow.Height) / 2)
                End Try
        End Select
        ' Only the exact text "Maximized" maximizes the window; any other value, including
        ' "Minimized", opens it in the normal state at the computed location.
        If assTool.UserSettings.WindowState = "Maximized" Then
            MainWindow.WindowState = FormWindowState.Maximized
        Else
            MainWindow.WindowState = FormWindowState.Normal
        End If
        MainWindow.SetDesktopLocation(xPos, yPos)
    End Sub

    ''' <summary>
    ''' Serves as both the click handler and the restore step. It reads the toggle, sets the shared
    ''' ReportWordApplication flag and persists the text form, even when the state did not change.
    ''' </summary>
    Public Sub switchWordToVisible()
        Dim isVisible = MainWindow.ribbonToggleButtonReportsShowMSWord.Pressed
        ReportWordApplication.WordShouldBeVisible = isVisible
        assTool.UserSettings.WordIsVisible = isVisible.ToString
        ChangedUserSetting(RegistryName.KeyWordIsVisible, isVisible.ToString)
    End Sub

    ''' <summary>
    ''' Excel visibility goes to two report classes, so both follow the same toggle.
    ''' </summary>
    Public Sub switchExcelToVisible()
        Dim isVisible = MainWindow.ribbonToggleButtonReportsShowExcel.Pressed
        ReportExcelApplication.ExcelShouldBeVisible = isVisible
        ReportMSExcelProcess.ExcelShouldBeVisible = isVisible
        assTool.UserSettings.ExcelIsVisible = isVisible.ToString
        ChangedUserSetting(RegistryName.KeyExcelIsVisible, isVisible.ToString)
    End Sub

    ''' <summary>
    ''' Turning macros off disables the format-notes toggle but leaves its Pressed state and
    ''' FormatNotesAsUserValue unchanged; turning macros on enables the toggle again.
    ''' </summary>
    Public Sub enableMacrosForWord()
        Dim macrosEnabled = MainWindow.ribbonToggleButtonReportsEnableMacros.Pressed
        ReportWordApplication.MacrosEnabled = macrosEnabled
        If Not macrosEnabled Then
            MainWindow.ribbonToggleButtonReportsFormatNotes.Enabled = False
        Else
            MainWindow.ribbonToggleButtonReportsFormatNotes.Enabled = True
        End If
        assTool.UserSettings.EnableMacrosForWord = macrosEnabled.ToString
        ChangedUserSetting(RegistryName.KeyEnableMacrosForWord, macrosEnabled.ToString)
    End Sub

    ''' <summary>
    ''' Pushes the format-notes toggle to ReportWordApplication and persists it, in the same way as
    ''' the other toggle handlers.
    ''' </summary>
    Public Sub wordFormatNotesAsUserValue()
        Dim formatNotes = MainWindow.ribbonToggleButtonReportsFormatNotes.Pressed
        ReportWordApplication.FormatNotesAsUserValue = formatNotes
        assTool.UserSettings.FormatNotesAsUserValue = formatNotes.ToString
        ChangedUserSetting(RegistryName.KeyFormatNotesAsUserValue, formatNotes.ToString)
    End Sub

    ''' <summary>
    ''' Sets the shared menu alignment used by the notes text box class and mirrors the value on the
    ''' ribbon toggle. The setting is written only when the text differs. Example: stored "False"
    ''' and rightAligned True write "True"; stored "True" and True write nothing.
    ''' </summary>
    Public Sub changeToolBarAlignment(rightAligned As Boolean)
        If Not rightAligned Then
            hmstextbox.myMenuAlignment = hmstextbox.MenuAlignment.Left
        Else
            hmstextbox.myMenuAlignment = hmstextbox.MenuAlignment.Right
        End If
        If assTool.UserSettings.NotesToolBarMenuAlignment <> rightAligned.ToString Then
            assTool.UserSettings.NotesToolBarMenuAlignment = rightAligned.ToString
            ChangedUserSetting(RegistryName.KeyNotesToolBarMenuAlignment, rightAligned.ToString)
        End If
        MainWindow.ribbonToggleButtonFillinToolbarRightAligned.Pressed = rightAligned
    End Sub

    ''' <summary>
    ''' Switches the colour scheme. ColorManager is updated first, so everything after reads the new
    ''' scheme. Its ribbon style picks a grid renderer and a docking style; colours and bindings
    ''' follow. With an open assessment, sliders, trees, report grids, rating pictures and combo
    ''' fonts are rebuilt, and the current fill-in and preview content reloaded. Finally bound
    ''' values are re-read. The scheme name is persisted only when it changed.
    ''' </summary>
    Public Sub changeVisualStyle(colorSchemaName As String)
        ColorManager.updateInstance(colorSchemaName)
        ' Default docking style, kept when the Select below throws before assigning.
        Dim newStyle As C1.Win.C1Command.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Try
            Dim newFlexGridRenderer As C1.Win.C1FlexGrid.GridRendererOffice2007 = Nothing
            _mainWindowRef.VisualStyle = ColorManager.Instance().VisualStyle
            ' Each Office ribbon style maps to the same-named grid renderer and docking style,
            ' except Office 2007 Blue, which uses Office2007BlueRenderer. Custom borrows the
            ' Office 2010 Black renderer and docking style and hides RibbonSeparator51. Windows7
            ' gets no renderer and the custom docking style. Any other style forces the window to
            ' Windows7 with the system docking style.
            Select Case ColorManager.Instance().VisualStyle
                Case C1.Win.C1Ribbon.VisualStyle.Office2007Blue
                    MainWindow.RibbonSeparator51.HiddenMode = False
                    newFlexGridRenderer = New Office2007BlueRenderer
                    newStyle = C1.Win.C1Command.VisualStyle.Office2007Blue
                Case C1.Win.C1Ribbon.VisualStyle.Office2007Silver
                    MainWindow.RibbonSeparator51.HiddenMode = False
                    newFlexGridRenderer = New C1.Win.C1FlexGrid.GridRendererOffice2007Silver
                    newStyle = C1.Win.C1Command.VisualStyle.Office2007Silver
                Case C1.Win.C1Ribbon.VisualStyle.Office2007Black
                    MainWindow.RibbonSeparator51.HiddenMode = False
                    newFlexGridRenderer = New C1.Win.C1FlexGrid.GridRendererOffice2007Black
                    newStyle = C1.Win.C1Command.VisualStyle.Office2007Black
                Case C1.Win.C1Ribbon.VisualStyle.Office2010Blue
                    MainWindow.RibbonSeparator51.HiddenMode = False
                    newFlexGridRenderer = New C1.Win.C1FlexGrid.GridRendererOffice2010Blue
                    newStyle = C1.Win.C1Command.VisualStyle.Office2010Blue
                Case C1.Win.C1Ribbon.VisualStyle.Office2010Silver
                    MainWindow.RibbonSeparator51.HiddenMode = False
                    newFlexGridRenderer = New C1.Win.C1FlexGrid.GridRendererOffice2010Silver
                    newStyle = C1.Win.C1Command.VisualStyle.Office2010Silver
                Case C1.Win.C1Ribbon.VisualStyle.Office2010Black
                    MainWindow.RibbonSeparator51.HiddenMode = False
                    newFlexGridRenderer = New C1.Win.C1FlexGrid.GridRendererOffice2010Black
                    newStyle = C1.Win.C1Command.VisualStyle.Office2010Black
                Case C1.Win.C1Ribbon.VisualStyle.Custom
                    MainWindow.RibbonSeparator51.HiddenMode = True
                    newFlexGridRenderer = New C1.Win.C1FlexGrid.GridRendererOffice2010Black
                    newStyle = C1.Win.C1Command.VisualStyle.Office2010Black
                Case C1.Win.C1Ribbon.VisualStyle.Windows7
                    MainWindow.RibbonSeparator51.HiddenMode = False
                    newFlexGridRenderer = Nothing
                    newStyle = C1.Win.C1Command.VisualStyle.Custom
                Case Else
                    _mainWindowRef.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Windows7
                    newStyle = C1.Win.C1Command.VisualStyle.System
                    newFlexGridRenderer = Nothing
            End Select
            ' Only an actual renderer gets the highlight colour; with Nothing, setGridRenderers
            ' sets every listed grid's Renderer to Nothing.
            If Not IsNothing(newFlexGridRenderer) Then
                newFlexGridRenderer.Highlight = ColorManager.Instance.FlexGridHighlightBackColor
            End If
            setGridRenderers(newFlexGridRenderer)
        Catch ex As Exception
            Logger.log(Me).Debug("Could not set window style.")
        End Try

        ' The fill-in pane font name follows the scheme's content font before the font sizes are
        ' reinitialized.
        If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.ToolSettings) Then
            AssessmentTool.ToolSettings.DesignSettings.FillInPaneFontType = ColorManager.Instance().FontContent.FontName

            MainWindowModule.NotesDescFontSizes.initializeFontSizes(False)
        End If
        ' Runs after the renderer step, so the grids get both the new renderer and the new colours
        ' in the same pass.
        setColorSettings()
        If assTool.UserSettings.WindowVisualStyle <> colorSchemaName Then
            assTool.UserSettings.WindowVisualStyle = colorSchemaName
            ChangedUserSetting(RegistryName.KeyWindowVisualStyle, colorSchemaName)
        End If
        loadBoilerPlates()
        If Not IsNothing(AssessmentTool) Then
            If Not IsNothing(AssessmentTool.Assessment) Then
                ' Sliders, trees and report grids are rebuilt, so controls created under the
                ' previous scheme are replaced by ones built with the new colours and fonts.
                MainWindowModule.FillInGui.setSliders()
                MainWindowModule.FlexGridGui.initializeNavigationTrees()
                MainWindowModule.FlexGridGui.buildNavigationTrees()
                MainWindowModule.FlexGridGui.initializeReportFlexGrids()

                ' A failure building the rating scale pictures is only logged, so the font updates
                ' and reloads below still run.
                Try
                    GlobalControlsHolder.generateRatingScalePictures()
                Catch ex As Exception
                    Logger.log(Me).Debug("could not update rating scale pictures")
                End Try
                For Each evidBox As EvidenceComboBoxControl In GlobalControlsHolder.EvidenceComboBoxes.Values
                    evidBox.applyFontSize()
                Next
                For Each comboBox As ApplicableComboBoxControl In GlobalControlsHolder.ApplicableComboBoxes.Values
                    comboBox.applyFontSize()
                Next
                loadDocumentList(False)
                ' The tab-changed methods take the selected tab index as a string.
                MainWindowModule.FlexGridGui.prepareTabChanged(CStr(MainWindow.PrepareContent.TabProcessChoice.SelectedIndex))
                MainWindowModule.FlexGridGui.fillInTabChanged(CStr(MainWindow.FillinContent.TabNavigation.SelectedIndex))

                ' Process ids ending in ".GQ" load through the general-question methods, and all
                ' others through the process methods; languageChanged uses the same dispatch for
                ' the fill-in and preview content.
                If Not IsNothing(assTool.CurrentProcess) Then
                    If assTool.CurrentProcess.ProcessId.EndsWith(".GQ") Then
                        assTool.LoadCurrentFillGQ(assTool.CurrentProcess.ProcessId)
                    Else
                        assTool.LoadCurrentFillInProcess(assTool.CurrentProcess.ProcessId)
                    End If
                End If
                If Not IsNothing(assTool.CurrentPreviewProcess) Then
                    If assTool.CurrentPreviewProcess.ProcessId.EndsWith(".GQ") Then
                        assTool.LoadCurrentPreviewGQ(assTool.CurrentPreviewProcess.ProcessId)
                    Else
                        assTool.LoadCurrentPreviewProcess(assTool.CurrentPreviewProcess.ProcessId)
                    End If
                End If

                ' The row selected before resetChartsTree is saved, then written back to both Row
                ' and RowSel afterwards.
                Dim grid = MainWindow.AnalyzeContent.FlexGridCharts
                Dim selctedRow = grid.RowSel
                MainWindowModule.FlexGridGui.resetChartsTree()

                grid.Row = selctedRow
                grid.RowSel = selctedRow

                setPAM()
                ' The charts are redrawn only when the step 3 ribbon tab is the selected one.
                If MainWindow.ribbonMain.SelectedTab.Name = MainWindow.ribbonTabStep3.Name Then
                    MainWindowModule.FlexGridGui.flexGridChartsSelected(MainWindow.AnalyzeContent.FlexGridCharts)
                End If
            End If
            ' newStyle is the docking style chosen in the Select above.
            If MainWindow.C1CommandDock1 IsNot Nothing Then
                setDockingTabColors(newStyle)
            End If
        End If
        ' Mono's bindings do not follow PropertyChanged, so the main window's controls, the step
        ' contents shown or not and the menu pages in their own window read their bound colours and
        ' fonts again.
        For Each content As Control In {MainWindow, MainWindow.PrepareContent, MainWindow.FillinContent, MainWindow.AnalyzeContent, MainWindow.ReportsContent, MainWindow.MenuInfoContent, MainWindow.MenuOptionsContent}
            readBindings(content)
        Next
    End Sub

    ''' <summary>
    ''' Walks the control tree depth-first and makes every binding read its source again, so nested
    ''' panels and split containers show the values just set.
    ''' </summary>
    Private Sub readBindings(boundControl As Control)
        For Each controlBinding As Binding In boundControl.DataBindings
            controlBinding.ReadValue()
        Next
        For Each child As Control In boundControl.Controls
            readBindings(child)
        Next
    End Sub

    ''' <summary>
    ''' The command dock copies the docking tab's back colour after the tab's style is set, so it
    ''' takes the colour of the newly styled tab.
    ''' </summary>
    Private Sub setDockingTabColors(dockvisualstyle As C1.Win.C1Command.VisualStyle)
        MainWindow.C1DockingTab1.VisualStyle = dockvisualstyle
        MainWindow.C1CommandDock1.BackColor = MainWindow.C1DockingTab1.BackColor
        MainWindow.btnRuleCheckerRefresh.VisualStyle = ColorManager.Instance().VisualStyleC1Input
    End Sub
    ''' <summary>
    ''' One renderer object, or Nothing, is shared by all listed grids on the window held by
    ''' _mainWindowRef.
    ''' </summary>
    Private Sub setGridRenderers(renderer As GridRendererOffice2007)
        _mainWindowRef.PrepareContent.FlexGridAllPrepare.Renderer = renderer
        _mainWindowRef.PrepareContent.FlexGridCategoryPrepare.Renderer = renderer
        _mainWindowRef.PrepareContent.FlexGridGQPrepare.Renderer = renderer
        _mainWindowRef.FillinContent.FlexGridAllFillin.Renderer = renderer
        _mainWindowRef.FillinContent.FlexGridCategoryFillin.Renderer = renderer
        _mainWindowRef.FillinContent.FlexGridGQFillin.Renderer = renderer
        _mainWindowRef.AnalyzeContent.FlexGridCharts.Renderer = renderer
        _mainWindowRef.ReportsContent.FlexGridReportWordTemplateList.Renderer = renderer
        _mainWindowRef.ReportsContent.FlexGridReportPowerPointTemplateList.Renderer = renderer
        _mainWindowRef.flexgridAllRules.Renderer = renderer
        _mainWindowRef.flexgridRuleDetails.Renderer = renderer
    End Sub

#End Region

#Region "Intensity values for menu, WordVisibile"

    ''' <summary>
    ''' Rebuilds the description and notes display submenus from the intensity lists of the current
    ''' tool language. Item i is checked when i equals the stored intensity index; a stored value
    ''' that is not a number leaves all items unchecked. Description items 0–2 get F2–F4 and notes
    ''' items 0–4 get F5–F9; later items get no shortcut. Every item is created disabled.
    ''' </summary>
    Public Sub setIntensityValuesForMenu()
        Dim countDesc = ToolConfiguration.CurrentToolLanguage.Descriptions.Description.Count
        Dim countNotes = ToolConfiguration.CurrentToolLanguage.Notes.Note.Count

        Dim intensityValues As Intensity
        Dim i As Integer
        MainWindow.DescDisplayToolStripMenuItem.DropDownItems.Clear()
        For i = 0 To countDesc - 1
            Dim MenuItem As New ToolStripMenuItem
            intensityValues = CType(ToolConfiguration.CurrentToolLanguage.Descriptions.Description.Item(i), Intensity)
            Dim menuItemName = intensityValues.Name
            MenuItem.Text = menuItemName
            Try
                If i = CInt(assTool.UserSettings.DescriptionIntensity) Then
                    MenuItem.Checked = True
                End If
            Catch ex As Exception
            End Try
            Select Case i
                Case 0
                    MenuItem.ShortcutKeys = Keys.F2
                Case 1
                    MenuItem.ShortcutKeys = Keys.F3
                Case 2
                    MenuItem.ShortcutKeys = Keys.F4
            End Select


            ' The list's index follows the dot, e.g. "DescriptionIntensityMenuItem.1". The same
            ' click handler serves both submenus, and this name is the only data attached to each
            ' item.
            MenuItem.Name = "DescriptionIntensityMenuItem." & i
            AddHandler MenuItem.Click, AddressOf checkIntensityChanged
            MenuItem.Enabled = False
            MainWindow.DescDisplayToolStripMenuItem.DropDownItems.Add(MenuItem)

        Next
        MainWindow.NotesDisplayToolStripMenuItem.DropDownItems.Clear()
        For i = 0 To countNotes - 1
            Dim MenuItem As New ToolStripMenuItem

            intensityValues = CType(ToolConfiguration.CurrentToolLanguage.Notes.Note.Item(i), Intensity)

            Dim menuItemName = intensityValues.Name
            MenuItem.Text = menuItemName
            Try
                If i = CInt(assTool.UserSettings.NotesIntensity) Then
                    MenuItem.Checked = True
                End If
            Catch ex As Exception
            End Try
            Select Case i
                Case 0
                    MenuItem.ShortcutKeys = Keys.F5
                Case 1
                    MenuItem.ShortcutKeys = Keys.F6
                Case 2
                    MenuItem.ShortcutKeys = Keys.F7
                Case 3
                    MenuItem.ShortcutKeys = Keys.F8
                Case 4
                    MenuItem.ShortcutKeys = Keys.F9
            End Select

            MenuItem.Name = "NotesIntensityMenuItem." & i
            AddHandler MenuItem.Click, AddressOf checkIntensityChanged
            MenuItem.Enabled = False
            MainWindow.NotesDisplayToolStripMenuItem.DropDownItems.Add(MenuItem)

        Next
    End Sub

#End Region

#Region "Scroll Control"
    ''' <summary>
    ''' Turns a key into a signed scroll step. Down and PageDown move forward (+1) and every other
    ''' key moves back (−1). PageUp and PageDown use LargeChange and all other keys use SmallChange.
    ''' Example: SmallChange 10 and Up give −10; a key such as Tab also gives −10.
    ''' </summary>
    Public Sub scrollPicByKeyEvent(sender As Object, e As PreviewKeyDownEventArgs, ByVal scrollBar As VScrollBar)
        Dim picBox = CType(sender, PictureBox)
        Dim amountOfScroll = 0
        Dim somePosition = -1
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.PageDown Then somePosition = 1
        If e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp Then
            amountOfScroll = scrollBar.LargeChange
        Else
            amountOfScroll = scrollBar.SmallChange

        End If
        amountOfScroll = amountOfScroll * somePosition
        scrollPictureBox(scrollBar, picBox, amountOfScroll)
    End Sub

    ''' <summary>
    ''' The scroll limit is Maximum minus the visible parent height; when that is negative the
    ''' content fits and nothing moves. Otherwise the new value is clamped to [Minimum, limit] and
    ''' the picture's Top is set to minus the value. Example: Maximum 1000, parent 400, Value 550
    ''' and change +100 give 650, clamped to 600, so Top is −600.
    ''' </summary>
    Public Sub scrollPictureBox(scrollBar As VScrollBar, picBox As PictureBox, changeVal As Integer)
        Dim largestValueScrollbar = scrollBar.Maximum
        Dim picBoxHeight = picBox.Parent.Height
        largestValueScrollbar -= picBoxHeight
        If largestValueScrollbar < 0 Then
            Return
        End If

        Dim lowestValueScrollbar = scrollBar.Minimum
        Dim newPositionScrollbar = scrollBar.Value + changeVal
        If (newPositionScrollbar < lowestValueScrollbar) Then
            newPositionScrollbar = lowestValueScrollbar
        End If
        If (newPositionScrollbar > largestValueScrollbar) Then
            newPositionScrollbar = largestValueScrollbar
        End If
        scrollBar.Value = newPositionScrollbar
        picBox.Top = -scrollBar.Value


        ' Only the two info/notes panes move the slider highlight; the other picture boxes scroll
        ' without it.
        If picBox.Name.Equals(MainWindow.FillinContent.PicInfoNotesPane.Name) Or picBox.Name.Equals(MainWindow.FillinContent.PicInfoNotesPaneSecond.Name) Then
            hiliteCurrentSlider(scrollBar.Value, picBox)
        End If



    End Sub
    Public Sub hiliteCurrentSlider(scrollbarValue As Integer, ByRef picBox As PictureBox)
        Dim entry As DictionaryEntry
        Dim lastPositionBefore As Integer = -2 '-1 and negatives might get highlighted, so it must be -2
        Dim foundSlider As Boolean
        Dim containerID As String = ""
        foundSlider = False
        Dim sortedList As New SortedList
        For Each entry In AssessmentConfiguration.SliderPositions
            sortedList.Add(entry.Key, entry.Value)
        Next
        For Each entry In sortedList
            Dim currentScrollPointAtUpperQuarter = CInt(picBox.Parent.Height / 3) + scrollbarValue

            If CInt(entry.Value) >= currentScrollPointAtUpperQuarter And lastPositionBefore < currentScrollPointAtUpperQuarter Then Exit For
            lastPositionBefore = CInt(entry.Value)
            ' Positions of 0 or more always qualify. −1 qualifies only for the first key in order,
            ' and lower values never do.
            If CInt(entry.Value) > -1 Or (CInt(entry.Value) = -1 And sortedList.IndexOfKey(entry.Key) = 0) Then containerID = CStr(entry.Key)

            foundSlider = True
        Next
        ' With no qualifying entry no border is drawn; otherwise the control is found by id in the
        ' fill-in panel and cast to SliderControl.
        If Not String.IsNullOrEmpty(containerID) Then
            Dim currentSlider = CType(MainWindow.FillinContent.pnlFillin.Controls(containerID), SliderControl)
            currentSlider.showBorder()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Maps the active step content to a help keyword: Prepare "100", Fill-in "200", Analyze "300",
    ''' Reports "400", and "10" for Nothing or any other control. Matching uses the control Name, so
    ''' a different control with the same name as a step content gets that step's keyword.
    ''' </summary>
    Public Sub updateHelpProviderKeyv2(whichWindow As System.Windows.Forms.Form, which As System.Windows.Forms.Control)

        If IsNothing(which) Then
            MainWindow.HlpProviderMainWindow.SetHelpKeyword(whichWindow, "10")
            Return
        End If

        Select Case which.Name
            Case MainWindow.PrepareContent.Name
                MainWindow.HlpProviderMainWindow.SetHelpKeyword(whichWindow, "100")
            Case MainWindow.FillinContent.Name
                MainWindow.HlpProviderMainWindow.SetHelpKeyword(whichWindow, "200")
            Case MainWindow.AnalyzeContent.Name
                MainWindow.HlpProviderMainWindow.SetHelpKeyword(whichWindow, "300")
            Case MainWindow.ReportsContent.Name
                MainWindow.HlpProviderMainWindow.SetHelpKeyword(whichWindow, "400")
            Case Else
                MainWindow.HlpProviderMainWindow.SetHelpKeyword(whichWindow, "10")
        End Select
    End Sub

    ''' <summary>
    ''' Save, Save As and the special save also need the FeatureCanSaveFiles activation flag; Close
    ''' depends only on the argument. The PAM label is refreshed on every call.
    ''' </summary>
    Public Sub enableAssessmentSavingAndClosing(switchToEnabled As Boolean)
        MainWindow.ribbonButtonSave.Enabled = switchToEnabled And Activation.ActivationFeatures.FeatureCanSaveFiles
        MainWindow.ribbonButtonSaveAs.Enabled = switchToEnabled And Activation.ActivationFeatures.FeatureCanSaveFiles
        MainWindow.ribbonButtonSaveAsSpecial.Enabled = switchToEnabled And Activation.ActivationFeatures.FeatureCanSaveFiles
        MainWindow.ribbonButtonClose.Enabled = switchToEnabled
        setPAM()
    End Sub

    ''' <summary>
    ''' First clears the PAM labels and the shared PAM name and description. They are filled again
    ''' only for a loaded assessment whose TORRELIOIssueVersion is at least
    ''' MIN_TOOL_VERSION_TO_SHOW_PAM. The texts come from the current assessment language with break
    ''' tags replaced. A failure, such as a version string Version cannot parse, is logged; texts
    ''' already set stay, but the ribbon label stays hidden.
    ''' </summary>
    Private Sub setPAM()
        MainWindow.ribbonLabelPAM.Text = ""
        MainWindow.ribbonLabelPAM.Visible = False
        MainWindow.PAM_LABEL.Text = ""
        ToolConfiguration.CurrentPAMName = ""
        ToolConfiguration.CurrentPAMDescription = ""
        If Not IsNothing(assTool.Assessment) Then
            Try
                Dim actVersion As Version = New Version(assTool.Assessment.StandardTextsPD.TORRELIOIssueVersion)
                ' CompareTo is negative when the issue version is lower, e.g. 2.1 against 2.4, and
                ' the method returns with everything still cleared.
                Dim cmp = actVersion.CompareTo(New Version(Constants.QuestToolConstants.MIN_TOOL_VERSION_TO_SHOW_PAM))
                If (cmp < 0) Then
                    Return
                End If
                Dim langEntry As Lang
                langEntry = CType(assTool.Assessment.StandardTextsPD.StandardName.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Lang)
                Dim pamName = langEntry.ContentList.LangText
                pamName = assTool.replaceBreakTag(pamName)
                ToolConfiguration.CurrentPAMName = pamName
                langEntry = CType(assTool.Assessment.StandardTextsPD.StandardDescription.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Lang)
                Dim pamDescr = langEntry.ContentList.LangText
                pamDescr = assTool.replaceBreakTag(pamDescr)
                ToolConfiguration.CurrentPAMDescription = pamDescr
                MainWindow.ribbonLabelPAM.Text = "PAM: " & pamName
                MainWindow.PAM_LABEL.Text = pamDescr
                ' The 600×500 bitmap is only a measuring surface; its width is the wrap width, and
                ' that width plus 10 becomes the label width.
                Dim myBitmap As New Bitmap(600, 500)
                Dim myStringsize As SizeF = measureStringSize(pamDescr, ColorManager.Instance.FontTool.Font, myBitmap, Graphics.FromImage(myBitmap))
                Dim myStrings As ArrayList = MainWindowModule.PicBoxDrawing.wrapString(pamDescr, myBitmap.Width, ColorManager.Instance.FontTool.Font, myBitmap, Graphics.FromImage(myBitmap))

                ' At least one line, so an empty description still reserves one line of height.
                Dim strings As Integer = myStrings.Count
                If strings = 0 Then
                    strings = 1
                End If
                ' Height is the content font height times the wrapped line count plus 10. Example:
                ' 3 lines of a 16-pixel font give 58.
                MainWindow.PAM_LABEL.Size = New Size(myBitmap.Width + 10, ColorManager.Instance.FontContent.Font.Height * strings + 10)
                myBitmap.Dispose()
                myBitmap = Nothing
                MainWindow.ribbonLabelPAM.Visible = True
            Catch ex As Exception
                Logger.log(Me).Debug("could not set pam")
            End Try
        End If
    End Sub

    Private Sub updateOptionSettings()

    End Sub

#Region "Language methodes"
    ''' <summary>
    ''' Refills both assessment-language combos with matching but separate items, named and labelled
    ''' with the language key and using its value as tooltip. The SortedList yields languages in key
    ''' order. The item matching the current assessment language is selected in both combos as it is
    ''' added. With one language or none, both combos are disabled.
    ''' </summary>
    Public Sub setContainedLanguages()
        Dim cmbFill As C1.Win.C1Ribbon.RibbonComboBox
        Dim cmbPrep As C1.Win.C1Ribbon.RibbonComboBox = MainWindow.ribbonComboBoxPrepareAssessmentLanguage
        cmbFill = MainWindow.ribbonComboBoxFillinAssessmentLanguage
        cmbPrep.Items.ClearAndDisposeItems()
        cmbFill.Items.ClearAndDisposeItems()

        Dim myList As SortedList(Of String, String) = assTool.getAssessmentLanguageList(ToolConfiguration.CurrentToolLanguage.GuiLanguageId)

        For Each currentLang In myList
            Dim item As New C1.Win.C1Ribbon.RibbonButton
            item.Name = currentLang.Key
            item.Text = currentLang.Key
            item.ToolTip = currentLang.Value
            Dim item2 As New C1.Win.C1Ribbon.RibbonButton
            item2.Name = currentLang.Key
            item2.Text = currentLang.Key
            item2.ToolTip = currentLang.Value

            cmbPrep.Items.Add(item)
            cmbFill.Items.Add(item2)
            ' A failure while selecting is swallowed, so the loop still adds the remaining
            ' languages.
            Try
                If AssessmentConfiguration.CurrentAssessmentLanguageId = currentLang.Key Then
                    cmbPrep.SelectedIndex = cmbPrep.Items.Count - 1
                    cmbFill.SelectedIndex = cmbFill.Items.Count - 1
                End If
            Catch ex As Exception
            End Try
        Next

        If myList.Count > 1 Then
            cmbPrep.Enabled = True
            cmbFill.Enabled = True
        Else
            cmbPrep.Enabled = False
            cmbFill.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Accepts either a ribbon combo or a ComboBoxItem as sender. The new id becomes the current
    ''' assessment language and the assessment's starting language, and the other combo is synced.
    ''' Then hierarchy boxes, trees, sliders and tab views are rebuilt, and the current fill-in and
    ''' preview content reloaded, so all assessment texts appear in the new language.
    ''' </summary>
    Public Sub languageChanged(sender As Object, e As EventArgs)
        If TypeOf sender Is C1.Win.C1Ribbon.RibbonComboBox Then
            Dim languageCombo = DirectCast(sender, C1.Win.C1Ribbon.RibbonComboBox)
            AssessmentConfiguration.CurrentAssessmentLanguageId = languageCombo.SelectedItem.Name
            assTool.Assessment.GlobalAssessmentSettings.StartingLanguage = languageCombo.SelectedItem.Name
            If languageCombo.Equals(MainWindow.ribbonComboBoxPrepareAssessmentLanguage) Then
                MainWindow.ribbonComboBoxFillinAssessmentLanguage.SelectedIndex = languageCombo.SelectedIndex
            Else
                MainWindow.ribbonComboBoxPrepareAssessmentLanguage.SelectedIndex = languageCombo.SelectedIndex
            End If
        Else
            ' Any sender that is not a ribbon combo is cast directly to ComboBoxItem, so a sender
            ' of another type raises InvalidCastException here.
            Dim langItem = DirectCast(sender, Torrelio.QuestTool.SupportingControls.ComboBoxItem)
            AssessmentConfiguration.CurrentAssessmentLanguageId = langItem.Id
            assTool.Assessment.GlobalAssessmentSettings.StartingLanguage = langItem.Id
            ' The id string is passed to Items.IndexOf; when no item equals that string, the
            ' result is −1.
            MainWindow.ribbonComboBoxPrepareAssessmentLanguage.SelectedIndex = MainWindow.ribbonComboBoxPrepareAssessmentLanguage.Items.IndexOf(AssessmentConfiguration.CurrentAssessmentLanguageId)
            MainWindow.ribbonComboBoxFillinAssessmentLanguage.SelectedIndex = MainWindow.ribbonComboBoxFillinAssessmentLanguage.Items.IndexOf(AssessmentConfiguration.CurrentAssessmentLanguageId)

        End If
        MainWindowModule.FlexGridGui.setHierarchyLevelBoxes()


        MainWindowModule.FlexGridGui.resetPrepareTrees()
        MainWindowModule.FlexGridGui.resetFillInTrees()

        ' Each existing slider control, found by slider id in the fill-in panel, is hidden and
        ' disposed before setSliders creates new ones; ids with no control are skipped.
        Dim maxSl As Integer
        maxSl = assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count
        Dim sliderItr As Integer
        For sliderItr = 0 To maxSl - 1
            Dim currentSlider As ISlider = CType(assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider(sliderItr), Slider)
            Dim sliderCtrl = CType(MainWindow.FillinContent.pnlFillin.Controls(currentSlider.SliderId), SliderControl)
            If sliderCtrl IsNot Nothing Then
                sliderCtrl.Visible = False
                sliderCtrl.Dispose()
            End If
        Next

        MainWindowModule.FillInGui.setSliders()

        MainWindowModule.FlexGridGui.prepareTabChanged(CStr(MainWindow.PrepareContent.TabProcessChoice.SelectedIndex))
        MainWindowModule.FlexGridGui.fillInTabChanged(CStr(MainWindow.FillinContent.TabNavigation.SelectedIndex))

        If Not IsNothing(assTool.CurrentProcess) Then
            If assTool.CurrentProcess.ProcessId.EndsWith(".GQ") Then
                assTool.LoadCurrentFillGQ(assTool.CurrentProcess.ProcessId)
            Else
                assTool.LoadCurrentFillInProcess(assTool.CurrentProcess.ProcessId)
            End If
        End If
        If Not IsNothing(assTool.CurrentPreviewProcess) Then
            If assTool.CurrentPreviewProcess.ProcessId.EndsWith(".GQ") Then
                assTool.LoadCurrentPreviewGQ(assTool.CurrentPreviewProcess.ProcessId)
            Else
                assTool.LoadCurrentPreviewProcess(assTool.CurrentPreviewProcess.ProcessId)
            End If
        End If

        ' The charts tree is rebuilt for the new language while the previously selected row is
        ' written back.
        Dim grid = MainWindow.AnalyzeContent.FlexGridCharts
        Dim selectedRow = grid.RowSel
        MainWindowModule.FlexGridGui.resetChartsTree()

        grid.Row = selectedRow
        grid.RowSel = selectedRow

        If MainWindow.ribbonMain.SelectedTab.Name = MainWindow.ribbonTabStep3.Name Then
            MainWindowModule.FlexGridGui.flexGridChartsSelected(MainWindow.AnalyzeContent.FlexGridCharts)
        End If
        ' Runs last, so the PAM name and description are read in the newly chosen assessment
        ' language.
        setPAM()
    End Sub

    ''' <summary>
    ''' Choice order: a non-empty StartingLanguage in the assessment wins. Otherwise "en-GB" is used
    ''' when offered, or else the first key of the sorted list. Example: list {de-DE, fr-FR} with no
    ''' starting language gives de-DE. An empty list keeps "en-GB". The operator must already hold
    ''' an assessment, as its settings are read without a check.
    ''' </summary>
    Public Sub setInitialAssessmentLanguage()
        AssessmentConfiguration.CurrentAssessmentLanguageId = "en-GB"
        Dim myList As SortedList(Of String, String) = assTool.getAssessmentLanguageList(ToolConfiguration.CurrentToolLanguage.GuiLanguageId)
        If Not myList.ContainsKey("en-GB") Then
            For Each currentLang In myList
                AssessmentConfiguration.CurrentAssessmentLanguageId = currentLang.Key
                Exit For
            Next
        End If

        If Not String.IsNullOrEmpty(assTool.Assessment.GlobalAssessmentSettings.StartingLanguage) Then
            AssessmentConfiguration.CurrentAssessmentLanguageId = assTool.Assessment.GlobalAssessmentSettings.StartingLanguage
        End If


    End Sub

#End Region

#Region "Merge"


    ''' <summary>
    ''' Clears the search lists and shows the merge options dialog modally, owned by the main
    ''' window. Cancel and Abort dispose the dialog and return, and other results outside OK and Yes
    ''' do nothing. On OK or Yes the dialog's fields are copied into a MergeOptions object, which is
    ''' handed to the merge operator.
    ''' </summary>
    Public Sub mergeAssessments()
        MainWindowModule.SearchGui.clearAllLists()
        Dim mergeDialog As New MergeOptionsForm()
        mergeDialog.Owner = MainWindow
        Select Case mergeDialog.ShowDialog()
            Case DialogResult.Cancel, DialogResult.Abort
                mergeDialog.Dispose()
                Return
            Case DialogResult.OK, DialogResult.Yes
                ' The dialog is hidden and both windows repainted before the merge starts, so the
                ' dialog no longer covers the main window.
                mergeDialog.Hide()
                mergeDialog.Refresh()
                MainWindow.Refresh()

                Dim myMergeOptions = New Merging.MergeOptions()

                myMergeOptions.PathToFile = mergeDialog.txtPathToFile.Text
                myMergeOptions.PrefixCurrent = mergeDialog.txtPrefixCurrentQuest.Text.Trim
                myMergeOptions.PrefixMergeFile = mergeDialog.txtPrefixMergeFile.Text.Trim
                myMergeOptions.MergeType = mergeDialog.MergeType
                myMergeOptions.IncludeRatings = mergeDialog.chkRatings.Checked
                myMergeOptions.IncludeNotes = mergeDialog.chkNotes.Checked
                myMergeOptions.CombineNotes = mergeDialog.chkCombineNotes.Checked
                myMergeOptions.AppendPrefixToNotes = mergeDialog.chkAppendPrefixToNotes.Checked
                myMergeOptions.IncludeInspections = mergeDialog.chkInspections.Checked
                myMergeOptions.IncludeAttributeRating = mergeDialog.chkIncludeAttributeRating.Checked

                ' Automatic merge reads the priority, empty-only and append options plus the first
                ' scope combo. Step-by-step reads its own scope option, the second combo and the
                ' second general-questions box. Options that a merge type does not set keep their
                ' MergeOptions values.
                Select Case mergeDialog.MergeType
                    Case Merging.MergeOptions.MergeTypes.AutomaticMerge
                        myMergeOptions.OnlyIfFirstIsEmpty = mergeDialog.chkOnlyWhenFirstIsEmpty.Checked

                        If mergeDialog.optPriorityMyQuest.Checked Then
                            myMergeOptions.Priority = Merging.MergeOptions.Priorities.CurrentQuestionnaire
                        Else
                            myMergeOptions.Priority = Merging.MergeOptions.Priorities.ImportedQuestionnaire
                        End If

                        myMergeOptions.AppendValuesToProcess = mergeDialog.chkAppenUserValuesToFirstProcess.Checked
                        Dim selectedItem = CType(mergeDialog.cmbWhatToMerge.SelectedItem, Torrelio.QuestTool.SupportingControls.ComboBoxItem)
                        ' The selected item's Id is converted to the MergeScope enum, so a scope
                        ' item must be selected in the dialog.
                        myMergeOptions.WhatToMerge = CType(selectedItem.Id, Merging.MergeOptions.MergeScope)
                        myMergeOptions.IncludeGeneralQuestions = mergeDialog.chkIncludeGeneralQuestions.Checked
                        myMergeOptions.IncludeChartingValues = mergeDialog.chkIncludeChartingValues.Checked

                    Case Merging.MergeOptions.MergeTypes.StepByStepMerge
                        If mergeDialog.optStepByStepAllValues.Checked Then
                            myMergeOptions.StepByStepScope = Merging.MergeOptions.MergeStepByStepScopes.AllUserFields
                        Else
                            myMergeOptions.StepByStepScope = Merging.MergeOptions.MergeStepByStepScopes.DifferentValues
                        End If

                        Dim selectedItem = CType(mergeDialog.cmbWhatToMergeSecond.SelectedItem, Torrelio.QuestTool.SupportingControls.ComboBoxItem)
                        myMergeOptions.WhatToMerge = CType(selectedItem.Id, Merging.MergeOptions.MergeScope)
                        myMergeOptions.IncludeGeneralQuestions = mergeDialog.chkIncludeGeneralQuestionsSecond.Checked


                End Select

                ' While the split screen is shown, a step-by-step merge is refused with a message
                ' and nothing is merged.
                If CBool(assTool.UserSettings.ShowSplitScreen) Then

                    If myMergeOptions.MergeType = Merging.MergeOptions.MergeTypes.StepByStepMerge Then

                        MessageBoxes.showInfoMessageBox(My.Resources.mergeMsgNoSplitScreen, My.Resources.mergeMerging)
                        Return
                    End If
                End If


                ' In the expanded fill-in view, a step-by-step merge runs without attribute
                ' ratings after telling the user.
                If MainWindowModule.FillInGui.FillInExpanded AndAlso myMergeOptions.MergeType = Merging.MergeOptions.MergeTypes.StepByStepMerge AndAlso myMergeOptions.IncludeAttributeRating Then
                    MessageBoxes.showInfoMessageBox(My.Resources.mergeMsgCannotMergeAttributeRatings, My.Resources.mergeMerging)
                    myMergeOptions.IncludeAttributeRating = False
                End If
                ' Runs for both merge types once the checks above pass.
                assTool.MergeOperator.mergeAssessment(myMergeOptions)

        End Select
    End Sub
#End Region
    ''' <summary>
    ''' Writes the flag straight through to assTool.IsDebugMode; initializeGui passes False.
    ''' </summary>
    Private Sub setIsDebugMode(ByVal isIt As Boolean)

        If isIt Then
            assTool.IsDebugMode = True
        Else
            assTool.IsDebugMode = False
        End If
    End Sub
    ''' <summary>
    ''' Same window object as passed to the constructor; changeVisualStyle and setGridRenderers
    ''' reach the window through this field.
    ''' </summary>
    Dim _mainWindowRef As MainWindow = Nothing

    ''' <summary>
    ''' False until setColorSettings has added its data bindings, and never reset, so each instance
    ''' adds those bindings once.
    ''' </summary>
    Dim _ColorsInitialized As Boolean = False

    Private _pamLabel As Label = Nothing

End Class
End Namespace
