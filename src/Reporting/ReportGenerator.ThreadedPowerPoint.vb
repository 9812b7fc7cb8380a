Imports System.IO
Imports Torrelio.QuestTool.Logging

Namespace Reporting
Partial Public Class ReportGenerator
    Implements IDisposable


    ''' <summary>
    ''' generates the powerpointreport in a threaded way. 
    ''' that is always the same way in this v3verison. 
    ''' if any other ways are necessary they can be easyly built in here . 
    ''' </summary>
    Public Sub generateThreadedPowerPointReport()

        ' Blocks starting a second report; every exit path below re-enables the items.
        switchMenuItemsForReport(False)

        'get a valid templatePath and a file to save it 
        Dim maxDisplayLevel As Integer
        Dim displaynotes As Boolean = True
        Dim usersequence As Boolean
        ' The level counts from the bottom of the list, e.g. 4 items with index 1 selected gives
        ' 3.
        maxDisplayLevel = MainWindow.ribbonComboBoxReportsDescription.Items.Count - MainWindow.ribbonComboBoxReportsDescription.SelectedIndex

        Logger.log(Me).Debug("maxDisplayLevel: " & CStr(maxDisplayLevel))
        displaynotes = True
        If MainWindow.ribbonToggleButtonReportsIncludeNotesInReport.Pressed = False Then displaynotes = False
        usersequence = MainWindow.ribbonToggleButtonReportsSequenceOwn.Pressed
        Logger.log(Me).Debug("User sequence: " & CStr(usersequence))
        Dim ShowLegendForCharts As Boolean = MainWindow.ribbonToggleButtonReportsIncludeCharts.Pressed
        Logger.log(Me).Debug("displayNotes: " & displaynotes.ToString)

        Dim templatePath As String = ""
        Dim TemplateFilePath As String = ""
        Dim temppath As String = "" ' decrypted copy of an encrypted template

        templatePath = ""
        With MainWindow.ReportsContent.FlexGridReportPowerPointTemplateList
            templatePath = CStr(.Item(.RowSel, "templatePath"))
        End With

        If String.IsNullOrEmpty(templatePath) Then

            switchMenuItemsForReport(True)
            showErrorMessageBox(My.Resources.Resources.msgErrorNoValidTemplateSelected)
            Exit Sub
        End If

        '
        'get the standard reportname
        TemplateFilePath = getSaveFileName(templatePath)

        'show savFileDialog as well and let him use a prefilled value from the template
        If Not String.IsNullOrEmpty(TemplateFilePath) Then TemplateFilePath &= ".ppt"

        ' Encrypted templates are decrypted to a temp file, and generation then reads that copy.
        If (templatePath.EndsWith(".syw") Or templatePath.EndsWith(".syp")) Then
            temppath = System.IO.Path.GetTempFileName()
            EncryptDecryptFile(templatePath, temppath, CreateKey("<ENCRYPTION_KEY>"), CreateIV("<ENCRYPTION_IV>"), CryptoAction.ActionDecrypt)
            templatePath = temppath
        End If


        'open the savefiledialog.

        Dim saveresult As String = ""

        Dim saveFileDialog As New SaveFileDialog
        With saveFileDialog
            .Filter = My.Resources.Resources.powerPointDocs & " (*.ppt)|*.ppt"
            .FilterIndex = 1
            .FileName = TemplateFilePath
            .RestoreDirectory = True
            .DefaultExt = ".ppt"
            .Title = My.Resources.Resources.reportingSaveGeneratedReportTo
        End With
        ' Results other than OK and Cancel/Abort fall through to the empty-name check.
        Select Case saveFileDialog.ShowDialog()
            Case DialogResult.OK
                saveresult = saveFileDialog.FileName
            Case DialogResult.Cancel, DialogResult.Abort
                'reset GUI
                deleteDecryptedTemplate(temppath)
                switchMenuItemsForReport(True)
                Exit Sub
        End Select
        If String.IsNullOrEmpty(saveresult) Then
            'reset GUI
            deleteDecryptedTemplate(temppath)
            switchMenuItemsForReport(True)
            Exit Sub
        End If


        'generate the reportData

        Try
            ' If the constructor fails, no thread is started and the GUI is reset here.
            Me.RGReportPowerPointApp = New ReportPowerPointApplication(templatePath, saveresult, displaynotes, maxDisplayLevel, usersequence, ShowLegendForCharts)
        Catch ex As Exception
            showInfoMessageBox("ReportGenerator(1541,62): " & vbCrLf & _
    "Templatepath: " & templatePath & vbCrLf & _
    "Savefilepath: " & saveresult & vbCrLf & _
    "Displaynotes: " & displaynotes & vbCrLf & _
    "Maxdisplaylevel: " & maxDisplayLevel & vbCrLf & _
    "Usersequencechecked: " & usersequence & vbCrLf & _
    "Showlegendforcharts: " & ShowLegendForCharts & vbCrLf & _
    My.Resources.Resources.msgReportingErrorPowerPoint)
            deleteDecryptedTemplate(temppath)
            switchMenuItemsForReport(True)
            Exit Sub
        End Try


        'set GUI to reponsive and start report with parameters.


        UseStatusBar(ReportPowerPointApp.StatusBarValues.MinValue, ReportPowerPointApp.StatusBarValues.MaxValue, ReportPowerPointApp.StatusBarValues.MinValue)
        SetStatusBarText(ReportPowerPointApp.StatusBarValues.StatusText)

        RGReportThread = New Threading.Thread(AddressOf generatePowerPointReport)
        'set language for errormessages.
        RGReportThread.CurrentUICulture = My.Application.UICulture
        ' Must run before Start, since the apartment state cannot change once the thread runs; the
        ' thread is set to STA for PowerPoint COM calls.
        ReportThread.TrySetApartmentState(Threading.ApartmentState.STA)
        ReportThread.Name = "ReportThread"
        ReportThread.Start()

        Dim started = Date.Now
        Logger.log(Me).Debug("Started Report at: " & started.Minute & ":" & started.Second)
        ' Pumping messages keeps the window responsive, but this method does not return until the
        ' report thread ends.
        While ReportThread.IsAlive
            Application.DoEvents()
            'during this loop .dowork must be finished then report is finished. 
            'GUI should be responsive to 
            '-changes in statusbar 
            '-recognize abort of queststool (cancel thread and close powerpoint if possible ->ThreadAbortException);

            'see if anything is appearing in the value or is visible. 
            Try


                ' Maximum is set before Value so a larger new value is not checked against the old
                ' maximum; any failure here is only logged and polling continues.
                MainWindow.StatusBarProgress.Maximum = ReportPowerPointApp.StatusBarValues.MaxValue
                MainWindow.StatusBarProgress.Value = ReportPowerPointApp.StatusBarValues.CurrentValue
                SetStatusBarText(ReportPowerPointApp.StatusBarValues.StatusText)
                MainWindow.StatusBarLabelOptional.Text = ReportPowerPointApp.StatusBarValues.OptionalStatusText
            Catch e As Exception
                Logger.log(Me).Debug("There was an error during report thread for powerpoint is alive")
            End Try
        End While
        'reset the statusbar
        ResetStatusBar()
        SetStatusBarText("")
        MainWindow.StatusBarLabelOptional.Text = ""
        Logger.log(Me).Debug("Stopped Report at: " & Date.Now.Minute & ":" & Date.Now.Second)
        ' Only minutes and seconds are logged, so whole hours are dropped.
        Logger.log(Me).Debug("Reporting lasted: " & Date.Now.Subtract(started).Minutes & ":" & Date.Now.Subtract(started).Seconds)
        Me.RGReportThread = Nothing

        ' Disposed only after the thread has ended, so the worker never uses a released PowerPoint
        ' object.
        Me.RGReportPowerPointApp.Dispose()
        Me.RGReportPowerPointApp = Nothing

        switchMenuItemsForReport(True)
        If Not String.IsNullOrEmpty(temppath) Then

            Try
                ' A failed delete of the decrypted copy is ignored so the GUI still resets.
                File.Delete(temppath)
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub deleteDecryptedTemplate(ByVal filePath As String)
        If String.IsNullOrEmpty(filePath) Then Exit Sub
        Try
            File.Delete(filePath)
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
