' Gathers every file of an HTML report as a temp file, keyed by its final path, and copies all of
' them into place only when writeHTMLFiles runs. The constructor derives the layout from the save
' path: the index file plus a sibling "<name>_files" folder with Pics and Charts subfolders.
' writeTempFile, createChart, createStandardCssFile and createStandardPictures all register
' through addTempFileToFilesToWrite. writeHTMLFiles rebuilds the folders, adds the stylesheet and
' pictures, copies everything and deletes the temp files. Dispose releases the charting component
' and deletes temp files that were never written. convertRtfToHtml turns RTF text into HTML one
' character at a time.
Namespace Reporting
''' <summary>
''' Defines a report application to run an HTML report
''' </summary>
Public Class ReportHTMLApplication
    Inherits ReportApplication
    Implements IDisposable

    Private RHABaseDirName As String = ""
    Private RHADirPath As String = ""
    Private RHADirPic As String = "Pics"
    Private RHADirPicturePath As String = ""
    Private RHADirCharts As String = "Charts"
    Private RHADirChartsPath As String = ""
    Private RHACssFileName As String = "style.css"
    Private RHAIndexHtmlFileName As String = "index.html"
    Private RHAIndexHtmlFilePath As String = ""
    Private RHAAllChartsFileName As String = "AllCharts.html"
    Private RHAProcessesToGenerate As SortedList(Of Integer, String)           'List of IDs of the processes that shall be included in the HTML report
    Private RHAGeneralQuestionsToGenerate As SortedList(Of Integer, String)    'List of IDs of the general questions that shall be included in the HTML report
    Private RHAIncludeChartsInReport As Boolean = True       'Indicates whether charts will be added to the report (true) or not (false)

    ''' <summary>
    ''' Maps each target path to the temp file that holds its content. It is filled by
    ''' addTempFileToFilesToWrite and emptied by deleteTempFiles. The default comparer is
    ''' case-sensitive, so paths that differ only in case count as different targets.
    ''' </summary>
    Private RHAFilesToWrite As Dictionary(Of String, String)

    Public ReadOnly Property BaseDirectoryName() As String
        Get
            Return RHABaseDirName
        End Get
    End Property

    Public ReadOnly Property DirectoryPath() As String
        Get
            Return RHADirPath
        End Get
    End Property

    Public ReadOnly Property DirectoryPicture() As String
        Get
            Return RHADirPic
        End Get
    End Property

    Public ReadOnly Property DirectoryPicturePath() As String
        Get
            Return RHADirPicturePath
        End Get
    End Property

    Public ReadOnly Property DirectoryCharts() As String
        Get
            Return RHADirCharts
        End Get
    End Property

    Public ReadOnly Property DirectoryChartsPath() As String
        Get
            Return RHADirChartsPath
        End Get
    End Property

    Public ReadOnly Property FileNameCss() As String
        Get
            Return RHACssFileName
        End Get
    End Property

    Public ReadOnly Property FileNameIndexHtml() As String
        Get
            Return RHAIndexHtmlFileName
        End Get
    End Property

    Public ReadOnly Property IndexHtmlFilePath() As String
        Get
            Return RHAIndexHtmlFilePath
        End Get
    End Property

    Public ReadOnly Property FileNameAllCharts() As String
        Get
            Return RHAAllChartsFileName
        End Get
    End Property

    Public ReadOnly Property ProcessesToGenerate() As SortedList(Of Integer, String)
        Get
            Return RHAProcessesToGenerate
        End Get
    End Property

    Public ReadOnly Property GeneralQuestionsToGenerate() As SortedList(Of Integer, String)
        Get
            Return RHAGeneralQuestionsToGenerate
        End Get
    End Property

    Public ReadOnly Property IncludeChartsInReport() As Boolean
        Get
            Return RHAIncludeChartsInReport
        End Get
    End Property

    Private ReadOnly Property FilesToWrite() As Dictionary(Of String, String)
        Get
            Return RHAFilesToWrite
        End Get
    End Property

    ''' <summary>
    ''' ReportHTMLApplication Constructor
    ''' </summary>
    ''' <param name="processIds">list of IDs of processes that shall be included in the HTML report</param>
    Public Sub New(ByVal processIds As SortedList(Of Integer, String),
                   ByVal gqIds As SortedList(Of Integer, String),
                   ByVal saveFilePath As String,
                   ByVal maxDisplayLevel As Integer,
                   ByVal displayNotes As Boolean,
                   ByVal includeCharts As Boolean,
                   ByVal userDefinedSequence As Boolean,
                   ByVal showLegendForCharts As Boolean)
        ' Example: a save path of C:\out\report.html gives an index name of report.html and a base
        ' folder of report_files. DirectoryPath becomes C:\out\report_files, with pictures in
        ' C:\out\report_files\Pics and charts in C:\out\report_files\Charts.
        MyBase.New(maxDisplayLevel, displayNotes, "Generate HTML Report", userDefinedSequence, showLegendForCharts)
        ' The sorted lists are kept by reference, so later changes by the caller show through the
        ' properties.
        RHAProcessesToGenerate = processIds
        RHAGeneralQuestionsToGenerate = gqIds

        RHAIndexHtmlFileName = IO.Path.GetFileName(saveFilePath)
        RHAIndexHtmlFilePath = saveFilePath

        Dim dirName As String = IO.Path.GetFileNameWithoutExtension(saveFilePath)
        dirName += "_files"
        RHABaseDirName = dirName
        ' Paths are joined with a literal backslash, so every derived path is Windows-style.
        RHADirPath = IO.Path.GetDirectoryName(saveFilePath) + "\" + BaseDirectoryName
        RHADirPicturePath = DirectoryPath + "\" + DirectoryPicture
        RHADirChartsPath = DirectoryPath + "\" + DirectoryCharts
        RHAIncludeChartsInReport = includeCharts

        RHAFilesToWrite = New Dictionary(Of String, String)
    End Sub

