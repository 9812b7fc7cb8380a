Option Strict Off

Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Drawing

Imports System.IO
Imports Torrelio.QuestTool.Reporting
Imports Torrelio.QuestTool.Reporting.Constants
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Logging

Imports NetOffice.PowerPointApi
Imports NetOffice.PowerPointApi.Enums
Imports NetOffice.OfficeApi.Enums


Namespace Reporting
    ''' <summary>
    ''' Each instance owns one PowerPoint instance and the template it opened. Call SaveAndClose to
    ''' keep the result. Dispose or closeWithoutSaving closes it without writing to SaveFilePath.
    ''' Text and pictures go to the slide and shape named by CurrentIdentifierInfo, so set that
    ''' before any addText, addRTF or writeRow call.
    ''' </summary>
    Public Class ReportPowerPointApplication
        Inherits ReportApplication
        Implements IDisposable


        ''' <summary>
        ''' This is the line limit per GQ slide. addNewLine starts a continuation slide once the row
        ''' counter exceeds it.
        ''' </summary>
        Private Const MAXIMUM_LINE_NUMBER As Integer = 12


#Region "Private Properties"

        Private RPPAPowerPntApp As NetOffice.PowerPointApi.Application

        Private RPPAPowerPntPres As Presentation
#End Region

#Region "Public Properties"

        Private Property powerPointApplication() As NetOffice.PowerPointApi.Application
            Get
                Return RPPAPowerPntApp
            End Get
            Set(ByVal value As NetOffice.PowerPointApi.Application)
                RPPAPowerPntApp = value
            End Set
        End Property

        Private Property powerPointPresentation() As Presentation
            Get
                Return RPPAPowerPntPres
            End Get
            Set(ByVal value As Presentation)
                RPPAPowerPntPres = value
            End Set
        End Property


        Private RPPATemplatePath As String = ""
        Public ReadOnly Property templatePath As String
            Get
                Return RPPATemplatePath
            End Get
        End Property

        Private RPPAIdentifierList As New ArrayList

        ''' <summary>
        ''' An arraylist which contains identifiers from the template
        ''' </summary>
        ''' <returns>an array list with identifers</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IdentifierList As ArrayList
            Get
                Return RPPAIdentifierList
            End Get
        End Property

        Private RPPASaveFilePath As String = ""
        Public ReadOnly Property SaveFilePath As String
            Get
                Return RPPASaveFilePath
            End Get
        End Property


        Private RPPACurrentIdentifierInfo As PowerPointIdentifierInfo
        Public Property CurrentIdentifierInfo() As PowerPointIdentifierInfo
            Get
                Return RPPACurrentIdentifierInfo
            End Get
            Set(ByVal value As PowerPointIdentifierInfo)
                RPPACurrentIdentifierInfo = value
            End Set
        End Property

        Private RPPACurrentTemplateSlide As Slide
        Private Property CurrentTemplateSlide() As Slide
            Get
                Return RPPACurrentTemplateSlide
            End Get
            Set(ByVal value As Slide)
                RPPACurrentTemplateSlide = value
            End Set
        End Property

        Private RPPAGenerationSucceeded As Boolean = False

        Private RPPACurrentGQName As String = ""

        ''' <summary>
        ''' Adds a new Slide for the new group of general questions
        ''' </summary>
        ''' <param name="CurrentGQName"></param>
        ''' <remarks></remarks>
        Public Property CurrentGQName() As String
            Get
                Return RPPACurrentGQName
            End Get
            Set(ByVal value As String)
                RPPACurrentGQName = value
                ' The pending row is flushed before the new slide is made, so it lands in the
                ' previous section's body shape. Swapping these calls would put the last row of
                ' the old section on the new section's slide.
                writeRow()
                ' Reset before newSlideForGQ, which reads this number to decide whether the title
                ' gets a " (n)" suffix.
                RPPACustomGQSlideNum = 1
                newSlideForGQ()
            End Set
        End Property


        ''' <summary>
        ''' This is the slide number within the current GQ section; it is 1 for the section's first
        ''' slide.
        ''' </summary>
        Private RPPACustomGQSlideNum As Integer = 1
        ''' <summary>
        ''' This counts lines written on the current GQ slide. It is reset to 1 by newSlideForGQ.
        ''' </summary>
        Private RPPACurrentGQRowCounter As Integer = 1
        ''' <summary>
        ''' True after a GQ line break and until content is added. It keeps addNewLine from writing
        ''' repeated blank lines.
        ''' </summary>
        Private RPPALineIsABlankNewLine As Boolean = True

        ''' <summary>
        ''' This property is filled with the different elements to write
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private RPPARowToWrite As PowerPointReportRowToWrite
        Public Property RowToWrite As PowerPointReportRowToWrite
            Get
                Return RPPARowToWrite
            End Get
            Set(ByVal value As PowerPointReportRowToWrite)
                RPPARowToWrite = value
            End Set
        End Property


#End Region


#Region "New Constructor"
        Public Sub New(ByVal templatePath As String, ByVal saveFilePath As String, ByVal displayNotes As Boolean, _
                       ByVal maxDisplayLevel As Integer, ByVal userDefinedSequence As Boolean, ByVal showLegendForCharts As Boolean)
            MyBase.New(maxDisplayLevel, displayNotes, "Generate PowerPoint Report", userDefinedSequence, showLegendForCharts)
            RPPATemplatePath = templatePath
            RPPASaveFilePath = saveFilePath

            ' This PowerPoint instance belongs to this object. closeWithoutSaving quits it only
            ' when no presentations remain open in it.
            Me.powerPointApplication = New NetOffice.PowerPointApi.Application()
            Me.powerPointApplication.WindowState = NetOffice.PowerPointApi.Enums.PpWindowState.ppWindowMinimized
            Me.powerPointApplication.Visible = NetOffice.OfficeApi.Enums.MsoTriState.msoTrue
            Me.powerPointApplication.WindowState = NetOffice.PowerPointApi.Enums.PpWindowState.ppWindowMinimized

            ' The template is opened and edited in memory. SaveAs writes the result to
            ' SaveFilePath, so the template file changes only if both paths are the same.
            Try
                powerPointPresentation = powerPointApplication.Presentations.Open(Me.templatePath)
                ' Identifiers are collected once, from the template as opened.
                initializeIdentifierList()
            Catch
                closeWithoutSaving()
                Throw
            End Try

        End Sub

#End Region

