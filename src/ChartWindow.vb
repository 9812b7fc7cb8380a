Option Explicit On

Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolSettings


'*****************************************************************************
' Class:  ChartWindow
'*****************************************************************************
Public Class ChartWindow
    '*****************************************************************************
    ' globals
    ' </summary>  
    Dim _MainFontSizeRememberer As Integer = 0
    '*****************************************************************************
    ' MainFontSizeRememberer
    ' 
    ' <value>the font size of the main program</value> used to set it later on again
    '*****************************************************************************
    Property MainFontSizeRememberer As Integer
        Get
            Return _MainFontSizeRememberer
        End Get
        Set(value As Integer)
            _MainFontSizeRememberer = value
        End Set
    End Property

    '*****************************************************************************
    ' ChartWindow()
    '
    ' </summary>
    '*****************************************************************************
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        setColors()
        ' initialize reads My.Forms.MainWindow, so constructing this form uses the main window's
        ' default instance. If that instance does not exist yet, My.Forms creates it.
        initialize()

    End Sub

    '*****************************************************************************
    ' setColors
    '
    ' </summary>
    '*****************************************************************************
    Private Sub setColors()


        ' BackColor is bound to ColorManager, so it follows ControlBackColor whenever the source
        ' raises change notification.
        Me.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "ControlBackColor"))
        ' chartingcomponent
        ChartingComponent.Header.Style.Font = ColorManager.Instance.FontMenuCaption.Font


        ' Ribbon and status bar fonts are bound and follow later changes. The chart header font
        ' above is copied once, so a later menu caption font change does not reach an open chart
        ' window.
        C1Ribbon1.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontMenu, "Font"))
        C1StatusBar1.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontMenu, "Font"))

    End Sub

    '*****************************************************************************
    ' initialize
    '
    ' </summary>
    '*****************************************************************************
    Private Sub initialize()

        Me.Text = ToolConfiguration.ToolName


        ' combobox
        ribbonComboBoxAnalyzeWhatToShow.Items.Clear()
        ' The order of these items is significant. SelectedIndex 0 to 2 is passed unchanged to
        ' whatToShowChanged, so item i must match what index i means there. The designer's
        ' MaxDropDownItems of 3 matches this count.
        ribbonComboBoxAnalyzeWhatToShow.Items.Add(My.Resources.mainWindowCmbWhatToShowItem0)
        ribbonComboBoxAnalyzeWhatToShow.Items.Add(My.Resources.mainWindowCmbWhatToShowItem1)
        ribbonComboBoxAnalyzeWhatToShow.Items.Add(My.Resources.mainWindowCmbWhatToShowItem2)

        ' set images for navigation buttons
        ribbonButtonAnalyzeNavFirst.LargeImage = ImageNameConstants.getImage("first.png")
        ribbonButtonAnalyzeNavBack.LargeImage = ImageNameConstants.getImage("back.png")
        ribbonButtonAnalyzeNavNext.LargeImage = ImageNameConstants.getImage("next.png")
        ribbonButtonAnalyzeNavLast.LargeImage = ImageNameConstants.getImage("last.png")

        ' set helpProvider info for helpNavigator
        HlpProviderChartsFullscreen.HelpNamespace = PathConstants.Instance.GetHelpFilePath()

        Me.HlpProviderChartsFullscreen.SetShowHelp(Me, True)
        ' With TopicId, the keyword "310" is used as a numeric topic ID in the help file, not as a
        ' search keyword.
        Me.HlpProviderChartsFullscreen.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        ' Link to the appropriate help file entry
        Me.HlpProviderChartsFullscreen.SetHelpKeyword(Me, "310")
       
        ' plot chart
        Dim displayColumnNum As Integer = 1
        ' The chart shown on open comes from the selected row of the main window's chart grid.
        ' Columns 1 and 2 of that row are passed as the two strings DisplayChart takes, so the
        ' grid must already be filled and positioned before this form is built.
        With My.Forms.MainWindow.AnalyzeContent.FlexGridCharts
            ' Only non-node rows are charted. If a tree node row is selected, DisplayChart is not
            ' called and the window opens without loading a chart.
            If (.Rows(.Row).IsNode = False) Then
                AssessmentTool.DisplayChart(CStr(.Item(.Row, displayColumnNum)), CStr(.Item(.Row, 2)), Me.ChartingComponent)
            End If
        End With

        ' The separator is hidden only when the main window uses Office2007Blue. The style is read
        ' once at construction, so a later style change is not reflected here.
        If My.Forms.MainWindow.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Blue Then
            RibbonSeparator51.HiddenMode = True
        Else
            If RibbonSeparator51.HiddenMode = True Then
            End If
        End If

        ' initialize status bar
        updateStatusLabels()

    End Sub

    '*****************************************************************************
    ' updateStatusLabels
    '
    ' </summary>
    '*****************************************************************************
    Public Sub updateStatusLabels()
        ' Both labels are copied from the main window's status labels, not computed here. They are
        ' only as current as those labels are when this is called, which is why every navigation
        ' handler calls it.
        Me.StatusLabelFontSize.Text = My.Forms.MainWindow.StatusLabelAnalyzeFontSize.Text
        Me.StatusLabelCurrentChartId.Text = My.Forms.MainWindow.StatusLabelAnalyzeCurrentChartId.Text
    End Sub

    '*****************************************************************************
    ' ribbonButtonAnalyzeNavFirst_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonButtonAnalyzeNavFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeNavFirst.Click
        ' updateStatusLabels copies the main window's labels, so it runs after goToChart to pick
        ' up whatever goToChart left there.
        goToChart(ChartingComponent, "first")
        updateStatusLabels()
    End Sub

    '*****************************************************************************
    ' ribbonButtonAnalyzeNavBack_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonButtonAnalyzeNavBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeNavBack.Click
        goToChart(ChartingComponent, "previous")
        updateStatusLabels()
    End Sub

    '*****************************************************************************
    ' ribbonButtonAnalyzeNavNext_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonButtonAnalyzeNavNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeNavNext.Click
        goToChart(ChartingComponent, "next")
        updateStatusLabels()
    End Sub

    '*****************************************************************************
    ' ribbonButtonAnalyzeNavLast_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonButtonAnalyzeNavLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeNavLast.Click
        goToChart(ChartingComponent, "last")
        updateStatusLabels()
    End Sub

    '*****************************************************************************
    ' StatusLabelCurrentChartId_MouseEnter
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Dim _ChartIdMouseOver As Boolean = False
    ''' <summary>
    ''' Hover state is tracked here because the click event comes from the status bar as a whole,
    ''' not from the label.
    ''' </summary>
    Private Sub StatusLabelCurrentChartId_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabelCurrentChartId.MouseEnter
        ' tooltip
        _ChartIdMouseOver = True
    End Sub

    '*****************************************************************************
    ' StatusLabelAnalyzeCurrentChartId_MouseLeave
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub StatusLabelAnalyzeCurrentChartId_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabelCurrentChartId.MouseLeave
        ' tooltip
        _ChartIdMouseOver = False

    End Sub

    '*****************************************************************************
    ' C1StatusBar1_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub C1StatusBar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1StatusBar1.Click
        ' The click is handled on the whole status bar, so the hover flag restricts copying to
        ' clicks over the chart ID label. A click elsewhere on the bar, or on an empty ID, copies
        ' nothing.
        If _ChartIdMouseOver AndAlso Not String.IsNullOrEmpty(StatusLabelCurrentChartId.Text) Then
            AnalyzeGui.copyChartIdToClipboard(StatusLabelCurrentChartId.Text)
        End If
    End Sub

    '*****************************************************************************
    ' ToolStripButtonCopyChartToClipboard_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ToolStripButtonCopyChartToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeCopyToClipboard.Click

        ' new solution without "use_pictureformat" in windows
        ' see microsoft kb article
        AnalyzeGui.copyChartToClipboard(ChartingComponent)

    End Sub

    '*****************************************************************************
    ' ToolStripButtonCloseFullScreen_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ToolStripButtonCloseFullScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ribbonButtonCloseFullScreen.Click
        ' The close button hides the form instead of closing it, so the same instance can be shown
        ' again. The main window's full-screen toggle is released so it matches the hidden state.
        Me.Hide()
        My.Forms.MainWindow.ribbonToggleButtonAnalyzeFullScreen.Pressed = False
        Me.Parent = Nothing
    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonAnalyzeValuesPercent_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonAnalyzeValuesPercent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeValuesPercent.Click
        ' ensure that if unpressed, uncheck all
        If (Not ribbonToggleButtonAnalyzeValuesPercent.Pressed _
            AndAlso Not ribbonToggleButtonAnalyzeValuesRating.Pressed) Then
            ' Percent and Rating share the toggle group "Values", so at most one is pressed.
            ' Clicking the pressed one releases it and leaves both off. The PressedButtonChanged
            ' handlers only act on a press, so that case is caught here on Click and mapped to
            ' None.
            AnalyzeGui.showValuesChanged(RegistryName.ValueChartsShowValuesNone, ChartingComponent)
            ' gilt auch noch für fullscreen
        End If

    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonAnalyzeValuesPercent_PressedButtonChanged
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonAnalyzeValuesPercent_PressedButtonChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeValuesPercent.PressedButtonChanged
        ' Only a press applies a setting; a release does nothing here. When switching within the
        ' group, the value is therefore applied once, for the newly pressed button.
        If ribbonToggleButtonAnalyzeValuesPercent.Pressed Then
            AnalyzeGui.showValuesChanged(RegistryName.ValueChartsShowValuesPercent, ChartingComponent)
            ' gilt auch noch für fullscreen
        End If
    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonAnalyzeValuesRating_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonAnalyzeValuesRating_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeValuesRating.Click
        ' ensure that if unpressed, uncheck all
        If (Not ribbonToggleButtonAnalyzeValuesPercent.Pressed _
            AndAlso Not ribbonToggleButtonAnalyzeValuesRating.Pressed) Then
            ' Same rule as the Percent click: if both value buttons end up released, the chart
            ' falls back to showing no values.
            AnalyzeGui.showValuesChanged(RegistryName.ValueChartsShowValuesNone, ChartingComponent)
            ' gilt auch noch für fullscreen
        End If

    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonAnalyzeValuesRating_PressedButtonChanged
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonAnalyzeValuesRating_PressedButtonChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeValuesRating.PressedButtonChanged
        If ribbonToggleButtonAnalyzeValuesRating.Pressed Then
            AnalyzeGui.showValuesChanged(RegistryName.ValueChartsShowValuesRating, ChartingComponent)
            ' gilt auch noch für fullscreen
        End If
    End Sub

    '*****************************************************************************
    ' ribbonComboBoxAnalyzeWhatToShow_SelectedIndexChanged
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonComboBoxAnalyzeWhatToShow_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonComboBoxAnalyzeWhatToShow.SelectedIndexChanged
        With ribbonComboBoxAnalyzeWhatToShow
            AnalyzeGui.whatToShowChanged(.SelectedIndex, ChartingComponent)
        End With
    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonAnalyzeShow3D_PressedButtonChanged
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonAnalyzeShow3D_PressedButtonChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeShow3D.PressedButtonChanged
        ' 3D and fill have no toggle group and are independent, so the pressed state is passed on
        ' directly in both directions.
        AnalyzeGui.show3D(ribbonToggleButtonAnalyzeShow3D.Pressed, ChartingComponent)
    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonAnalyzeShowFilled_PressedButtonChanged
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonAnalyzeShowFilled_PressedButtonChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeShowFilled.PressedButtonChanged
        AnalyzeGui.showFilledChanged(ribbonToggleButtonAnalyzeShowFilled.Pressed, ChartingComponent)
    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonAnalyzeHorizontal_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonAnalyzeHorizontal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeHorizontal.Click
        ' ensure that this button is not untoggled by clicking
        If (Not ribbonToggleButtonAnalyzeHorizontal.Pressed) Then
            ' One orientation must always be pressed. Re-pressing after a click turns a click on
            ' the active orientation into a no-op instead of leaving neither selected.
            ribbonToggleButtonAnalyzeHorizontal.Pressed = True
        End If
    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonAnalyzeHorizontal_PressedButtonChanged
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonAnalyzeHorizontal_PressedButtonChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeHorizontal.PressedButtonChanged
        ' As with the value buttons, only a press applies an orientation, so the release of the
        ' other button in "ChartOrientation" does not apply anything.
        If ribbonToggleButtonAnalyzeHorizontal.Pressed Then
            AnalyzeGui.orientationChanged(RegistryName.ValueChartsAxisHorizontal, ChartingComponent)
        End If
    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonAnalyzeVertical_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonAnalyzeVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeVertical.Click
        ' ensure that this button is not untoggled by clicking
        If (Not ribbonToggleButtonAnalyzeVertical.Pressed) Then
            ' Same guard as the horizontal button, so a click never leaves the chart without an
            ' orientation.
            ribbonToggleButtonAnalyzeVertical.Pressed = True
        End If
    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonAnalyzeVertical_PressedButtonChanged
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonAnalyzeVertical_PressedButtonChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonAnalyzeVertical.PressedButtonChanged
        If ribbonToggleButtonAnalyzeVertical.Pressed Then
            AnalyzeGui.orientationChanged(RegistryName.ValueChartsAxisVertical, ChartingComponent)
        End If
    End Sub

    '*****************************************************************************
    ' ribbonButtonAnalyzeFontBigger_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonButtonAnalyzeFontBigger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeFontBigger.Click
        AnalyzeGui.fontChanged(ChartingComponent, True)
        ' The size shown is read from AnalyzeGui after fontChanged, so it reflects the new size as
        ' AnalyzeGui holds it, not the chart's font.
        StatusLabelFontSize.Text = CStr(AnalyzeGui.actualfontsize)
    End Sub

    '*****************************************************************************
    ' ribbonButtonAnalyzeFontSmaller_Click
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonButtonAnalyzeFontSmaller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonButtonAnalyzeFontSmaller.Click
        AnalyzeGui.fontChanged(ChartingComponent, False)
        ' Read after fontChanged for the same reason as the bigger button.
        StatusLabelFontSize.Text = CStr(AnalyzeGui.actualfontsize)
    End Sub

    '*****************************************************************************
    ' ChartWindow_FormClosing
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ChartWindow_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Unlike the close button, this path does not release the main window's toggle. It sets
        ' FullScreenClosedByOther on the main window instead.
        My.Forms.MainWindow.FullScreenClosedByOther = True
        Me.Hide()
        Me.Parent = Nothing
    End Sub

    '*****************************************************************************
    ' ribbonToggleButtonUseAliasAsHeader_PressedButtonChanged
    '
    ' <param name="sender"></param> sender of the event
    ' <param name="e"></param> arguments of the event
    '*****************************************************************************
    Private Sub ribbonToggleButtonUseAliasAsHeader_PressedButtonChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonToggleButtonUseAliasAsHeader.PressedButtonChanged
        If (Not IsNothing(AnalyzeGui)) Then
            AnalyzeGui.UseAliasAsHeader(ribbonToggleButtonUseAliasAsHeader.Pressed, ChartingComponent)
        End If 'end if isnothing (analyzegui)
    End Sub

End Class
