' Builds the PowerPoint report by walking the identifiers listed for the template and filling each
' one with chart slides, general-question slides, text, tables or layout content. All output goes
' through the shared ReportPowerPointApp helper, whose status-bar values report progress. Default
' identifiers are handled by name, while layout, specific and chart identifiers are handled by
' separate If checks, so one entry can match more than one of them. Entries named "AnyProcess" are
' only collected during the walk and are rendered together afterwards through
' generateGenericPowerPointPart. The charting component is initialized first and destroyed last,
' and the file is saved and closed before it is opened.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.CodeDom.Compiler
Imports System.Diagnostics
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Web.HttpUtility
Imports System.Windows.Forms
Imports C1.C1Excel
Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Torrelio.Activation
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.UserData
Imports Torrelio.QuestTool.Assessment.DocumentList
Imports Torrelio.QuestTool.Reporting.Constants.ReportingConstants
Imports Torrelio.QuestTool.ExtensionMethods
Imports log4net
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports NetOffice.PowerPointApi
Imports NetOffice.PowerPointApi.Enums
Imports NetOffice.OfficeApi.Enums
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.Assessment.Charting
Imports NetOffice.OfficeApi
Imports Microsoft.Office.Core
Imports Torrelio.QuestTool.DataEntry
Imports Torrelio.QuestTool.Assessment.Calculation.Charting
Imports Torrelio.QuestTool.RuleChecking
Namespace Reporting
Partial Public Class ReportGenerator
    Implements IDisposable


#Region "Private Methods"

