' Connects the analysis screen's controls to the charting engine and to the stored user settings.
' Most chart-option handlers do three things: they set the matching property on
' assTool.ChartingEngine, redraw the given chart component through displayCurrentChart, and write
' the choice to assTool.UserSettings and, through ChangedUserSetting, to a registry key. When no
' charting engine exists they skip the redraw, and most of them still save the setting. Other
' members read the selected chart's id and name from the charts grid to store per-chart values,
' build legend group boxes from rating-scale steps or legend definitions, copy the chart to the
' clipboard, and mirror ribbon states between the main window and a separate chart window.
Imports Torrelio.QuestTool.ChartingEngine
Imports Torrelio.QuestTool.ReportingDxBackend
Imports Torrelio.QuestTool.Reporting.Constants
Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.MainWindowDependent
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Logging

Namespace MainWindowDependent
Public Class AnalyzeGui

    ''' <summary>
    ''' Supplies the charting engine, user settings, assessment data and per-chart value store to
    ''' most members; set once by the constructor and never replaced.
    ''' </summary>
    Dim assTool As IQuestToolOperator

    ''' <summary>
    ''' Holds the size last chosen by fontChanged, written after the same value is stored as the
    ''' engine's main font size.
    ''' </summary>
    Public actualfontsize As Integer


    ''' <summary>
    ''' Only the field is assigned from the parameter, so passing it ByRef leaves the caller's
    ''' variable unchanged.
    ''' </summary>
    Public Sub New(ByRef assTool As IQuestToolOperator)
        Me.assTool = assTool


    End Sub

