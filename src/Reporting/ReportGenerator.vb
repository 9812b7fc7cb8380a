' Drives report generation for the GUI. generateThreadedHTMLReport reads the report options from
' the main window's ribbon and reports panel, asks for a target file, and builds a
' ReportHTMLApplication holding the ordered process and general-question lists. It then runs
' GenerateHTMLReport on a separate STA thread while the UI thread polls progress.
' GenerateHTMLReport writes one page per process or general question through
' CreateSingleHTMLReportProcess, optionally a page of all charts through CreateHTMLAllCharts, and
' finally the index page linking them. The two threads exchange progress through the
' StatusBarValues of that ReportHTMLApplication instance, which must exist before the thread
' starts. Dispose stops a running report thread and releases the Word and PowerPoint report
' applications.
Imports System.Text
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.Charting
Imports System.Threading
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.Util
Imports Torrelio.QuestTool.Resources
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.RuleChecking
Imports Torrelio.QuestTool.Util.XMLHelper
Imports NetOffice.OfficeApi
Imports NetOffice.PowerPointApi
Imports NetOffice.WordApi
Imports Version = NetOffice.WordApi.Version

Namespace Reporting
Partial Public Class ReportGenerator
    Implements IDisposable

#Region "Properties"

    ' the current questtooloperator
    Private RGCurrentQuestToolOperator As IQuestToolOperator

    ''' <summary>
    ''' The current QuestToolOperator
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property CurrentQuestToolOperator As IQuestToolOperator
        Get
            Return Me.RGCurrentQuestToolOperator
        End Get
    End Property

    ''' <summary>
    ''' the used reportHTMLApplication
    ''' </summary>
    Private RGReportHTMLApp As ReportHTMLApplication

    ''' <summary>
    ''' the used reportHTMLApplication
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property ReportHTMLApp As ReportHTMLApplication
        Get
            ' Set by generateThreadedHTMLReport just before the worker thread starts and cleared
            ' after it ends; GenerateHTMLReport and CreateHTMLAllCharts read it through this
            ' property, so it must be set before either of them runs.
            Return Me.RGReportHTMLApp
        End Get
    End Property

    ''' <summary>
    ''' the used reportPowerpointApplication
    ''' </summary>
    Private RGReportPowerPointApp As ReportPowerPointApplication

    ''' <summary>
    ''' the used reportPowerpointApplication
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property ReportPowerPointApp As ReportPowerPointApplication
        Get
            ' Dispose releases this application when it is set.
            Return Me.RGReportPowerPointApp
        End Get
    End Property

    ''' <summary>
    ''' the used reportWordApplication
    ''' </summary>
    Private RGReportWordApp As ReportWordApplication

    ''' <summary>
    ''' the used reportWordApplication
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property ReportWordApp As ReportWordApplication
        Get
            ' Dispose releases this application when it is set.
            Return Me.RGReportWordApp
        End Get
    End Property

    ''' <summary>
    ''' the current thread in which the report is generated
    ''' </summary>
    Private RGReportThread As Thread

    ''' <summary>
    ''' the current thread in which the report is generated
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property ReportThread As Thread
        Get
            ' Holds the worker thread only while an HTML report is running; it is reset to Nothing
            ' once the thread has ended, so Dispose only aborts a thread that is still in use.
            Return Me.RGReportThread
        End Get
    End Property

    Private RGDirtyHackVariable As String = ""
    Private RGDirtyHackVariableApplicableCombo As String = ""
    Private RGUseDirtyHack As Boolean = False
    Private RGNoFormattingOfUserValue As Boolean = False
    ''' <summary>
    ''' Filled once per generator instance, at construction, from the rating identifier substitutes.
    ''' </summary>
    Private RepIdSubstDict As Dictionary(Of String, List(Of String)) = ReportIdentifierSubstitutes.getRatingIdentifierSubstitutes()

#Region "Disposeable implementation"

    ''' <summary>
    ''' Protected so derived classes can see whether disposal has already happened; once True, later
    ''' Dispose calls skip the release steps.
    ''' </summary>
    Protected disposed As Boolean = False
    Private RGdisposing As Boolean = False

    ''' <summary>
    ''' True only while Dispose(Boolean) is releasing resources, and False again before it returns.
    ''' </summary>
    Private ReadOnly Property Disposing As Boolean
        Get
            Return Me.RGdisposing
        End Get
    End Property