#Region "IDisposable support"
    Private disposed As Boolean = False

    ''' <summary>
    ''' Both cleanup steps run on the first call whatever the value of disposing; later calls only
    ''' set the flag again.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            closeChartingComponent()

            ' This covers a report that was prepared but never written, where the registered temp
            ' files would otherwise stay in the temp folder.
            deleteTempFiles()
        End If
        Me.disposed = True
    End Sub

    Private Sub closeChartingComponent()
        ReportApplication.destroyChartingComponent()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Builds the built-in stylesheet and registers it as DirectoryPath\style.css with overwrite
    ''' False. A style.css registered earlier is kept, and this copy's temp file is dropped.
    ''' </summary>
    Public Sub createStandardCssFile()
        Dim cssCode As New System.Text.StringBuilder

        cssCode.Append("body {" + Environment.NewLine)
        cssCode.Append("  background-color: #fffeed;" + Environment.NewLine)    'Defines background color for reports
        cssCode.Append("  font-family:Arial;" + Environment.NewLine)            'Type of font
        cssCode.Append("  font-size: 100%; " + Environment.NewLine)             'Font size
        cssCode.Append("}" + Environment.NewLine)                               'end of: body {}

        cssCode.Append("div.rtf {" + Environment.NewLine)
        cssCode.Append("  background-color: #ffffff;" + Environment.NewLine)    'Defines text area background color for rtf text
        ' Lines starting with // are not CSS comments; browsers drop them as invalid declarations,
        ' so only the min-width and min-height values apply.
        cssCode.Append("  //width: 150px;" + Environment.NewLine)
        cssCode.Append("  min-width: 150px;" + Environment.NewLine)             'Default width of rtf Textbox
        cssCode.Append("  //height: 60px;" + Environment.NewLine)
        cssCode.Append("  min-height: 60px;" + Environment.NewLine)             'default height of rtf Textbox
        cssCode.Append("  font-size: 80%;" + Environment.NewLine)               'Font size
        cssCode.Append("  padding: 6px 6px 6px 6px;" + Environment.NewLine)
        cssCode.Append("  color: #0000a5;" + Environment.NewLine)               'User inserted text Font color
        cssCode.Append("}" + Environment.NewLine)                               'end of div.rtf{}

        cssCode.Append("div.rtf ul {" + Environment.NewLine)
        cssCode.Append("  /* padding-left == padding from div.rtf + 6px */" + Environment.NewLine) 'Padding lists in rtf
        cssCode.Append("  padding-left: 12px;" + Environment.NewLine)
        cssCode.Append("}" + Environment.NewLine)                               'end of div.rtf ul{}

        cssCode.Append("div.popup {" + Environment.NewLine)
        cssCode.Append("  position:absolute;" + Environment.NewLine)
        cssCode.Append("  display:none;" + Environment.NewLine)
        cssCode.Append("  z-index:2;" + Environment.NewLine)
        cssCode.Append("  background-color: #ffeedd;" + Environment.NewLine)    'Popup backgroud color
        cssCode.Append("  border: solid black 1px;" + Environment.NewLine)      'Popup border
        cssCode.Append("  font-size: 80%;" + Environment.NewLine)               'Font size
        cssCode.Append("  margin: -8px 0px 0px 20px;" + Environment.NewLine)    'Popup margins
        cssCode.Append("  //margin: 8px 0px 0px -20px;" + Environment.NewLine)
        cssCode.Append("}" + Environment.NewLine)                               'end of div.popup {}

        cssCode.Append(".userField {" + Environment.NewLine)
        cssCode.Append("  background-color: #ffffff;" + Environment.NewLine)    'Background color for textarea
        cssCode.Append("  color: #0000a5;" + Environment.NewLine)               'User inserted Text Font color
        cssCode.Append("  font-size: 80%;" + Environment.NewLine)               'Font size
        cssCode.Append("}" + Environment.NewLine)                               'end of .userField{}

        cssCode.Append("a.linkFake {" + Environment.NewLine)
        cssCode.Append("  text-decoration:underline;" + Environment.NewLine)    'Link underlined
        cssCode.Append("  color: #0000a5;" + Environment.NewLine)               'Color of linkFake
        cssCode.Append("  cursor: pointer;" + Environment.NewLine)              'Cursor type
        cssCode.Append("}" + Environment.NewLine)                               'end of a.linkFake {}

        cssCode.Append("td {" + Environment.NewLine)
        cssCode.Append("  vertical-align: top;" + Environment.NewLine)          'Vertical align for table cell
        cssCode.Append("}" + Environment.NewLine)                               'end of td {}

        writeTempFile(FileNameCss, cssCode.ToString, False, False)

        '--- Add extra CSS code that is stored in file "ResourcePath/reportStyle.css" ---
        If IO.File.Exists(QuestTool.Constants.PathConstants.Instance.ResourcePath + QuestTool.Constants.PathConstants.CUSTOM_HTML_REPORT_STYLE_FILE) Then
            ' A read failure here propagates to the caller. When called from
            ' initializeDirectories, it is logged and createStandardPictures is skipped.
            Dim sr As New IO.StreamReader(QuestTool.Constants.PathConstants.Instance.ResourcePath + QuestTool.Constants.PathConstants.CUSTOM_HTML_REPORT_STYLE_FILE)
            Dim extraCode As String = sr.ReadToEnd
            sr.Close()
            sr = Nothing
            ' Overwrite True deletes the built-in stylesheet's temp file and registers one that
            ' holds the built-in rules followed by reportStyle.css, so the extra rules add to them.
            writeTempFile(FileNameCss, cssCode.ToString + Environment.NewLine + extraCode, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Registers every picture the report may reference in the Pics folder. These are the built-in
    ''' close button, the rating and process-control images collected in GlobalControlsHolder, and
    ''' the chart legends when ShowLegendForCharts is set. Each picture gets its own temp file, and
    ''' a failure on one only skips that picture. With overwrite False, a name already registered
    ''' keeps its first file.
    ''' </summary>
    Public Sub createStandardPictures()
        Dim image As Drawing.Image = Nothing
        Dim imageName As String = ""
        imageName = "closeButton.bmp"
        image = QuestTool.Constants.ImageNameConstants.getImage(imageName)

        Try
            Dim tempFile As String = IO.Path.GetTempFileName
            ' If getImage returns Nothing, Save throws and the empty Catch swallows it, so the
            ' close button is simply left out.
            image.Save(tempFile)
            addTempFileToFilesToWrite(DirectoryPicturePath + "\" + imageName, tempFile, False)
        Catch ex As Exception

        End Try

        For Each item As KeyValuePair(Of String, String) In GuiParsing.GlobalControlsHolder.TemporaryRatingFields
            ' The key becomes the file name: key rating3 gives Pics\rating3.png. Entries whose key
            ' does not start with "rating" are ignored.
            If item.Key.StartsWith("rating") Then
                imageName = item.Key + ".png"
                ' Image.FromFile sits inside the Try, so a missing or unreadable file skips only
                ' that picture. The loaded image is released once it has been saved.

                Try
                    image = Drawing.Image.FromFile(item.Value)
                    Using image
                        Dim tempFile As String = IO.Path.GetTempFileName
                        image.Save(tempFile)
                        addTempFileToFilesToWrite(DirectoryPicturePath + "\" + imageName, tempFile, False)
                    End Using
                Catch ex As Exception

                End Try
            End If
        Next

        ' Legend pictures are copied only when legends were requested, each saved as its key plus
        ' .png.
        If ShowLegendForCharts Then
            For Each item As KeyValuePair(Of String, String) In GuiParsing.GlobalControlsHolder.ChartLegends
                imageName = item.Key + ".png"

                Try
                    image = Drawing.Image.FromFile(item.Value)
                    Using image
                        Dim tempFile As String = IO.Path.GetTempFileName
                        image.Save(tempFile)
                        addTempFileToFilesToWrite(DirectoryPicturePath + "\" + imageName, tempFile, False)
                    End Using
                Catch ex As Exception

                End Try
            Next
        End If

        ' Process-control images are copied without any filter, each saved as its key plus .png in
        ' the Pics folder.
        For Each item As KeyValuePair(Of String, String) In GuiParsing.GlobalControlsHolder.TemporaryProcessControls
            imageName = item.Key + ".png"

            Try
                image = Drawing.Image.FromFile(item.Value)
                Using image
                    Dim tempFile As String = IO.Path.GetTempFileName
                    image.Save(tempFile)
                    addTempFileToFilesToWrite(DirectoryPicturePath + "\" + imageName, tempFile, False)
                End Using
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Starts the output folder from scratch, so an existing DirectoryPath is deleted with all its
    ''' contents, including files left by an earlier report of the same name. A failed delete is
    ''' ignored, and CreateDirectory then reuses the existing folder. A failure while creating
    ''' folders, the stylesheet or the pictures is logged and ends the remaining steps, but
    ''' writeHTMLFiles still goes on to copy.
    ''' </summary>
    Private Sub initializeDirectories()
        If IO.Directory.Exists(DirectoryPath) Then
            Try
                Dim di As New IO.DirectoryInfo(DirectoryPath)
                di.Delete(True)
            Catch ex As Exception

            End Try
        End If
        Try
            IO.Directory.CreateDirectory(DirectoryPath)
            IO.Directory.CreateDirectory(DirectoryPicturePath)
            IO.Directory.CreateDirectory(DirectoryChartsPath)

            ' The stylesheet and pictures are registered after the pages and charts that callers
            ' added earlier. With overwrite False, an earlier entry of the same name is kept.
            createStandardCssFile()
            createStandardPictures()
        Catch e As Exception
            Logging.Logger.log(Me).Debug("EXCEPTION: ", e)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps one temp file per target path. A new target is added. For a known target with
    ''' overwrite True, the old temp file is deleted and replaced. With overwrite False, the new
    ''' temp file is deleted and the first registration stays. Either way the losing temp file is
    ''' removed from disk.
    ''' </summary>
    Private Sub addTempFileToFilesToWrite(ByVal origionalFilePath As String, ByVal tempFilePath As String, ByVal overwrite As Boolean)
        If FilesToWrite.ContainsKey(origionalFilePath) = False Then
            FilesToWrite.Add(origionalFilePath, tempFilePath)
        Else
            If overwrite = True Then
                IO.File.Delete(FilesToWrite.Item(origionalFilePath))
                FilesToWrite.Item(origionalFilePath) = tempFilePath
                Logging.Logger.log(Me).Debug("File already written to temp....OVERWRITING: " + origionalFilePath)
            Else
                IO.File.Delete(tempFilePath)
                Logging.Logger.log(Me).Debug("File already written to temp.... " + origionalFilePath)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes the content to a fresh temp file and registers it for its target. fileName is used as
    ''' given when isAbsolutePath is True; otherwise it goes directly into DirectoryPath, so
    ''' page.html becomes DirectoryPath\page.html. Nothing reaches the report folder until
    ''' writeHTMLFiles copies it.
    ''' </summary>
    Public Sub writeTempFile(ByVal fileName As String, ByVal stringToWrite As String, ByVal isAbsolutePath As Boolean, ByVal overwriteExistingFile As Boolean)
        Dim sr As IO.StreamWriter
        Dim pathToUse As String = ""
        If isAbsolutePath = True Then
            pathToUse = fileName
        Else
            pathToUse = (DirectoryPath + "\" + fileName)
        End If
        Dim tempFile As String = IO.Path.GetTempFileName
        ' Append False overwrites the empty file created by GetTempFileName. StreamWriter writes
        ' UTF-8 without a byte order mark.
        sr = New IO.StreamWriter(tempFile, False)
        sr.Write(stringToWrite)
        sr.Close()
        sr = Nothing

        addTempFileToFilesToWrite(pathToUse, tempFile, overwriteExistingFile)
    End Sub

    ''' <summary>
    ''' Call this after all pages and charts are registered. It deletes and recreates the folder,
    ''' adds the stylesheet and pictures, then copies every registered temp file to its target.
    ''' </summary>
    Public Sub writeHTMLFiles()
        initializeDirectories()

        Dim copyError As Exception = Nothing
        For Each item As KeyValuePair(Of String, String) In FilesToWrite
            Try
                ' Copies overwrite existing targets. A failed copy does not stop the other files;
                ' the first failure is shown once the temp files are deleted.
                IO.File.Copy(item.Value, item.Key, True)
            Catch ex As Exception
                If copyError Is Nothing Then copyError = ex
            End Try
        Next

        ' Temp files are deleted and the list cleared whether or not any copy failed. A second
        ' call would therefore write only the stylesheet and pictures.
        deleteTempFiles()
        If copyError IsNot Nothing Then
            Logging.Logger.log(Me).Error("Could not write all report files: " & copyError.Message)
            MessageBoxes.showErrorMessageBox(copyError.Message)
        End If
    End Sub

    ''' <summary>
    ''' A temp file that cannot be deleted is only logged. The list is cleared regardless, so
    ''' Dispose after writeHTMLFiles finds nothing left to delete.
    ''' </summary>
    Private Sub deleteTempFiles()
        If FilesToWrite.Count > 0 Then
            Logging.Logger.log(Me).Debug("Deleting tempfiles")
            For Each item As KeyValuePair(Of String, String) In FilesToWrite
                Try
                    IO.File.Delete(item.Value)
                Catch ex As Exception
                    Logging.Logger.log(Me).Debug("Could not delete tempFile with name: " + item.Value)
                End Try

            Next
            FilesToWrite.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Renders the chart to a temp PNG through generateChart and registers it under the Charts
    ''' folder. It returns a forward-slash path relative to DirectoryPath for use in HTML links.
    ''' Example: chartsId PRC.17 is stored as Charts\chart_PRC.17.png and returns
    ''' Charts/chart_PRC.17.png. Asking for the same chartsId again keeps the first image.
    ''' </summary>
    Public Function createChart(ByVal chartsId As String, ByVal kind As String) As String
        Dim result As String = ""
        Dim Filename As String = "chart_" + chartsId + ".png"
        Dim filePathInDirectory As String = DirectoryChartsPath + "\" + Filename
        Dim filepathToSave As String = IO.Path.GetTempFileName
        generateChart(chartsId, kind, filepathToSave, False, Drawing.Imaging.ImageFormat.Png)

        addTempFileToFilesToWrite(filePathInDirectory, filepathToSave, False)

        result = DirectoryCharts + "/" + Filename

        Return result
    End Function

    Public Function createProcessChart(ByVal processId As String) As String
        Dim result As String = ""
        Dim kind As String = "PRC"
        ' Process charts use kind PRC and the id PRC.<processId>, so process 17 becomes
        ' chart_PRC.17.png.
        Dim chartId As String = kind + "." + processId
        result = createChart(chartId, kind)
        Return result
    End Function

    ''' <summary>
    ''' Loads the RTF into an hmstextbox, then selects each character in turn. For each one it asks
    ''' the RTFToHTMLAF converter whether the bullet, back color, fore color, bold, italic or
    ''' underline state differs from the converter's current state. Only changes emit tags, and then
    ''' the character itself is appended. The converter starts with #FFFFFF and #0000A5, the same
    ''' background and text colors the stylesheet gives div.rtf.
    ''' </summary>
    Public Function convertRtfToHtml(ByVal strRTF As String) As String
        Dim htmlString As String = ""
        Dim index As Integer
        Dim tempString As String = ""
        Dim rtf As New torrelioTextbox.hmstextbox

        rtf.Rtf = strRTF
        Dim rtftext As String = rtf.Text
        Dim htmlconv As New torrelioTextbox.RTFToHTMLAF("#FFFFFF", "#0000A5")

        ' Empty text skips the loop, so the result holds only the closing output.
        For index = 0 To rtf.Text.Length - 1
            rtf.Select(index, 1)

            'Check if it`s Newline.
            '------------------------------------------
            If (htmlconv.isNewLine(rtf.SelectedText)) Then
                htmlString = htmlString + htmlconv.changeToNewLine()
                htmlString = htmlString & Environment.NewLine
                Continue For
            End If


            'Check if Bullet is changed.
            '------------------------------------------
            Dim bullet = (rtf.SelectionBullet)
            If (htmlconv.bulletChanged(bullet) = True) Then
                htmlString = htmlString + htmlconv.changeBullet(bullet)
            End If


            'Check if BackColor is changed.
            '------------------------------------------
            tempString = System.Drawing.ColorTranslator.ToHtml(rtf.ForeColor)
            If Not tempString.StartsWith("#") AndAlso tempString.Equals("window") Then
                tempString = "#FFFFFF"
            End If

            tempString = System.Drawing.ColorTranslator.ToHtml(rtf.SelectionBackColor)
            ' ColorTranslator.ToHtml returns a name rather than #RRGGBB for system colors, and a
            ' back color of windowtext is never emitted.
            If (htmlconv.backColorChanged(tempString) = True And tempString <> "windowtext") Then
                htmlString = htmlString + htmlconv.changeBackColor(tempString)
            End If


            'Check if Forecolor is changed.
            '------------------------------------------
            tempString = System.Drawing.ColorTranslator.ToHtml(rtf.SelectionColor)
            ' The system color window is mapped to white before the comparison, so it is treated
            ' like #FFFFFF.
            If Not tempString.StartsWith("#") AndAlso tempString.Equals("window") Then
                tempString = "#FFFFFF"
            End If

            If (htmlconv.foreColorChanged(tempString)) Then
                htmlString = htmlString + htmlconv.changeForeColor(tempString)
            End If


            'Check for Change in Bold.
            '------------------------------------------
            Dim bold = (rtf.SelectionFont.Bold)
            If (htmlconv.boldChanged(bold) = True) Then
                htmlString = htmlString + htmlconv.changeBold(bold)
            End If


            'Check for Change in Italic.
            '------------------------------------------
            Dim italic = (rtf.SelectionFont.Italic)
            If (htmlconv.italicChanged(italic)) Then
                htmlString = htmlString + htmlconv.changeItalic(italic)
            End If


            'Check for Change in Underline.
            '------------------------------------------
            Dim underline = (rtf.SelectionFont.Underline)
            If (htmlconv.underlineChanged(underline)) Then
                htmlString = htmlString + htmlconv.changeUnderline(underline)
            End If

            'Lastly replace for any other bad character like < or >.
            '------------------------------------------------------
            htmlString = htmlString + (htmlconv.replacepossiblebadChar(CChar(rtf.SelectedText)))
        Next

        ' Open format tags are closed first, so any closing tags of the bullet list end the
        ' output.
        htmlString = htmlString + htmlconv.closeTags()

        htmlString = htmlString + htmlconv.closePossibleBulletList()

        Return htmlString
    End Function

End Class
End Namespace
