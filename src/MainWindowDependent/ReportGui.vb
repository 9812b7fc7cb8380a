' Drives the Reports tab of the main window for the operator passed in. It fills the
' process-choice combo, button images and custom-template controls according to activation
' features, and builds the description intensity combo from the current tool language. Each report
' command runs demo, licence or installation checks before asking the operator to generateReport
' with a report type. The setting handlers write each value both into assTool.UserSettings and
' through ChangedUserSetting under the matching registry key, so both copies stay equal.
Imports Torrelio.Constants.RegistryConst
Imports Torrelio.Constants.ImageNameConstants
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.ToolFunctions
Imports Torrelio.Activation
Namespace MainWindowDependent
Public Class ReportGui
#Region "Members"
    Private assTool As IQuestToolOperator

#End Region


#Region "Constructor"
    Sub New(ByRef assTool As IQuestToolOperator)

        Me.assTool = assTool

    End Sub

#End Region


#Region "Public Functions"
    ''' <summary>
    ''' Resets every Reports tab control to a known state, so it can be called again without
    ''' leftover items or visibility.
    ''' </summary>
    Public Sub initializeReportContent()
        With MainWindow.ReportsContent.CmbReportHTMLWhichProcesses
            .Items.Clear()
            .Items.Add(My.Resources.cmbItemGenerateSelectedProcesses)

            .Items.Add(My.Resources.cmbItemGenerateAnsweredProcesses)
            ' Defaults to the first entry, the selected-processes choice.
            .SelectedIndex = 0
        End With

        Dim image As Image = Constants.ImageNameConstants.getImage("reportWinWord.gif")
        MainWindow.ReportsContent.btnReportGenerateWordReport.Image = image

        image = Constants.ImageNameConstants.getImage("reportHtml.gif")
        MainWindow.ReportsContent.btnReportGenerateHTMLReport.Image = image

        image = Constants.ImageNameConstants.getImage("reportPowerPoint.gif")
        MainWindow.ReportsContent.btnReportGeneratePowerPointReport.Image = image

        image = Constants.ImageNameConstants.getImage("reportExcel.gif")
        MainWindow.ReportsContent.btnReportGenerateExcelReport.Image = image

        image = Constants.ImageNameConstants.getImage("cancelReportIcon.png")
        MainWindow.btnCancelReport.Image = image

        MainWindow.ReportsContent.btnRefreshWordTemplates.BackgroundImage = Constants.ImageNameConstants.getImage("refresh.png")
        MainWindow.ReportsContent.btnRefreshPowerPointTemplates.BackgroundImage = Constants.ImageNameConstants.getImage("refresh.png")

        ' The custom-template hints and refresh buttons start cleared and hidden. Each pair is
        ' switched on only if its activation feature is present.
        MainWindow.ReportsContent.lblCustomTemplatesWordInfo.Text = ""
        MainWindow.ReportsContent.lblCustomTemplatesWordInfo.Visible = False
        MainWindow.ReportsContent.btnRefreshWordTemplates.Visible = False

        MainWindow.ReportsContent.lblCustomTemplatesPowerPointInfo.Text = ""
        MainWindow.ReportsContent.lblCustomTemplatesPowerPointInfo.Visible = False
        MainWindow.ReportsContent.btnRefreshPowerPointTemplates.Visible = False

        If ActivationFeatures.FeatureReportCustomWordTemplates Then
            MainWindow.ReportsContent.lblCustomTemplatesWordInfo.Text = My.Resources.customTemplatesInfoText
            MainWindow.ReportsContent.lblCustomTemplatesWordInfo.Visible = True
            MainWindow.ReportsContent.btnRefreshWordTemplates.Visible = True
        End If

        If ActivationFeatures.FeatureReportCustomPowerPointTemplates Then
            MainWindow.ReportsContent.lblCustomTemplatesPowerPointInfo.Text = My.Resources.customTemplatesInfoText
            MainWindow.ReportsContent.lblCustomTemplatesPowerPointInfo.Visible = True
            MainWindow.ReportsContent.btnRefreshPowerPointTemplates.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the intensity combo with one button per language description, in list order. The
    ''' stored DescriptionIntensity is then used as the item index.
    ''' </summary>
    Public Sub setIntensityValuesForReport()

        Dim descriptions As Integer = ToolConfiguration.CurrentToolLanguage.Descriptions.Description.Count
        MainWindow.ribbonComboBoxReportsDescription.Items.ClearAndDisposeItems()
        Dim i As Int32
        For i = 0 To descriptions - 1
            Dim descr As Intensity = CType(ToolConfiguration.CurrentToolLanguage.Descriptions.Description.Item(i), Intensity)

            Dim newButton As C1.Win.C1Ribbon.RibbonButton = New C1.Win.C1Ribbon.RibbonButton()

            newButton.Text = descr.Name

            MainWindow.ribbonComboBoxReportsDescription.Items.Add(newButton)
        Next
        Dim selectedIntensityNr As Integer = 0
        ' An unparsable stored value leaves the freshly filled combo without a chosen index. An
        ' index past the end falls back to 0; with three items, "2" selects the third and "5"
        ' selects the first.
        If Int32.TryParse(assTool.UserSettings.DescriptionIntensity, selectedIntensityNr) Then
            If MainWindow.ribbonComboBoxReportsDescription.Items.Count > selectedIntensityNr Then
                MainWindow.ribbonComboBoxReportsDescription.SelectedIndex = selectedIntensityNr
            Else
                MainWindow.ribbonComboBoxReportsDescription.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks run in order: a demo build shows the demo box first, then Word must be installed,
    ''' then the Word report feature must be active.
    ''' </summary>
    Public Sub generateWordReport()
        If Torrelio.Activation.ActivationFeatures.isDemoVersion Then
            MessageBoxes.showDemoVersionMessageBox()
        Else
            If WordIsInstalled Then
                If Torrelio.Activation.ActivationFeatures.FeatureGenerateWordReport Then
                    assTool.generateReport(IQuestToolOperator.EnumReportType.WordReport)
                Else
                    MessageBoxes.showInfoMessageBox(My.Resources.msgFeatureNotActivated, My.Resources.msgInformationTitle)
                End If
            Else
                MessageBoxes.showInfoMessageBox(My.Resources.msgErrorWordnotFound, My.Resources.msgReportingWordCaption)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other commands, the feature flag is checked first; the demo state only chooses
    ''' which message is shown when the feature is off.
    ''' </summary>
    Public Sub generateHTMLReport()
        If ActivationFeatures.FeatureGenerateHTMLReport Then
            assTool.generateReport(IQuestToolOperator.EnumReportType.HTMLReport)
        Else
            If ActivationFeatures.isDemoVersion() Then
                MessageBoxes.showDemoVersionMessageBox()
            Else
                MessageBoxes.showInfoMessageBox(My.Resources.msgFeatureNotActivated)
            End If
        End If
    End Sub
    Public Sub generatePowerPointReport()
        If Torrelio.Activation.ActivationFeatures.isDemoVersion Then
            MessageBoxes.showDemoVersionMessageBox()
        Else

            If Torrelio.Activation.ActivationFeatures.FeatureGeneratePowerPointReport Then
                assTool.generateReport(IQuestToolOperator.EnumReportType.PowerPointReport)
            Else
                MessageBoxes.showInfoMessageBox(My.Resources.msgFeatureNotActivated, My.Resources.msgInformationTitle)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the demo state gates this report type; no feature flag is consulted.
    ''' </summary>
    Public Sub generateExcelReport()
        If ActivationFeatures.isDemoVersion() Then
            MessageBoxes.showDemoVersionMessageBox()
        Else
            assTool.generateReport(IQuestToolOperator.EnumReportType.ExcelReport)
        End If
    End Sub
    ''' <summary>
    ''' Demo builds get the demo box; otherwise a feature flag decides between generating the MS
    ''' Excel report and the not-activated message.
    ''' </summary>
    Public Sub generateMSExcelReport()
        If Torrelio.Activation.ActivationFeatures.isDemoVersion Then
            MessageBoxes.showDemoVersionMessageBox()
        Else
            If Torrelio.Activation.ActivationFeatures.FeatureGenerateWordReport Then
                assTool.generateReport(IQuestToolOperator.EnumReportType.MSExcelReport)
            Else
                MessageBoxes.showInfoMessageBox(My.Resources.msgFeatureNotActivated, My.Resources.msgInformationTitle)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Asks the operator for identifiers only once both the operator and its assessment are set.
    ''' </summary>
    Public Sub getAllIdentifiers()
        If Not IsNothing(assTool) AndAlso Not IsNothing(assTool.Assessment) Then
            assTool.getIdentifiers()
        End If
    End Sub
    ''' <summary>
    ''' Booleans are stored as their ToString text, "True" or "False", both in UserSettings and
    ''' under the registry key.
    ''' </summary>
    Public Sub standardSequenceChanged(selected As Boolean)
        assTool.UserSettings.ReportUseStandardSequence = selected.ToString
        Call ChangedUserSetting(RegistryName.KeyReportUseStandardSequence, selected.ToString)
    End Sub
    Public Sub includeNotesChanged(selected As Boolean)
        assTool.UserSettings.ReportIncludeNotes = selected.ToString
        Call ChangedUserSetting(RegistryName.KeyReportIncludeNotes, selected.ToString)
    End Sub

    Public Sub includeChartsLegendChanged(selected As Boolean)
        assTool.UserSettings.ReportIncludeChartsLegend = selected.ToString
        Call ChangedUserSetting(RegistryName.KeyReportIncludeChartsLegend, selected.ToString)
    End Sub
    ''' <summary>
    ''' The value is stored unchanged in both places, with no check of its content.
    ''' </summary>
    Public Sub showValuesChanged(showValues As String)
        assTool.UserSettings.ReportingShowValues = showValues
        Call ChangedUserSetting(RegistryName.KeyReportingShowValues, showValues)
    End Sub



#End Region


End Class
End Namespace