#Region "PowerPoint report"

    ''' <summary>
    ''' Errors while adding chart slides, resolving general-question names or generating the
    ''' deferred generic part show a message box and abort ReportThread, unless the generator is
    ''' disposing. Failures in legend lookups and chart identifiers are only logged at debug level,
    ''' and the report goes on.
    ''' </summary>
    Private Sub generatePowerPointReport()
        ' The status text is set before initializeChartingComponent so the user sees it while
        ' charting starts. The destroyChartingComponent call at the end must stay paired with this
        ' initialization.
        ReportPowerPointApp.StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgInitializeCharting
        '=================================================================================================================
        'Initialize the charting component
        '=================================================================================================================

        ReportApplication.initializeChartingComponent()

        '=================================================================================================================
        'all general questions will be printed at once at the end(-if they are at the beginning of the list)
        'otherwise at the place they are called
        '=================================================================================================================
        Dim identifierList As ArrayList = ReportPowerPointApp.IdentifierList
        ' Holds the "AnyProcess" entries in list order. They are not rendered inside the loop but
        ' after it, and they share one process list.
        Dim generalQuestionList As New List(Of PowerPointIdentifierInfo)
        '------------------------------------------------------------------------------------------------------------------
        'Loop over the identifier list
        '------------------------------------------------------------------------------------------------------------------
        For Each identificationInfo As PowerPointIdentifierInfo In identifierList
            ' Stored on the helper before any output so its methods can read which entry is being
            ' filled. The deferred pass at the end sets it again for each collected entry.
            ReportPowerPointApp.CurrentIdentifierInfo = identificationInfo
            ' Parses the raw identifier text against the current operator. An entry that fails
            ' IsValid produces no output, and no slide is deleted for it.
            Dim thisIdentifier As New ReportIdentifier(identificationInfo.Identifier, CurrentQuestToolOperator)
            If thisIdentifier.IsValid Then
                If thisIdentifier.IsDefaultIdentifier Then
                    Select Case thisIdentifier.Identifier
                        ' Only recorded here. Nothing is written for these entries until the
                        ' deferred pass after the loop.
                        Case "AnyProcess"
                            ReportPowerPointApp.pGeneratingGeneralQuestions = False
                            generalQuestionList.Add(identificationInfo)
                        Case "AllCharts"
                            Dim i As Integer
                            ' The general-question flag is False for chart output. It is True only
                            ' while the AllGeneralQuestions case writes its processes.
                            ReportPowerPointApp.pGeneratingGeneralQuestions = False
                            'delete the actual slide
                            ReportPowerPointApp.deleteCurrentSlide()


                            'get all chartIDs for a user
                            Dim allChartIds = MainWindowModule.getAllChartIds(False)

                            'charts with user defined sizes
                            Dim Width = 0
                            Dim Height = 0
                            Dim Left = 0
                            Dim Top = 0

                            ' Size and position start at 0 and are replaced only by numeric
                            ' parameter values. A missing or non-numeric value keeps 0, which is
                            ' passed to addChartAsASlide unchanged. Example: Width="400" and
                            ' Height="x" give Width 400 and Height 0, and "12.6" becomes 13
                            ' through CInt rounding.
                            If thisIdentifier.HasParams Then
                                For Each kvp As KeyValuePair(Of String, String) In thisIdentifier.ParamList
                                    Select Case kvp.Key
                                        Case ReportIdentifierParameters.Width
                                            If IsNumeric(kvp.Value) Then
                                                Width = CInt(kvp.Value)
                                            End If
                                        Case ReportIdentifierParameters.Height
                                            If IsNumeric(kvp.Value) Then
                                                Height = CInt(kvp.Value)
                                            End If
                                        Case ReportIdentifierParameters.Left
                                            If IsNumeric(kvp.Value) Then
                                                Left = CInt(kvp.Value)
                                            End If
                                        Case ReportIdentifierParameters.Top
                                            If IsNumeric(kvp.Value) Then
                                                Top = CInt(kvp.Value)
                                            End If
                                    End Select
                                Next
                            End If

                            ' tmpCnt counts every list entry, nodes included, so the bar reaches
                            ' MaxValue (allChartIds.Count) exactly when the loop ends. With 5
                            ' entries of which 2 are nodes, it still steps from 1 to 5.
                            Dim tmpCnt As Integer = 0

                            ReportPowerPointApp.StatusBarValues.MaxValue = allChartIds.Count
                            ReportPowerPointApp.StatusBarValues.CurrentValue = 0
                            ReportPowerPointApp.StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgGenerateCharts

                            For i = 0 To allChartIds.Count - 1
                                Dim actChart As ChartNavListEntry = CType(allChartIds(i), ChartNavListEntry)
                                ' Tree nodes share the list with charts but have no chart to
                                ' render. They are skipped here, yet they still advance the
                                ' progress count below.
                                If actChart.isNode() Then
                                    'the list contains also nodes !
                                Else

                                    'current chart handling
                                    'only the interessting charts
                                    Dim chartInReport As String = CurrentQuestToolOperator.getChartUservalue("InReport", actChart.ChartId)
                                    ' Only the exact value "0" excludes a chart. An empty user
                                    ' value, or any other text, keeps the chart in the report.
                                    If chartInReport <> "0" Then

                                        Dim chartAliasname As String = ""
                                        chartAliasname = CurrentQuestToolOperator.getChartUservalue("Aliasname", actChart.ChartId)
                                        'the chartAliasname is only empty if the alias is not set by the user
                                        'then set the standard aliasname(text from the tree (actChart.TextToDisplay))
                                        If String.IsNullOrEmpty(chartAliasname) Then
                                            chartAliasname = actChart.TextToDisplay
                                        End If

                                        ' The annotation is stored as RTF, and loading it into a
                                        ' temporary RichTextBox and reading Text strips the
                                        ' formatting for the slide. If setting Rtf throws, for
                                        ' example on text that is not valid RTF, the exception is
                                        ' swallowed and the raw stored value is used as it is.
                                        Dim chartAnnotation As String = CurrentQuestToolOperator.getChartUservalue("Annotation", actChart.ChartId)
                                        Try
                                            'transform RTF String to Text string
                                            Using rtbTmp As New RichTextBox
                                            rtbTmp.Rtf = chartAnnotation
                                            chartAnnotation = rtbTmp.Text
                                            End Using
                                        Catch ex As Exception
                                        End Try

                                        ' These defaults apply when the chart's group has no
                                        ' legend id or the lookup fails. The chart list is indexed
                                        ' by GroupId, not ChartId. If getChartLegendSize itself
                                        ' throws, the id already taken from the chart is kept
                                        ' together with the Normal size.
                                        Dim chartLegendId As String = "StandardSliderLegend"
                                        Dim legendSize = ChartLegendSize.Normal
                                        Try
                                            Dim assChart As AssessmentChart
                                            assChart = CType(CurrentQuestToolOperator.Assessment.AssessmentCharts.AssessmentChartsList(actChart.GroupId), AssessmentChart)
                                            If Not String.IsNullOrEmpty(assChart.ChartLegendId) Then
                                                chartLegendId = assChart.ChartLegendId
                                            End If
                                            legendSize = MainWindowModule.AnalyzeGui.getChartLegendSize(chartLegendId)
                                        Catch ex As Exception
                                            Logger.log(Me).Debug("Could not get the legendId for the chart-report-item: " & actChart.ChartId & ";" & actChart.GroupId)
                                        End Try
                                        ' A failure here stops the whole report rather than
                                        ' skipping one chart. Unless the generator is disposing,
                                        ' the user gets the error box and ReportThread is aborted.
                                        ' While disposing, the error is ignored and the loop
                                        ' continues.
                                        Try
                                            ReportPowerPointApp.StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgGenerateChart & " " & chartAliasname
                                            ReportPowerPointApp.addChartAsASlide(chartAliasname, actChart.ChartId, actChart.GroupId, chartLegendId, legendSize, chartAnnotation, Width, Height, Left, Top)

                                        Catch ex As Exception
                                            If Not Disposing Then
                                                MessageBoxes.showErrorMessageBox(
                                                    "ReportGenerator(1782,99): " & My.Resources.Resources.msgReportingErrorPowerPoint)
                                                ReportThread.Abort()
                                            End If
                                        End Try

                                    End If
                                End If
                                tmpCnt += 1
                                ReportPowerPointApp.StatusBarValues.CurrentValue = tmpCnt
                            Next i
                            'turn the statusBar off 
                            ReportPowerPointApp.StatusBarValues.MaxValue = 0
                            ReportPowerPointApp.StatusBarValues.CurrentValue = 0
                            ReportPowerPointApp.StatusBarValues.StatusText = ""
                        Case "AllGeneralQuestions"
                            ' Set to True before the processes are written, so the helper's
                            ' writing methods run in general-question mode. The AnyProcess and
                            ' AllCharts cases set it back to False.
                            ReportPowerPointApp.pGeneratingGeneralQuestions = True

                            'delete the actual slide
                            ReportPowerPointApp.deleteCurrentSlide()

                            ' Starts with all processes in the user-defined sequence. A Show or
                            ' ProcessList parameter below replaces this list, and when several are
                            ' given the last one wins. A Show value other than All, Selected or
                            ' Answered leaves the list unchanged.
                            Dim pList As SortedList(Of Integer, String) = getProcessesForReport(ReportIdentifierParameterValues.All, _
                                                                                                ReportPowerPointApp.UserDefinedSequence, True)

                            If thisIdentifier.HasParams Then
                                For Each kvp As KeyValuePair(Of String, String) In thisIdentifier.ParamList
                                    Select Case kvp.Key
                                        Case ReportIdentifierParameters.Show
                                            Select Case kvp.Value
                                                Case ReportIdentifierParameterValues.All, ReportIdentifierParameterValues.Selected, ReportIdentifierParameterValues.Answered
                                                    pList.Clear()
                                                    pList = getProcessesForReport(kvp.Value, ReportPowerPointApp.UserDefinedSequence, True)
                                            End Select


                                                Case ReportIdentifierParameters.ProcessList
                                                    'The processes are put into ProcessList as a semicolon separated sting
                                                    'Split this string into the process-array and set these processes to 
                                                    'the reportProcess list
                                                    Dim processes() As String = kvp.Value.Split(CChar(";"))
                                                    ' The list is rebuilt from the names given in the
                                                    ' parameter through the array overload. For example,
                                                    ' "P1;P2;" splits into "P1", "P2" and an empty
                                                    ' string, and all three are passed on.
                                                    pList.Clear()
                                                    pList = getProcessesForReport(True, processes)
                                    End Select
                                Next
                            End If

                            Dim ttmpCnt As Integer = 0

                            ' Progress runs from 0 to the number of processes, advancing one step
                            ' per written process.
                            ReportPowerPointApp.StatusBarValues.MaxValue = pList.Count
                            ReportPowerPointApp.StatusBarValues.CurrentValue = 0
                            ReportPowerPointApp.StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgGenerateGQs


                            For Each genProc As KeyValuePair(Of Integer, String) In pList
                                ' A fresh process identifier is created for each entry and filled
                                ' by setupReportProcessForIdentifier before it is written. This
                                ' keeps state from the previous process from carrying over.
                                Dim thisProcessIdentifier As New ReportIdentifierProcess

                                thisProcessIdentifier.ProcessId = genProc.Value
                                setupReportProcessForIdentifier(thisProcessIdentifier)

                                ReportPowerPointApp.StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgGenerateGQ & " " & CurrentQuestToolOperator.getProcessNameForProcessId(thisProcessIdentifier.ProcessId, False)
                                ' If the process name cannot be resolved, the report stops with an
                                ' error box and an aborted ReportThread, unless the generator is
                                ' disposing.
                                Try
                                    ReportPowerPointApp.CurrentGQName = CurrentQuestToolOperator.getProcessNameForProcessId(thisProcessIdentifier.ProcessId, False)
                                Catch ex As Exception
                                    If Not Disposing Then
                                        MessageBoxes.showErrorMessageBox(
                                            "ReportGenerator(1873,91): " & My.Resources.Resources.msgReportingErrorPowerPoint)
                                        ReportThread.Abort()
                                    End If
                                End Try
                                ' These flags are reset for every process before
                                ' WritePowerPointChildNode runs. Heading tracking therefore starts
                                ' fresh, and the helper treats the output as the start of a new
                                ' general question.
                                ReportPowerPointApp.pNewGQ = True
                                ReportPowerPointApp.pCurrentIsHeading = False
                                ReportPowerPointApp.pAnyHeadingInGQ = False

                                WritePowerPointChildNode(ReportPowerPointApp, thisProcessIdentifier, True)

                                ttmpCnt += 1
                                ReportPowerPointApp.StatusBarValues.CurrentValue = ttmpCnt
                            Next
                            'turn the statusBar off 
                            ReportPowerPointApp.StatusBarValues.MaxValue = 0
                            ReportPowerPointApp.StatusBarValues.CurrentValue = 0
                            ReportPowerPointApp.StatusBarValues.StatusText = ""
                            ReportPowerPointApp.StatusBarValues.OptionalStatusText = ""
                        Case "ReportToolTitle"
                            ' Uses the application title from the assembly information as the text
                            ' for this entry.
                            ReportPowerPointApp.addTextToPowerPointOnIdentifier(My.Application.Info.Title, identificationInfo)
                        Case "RuleCheckResult"
                            ' Without the rule-checking feature, nothing at all is written for
                            ' this entry.
                            If (ActivationFeatures.FeatureRuleChecking) Then
                                ' The check result is used only when the rules were checked and no
                                ' assessment value has changed since. It is written as RTF in the
                                ' system default font and closed with writeRow. Otherwise a
                                ' resource message is placed on the entry instead of a stale
                                ' result.
                                If Not (MainWindowModule.AssessmentTool.CurrentAssessmentUserValueChanged) And _
                                    (RulesOperator.RulesCheckedAndNoUserValueHasChanged) Then
                                    ReportPowerPointApp.addRTF(RulesOperator.GetCheckResultForClipBoard(System.Drawing.SystemFonts.DefaultFont, True))
                                    ReportPowerPointApp.writeRow()
                                Else
                                    ReportPowerPointApp.addTextToPowerPointOnIdentifier(My.Resources.Resources.reportingStatusRuleCheckResult, identificationInfo)
                                End If
                            End If
                        Case "DocList"
                            Dim docList As DocumentList = CurrentQuestToolOperator.Assessment.UserData.DocumentList
                            ' With no document list, the entry still gets a call to
                            ' addTextToPowerPointOnIdentifier, with empty text.
                            If Not IsNothing(docList) Then
                                ReportPowerPointApp.addTable(docList, identificationInfo)
                            Else
                                ReportPowerPointApp.addTextToPowerPointOnIdentifier("", identificationInfo)
                            End If
                    End Select
                End If
                ' Layout and specific identifiers look up their content node in the identifier's
                ' process by the identifier name. They differ only in the last flag passed to the
                ' recursive writer, False here and True below. Each is followed by a blank text
                ' and writeRow to close the row.
                If thisIdentifier.IsLayoutIdentifier Then
                    WritePowerPointChildNodeRecursive(thisIdentifier.IdentifierProcess.IdentifierLayouts(thisIdentifier.Identifier), ReportPowerPointApp, thisIdentifier.IdentifierProcess, False, False)
                    ReportPowerPointApp.addText(" ")
                    ReportPowerPointApp.writeRow()
                End If
                If thisIdentifier.IsSpecificIdentifier Then
                    WritePowerPointChildNodeRecursive(thisIdentifier.IdentifierProcess.IdentifierDictionary(thisIdentifier.Identifier), ReportPowerPointApp, thisIdentifier.IdentifierProcess, False, True)
                    ReportPowerPointApp.addText(" ")
                    ReportPowerPointApp.writeRow()
                End If
                ' Chart identifiers need a Group parameter, which is upper-cased, so "grp1" and
                ' "GRP1" name the same chart group. Size and position parse as in the AllCharts
                ' case, with 0 for missing or non-numeric values. Here, however, ParamList is read
                ' without a HasParams check.
                If thisIdentifier.IsChartsIdentifier Then
                    Dim grpId As String = ""
                    Dim width As Integer = 0
                    Dim height As Integer = 0
                    Dim left As Integer = 0
                    Dim top As Integer = 0

                    For Each kvp As KeyValuePair(Of String, String) In thisIdentifier.ParamList
                        If kvp.Key.Equals(ReportIdentifierParameters.Group) Then
                            grpId = kvp.Value.ToUpper
                        End If
                        Select Case kvp.Key
                            Case ReportIdentifierParameters.Width
                                If IsNumeric(kvp.Value) Then
                                    width = CInt(kvp.Value)
                                End If
                            Case ReportIdentifierParameters.Height
                                If IsNumeric(kvp.Value) Then
                                    height = CInt(kvp.Value)
                                End If
                            Case ReportIdentifierParameters.Left
                                If IsNumeric(kvp.Value) Then
                                    left = CInt(kvp.Value)
                                End If
                            Case ReportIdentifierParameters.Top
                                If IsNumeric(kvp.Value) Then
                                    top = CInt(kvp.Value)
                                End If
                        End Select
                    Next

                    ' Without a group, only a debug message is logged and nothing is added. An
                    ' exception from addChart is also only logged, so unlike in AllCharts, a bad
                    ' chart identifier does not stop the report.
                    If Not String.IsNullOrEmpty(grpId) Then
                        Try
                            Dim chartLegendId As String = "StandardSliderLegend"
                            Dim legendSize = ChartLegendSize.Normal
                            Try
                                Dim assChart As AssessmentChart
                                assChart = CType(CurrentQuestToolOperator.Assessment.AssessmentCharts.AssessmentChartsList(grpId), AssessmentChart)
                                If Not String.IsNullOrEmpty(assChart.ChartLegendId) Then
                                    chartLegendId = assChart.ChartLegendId
                                End If
                                legendSize = MainWindowModule.AnalyzeGui.getChartLegendSize(chartLegendId)
                            Catch ex As Exception
                                Logger.log(Me).Debug("Could not get the legendId for the chart-report-item: " & grpId)
                            End Try
                            ReportPowerPointApp.addChart(thisIdentifier.Identifier, grpId, chartLegendId, legendSize, width, height, left, top)
                        Catch ex As Exception
                            Logger.log(Me).Debug("ChartId is not valid for the powerpoint")
                        End Try
                    Else
                        Logger.log(Me).Debug("could not generate chart for the powerpoint report")
                    End If
                End If
            End If
        Next

        ' Deferred pass for the "AnyProcess" entries. They share one process list that starts from
        ' the selected processes, and each entry's Show or ProcessList parameter overwrites it.
        ' The last entry with such a parameter therefore decides the list for all of them. The
        ' third argument here is False, unlike the True used by AllGeneralQuestions.
        If generalQuestionList.Count > 0 Then
            Dim pListGQ As SortedList(Of Integer, String) = getProcessesForReport(ReportIdentifierParameterValues.Selected, ReportPowerPointApp.UserDefinedSequence, False)
            For Each identifierInfo As PowerPointIdentifierInfo In generalQuestionList
                ReportPowerPointApp.CurrentIdentifierInfo = identifierInfo

                Dim thisIdentifier As New ReportIdentifier(identifierInfo.Identifier, CurrentQuestToolOperator)

                If thisIdentifier.HasParams Then
                    For Each kvp As KeyValuePair(Of String, String) In thisIdentifier.ParamList
                        Select Case kvp.Key
                            Case ReportIdentifierParameters.Show
                                Select Case kvp.Value
                                    Case ReportIdentifierParameterValues.All, ReportIdentifierParameterValues.Selected, ReportIdentifierParameterValues.Answered
                                        pListGQ = getProcessesForReport(kvp.Value, ReportPowerPointApp.UserDefinedSequence, False)
                                End Select
                                    Case ReportIdentifierParameters.ProcessList
                                        'The processes are put into ProcessList as a semicolon separated sting
                                        'Split this string into the process-array and set these processes to 
                                        'the reportProcess list
                                        Dim processes() As String = kvp.Value.Split(CChar(";"))
                                        pListGQ.Clear()
                                        pListGQ = getProcessesForReport(False, processes)
                        End Select
                    Next
                End If
                ' Each deferred entry gets only a blank text and a new line at its own place. The
                ' content comes later from generateGenericPowerPointPart.
                ReportPowerPointApp.addText(" ")
                ReportPowerPointApp.addNewLine(False)
            Next

            ' Collects each slider name once, in first-seen order, from entries whose identifier
            ' contains "AnyProcess.". The scan covers the full identifier list, not only the
            ' collected entries.
            Dim usedSliders As New List(Of String)

            For Each identifierInfo As PowerPointIdentifierInfo In identifierList
                If identifierInfo.Identifier.IndexOf("AnyProcess.") > -1 AndAlso _
                    Not usedSliders.Contains(identifierInfo.SliderName) Then
                    usedSliders.Add(identifierInfo.SliderName)
                End If
            Next

            Try
                ' A failure here is handled like the chart errors: an error box and an aborted
                ' ReportThread, unless the generator is disposing.
                generateGenericPowerPointPart(usedSliders, pListGQ)
            Catch ex As Exception
                If Not Disposing Then
                    MessageBoxes.showErrorMessageBox(
                        "ReportGenerator(2050,51): " & My.Resources.Resources.msgReportingErrorPowerPoint)
                    ReportThread.Abort()
                End If
            End Try
        End If

        ' A fixed half-full bar (5 of 10) is shown for the duration of SaveAndClose. All status
        ' values are cleared right after it.
        ReportPowerPointApp.StatusBarValues.MaxValue = 10
        ReportPowerPointApp.StatusBarValues.CurrentValue = 5
        ReportPowerPointApp.StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgSaveFile
        'beim save and close wird das arbeitsblatt freigegeben
        ReportPowerPointApp.SaveAndClose()
        ReportPowerPointApp.StatusBarValues.CurrentValue = 0
        ReportPowerPointApp.StatusBarValues.MaxValue = 0
        ReportPowerPointApp.StatusBarValues.StatusText = ""
        ReportPowerPointApp.StatusBarValues.OptionalStatusText = ""
        Try
            ' Opens the saved file with the program the system associates with its type.
            Process.Start(ReportPowerPointApp.SaveFilePath)
        Catch ex As Exception
            ' A desktop without a program for the file (Mono without one) cannot show it; the report stays written.
            Logger.log(Me).Info("The report could not be opened: " & ex.Message)
        End Try
        ' Pairs with initializeChartingComponent at the start. It is reached only if nothing above
        ' aborted the thread or threw out of the method.
        ReportApplication.destroyChartingComponent()

    End Sub

#End Region


#End Region

End Class
End Namespace