#Region "changes of userinterface"

    ''' <summary>
    ''' Changes only the engine's view selection and redraws; unlike the other handlers nothing is
    ''' saved, and without an engine the call does nothing.
    ''' </summary>
    Public Sub whatToShowChanged(ByVal selectedIndex As Integer, ByVal chartComponent As C1.Win.C1Chart.C1Chart)
        If Not IsNothing(assTool.ChartingEngine) Then
            assTool.ChartingEngine.WhatToShow = selectedIndex
            assTool.ChartingEngine.displayCurrentChart(chartComponent)
        End If

    End Sub

    ''' <summary>
    ''' Changes orientation of chart. 
    ''' </summary>
    ''' <param name="direction"></param>
    ''' <param name="chartComponent"></param>
    Public Sub orientationChanged(ByVal direction As String, ByVal chartComponent As C1.Win.C1Chart.C1Chart)
        If Not IsNothing(assTool.ChartingEngine) Then
            ' The chart area stays hidden while the orientation is switched and the chart rebuilt,
            ' and becomes visible again only after the redraw.
            chartComponent.ChartArea.Visible = False
            assTool.ChartingEngine.Orientation = direction
            assTool.ChartingEngine.displayCurrentChart(chartComponent)
            chartComponent.ChartArea.Visible = True

        End If

        ' Runs outside the engine check, so the direction is stored in both the settings object
        ' and the registry even when no chart could be redrawn.
        assTool.UserSettings.ChartingAxis = direction
        ChangedUserSetting(RegistryName.KeyChartsAxis, direction)


    End Sub

    Public Sub show3D(ByVal show3D As Boolean, ByVal chartComponent As C1.Win.C1Chart.C1Chart)
        If Not IsNothing(assTool.ChartingEngine) Then
            assTool.ChartingEngine.Show3D = show3D
            assTool.ChartingEngine.displayCurrentChart(chartComponent)
        End If
        ' The flag is stored as its ToString form, "True" or "False", and the same string goes to
        ' the registry key.
        assTool.UserSettings.ChartsShow3D = show3D.ToString

        ChangedUserSetting(RegistryName.KeyChartsShow3D, show3D.ToString)
    End Sub

    ''' <summary>
    ''' Stores the flag as given, then passes its inverse to the engine: True, the standard
    ''' sequence, sets CustomSequence to False, and False sets it to True.
    ''' </summary>
    Public Sub standardSequenceChanged(ByVal SequenceRefModel As Boolean, ByVal chartComponent As C1.Win.C1Chart.C1Chart)
        assTool.UserSettings.ReportUseStandardSequence = SequenceRefModel.ToString

        ChangedUserSetting(RegistryName.KeyReportUseStandardSequence, SequenceRefModel.ToString)

        'reorderList
        Dim CustomSequence As Boolean
        If SequenceRefModel Then
            CustomSequence = False
        Else
            CustomSequence = True
        End If
        If Not IsNothing(assTool.ChartingEngine) Then
            assTool.ChartingEngine.CustomSequence = CustomSequence
            assTool.ChartingEngine.displayCurrentChart(chartComponent)
        End If

    End Sub


    Public Sub UseAliasAsHeader(ByVal useAlias As Boolean, ByVal chartComponent As C1.Win.C1Chart.C1Chart)
        ' Saves first, then updates and redraws only if an engine exists; copyChartToClipboard
        ' reads this same setting back with CBool to decide whether the alias goes into the
        ' header.
        assTool.UserSettings.ChartsUseAliasAsHeader = useAlias.ToString
        ChangedUserSetting(RegistryName.KeyUseAliasAsHeader, useAlias.ToString)

        If Not IsNothing(assTool.ChartingEngine) Then
            assTool.ChartingEngine.UseAliasAsHeader = useAlias
            assTool.ChartingEngine.displayCurrentChart(chartComponent)
        End If

    End Sub

    Public Sub showFilledChanged(ByVal showFilled As Boolean, ByVal chartComponent As C1.Win.C1Chart.C1Chart)
        If Not IsNothing(assTool.ChartingEngine) Then
            assTool.ChartingEngine.ShowFilled = showFilled
            assTool.ChartingEngine.displayCurrentChart(chartComponent)
        End If
        assTool.UserSettings.ChartsShowFilled = showFilled.ToString


        ChangedUserSetting(RegistryName.KeyChartsShowFilled, showFilled.ToString)
    End Sub

    Public Sub showValuesChanged(ByVal showValues As String, ByVal chartComponent As C1.Win.C1Chart.C1Chart)
        If Not IsNothing(assTool.ChartingEngine) Then
            ' ShowValues is a string rather than a flag; the same string is passed unchanged to
            ' the engine, the settings object and the registry.
            assTool.ChartingEngine.ShowValues = showValues
            assTool.ChartingEngine.displayCurrentChart(chartComponent)
        End If

        assTool.UserSettings.ChartsShowValues = showValues

        ChangedUserSetting(RegistryName.KeyChartsShowValues, showValues)
    End Sub
    ''' <summary>
    ''' Copies chart to clipboard
    ''' </summary>
    ''' <param name="chartComponent">Chartcomponent containing chart</param>
    Public Sub copyChartToClipboard(ByVal chartComponent As C1.Win.C1Chart.C1Chart)
        ' The clipboard is emptied before anything else, so if building the image fails the
        ' clipboard is left empty rather than holding older content.
        Clipboard.Clear()
        'show charttitle
        Dim txt As String
        Dim id As String
        Dim chartTitleSize As SizeF
        ' With aliases as headers, the alias stored for the grid's selected chart replaces both
        ' the visible header label and the chart header; an empty or missing alias keeps the
        ' existing header text.
        If CBool(AssessmentTool.UserSettings.ChartsUseAliasAsHeader) Then
            id = MainWindowModule.AnalyzeGui.getChartId(MainWindow.AnalyzeContent.FlexGridCharts)
            txt = assTool.GetChartUservalue("Aliasname", id)
            If (txt <> "" And Not txt Is Nothing) Then
                MainWindow.AnalyzeContent.lblChartsHeader.Text = txt
                chartComponent.Header.Text = txt
            End If
        End If

        ' Measures the header in the caption font, which is also applied below, to centre it: for
        ' a 600-pixel-wide chart and a 200-pixel-wide title the header goes to x = (600 - 200) / 2
        ' = 200, 20 pixels from the top.
        chartTitleSize = measureStringSize(chartComponent.Header.Text, ColorManager.Instance().FontMenuCaption.Font, New Bitmap(200, 200), MainWindow.CreateGraphics())
        chartComponent.Header.Location = New Point(Convert.ToInt32((chartComponent.Width - chartTitleSize.Width) / 2), 20)
        chartComponent.Header.Visible = True
        chartComponent.Header.Style.Font = ColorManager.Instance().FontMenuCaption.Font
        ' The exported image has exactly the control's current pixel size.
        Dim sizePicture As New Size
        sizePicture.Width = chartComponent.Width
        sizePicture.Height = chartComponent.Height

        ' The background is switched to white only for the capture and restored right after,
        ' before the image is placed on the clipboard.
        Dim oldBackGoundColore As Color = chartComponent.BackColor

        'temporary set backgroundcoler to white
        chartComponent.BackColor = Color.White

        Dim img_ = chartComponent.GetImage(Imaging.ImageFormat.Png, sizePicture)
        chartComponent.BackColor = oldBackGoundColore
        Clipboard.SetImage(img_)

        ' The header is visible only while the image is captured and is hidden again afterwards.
        chartComponent.Header.Visible = False


    End Sub

    Public Sub copyChartIdToClipboard(ByVal idToSet As String)
        ' Replaces any clipboard content with the id text alone.
        Clipboard.Clear()
        Clipboard.SetText(idToSet)
    End Sub

    ''' <summary>
    ''' Increments / decrements fontsize of given chartcomponent.
    ''' </summary>
    ''' <param name="chartComponent">Chartcomponent that holds the chart,
    ''' for which fontsize shall be changed</param>
    ''' <param name="bigger">Increments fontsize, if determined as true, 
    ''' decrements fontsize, if determined as false</param>
    ''' <remarks>
    ''' If incrementation of fontsize would lead to higher fontsize than
    ''' predefined maximal fontsize, fontsize will not be incremented.
    ''' If decrementation of fontsize would lead to lower fontsize than
    ''' predefined minimal fontsize, fontsize will not be decremented.
    ''' </remarks>
    Public Sub fontChanged(ByVal chartComponent As C1.Win.C1Chart.C1Chart, ByVal bigger As Boolean)
        If Not IsNothing(assTool.ChartingEngine) Then
            ' Uses the engine's FontSizes list, read as ascending. It finds the first entry at
            ' least as large as the current font and takes the next entry (bigger) or the previous
            ' one (smaller), clamped at both ends. For sizes {8,10,12,14} and current 10, bigger
            ' gives 12 and smaller gives 8; for current 11 the match is 12, so bigger gives 14 and
            ' smaller 10.
            Dim fontsizes As Integer() = assTool.ChartingEngine.FontSizes
            ' Font.Size is a Single and is rounded on assignment, so a 10.5-point font starts the
            ' search at 10.
            Dim actualfontsize As Integer = chartComponent.Font.Size

            ' If every listed size is smaller than the current font, nothing matches and the
            ' current size is kept as it is.
            For index As Integer = 0 To fontsizes.Length - 1
                Dim size As Integer = fontsizes.GetValue(index)
                If size >= actualfontsize Then
                    If bigger Then
                        If index < fontsizes.Length - 1 Then
                            actualfontsize = fontsizes.GetValue(index + 1)
                            Exit For
                        Else
                            actualfontsize = size
                            Exit For
                        End If
                    Else
                        If index > 0 Then
                            actualfontsize = fontsizes.GetValue(index - 1)
                        Else
                            actualfontsize = size
                        End If
                        Exit For
                    End If
                End If
            Next

            ' Stored in the engine before the redraw at the end, and copied to the public field as
            ' well.
            assTool.ChartingEngine.CurrentMainFontSize = actualfontsize

            ' The main window's status label is updated only when the chart sits on a form not
            ' named ChartWindow; the cast requires the chart component to be a ContainerControl.
            If Not CType(chartComponent, ContainerControl).ParentForm.Name = "ChartWindow" Then
                MainWindow.StatusLabelAnalyzeFontSize.Text = actualfontsize
            End If
            Me.actualfontsize = actualfontsize
            'neu zeichnen
            assTool.ChartingEngine.displayCurrentChart(chartComponent)

        End If
    End Sub

    Public Sub chkInReportChanged()

        Dim InReport As String
        Dim id As String
        ' Column 2 of the grid's current row; getChartId returns "" when that cell can't be read,
        ' and nothing is saved in that case.
        id = getChartId(MainWindow.AnalyzeContent.FlexGridCharts)
        If id = "" Then Exit Sub

        'Check Boxes for in Report
        'if checked =1 otherwise 0
        If MainWindow.AnalyzeContent.chkChartinReport.Checked Then
            ' The in-report flag is saved as the string "1" when checked and "0" otherwise.
            InReport = "1"
        Else
            InReport = "0"
        End If

        assTool.SaveChartUservalue("InReport", id, InReport)


    End Sub

    Public Sub annotationLeave()

        Dim Annotation As String
        Dim id As String
        id = getChartId(MainWindow.AnalyzeContent.FlexGridCharts)
        If id = "" Then Exit Sub
        ' Saves the rich text box's RTF markup rather than plain text, so the formatting is stored
        ' with the annotation.
        Annotation = MainWindow.AnalyzeContent.RTFChartAnnotation.Rtf
        assTool.SaveChartUservalue("Annotation", id, Annotation)


    End Sub
    ''' <summary>
    ''' If aliasname changed, store it at userdb
    ''' </summary>
    Public Sub txtAliasNameLeave()


        Dim id As String
        Dim name As String
        id = getChartId(MainWindow.AnalyzeContent.FlexGridCharts)
        ' The name is read from column 0 of the same selected row whose column 2 gives the id.
        name = getChartName(MainWindow.AnalyzeContent.FlexGridCharts)
        If id = "" Then Exit Sub

        Dim newName As String
        newName = MainWindow.AnalyzeContent.txtAliasname.Text
        ' Typing back exactly the grid name counts as no change and nothing is written, so any
        ' alias stored earlier stays in place.
        If newName.Equals(name) Then Exit Sub

        assTool.SaveChartUservalue("Aliasname", id, newName)


    End Sub


    ''' <summary>
    ''' returns id of selected chart.
    ''' </summary>
    ''' <param name="flexgrid"> flexGrid, which contains analyzeable charts</param>
    ''' <returns> Id of selected chart.</returns>
    ''' <remarks>Response can be "", if there is no chartId at given flexgrid.</remarks>
    Public Function getChartId(ByVal flexgrid As C1.Win.C1FlexGrid.C1FlexGrid) As String
        Dim id As String
        Try
            ' Any failure while reading the cell, such as an invalid current row, gives "" instead
            ' of an exception, and callers treat "" as no selection.
            id = CStr(flexgrid(flexgrid.Row, 2))

        Catch ex As Exception
            id = ""
        End Try

        Return id
    End Function

    ''' <summary>
    ''' returns name of selected chart.
    ''' </summary>
    ''' <param name="flexgrid"> flexGrid, which contains analyzeable charts</param>
    ''' <returns> Name of selected chart.</returns>
    ''' <remarks>Response can be "", if there is no chart selected in given flexgrid.</remarks>
    Public Function getChartName(ByVal flexgrid As C1.Win.C1FlexGrid.C1FlexGrid) As String
        Dim name As String
        Try
            ' Works like getChartId but reads column 0.
            name = CStr(flexgrid(flexgrid.Row, 0))

        Catch ex As Exception
            name = ""
        End Try

        Return name
    End Function

#Region "legendditems"


    ''' <summary>
    ''' Determines the size of a legend depending on the data that should be displayed in it
    ''' </summary>
    ''' <param name="legendId"></param>
    ''' <returns> ChartLegendSize</returns>
    ''' <remarks></remarks>
    Public Function getChartLegendSize(ByVal legendId As String) As ReportingConstants.ChartLegendSize
        ' Chooses the size from item count and text length. Up to 4 items give Normal or
        ' NormalLargeText, exactly 5 give FiveInARow or FiveInARowLargeText, and 6 or more give
        ' TwoRows whatever the text length. These are the same thresholds updateAnalyzeLegend uses
        ' for its layout.
        Dim size As ReportingConstants.ChartLegendSize = ReportingConstants.ChartLegendSize.Normal
        ' An empty list falls in the up-to-4 case and yields Normal.
        Dim legendItems As List(Of GroupBoxItem) = getChartLegendItems(legendId)
        Dim isLargeText As Boolean = checkIsLargeText(legendItems)
        If (legendItems.Count <= 4) Then
            If (isLargeText = True) Then
                size = ReportingConstants.ChartLegendSize.NormalLargeText
            End If

        Else
            If (legendItems.Count = 5) Then
                If (isLargeText = True) Then
                    size = ReportingConstants.ChartLegendSize.FiveInARowLargeText
                Else
                    size = ReportingConstants.ChartLegendSize.FiveInARow
                End If
            Else
                size = ReportingConstants.ChartLegendSize.TwoRows
            End If
        End If
        Return size
    End Function

    ''' <summary>
    ''' Metod to check, if the legendItems contain exceptional large texts
    ''' </summary>
    ''' <param name="legendItems"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function checkIsLargeText(ByVal legendItems As List(Of GroupBoxItem)) As Boolean
        Dim isLarge As Boolean = False
        For Each groupBoxItem As GroupBoxItem In legendItems
            ' Any single explanation longer than 25 characters marks the whole legend as large;
            ' the loop runs on to the end, but the result is the same.
            If (groupBoxItem.Explanation.Length > 25) Then
                isLarge = True
            End If
        Next

        Return isLarge
    End Function


    ''' <summary>
    ''' Changes content of analyzegroupbox.
    ''' </summary>
    ''' <param name="grp">GroupBox to change content in.</param>
    ''' <param name="chartLegendId">Id of legend, whichs items groupbox shall show.</param>
    Public Sub updateAnalyzeLegend(ByRef grp As GroupBox, ByVal chartLegendId As String)

        Dim legendItems As List(Of GroupBoxItem) = getChartLegendItems(chartLegendId)

        ' itemleft is the x of the colour labels in the first column, itemtop the y of the first
        ' row, itemsinOneRow how many items fill that column before wrapping, and
        ' maxSizeExplanation the character limit before a description is cut.
        Dim itemleft As Integer = 90
        Dim itemtop As Integer = 18
        Dim itemsinOneRow As Integer = 4
        Dim maxSizeExplanation As Integer = 20

        Dim isLargeText As Boolean = checkIsLargeText(legendItems)
        If (legendItems.Count <= 4) Then
            If isLargeText = False Then
                itemleft = 90
                ' The analysis tab's own legend box keeps x = 90; any other group box starts its
                ' labels at x = 30.
                If grp.Name <> MainWindow.AnalyzeContent.grp_legend.Name Then
                    itemleft = 30
                End If
                maxSizeExplanation = 20
            Else
                itemleft = 10
                maxSizeExplanation = 45
            End If

            ' The analysis tab's legend changes only its height; other boxes change only their
            ' width, wider when texts are long.
            If grp.Name = MainWindow.AnalyzeContent.grp_legend.Name Then
                grp.Height = 101

            ElseIf (isLargeText) Then
                grp.Width = 320
            Else
                grp.Width = 180
            End If
        Else
            If (legendItems.Count = 5) Then
                If isLargeText = False Then
                    itemleft = 90
                    If grp.Name <> MainWindow.AnalyzeContent.grp_legend.Name Then
                        itemleft = 30
                    End If
                    maxSizeExplanation = 20
                Else
                    itemleft = 10
                    maxSizeExplanation = 45
                End If
                ' Five items set a height of 118 in every box and are all placed in one column.
                grp.Height = 118

                itemsinOneRow = 5
                ' Empty branch: the analysis tab's legend keeps its current width.
                If grp.Name = MainWindow.AnalyzeContent.grp_legend.Name Then

                ElseIf (isLargeText) Then
                    grp.Width = 320
                Else
                    grp.Width = 180
                End If
            Else

                ' Six or more items use the 20-character limit and wrap after four into a second
                ' column 160 pixels to the right.
                itemleft = 10
                itemsinOneRow = 4
                maxSizeExplanation = 20
                If grp.Name = MainWindow.AnalyzeContent.grp_legend.Name Then
                    grp.Height = 101

                Else
                    grp.Width = 320
                End If

            End If
        End If
        ' Removes the previous labels before rebuilding; each item then adds one colour label and
        ' one description label.
        grp.Controls.Clear()
        Dim lblcolor As Label, lblDesc As Label
        For Each item As GroupBoxItem In legendItems
            lblcolor = New Label()
            lblDesc = New Label()

            lblcolor.Parent = grp
            lblDesc.Parent = grp
            lblcolor.Size = New Size(18, 16)

            lblcolor.Font = New Font(lblcolor.Font, FontStyle.Bold)
            lblcolor.TextAlign = ContentAlignment.MiddleCenter
            lblcolor.Text = " " + item.Acronym
            lblcolor.ForeColor = item.ForeColor
            lblcolor.BackColor = item.BackColor
            lblDesc.BackColor = Color.Transparent
            lblDesc.Height = 18
            ' Descriptions are 110 wide when a second column exists and 270 when all items fit in
            ' one column.
            If itemsinOneRow < legendItems.Count Then
                lblDesc.Width = 110
            Else
                lblDesc.Width = 270
            End If
            lblcolor.Left = itemleft
            ' The position comes from item.Id, not from the loop order. Id 2 sits at y = 18 + 36 =
            ' 54; with four per column, Id 5 moves 160 to the right at y = 18 + 18 * (5 - 4) = 36.
            lblcolor.Top = itemtop + 18 * item.Id

            If item.Id > itemsinOneRow - 1 Then
                lblcolor.Left += 160
                lblcolor.Top = itemtop + 18 * (item.Id - itemsinOneRow)

            End If

            lblDesc.Left = lblcolor.Left + 35
            lblDesc.Top = lblcolor.Top


            ' A long explanation is cut to maxSizeExplanation - 5 characters plus " ...", for
            ' example 15 characters with a limit of 20, and the full text goes into a tooltip.
            If item.Explanation.Length > maxSizeExplanation Then
                lblDesc.Text = item.Explanation.Substring(0, maxSizeExplanation - 5) + " ..."
                MainWindow.toolTipProviderForAnalyze.SetToolTip(lblDesc, item.Explanation)
            Else
                lblDesc.Text = item.Explanation
            End If

            lblDesc.BringToFront()

            lblcolor.BringToFront()
        Next


    End Sub
    ''' <summary>
    ''' Gets the list of legenditems of given id.
    ''' </summary>
    ''' <param name="chartLegendId">Id of Chart-GroupBoxLegend</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getChartLegendItems(ByVal chartLegendId As String) As List(Of GroupBoxItem)
        Dim items As New List(Of GroupBoxItem)
        ' A null or empty id falls back to the standard slider legend.
        If String.IsNullOrEmpty(chartLegendId) _
            Then
            chartLegendId = "StandardSliderLegend"
        End If

        ' Both standard ids are built from the assessment's attribute rating scale, one item per
        ' step, with texts in the current assessment language.
        If chartLegendId.Equals("StandardSliderLegend") Or chartLegendId.Equals("StandardAttributeLegend") Then

            Dim ratingscaleattribute As Assessment.GlobalSettings.ProcessAttributeRatingScale = Nothing
            ' If the rating scale can't be reached, the failure is only logged at debug level and
            ' the list stays empty, so the legend shows no items.
            Try
                ratingscaleattribute = assTool.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute
            Catch ex As Exception
                Logger.log(Me).Debug("adjusting of dynamic group-legend does not work!")
            End Try
            Dim i As Integer
            If Not IsNothing(ratingscaleattribute) Then
                ' StepAmount sets how many steps are read; items get ids 0 to StepAmount - 1 in
                ' step order, which the layout uses directly as rows.
                For i = 0 To ratingscaleattribute.StepAmount - 1

                    Dim attribute_step As Assessment.GlobalSettings.RatingStep = ratingscaleattribute.RatingScaleSteps.RatingStep(i)
                    Dim AcronymText As String = DirectCast(attribute_step.Acronym(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                    Dim tmptext As String = DirectCast(attribute_step.Name(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                    ' Step colours are built from red, green and blue only, so they are opaque;
                    ' definition items below also carry alpha.
                    Dim FrColor As System.Drawing.Color = Color.FromArgb(attribute_step.StepColors.StepForeColor.Red, attribute_step.StepColors.StepForeColor.Green, attribute_step.StepColors.StepForeColor.Blue)
                    Dim BkColor As System.Drawing.Color = Color.FromArgb(attribute_step.StepColors.StepBackColor.Red, attribute_step.StepColors.StepBackColor.Green, attribute_step.StepColors.StepBackColor.Blue)
                    Dim groupboxItem As New GroupBoxItem()
                    groupboxItem.Id = i
                    groupboxItem.Acronym = AcronymText
                    groupboxItem.Explanation = tmptext
                    groupboxItem.ForeColor = FrColor
                    groupboxItem.BackColor = BkColor
                    items.Add(groupboxItem)

                Next

            End If

        Else

            ' An unknown legend id, or no definitions at all, returns an empty list.
            If Not IsNothing(assTool.Assessment.AssessmentCharts.LegendDefinitions) Then
                If Not IsNothing(assTool.Assessment.AssessmentCharts.LegendDefinitions(chartLegendId)) Then
                    For Each item As Assessment.Charting.ChartLegendItem In DirectCast(assTool.Assessment.AssessmentCharts.LegendDefinitions(chartLegendId), ChartLegend).ChartLegendItems
                        Dim groupboxItem As New GroupBoxItem()
                        ' Definition ids are shifted down by one to the zero-based ids the layout
                        ' expects, so the item with id 1 lands in the first row.
                        groupboxItem.Id = item.Id - 1
                        groupboxItem.Acronym = DirectCast(item.Acronym(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                        groupboxItem.Explanation = DirectCast(item.Explanation(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                        groupboxItem.ForeColor = Color.Black 'textcolor
                        groupboxItem.BackColor = Color.FromArgb(item.BackgroundColor.Alpha, item.BackgroundColor.Red, item.BackgroundColor.Green, item.BackgroundColor.Blue)
                        items.Add(groupboxItem)

                    Next
                End If

            End If

        End If
        Return items
    End Function
#End Region

    Public Sub switchShowAcronymForFQDCharts(ByVal showit As Boolean)
        ' Stores the flag, then reruns the charts grid's selection handling for the current row
        ' instead of calling the engine directly.
        assTool.UserSettings.ShowAcronymForFQDCharts = showit.ToString
        ChangedUserSetting(RegistryName.KeyShowAcronymForFQDCharts, showit.ToString())

        MainWindowModule.FlexGridGui.flexGridChartsSelected(MainWindow.AnalyzeContent.FlexGridCharts)
    End Sub


    Public Sub onlyShowToMaxCL(ByVal showit As Boolean)
        ' Uses the same store-then-reselect sequence as switchShowAcronymForFQDCharts.
        assTool.UserSettings.ChartingOnlyToMaxCL = showit.ToString
        ChangedUserSetting(RegistryName.KeyChartingOnlyToMaxCL, showit.ToString())

        MainWindowModule.FlexGridGui.flexGridChartsSelected(MainWindow.AnalyzeContent.FlexGridCharts)

    End Sub
    ''' <summary>
    ''' Copy settings from mainwindow to chartwindow or vice versa.
    ''' </summary>
    ''' <param name="mainWindow"></param>
    ''' <param name="chartWindow"></param>
    ''' <param name="fromMainWindowToChartWindow"></param>
    ''' <remarks></remarks>
    Public Sub copySettings(ByVal mainWindow As MainWindow, ByVal chartWindow As ChartWindow, ByVal fromMainWindowToChartWindow As Boolean)

        ' Calls must come in pairs. Copying to the chart window saves the engine's main font size
        ' in chartWindow.MainFontSizeRememberer and forces it to 16. Copying back restores the
        ' saved value, so going back without an earlier forward call restores whatever that
        ' property already held.
        If fromMainWindowToChartWindow Then '-------------------------------------------------------------------------
            'Copy from Mainwindow to Chartwindow
            chartWindow.MainFontSizeRememberer = AssessmentTool.ChartingEngine.CurrentMainFontSize
            AssessmentTool.ChartingEngine.CurrentMainFontSize = 16
            chartWindow.ribbonToggleButtonAnalyzeShow3D.Pressed = mainWindow.ribbonToggleButtonAnalyzeShow3D.Pressed
            chartWindow.ribbonToggleButtonAnalyzeVertical.Pressed = mainWindow.ribbonToggleButtonAnalyzeVertical.Pressed
            chartWindow.ribbonToggleButtonAnalyzeHorizontal.Pressed = mainWindow.ribbonToggleButtonAnalyzeHorizontal.Pressed
            chartWindow.ribbonToggleButtonUseAliasAsHeader.Pressed = mainWindow.ribbonToggleButtonUseAliasAsHeader.Pressed

            '*****
            'following 3 Toggle Buttons are dependent-> can only be switched, when one is not pressed.
            If mainWindow.ribbonToggleButtonAnalyzeValuesPercent.Pressed Then
                chartWindow.ribbonToggleButtonAnalyzeValuesPercent.Pressed = True

            ElseIf mainWindow.ribbonToggleButtonAnalyzeValuesRating.Pressed Then
                chartWindow.ribbonToggleButtonAnalyzeValuesRating.Pressed = True

            Else
                ' When neither is pressed in the source, both are released in the target.
                chartWindow.ribbonToggleButtonAnalyzeValuesPercent.Pressed = False
                chartWindow.ribbonToggleButtonAnalyzeValuesRating.Pressed = False

            End If
            '*****
            chartWindow.ribbonComboBoxAnalyzeWhatToShow.SelectedIndex = mainWindow.ribbonComboBoxAnalyzeWhatToShow.SelectedIndex
            chartWindow.ribbonToggleButtonAnalyzeShowFilled.Pressed = mainWindow.ribbonToggleButtonAnalyzeShowFilled.Pressed


            ' Column 1 holds the value passed to DisplayChart and column 2 the chart id, the same
            ' column getChartId reads.
            Dim valueColumn As Integer = 1

            With mainWindow.AnalyzeContent.FlexGridCharts
                ' Node rows are skipped; only a leaf row is drawn into the chart window's
                ' component.
                If Not .Rows(.Row).IsNode Then
                    AssessmentTool.DisplayChart(.Item(.Row, valueColumn), .Item(.Row, 2), chartWindow.ChartingComponent)

                End If
            End With
        Else 'From Chartwindow to Mainwindow ----------------------------------------
            'Copy from Chartwindow to Mainwindow
            AssessmentTool.ChartingEngine.CurrentMainFontSize = chartWindow.MainFontSizeRememberer

            ' Mirrors the forward copy button by button, with the chart window now as the source.
            mainWindow.ribbonToggleButtonAnalyzeShow3D.Pressed = chartWindow.ribbonToggleButtonAnalyzeShow3D.Pressed
            mainWindow.ribbonToggleButtonAnalyzeVertical.Pressed = chartWindow.ribbonToggleButtonAnalyzeVertical.Pressed
            mainWindow.ribbonToggleButtonAnalyzeHorizontal.Pressed = chartWindow.ribbonToggleButtonAnalyzeHorizontal.Pressed
            mainWindow.ribbonToggleButtonUseAliasAsHeader.Pressed = chartWindow.ribbonToggleButtonUseAliasAsHeader.Pressed

            '*****
            'following 3 Toggle Buttons are dependent-> can only be switched, when one is not pressed.
            If chartWindow.ribbonToggleButtonAnalyzeValuesPercent.Pressed Then
                mainWindow.ribbonToggleButtonAnalyzeValuesPercent.Pressed = True

            ElseIf chartWindow.ribbonToggleButtonAnalyzeValuesRating.Pressed Then
                mainWindow.ribbonToggleButtonAnalyzeValuesRating.Pressed = True

            Else
                mainWindow.ribbonToggleButtonAnalyzeValuesPercent.Pressed = False
                mainWindow.ribbonToggleButtonAnalyzeValuesRating.Pressed = False

            End If
            '*****
            mainWindow.ribbonComboBoxAnalyzeWhatToShow.SelectedIndex = chartWindow.ribbonComboBoxAnalyzeWhatToShow.SelectedIndex
            mainWindow.ribbonToggleButtonAnalyzeShowFilled.Pressed = chartWindow.ribbonToggleButtonAnalyzeShowFilled.Pressed

            Dim valueColumn As Integer = 1

            With mainWindow.AnalyzeContent.FlexGridCharts
                If Not .Rows(.Row).IsNode Then
                    ' The selected chart is redrawn into the main window's analysis component with
                    ' the state just copied back.
                    AssessmentTool.DisplayChart(.Item(.Row, valueColumn), .Item(.Row, 2), mainWindow.AnalyzeContent.ChartingComponent)

                End If
            End With

        End If


    End Sub


#End Region
End Class
End Namespace