#Region "dispose method"
        Protected disposed As Boolean = False
        ''' <summary>
        ''' The charting component is destroyed first, then the presentation and application are
        ''' closed. The disposed flag makes later calls do nothing, which SaveAndClose relies on
        ''' after saving.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If (Not Me.disposed) Then
                closeChartingComponent()
                closeWithoutSaving()
            End If
            Me.disposed = True
        End Sub
        Private Sub closeChartingComponent()
            ReportApplication.destroyChartingComponent()
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        ''' <summary>
        ''' Gets all Identifiers from all slides in template
        ''' and sets them in the identifier ArrayList on the Reporting.PowerPoint class
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub initializeIdentifierList()
            ' The list is rebuilt from the template. addGenericSlide later appends entries for
            ' copied slides without clearing it.
            RPPAIdentifierList = New ArrayList()
            For Each Slide As NetOffice.PowerPointApi.Slide In powerPointPresentation.Slides
                addIdentifiersToIdentifierList(Slide)
            Next
        End Sub


        ''' <summary>
        ''' Gets all Identifiers from all shapes in the slide 
        ''' and adds it to the identifier ArrayList on the Reporting.PowerPoint class
        ''' </summary>
        ''' <remarks></remarks>
        ''' <param name="aSlide">The slide from which Identifiers should be found</param>
        Private Sub addIdentifiersToIdentifierList(ByRef aSlide As Slide)
            ' get all shapes on slide
            For Each Shape As Shape In aSlide.Shapes
                ' if shape contains text, search for identifiers and create IdentifierInfo
                If Shape.HasTextFrame = MsoTriState.msoTrue Then
                    Dim shapeText As String = Shape.TextFrame.TextRange.Text
                    ' This is a cheap check that skips the regex for shapes without any marker
                    ' start.
                    If shapeText.Contains("{<") Then

                        ' Defining pattern
                        Dim pattern As String = "{<[^>}]*>}"
                        ' The pattern matches "{<", then any characters except ">" and "}", then
                        ' ">}". Line breaks inside a marker still match. Example: "Title
                        ' {<ProjectName>}" yields "ProjectName".
                        Dim r As New Regex(pattern)

                        If r.IsMatch(shapeText) Then
                            Dim identifiers As MatchCollection = r.Matches(shapeText)

                            ' Going through matches
                            For Each m As Match In identifiers

                                Dim display As String = m.Value
                                ' replace carriage returns
                                display = display.Replace(vbCr, "")
                                ' CR and LF are removed one at a time, so a marker broken over
                                ' lines becomes one name.
                                display = display.Replace(vbLf, "")

                                ' replace start + end characters
                                display = display.Replace("{<", "")
                                display = display.Replace(">}", "")
                                display = display.Trim

                                ' the current identifier, determined by pattern, is added to the list, but not yet with shape and slide information
                                Dim identifierInfo As PowerPointIdentifierInfo

                                ' if shape contains several identifiers (concatenated due to multiple translations), create info entries for each identifier
                                Shape = aSlide.Shapes(Shape.Name)
                                ' RawIdentifier is rebuilt from the trimmed name. It matches the
                                ' shape text only when the marker holds no line break or padding
                                ' spaces inside the braces. Entries store slide and shape by name,
                                ' so later lookups are by name.
                                identifierInfo = New PowerPointIdentifierInfo(aSlide.Name, Shape.Name, display, "{<" + display + ">}")
                                IdentifierList.Add(identifierInfo)
                            Next
                        End If
                    End If
                End If
            Next

        End Sub


        ''' <summary>
        ''' Identifies shape in slide and replaces identifier by given text
        ''' Note: From property CurrentIDentifierInfo the current slide and shape name are retrieved
        ''' </summary>
        ''' <param name="textToWrite">The text which replaces the identifier to which the CurrentIdentifierInfo is referring</param>
        ''' <param name="identifierInfo"></param>
        ''' <remarks></remarks>
        Public Sub addTextToPowerPointOnIdentifier(ByVal textToWrite As String, _
                ByVal identifierInfo As PowerPointIdentifierInfo)

            ' get the current slide
            Try
                ' The marker is replaced in every shape of the slide, not just the named one. Any
                ' exception, including an unknown slide name, is swallowed and ends the loop for
                ' the remaining shapes.
                Dim aSlide As Slide = powerPointPresentation.Slides.Item(identifierInfo.SliderName)
                For Each aShape As Shape In aSlide.Shapes
                    ' replace identifier by text
                    If aShape.HasTextFrame = MsoTriState.msoTrue Then
                        aShape.TextFrame.TextRange.Replace(identifierInfo.RawIdentifier, textToWrite)
                    End If
                Next
            Catch e As Exception
                ' slide was abandoned or is the wrong one
            End Try


        End Sub

        ''' <summary>
        ''' Add a new Chart stored under the given aliasName as a new slide at the end of the current presentation.
        ''' </summary>
        ''' <param name="aliasName">The title of the slide</param>
        ''' <param name="chartId">The id of the chart data</param>
        ''' <param name="chartGroupId">of the chart</param>
        ''' <param name="chartLegendId"></param>
        ''' <param name="legendSize"></param>
        ''' <param name="chartsAnno"></param>
        ''' <param name="width"></param>
        ''' <param name="height"></param>
        ''' <param name="left"></param>
        ''' <param name="top"></param>
        ''' <remarks></remarks>
        Public Sub addChartAsASlide(ByVal aliasName As String, ByVal chartId As String, ByVal chartGroupId As String, _
         ByVal chartLegendId As String, ByVal legendSize As ReportingConstants.ChartLegendSize, _
                                    ByVal chartsAnno As String, ByVal width As Integer, ByVal height As Integer, _
                                    ByVal left As Integer, ByVal top As Integer)

            ' generate the image


            Dim chartSizes As String() = New String() {}
            ' GetTempFileName creates an empty file. generateChart writes the WMF image into it,
            ' and the file is removed at the end of this method.
            Dim imagePath As String = System.IO.Path.GetTempFileName()
            ' The returned sizes give the chart's aspect ratio. Index 0 is used as width and index
            ' 1 as height. A zero there makes the division below produce Infinity, and CInt then
            ' throws.
            chartSizes = generateChart(chartId, chartGroupId, imagePath, False, Imaging.ImageFormat.Wmf)

            ' add a new slide at the end of a current presentation
            Dim aSlide As Slide = powerPointPresentation.Slides.Add(powerPointPresentation.Slides.Count + 1, PpSlideLayout.ppLayoutObjectOverText)
            ' add title for slide
            CurrentIdentifierInfo = New PowerPointIdentifierInfo(aSlide.Name, "", "", "")
            ' Shape 1 of this layout is used as the title, 2 as the image area and 3 as the
            ' annotation box.
            Dim imageShape As Shape = aSlide.Shapes.Item(1)
            CurrentIdentifierInfo.ShapeName = imageShape.Name
            ' RawIdentifier is empty here, so the title is appended, not italic.
            addTextToPowerPoint(aliasName, False, 0)

            ' add image
            imageShape = aSlide.Shapes.Item(2)
            If width = 0 Then
                If height = 0 Then
                    ' prepare image size
                    width = CInt(imageShape.Width)
                    ' Height follows the placeholder width at the chart's ratio. Example: a 600 pt
                    ' wide placeholder and an 800×400 chart give a height of 300.
                    height = CInt(width / CInt(chartSizes(0)) * CInt(chartSizes(1)))
                Else
                    width = CInt(height / CInt(chartSizes(1)) * CInt(chartSizes(0)))
                End If
            Else
                If height = 0 Then
                    height = CInt(width / CInt(chartSizes(0)) * CInt(chartSizes(1)))
                End If
            End If
            ' Max Size
            If height > 350 Then
                ' Only the height is capped; the width keeps its computed value.
                height = 350
            End If

            ' The placeholder only grows and never shrinks.
            If height > imageShape.Height Then imageShape.Height = height
            ' set image left and top
            If left = 0 Then
                left = CInt(imageShape.Left)
            End If
            If top = 0 Then
                top = CInt(imageShape.Top)
            End If

            CurrentIdentifierInfo.ShapeName = imageShape.Name
            addImageToPowerPoint(imagePath, width, height, left, top)

            ' add chartsAnnotation
            imageShape = aSlide.Shapes.Item(3)
            ' if the image is too big, move the box with the annotation below the image
            If top + height > imageShape.Top Then
                ' The annotation box is pushed 20 pt below the image. Example: image top 100 and
                ' height 350 put the box at 470.
                imageShape.Top = top + height + 20
            End If

            ' add chart legend
            Dim nextFreeWidth As Integer
            If ShowLegendForCharts = True Then
                ' The legend is skipped only for the standard slider legend on CLC, FQD.CLC or ML
                ' chart groups. FQD.CLC does not start with "CLC", so it needs its own test. This
                ' check runs outside the Try, so chartLegendId must not be Nothing.
                If Not (chartLegendId.Equals("StandardSliderLegend") AndAlso (chartGroupId.StartsWith("CLC") Or chartGroupId.Equals("FQD.CLC") Or chartGroupId.StartsWith("ML"))) Then
                    Try

                        Dim legendWidth As Integer = 140
                        Dim legendHeight As Integer = 70

                        Select Case legendSize
                            Case ReportingConstants.ChartLegendSize.Normal, _
                                    ReportingConstants.ChartLegendSize.FiveInARow
                                ' keep the default values
                            Case ReportingConstants.ChartLegendSize.NormalLargeText, _
                                ReportingConstants.ChartLegendSize.FiveInARowLargeText, _
                                ReportingConstants.ChartLegendSize.TwoRows
                                legendWidth = 200
                                legendHeight = 60
                        End Select

                        ' The annotation box gives up legendWidth on the right, and the legend
                        ' fills that strip 30 pt above the box. Example: box left 50 and width 600
                        ' become 460 wide, with the legend at x 510. If the legend lookup then
                        ' fails, the box stays narrowed.
                        imageShape.Width -= legendWidth
                        nextFreeWidth = CInt(imageShape.Left + imageShape.Width)
                        addImageToPowerPoint(GlobalControlsHolder.ChartLegends(chartLegendId), legendWidth, legendHeight, nextFreeWidth, CInt(imageShape.Top - 30))

                    Catch ex As Exception
                        Logger.log(Me).Debug("Adding the legend for Charting does not work")

                    End Try

                End If
            End If

            If Not String.IsNullOrEmpty(chartsAnno) Then
                ' The annotation is appended to shape 3 as italic text. RawIdentifier is still
                ' empty, so no marker is replaced.
                CurrentIdentifierInfo.ShapeName = imageShape.Name
                ' Bare LF breaks become full line breaks before insertion.
                chartsAnno = chartsAnno.Replace(vbLf, Environment.NewLine)
                addTextToPowerPoint(chartsAnno, True, 0)
            End If


            ' Delete failures are ignored. The picture already sits embedded in the slide.
            Try
                File.Delete(imagePath)
            Catch ex As Exception
                ' don't bother with more errorhandling here...
            End Try

        End Sub

        Public Sub addTable(ByVal writelist As Assessment.DocumentList.DocumentList, ByVal identifierInfo As PowerPointIdentifierInfo)
            ' The guide slide and shape give the layout, position, size and font of every table.
            ' The guide slide is deleted afterwards.
            Dim guideSlide As Slide = powerPointPresentation.Slides.Item(identifierInfo.SliderName)
            Dim aShape As Shape
            Dim slideIdx As Integer

            ' Each table also gets one header row on top of these 20 data rows.
            Dim maxRowsPerPage As Integer = 20 'max number of data rows per page
            Dim insertedRow As Integer = 0
            Dim dpi As Double

            Dim pointFont As System.Drawing.Font
            Dim fontString As String

            'Idx for inserting slide
            slideIdx = guideSlide.SlideIndex + 1

            'calculate shape width:
            aShape = guideSlide.Shapes.Item(identifierInfo.ShapeName)

            fontString = aShape.TextFrame.TextRange.Font.Name
            ' Font size is rounded to a whole number for measuring. Example: 10.5 becomes 10,
            ' because CInt rounds to even.
            Dim fontSize As Integer = CInt(aShape.TextFrame.TextRange.Font.Size)

            'Can't measure string size from powerpoint, use the measurements on screen
            Dim theScreen As Graphics = MainWindow.CreateGraphics()
            ' PowerPoint gives no text measurement, so widths are measured in screen pixels and
            ' converted to points with this DPI.
            dpi = theScreen.DpiX
            theScreen.Dispose()




            While (insertedRow < writelist.DocumentListEntries.Count)
                Dim maxId As Double
                ' Header widths seed the maxima below, so a column is never narrower than its
                ' header text. They are reset on every page, so column widths can differ from
                ' slide to slide.
                Dim maxDocId As Double
                Dim maxLink As Double

                ' Each page goes right after the previous one, starting behind the guide slide,
                ' and uses the guide slide's layout. Example: 45 entries give pages of 20, 20 and
                ' 5 data rows, in tables of 21, 21 and 6 rows counting the header.
                Dim currentSlide As Slide = Me.powerPointPresentation.Slides.AddSlide(slideIdx, guideSlide.CustomLayout)
                Dim marginLeft As Single
                Dim marginRight As Single


                slideIdx = slideIdx + 1
                'Insert table 
                Dim currentTbl As Shape = currentSlide.Shapes.AddTable(Math.Min(maxRowsPerPage, writelist.DocumentListEntries.Count - insertedRow) + 1, 3, _
                                               aShape.Left, aShape.Top, _
                                                aShape.Width, aShape.Height)
                ' The style is named by its GUID string. It is applied before the fonts and bold
                ' header below, so those later settings override the style's own text formatting.
                currentTbl.Table.ApplyStyle("{5940675A-B579-460E-94D1-54222C63F5DA}")

                ' Font(String, Single) takes its size in points, so the text is measured at the
                ' same size PowerPoint uses for the cells.
                pointFont = New System.Drawing.Font(fontString, fontSize)

                'Header
                currentTbl.Table.Cell(1, 1).Shape.TextFrame.TextRange.Text = My.Resources.docListHeaderID
                currentTbl.Table.Cell(1, 2).Shape.TextFrame.TextRange.Text = My.Resources.docListHeaderDocId
                currentTbl.Table.Cell(1, 3).Shape.TextFrame.TextRange.Text = My.Resources.docListHeaderDocLink
                currentTbl.Table.Rows(1).Cells.Borders(PpBorderType.ppBorderBottom).Weight = 3
                currentTbl.Table.Cell(1, 1).Shape.TextFrame.TextRange.Font.Bold = MsoTriState.msoCTrue
                currentTbl.Table.Cell(1, 2).Shape.TextFrame.TextRange.Font.Bold = MsoTriState.msoCTrue
                currentTbl.Table.Cell(1, 3).Shape.TextFrame.TextRange.Font.Bold = MsoTriState.msoCTrue


                ' Header widths are measured in the same font as the cells, so they compete fairly
                ' with the data widths.
                maxId = TextRenderer.MeasureText(My.Resources.docListHeaderID, pointFont).Width
                maxDocId = TextRenderer.MeasureText(My.Resources.docListHeaderDocId, pointFont).Width
                maxLink = TextRenderer.MeasureText(My.Resources.docListHeaderDocLink, pointFont).Width
                marginLeft = 0
                marginRight = 0
                'End header


                For rowIdx As Integer = 1 To currentTbl.Table.Rows.Count()
                    For colIdx As Integer = 1 To currentTbl.Table.Columns.Count()
                        currentTbl.Table.Cell(rowIdx, colIdx).Shape.TextFrame.TextRange.Font.Name = pointFont.Name
                        currentTbl.Table.Cell(rowIdx, colIdx).Shape.TextFrame.TextRange.Font.Size = pointFont.Size
                        'nice vertical alignment, might be helpful somewhere
                        ' but needs to be configured in the template
                        currentTbl.Table.Cell(rowIdx, colIdx).Shape.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
                        currentTbl.Table.Cell(rowIdx, colIdx).Shape.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorNone
                        marginLeft = currentTbl.Table.Cell(rowIdx, colIdx).Shape.TextFrame.MarginLeft
                        ' The margins come from the last cell visited. The width calculation
                        ' treats them as the same for every cell.
                        marginRight = currentTbl.Table.Cell(rowIdx, colIdx).Shape.TextFrame.MarginRight

                    Next
                    'Want minimum height
                    currentTbl.Table.Rows(rowIdx).Height = 0
                Next

                'center the header-id cell
                currentTbl.Table.Cell(1, 1).Shape.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter

                'Fill
                For fillrowIdx As Integer = 1 To currentTbl.Table.Rows.Count() - 1
                    'Cells are 1-indexed, 
                    'docListEntries 0-indexed, but to get past one row, we have insertedRow+1
                    'so (fillrowIdx-1)+insertedRow
                    'Id
                    currentTbl.Table.Cell(1 + fillrowIdx, 1).Shape.TextFrame.TextRange.Text = writelist.DocumentListEntries(fillrowIdx - 1 + insertedRow).Id.ToString()


                    'store the width of the rendered text-id +  the margins 
                    ' to later set the column width, note we added the header twice.
                    If (TextRenderer.MeasureText(writelist.DocumentListEntries(fillrowIdx - 1 + insertedRow).Id.ToString(), pointFont).Width > maxId) Then
                        ' The text is measured again after the comparison; the result is the same
                        ' width.
                        maxId = TextRenderer.MeasureText(writelist.DocumentListEntries(fillrowIdx - 1 + insertedRow).Id.ToString(), pointFont).Width
                    End If

                    currentTbl.Table.Cell(1 + fillrowIdx, 1).Shape.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter
                    'DocId
                    currentTbl.Table.Cell(1 + fillrowIdx, 2).Shape.TextFrame.TextRange.Text = writelist.DocumentListEntries(fillrowIdx - 1 + insertedRow).DocId
                    If (TextRenderer.MeasureText(writelist.DocumentListEntries(fillrowIdx - 1 + insertedRow).DocId, pointFont).Width > maxDocId) Then
                        maxDocId = TextRenderer.MeasureText(writelist.DocumentListEntries(fillrowIdx - 1 + insertedRow).DocId, pointFont).Width
                    End If

                    'Link
                    Dim linkStr As String = writelist.DocumentListEntries(fillrowIdx - 1 + insertedRow).Link

                    If Not (String.IsNullOrEmpty(MainWindowModule.AssessmentTool.Assessment.AssessmentPath)) Then
                        Dim assessmentDir As String = Path.GetDirectoryName(MainWindowModule.AssessmentTool.Assessment.AssessmentPath)
                        ' The check is case-sensitive. The length test skips a link equal to the
                        ' directory itself. Example: directory C:\A\B and link C:\A\B\docs\x.pdf
                        ' become ..\docs\x.pdf.
                        If (linkStr.StartsWith(assessmentDir) AndAlso linkStr.Length > assessmentDir.Length) Then
                            linkStr = ".." + linkStr.Substring(assessmentDir.Length)

                        End If
                    End If
                    ' The shortened path is what gets measured for the width below.
                    currentTbl.Table.Cell(1 + fillrowIdx, 3).Shape.TextFrame.TextRange.Text = linkStr

                    If (TextRenderer.MeasureText(linkStr, pointFont).Width > maxLink) Then
                        maxLink = TextRenderer.MeasureText(linkStr, pointFont).Width
                    End If

                    currentTbl.Table.Cell(1 + fillrowIdx, 1).Shape.TextFrame.TextRange.Font.Name = pointFont.Name
                    currentTbl.Table.Cell(1 + fillrowIdx, 1).Shape.TextFrame.TextRange.Font.Size = pointFont.Size

                Next

                'Finally hide the guide shape
                aShape.Visible = MsoTriState.msoFalse

                'Set widths
                'cm * 72 (points per inch) -> inch
                'inch * dpi --> pixel= maxwidth in pixels
                'pixels / width of table * sizestring ==> relative width 
                ' after adding margins, which are constant for all strings because of the style: since we use max(all width which already include margins)
                currentTbl.Table.Columns(1).Width = CSng(maxId * 72 / dpi) + marginLeft + marginRight
                ' Converts pixels measured at screen DPI into points, then adds the cell margins.
                ' Example: 120 px at 96 dpi gives 90 pt, plus 7.2 + 7.2 margins gives 104.4 pt.
                currentTbl.Table.Columns(2).Width = CSng(maxDocId * 72 / dpi) + marginLeft + marginRight
                ' The link column takes whatever width of the guide shape is left. Example: guide
                ' 600 pt, Id column 40 pt, DocId column 150 pt gives a link column of 410 pt.
                currentTbl.Table.Columns(3).Width = aShape.Width - currentTbl.Table.Columns(1).Width - currentTbl.Table.Columns(2).Width

                ' This advances by a full page even after a shorter last page. That is enough to
                ' end the loop, because the count is then reached or passed.
                insertedRow = insertedRow + maxRowsPerPage
                pointFont.Dispose()

            End While

            ' The guide slide is removed even when the list is empty. In that case no table slide
            ' replaces it.
            guideSlide.Delete()

        End Sub

        ''' <summary>
        ''' This method will create a chart image and pass the image to the overloaded method of adding image.
        ''' </summary>
        ''' <param name="chartId">The id of the chart data</param>
        ''' <param name="chartGroupId">of the chart</param>
        ''' <param name="chartLegendId"></param>
        ''' <param name="legendSize"></param>
        ''' <param name="width">width of the image</param>
        ''' <param name="height">height of the image</param>
        ''' <param name="left">left inset</param>
        ''' <param name="top">top inset</param>
        Public Sub addChart(ByVal chartId As String, _
                            ByVal chartGroupId As String, _
                            ByVal chartLegendId As String, _
                            ByVal legendSize As ReportingConstants.ChartLegendSize, _
                            ByVal width As Integer, _
                            ByVal height As Integer, _
                            ByVal left As Integer, _
                            ByVal top As Integer)


            Dim chartSizes As String() = New String() {}
            ' The temporary image is deleted at the end of this method.
            Dim imagePath As String = System.IO.Path.GetTempFileName()
            chartSizes = generateChart(chartId, chartGroupId, imagePath, False, Imaging.ImageFormat.Wmf)

            'Set some defaults
            If width = 0 Then
                If height = 0 Then
                    ' These defaults apply when neither size is given. A single given size is
                    ' completed from the chart's ratio. Example: width 400 and an 800×600 chart
                    ' give height 300.
                    width = 320
                    height = 240
                Else
                    width = CInt(height / CInt(chartSizes(1)) * CInt(chartSizes(0)))
                End If
            Else
                If height = 0 Then
                    height = CInt(width / CInt(chartSizes(0)) * CInt(chartSizes(1)))
                End If
            End If

            If left = 0 Then
                left = 30
            End If

            If top = 0 Then
                top = 120
            End If

            addImageToPowerPoint(imagePath, width, height, left, top)

            If ShowLegendForCharts = True Then
                If Not (chartLegendId.Equals("StandardSliderLegend") AndAlso (chartGroupId.StartsWith("CLC") Or chartGroupId.Equals("FQD.CLC") Or chartGroupId.StartsWith("ML"))) Then
                    Try
                        Dim legendWidth As Integer = 140
                        Dim legendHeight As Integer = 70
                        ' The legend sits 30 pt right of the chart. Example: left 30 and width 320
                        ' put it at 380.
                        Dim legendLeft As Integer = left + width + 30

                        Select Case legendSize
                            Case ReportingConstants.ChartLegendSize.Normal, _
                                    ReportingConstants.ChartLegendSize.FiveInARow
                                ' keep the default values
                            Case ReportingConstants.ChartLegendSize.NormalLargeText, _
                                    ReportingConstants.ChartLegendSize.FiveInARowLargeText, _
                                    ReportingConstants.ChartLegendSize.TwoRows
                                legendWidth = 200
                                legendHeight = 60
                                ' Large-text legends are wider, so they start 30 pt closer to the
                                ' chart, for example at 350 instead of 380.
                                legendLeft = legendLeft - 30
                        End Select

                        addImageToPowerPoint(GlobalControlsHolder.ChartLegends(chartLegendId), legendWidth, legendHeight, legendLeft, top + 10)

                    Catch ex As Exception
                        Logger.log(Me).Debug("Adding the legend for Charting does not work")

                    End Try

                End If
            End If

            Try
                File.Delete(imagePath)
            Catch ex As Exception
                ' don't bother with more errorhandling here...
            End Try


        End Sub


        ''' <summary>
        ''' </summary>
        ''' <param name="text"></param>
        ''' <remarks></remarks>
        Public Sub addText(ByVal text As String)
            ' Empty or Nothing text adds nothing and leaves the blank-line flag unchanged.
            If (Not String.IsNullOrEmpty(text)) Then
                Dim newColumnIndex As Integer
                Dim newRowEntry As New PowerPointReportRowEntry

                ' if no RowToWrite is given, then no column has been determined in advance
                ' consequently, a new row is added to the PowerpointReportRowToWrite and the column 1 is used
                If IsNothing(RowToWrite) Then
                    RowToWrite = New PowerPointReportRowToWrite
                End If

                ' Keys run 1, 2, 3… in the order the elements were added. writeRow writes them in
                ' that order.
                newColumnIndex = RowToWrite.RowElements.Count + 1
                ' The trailing space separates this value from the next element of the same row
                ' when both are appended to one shape.
                newRowEntry.Value = text + " "
                newRowEntry.IsUserField = False
                newRowEntry.FieldType = "Text"

                RowToWrite.RowElements.Add(newColumnIndex, newRowEntry)
                RPPALineIsABlankNewLine = False

            End If

        End Sub

        ''' <summary>
        ''' </summary>
        ''' <param name="text"></param>
        ''' <remarks></remarks>
        Public Sub addUserText(ByVal text As String)
            If (Not String.IsNullOrEmpty(text)) Then
                Dim newColumnIndex As Integer
                Dim newRowEntry As New PowerPointReportRowEntry

                ' if no RowToWrite is given, then no column has been determined in advance
                ' consequently, a new row is added to the PowerpointReportRowToWrite and the column 1 is used
                If IsNothing(RowToWrite) Then
                    RowToWrite = New PowerPointReportRowToWrite
                End If

                newColumnIndex = RowToWrite.RowElements.Count + 1
                newRowEntry.Value = text + " "
                newRowEntry.IsUserField = True
                newRowEntry.FieldType = "Text"

                RowToWrite.RowElements.Add(newColumnIndex, newRowEntry)
                RPPALineIsABlankNewLine = False

            End If

        End Sub

        ''' <summary>
        ''' </summary>
        ''' <param name="rtfString"></param>
        ''' <remarks></remarks>
        Public Sub addRTF(ByVal rtfString As String)
            ' Empty RTF is ignored and, like addText, leaves the blank-line flag unchanged.
            If (Not String.IsNullOrEmpty(rtfString)) Then
                Dim newColumnIndex As Integer
                Dim newRowEntry As PowerPointReportRowEntry

                ' change text into rich text box 
                Dim richtextBox As New RichTextBox

                richtextBox.Rtf = rtfString

                ' adapt number of lines (to know when to change page)
                For lineNumber As Integer = 0 To richtextBox.Lines.Length - 1
                    ' Each RTF line counts toward the GQ slide limit before the row is written.
                    ' Example: a 3-line field adds 3.
                    RPPACurrentGQRowCounter = RPPACurrentGQRowCounter + 1
                Next

                richtextBox.Dispose()

                newRowEntry = New PowerPointReportRowEntry

                ' if no RowToWrite is given, then no column has been determined in advance
                ' consequently, a new row is added to the PowerpointReportRowToWrite and the column 1 is used
                If IsNothing(RowToWrite) Then
                    RowToWrite = New PowerPointReportRowToWrite
                End If

                newColumnIndex = RowToWrite.RowElements.Count + 1
                ' The control's Rtf is stored, not rtfString as passed.
                newRowEntry.Value = richtextBox.Rtf + " "
                newRowEntry.IsUserField = True
                newRowEntry.FieldType = "RTF"

                RowToWrite.RowElements.Add(newColumnIndex, newRowEntry)
                RPPALineIsABlankNewLine = False
            End If
        End Sub


        ''' <summary>
        ''' </summary>
        ''' <param name="userValue"></param>
        ''' <remarks></remarks>
        Public Sub addComboBox(ByVal userValue As String)

            If (Not String.IsNullOrEmpty(userValue)) Then
                Dim newColumnIndex As Integer
                Dim newRowEntry As New PowerPointReportRowEntry

                ' if no RowToWrite is given, then no column has been determined in advance
                ' consequently, a new row is added to the PowerpointReportRowToWrite and the column 1 is used
                If IsNothing(RowToWrite) Then
                    RowToWrite = New PowerPointReportRowToWrite
                End If

                newColumnIndex = RowToWrite.RowElements.Count + 1
                newRowEntry.Value = userValue + " "
                newRowEntry.IsUserField = True
                newRowEntry.FieldType = "ComboBox"

                RowToWrite.RowElements.Add(newColumnIndex, newRowEntry)
                RPPALineIsABlankNewLine = False

            End If
        End Sub

        ''' <summary>
        ''' </summary>
        ''' <param name="userValue"></param>
        ''' <remarks></remarks>
        Public Sub addCheckBox(ByVal userValue As String)

            Dim newColumnIndex As Integer
            Dim newRowEntry As New PowerPointReportRowEntry

            ' if no RowToWrite is given, then no column has been determined in advance
            ' consequently, a new row is added to the PowerpointReportRowToWrite and the column 1 is used
            If IsNothing(RowToWrite) Then
                RowToWrite = New PowerPointReportRowToWrite
            End If

            newColumnIndex = RowToWrite.RowElements.Count + 1
            ' The value is not padded with a space, unlike text entries, because writeRow compares
            ' it with "1" exactly.
            newRowEntry.Value = userValue
            newRowEntry.IsUserField = True
            newRowEntry.FieldType = "CheckBox"

            'set indentation level to 2 for options and checkboxex
            RowToWrite.ContainsCheckBoxOrOption = True
            ' This does not clear the blank-line flag. A row holding only checkboxes or options is
            ' therefore not written by addNewLine on its own, only by the next writeRow.
            RowToWrite.IndentationLevel = 2

            RowToWrite.RowElements.Add(newColumnIndex, newRowEntry)

        End Sub

        ''' <summary>
        ''' 
        ''' </summary>
        ''' <param name="userValue"></param>
        ''' <remarks></remarks>
        Public Sub addOption(ByVal userValue As String)

            Dim newColumnIndex As Integer
            Dim newRowEntry As New PowerPointReportRowEntry

            ' if no RowToWrite is given, then no column has been determined in advance
            ' consequently, a new row is added to the PowerpointReportRowToWrite and the column 1 is used
            If IsNothing(RowToWrite) Then
                RowToWrite = New PowerPointReportRowToWrite
            End If

            newColumnIndex = RowToWrite.RowElements.Count + 1
            newRowEntry.Value = userValue
            newRowEntry.IsUserField = True
            newRowEntry.FieldType = "Option"

            'set indentation level to 2 for options and checkboxex
            RowToWrite.ContainsCheckBoxOrOption = True
            RowToWrite.IndentationLevel = 2

            RowToWrite.RowElements.Add(newColumnIndex, newRowEntry)
        End Sub


        ''' <summary>
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub addNewLine(ByVal forGQ As Boolean)

            ' Nothing happens while the last line is already blank. This stops consecutive empty
            ' lines in GQ mode.
            If Not RPPALineIsABlankNewLine Then
                ' A row that cannot be displayed is dropped without a line break. An absent row
                ' still produces a line break.
                If IsNothing(RowToWrite) OrElse RowToWrite.CanBeDisplayed Then
                    writeRow()
                    ' The line break goes to the shape named by CurrentIdentifierInfo, after the
                    ' row's own text.
                    addTextToPowerPoint(Environment.NewLine, False, 0)

                    If forGQ = True Then

                        ' The counter starts at 1 and grows by one per written line, plus one per
                        ' RTF line. Example: with no RTF, the 13th call finds 13 > 12 and starts a
                        ' continuation slide after that line is written.
                        If RPPACurrentGQRowCounter > MAXIMUM_LINE_NUMBER Then ' in Powerpoint we can display less questions on one slide than in Word
                            ' a new slide is added to powerpoint and the row counter is reset
                            RPPACustomGQSlideNum = RPPACustomGQSlideNum + 1
                            newSlideForGQ()
                        Else
                            ' The counter grows only while the slide has room. Otherwise
                            ' newSlideForGQ resets it.
                            RPPACurrentGQRowCounter = RPPACurrentGQRowCounter + 1
                        End If

                        ' RPPALineIsABlankNewLine is set to True so that not several blank lines can be created in a row
                        RPPALineIsABlankNewLine = True
                    End If

                Else
                    ' A non-displayable row is replaced by an empty one and no line break is
                    ' added.
                    RowToWrite = New PowerPointReportRowToWrite
                End If
            End If

        End Sub

        ''' <summary>
        ''' These flags are set by callers and read in writeRow. The two heading flags last for one
        ''' written row.
        ''' </summary>
        Public pGeneratingGeneralQuestions As Boolean = False
        Public pNewGQ As Boolean = True
        Public pCurrentIsHeading As Boolean = False
        Public pCurrentIsHeadingOne As Boolean = False
        Public pAnyHeadingInGQ As Boolean = False



        ''' <summary>
        ''' Sends current row to the writeRow method in the Reporting.PowerPoint class
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub writeRow()
            ' if the GQ row is not empty and can be displayed
            If Not IsNothing(RowToWrite) AndAlso (RowToWrite.RowElements.Count > 0) AndAlso RowToWrite.CanBeDisplayed Then

                'If question is not a heading increase the indentation level to 1 if the previous row was a heading
                If pGeneratingGeneralQuestions And pAnyHeadingInGQ And Not pCurrentIsHeading And Not pCurrentIsHeadingOne Then
                    ' Rows after a heading in a GQ section are indented one more level. Only
                    ' heading rows keep their own level.
                    RowToWrite.IndentationLevel += 1
                End If
                'If question is heading, indentation level should be set to 0
                If pCurrentIsHeading Then
                    ' The heading flags are cleared only when a row is actually written. A row
                    ' that is not displayable leaves them set for the next row.
                    pCurrentIsHeading = False
                End If

                'If question is heading one, indentation level should be set to 0
                If pCurrentIsHeadingOne Then
                    pCurrentIsHeadingOne = False
                End If

                ' for each row element 
                For Each rowEntry As PowerPointReportRowEntry In RowToWrite.RowElements.Values()

                    If Not rowEntry.IsUserField Then
                        ' The rowEntry is not a user defined value 
                        ' in this case, there should not be a line break in words, meaning that the caracters are separated with a dash "-" instead
                        ' to achieve this, we have to let the rows not autofit in word
                        If RowToWrite.ContainsCheckBoxOrOption Then
                            addTextToPowerPoint(rowEntry.Value, True, RowToWrite.IndentationLevel)
                        Else
                            addTextToPowerPoint(rowEntry.Value, False, RowToWrite.IndentationLevel)
                        End If
                    Else 'user field
                        'checkbox or option: the indentation level is increased by one
                        If (rowEntry.FieldType.Equals("CheckBox") Or rowEntry.FieldType.Equals("Option")) Then

                            ' if the question contains checkboxes or options, then do not bold the text, otherwise bold it
                            If rowEntry.FieldType.Equals("CheckBox") Then
                                ' A checkbox or option is marked only when its value is exactly
                                ' "1". Any other value, including Nothing, prints an empty box.
                                If "1" = rowEntry.Value Then
                                    addTextToPowerPoint("[X]  ", True, RowToWrite.IndentationLevel)
                                Else
                                    addTextToPowerPoint("[  ]  ", True, RowToWrite.IndentationLevel)
                                End If
                            End If

                            If rowEntry.FieldType.Equals("Option") Then
                                If "1" = rowEntry.Value Then
                                    addTextToPowerPoint("(X)  ", True, RowToWrite.IndentationLevel)
                                Else
                                    addTextToPowerPoint("( )  ", True, RowToWrite.IndentationLevel)
                                End If
                            End If

                        ElseIf rowEntry.FieldType.Equals("RTF") Then
                            ' The rowEntry is a user defined value which contains RTF text
                            ' if the value is the only thing contained in the current GQ row, it should be indented
                            Dim localIndentationLevel As Integer = RowToWrite.IndentationLevel
                            ' An RTF field that is the only element of its row is indented one
                            ' level deeper than the row.
                            If RowToWrite.RowElements.Count = 1 Then
                                localIndentationLevel += 1
                            End If


                            ' change text into rich text box
                            Dim richtextBox As New RichTextBox

                            richtextBox.Rtf = rowEntry.Value

                            ' the letter by letter comparison for rtf for powerpoint is needed in order to get the line break in the field 
                            ' this is done to adapt to the "autofit" presence in the input fields in word
                            Dim lines As String = ""
                            Dim positionIndex As Integer = 0

                            ' Treat the bullets items
                            For lineNumber As Integer = 0 To richtextBox.Lines.Length - 1
                                Dim currentString As String = richtextBox.Lines(lineNumber)
                                ' An empty line selects nothing; Mono refuses the negative length that .NET takes.
                                richtextBox.Select(richtextBox.Text.IndexOf(currentString, positionIndex), Math.Max(0, currentString.Length - 1))
                                positionIndex = positionIndex + currentString.Length
                                Dim selection As String = richtextBox.SelectedText
                                If Not (String.IsNullOrEmpty(currentString)) Then

                                    If richtextBox.SelectionBullet Then

                                    End If

                                    ' Lines are joined with CR, which PowerPoint treats as a
                                    ' paragraph break. Empty lines are left out.
                                    lines = lines + currentString + Chr(13)
                                End If

                            Next
                            'if last line is empty 
                            If lines.EndsWith(Chr(13)) Then
                                ' The final CR is removed so no empty paragraph follows the field.
                                lines = lines.Substring(0, lines.Length - 1)
                            End If

                            richtextBox.Dispose()

                            ' We have the line, we can now insert it with the specified indentation level
                            addTextToPowerPoint(lines, True, localIndentationLevel)

                        Else

                            'this question is not an option or checkbox, it is only user input  
                            If RowToWrite.RowElements.Count = 1 Then
                                ' if the value is the only thing contained in the current GQ row
                                ' and it's not a heading, it should be indented
                                addTextToPowerPoint(rowEntry.Value, True, RowToWrite.IndentationLevel + 1)
                            Else
                                addTextToPowerPoint(rowEntry.Value, True, RowToWrite.IndentationLevel)
                            End If
                        End If
                    End If
                Next
            End If

            ' Reset new Row to Write
            RowToWrite = New PowerPointReportRowToWrite

        End Sub


        ''' <summary>
        ''' Identifies by the CurrentSlideName and SlideName the Shape in the powerpoint 
        ''' and replaces the Identifier by the given text
        ''' </summary>
        ''' <param name="textToWrite"></param>
        ''' <remarks>
        ''' </remarks>
        Private Sub addTextToPowerPoint(ByVal textToWrite As String, ByVal isUserField As Boolean, ByVal indentationLevel As Integer)

            ' The objects slide and Shape store the current Powerpoint slide and Shape
            ' get slide from current slide name
            Dim aSlide As Slide = powerPointPresentation.Slides.Item(CurrentIdentifierInfo.SliderName)

            ' get shape from current shape name
            Dim aShape As Shape = aSlide.Shapes.Item(CurrentIdentifierInfo.ShapeName)

            If Not String.IsNullOrEmpty(CurrentIdentifierInfo.RawIdentifier) Then
                ' With a marker, the text replaces the marker if it is still present and is
                ' appended otherwise. Neither path sets indentation or italics.
                If (aShape.TextFrame.TextRange.Text.IndexOf(CurrentIdentifierInfo.RawIdentifier) > -1) Then
                    aShape.TextFrame.TextRange.Replace(CurrentIdentifierInfo.RawIdentifier, textToWrite)
                Else
                    aShape.TextFrame.TextRange.InsertAfter(textToWrite)
                End If
            Else ' comments and chartsAnnotation that don't replace a specific identifier
                ' InsertAfter returns just the inserted range, so the indent and italic settings
                ' below touch only the new text.
                Dim currentTextRange As TextRange = aShape.TextFrame.TextRange.InsertAfter(textToWrite)

                ' Level 0 leaves the paragraph's existing indent unchanged.
                If indentationLevel > 0 Then
                    currentTextRange.IndentLevel = indentationLevel
                End If

                ' User-entered values are shown in italics, and template text in upright type.
                If isUserField Then
                    currentTextRange.Font.Italic = MsoTriState.msoTrue
                Else
                    currentTextRange.Font.Italic = MsoTriState.msoFalse
                End If

            End If
        End Sub



        ''' <summary>
        ''' Adds the given image to the slide with imageIdentifier.SliderName ( mostly "ProjectName") found in powerpoint
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <param name="imagePath"></param>
        ''' <param name="height"></param>
        ''' <param name="left"></param>
        ''' <param name="top"></param>
        ''' <param name="width"></param>
        Private Sub addImageToPowerPoint(ByVal imagePath As String, _
                                         ByVal width As Integer, _
                                            ByVal height As Integer, _
                                            ByVal left As Integer, _
                                            ByVal top As Integer)

            Dim aSlide As Slide = powerPointPresentation.Slides.Item(CurrentIdentifierInfo.SliderName)


            Dim aShape As Shape = aSlide.Shapes.Item(CurrentIdentifierInfo.ShapeName)

            ' When the marker is found, its text is cleared so it does not show beside the
            ' picture.
            If Not IsNothing(CurrentIdentifierInfo.RawIdentifier) Then
                Dim aTextRange As TextRange = aShape.TextFrame.TextRange.Find(CurrentIdentifierInfo.RawIdentifier)
                Try
                    ' A marker that cannot be found or cleared is only logged, and the picture is
                    ' still added.
                    If Not IsNothing(aTextRange) Then
                        'remove the identifier's text from the placeholder
                        aTextRange.Text = ""
                    Else
                        Logger.log(Me).Debug("Text range for the powerpoint is nothing")
                    End If
                Catch ex As Exception
                    Logger.log(Me).Debug("Exception for the powerpoint at removing text at identifier range")
                End Try
            End If
            ' The picture is embedded rather than linked. The temporary image file can therefore
            ' be deleted once this returns. It is placed by slide coordinates; the named shape is
            ' used only to clear the marker.
            aSlide.Shapes.AddPicture(imagePath, MsoTriState.msoFalse, MsoTriState.msoTrue, left, top, width, height)

        End Sub

        ''' <summary>
        ''' This Method is used to Add a new Slide when a new general quesitons section is reached
        ''' Or for multiple slides for general questions
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub newSlideForGQ()

            ' The GQ slide is always appended at the end with a title-and-text layout. Shape 1 is
            ' the title and shape 2 the body.
            Dim aSlide As Slide = powerPointPresentation.Slides.Add(powerPointPresentation.Slides.Count + 1, PpSlideLayout.ppLayoutText)

            Dim aShape As Shape
            aShape = aSlide.Shapes.Item(1)

            ' Title has to have slide number after all if there is more than one slide for the gq 
            If RPPACustomGQSlideNum > 1 Then
                ' From the second slide of a section on, the title reads "Name (2)", "Name (3)"
                ' and so on.
                aShape.TextFrame.TextRange.Text = CurrentGQName & " (" & RPPACustomGQSlideNum & ")"
            Else
                aShape.TextFrame.TextRange.Text = CurrentGQName
            End If

            ' An empty RawIdentifier makes all later GQ text append to the body shape, with indent
            ' and italics applied.
            CurrentIdentifierInfo = New PowerPointIdentifierInfo(aSlide.Name, aSlide.Shapes.Item(2).Name, "", "")


            ' The new slide starts counting its lines from 1.
            RPPACurrentGQRowCounter = 1

        End Sub


        ''' <summary>
        ''' A copy of a slide from the template to the new powerpoint is created and refered by the pTopicSlide pointer
        ''' only used in ProjectNameLogo, ProjectPlan, and Methodology
        ''' </summary>
        ''' <param name="templateSlide"></param>
        ''' <remarks></remarks>
        Private Sub copySlide(ByRef templateSlide As Slide)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' 
            ' create new slide from template
            ' This solution was taken from Microsoft Knowledge Base:
            'http://support.microsoft.com/kb/306717
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' 

            ' Duplicate the slide
            Dim newSlides As SlideRange = templateSlide.Duplicate()


            ' Slide to copy is located on position 1, becauase just one slides copied
            Dim newSlide As Slide = newSlides(1)


            ' MoveTo the end of presentaiton 
            ' I do that, because if I (in this way) create more than one slide for GQ,
            ' the order on the slides is wrong.
            newSlide.MoveTo(powerPointPresentation.Slides.Count)

            ' Duplicate places the copy right after the original, and MoveTo sends it to the end.
            ' The caller's variable now refers to the copy.
            templateSlide = newSlide
        End Sub

#Region "actions for deleting slides"

        Public Sub deleteCurrentSlide()
            ' An unknown slide name throws here, because no Try surrounds the lookup.
            Dim aSlide As Slide = powerPointPresentation.Slides.Item(CurrentIdentifierInfo.SliderName)
            aSlide.Delete()
        End Sub

        Public Sub deleteSlide(ByVal slideName As String)
            ' The lookup sits outside the Try, so an unknown name still throws. Only a failing
            ' Delete is logged.
            Dim aSlide As Slide = powerPointPresentation.Slides.Item(slideName)
            Try
                aSlide.Delete()
            Catch ex As Exception
                Logger.log(Me).Debug("Could not delete the slide with given slide name: " + slideName)
            End Try
        End Sub

#End Region

        Public Sub addGenericSlide(ByVal slideName As String)
            Dim copiedSlide As Slide = powerPointPresentation.Slides.Item(slideName)
            ' copySlide replaces copiedSlide with the new copy, so the next line scans the copy.
            copySlide(copiedSlide)
            ' Markers are registered under the copy's slide name. The template slide itself stays
            ' in the presentation.
            addIdentifiersToIdentifierList(copiedSlide)
        End Sub

        '
        'closeWithoutSaving
        '
        Public Sub closeWithoutSaving()

            ' close the presentation
            Try
                ' Failures are logged only, so closing continues on to the application.
                powerPointPresentation.Close()
                powerPointPresentation.Dispose()
            Catch ex As Exception
                Logger.log(Me).Debug("could not close the presentation")
            End Try


            ' This is cleared even if Close failed, so later calls that use the presentation will
            ' fail.
            powerPointPresentation = Nothing


            ' close application
            Try
                ' PowerPoint is kept running while other presentations are still open in this
                ' instance.
                If (powerPointApplication.Presentations.Count <= 0) Then
                    powerPointApplication.Quit()
                    powerPointApplication.Dispose()
                End If
            Catch ex As Exception
                Logger.log(Me).Debug("could not close the application")
            End Try

        End Sub

        '
        'save and close presentation and application
        '
        Public Sub SaveAndClose()
            ' save files
            SaveFile()

            'close
            Dispose()
        End Sub

        Private Sub SaveFile()
            Try
                ' Save errors are shown to the user and not rethrown. SaveAndClose then still
                ' disposes, closing the presentation unsaved.
                powerPointPresentation.SaveAs(SaveFilePath)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End Sub

        Private Function isNewLine(ByVal stringToCheck As String) As Boolean
            ' True for a full CRLF, a lone CR or a lone LF. Longer strings that contain them
            ' return False.
            If stringToCheck = System.Environment.NewLine Or _
                stringToCheck = vbCr Or _
                stringToCheck = vbLf Then
                Return True
            Else
                Return False
            End If
        End Function

    End Class

End Namespace
