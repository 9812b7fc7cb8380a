Imports System.Windows.Forms
Imports System.IO

Imports log4net
Imports Torrelio.QuestTool.Identifier
Imports NetOffice.ExcelApi.Enums
Imports System.Text.RegularExpressions
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Logging
Imports System.Text


Namespace Reporting
Partial Public Class ReportGenerator
    Implements IDisposable

#Region "Class members"

#End Region

#Region "Reporting Utility methods"


    ''' This method has to be used to set Identifiers in Excel Cells, because only then the cell is really filled with data. 
    ''' This is due to the fact, that the general write method [...].cell(index) = xyz
    ''' does not write the data in the worksheet cell, but makes it unable to write the ID afterwards and a comment afterwards. Only setting text by
    ''' definining the ID does read the cell in the Worksheet and is gives a reference to it which can be used later on for setting comments.
    <CLSCompliant(False)> _
    Public Sub writeIDToExcel(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal text As String, ByVal worksheet As NetOffice.ExcelApi.Worksheet)
        ' A column entry of 0 means no sheet column is assigned yet for this logical index. Excel
        ' cell indexes start at 1, so the entry must be filled before the cell is addressed.
        If columnCount(columnIndex) = 0 Then
            getNextEmptyColumn(worksheet, columnIndex)
        End If
        Try
            ' rowCount and columnCount map the logical indexes passed in to worksheet coordinates,
            ' and both arrays must already be sized to cover them.
            worksheet.Cells(rowCount(rowIndex), columnCount(columnIndex)).ID = text
        Catch e As Exception
            ' After reporting the failing coordinates, Excel is probed. If it no longer answers,
            ' continueGenerating is cleared instead of retrying.
            showErrorMessageBox(My.Resources.Resources.reportingExcelWriteToWorksheet & "(" & Me.rowCount(rowIndex) & "," & Me.columnCount(columnIndex) & ")")
            ExcelIsRunning(worksheet)
        End Try

    End Sub


    ''' Provides a means of setting the backgroundcolor of a certain cell with the coordinates
    ''' provided as parameters.
    <CLSCompliant(False)> _
    Public Sub colorCellInExcel(ByVal rowIndex As Integer, ByVal columnIndex As Integer, _
                                ByVal backgroundcolor As System.Drawing.Color, ByVal worksheet As NetOffice.ExcelApi.Worksheet)
        ' Same column assignment rule as in writeIDToExcel.
        If columnCount(columnIndex) = 0 Then
            getNextEmptyColumn(worksheet, columnIndex)
        End If
        Try
            worksheet.Cells(rowCount(rowIndex), columnCount(columnIndex)).Interior.Color = backgroundcolor

        Catch e As Exception
            showErrorMessageBox(My.Resources.Resources.reportingExcelWriteToWorksheet & "(" & Me.rowCount(rowIndex) & "," & Me.columnCount(columnIndex) & ")")
            ExcelIsRunning(worksheet)
        End Try

    End Sub

    <CLSCompliant(False)> _
    Public Sub ExcelIsRunning(ByVal worksheet As NetOffice.ExcelApi.Worksheet)

        ' Reading a property of the worksheet is used as a liveness check. Any exception, or an
        ' empty name, counts as Excel being gone.
        Try
            Dim test As String = worksheet.Name
            If String.IsNullOrEmpty(test) Then
                continueGenerating = False
            End If

        Catch e As Exception
            continueGenerating = False
        End Try

    End Sub
    Private Sub ExcelKiller()

        Dim ps As Process() = Process.GetProcessesByName("EXCEL")

        For Each p As Process In ps
            p.Kill()
        Next
    End Sub

    ''' Return a sorted list consisting of the Processes defined for the report generation and the numbers of evaluated processes.
    ''' The list contains process paths which can be returned. The selection eighter returns a list of all processes with path information viz. 
    ''' all processes bearing a return value "answered" or "assessed=0" or all processes from the assessed process list which are
    ''' marked as "answered".
    ''' Returned Dictionary looks e.g. like
    ''' 1=Align.BPs.01
    ''' 2=Align.BPs.02
    ''' .. 
    '''
    ''' The parameter "howMuch" determines which processes are accessed. The parameter may have the values
    ''' all - All processes
    ''' selected - All processes selected in the user interface
    ''' answered - All processes with value "answered"
    ''' The parameter "userDefinedSeq" determines whether the sequence of appearence of processes is as defined in the 
    ''' user interface tree or whether the eval order is as given by the user defined sequence from configuration file.
    ''' The parameter generalQList determines whether the processes or general questions should be delivered.
    Private Function getProcessesForReport(ByVal howMuch As String, ByVal userDefinedSequence As Boolean, ByVal generalQList As Boolean) As SortedList(Of Integer, String)
        Dim sortedProcesses As SortedList(Of Integer, String)
        Dim validProcesses As SortedList(Of Integer, String)
        Dim reportProcesses As SortedList(Of Integer, String) = New SortedList(Of Integer, String)
        Dim directoryEntryCount As Integer = 0
        Dim orderString As String = ""

        ' Get Process list respectively the list of General questions which is the same properly bearing the name SortedProcessList
        If Not generalQList Then
            sortedProcesses = CurrentQuestToolOperator.SortedProcesses
        Else
            sortedProcesses = New SortedList(Of Integer, String)
            sortedProcesses = CurrentQuestToolOperator.SortedGQs
        End If

        ' Selected and Answered match against this list by value (process id), not by key.
        validProcesses = CurrentQuestToolOperator.AllProcessesToAssess

        If userDefinedSequence Then
            Dim processesUserSorted As New SortedList(Of Integer, String)

            For Each entry As KeyValuePair(Of Integer, String) In sortedProcesses
                orderString = CurrentQuestToolOperator.GetProcessUserValue("assessedOrder", entry.Value)
                ' assessedOrder must hold a distinct integer for every entry. A non-numeric value
                ' makes CInt throw, and a repeated one makes SortedList.Add throw
                ' ArgumentException.
                processesUserSorted.Add(CInt(orderString), entry.Value)

            Next
            sortedProcesses = processesUserSorted
        End If


        ' The result is renumbered from 1 upwards with no gaps, in key order of sortedProcesses,
        ' so the keys are positions and not the original tree keys. A howMuch value that matches
        ' none of the cases yields an empty list.
        For Each entry As KeyValuePair(Of Integer, String) In sortedProcesses
            Select Case howMuch
                Case ReportIdentifierParameterValues.All
                    directoryEntryCount += 1
                    reportProcesses.Add(directoryEntryCount, entry.Value)
                Case ReportIdentifierParameterValues.Selected
                    If validProcesses.ContainsValue(entry.Value) Then
                        directoryEntryCount += 1
                        reportProcesses.Add(directoryEntryCount, entry.Value)
                    End If
                Case ReportIdentifierParameterValues.Answered
                    If validProcesses.ContainsValue(entry.Value) Then
                        ' The "answered" user value must be convertible by CBool, for example
                        ' "True", "False" or a number. Anything else throws.
                        If (CBool(CurrentQuestToolOperator.GetProcessUserValue("answered", entry.Value))) Then
                            directoryEntryCount += 1
                            reportProcesses.Add(directoryEntryCount, entry.Value)
                        End If
                    End If
            End Select
        Next
        getProcessesForReport = reportProcesses

    End Function

    ''' Return a sorted list consisting of the Processes defined for the report generation out of a list of processes given to the method.
    ''' It should only be used for reporting.
    ''' Parameters : generalQList determines whether the routine is processing the general question list or the ordinary process list.
    '''              processListFromParameters contains a string array consisting of tokens OR list of fully qualified Ids of processes.
    ''' The validation algorithm checks whether any process which is  assessed, which could be all processes or only the ones selected during a reporting
    ''' run is stored in a local variable. The process from the parameterlist is accepted only if it is found within the assessed list. 
    Private Function getProcessesForReport(ByVal generalQList As Boolean, ByVal processListFromParameters() As String) As SortedList(Of Integer, String)
        Dim processesFromParameters As SortedList(Of Integer, String) = New SortedList(Of Integer, String)
        Dim AllProcesses As SortedList(Of Integer, String)
        Dim fqProcessId As String

        ' Do nothing if nothing has been given
        If processListFromParameters.Length = 0 Then Return processesFromParameters

        ' Get every process, which has been assessed respectively all processes as GQ list
        AllProcesses = getProcessesForReport("all", False, generalQList)

        For Each processEntry As KeyValuePair(Of Integer, String) In AllProcesses
            ' Process parameter which is first qualified
            For Each p As String In processListFromParameters
                ' Tokens without the user data id prefix are qualified with it, and both sides are
                ' compared in lower case. For example, with user data id "Q" the token
                ' "Align.BPs.01" is compared as "q.align.bps.01".
                fqProcessId = CurrentQuestToolOperator.Assessment.UserData.UserDataId.ToLower()
                If Not p.ToLower().StartsWith(fqProcessId) Then
                    p = fqProcessId + "." + p
                End If
                If processEntry.Value.ToLower().Equals(p.ToLower()) Then
                    ' Keys are taken from the "all" list, so the result keeps tree order and not
                    ' the order of the parameters. Two tokens naming the same process add the same
                    ' key twice, and Add throws ArgumentException.
                    processesFromParameters.Add(processEntry.Key, processEntry.Value)
                End If
            Next
        Next
        Return processesFromParameters

    End Function

    ''' <summary>
    ''' Method sets all report option menus to usable or none usable state
    ''' </summary>
    ''' <param name="switchOn">True to activate menu items</param>
    ''' <remarks></remarks>
    Public Sub switchMenuItemsForReport(ByVal switchOn As Boolean)
        MainWindow.ribbonMain.Enabled = switchOn
        MainWindow.pnlMain.Enabled = switchOn

        'set Location and Dimensions of Cancel button with respect to the actual position of the
        'Generate Report button
        Dim top As Integer = MainWindow.btnCancelReport.Top
        ' Brought to front so the cancel button is drawn over the generate button it is placed on.
        MainWindow.btnCancelReport.BringToFront()
        Dim cancelRepLocation As New Point(0, 0)
        Dim pnlMain As Panel = MainWindow.pnlMain
        Dim tabControlReportTemplates As TabControl = MainWindow.ReportsContent.TabReportTemplates
        Dim leftPanelOffsetTop As Integer = 0
        Dim leftPanelOffsetLeft As Integer = 0
        Dim generateReportOffsetTop As Integer = 0
        Dim generateReportOffsetLeft As Integer = 0
        Dim tabPageReportTemplates As TabPage = tabControlReportTemplates.SelectedTab
        Dim generateReportButton As Button = Nothing

        ' The selected tab must be one of these four. Otherwise generateReportButton stays Nothing
        ' and the position computation below fails.
        Select Case tabPageReportTemplates.Name
            Case MainWindow.ReportsContent.TabReportWordTemplates.Name
                generateReportButton = MainWindow.ReportsContent.btnReportGenerateWordReport
                ' Only the Word tab adds the positions of the pnlRCGenReport panels to the cancel
                ' button location. The other tabs use only the button's own position inside the
                ' tab page.
                leftPanelOffsetTop = MainWindow.ReportsContent.pnlRCGenReport.Top
                leftPanelOffsetLeft = MainWindow.ReportsContent.pnlRCGenReportLeft.Top
                generateReportOffsetTop = MainWindow.ReportsContent.pnlRCGenReport.Left
                generateReportOffsetLeft = MainWindow.ReportsContent.pnlRCGenReportLeft.Left
                MainWindow.btnCancelReport.Enabled = True
            Case MainWindow.ReportsContent.TabReportPowerPointTemplates.Name
                generateReportButton = MainWindow.ReportsContent.btnReportGeneratePowerPointReport
                MainWindow.btnCancelReport.Enabled = True
            Case MainWindow.ReportsContent.TabReportHTMLSettings.Name
                generateReportButton = MainWindow.ReportsContent.btnReportGenerateHTMLReport
                MainWindow.btnCancelReport.Enabled = True
            Case MainWindow.ReportsContent.TabReportExcelTemplates.Name
                generateReportButton = MainWindow.ReportsContent.btnReportGenerateExcelReport
                MainWindow.btnCancelReport.Enabled = True
        End Select

        'check TabControl and TabPage
        cancelRepLocation.X = pnlMain.Left + tabControlReportTemplates.Left + tabPageReportTemplates.Left + generateReportButton.Left + 3 + generateReportOffsetTop + generateReportOffsetLeft
        cancelRepLocation.Y = pnlMain.Top + tabControlReportTemplates.Top + tabPageReportTemplates.Top + generateReportButton.Top + 3 + leftPanelOffsetTop + leftPanelOffsetLeft
        ' The same size as the generate button, so that button is fully covered while a report
        ' runs.
        MainWindow.btnCancelReport.Size = generateReportButton.Size
        MainWindow.btnCancelReport.Location = cancelRepLocation

        'toggle Cancel button
        MainWindow.btnCancelReport.Visible = Not switchOn

        MainWindow.ribbonMain.Enabled = switchOn
    End Sub

    ''' Method returns the file name of the current assessment without extension
    Private Function getSaveFileName(ByVal templatePath As String) As String

        Dim assessmentFileName As String = ""
        ' Without an assessment path the result is an empty string. For example, a path ending in
        ' "Audit.xml" gives "Audit". templatePath is not read.
        If Not (String.IsNullOrEmpty(CurrentQuestToolOperator.Assessment.AssessmentPath)) Then
            assessmentFileName = Path.GetFileNameWithoutExtension(CurrentQuestToolOperator.Assessment.AssessmentPath)
        End If
        Return assessmentFileName
    End Function


    ''' Removes the first two parts of an identifier which starts with the given process id
    Private Function removePrefixFromIdentifier(ByVal identifier As String, ByVal currentProcessId As String) As String

        Dim idStrings As List(Of String)
        Dim shortedIdentifier As String = ""
        Dim dataID As String = CurrentQuestToolOperator.Assessment.UserData.UserDataId
        Dim delim As Char = "."c
        idStrings = New List(Of String)(identifier.Split(delim))
        Dim i As Integer

        ' Identifiers that do not start with currentProcessId give an empty string. Matching ones
        ' lose their first two dot-separated parts, for example "a.b.c.d" becomes "c.d". A
        ' matching identifier needs at least three parts, or Item(0) throws.
        If (identifier.StartsWith(currentProcessId)) Then
            idStrings.RemoveRange(0, 2)
            shortedIdentifier = idStrings.Item(0)
            If (idStrings.Count > 1) Then
                For i = 1 To idStrings.Count - 1
                    shortedIdentifier = shortedIdentifier + delim + idStrings.Item(i)
                Next
            End If
        End If

        Return shortedIdentifier
    End Function

    ''' Method asks user for a filepath/filename for the identifieres to be saved in by save data dialog
    Public Sub getAllIdentifiers()

        Dim saveIdentifiersDialog As New SaveFileDialog
        Dim fileName As String = ""
        Dim reportTitle As String = ""
        Dim r As DialogResult
        With saveIdentifiersDialog

            .Filter = "Text Documents (*.txt)|*.txt"
            .FileName = "identifiers.txt"
            .FilterIndex = 1
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            .RestoreDirectory = True
            .DefaultExt = ".txt"
            .Title = My.Resources.Resources.reportingSaveIdentifiersTo
        End With

        ' Cancel and Abort leave without writing. Any other result also leaves, through the empty
        ' file name check below.
        r = saveIdentifiersDialog.ShowDialog()
        Select Case r
            Case DialogResult.Cancel, DialogResult.Abort
                Exit Sub
            Case DialogResult.OK
                fileName = saveIdentifiersDialog.FileName
        End Select

        If String.IsNullOrEmpty(fileName) Then
            Exit Sub
        End If

        MainWindow.Refresh()
        SetMouseWaiting()


        UseStatusBar(0, CurrentQuestToolOperator.SortedProcesses.Count * 10, 10)

        reportTitle = ""
        ' The whole file is built in memory and written once at the end. Nothing is written if
        ' building the text fails part way.
        reportTitle = reportTitle & My.Resources.Resources.idfIdentifiersForProcesses & " " & System.Environment.NewLine
        reportTitle = reportTitle & "########################################" & System.Environment.NewLine
        reportTitle = reportTitle & "########################################" & System.Environment.NewLine
        reportTitle = reportTitle & System.Environment.NewLine
        reportTitle = reportTitle & System.Environment.NewLine

        For Each processEntry As KeyValuePair(Of Integer, String) In CurrentQuestToolOperator.SortedProcesses
            Dim processId As String = processEntry.Value
            Dim reportProcessId As ReportIdentifierProcess = New ReportIdentifierProcess(processId)
            setupReportProcessForIdentifier(reportProcessId)
            reportTitle = reportTitle & My.Resources.Resources.idfProcess & " " & CurrentQuestToolOperator.getProcessNameForProcessId(processId, False) & System.Environment.NewLine
            reportTitle = reportTitle & "########################################" & System.Environment.NewLine
            reportTitle = reportTitle & System.Environment.NewLine
            ' The process id itself is shown without its first two parts, and this shortened id is
            ' also the prefix of the layout lines below.
            reportTitle = reportTitle & removePrefixFromIdentifier(processId, processId) & System.Environment.NewLine
            reportTitle = reportTitle & System.Environment.NewLine
            reportTitle = reportTitle & My.Resources.Resources.idfLayoutDefinitions & System.Environment.NewLine
            For Each dictionaryEntry As KeyValuePair(Of String, LayoutNode) In reportProcessId.IdentifierLayouts
                reportTitle = reportTitle & removePrefixFromIdentifier(processId, processId) & "." & _
                    dictionaryEntry.Key & System.Environment.NewLine
            Next
            reportTitle = reportTitle + System.Environment.NewLine
            reportTitle = reportTitle & My.Resources.Resources.idfSpecificIdentifiers & System.Environment.NewLine

            For Each dictionaryEntry As KeyValuePair(Of String, LayoutNode) In reportProcessId.IdentifierDictionary

                reportTitle = reportTitle + removePrefixFromIdentifier(dictionaryEntry.Key, processId) & System.Environment.NewLine

                ' Add all the dictionary entries for the repeating objects and do not display original entry ending with "XX"
                For Each tmp As KeyValuePair(Of String, List(Of String)) In RepIdSubstDict
                    If (dictionaryEntry.Key.EndsWith(tmp.Key)) Then

                        For Each replacement As String In tmp.Value
                            reportTitle = reportTitle + removePrefixFromIdentifier(Replace(dictionaryEntry.Key, tmp.Key, replacement), processId) + System.Environment.NewLine
                        Next
                    End If
                Next
            Next
            reportTitle = reportTitle + System.Environment.NewLine
            reportTitle = reportTitle + System.Environment.NewLine
            reportTitle = reportTitle + System.Environment.NewLine
            MainWindowModule.IncreaseStatusBar(1)
            MainWindowModule.SetStatusBarText(My.Resources.Resources.idfStatusMsgGenerateIdenfiersForProcess & " " & processId)
        Next

        UseStatusBar(0, CurrentQuestToolOperator.SortedGQs.Count * 10, 10)
        reportTitle = reportTitle + My.Resources.Resources.idfIdentifiersForGQs & System.Environment.NewLine
        reportTitle = reportTitle + "#########################################################" & System.Environment.NewLine
        reportTitle = reportTitle + "#########################################################" & System.Environment.NewLine
        reportTitle = reportTitle + String.Format(My.Resources.Resources.idfIdentifiersForGQsHint, System.Environment.NewLine) & System.Environment.NewLine
        reportTitle = reportTitle + "#########################################################" & System.Environment.NewLine
        reportTitle = reportTitle + "#########################################################" & System.Environment.NewLine
        reportTitle = reportTitle + System.Environment.NewLine
        reportTitle = reportTitle + System.Environment.NewLine

        For Each processEntry As KeyValuePair(Of Integer, String) In CurrentQuestToolOperator.SortedGQs
            Dim processId As String = processEntry.Value
            Dim reportProcessId As ReportIdentifierProcess = New ReportIdentifierProcess(processId)
            setupReportProcessForIdentifier(reportProcessId)
            reportTitle = reportTitle + My.Resources.Resources.idfGQ & " " & CurrentQuestToolOperator.getProcessNameForProcessId(processId, False) & System.Environment.NewLine
            reportTitle = reportTitle & "########################################" & System.Environment.NewLine
            reportTitle = reportTitle & System.Environment.NewLine
            ' General question identifiers are printed in full, unlike process identifiers, and
            ' they get no repeat substitution lines.
            reportTitle = reportTitle + processId & System.Environment.NewLine
            reportTitle = reportTitle & System.Environment.NewLine
            reportTitle = reportTitle + My.Resources.Resources.idfLayoutDefinitions & System.Environment.NewLine
            For Each dictionaryEntry As KeyValuePair(Of String, LayoutNode) In reportProcessId.IdentifierLayouts
                reportTitle = reportTitle + processId & "." & dictionaryEntry.Key & System.Environment.NewLine
            Next
            reportTitle = reportTitle & System.Environment.NewLine
            reportTitle = reportTitle + My.Resources.Resources.idfSpecificIdentifiers & System.Environment.NewLine

            For Each dictionaryEntry As KeyValuePair(Of String, LayoutNode) In reportProcessId.IdentifierDictionary
                reportTitle = reportTitle + dictionaryEntry.Key & System.Environment.NewLine
            Next
            reportTitle = reportTitle + System.Environment.NewLine
            reportTitle = reportTitle + System.Environment.NewLine
            reportTitle = reportTitle + System.Environment.NewLine
            MainWindowModule.IncreaseStatusBar(1)
            MainWindowModule.SetStatusBarText(My.Resources.Resources.idfStatusMsgGenerateIdfsForGQ & " " & processId)
        Next

        reportTitle = reportTitle & My.Resources.Resources.idfIdentifiersForCharts & System.Environment.NewLine
        reportTitle = reportTitle & "#########################################################" & System.Environment.NewLine
        reportTitle = reportTitle & "#########################################################" & System.Environment.NewLine
        ' The brace markers are passed as format arguments because literal braces in a
        ' String.Format template would have to be escaped.
        reportTitle = reportTitle & String.Format(My.Resources.Resources.idfIdentifiersForChartsHint, System.Environment.NewLine, "{<", ">}") & System.Environment.NewLine
        reportTitle = reportTitle & "#########################################################" & System.Environment.NewLine
        reportTitle = reportTitle & "#########################################################" & System.Environment.NewLine
        reportTitle = reportTitle & System.Environment.NewLine
        reportTitle = reportTitle & System.Environment.NewLine

        Dim l As ArrayList = getAllChartIds(True)

        UseStatusBar(0, l.Count * 10, 10)
        For i As Integer = 0 To l.Count - 1
            Dim chartNavListEntry As Torrelio.QuestTool.Assessment.Charting.ChartNavListEntry = CType(l.Item(i), Torrelio.QuestTool.Assessment.Charting.ChartNavListEntry)
            ' Node entries only print a heading. Leaf entries print a chart identifier with its
            ' group id in quotes.
            If chartNavListEntry.isNode() Then
                reportTitle = reportTitle & My.Resources.Resources.idfChartIdentifiersFor & " " & chartNavListEntry.TextToDisplay & System.Environment.NewLine
                reportTitle = reportTitle & "########################################" & System.Environment.NewLine
                reportTitle = reportTitle & System.Environment.NewLine
            Else
                reportTitle = reportTitle & My.Resources.Resources.idfChart & " " & chartNavListEntry.TextToDisplay & ": " & System.Environment.NewLine
                reportTitle = reportTitle & "CHART." & chartNavListEntry.ChartId & _
                " " & ReportIdentifierParameters.Group & "=""" & chartNavListEntry.GroupId & """"
                reportTitle = reportTitle + System.Environment.NewLine
                reportTitle = reportTitle + System.Environment.NewLine
            End If
            MainWindowModule.IncreaseStatusBar(1)
            MainWindowModule.SetStatusBarText(My.Resources.Resources.idfStatusMsgGenerateIdfForChart & " " & chartNavListEntry.TextToDisplay)
        Next
        reportTitle = reportTitle + System.Environment.NewLine
        reportTitle = reportTitle + System.Environment.NewLine
        reportTitle = reportTitle & String.Format(My.Resources.Resources.idfIdentifiersForRuleChecking, System.Environment.NewLine) & System.Environment.NewLine
        reportTitle = reportTitle & "#########################################################" & System.Environment.NewLine
        reportTitle = reportTitle & "#########################################################" & System.Environment.NewLine
        reportTitle = reportTitle & "RuleCheckResult"
        reportTitle = reportTitle + System.Environment.NewLine
        reportTitle = reportTitle + System.Environment.NewLine

        MainWindowModule.SetMouseNormal()
        MainWindowModule.ResetStatusBar()
        MainWindowModule.SetStatusBarText("")


        '' generate output
        If (Not String.IsNullOrEmpty(fileName)) Then
            ' Opened with append set to False, so an existing file at this path is overwritten.
            Dim file As StreamWriter = New StreamWriter(fileName, False)
            file.Write(reportTitle)
            file.Close()
            file = Nothing
        End If
        Dim messageText As String = My.Resources.Resources.msgIdentifiersCreated + System.Environment.NewLine + fileName
        showInfoMessageBox(messageText)
    End Sub

    ''' <summary>
    ''' ByRef because setupReportProcess returns the process object to use from here on, and the
    ''' caller's variable must refer to it. The CType throws InvalidCastException if the returned
    ''' object is not a ReportIdentifierProcess.
    ''' </summary>
    Public Sub setupReportProcessForIdentifier(ByRef reportProcess As ReportIdentifierProcess)
        reportProcess = CType(CurrentQuestToolOperator.setupReportProcess(reportProcess.ProcessId, reportProcess), ReportIdentifierProcess)
        Dim maxLevel As Integer = 3
        ' Runs on the instance returned by setupReportProcess, because initializeIdentifiersList
        ' reads its RootNode.
        initializeIdentifiersList(reportProcess, maxLevel)
        CurrentQuestToolOperator.addLayoutsDictForIdentifier(reportProcess)

    End Sub

#End Region

#Region "Identifier generation"

    ''' Method getIdentifiers generates a string of all identifiers describing fields on cockpit. 
    ''' The identifiers are not dependent upon the displayed values but only on identifiers which had been 
    ''' assigned during the setting up of the cockpit.
    ''' Parameters processId is used to create the identifiersetc.
    ''' Identifiers are of the format: Processid.ContextIdentifier.GuidetailLevel
    ''' Process identification is a string of the form ProcessId. Context identifier is provided as the text associated to the cockpit. 
    ''' Detail level is a P, T or a C at the very end of the identifier string, P stands for part of the paragraph, 
    ''' T stands for title of the paragraph and C stands for title with changeable text content.
    Private Function getIdentifiersForProcess(ByVal processId As String) As String
        Dim names As String
        Dim identifiers As New Text.StringBuilder
        Dim rpProcess As New ReportIdentifierProcess
        Dim maxLevel As Integer = 3
        Dim start As Boolean

        rpProcess.ProcessId = processId
        setupReportProcessForIdentifier(rpProcess)
        ' Output is the process id on the first line and then one identifier per line, in
        ' dictionary enumeration order.
        identifiers.Append(rpProcess.ProcessId)
        identifiers.Append(System.Environment.NewLine)
        
        For Each entry As KeyValuePair(Of String, LayoutNode) In rpProcess.IdentifierDictionary
            identifiers.Append(entry.Key & System.Environment.NewLine)
            If entry.Key.IndexOf("GRs") > -1 Then
                start = False
            End If
        Next

        getIdentifiersForProcess = identifiers.ToString
    End Function

    Sub initializeIdentifiersList(ByVal reportProcess As ReportIdentifierProcess, ByVal maxDisplayLevel As Integer)
        Dim processRootNode As LayoutNode

        processRootNode = reportProcess.RootNode

        ' Without an assessment the dictionary is left unchanged and no error is raised.
        If CurrentQuestToolOperator.Assessment Is Nothing Then
            Exit Sub
        End If
        If processRootNode Is Nothing AndAlso reportProcess Is Nothing Then
            Throw New ArgumentNullException(My.Resources.Resources.msgErrorTitle)
        End If

        initializeIdentifiersListRecursive(processRootNode, reportProcess, maxDisplayLevel)
        ' Enter identifiers for the doehlings node 
        If Not IsNothing(reportProcess.WeltadexNode) Then
            initializeIdentifiersListRecursive(reportProcess.WeltadexNode, reportProcess, maxDisplayLevel)
        End If
    End Sub


    Sub initializeIdentifiersListRecursive(ByVal parentNode As LayoutNode, ByVal reportProcess As ReportIdentifierProcess, ByVal maxDisplayLevel As Integer)
        Dim j As Integer
        Dim nd As LayoutNode
        Dim displayLevel As Integer
        Dim identifier As String
        Dim fieldExt As String
        Dim wrapNode As LayoutNode
        Dim identifierStrings As List(Of String)

        ' Checked again on every recursion step, so the walk stops quietly at the current node if
        ' the assessment is removed.
        If CurrentQuestToolOperator.Assessment Is Nothing Then
            Exit Sub
        End If
        ' first we go down to the level of terminating nodes, the field nodes (in our case the
        ' textlabel nodes which are children of the generic Question metatables (like GRs etc.)

        For j = 0 To parentNode.ChildNodes.Count - 1
            nd = CType(parentNode.ChildNodes.Item(j), LayoutNode)
            displayLevel = 0

            ' "undefined" and any value CInt cannot convert leave displayLevel at 0, so such nodes
            ' always pass the level limit below.
            If (nd.DisplayLevel <> "undefined") Then
                Try
                    displayLevel = CInt(nd.DisplayLevel)
                Catch ex As InvalidCastException
                    Logger.log(Me).Debug(nd.DisplayLevel)
                End Try
            End If
            ' we add children only if new display level is lower than the limit, this is
            ' done to avoid going to deep down in parts of the visual tree which are only
            ' selectable by user input not by property values

            If displayLevel <= maxDisplayLevel Then
                Select Case nd.NodeType
                    Case "field"
                        ' The field type picks the identifier shape. UserField gives
                        ' ObjectNumber.Content, prozessspezificText gives ObjectNumber.PT.Content,
                        ' fixText gives ObjectNumber.FT.Content. Unknown types are logged and
                        ' treated like UserField.
                        fieldExt = ""

                        Select Case nd.FieldType
                            Case "UserField"
                            Case "prozessspezificText"
                                fieldExt = "PT"
                            Case "fixText"
                                fieldExt = "FT"
                            Case Else
                                Logger.log(Me).Debug("Das kann ja wohl so ueberhaupt nicht stimmen !!!!!")
                        End Select
                        identifier = ""
                        If String.IsNullOrEmpty(fieldExt) Then
                            identifier = nd.ObjectNumber & "." & nd.Content
                        Else
                            identifier = nd.ObjectNumber & "." & fieldExt & "." & nd.Content
                        End If

                        ' The wrapper gives every dictionary entry the same shape, a node without
                        ' object number or content holding the field node as its only child.
                        ' Substituted entries below follow the same shape.
                        wrapNode = New LayoutNode()

                        ' in order to avoid abandoning the layout structure of the node which
                        ' has been created with respect to the identical terms in cockpit view 
                        ' AND identical identifiers, we wrap the node into a pure layoutNode which 
                        ' hasn't got set a objectnumber and a content
                        wrapNode.ChildNodes.Add(nd)

                        ' if the child in the layout dictionary is a GR we have to modify the name
                        If Not identifier.StartsWith(reportProcess.ProcessId) Then
                            identifierStrings = New List(Of String)(identifier.Split("."c))

                            ' If the identifier starts with the user data prefix, the first two parts
                            ' are removed, otherwise only the first part is removed
                            If Not (identifier.StartsWith(CurrentQuestToolOperator.Assessment.UserData.UserDataId)) Then
                                identifierStrings.RemoveRange(0, 1)
                            Else
                                identifierStrings.RemoveRange(0, 2)
                            End If
                            identifier = reportProcess.ProcessId
                            For i As Integer = 0 To identifierStrings.Count - 1
                                identifier = identifier + "." + identifierStrings.Item(i)
                            Next
                        End If
                        ' The first field that produces an identifier wins. A later field with the
                        ' same identifier is dropped together with its substitutions, so the tree
                        ' walk order decides which node a report identifier points to.
                        If Not reportProcess.IdentifierDictionary.ContainsKey(identifier) Then
                            reportProcess.IdentifierDictionary.Add(identifier, wrapNode)

                            ' Add all the dictionary entries for the repeating objects and do not display original entry ending with "XX"
                            For Each tmp As KeyValuePair(Of String, List(Of String)) In RepIdSubstDict
                                If (identifier.EndsWith(tmp.Key)) Then
                                    For Each replacement As String In tmp.Value
                                        ' Each substituted identifier gets its own wrapped copy of
                                        ' the field node with Content set to the replacement.
                                        ' ChildNodes are not copied, and ParentNode still points
                                        ' at the parent of the original node.
                                        Dim substNode As LayoutNode = New LayoutNode()
                                        Dim repNode As LayoutNode = New LayoutNode()
                                        repNode.Content = replacement
                                        repNode.ControlIndex = nd.ControlIndex
                                        repNode.DisplayLevel = nd.DisplayLevel
                                        repNode.FieldType = nd.FieldType
                                        repNode.NodeType = nd.NodeType
                                        repNode.ObjectNumber = nd.ObjectNumber
                                        repNode.ParentNode = nd.ParentNode
                                        repNode.ProcessAttributeNumber = nd.ProcessAttributeNumber
                                        substNode.ChildNodes.Add(repNode)

                                        reportProcess.IdentifierDictionary.Add(Replace(identifier, tmp.Key, replacement), substNode)
                                    Next
                                End If
                            Next
                        End If
                    Case Else
                End Select
            End If
            initializeIdentifiersListRecursive(nd, reportProcess, maxDisplayLevel)
        Next
    End Sub

#End Region

End Class

End Namespace