#End Region

    ''' <summary>
    ''' With an upper bound of 30, each of these arrays has 31 elements, indexed 0 to 30.
    ''' </summary>
    Private rowCount(30) As Integer
    Private columnCount(30) As Integer
    Private processattributelastkey As String = ""
    Private continueGenerating As Boolean = True
    Private _allanswered As Boolean = True
    Private _RulesCheckedAndNoUserValueHasChanged As Boolean

#End Region

    Public Sub New(ByRef currentQuestToolOperator As IQuestToolOperator)
        Me.RGCurrentQuestToolOperator = currentQuestToolOperator
        ' Copies the rules flag once, when the generator is built; since it is a Boolean value,
        ' later changes in RulesOperator are not seen by this instance.
        Me._RulesCheckedAndNoUserValueHasChanged = RulesOperator.RulesCheckedAndNoUserValueHasChanged
    End Sub

#Region "Methods"

#Region "Disposeable implementation"

    ''' <summary>
    ''' Each resource is released in its own Try block, so a failure while aborting the thread or
    ''' disposing Word still lets PowerPoint be disposed. The disposed flag is set even on a
    ''' repeated call.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal isDisposing As Boolean)
        If Not Me.disposed Then
            Me.RGdisposing = True
            ' free unmanaged resources
            Try
                If Not IsNothing(Me.ReportThread) Then
                    Me.ReportThread.Abort()
                End If
            Catch ex As Exception
                ' OK
            End Try

            Try
                If Not IsNothing(Me.ReportWordApp) Then
                    Me.ReportWordApp.Dispose()
                End If
            Catch ex As Exception
                ' OK
            End Try

            Try
                If Not IsNothing(Me.ReportPowerPointApp) Then
                    Me.ReportPowerPointApp.Dispose()
                End If
            Catch ex As Exception
                ' OK
            End Try

        End If
        Me.disposed = True
        Me.RGdisposing = False
    End Sub

    ''' <summary>
    ''' Runs the full release path and tells the garbage collector that no finalizer call is needed
    ''' for this object.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' call dispose with true to free resources
        Me.Dispose(True)
        ' suppresses call to Finalize() by GC for this object
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "HTML Report"

    ''' <summary>
    ''' Generation of a threaded html report is used by the QuestTool-GUI
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub generateThreadedHTMLReport()

        ' Disables the report menu items while the report runs; every exit path below (cancel,
        ' empty path, normal end) passes True again.
        Me.switchMenuItemsForReport(False)

        ' dropdown-menu "displaylevel"
        Dim maxDisplayLevel As Integer = MainWindow.ribbonComboBoxReportsDescription.Items.Count - MainWindow.ribbonComboBoxReportsDescription.SelectedIndex
        log(Me).Debug("maxDisplayLevel: " & maxDisplayLevel)

        ' Notes are shown unless the ribbon toggle is released.
        Dim c_displayNotes As Boolean = True
        If Not MainWindow.ribbonToggleButtonReportsIncludeNotesInReport.Pressed Then c_displayNotes = False
        log(Me).Debug("displayNotes: " & c_displayNotes.ToString)

        Dim c_showCharts As Boolean = MainWindow.ReportsContent.ChkReportHTMLIncludeCharts.Checked
        Dim c_showGq As Boolean = MainWindow.ReportsContent.ChkReportHTMLIncludeGeneralQuestions.Checked

        ' Defaults to Selected; index 1 of the combo box switches to Answered, and any index other
        ' than 0 or 1 keeps the default.
        Dim c_onlyAnsweredProcesses As String = ReportIdentifierParameterValues.Selected
        Select Case MainWindow.ReportsContent.CmbReportHTMLWhichProcesses.SelectedIndex
            Case 0 : c_onlyAnsweredProcesses = ReportIdentifierParameterValues.Selected
            Case 1 : c_onlyAnsweredProcesses = ReportIdentifierParameterValues.Answered
        End Select

        Dim reportPath As String = ""

        Dim saveDialog As New SaveFileDialog
        With saveDialog
            .Filter = "HTML Documents (*.htm; *.html)|*.htm;*.html"
            .FilterIndex = 1
            .FileName = ("index.html")
            .RestoreDirectory = True
            .DefaultExt = (".html")
            .Title = My.Resources.reportingSaveGeneratedReportTo

        End With

        ' Only OK yields a path; other dialog results fall through with an empty path and are
        ' caught by the check below.
        Select Case saveDialog.ShowDialog

            Case DialogResult.OK
                reportPath = saveDialog.FileName

            Case DialogResult.Cancel, DialogResult.Abort
                Me.switchMenuItemsForReport(True)
                Exit Sub
        End Select

        If String.IsNullOrEmpty(reportPath) Then
            Me.switchMenuItemsForReport(True)
            Exit Sub
        End If

        ' check if user sequence needs to be used
        Dim useUserSequence As Boolean = MainWindow.ribbonToggleButtonReportsSequenceOwn.Pressed
        log(Me).Debug("User sequence: " & useUserSequence)

        ' A second chart flag, taken from the ribbon rather than the reports panel; both flags go
        ' to the ReportHTMLApplication constructor.
        Dim c_showCharts2 As Boolean = MainWindow.ribbonToggleButtonReportsIncludeCharts.Pressed

        ' create a list of processes and general questions to generate
        ' fixing the order
        Dim processesToGenerate As New SortedList(Of Integer, String)
        ' The third argument picks the list: False returns processes, True returns general
        ' questions. GenerateHTMLReport reads these lists by key from 1 to Count, so the keys must
        ' run 1, 2, 3 and so on without gaps.
        processesToGenerate = getProcessesForReport(c_onlyAnsweredProcesses, useUserSequence, False)

        ' Stays empty when general questions are switched off, so GenerateHTMLReport writes
        ' neither their header nor any of their pages.
        Dim generalQuestionsToGenerate As New SortedList(Of Integer, String)
        If c_showGq Then
            ' fixing the order
            generalQuestionsToGenerate = getProcessesForReport(c_onlyAnsweredProcesses, useUserSequence, True)
        End If

        ' The worker thread reads all settings from this instance, so it has to be assigned before
        ' the thread is started.
        Me.RGReportHTMLApp = New ReportHTMLApplication(processesToGenerate, generalQuestionsToGenerate, reportPath, maxDisplayLevel, c_displayNotes, c_showCharts, useUserSequence, c_showCharts2)

        UseStatusBar(Me.ReportHTMLApp.StatusBarValues.MinValue, Me.ReportHTMLApp.StatusBarValues.MaxValue, Me.ReportHTMLApp.StatusBarValues.MinValue)
        SetStatusBarText(Me.ReportHTMLApp.StatusBarValues.StatusText)

        ' create a new thread for the report generation
        Me.RGReportThread = New Thread(AddressOf GenerateHTMLReport)
        ' Copies the UI culture to the worker so that the resource strings it writes into the
        ' pages use the same language as the GUI.
        Me.RGReportThread.CurrentUICulture = My.Application.UICulture
        ' Must be called before Start; it returns False without effect once the thread is running.
        Me.ReportThread.TrySetApartmentState(ApartmentState.STA)
        Me.ReportThread.Name = "ReportThread"

        ' start the report thread
        Me.ReportThread.Start()
        Dim startReportGeneration As DateTime = DateTime.Now
        ' Logs only minute and second, so this value and the stop time below give the run length
        ' only when it is under an hour.
        log(Me).Debug("Started HTML Report at: " & startReportGeneration.Minute & ":" & startReportGeneration.Second)

        ' looping until finished
        While Me.ReportThread.IsAlive
            ' Keeps the UI responsive and lets progress be drawn while the worker runs; the loop
            ' ends as soon as the worker returns.
            System.Windows.Forms.Application.DoEvents()
            ' Reads the maximum once so that Maximum and the clamp use the same number even if the
            ' worker changes it in between.
            Dim currentMaxValue As Integer = ReportHTMLApp.StatusBarValues.MaxValue
            MainWindow.StatusBarProgress.Maximum = currentMaxValue
            ' Keeps the value within the bar's range, since the worker may change the maximum
            ' between phases: a maximum of 3 with a current value of 5 shows 3.
            MainWindow.StatusBarProgress.Value = Math.Min(ReportHTMLApp.StatusBarValues.CurrentValue, currentMaxValue)
            SetStatusBarText(ReportHTMLApp.StatusBarValues.StatusText)
            MainWindow.StatusBarLabelOptional.Text = ReportHTMLApp.StatusBarValues.OptionalStatusText
        End While

        ' finished
        ResetStatusBar()
        SetStatusBarText("")
        MainWindow.StatusBarLabelOptional.Text = ""
        Dim stopReportGeneration As DateTime = DateTime.Now
        log(Me).Debug("Stopped HTML Report at: " & stopReportGeneration.Minute & ":" & stopReportGeneration.Second)

        ' Clears the thread reference first, so a later Dispose does not try to abort a thread
        ' that has already finished.
        Me.RGReportThread = Nothing
        Me.RGReportHTMLApp.Dispose()
        Me.RGReportHTMLApp = Nothing

        Me.switchMenuItemsForReport(True)

    End Sub

    ''' <summary>
    ''' Generates a HTML report depending on the given properties.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GenerateHTMLReport()

        ' Paired with destroyChartingComponent at the end of this method, around all page and
        ' chart generation.
        ReportApplication.initializeChartingComponent()

        Dim indexHtml As New StringBuilder
        Dim indexCounter As Integer = 0

        Dim nextProcess As String
        Dim prevProcess As String
        Dim currentProcess As String

        indexHtml.Append("")
        indexHtml.Append("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN""" & Environment.NewLine)
        indexHtml.Append("""http://www.w3.org/TR/html4/loose.dtd"">" & Environment.NewLine)
        indexHtml.Append("<html>" & Environment.NewLine)
        indexHtml.Append("<head>" & Environment.NewLine)
        indexHtml.Append("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">" & Environment.NewLine)
        indexHtml.Append("<title>" & My.Resources.reportingHTMLIndexTitle & "</title>" & Environment.NewLine)
        ' The index sits in the report root while the stylesheet and all other pages live in the
        ' BaseDirectoryName subfolder, hence the subfolder prefix here and the ./ and ../ links
        ' inside the subpages.
        indexHtml.Append("<link rel=""stylesheet"" type=""text/css"" href=""./" & Me.ReportHTMLApp.BaseDirectoryName & "/" & Me.ReportHTMLApp.FileNameCss & """>" & Environment.NewLine)
        indexHtml.Append("</head>" & Environment.NewLine)
        indexHtml.Append("<body>" & Environment.NewLine)
        indexHtml.Append("<h1>" & My.Resources.reportingHTMLIndexTitle & "</h1>" & Environment.NewLine)

        indexCounter = 0
        ' The maximum counts every list entry, but the counter only advances for entries that have
        ' a process name, so skipped entries leave the bar short of its maximum.
        Me.ReportHTMLApp.StatusBarValues.MaxValue = Me.ReportHTMLApp.ProcessesToGenerate.Count
        Me.ReportHTMLApp.StatusBarValues.CurrentValue = indexCounter
        Me.ReportHTMLApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateProcesses

        indexHtml.Append("<h2>" & My.Resources.reportingHTMLProcessesHeader & "</h2>" & Environment.NewLine)

        ' For each entry, the previous and next entries become the page's navigation targets. With
        ' three entries, entry 1 gets no previous link, entry 2 gets both, and entry 3 gets no
        ' next link.
        For n As Integer = 1 To Me.ReportHTMLApp.ProcessesToGenerate.Count

            prevProcess = ""
            nextProcess = ""

            currentProcess = Me.ReportHTMLApp.ProcessesToGenerate.Item(n)
            If n > 1 Then prevProcess = Me.ReportHTMLApp.ProcessesToGenerate.Item(n - 1)
            If n < (Me.ReportHTMLApp.ProcessesToGenerate.Count) Then nextProcess = Me.ReportHTMLApp.ProcessesToGenerate.Item(n + 1)
            If Not String.IsNullOrEmpty(currentProcess) Then

                ' The True variant supplies the file and link name and the False variant the
                ' visible text, as in the index link below.
                Dim processName As String = Me.CurrentQuestToolOperator.getProcessNameForProcessId(currentProcess, True)

                ' if processname is null, skip this processId
                If Not String.IsNullOrEmpty(processName) Then

                    Me.ReportHTMLApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateProcess & " " & Me.CurrentQuestToolOperator.getProcessNameForProcessId(currentProcess, False)

                    CreateSingleHTMLReportProcess(Me.ReportHTMLApp, currentProcess, prevProcess, nextProcess, My.Resources.reportingHTMLLinkSuffixProcess)
                    indexCounter += 1
                    Me.ReportHTMLApp.StatusBarValues.CurrentValue = indexCounter

                    ' The href uses the same name-plus-.html pattern with which
                    ' CreateSingleHTMLReportProcess names the page it writes, which is what makes
                    ' this link resolve.
                    indexHtml.Append("<a href=""./" & Me.ReportHTMLApp.BaseDirectoryName & "/" & processName & ".html"">" & Me.CurrentQuestToolOperator.getProcessNameForProcessId(currentProcess, False) & "</a><br/>" & Environment.NewLine)

                End If

            End If

        Next

        ' Add all general questions to the index.htm       
        If Me.ReportHTMLApp.GeneralQuestionsToGenerate.Count > 0 Then
            indexHtml.Append("<h2>" & My.Resources.reportingHTMLGQHeader & "</h2>" & Environment.NewLine)
        End If

        ' Restarts progress for the second phase so the bar measures general questions alone.
        indexCounter = 0

        Me.ReportHTMLApp.StatusBarValues.MaxValue = Me.ReportHTMLApp.GeneralQuestionsToGenerate.Count
        Me.ReportHTMLApp.StatusBarValues.CurrentValue = indexCounter
        Me.ReportHTMLApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateGQs

        For n As Integer = 1 To Me.ReportHTMLApp.GeneralQuestionsToGenerate.Count

            prevProcess = ""
            nextProcess = ""

            currentProcess = Me.ReportHTMLApp.GeneralQuestionsToGenerate.Item(n)
            If n > 1 Then prevProcess = Me.ReportHTMLApp.GeneralQuestionsToGenerate.Item(n - 1)
            If n < (Me.ReportHTMLApp.GeneralQuestionsToGenerate.Count) Then nextProcess = Me.ReportHTMLApp.GeneralQuestionsToGenerate.Item(n + 1)
            If Not String.IsNullOrEmpty(currentProcess) Then

                Dim processName As String = Me.CurrentQuestToolOperator.getProcessNameForProcessId(currentProcess, True)

                ' create GQs only if their processname isnt null
                If Not String.IsNullOrEmpty(processName) Then

                    Me.ReportHTMLApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateGQ & " " & Me.CurrentQuestToolOperator.getProcessNameForProcessId(currentProcess, False)

                    CreateSingleHTMLReportProcess(Me.ReportHTMLApp, currentProcess, prevProcess, nextProcess, My.Resources.reportingHTMLLinkSuffixGQ)
                    indexCounter += 1
                    Me.ReportHTMLApp.StatusBarValues.CurrentValue = indexCounter

                    indexHtml.Append("<a href=""./" & Me.ReportHTMLApp.BaseDirectoryName & "/" & processName & ".html"">" & Me.CurrentQuestToolOperator.getProcessNameForProcessId(currentProcess, False) & "</a><br/>" & Environment.NewLine)

                End If
            End If
        Next

        ' Reset progress bar settings
        Me.ReportHTMLApp.StatusBarValues.MaxValue = 0
        ' Zeroing the values between phases lets the UI loop show an empty bar until
        ' CreateHTMLAllCharts sets its own range.
        Me.ReportHTMLApp.StatusBarValues.CurrentValue = 0
        Me.ReportHTMLApp.StatusBarValues.StatusText = ""

        ' at last include the charts
        If Me.ReportHTMLApp.IncludeChartsInReport Then
            indexHtml.Append("<h2>" & My.Resources.reportingHTMLChartsHeader & "</h2>" & Environment.NewLine)

            ' Add all Charts to the index.htm       
            CreateHTMLAllCharts(Me.ReportHTMLApp)

            ' The link text is the chart file name without its extension, so "AllCharts.html"
            ' would show as "AllCharts". The name must contain a dot for Substring to work.
            Dim linkText As String = Me.ReportHTMLApp.FileNameAllCharts.Substring(0, Me.ReportHTMLApp.FileNameAllCharts.LastIndexOf("."))
            indexHtml.Append("<a href=""./" & Me.ReportHTMLApp.BaseDirectoryName & "/" & Me.ReportHTMLApp.FileNameAllCharts & """>" & linkText & "</a><br/>" & Environment.NewLine)
        End If

        indexHtml.Append("</body>" & Environment.NewLine)
        indexHtml.Append("</html>" & Environment.NewLine)

        'Write index.html
        Me.ReportHTMLApp.writeTempFile(Me.ReportHTMLApp.IndexHtmlFilePath, indexHtml.ToString, True, True)

        'Write the file to the folder
        Me.ReportHTMLApp.writeHTMLFiles()

        Try
            ' Opens the finished index with the program the system associates with HTML files.
            Process.Start(Me.ReportHTMLApp.IndexHtmlFilePath)
        Catch ex As Exception
            ' A desktop without a program for the file (Mono without one) cannot show it; the report stays written.
            log(Me).Info("The report could not be opened: " & ex.Message)
        End Try

        ' Releases what initializeChartingComponent set up, once everything has been written.
        ReportApplication.destroyChartingComponent()

    End Sub


    ''' <summary>
    ''' Creates a single process report
    ''' </summary>
    ''' <param name="reportApp">the report application</param>
    ''' <remarks></remarks>
    Public Sub CreateSingleHTMLReportProcess(ByVal reportApp As ReportHTMLApplication, ByVal processId As String, ByVal prevProcessId As String, ByVal nextProcessId As String,
                                             ByVal prevNextLinkSuffix As String)

        ' Builds one complete page per process or general question and hands it to writeTempFile
        ' under the process's file name.
        Dim reportHTML As New StringBuilder
        Dim reportProcess As HTMLReportProcess
        Dim processHTML As String

        reportHTML.Append("")
        reportHTML.Append("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN""" & Environment.NewLine)
        reportHTML.Append("""http://www.w3.org/TR/html4/loose.dtd"">" & Environment.NewLine)
        reportHTML.Append("<html>" & Environment.NewLine)
        reportHTML.Append("<head>" & Environment.NewLine)
        reportHTML.Append("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">" & Environment.NewLine)
        reportHTML.Append("<title>" & Me.CurrentQuestToolOperator.getProcessNameForProcessId(processId, False) & "</title>" & Environment.NewLine)
        ' Refers to the stylesheet without a subfolder because this page is written into the same
        ' subfolder as the stylesheet.
        reportHTML.Append("<link rel=""stylesheet"" type=""text/css"" href=""./" & reportApp.FileNameCss & """>" & Environment.NewLine)
        ' showPopup toggles an element, looked up by its id, between visible and hidden; hidePopup
        ' always hides it. Both switch visibility and display together, so hidden elements take no
        ' space.
        reportHTML.Append("<script type=""text/javascript"">" & Environment.NewLine)
        reportHTML.Append("  function showPopup(x){" & Environment.NewLine)
        reportHTML.Append("    var control = document.getElementById(x);" & Environment.NewLine)
        reportHTML.Append("    if (control.style.visibility == ""hidden""){" & Environment.NewLine)
        reportHTML.Append("       control.style.visibility = ""visible"";" & Environment.NewLine)
        reportHTML.Append("       control.style.display = ""block"";" & Environment.NewLine)
        reportHTML.Append("    } else {" & Environment.NewLine)
        reportHTML.Append("       control.style.visibility=""hidden"";" & Environment.NewLine)
        reportHTML.Append("       control.style.display=""none"";" & Environment.NewLine)
        reportHTML.Append("    }" & Environment.NewLine)
        reportHTML.Append("  }" & Environment.NewLine)
        reportHTML.Append("  function hidePopup(x){" & Environment.NewLine)
        reportHTML.Append("    var control = document.getElementById(x);" & Environment.NewLine)
        reportHTML.Append("    control.style.visibility=""hidden"";" & Environment.NewLine)
        reportHTML.Append("    control.style.display=""none"";" & Environment.NewLine)
        reportHTML.Append("  }" & Environment.NewLine)
        reportHTML.Append("</script>" & Environment.NewLine)
        reportHTML.Append("</head>" & Environment.NewLine)
        reportHTML.Append("<body>" & Environment.NewLine)

        ''''''''''''''''''''''''''''''''''
        ' Prev/Top/Next Links
        ''''''''''''''''''''''''''''''''''

        reportHTML.Append("<table width=""100%"">" & Environment.NewLine)
        reportHTML.Append("<tr>" & Environment.NewLine)
        reportHTML.Append("<td width=""33%"" align=""left"">" & Environment.NewLine)

        If Not String.IsNullOrEmpty(prevProcessId) Then
            ' Links by the same name-plus-.html that the neighbour's own page is saved under, in
            ' the same folder.
            reportHTML.Append("<a href=""" & Me.CurrentQuestToolOperator.getProcessNameForProcessId(prevProcessId, True) & ".html"">" & My.Resources.reportingHTMLLinkPrefixPrev & " " & prevNextLinkSuffix & "</a>" & Environment.NewLine)
        End If

        reportHTML.Append("</td>" & Environment.NewLine)
        reportHTML.Append("<td width=""34%"" align=""center"">" & Environment.NewLine)
        ' Goes one folder up because the index lives in the report root.
        reportHTML.Append("<a href=""../" & reportApp.FileNameIndexHtml & """>" & My.Resources.reportingHTMLLinkGoToTop & "</a>" & Environment.NewLine)
        reportHTML.Append("</td>" & Environment.NewLine)
        reportHTML.Append("<td width=""33%"" align=""right"">" & Environment.NewLine)

        If Not String.IsNullOrEmpty(nextProcessId) Then
            reportHTML.Append("<a href=""" & Me.CurrentQuestToolOperator.getProcessNameForProcessId(nextProcessId, True) & ".html"">" & My.Resources.reportingHTMLLinkPrefixNext & " " & prevNextLinkSuffix & "</a>" & Environment.NewLine)
        End If

        reportHTML.Append("</td>" & Environment.NewLine)
        reportHTML.Append("</tr>" & Environment.NewLine)
        reportHTML.Append("</table>" & Environment.NewLine)

        '''''''''''''''''''''''''''''''''
        ' Content
        '''''''''''''''''''''''''''''''''

        reportProcess = New HTMLReportProcess

        ' Content is drawn only with a loaded assessment and a process id; otherwise a fixed error
        ' paragraph is written, but the page is still saved, so index and navigation links to it
        ' still resolve.
        If Not Me.CurrentQuestToolOperator.Assessment Is Nothing AndAlso Not processId Is Nothing Then

            ' The returned process replaces the freshly created one and is what gets drawn.
            reportProcess = Me.CurrentQuestToolOperator.setupReportProcess(processId, reportProcess)

            processHTML = Me.DrawHTMLChildNode(reportApp, reportProcess)
            reportHTML.Append(processHTML)

        Else
            reportHTML.Append("<p>An error occured during the generation of the process</p>")
        End If

        reportHTML.Append("</body>" & Environment.NewLine)
        reportHTML.Append("</html>" & Environment.NewLine)
        ' Same file name as the index link and the neighbours' previous and next links.
        Dim processCssFileName As String = Me.CurrentQuestToolOperator.getProcessNameForProcessId(processId, True) & ".html"
        reportApp.writeTempFile(processCssFileName, reportHTML.ToString, False, False)

    End Sub

    ''' <summary>
    ''' Creates the AllCharts.html-Page  for the HTML-Report
    ''' </summary>
    ''' <param name="reportApp">the current report application</param>
    ''' <remarks></remarks>
    Public Sub CreateHTMLAllCharts(ByVal reportApp As ReportHTMLApplication)

        ' Builds the single chart page: node entries become top-level headings, and each chart
        ' becomes a heading, an image, an optional legend and an optional annotation.
        Dim reportHTML As New StringBuilder
        Dim chartIdArrayList As ArrayList
        Dim chartsCounter As Integer = 0

        reportHTML.Append("")
        reportHTML.Append("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN""" & Environment.NewLine)
        reportHTML.Append("""http://www.w3.org/TR/html4/loose.dtd"">" & Environment.NewLine)
        reportHTML.Append("<html>" & Environment.NewLine)
        reportHTML.Append("<head>" & Environment.NewLine)
        reportHTML.Append("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">" & Environment.NewLine)
        reportHTML.Append("<title>" & My.Resources.reportingHTMLChartsHeader & "</title>" & Environment.NewLine)
        reportHTML.Append("<link rel=""stylesheet"" type=""text/css"" href=""./" & reportApp.FileNameCss & """>" & Environment.NewLine)
        reportHTML.Append("</head>" & Environment.NewLine)
        reportHTML.Append("<body>" & Environment.NewLine)

        ''''''''''''''''''''''''''''''''''
        ' Prev/Top/Next Links
        ''''''''''''''''''''''''''''''''''

        reportHTML.Append("<table width=""100%"">" & Environment.NewLine)
        reportHTML.Append("<tr>" & Environment.NewLine)
        reportHTML.Append("<td width=""33%"" align=""left"">" & Environment.NewLine)
        reportHTML.Append("</td>" & Environment.NewLine)
        reportHTML.Append("<td width=""34%"" align=""center"">" & Environment.NewLine)
        reportHTML.Append("<a href=""../" & reportApp.FileNameIndexHtml & """>" & My.Resources.reportingHTMLLinkGoToTop & "</a>" & Environment.NewLine)
        reportHTML.Append("</td>" & Environment.NewLine)
        reportHTML.Append("<td width=""33%"" align=""right"">" & Environment.NewLine)
        reportHTML.Append("</td>" & Environment.NewLine)
        reportHTML.Append("</tr>" & Environment.NewLine)
        reportHTML.Append("</table>" & Environment.NewLine)

        ' Get all visible chartIds
        chartIdArrayList = getAllChartIds(False)

        chartsCounter = 0
        ' Progress counts every entry, including nodes and charts left out of the report, because
        ' the counter advances at the end of each iteration.
        ReportHTMLApp.StatusBarValues.MaxValue = chartIdArrayList.Count
        ReportHTMLApp.StatusBarValues.CurrentValue = chartsCounter
        ReportHTMLApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateCharts

        For i As Integer = 0 To chartIdArrayList.Count - 1

            Dim actChartListEntry As ChartNavListEntry = CType(chartIdArrayList.Item(i), ChartNavListEntry)

            If actChartListEntry.isNode Then
                ' its a node
                ' usedChartId is a node
                reportHTML.Append("<h1>" & actChartListEntry.TextToDisplay & "</h1>" & Environment.NewLine)
            Else
                ' usedChartId is a chart
                Dim strShowChartInReport As String = Me.CurrentQuestToolOperator.GetChartUservalue("InReport", actChartListEntry.ChartId)

                ' A chart is left out only when its InReport value is exactly "0"; an empty or any
                ' other value includes it.
                If Not (strShowChartInReport = "0") Then
                    ' the chart must be included in the report
                    Dim chartFileName As String = ""
                    ' create the chart
                    chartFileName = reportApp.createChart(actChartListEntry.ChartId, actChartListEntry.GroupId)

                    ' Get the chartAliasname
                    Dim chartAliasname As String = ""
                    chartAliasname = Me.CurrentQuestToolOperator.GetChartUservalue("Aliasname", actChartListEntry.ChartId)

                    ' Falls back to the navigation text when no alias name has been set.
                    If String.IsNullOrEmpty(chartAliasname) Then chartAliasname = actChartListEntry.TextToDisplay

                    ReportHTMLApp.StatusBarValues.StatusText = My.Resources.reportingStatusMsgGenerateChart & " " & chartAliasname

                    ' write chartname
                    reportHTML.Append("<h2>" & chartAliasname & "</h2>")
                    ' Add the chart
                    reportHTML.Append("<img src=""./" & chartFileName & """ alt=""" & actChartListEntry.ChartId & """ />")

                    ' show the legend for the charts is this is configured for the report or if a legend is specified in the chart configuration
                    If reportApp.ShowLegendForCharts Then

                        ' Get the legend to display
                        Dim ChartLegendId As String = "StandardSliderLegend"
                        ' The legend id is looked up in the charts table by GroupId. For a group
                        ' missing from the table, the Hashtable returns Nothing, reading
                        ' ChartLegendId then throws, and the catch keeps StandardSliderLegend.
                        Try
                            Dim actAssessmentChart As AssessmentChart = CType(CType(Me.CurrentQuestToolOperator.Assessment.AssessmentCharts.AssessmentChartsList, Hashtable)(actChartListEntry.GroupId), AssessmentChart)
                            If Not String.IsNullOrEmpty(actAssessmentChart.ChartLegendId) Then ChartLegendId = actAssessmentChart.ChartLegendId
                        Catch ex As Exception
                            ' could not get the item from the collection with the getgroupid, no legend then...
                            log(Me).Debug("Could not get the legendId for the chart-report-item: " & actChartListEntry.ChartId & ";" & actChartListEntry.GroupId)
                        End Try

                        ' Add the chartLegend
                        If Not ChartLegendId.Equals("StandardSliderLegend") OrElse Not (actChartListEntry.GroupId.StartsWith("CLC") = True Or actChartListEntry.GroupId.Equals("FQD.CLC") = True Or actChartListEntry.GroupId.StartsWith("ML") = True) Then
                            ' Legend images are expected as <legend id>.png in a Pics folder next
                            ' to this page.
                            reportHTML.Append("<br/><img src=""./Pics/" & ChartLegendId & ".png"" alt=""chartLegend""/>&nbsp;")
                        End If
                    End If

                    Dim annotation As String = ""
                    Dim annotationHTML As String = ""
                    annotation = Me.CurrentQuestToolOperator.GetChartUservalue("Annotation", actChartListEntry.ChartId)

                    annotationHTML &= "<div class=""rtf"" >"

                    ' On a conversion failure the div stays empty, and the chart page is still
                    ' written.
                    Try ' If a RTF - Exception occurs, still the files should be generated
                        annotationHTML &= reportApp.convertRtfToHtml(annotation)
                    Catch ex As Exception
                        ' Could not convert RTF to HTML...
                    End Try

                    annotationHTML &= "</div>"

                    ' The annotation block is added only when the stored annotation is non-empty,
                    ' even though conversion was attempted either way.
                    If Not String.IsNullOrEmpty(annotation) Then
                        reportHTML.Append(annotationHTML)
                    End If


                    ' end of chart-report
                End If
            End If

            chartsCounter += 1
            ReportHTMLApp.StatusBarValues.CurrentValue = chartsCounter
        Next

        reportHTML.Append("</body>" & Environment.NewLine)
        reportHTML.Append("</html>" & Environment.NewLine)

        ' Written into the report subfolder under FileNameAllCharts, the name the index link
        ' points to.
        reportApp.writeTempFile(reportApp.FileNameAllCharts, reportHTML.ToString, False, False)

        ' Clears progress so the UI loop shows an empty bar after the chart phase.
        ReportHTMLApp.StatusBarValues.MaxValue = 0
        ReportHTMLApp.StatusBarValues.CurrentValue = 0
        ReportHTMLApp.StatusBarValues.StatusText = ""

    End Sub


    ''' <summary>
    ''' Draws a childnode with each comment, usercomment, rating and userValue
    ''' </summary>
    ''' <param name="reportApp">the given report app</param>
    ''' <param name="reportProcess">the given process</param>
    ''' <returns>string containing the textual representation of the drawn node</returns>
    Public Function DrawHTMLChildNode(ByVal reportApp As ReportHTMLApplication,
                                       ByVal reportProcess As HTMLReportProcess) As String

        Dim reportHtml As String = ""
        ' The layout tree to render starts at the process's root node.
        Dim node As LayoutNode = reportProcess.RootNode

        ' iterate through the childnodes, draw only fully answered nodes and write the content
        If Not Me.CurrentQuestToolOperator.Assessment Is Nothing Then

            If node Is Nothing AndAlso reportProcess Is Nothing Then Throw (New ArgumentNullException(My.Resources.msgErrorTitle))

            ' render the htmlContent
            reportHtml = Me.DrawHTMLChildNodeRecursive(node, reportApp, reportProcess)

        End If

        ' Returns an empty string when no assessment is loaded, so the page then has navigation
        ' but no content.
        Return reportHtml
    End Function

#End Region


#End Region

End Class
End Namespace
