' Builds the PowerPoint part of a report from generic slide templates and runs Word report
' generation on a background thread. generateGenericPowerPointPart loads the generic slides once
' per process and maps each identifier found on them to the current process. Each identifier is
' then filled with layout text, specific text or a chart, and WritePowerPointChildNodeRecursive
' walks the LayoutNode trees behind those identifiers. generateThreadedWordReport reads the report
' options from the ribbon, resolves the template and target file, creates the Word application
' object and starts generateWordReport on a separate thread. While that thread is alive it copies
' the shared StatusBarValues to the main window. cancelReport aborts the same ReportThread.
Option Strict Off
Option Explicit On

Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.UserFieldDefinitions
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.GuiControls
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Reporting.Constants
Imports Torrelio.QuestTool.Assessment.Charting


Namespace Reporting
Partial Public Class ReportGenerator
    Implements IDisposable

    ''' <summary>
    ''' The outer loop runs once per entry of allProcesses, and the value of each entry is the
    ''' process id. For N processes and M generic slides, addGenericSlide is called N times M times
    ''' in all. Each call to deleteSlide runs only after every process has been handled.
    ''' </summary>
    Private Sub generateGenericPowerPointPart(ByRef genericSlides As List(Of String), ByRef allProcesses As SortedList(Of Integer, String))

        ' Counts finished processes. It is copied to StatusBarValues.CurrentValue after each
        ' process, so the bar reaches MaxValue when the last process is done.
        Dim amountOfProcesses As Integer = 0 'amount of processed processes to show status-bar progress
        ReportPowerPointApp.StatusBarValues.MaxValue = allProcesses.Count
        ReportPowerPointApp.StatusBarValues.CurrentValue = 0
        ReportPowerPointApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateProcesses

        For Each itm As KeyValuePair(Of Integer, String) In allProcesses
            Dim currentIdentifierList As New ArrayList
            Dim currentProcess As New ReportIdentifierProcess
            Dim currentGenericSlide As String

            currentProcess.ProcessId = itm.Value
            ' This fills currentProcess before the IdentifierLayouts and IdentifierDictionary
            ' lookups further down read from it, so it must stay ahead of the identifier loop.
            setupReportProcessForIdentifier(currentProcess)

            ReportPowerPointApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateProcess & " " & CurrentQuestToolOperator.getProcessNameForProcessId(currentProcess.ProcessId, False)

            ReportPowerPointApp.IdentifierList.Clear() 'to avoid double entries from process to process

            'write the generic slides for the current process.. 
            'but there seems to be the problem that the generic slides have "problems" and get mixed with the process-slides
            'so all the generic slides will be written first and the slides cloned from the generic slides, though there will be both in powerpoint-return-object

            For Each currentGenericSlide In genericSlides
                ' The identifiers read at the next step are whatever IdentifierList holds after
                ' these calls, because the list was emptied just before this loop.
                ReportPowerPointApp.addGenericSlide(currentGenericSlide)
            Next


            ' This replaces the empty ArrayList created at the top of the iteration with the
            ' application's IdentifierList.
            currentIdentifierList = ReportPowerPointApp.IdentifierList
            For Each sub_itm As PowerPointIdentifierInfo In currentIdentifierList
                ' Marks this entry as current before any addText, writeRow or addChart call for
                ' it, so those calls run while this identifier is the current one.
                ReportPowerPointApp.CurrentIdentifierInfo = sub_itm

                ' Example: "AnyProcess.Base" with process id "ENG.1" becomes "ENG.1.Base".
                ' String.Replace is case-sensitive and replaces every occurrence, and it also
                ' changes the entry stored in the list.
                sub_itm.Identifier = sub_itm.Identifier.Replace("AnyProcess.", itm.Value & ".")
                Dim currIdentifier As New ReportIdentifier(sub_itm.Identifier, CurrentQuestToolOperator)

                ' Invalid identifiers are skipped and nothing is logged for them. The three checks
                ' below are separate If blocks, so one identifier can be written as more than one
                ' kind.
                If currIdentifier.IsValid = True Then
                    If currIdentifier.IsLayoutIdentifier = True Then

                        Dim currReportIdentifierLayout As LayoutNode = currentProcess.IdentifierLayouts.Item(currIdentifier.Identifier)
                        ' forGQ and ignoreVisibilitySettings are both False, so display level and
                        ' the notes setting decide which layout nodes get written.
                        WritePowerPointChildNodeRecursive(currReportIdentifierLayout, ReportPowerPointApp, currentProcess, False, False)
                        ' The single space followed by writeRow ends the output for this
                        ' identifier.
                        ReportPowerPointApp.addText(" ")
                        ReportPowerPointApp.writeRow()

                    End If
                    If currIdentifier.IsSpecificIdentifier = True Then
                        Dim currReportIdentifierSpecific As LayoutNode = currentProcess.IdentifierDictionary.Item(currIdentifier.Identifier)
                        ' ignoreVisibilitySettings is True here, so every node of the specific
                        ' identifier passes the display-level filter as long as MaxDisplayLevel is
                        ' at least 1.
                        WritePowerPointChildNodeRecursive(currReportIdentifierSpecific, ReportPowerPointApp, currentProcess, False, True)
                        ReportPowerPointApp.addText(" ")
                        ReportPowerPointApp.writeRow()
                    End If
                    If currIdentifier.IsChartsIdentifier = True Then

                        Dim currentReportGroup As String = ""
                        Dim currentReportChartWidth As Integer = 0
                        Dim currentReportChartHeight As Integer = 0
                        Dim currentReportChartLeft As Integer = 0
                        Dim currentReportChartTop As Integer = 0

                        ' Parameters not listed below are ignored. Only the group value is
                        ' upper-cased. A numeric value goes through CInt, which rounds half to
                        ' even ("12.5" becomes 12). A non-numeric width, height, left or top
                        ' leaves 0.
                        For Each paramItm As KeyValuePair(Of String, String) In currIdentifier.ParamList
                            If paramItm.Key.Equals(ReportIdentifierParameters.Group) = True Then
                                currentReportGroup = paramItm.Value.ToUpper
                            End If
                            Select Case paramItm.Key
                                Case ReportIdentifierParameters.Width
                                    If IsNumeric(paramItm.Value) = True Then
                                        currentReportChartWidth = CInt(paramItm.Value)
                                    End If
                                Case ReportIdentifierParameters.Height
                                    If IsNumeric(paramItm.Value) = True Then
                                        currentReportChartHeight = CInt(paramItm.Value)
                                    End If
                                Case ReportIdentifierParameters.Left
                                    If IsNumeric(paramItm.Value) = True Then
                                        currentReportChartLeft = CInt(paramItm.Value)
                                    End If
                                Case ReportIdentifierParameters.Top
                                    If IsNumeric(paramItm.Value) = True Then
                                        currentReportChartTop = CInt(paramItm.Value)
                                    End If
                            End Select
                        Next

                        ' A chart is written only when a group parameter was given; without one,
                        ' only a debug line is logged.
                        If String.IsNullOrEmpty(currentReportGroup) = False Then

                            Try
                                ' These defaults are used whenever the chart lookup or the
                                ' legend-size lookup below fails.
                                Dim legendId As String = "StandardSliderLegend"
                                Dim legendSize As ReportingConstants.ChartLegendSize = ReportingConstants.ChartLegendSize.Normal

                                ' The inner Try only guards the legend lookup, so a missing or
                                ' mistyped chart entry still leads to addChart with the defaults.
                                ' The outer Try catches failures of addChart itself.
                                Try
                                    ' DirectCast throws when the entry is not an AssessmentChart,
                                    ' and the inner Catch handles that case.
                                    Dim ac = DirectCast(CurrentQuestToolOperator.Assessment.AssessmentCharts.AssessmentChartsList(currentReportGroup), AssessmentChart)
                                    If Not String.IsNullOrEmpty(ac.ChartLegendId) Then
                                        legendId = ac.ChartLegendId
                                    End If
                                    ' If this throws after legendId was taken from the chart, the
                                    ' custom legendId is kept and legendSize stays Normal.
                                    legendSize = AnalyzeGui.getChartLegendSize(legendId)
                                Catch ex As Exception
                                    Logger.log(Me).Debug("Could not get the legendId for the chart-report-item: " & currentReportGroup)
                                End Try
                                ' Width, height, left and top are 0 for any parameter that was
                                ' missing or not numeric.
                                ReportPowerPointApp.addChart(currIdentifier.Identifier, currentReportGroup, legendId, legendSize, currentReportChartWidth, currentReportChartHeight, currentReportChartLeft, currentReportChartTop)
                            Catch ex As Exception
                                Logger.log(Me).Debug("ChartId is not valid for the powerpoint")
                            End Try
                        Else
                            Logger.log(Me).Debug("could not generate chart for the powerpoint report")
                        End If
                    End If
                End If


            Next

            'The nth processSlide has been written
            amountOfProcesses = amountOfProcesses + 1
            ' Progress is updated once per process, not once per identifier.
            ReportPowerPointApp.StatusBarValues.CurrentValue = amountOfProcesses


        Next

        'delete all generic slides that were only loaded to clone them
        Dim currentGenericSlideFilename As String
        For Each currentGenericSlideFilename In genericSlides
            ' This runs only after every process has cloned its content from the generic slides.
            ReportPowerPointApp.deleteSlide(currentGenericSlideFilename)
        Next

    End Sub

    ''' <summary>
    ''' Writes the children of a process's RootNode with visibility filtering on. When the
    ''' assessment is Nothing it does nothing. While not disposing, any exception from the recursion
    ''' shows an error box and aborts ReportThread. During disposal the exception is swallowed.
    ''' </summary>
    Private Sub WritePowerPointChildNode(ByVal reportApp As ReportPowerPointApplication, ByVal reportProcess As ReportIdentifierProcess, ByVal forGQ As Boolean)

        Dim processNumber As String = "" 'for identifier-list
        Dim parentNode As LayoutNode = reportProcess.RootNode

        If Not CurrentQuestToolOperator.Assessment Is Nothing Then
            If parentNode Is Nothing AndAlso reportProcess Is Nothing Then
                Throw New ArgumentNullException(My.Resources.msgErrorTitle)
            Else
                Try
                    WritePowerPointChildNodeRecursive(parentNode, reportApp, reportProcess, forGQ, False)
                Catch ex As Exception
                    If Disposing = False Then
                        showErrorMessageBox("ReportGenerator(2249,75): " & My.Resources.msgReportingErrorPowerPoint)
                        ReportThread.Abort()
                    End If
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Walks the tree depth-first and never writes parentNode itself, only its descendants. For
    ''' each child it first writes the node's own content, then its children, then the closing
    ''' action for "tr". When the assessment is Nothing, no node is visited.
    ''' </summary>
    Private Sub WritePowerPointChildNodeRecursive(ByVal parentNode As LayoutNode, ByVal reportApp As ReportPowerPointApplication, ByVal reportProcess As ReportIdentifierProcess, ByVal forGQ As Boolean, ByVal ignoreVisibilitySettings As Boolean) 'neu

        If Not CurrentQuestToolOperator.Assessment Is Nothing Then
            For i = 0 To parentNode.ChildNodes.Count - 1
                Dim currentNode As LayoutNode = parentNode.ChildNodes(i)

                'If the Displaylevel of the Node is higher than the one in the UserSettings Dialog, Elements with this DisplayLevel will not be written to the Report.
                Dim displayLevel As Integer = 0
                ' A DisplayLevel of "undefined", or a value CInt cannot convert, leaves the level
                ' at 0, and level 0 passes the filter below whenever MaxDisplayLevel is not
                ' negative.
                If currentNode.DisplayLevel <> "undefined" Then

                    Try
                        displayLevel = CInt(currentNode.DisplayLevel)
                    Catch exNumeric As InvalidCastException
                        'CInt(): the string has no numeric value, so it will stay zero
                    End Try

                End If

                ' nicht nur bei xquestions und PowerPointReporten wird die Schalter Notiz anzeigen berücksichtigt
                Dim considerSettings As Boolean = False
                ' Negative levels are only written when considerSettings is True, which is when
                ' writing for GQ or when notes are shown.
                If forGQ = True Or reportApp.DisplayNotes = True Then
                    considerSettings = True
                End If

                ' Forcing the level to 1 and considerSettings to True makes the node pass the
                ' filter whenever MaxDisplayLevel is at least 1, whatever its own DisplayLevel.
                If ignoreVisibilitySettings = True Then
                    displayLevel = 1
                    considerSettings = True
                End If

                ' Example: level "-2" with notes off and forGQ False is skipped. With notes on and
                ' MaxDisplayLevel 3, Abs(-2) = 2 ≤ 3, so it is written. Level "5" with
                ' MaxDisplayLevel 3 is skipped. Skipped nodes still have their children visited
                ' below.
                If Not (considerSettings = False And displayLevel < 0) And Math.Abs(displayLevel) <= reportApp.MaxDisplayLevel Then

                    Select Case currentNode.NodeType
                        Case "table"
                        Case "tr"
                        Case "td"
                            'nothing is done, no column writing attributes for PowerPoint implemened yet
                        Case "h1"
                            ' These heading flags are set on reportApp and are not reset anywhere
                            ' in this method.
                            reportApp.pCurrentIsHeadingOne = True
                        Case "h2", "h3"

                            reportApp.pCurrentIsHeading = True 'true for both h2 h3

                            reportApp.pAnyHeadingInGQ = True

                        Case "field"
                            Select Case currentNode.FieldType
                                Case "prozessspezificText"
                                    Dim processSpecificText As String
                                    Dim currentProcess As StandardTextsProcessDimension.Process
                                    ' The process-specific text is chosen by the report process id
                                    ' together with the node's Content, ObjectNumber and
                                    ' ProcessAttributeNumber.
                                    currentProcess = CurrentQuestToolOperator.Assessment.StandardTextsPD.Processes.Item(reportProcess.ProcessId)
                                    processSpecificText = CurrentQuestToolOperator.GetProcessSpecificText(currentProcess, _
                                                                                                currentNode.Content, _
                                                                                                currentNode.ObjectNumber, _
                                                                                                currentNode.ProcessAttributeNumber).ProcSpecText
                                    reportApp.addText(processSpecificText)
                                    Logger.log(Me).Debug("Processspezific Text")

                                Case "UserField" '@Benutzerfeld

                                    Dim userDefinedFieldInfo As UserField
                                    userDefinedFieldInfo = _
                                    CurrentQuestToolOperator.Assessment.UserFields.UserFieldsList.Item(currentNode.Content)

                                    If Not userDefinedFieldInfo Is Nothing Then
                                        Dim nextUserControl = New Control
                                        Dim userValue As String = ""
                                        ' Example: Content "Note1" and ObjectNumber "3.2" give the
                                        ' key "Note1;3.2". The same key is used for the GQ value
                                        ' and for the process's user values.
                                        Dim userValueId As String = currentNode.Content & ";" & currentNode.ObjectNumber

                                        ' A GQ value read here is overwritten by the process value
                                        ' further down whenever a process entry exists.
                                        If currentNode.ObjectNumber.EndsWith(".GQ") Then
                                            'user GQfield
                                            userValue = CurrentQuestToolOperator.GetUserValueGQ(userValueId, currentNode.ObjectNumber)
                                        End If
                                        'user field
                                        Dim currentProcess As AssessedProcessEntry = _
                                                                           CurrentQuestToolOperator.Assessment.UserData.UserDataListProcesses.Item(reportProcess.ProcessId)

                                        If Not IsNothing(currentProcess) Then
                                            Dim currentUserValue As UserValue = currentProcess.ProcessUserValues.Item(userValueId)
                                            userValue = currentUserValue.TextValue
                                        End If
                                        ' ratingField and processControl never produce output.
                                        ' Every other listed type writes only when
                                        ' considerSettings is True, and any unlisted type writes
                                        ' nothing.
                                        Select Case userDefinedFieldInfo.Type

                                            Case "ratingField"
                                                'do nothing
                                            Case "processControl"
                                                'do nothing
                                            Case "TextOnly"
                                                If considerSettings = False Then
                                                    Exit Select
                                                End If
                                                reportApp.addUserText(userValue)
                                            Case "RTF"
                                                If considerSettings = False Then
                                                    Exit Select
                                                End If
                                                reportApp.addRTF(userValue)
                                            Case "EvidenceCombo"
                                                Dim uservalueString As String = ""
                                                If Not String.IsNullOrEmpty(userValue) Then
                                                    ' Mapping: 0 gives inspected, 1 missing, 2 not
                                                    ' inspected and 3 no statement. Any other number
                                                    ' gives an empty string, and an empty value gives
                                                    ' not inspected. A non-numeric value makes CInt
                                                    ' throw, and that exception leaves this method.
                                                    Select Case CInt(userValue)
                                                        Case 0
                                                            uservalueString = uservalueString + My.Resources.cmbItemInspected
                                                        Case 1
                                                            uservalueString = uservalueString + My.Resources.cmbItemMissing
                                                        Case 2
                                                            uservalueString = uservalueString + My.Resources.cmbItemNotInspected
                                                        Case 3
                                                            uservalueString = uservalueString + My.Resources.cmbItemNoStatement
                                                    End Select
                                                Else
                                                    uservalueString = uservalueString + My.Resources.cmbItemNotInspected
                                                End If
                                                If considerSettings = False Then
                                                    Exit Select
                                                End If
                                                reportApp.addUserText(uservalueString)
                                            Case "ApplicableCombo"

                                                Dim uservalueString As String = ""
                                                If Not String.IsNullOrEmpty(userValue) Then
                                                    ' Mapping: 0 gives OK, 1 not OK and 2 not
                                                    ' applicable. Any other number gives an empty
                                                    ' string, and an empty value gives OK.
                                                    Select Case CInt(userValue)
                                                        Case 0
                                                            uservalueString = uservalueString + My.Resources.cmbItemOK
                                                        Case 1
                                                            uservalueString = uservalueString + My.Resources.cmbItemNotOK
                                                        Case 2
                                                            uservalueString = uservalueString + My.Resources.cmbItemNotApplicable
                                                    End Select
                                                Else
                                                    uservalueString = uservalueString + My.Resources.cmbItemOK
                                                End If
                                                If considerSettings = False Then
                                                    Exit Select
                                                End If
                                                reportApp.addUserText(uservalueString)
                                            Case "Checkbox"
                                                If considerSettings = False Then
                                                    Exit Select
                                                End If
                                                reportApp.addCheckBox(userValue)
                                            Case "Combobox"
                                                If considerSettings = False Then
                                                    Exit Select
                                                End If
                                                reportApp.addComboBox(userValue)
                                            Case "Option"
                                                If considerSettings = False Then
                                                    Exit Select
                                                End If
                                                reportApp.addOption(userValue)
                                        End Select
                                    End If
                                Case "fixText"
                                    Dim fixTextItem As String = CurrentQuestToolOperator.GetFixText(currentNode.Content)
                                    Dim relevantListHeader As String = ""
                                    Dim relevantListCaption As String = ""
                                    ' Example: ObjectNumber "dokumentationKennzahlen.GQ" loses its
                                    ' last three characters, giving the names
                                    ' "dokumentationKennzahlenHeader" and
                                    ' "dokumentationKennzahlenCaption". When the length is 3 or
                                    ' less, both names stay empty, so a node with empty Content is
                                    ' then not written.
                                    If currentNode.ObjectNumber.Length > 3 Then
                                        ' usual case if page begins with something like ablaufKennzahlen2 or dokumentationKennzahlen 
                                        relevantListHeader = currentNode.ObjectNumber.Substring(0, currentNode.ObjectNumber.Length - 3)
                                        relevantListCaption = relevantListHeader
                                        relevantListHeader += "Header"
                                        relevantListCaption += "Caption"
                                    End If
                                    ' List header and caption texts are suppressed and every other
                                    ' fixed text is written.
                                    If Not (currentNode.Content.Equals(relevantListHeader) Or currentNode.Content.Equals(relevantListCaption)) Then
                                        reportApp.addText(fixTextItem)
                                    End If
                            End Select
                        Case "text"
                            Dim trimmedText As String = currentNode.Content.Trim

                            ' The recognised markers and all other text nodes produce no output in
                            ' this method.
                            Select Case trimmedText
                                Case "%nbsp;"
                                Case "br"
                                Case "hr"
                            End Select
                        Case Else 'the current nodetype has no specific attributes
                    End Select

                End If

                'call WritePowerPointChildNode recursively for every child node
                WritePowerPointChildNodeRecursive(currentNode, reportApp, reportProcess, forGQ, ignoreVisibilitySettings)

                ' This runs after the node's children, so for "tr" the new line is added once the
                ' whole row has been written.
                Select Case currentNode.NodeType
                    Case "tr"
                        ' we are adding a new line in QuestnewReportPowerPointApp for tr
                        ReportPowerPointApp.addNewLine(forGQ)
                    Case "h1"
                    Case "h2"
                    Case "h3"
                    Case Else 'the current nodetype has no specific attributes

                End Select


            Next


        End If


    End Sub


    ''' <summary>
    ''' Runs on the UI thread. Every early exit re-enables the menu items, and the exits after the
    ''' decryption step also try to delete the decrypted temporary template. The worker thread uses
    ''' ReportWordApp and ReportThread, which this method sets up and tears down.
    ''' </summary>
    Public Sub generateThreadedWordReport()

        ' The menu items are disabled while a report is built and re-enabled with True on each
        ' path out of this method.
        switchMenuItemsForReport(False)
        ' Example: 4 entries with index 0 selected give level 4, and index 3 gives level 1. With
        ' no selection (index -1) the result is Count + 1.
        Dim maxDisplayLevel As Integer = MainWindow.ribbonComboBoxReportsDescription.Items.Count - MainWindow.ribbonComboBoxReportsDescription.SelectedIndex
        Logger.log(Me).Debug("maxDisplayLevel: " & maxDisplayLevel)
        Dim displayNotes As Boolean = True
        If MainWindow.ribbonToggleButtonReportsIncludeNotesInReport.Pressed = False Then
            displayNotes = False
        End If
        Logger.log(Me).Debug("displayNotes: " & displayNotes.ToString)
        Dim userSequence As Boolean = MainWindow.ribbonToggleButtonReportsSequenceOwn.Pressed
        Logger.log(Me).Debug("User sequence: " & userSequence)
        Dim includeCharts As Boolean = MainWindow.ribbonToggleButtonReportsIncludeCharts.Pressed
        Dim templateName As String = ""

        With MainWindow.ReportsContent.FlexGridReportWordTemplateList
            ' The template path comes from the "templatePath" column of the selected row in the
            ' template grid.
            templateName = CStr(.Item(.RowSel, "templatePath"))
        End With

        Logger.log(Me).Debug("templateName: " & templateName)

        If String.IsNullOrEmpty(templateName) Then
            switchMenuItemsForReport(True)
            showErrorMessageBox(My.Resources.msgErrorNoValidTemplateSelected)
            Return
        End If


        Dim lastGoodFilename As String = ""
        Dim fileProposal As String = getSaveFileName(templateName)

        If String.IsNullOrEmpty(fileProposal) = False Then
            ' ".doc" is appended only to a non-empty proposal, so an empty proposal leaves the
            ' dialog's file name empty.
            fileProposal = fileProposal & ".doc"
        End If

        Dim decryptedTemporaryTemplate As String = ""

        ' Templates ending in ".syw" or ".syp" are decrypted into a temporary file. That file is
        ' used as the template from here on and deleted once the report ends or is cancelled. The
        ' extension test is case-sensitive.
        If templateName.EndsWith(".syw") Or templateName.EndsWith(".syp") Then
            ' GetTempFileName creates an empty temporary file on disk, and the decryption then
            ' writes into it.
            decryptedTemporaryTemplate = IO.Path.GetTempFileName
            EncryptDecryptFile(templateName, decryptedTemporaryTemplate, CreateKey("<TEMPLATE_CRYPTO_KEY>"), CreateIV("<TEMPLATE_CRYPTO_IV>"), CryptoAction.ActionDecrypt)
            templateName = decryptedTemporaryTemplate
        End If


        Dim fileDialog As New SaveFileDialog
        With fileDialog
            .Filter = My.Resources.wordDocs & " (*.doc)|*.doc"
            .FilterIndex = 1
            .FileName = fileProposal
            .RestoreDirectory = True
            .DefaultExt = ".doc"
            .Title = My.Resources.reportingSaveGeneratedReportTo
        End With

        ' A result other than OK, Cancel or Abort leaves lastGoodFilename empty, and the check
        ' that follows ends the method.
        Select Case fileDialog.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                lastGoodFilename = fileDialog.FileName
                ' VB Replace changes every occurrence and is case-sensitive by default, so
                ' "report.docx" becomes "report.doc" but "report.DOCX" stays as it is.
                lastGoodFilename = Replace(lastGoodFilename, ".docx", ".doc")
            Case Windows.Forms.DialogResult.Cancel, DialogResult.Abort
                switchMenuItemsForReport(True)
                If String.IsNullOrEmpty(decryptedTemporaryTemplate) = False Then
                    Try
                        IO.File.Delete(decryptedTemporaryTemplate)
                    Catch tryDelTemplateEx As Exception
                    End Try
                End If
                Return
        End Select

        If String.IsNullOrEmpty(lastGoodFilename) Then
            switchMenuItemsForReport(True)
            Return
        End If

        'set the standardtextcolor
        Dim standardFontColor As System.Drawing.Color
        ' The color setting is parsed as an HTML color string, for example "#FF0000" gives red.
        standardFontColor = System.Drawing.ColorTranslator.FromHtml(CurrentQuestToolOperator.ToolSettings.DesignSettings.StandardUserFieldsTextColor)

        Try
            ' If the constructor throws, the rest of this block tries to dispose the object,
            ' clears the reference, re-enables the menus, removes the temporary template and
            ' leaves the method.
            RGReportWordApp = New ReportWordApplication(templateName, lastGoodFilename, displayNotes, maxDisplayLevel, userSequence, standardFontColor, includeCharts)
        Catch ex As Exception
            Try
                RGReportWordApp.Dispose()
            Catch tryEx As Exception
                Logger.log(Me).Debug("Could not dispose reportwordapp : " & tryEx.Message)
            End Try
            RGReportWordApp = Nothing
            switchMenuItemsForReport(True)
            If String.IsNullOrEmpty(decryptedTemporaryTemplate) = False Then
                Try
                    IO.File.Delete(decryptedTemporaryTemplate)
                Catch tryDelTemplateEx As Exception
                End Try
            End If
            Exit Sub
        End Try


        ' The progress bar starts at MinValue, with its range set from the values the Word
        ' application provides.
        UseStatusBar(ReportWordApp.StatusBarValues.MinValue, ReportWordApp.StatusBarValues.MaxValue, ReportWordApp.StatusBarValues.MinValue)
        SetStatusBarText(ReportWordApp.StatusBarValues.StatusText)

        ' The worker gets the UI culture so that resource strings read on that thread use the same
        ' language as the window.
        RGReportThread = New System.Threading.Thread(AddressOf generateWordReport)
        RGReportThread.CurrentUICulture = My.Application.UICulture

        ' TrySetApartmentState must be called before Start, and it returns False instead of
        ' throwing when the state cannot be set.
        ReportThread.TrySetApartmentState(System.Threading.ApartmentState.STA)
        ReportThread.Name = "ReportThread"
        ReportThread.Start()

        Dim currentTime As DateTime = DateTime.Now
        Logger.log(Me).Debug("Started Report at: " & currentTime.Minute & ":" & currentTime.Second)

        ' This loop polls the worker instead of blocking on it. DoEvents keeps the window
        ' responsive and lets cancelReport be triggered while the status values are copied into
        ' the status bar on each pass.
        While ReportThread.IsAlive
            System.Windows.Forms.Application.DoEvents()
            Try
                MainWindow.StatusBarProgress.Maximum = ReportWordApp.StatusBarValues.MaxValue
                MainWindow.StatusBarProgress.Value = ReportWordApp.StatusBarValues.CurrentValue
                SetStatusBarText(ReportWordApp.StatusBarValues.StatusText)
                MainWindow.StatusBarLabelOptional.Text = ReportWordApp.StatusBarValues.OptionalStatusText
            Catch ex As Exception
                ' das wird schon deswegen passieren, weil ReportWordApp im Multithreading dispose wird, bevor wir hier in der Appplication anlangen.
            End Try
        End While
        ' This is reached only after the worker thread has ended, whether it finished or was
        ' aborted.
        ResetStatusBar()
        SetStatusBarText("")
        MainWindow.StatusBarLabelOptional.Text = ""


        currentTime = DateTime.Now
        Logger.log(Me).Debug("Stopped Report at: " & currentTime.Minute & ":" & currentTime.Second)

        RGReportThread = Nothing

        ' The Word application is disposed on the UI thread, after the worker is no longer
        ' running.
        RGReportWordApp.Dispose()
        RGReportWordApp = Nothing
        switchMenuItemsForReport(True)

        ' The temporary decrypted template is deleted last, and a failure to delete it is ignored.
        If String.IsNullOrEmpty(decryptedTemporaryTemplate) = False Then
            Try
                IO.File.Delete(decryptedTemporaryTemplate)
            Catch tryDelTemplateEx As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Abort raises a ThreadAbortException in the worker. The Finally in generateWordReport still
    ''' destroys the charting component, and the polling loop in generateThreadedWordReport then
    ''' ends and runs its cleanup.
    ''' </summary>
    Public Sub cancelReport()

        If Not IsNothing(ReportThread) Then
            Try
                ReportThread.Abort()
            Catch ex As Exception
                Logger.log("Aborting Report Thread went wrong")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Entry point of the worker thread. The charting component is initialized before the Try
    ''' block, and the Finally releases it whether report generation ends normally, throws, or is
    ''' aborted.
    ''' </summary>
    Private Sub generateWordReport()
        ReportWordApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgInitializeCharting
        ReportApplication.initializeChartingComponent()
        Try
            generateWordReport(ReportWordApp, True, True)
        Finally
            ReportApplication.destroyChartingComponent()
        End Try
    End Sub

End Class
End Namespace
