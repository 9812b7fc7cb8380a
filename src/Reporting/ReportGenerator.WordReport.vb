' Fills a Word report by walking the bookmarks of a template, reading the report identifier stored
' as each bookmark's value and writing matching content at that bookmark's range. Each identifier
' is tested against independent checks: a default keyword, a process, a general question, a chart,
' a layout or a specific identifier, and every check that holds writes its part. When a "template"
' parameter is given, a sub-template is filled by a recursive call into a temp file with
' "AnyProcess." rewritten to one item, and that file is then merged back into the outer document.
' The shared fields RGNoFormattingOfUserValue and RGUseDirtyHack are set again for each bookmark,
' and StatusBarValues is set and zeroed around each part. Once every bookmark is filled, the
' bookmarks are removed, cleanup runs, the document is saved and, if asked, opened.
Option Strict Off
Option Explicit On

Imports System.IO
Imports NetOffice.PowerPointApi.Enums
Imports NetOffice.WordApi.Enums
Imports Torrelio.Activation
Imports Torrelio.Core.Enums.QuestTool
Imports Torrelio.CoreAssessmentData
Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.Assessment.DocumentList
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.RuleChecking

Namespace Reporting
    Partial Public Class ReportGenerator
        Implements IDisposable

#Region "Methods: WORD"

        ''' <summary>
        ''' Generates a Report in MS Word Format
        ''' </summary>
        ''' <param name="reportApp">
        ''' The report application which wraps the report object and provides static functions and the bookmark list
        ''' </param>
        Private Sub generateWordReport(ByRef reportApp As ReportWordApplication, ByVal openWord As Boolean, ByVal closeWord As Boolean)
            ' Keys are bookmark names and values are identifier strings. A Hashtable enumerates in
            ' no defined order, so bookmarks are filled in an order unrelated to their position in
            ' the document, and no part may depend on another part having been written first.
            Dim bookmarks As Hashtable = reportApp.BookmarkList
            For Each idf As DictionaryEntry In bookmarks
                ' A bookmark name ending in "_NF" marks a user value that should be written
                ' without formatting. In this method only the specific-identifier branch reads the
                ' flag, where it selects the extra-argument call of WriteReportChildNodeRecursive.
                If idf.Key.ToString.EndsWith("_NF") Then
                    ' The flag is set for each bookmark from its name, so it does not carry over
                    ' to later bookmarks.
                    RGNoFormattingOfUserValue = True
                Else
                    RGNoFormattingOfUserValue = False
                End If
                ' The bookmark value, such as "AnyProcess" or a process-scoped text, is parsed
                ' here into kind flags, an Identifier, a ProcessId and a ParamList that every
                ' branch below reads.
                Dim identifier As New ReportIdentifier(CType(idf.Value, String), CurrentQuestToolOperator)
                Try
                    ' Every later write goes to the current range, so this call must succeed
                    ' before any content for this bookmark is added. When it fails during
                    ' disposal, the error is swallowed and the rest of this iteration still runs.
                    reportApp.setCurrentRange(CStr(idf.Key))
                Catch ex As Exception
                    If Not Disposing = True Then
                        MessageBoxes.showErrorMessageBox(My.Resources.msgReportingErrorWord & Environment.NewLine & "Error occured by setting the range of the bookmark: " & CStr(idf.Key))
                        ReportThread.Abort()
                    End If
                End Try
                ' Reset for every bookmark so that "format=false" on one bookmark does not carry
                ' over to the next; only the exact text "false" switches formatting off.
                reportApp.IdfUserValueFormatting = True
                If identifier.HasParams Then
                    If identifier.ParamList.ContainsKey("format") Then
                        If identifier.ParamList("format").Equals("false") Then
                            reportApp.IdfUserValueFormatting = False
                        End If
                    End If
                End If

                ' Starts from UseDefault, which leaves the legend choice to the application
                ' setting; only "true" or "false" override it, and any other value keeps the
                ' default.
                reportApp.IdfIncludeLegend = TriState.UseDefault
                If identifier.HasParams Then

                    If identifier.ParamList.ContainsKey("includelegend") Then
                        Select Case identifier.ParamList("includelegend")
                            Case "true"
                                reportApp.IdfIncludeLegend = TriState.True
                            Case "false"
                                reportApp.IdfIncludeLegend = TriState.False
                        End Select
                    End If
                End If
                ' Default identifiers are fixed keywords that produce a whole block, such as all
                ' processes or all charts. A keyword not listed in the Select matches no case and
                ' writes nothing.
                If identifier.IsDefaultIdentifier Then
                    RGUseDirtyHack = True
                    Logger.log(Me).Debug("Default Identifier: " & identifier.Identifier)

                    ' Each case builds its own list, writes into reportApp and then zeroes the
                    ' status bar, so the next bookmark starts with a fresh progress range.
                    Select Case identifier.Identifier
                        Case "AnyProcess"
                            ' Create Process entries
                            Dim plist As System.Collections.Generic.SortedList(Of Integer, String) = getProcessesForReport(ReportIdentifierParameterValues.Selected, reportApp.UserDefinedSequence, False)
                            ' An empty template means no sub-template, and in that case the
                            ' AnyProcess branch builds the process list but writes nothing at all.
                            Dim template As String = ""
                            Dim templatePath As String
                            ' Parameters are applied in ParamList order, and each "show" or
                            ' process-list entry replaces plist, so the last such parameter wins.
                            ' An unknown "show" value is skipped and keeps the earlier list; a
                            ' process list such as "A;B" becomes two ids.
                            For Each param As KeyValuePair(Of String, String) In identifier.ParamList
                                Select Case param.Key
                                    Case ReportIdentifierParameters.Show
                                        Select Case param.Value
                                            Case ReportIdentifierParameterValues.All, ReportIdentifierParameterValues.Selected, ReportIdentifierParameterValues.Answered
                                                plist = getProcessesForReport(param.Value, reportApp.UserDefinedSequence, False)
                                            Case Else
                                                Continue For
                                        End Select
                                    Case "template"
                                        template = param.Value
                                    Case ReportIdentifierParameters.ProcessList
                                        Dim procList As String() = param.Value.Split(New Char() {";"c})
                                        plist.Clear()
                                        ' The Boolean is the one the AllGeneralQuestions case
                                        ' passes as True, so False here keeps this list to
                                        ' ordinary processes.
                                        plist = getProcessesForReport(False, procList)
                                End Select
                            Next
                            ' Generate Report Part
                            If Not String.IsNullOrEmpty(template) Then
                                ' we have to load a generic template to output the values
                                templatePath = Path.GetDirectoryName(reportApp.templatePath) + "\" + template
                                ' Lookup order: first next to the main template, then English_GB,
                                ' then German_AUT. Because the German check runs last, it wins
                                ' when both resource folders hold the file. If none of the three
                                ' exists, the first path is kept, and any failure in opening it
                                ' ends in the catch below.
                                If Not File.Exists(templatePath) Then
                                    ' try the English_GB folder if exists and the file can be found here
                                    If File.Exists(PathConstants.Instance.ResourcePath & "English_GB\" & template) Then
                                        templatePath = PathConstants.Instance.ResourcePath & "English_GB\" & template
                                    End If

                                    ' check German
                                    If File.Exists(PathConstants.Instance.ResourcePath & "German_AUT\" & template) Then
                                        templatePath = PathConstants.Instance.ResourcePath & "German_AUT\" & template
                                    End If

                                End If
                                ' Counts finished processes; MaxValue is the number of processes,
                                ' so the bar reaches its end after the last merge.
                                Dim iStep As Integer = 0
                                reportApp.StatusBarValues.MaxValue = plist.Count
                                reportApp.StatusBarValues.CurrentValue = 0
                                reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenericPart

                                For Each process As KeyValuePair(Of Integer, String) In plist
                                    ' GetTempFileName creates an empty file and returns its path;
                                    ' the nested report is saved into it and then merged into this
                                    ' document.
                                    Dim tmpFile As String = Path.GetTempFileName()
                                    ' The background is always transparent in the report
                                    Dim standardFieldColor As Color = ColorTranslator.FromHtml(CurrentQuestToolOperator.ToolSettings.DesignSettings.StandardUserFieldsTextColor)
                                    Try
                                        ' Switched to "new" object model - if we experience any problems with the behavior we can switch back to the old model
                                        Dim reportGen As New ReportWordApplication(templatePath, tmpFile, reportApp.DisplayNotes, reportApp.MaxDisplayLevel, reportApp.UserDefinedSequence, standardFieldColor, reportApp.ShowLegendForCharts)
                                        ' DictionaryEntry is a structure, so setting
                                        ' bookmark.Value changes only the loop copy; a new
                                        ' Hashtable is built from the copies and assigned back.
                                        ' For example, "AnyProcess.X" becomes "<process value>.X"
                                        ' for the current process.
                                        Dim bkmarks As New Hashtable()
                                        For Each bookmark As DictionaryEntry In reportGen.BookmarkList
                                            bookmark.Value = CType(bookmark.Value, String).Replace("AnyProcess.", process.Value & ".")
                                            bkmarks.Add(bookmark.Key, bookmark.Value)
                                        Next
                                        reportGen.BookmarkList = bkmarks
                                        reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateProcess & " " & CurrentQuestToolOperator.getProcessNameForProcessId(process.Value, False)
                                        ' Recursive call on the sub-template with openWord and
                                        ' closeWord both False: it fills the bookmarks, saves into
                                        ' tmpFile and returns. It shares this instance's fields,
                                        ' so RGNoFormattingOfUserValue and RGUseDirtyHack hold
                                        ' whatever its last bookmark left when control comes back
                                        ' here.
                                        generateWordReport(reportGen, False, False)
                                        iStep = iStep + 1
                                        reportApp.StatusBarValues.CurrentValue = iStep
                                        reportGen = Nothing
                                        ' The nested run has already saved tmpFile, so the merge
                                        ' only needs the file path; the merged text goes to the
                                        ' current range of the outer bookmark.
                                        reportApp.addGenericTemplate(tmpFile)
                                        reportApp.newLine()
                                        reportApp.flushBufferedString(True)
                                        ' Deleting here and again in Finally covers both the
                                        ' success path and the failure path; deleting a file that
                                        ' is already gone does not throw, and an IOException such
                                        ' as a file still in use is ignored, which leaves the temp
                                        ' file in place.
                                        File.Delete(tmpFile)
                                    Catch faex As FieldAccessException
                                        ReportThread.Abort()
                                    Catch fnfex As FileNotFoundException
                                        MessageBoxes.showErrorMessageBox(String.Format(My.Resources.msgErrorGenericTemplateFileNotFound, Environment.NewLine, tmpFile, templatePath))
                                        ReportThread.Abort()
                                    Catch ex As Exception
                                        MessageBoxes.showErrorMessageBox(String.Format(My.Resources.msgErrorGenericTemplateFileNotFound, Environment.NewLine, tmpFile, templatePath))
                                        ReportThread.Abort()
                                    Finally
                                        Try
                                            File.Delete(tmpFile)
                                        Catch ioex As IOException
                                        End Try
                                    End Try
                                Next
                                reportApp.newLine()
                                ' Zeroing the status values ends this part's progress range before
                                ' the next bookmark sets its own.
                                reportApp.StatusBarValues.MaxValue = 0
                                reportApp.StatusBarValues.CurrentValue = 0
                                reportApp.StatusBarValues.StatusText = ""
                                reportApp.StatusBarValues.OptionalStatusText = ""
                            End If
                        ' Uses the same list selection as AnyProcess, but writes each process
                        ' straight into the main document with WriteReportChildNode instead of
                        ' through a sub-template, and reads parameters only when there are any.
                        Case "AllProcesses"
                            'Create Process entries
                            Dim plist As System.Collections.Generic.SortedList(Of Integer, String) = getProcessesForReport(ReportIdentifierParameterValues.Selected, reportApp.UserDefinedSequence, False)
                            If identifier.HasParams Then
                                For Each param As KeyValuePair(Of String, String) In identifier.ParamList
                                    Select Case param.Key
                                        Case ReportIdentifierParameters.Show
                                            Select Case param.Value
                                                Case ReportIdentifierParameterValues.All, ReportIdentifierParameterValues.Selected, ReportIdentifierParameterValues.Answered
                                                    plist = getProcessesForReport(param.Value, reportApp.UserDefinedSequence, False)
                                                Case Else
                                                    Continue For
                                            End Select

                                        Case ReportIdentifierParameters.ProcessList
                                            Dim procList As String() = param.Value.Split(New Char() {";"c})
                                            plist.Clear()
                                            plist = getProcessesForReport(False, procList)
                                    End Select
                                Next
                            End If

                            Dim iStep As Integer = 0
                            reportApp.StatusBarValues.MaxValue = plist.Count
                            reportApp.StatusBarValues.CurrentValue = 0
                            reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateProcesses
                            For Each process As KeyValuePair(Of Integer, String) In plist
                                Dim rp As New ReportWordProcess
                                ' setupReportProcess fills the empty process for the given id, and
                                ' its result is cast back to ReportWordProcess so that
                                ' WriteReportChildNode can write it at the current range.
                                rp = CType(CurrentQuestToolOperator.setupReportProcess(process.Value, rp), ReportWordProcess)
                                reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateProcess & " " & CurrentQuestToolOperator.getProcessNameForProcessId(rp.ProcessId, False)
                                WriteReportChildNode(rp, reportApp)
                                iStep = iStep + 1
                                reportApp.StatusBarValues.CurrentValue = iStep

                                '!!! Neue Zeile !!!!
                                reportApp.newLine()
                                'need to flush the buffer here
                                reportApp.flushBufferedString(False)
                            Next
                            reportApp.addText(" ", True)

                            reportApp.StatusBarValues.MaxValue = 0
                            reportApp.StatusBarValues.CurrentValue = 0
                            reportApp.StatusBarValues.StatusText = ""
                            reportApp.StatusBarValues.OptionalStatusText = ""

                        ' Chart navigation entries are either nodes, which become h1 headlines, or
                        ' charts, which become an h2 title, the chart and its annotation. The
                        ' progress count covers both kinds, matching MaxValue = cList.Count.
                        Case "AllCharts"
                            'Create Chart entries
                            Dim cList As ArrayList = getAllChartIds(False)
                            Dim iStep As Integer = 0
                            reportApp.StatusBarValues.MaxValue = cList.Count
                            reportApp.StatusBarValues.CurrentValue = 0
                            reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateCharts

                            For i As Integer = 0 To cList.Count - 1
                                Dim navEntry As ChartNavListEntry = CType(cList.Item(i), ChartNavListEntry)
                                ' Fallback legend. The chart is looked up by GroupId in the charts
                                ' Hashtable; a missing key yields Nothing, the property read then
                                ' throws, and the catch logs it and keeps this default.
                                Dim legendText As String = "StandardSliderLegend"
                                Try
                                    Dim chart As AssessmentChart = CType(CType(CurrentQuestToolOperator.Assessment.AssessmentCharts.AssessmentChartsList, Hashtable)(navEntry.GroupId), AssessmentChart)
                                    If Not String.IsNullOrEmpty(chart.ChartLegendId) Then
                                        legendText = chart.ChartLegendId
                                    End If
                                Catch ex As Exception
                                    Logger.log(Me).Debug("Could not get the legendId for the chart-report-item: " & navEntry.ChartId & ";" & navEntry.GroupId)
                                End Try
                                'check if chart is node or entry
                                If navEntry.isNode Then
                                    ' it's only a headline
                                    ' do not check if chart is in report for nodes
                                    Try
                                        ' h1 and h2 are used to remain compatible with the reporting settings
                                        reportApp.formatText("h1")
                                        ' The style is set to h1, the text written, and the style
                                        ' switched back to standard before the next line, so later
                                        ' writes are not formatted as headings.
                                        reportApp.addText(navEntry.TextToDisplay)
                                        reportApp.newLine()
                                        reportApp.formatText("standard")
                                        reportApp.newLine()

                                    Catch ex As Exception
                                        If Not Disposing = True Then
                                            MessageBoxes.showErrorMessageBox(My.Resources.msgReportingErrorWord)
                                            ReportThread.Abort()
                                        End If
                                    End Try
                                Else
                                    ' it's a chart
                                    ' first we check if the chart should be in the report
                                    Dim InReport As String = CurrentQuestToolOperator.GetChartUservalue("InReport", navEntry.ChartId)
                                    ' Only the exact value "0" keeps a chart out; any other value,
                                    ' including an empty one, puts it in the report.
                                    If Not InReport = "0" Then

                                        Dim chartName As String = ""
                                        ' A user-set alias name replaces the navigation text as
                                        ' the chart title; when empty, the navigation text is
                                        ' used.
                                        chartName = CurrentQuestToolOperator.GetChartUservalue("Aliasname", navEntry.ChartId)
                                        If String.IsNullOrEmpty(chartName) Then
                                            chartName = navEntry.TextToDisplay
                                        End If

                                        ' second we will try to generate the entry
                                        reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateChart & " " & chartName
                                        Try
                                            ' h1 and h2 are used to remain compatible with the reporting settings
                                            reportApp.formatText("h2")
                                            reportApp.addText(chartName)
                                            reportApp.newLine(2)
                                            reportApp.formatText("standard")

                                            ' The chart id selects the chart, the group its data,
                                            ' and legendText the legend worked out above.
                                            reportApp.addChart(navEntry.ChartId, navEntry.GroupId, legendText)
                                            reportApp.newLine(2)
                                            Dim annotation As String = CurrentQuestToolOperator.GetChartUservalue("Annotation", navEntry.ChartId)
                                            ' The annotation user value is inserted as RTF so that
                                            ' its formatting survives, placed right after the
                                            ' chart.
                                            reportApp.addRTFText(annotation)
                                        Catch ex As Exception
                                            If Not Disposing = True Then
                                                MessageBoxes.showErrorMessageBox(My.Resources.msgReportingErrorWord)
                                                ReportThread.Abort()
                                            End If
                                        End Try
                                    End If
                                End If
                                ' Advanced for every entry, whether node, excluded chart or
                                ' written chart, so the bar always ends at cList.Count.
                                iStep = iStep + 1
                                reportApp.StatusBarValues.CurrentValue = iStep
                            Next
                            Try
                                reportApp.newLine()
                            Catch ex As Exception
                                If Not Disposing = True Then
                                    MessageBoxes.showErrorMessageBox(My.Resources.msgReportingErrorWord)
                                    ReportThread.Abort()
                                End If
                            End Try

                            reportApp.StatusBarValues.MaxValue = 0
                            reportApp.StatusBarValues.CurrentValue = 0
                            reportApp.StatusBarValues.StatusText = ""
                        ' Same list handling as AllProcesses, but with the Boolean set to True in
                        ' both getProcessesForReport calls, and without a newline or flush after
                        ' each process.
                        Case "AllGeneralQuestions"
                            'Create Process entries
                            Dim plist As System.Collections.Generic.SortedList(Of Integer, String) = getProcessesForReport(ReportIdentifierParameterValues.Selected, reportApp.UserDefinedSequence, True)
                            If identifier.HasParams Then
                                For Each param As KeyValuePair(Of String, String) In identifier.ParamList
                                    Select Case param.Key
                                        Case ReportIdentifierParameters.Show
                                            Select Case param.Value
                                                Case ReportIdentifierParameterValues.All, ReportIdentifierParameterValues.Selected, ReportIdentifierParameterValues.Answered
                                                    plist.Clear()
                                                    plist = getProcessesForReport(param.Value, reportApp.UserDefinedSequence, True)
                                                Case Else
                                                    Continue For
                                            End Select
                                        Case ReportIdentifierParameters.ProcessList
                                            Dim procList As String() = param.Value.Split(New Char() {";"c})
                                            plist.Clear()
                                            plist = getProcessesForReport(True, procList)
                                    End Select
                                Next
                            End If

                            Dim iStep As Integer = 0
                            reportApp.StatusBarValues.MaxValue = plist.Count
                            reportApp.StatusBarValues.CurrentValue = 0
                            reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateGQs
                            For Each process As KeyValuePair(Of Integer, String) In plist
                                Dim rp As New ReportWordProcess
                                rp = CType(CurrentQuestToolOperator.setupReportProcess(process.Value, rp), ReportWordProcess)
                                reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateGQ & " " & CurrentQuestToolOperator.getProcessNameForProcessId(rp.ProcessId, False)
                                WriteReportChildNode(rp, reportApp)
                                iStep = iStep + 1
                                reportApp.StatusBarValues.CurrentValue = iStep
                            Next
                            Try
                                reportApp.newLine()
                            Catch ex As Exception
                                If Not Disposing = True Then
                                    MessageBoxes.showErrorMessageBox(My.Resources.msgReportingErrorWord)
                                    ReportThread.Abort()
                                End If
                            End Try

                            reportApp.StatusBarValues.MaxValue = 0
                            reportApp.StatusBarValues.CurrentValue = 0
                            reportApp.StatusBarValues.StatusText = ""
                            reportApp.StatusBarValues.OptionalStatusText = ""

                        Case "ReportToolTitle"
                            ' Writes the assembly title of the running application as plain text.
                            reportApp.addText(My.Application.Info.Title, True)
                        Case "RuleCheckResult"

                            ' Without the rule-checking feature nothing is written, and the
                            ' bookmark range stays empty until the bookmarks are deleted.
                            If ActivationFeatures.FeatureRuleChecking Then

                                'Insert results of Rule Check or status if Rule Check hasn't been performed yet
                                'Do not insert any changes made to the user values after the rule check,
                                'because they might causing the assignment of the the text color (e.g. 'red' instead of 'black')
                                If Not AssessmentTool.CurrentAssessmentUserValueChanged And _RulesCheckedAndNoUserValueHasChanged Then
                                    ' Both conditions must hold: the current assessment has no
                                    ' changed user value and the rules were checked with no change
                                    ' since. Otherwise a status text is written instead of a
                                    ' result that could be out of date.
                                    reportApp.addRTFText(RulesOperator.GetCheckResultForClipBoard(SystemFonts.DefaultFont))
                                Else
                                    reportApp.addText(My.Resources.reportingStatusRuleCheckResult, True)
                                End If
                            End If

                        ' The table is added only when a document list exists and has at least one
                        ' entry; otherwise the bookmark stays empty.
                        Case "DocList"
                            ' generate document list
                            Dim _tempList As Assessment.DocumentList.DocumentList
                            _tempList = CurrentQuestToolOperator.Assessment.UserData.DocumentList
                            If _tempList IsNot Nothing Then
                                If _tempList.DocumentListEntries.Count > 0 Then
                                    reportApp.addTable(_tempList)
                                End If
                            End If
                    End Select
                Else
                    ' Only marks non-default identifiers; the process-identifier check below sets
                    ' this flag again for every bookmark.
                    RGUseDirtyHack = False
                End If
                ' GenerateSingleProcess and the status bar are set on the ReportWordApp field,
                ' while the content goes to reportApp; in the nested sub-template calls these may
                ' be different objects.
                If identifier.IsProcessIdentifier Then
                    RGUseDirtyHack = True
                    ReportWordApp.GenerateSingleProcess = True
                    Dim rp As New ReportWordProcess
                    rp = CType(CurrentQuestToolOperator.setupReportProcess(identifier.ProcessId, rp), ReportWordProcess)
                    ' write Process
                    Dim maxlevel As String = CurrentQuestToolOperator.GetUserValue("CLmax", rp.ProcessId, rp.ProcessId)
                    ' Progress is measured in capability levels: the process's own "CLmax" user
                    ' value, or the user setting when it is empty. For example, "3" gives a bar of
                    ' 1 of 3.
                    Dim step1 As Integer
                    If String.IsNullOrEmpty(maxlevel) Then
                        maxlevel = CurrentQuestToolOperator.UserSettings.MaxAssessedCapabilityLevel
                    End If
                    step1 = 1
                    ReportWordApp.StatusBarValues.MaxValue = CInt(maxlevel)
                    ReportWordApp.StatusBarValues.CurrentValue = step1
                    ReportWordApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateProcess & " " & CurrentQuestToolOperator.getProcessNameForProcessId(rp.ProcessId, False)
                    WriteReportChildNode(rp, reportApp)

                    ' GenerateSingleProcess is True only while this one process is written, then
                    ' reset so that later parts are not affected.
                    ReportWordApp.GenerateSingleProcess = False
                    ReportWordApp.StatusBarValues.MaxValue = 0
                    ReportWordApp.StatusBarValues.CurrentValue = 0
                    ReportWordApp.StatusBarValues.StatusText = ""
                    ReportWordApp.StatusBarValues.OptionalStatusText = ""
                Else
                    ' After this point RGUseDirtyHack is True only for process identifiers; the
                    ' True set earlier for default identifiers does not last past this check.
                    RGUseDirtyHack = False
                End If

                ' A general question is written like a single process, with fixed progress values
                ' of 1 of 3.
                If identifier.IsGeneralQuestion Then
                    ' General Questions
                    Dim rp As New ReportWordProcess
                    rp = CType(CurrentQuestToolOperator.setupReportProcess(identifier.ProcessId, rp), ReportWordProcess)
                    ReportWordApp.StatusBarValues.MaxValue = 3
                    ReportWordApp.StatusBarValues.CurrentValue = 1
                    ReportWordApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateGQ & " " & CurrentQuestToolOperator.getProcessNameForProcessId(rp.ProcessId, False)
                    WriteReportChildNode(rp, reportApp)
                    ReportWordApp.GenerateSingleProcess = False
                    ReportWordApp.StatusBarValues.MaxValue = 0
                    ReportWordApp.StatusBarValues.CurrentValue = 0
                    ReportWordApp.StatusBarValues.StatusText = ""
                    ReportWordApp.StatusBarValues.OptionalStatusText = ""
                End If

                ' Here identifier.Identifier is the chart id used for the user-value lookups and
                ' addChart. A chart whose InReport is "0" gets nothing, not even the separating
                ' space.
                If identifier.IsChartsIdentifier Then
                    ' put in charts !
                    Dim InReport As String = CurrentQuestToolOperator.GetChartUservalue("InReport", identifier.Identifier)
                    If Not InReport = "0" Then

                        reportApp.StatusBarValues.OptionalStatusText = My.Resources.reportingStatusMsgAddChart
                        ' This space is written before the parameters are checked, so it appears
                        ' even when no group is given and no chart follows.
                        reportApp.addText(" ", True)

                        ' check for reporting parameters
                        Dim group As String = ""
                        Dim inclusiveheading As String = ""
                        If identifier.HasParams Then
                            For Each param As KeyValuePair(Of String, String) In identifier.ParamList
                                Select Case param.Key
                                    Case ReportIdentifierParameters.Group
                                        ' Group and inclusiveheading are normalised in case, so
                                        ' "True" or "TRUE" also turn on the heading.
                                        group = param.Value.ToUpper ' Groups are Uppercase
                                    Case "inclusiveheading"
                                        inclusiveheading = param.Value.ToLower
                                End Select
                            Next
                        End If

                        ' Without a group parameter no chart, heading or annotation is written.
                        If Not String.IsNullOrEmpty(group) Then

                            If inclusiveheading.Equals("true") Then

                                ' Entry Heading
                                Try
                                    Dim textToShow As String = ""
                                    Dim chartToShow As ChartNavListEntry = Nothing
                                    ' The first navigation entry whose chart id matches supplies
                                    ' the default heading text. If there is none, no heading is
                                    ' written, and any error here is ignored so the chart is still
                                    ' added.
                                    For Each navEntry As ChartNavListEntry In getAllChartIds(True)
                                        If navEntry.ChartId.Equals(identifier.Identifier) Then
                                            chartToShow = navEntry
                                            Exit For
                                        End If
                                    Next

                                    If Not IsNothing(chartToShow) Then
                                        textToShow = CurrentQuestToolOperator.GetChartUservalue("Aliasname", identifier.Identifier)
                                        If String.IsNullOrEmpty(textToShow) Then
                                            textToShow = chartToShow.TextToDisplay
                                        End If
                                        reportApp.formatText("h2")
                                        reportApp.addText(textToShow)
                                        reportApp.newLine()
                                        reportApp.formatText("standard")
                                        reportApp.newLine()
                                    End If

                                Catch ex As Exception

                                End Try

                            End If

                            ' Add Charts
                            Dim legendText As String = "StandardSliderLegend"
                            Try
                                ' Unlike AllCharts, the legend is looked up by the group
                                ' parameter; a missing group leads to Nothing, the caught error,
                                ' and the default legend.
                                Dim chart As AssessmentChart = CType(CType(CurrentQuestToolOperator.Assessment.AssessmentCharts.AssessmentChartsList, Hashtable)(group), AssessmentChart)
                                If Not String.IsNullOrEmpty(chart.ChartLegendId) Then
                                    legendText = chart.ChartLegendId
                                End If
                            Catch ex As Exception
                                Logger.log(Me).Debug("Could not get the legendId for the chart-report-item: " & group)
                            End Try

                            reportApp.addChart(identifier.Identifier, group, legendText)

                            ' add annotation text
                            Dim annotation As String = CurrentQuestToolOperator.GetChartUservalue("Annotation", identifier.Identifier)
                            reportApp.addRTFText(annotation)
                        End If
                    End If
                End If

                ' A layout identifier names a layout of its IdentifierProcess. If that process is
                ' Nothing, only the trailing space and flush below happen.
                If identifier.IsLayoutIdentifier Then
                    Dim iStep As Integer = 0
                    reportApp.StatusBarValues.MaxValue = 2
                    reportApp.StatusBarValues.CurrentValue = 1
                    reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGeneratePartFor & " " & CurrentQuestToolOperator.getProcessNameForProcessId(identifier.ProcessId, False)
                    If Not IsNothing(identifier.IdentifierProcess) Then
                        Dim template As String = ""
                        ' check if there are template or show parameters
                        If identifier.HasParams Then
                            ' Only the "template" parameter counts here; every other parameter is
                            ' skipped.
                            For Each param As KeyValuePair(Of String, String) In identifier.ParamList
                                Select Case param.Key
                                    Case "template"
                                        template = param.Value
                                    Case Else
                                        Continue For
                                End Select
                            Next
                        End If
                        ' With a template, a sub-template copy is filled once for each item;
                        ' without one, the named layout is written directly with the last argument
                        ' False.
                        If Not String.IsNullOrEmpty(template) Then
                            ' we have to load a generic template to output the values

                            Dim templatePath As String = Path.GetDirectoryName(reportApp.templatePath) + "\" + template
                            ' Same template search as in the AnyProcess case: the main template
                            ' folder, then English_GB, then German_AUT, with German_AUT winning
                            ' when both exist.
                            If Not File.Exists(templatePath) Then

                                ' try the English_GB folder if exists and the file can be found here
                                If File.Exists(PathConstants.Instance.ResourcePath & "English_GB\" & template) Then
                                    templatePath = PathConstants.Instance.ResourcePath & "English_GB\" & template
                                End If

                                ' check German
                                If File.Exists(PathConstants.Instance.ResourcePath & "German_AUT\" & template) Then
                                    templatePath = PathConstants.Instance.ResourcePath & "German_AUT\" & template
                                End If

                            End If
                            ' The items come from the layout's generic identifier, not from the
                            ' process list, yet bookmarks in the sub-template still use the
                            ' "AnyProcess." prefix, which is replaced by each item's value below.
                            Dim rip As New ReportIdentifierProcess(identifier.ProcessId)
                            ' The conditions are already checked here!
                            Dim plist As System.Collections.Generic.SortedList(Of Integer, String) = CurrentQuestToolOperator.getItemsForGenericIdentifier(rip, identifier.Identifier)

                            Dim iStep2 As Integer = 0
                            reportApp.StatusBarValues.MaxValue = plist.Count
                            reportApp.StatusBarValues.CurrentValue = 0
                            reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenericPart

                            For Each process As KeyValuePair(Of Integer, String) In plist
                                Dim tmpFile As String = Path.GetTempFileName()
                                ' The background is always transparent in the report
                                Dim standardFieldColor As Color = ColorTranslator.FromHtml(CurrentQuestToolOperator.ToolSettings.DesignSettings.StandardUserFieldsTextColor)
                                Try
                                    ' Switched to "new" object model - if we experience any problems with the behavior we can switch back to the old model
                                    Dim reportGen As New ReportWordApplication(templatePath, tmpFile, reportApp.DisplayNotes, reportApp.MaxDisplayLevel, reportApp.UserDefinedSequence, standardFieldColor, reportApp.ShowLegendForCharts)
                                    Dim bkmarks As New Hashtable()
                                    For Each bookmark As DictionaryEntry In reportGen.BookmarkList
                                        bookmark.Value = CType(bookmark.Value, String).Replace("AnyProcess.", process.Value & ".")
                                        bkmarks.Add(bookmark.Key, bookmark.Value)
                                    Next
                                    reportGen.BookmarkList = bkmarks
                                    ' The raw item value is shown as progress text, not a process
                                    ' name.
                                    reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateSpecificInfo & ": " & process.Value

                                    generateWordReport(reportGen, False, False)
                                    ' Progress for this loop is counted in iStep, declared at the
                                    ' start of the layout block.
                                    iStep = iStep + 1
                                    reportApp.StatusBarValues.CurrentValue = iStep
                                    reportGen = Nothing
                                    reportApp.addGenericTemplate(tmpFile)
                                    reportApp.newLine()
                                    reportApp.flushBufferedString(True)
                                    File.Delete(tmpFile)
                                Catch faex As FieldAccessException
                                    ReportThread.Abort()
                                Catch fnfex As FileNotFoundException
                                    MessageBoxes.showErrorMessageBox(String.Format(My.Resources.msgErrorGenericTemplateFileNotFound, Environment.NewLine, tmpFile, templatePath))
                                    ReportThread.Abort()
                                Catch ex As Exception
                                    MessageBoxes.showErrorMessageBox(String.Format(My.Resources.msgErrorGenericTemplateFileNotFound, Environment.NewLine, tmpFile, templatePath))
                                    ReportThread.Abort()
                                Finally
                                    Try
                                        File.Delete(tmpFile)
                                    Catch ioex As IOException
                                    End Try
                                End Try
                            Next
                            reportApp.newLine()
                            reportApp.StatusBarValues.MaxValue = 0
                            reportApp.StatusBarValues.CurrentValue = 0
                            reportApp.StatusBarValues.StatusText = ""
                            reportApp.StatusBarValues.OptionalStatusText = ""

                        Else
                            ' dealing with simple identifiers
                            WriteReportChildNodeRecursive(identifier.IdentifierProcess.IdentifierLayouts(identifier.Identifier), CType(identifier.IdentifierProcess, ICurrentProcess), reportApp, False)

                        End If

                    End If
                    ' The trailing space is written for every layout identifier, including when
                    ' IdentifierProcess is Nothing.
                    reportApp.addText(" ", True)
                    'need to flush the buffer for all text since there are (maybe) newlines in it
                    reportApp.flushBufferedString(True)
                    reportApp.StatusBarValues.MaxValue = 0
                    reportApp.StatusBarValues.CurrentValue = 0
                    reportApp.StatusBarValues.StatusText = ""
                    reportApp.StatusBarValues.OptionalStatusText = ""
                End If

                ' A specific identifier is looked up in its process's IdentifierDictionary. The
                ' "_NF" flag chooses between the formatted call followed by a flush and the
                ' unformatted call without one.
                If identifier.IsSpecificIdentifier Then
                    Dim iStep As Integer = 0
                    reportApp.StatusBarValues.MaxValue = 2
                    reportApp.StatusBarValues.CurrentValue = 1
                    reportApp.StatusBarValues.StatusText = "Generate Specific Information"
                    ' With formatting, the node is written and the buffer flushed; the status
                    ' values are then zeroed.
                    If Not RGNoFormattingOfUserValue Then
                        If Not IsNothing(identifier.IdentifierProcess) Then
                            WriteReportChildNodeRecursive(identifier.IdentifierProcess.IdentifierDictionary.Item(identifier.Identifier), CType(identifier.IdentifierProcess, ICurrentProcess), reportApp, True)
                        End If
                        'need to flush the buffer for all text since there are (maybe) newlines in it
                        reportApp.flushBufferedString(True)
                        reportApp.StatusBarValues.MaxValue = 0
                        reportApp.StatusBarValues.CurrentValue = 0
                        reportApp.StatusBarValues.StatusText = ""
                        reportApp.StatusBarValues.OptionalStatusText = ""
                    Else
                        If Not IsNothing(identifier.IdentifierProcess) Then
                            ' The extra True argument requests output without formatting. The flag
                            ' is reset only when a process existed and the node was written;
                            ' otherwise it stays True until the next bookmark sets it again.
                            WriteReportChildNodeRecursive(identifier.IdentifierProcess.IdentifierDictionary.Item(identifier.Identifier), CType(identifier.IdentifierProcess, ICurrentProcess), reportApp, True, True)
                            RGNoFormattingOfUserValue = False
                        End If
                        reportApp.StatusBarValues.MaxValue = 0
                        reportApp.StatusBarValues.CurrentValue = 0
                        reportApp.StatusBarValues.StatusText = ""
                        reportApp.StatusBarValues.OptionalStatusText = ""
                    End If

                End If
            Next

            'replace all f*** Bookmarks with the current text
            bookmarks = reportApp.BookmarkList
            ' Runs only after every bookmark is filled, and reads the bookmark list again from
            ' reportApp so that the same object that was filled is the one cleaned.
            For Each idf As DictionaryEntry In bookmarks
                reportApp.deleteCurrentRange(CStr(idf.Key))
            Next

            'delete all empty words and so on...
            reportApp.deleteStrangeThings()

            ' These fixed values only move the visible progress; the table of contents is not
            ' updated in this method.
            reportApp.StatusBarValues.MaxValue = 10
            reportApp.StatusBarValues.CurrentValue = 1
            reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgUpdateToC
            ' update ToC is done directly after axtece-calculation in ReportWordLayout

            reportApp.StatusBarValues.MaxValue = 20
            ' Shown just before saving, which can take time for a large document.
            reportApp.StatusBarValues.CurrentValue = 3
            reportApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgSaveFile

            '*** we have to pass the FilePath ***
            reportApp.SaveAndClose(closeWord)

            ' Reset after saving so that no stale progress stays visible once the report is done.
            reportApp.StatusBarValues.MaxValue = 0
            reportApp.StatusBarValues.CurrentValue = 0
            reportApp.StatusBarValues.StatusText = ""
            reportApp.StatusBarValues.OptionalStatusText = ""

            ' SaveFilePath is read after SaveAndClose, so it must still hold the saved path at
            ' that point. Process.Start opens it with the program registered for the file type,
            ' and any failure is only logged.
            If openWord Then
                Try
                    System.Diagnostics.Process.Start(reportApp.SaveFilePath)
                Catch ex As Exception
                    ' A desktop without a program for the file (Mono without one) cannot show it; the report stays written.
                    Logger.log(Me).Info("The report could not be opened: " & ex.Message)
                End Try
            End If

        End Sub
#End Region

    End Class
End Namespace
