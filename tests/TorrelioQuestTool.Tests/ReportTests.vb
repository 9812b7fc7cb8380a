Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml
Imports C1.Win.C1FlexGrid
Imports Torrelio.Activation
Imports Torrelio.QuestTool
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Reporting
Imports Torrelio.QuestTool.SupportingControls

''' <summary>
''' Step 4 (reports): each report written from the demo assessment through ReportGui,
''' as the report tab's buttons call it, and the rules the reports rest on.
''' </summary>
<Collection("Program")>
Public Class ReportTests

    Private Shared ReadOnly Property W As MainWindow
        Get
            Return CType(ProgramFixture.Window, MainWindow)
        End Get
    End Property

    Private Shared ReadOnly Property Tool As IQuestToolOperator
        Get
            Return MainWindowModule.AssessmentTool
        End Get
    End Property

    ''' <summary>The program's title, which ReportToolTitle writes.</summary>
    Private Shared ReadOnly title As String = GetType(MainWindow).Assembly.GetCustomAttribute(Of AssemblyTitleAttribute)().Title

    Private Shared Function standardTemplate(folder As String, file As String) As String
        Return PathConstants.Instance.ResourcePath & folder & Path.DirectorySeparatorChar & file
    End Function

    Private Shared Function newFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "reports-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>The demo assessment on the report step, with the report licences (a test's own call).</summary>
    Private Shared Sub openDemoOnReportStep()
        ActivationFeatures.FeatureGenerateWordReport = True
        ActivationFeatures.FeatureGeneratePowerPointReport = True
        ActivationFeatures.FeatureGenerateHTMLReport = True
        ProgramFixture.Run(Sub()
                               MainWindowModule.FileHandling.openDemoFile()
                               W.ribbonMain.SelectedTab = W.ribbonTabStep1
                               W.ribbonMain.SelectedTab = W.ribbonTabStep4
                           End Sub)
    End Sub

    ''' <summary>Shows a template tab, lists its templates and selects one as a click on its row does.</summary>
    Private Shared Sub chooseTemplate(page As TabPage, grid As C1FlexGrid, templateEnd As String)
        ProgramFixture.Run(Sub()
                               W.ReportsContent.TabReportTemplates.SelectedTab = page
                               MainWindowModule.FlexGridGui.fillFlexGridReportWithTemplates(grid)
                               grid.Row = rowOf(grid, templateEnd)
                               MainWindowModule.FlexGridGui.flexGridReportClicked(grid)
                           End Sub)
    End Sub

    Private Shared Function rowOf(grid As C1FlexGrid, templateEnd As String) As Integer
        For r As Integer = 0 To grid.Rows.Count - 1
            If Not grid.Rows(r).IsNode AndAlso CStr(grid.Item(r, "templatePath")).EndsWith(templateEnd) Then Return r
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Runs a step that asks for a file: the file dialog gets the file name and Save, every other
    ''' dialog OK. The fixture's own answering rests meanwhile, so that the name is in before Save
    ''' is pressed. Returns the type and text of the other dialogs.
    ''' </summary>
    Private Shared Function runSavingTo(fileName As String, action As Action) As List(Of String)
        Dim closer = CType(GetType(ProgramFixture).GetField("_closer", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Threading.Timer)
        Dim seen As New List(Of String)
        closer.Change(Timeout.Infinite, Timeout.Infinite)
        Dim answering As New Threading.Timer(Sub(s) answerDialog(fileName, seen), Nothing, 300, 150)
        Try
            ProgramFixture.Run(action)
        Finally
            answering.Dispose()
            closer.Change(500, 300)
        End Try
        SyncLock seen
            Return New List(Of String)(seen)
        End SyncLock
    End Function

    Private Shared Sub answerDialog(fileName As String, seen As List(Of String))
        Dim dialog As Form = Nothing
        Try
            For Each f As Form In Application.OpenForms
                If f.Modal AndAlso f.Visible Then dialog = f
            Next
            If dialog Is Nothing Then Return
            dialog.BeginInvoke(New MethodInvoker(
                Sub()
                    If dialog.IsDisposed OrElse Not dialog.Visible Then Return
                    Dim controls As New List(Of Control)
                    collect(dialog, controls)
                    Dim nameBox = controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                    If nameBox IsNot Nothing Then
                        nameBox.Text = fileName
                        press(controls, "Save")
                    Else
                        Dim text As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        SyncLock seen
                            seen.Add(dialog.GetType().Name & " " & If(text Is Nothing, dialog.Text, CStr(text.GetValue(dialog))))
                        End SyncLock
                        press(controls, "OK")
                    End If
                End Sub))
        Catch ex As InvalidOperationException
        End Try
    End Sub

    Private Shared Sub collect(parent As Control, controls As List(Of Control))
        For Each c As Control In parent.Controls
            controls.Add(c)
            collect(c, controls)
        Next
    End Sub

    Private Shared Sub press(controls As List(Of Control), text As String)
        Dim button = controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Visible AndAlso b.Text.Replace("&", "") = text)
        If button IsNot Nothing Then button.PerformClick()
    End Sub

    ''' <summary>The paragraphs and pictures of a Word report as text, a picture as [source].</summary>
    Private Shared Function paragraphs(document As String) As List(Of String)
        Dim xml As New XmlDocument()
        xml.Load(document)
        Return xml.SelectNodes("//body/p").Cast(Of XmlElement)().Select(
            Function(p) String.Concat(p.ChildNodes.Cast(Of XmlNode)().Select(Function(n) If(n.Name = "picture", "[" & CType(n, XmlElement).GetAttribute("source") & "]", n.InnerText)))).ToList()
    End Function

    Private Shared Function userValue(processId As String, key As String) As String
        Return Tool.Assessment.UserData.UserDataListProcesses.Item(processId).ProcessUserValues.Item(key).TextValue
    End Function

    ''' <summary>The plain text of a note as the demo assessment stores it (RTF).</summary>
    Private Shared Function note(processId As String, key As String) As String
        Return ProgramFixture.Run(Function()
                                      Using box As New RichTextBox()
                                          box.Rtf = userValue(processId, key)
                                          Return box.Text.Trim()
                                      End Using
                                  End Function)
    End Function

    <Fact>
    Public Sub WordReportHoldsTheProcessesRatingsAndNotesOfTheAssessment()
        Try
            ' the demo version refuses the Word report
            Assert.Contains(ProgramFixture.DialogsDuring(Sub() MainWindowModule.ReportGui.generateWordReport()), Function(d) d.Contains(Torrelio.QuestTool.My.Resources.Resources.demoNotificationText))
            openDemoOnReportStep()
            chooseTemplate(W.ReportsContent.TabReportWordTemplates, W.ReportsContent.FlexGridReportWordTemplateList, standardTemplate("English_GB", "WordReport.dot"))
            Dim report = Path.Combine(newFolder(), "report.doc")
            runSavingTo(report, Sub() W.ReportsContent.btnReportGenerateWordReport.PerformClick())

            Dim text = paragraphs(report)
            Dim all = File.ReadAllText(report)
            Assert.DoesNotContain("{&lt;", all)
            ' each process through the generic part template, its practices with their rating pictures and its notes
            Assert.Contains("REQ.1 Requirements Elicitation", text)
            Assert.Contains("MGT.1 Project Management", text)
            Dim rating = Path.GetFileName(GlobalControlsHolder.TemporaryRatingFields("ratingField" & userValue("SQ.X.P001", "RatingBPs;SQ.X.P001.BP01")))
            Assert.Contains(text, Function(p) p.StartsWith("REQ.1.BP1 Obtain stakeholder expectations") AndAlso p.Contains("[" & rating & "]"))
            Assert.Contains(note("SQ.X.P001", "NoteStrengths;SQ.X.P001"), text)
            ' general questions, charts, the document list and the tool title in the header
            Assert.Contains(text, Function(p) p.Contains("Example Corporation"))
            Assert.Contains("Process attributes of all processes", text)
            Assert.Contains(Torrelio.QuestTool.My.Resources.Resources.documentList, text)
            Dim xml As New XmlDocument()
            xml.Load(report)
            Assert.Equal(title, xml.SelectSingleNode("//primaryHeader").InnerText.Trim())
        Finally
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub PowerPointReportHoldsTheProcessesAnswersAndNotesOfTheAssessment()
        Try
            openDemoOnReportStep()
            chooseTemplate(W.ReportsContent.TabReportPowerPointTemplates, W.ReportsContent.FlexGridReportPowerPointTemplateList, standardTemplate("English_GB", "PowerPointReport.pot"))
            Dim report = Path.Combine(newFolder(), "report.ppt")
            runSavingTo(report, Sub() W.ReportsContent.btnReportGeneratePowerPointReport.PerformClick())

            Dim xml As New XmlDocument()
            xml.Load(report)
            Dim slides = xml.SelectNodes("//slide").Cast(Of XmlElement)().ToList()
            Dim titles = slides.Select(Function(s) s.SelectSingleNode("*[1]").InnerText.Trim()).ToList()
            Assert.DoesNotContain("{<", xml.DocumentElement.InnerText)
            ' title slide, a slide per general question, per chart and per process (the generic slide, copied)
            Assert.Equal(title, titles(0))
            Assert.Contains("GQ 2 Organisational unit", titles)
            Assert.Contains("Process attributes of all processes", titles)
            Dim processSlide = slides.Single(Function(s) s.SelectSingleNode("*[1]").InnerText.Contains("Requirements Elicitation") AndAlso s.GetAttribute("layout") = "ppLayoutText" AndAlso s.SelectSingleNode("*[1]").InnerText.StartsWith("REQ.1"))
            Assert.Contains(note("SQ.X.P001", "NoteStrengths;SQ.X.P001"), processSlide.InnerText)
            Assert.Contains("Example Corporation", xml.DocumentElement.InnerText)
            Assert.Equal(4, titles.Where(Function(t) t.StartsWith("Process: ")).Count())
            Assert.DoesNotContain("Process", slides.Select(Function(s) s.GetAttribute("name")))
        Finally
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub HtmlReportWritesIndexStyleChartsAndTheProcessPages()
        Try
            openDemoOnReportStep()
            ProgramFixture.Run(Sub() W.ReportsContent.TabReportTemplates.SelectedTab = W.ReportsContent.TabReportHTMLSettings)
            Dim folder = newFolder()
            runSavingTo(Path.Combine(folder, "index.html"), Sub() W.ReportsContent.btnReportGenerateHTMLReport.PerformClick())

            Dim pages = Path.Combine(folder, "index_files")
            Assert.Contains("REQ_1_Requirements_Elicitation.html", File.ReadAllText(Path.Combine(folder, "index.html")))
            Assert.True(File.Exists(Path.Combine(pages, "style.css")))
            Assert.True(File.Exists(Path.Combine(pages, "Charts", "chart_PAC.ALL.png")))
            Dim page = File.ReadAllText(Path.Combine(pages, "REQ_1_Requirements_Elicitation.html"))
            Dim rating = userValue("SQ.X.P001", "RatingBPs;SQ.X.P001.BP01")
            Assert.Contains("Obtain stakeholder expectations &nbsp;<img src=""./Pics/ratingField" & rating & ".png"" alt=""" & Tool.getRatingAcronymForPractice(rating) & """/>", page)
            Assert.Contains(Net.WebUtility.HtmlEncode(note("SQ.X.P001", "NoteStrengths;SQ.X.P001")).Replace(".", "&#46;"), page)
        Finally
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub ExcelReportFillsTheTemplateCellsFromTheAssessment()
        Try
            openDemoOnReportStep()
            chooseTemplate(W.ReportsContent.TabReportExcelTemplates, W.ReportsContent.FlexGridReportExcelTemplateList, standardTemplate("English_GB", "ExcelReport.xls"))
            Dim report = Path.Combine(newFolder(), "report.xls")
            runSavingTo(report, Sub() W.ReportsContent.btnReportGenerateExcelReport.PerformClick())

            Dim xml As New XmlDocument()
            xml.Load(report)
            Dim cell = Function(sheet As Integer, row As Integer, column As Integer) xml.SelectSingleNode(String.Format("/workbook/worksheet[{0}]/cell[@row='{1}' and @column='{2}']", sheet, row, column)).InnerText
            Assert.Equal(title, cell(1, 1, 1))
            Assert.Equal("Process", cell(1, 3, 1))
            Assert.Equal("REQ.1", cell(1, 4, 1))
            Assert.Equal("Requirements Elicitation", cell(1, 4, 2))
            Assert.StartsWith("REQ.1.BP1  Obtain stakeholder expectations  " & Tool.getRatingAcronymForPractice(userValue("SQ.X.P001", "RatingBPs;SQ.X.P001.BP01")), cell(1, 4, 3))
            Assert.Equal(note("SQ.X.P001", "NoteStrengths;SQ.X.P001"), cell(1, 4, 4))
            Assert.Equal("Example Corporation", cell(2, 1, 2))
        Finally
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub CancelStopsTheRunningReportAndWritesNothing()
        Try
            openDemoOnReportStep()
            chooseTemplate(W.ReportsContent.TabReportWordTemplates, W.ReportsContent.FlexGridReportWordTemplateList, standardTemplate("English_GB", "WordReport.dot"))
            Dim report = Path.Combine(newFolder(), "cancelled.doc")
            Dim cancelled As Boolean = False
            runSavingTo(report, Sub()
                                    ' the cancel button, which covers the generate button while the report thread runs, is pressed at once
                                    Using watch As New Windows.Forms.Timer() With {.Interval = 5}
                                        AddHandler watch.Tick, Sub()
                                                                   Dim generator = Tool.ReportGenerator
                                                                   If Not cancelled AndAlso generator IsNot Nothing AndAlso generator.ReportThread IsNot Nothing AndAlso generator.ReportThread.IsAlive Then
                                                                       cancelled = True
                                                                       W.btnCancelReport.PerformClick()
                                                                   End If
                                                               End Sub
                                        watch.Start()
                                        W.ReportsContent.btnReportGenerateWordReport.PerformClick()
                                    End Using
                                End Sub)
            Assert.True(cancelled)
            Assert.False(File.Exists(report))
            Assert.False(W.btnCancelReport.Visible)
            Assert.True(W.ribbonMain.Enabled)
        Finally
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub ReportOptionsAreKeptAndLeaveNotesAndDetailsOutOfTheReport()
        Try
            openDemoOnReportStep()
            ProgramFixture.Run(Sub()
                                   W.ribbonToggleButtonReportsIncludeNotesInReport.Pressed = False
                                   ' the last description is the shortest: display level 1
                                   W.ribbonComboBoxReportsDescription.SelectedIndex = W.ribbonComboBoxReportsDescription.Items.Count - 1
                                   W.ribbonToggleButtonReportsSequenceOwn.Pressed = True
                                   W.ribbonToggleButtonReportsSequenceRefModel.Pressed = True
                                   W.ReportsContent.TabReportTemplates.SelectedTab = W.ReportsContent.TabReportHTMLSettings
                               End Sub)
            Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegistryName.Path)
                Assert.Equal("False", key.GetValue(RegistryName.KeyReportIncludeNotes))
                Assert.Equal("True", key.GetValue(RegistryName.KeyReportUseStandardSequence))
            End Using
            Dim folder = newFolder()
            runSavingTo(Path.Combine(folder, "index.html"), Sub() W.ReportsContent.btnReportGenerateHTMLReport.PerformClick())

            Dim page = File.ReadAllText(Path.Combine(folder, "index_files", "REQ_1_Requirements_Elicitation.html"))
            Assert.Contains("Obtain stakeholder expectations", page)
            Assert.DoesNotContain("class=""rtf""", page)
            ' the purpose text has display level 2
            Assert.DoesNotContain("The purpose is to gather", page)
        Finally
            ProgramFixture.Run(Sub()
                                   W.ribbonToggleButtonReportsIncludeNotesInReport.Pressed = True
                                   W.ribbonComboBoxReportsDescription.SelectedIndex = 0
                               End Sub)
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingATemplateShowsItsPreviewAndRefreshListsNewCustomTemplates()
        Dim before = PathConstants.Instance.CustomTemplatesPath
        Try
            openDemoOnReportStep()
            ActivationFeatures.FeatureReportCustomWordTemplates = True
            ' the licence shows the custom templates' refresh button
            ProgramFixture.Run(Sub() MainWindowModule.ReportGui.initializeReportContent())
            Dim custom = newFolder()
            Directory.CreateDirectory(Path.Combine(custom, "English_GB"))
            PathConstants.Instance.CustomTemplatesPath = custom & Path.DirectorySeparatorChar
            Dim grid = W.ReportsContent.FlexGridReportWordTemplateList
            chooseTemplate(W.ReportsContent.TabReportWordTemplates, grid, standardTemplate("English_GB", "WordReport.dot"))
            Assert.NotNull(W.ReportsContent.PicReportPreview.BackgroundImage)
            Assert.True(W.ReportsContent.btnReportGenerateWordReport.Enabled)
            ' a language row is a folder: no preview and nothing to generate
            ProgramFixture.Run(Sub()
                                   grid.Row = 0
                                   MainWindowModule.FlexGridGui.flexGridReportClicked(grid)
                               End Sub)
            Assert.Null(W.ReportsContent.PicReportPreview.BackgroundImage)
            Assert.False(W.ReportsContent.btnReportGenerateWordReport.Enabled)

            File.Copy(standardTemplate("English_GB", "WordReport.dot"), Path.Combine(custom, "English_GB", "Mine.dot"))
            Assert.Equal(-1, rowOf(grid, "Mine.dot"))
            ProgramFixture.Run(Sub() W.ReportsContent.btnRefreshWordTemplates.PerformClick())
            Assert.NotEqual(-1, rowOf(grid, "Mine.dot"))
        Finally
            PathConstants.Instance.CustomTemplatesPath = before
            ActivationFeatures.initFeatures()
            ProgramFixture.Run(Sub() MainWindowModule.ReportGui.initializeReportContent())
        End Try
    End Sub

    <Fact>
    Public Sub CopyingATemplatePutsANumberedCopyInTheCustomFolder()
        Dim before = PathConstants.Instance.CustomTemplatesPath
        Try
            openDemoOnReportStep()
            ActivationFeatures.FeatureReportCustomWordTemplates = True
            Dim custom = newFolder()
            PathConstants.Instance.CustomTemplatesPath = custom & Path.DirectorySeparatorChar
            Dim grid = W.ReportsContent.FlexGridReportWordTemplateList
            Dim template = standardTemplate("English_GB", "WordReport.dot")
            Dim copyItem = GetType(Contents.ReportsContent).GetMethod("copyItem", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' the context menu's Copy, twice on the standard template
            For i As Integer = 1 To 2
                chooseTemplate(W.ReportsContent.TabReportWordTemplates, grid, template)
                ProgramFixture.Run(Sub() copyItem.Invoke(W.ReportsContent, {New ExtendedToolStripMenuItem(grid), EventArgs.Empty}))
            Next
            Dim copies = Directory.GetFiles(Path.Combine(custom, "English_GB")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToList()
            Assert.Equal({"Assessment report (Word) - Kopie (2).dot", "Assessment report (Word) - Kopie.dot"}, copies)
            Assert.Equal(File.ReadAllText(template), File.ReadAllText(Path.Combine(custom, "English_GB", copies(1))))
            ' the copies are listed as custom templates
            Assert.NotEqual(-1, rowOf(grid, "Kopie (2).dot"))
        Finally
            PathConstants.Instance.CustomTemplatesPath = before
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub ExportedIdentifiersAreTheOnesTheReportsUnderstand()
        Try
            openDemoOnReportStep()
            Dim file = Path.Combine(newFolder(), "identifiers.txt")
            Dim dialogs = runSavingTo(file, Sub() MainWindowModule.ReportGui.getAllIdentifiers())
            Assert.Contains(dialogs, Function(d) d.Contains(file))

            Dim lines = IO.File.ReadAllLines(file).Select(Function(l) l.Trim()).ToList()
            Assert.Contains("P001.AnyPD.PD", lines)
            Assert.Contains("P001.BP01.RatingBPs", lines)
            Assert.Contains("GQOrganisation.GQ.GQORcompany", lines)
            Assert.Contains("CHART.PRC.SQ.X.P001 group=""PRC""", lines)
            Assert.Contains("RuleCheckResult", lines)
            ' every identifier listed for a process is one a template may use
            Dim invalid = ProgramFixture.Run(Function() lines.Where(Function(l) l.StartsWith("P00")).Where(Function(l) Not New ReportIdentifier(l, Tool).IsValid).ToList())
            Assert.Empty(invalid)
        Finally
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub IdentifiersNameTheirPartAndTakeParameters()
        Try
            openDemoOnReportStep()
            ProgramFixture.Run(
                Sub()
                    Dim idf = Function(text As String) New ReportIdentifier(text, Tool)
                    ' a layout area of a process; the user data id in front is optional
                    Dim layout = idf("P001.BP.PD")
                    Assert.True(layout.IsLayoutIdentifier)
                    Assert.Equal("SQ.X.P001", layout.ProcessId)
                    Assert.Equal("BP.PD", layout.Identifier)
                    Assert.True(idf("SQ.X.P001.PT.ProcessName").IsSpecificIdentifier)
                    ' a rating with its substitutes, general questions (also without the question's id)
                    Assert.True(idf("P001.BP01.RatingBPChar").IsSpecificIdentifier)
                    Assert.True(idf("GQOrganisation.GQ.GQORcompany").IsSpecificIdentifier)
                    Dim shortened = idf("GQORcompany")
                    Assert.True(shortened.IsSpecificIdentifier)
                    Assert.Equal("GQOrganisation.GQ", shortened.ProcessId)
                    Assert.True(idf("GQOrganisation.GQ").IsGeneralQuestion)
                    ' parameters: lower case, their quotes dropped
                    Dim all = idf("AllProcesses show=""Answered"" processlist=P001;P003")
                    Assert.True(all.IsDefaultIdentifier)
                    Assert.Equal("answered", all.ParamList(ReportIdentifierParameters.Show))
                    Assert.Equal("p001;p003", all.ParamList(ReportIdentifierParameters.ProcessList))
                    ' charts: a process chart gets its group, a chart id keeps the one given
                    Dim processChart = idf("P001.ProcessChart")
                    Assert.True(processChart.IsChartsIdentifier)
                    Assert.Equal("PRC.SQ.X.P001", processChart.Identifier)
                    Assert.Equal("PRC", processChart.ParamList(ReportIdentifierParameters.Group))
                    Dim chart = idf("CHART.PAC.ALL group=PAC.ALL")
                    Assert.Equal("PAC.ALL", chart.Identifier)
                    Assert.Equal("pac.all", chart.ParamList(ReportIdentifierParameters.Group))
                    Assert.False(idf("CHART.PAC").IsValid)
                    ' unknown processes and fields
                    Assert.False(idf("P009.PT.ProcessName").IsValid)
                    Assert.False(idf("P001.Unknown").IsValid)
                    Assert.False(idf(" ").IsValid)
                    Assert.False(idf("SQ.X").IsValid)
                End Sub)
        Finally
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub TemplatesAreListedPerLanguageAndCustomOnesOnlyWithTheirLicence()
        Dim before = PathConstants.Instance.CustomTemplatesPath
        Try
            openDemoOnReportStep()
            Dim custom = newFolder()
            Directory.CreateDirectory(Path.Combine(custom, "German_AUT"))
            File.WriteAllText(Path.Combine(custom, "German_AUT", "Eigene.dot"), "")
            File.WriteAllText(Path.Combine(custom, "German_AUT", "~$Eigene.dot"), "")
            File.WriteAllText(Path.Combine(custom, "German_AUT", "Eigene.pot"), "")
            PathConstants.Instance.CustomTemplatesPath = custom & Path.DirectorySeparatorChar
            Dim grid = W.ReportsContent.FlexGridReportWordTemplateList
            Dim templates = Function() ProgramFixture.Run(Function()
                                                              MainWindowModule.FlexGridGui.fillFlexGridReportWithTemplates(grid)
                                                              Return Enumerable.Range(0, grid.Rows.Count).Where(Function(r) Not grid.Rows(r).IsNode).Select(Function(r) CStr(grid.Item(r, "templatePath"))).ToList()
                                                          End Function)
            ' the standard template of each language, from the language's resource folder
            Assert.Equal({standardTemplate("German_AUT", "WordReport.dot"), standardTemplate("English_GB", "WordReport.dot")}, templates())
            ' custom templates of the language's custom folder, Word ones only and no Office lock files
            ActivationFeatures.FeatureReportCustomWordTemplates = True
            Dim withCustom = templates()
            Assert.Equal(3, withCustom.Count)
            Assert.EndsWith("Eigene.dot", withCustom(1))
        Finally
            PathConstants.Instance.CustomTemplatesPath = before
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub AMissingPartTemplateOrStyleIsReportedWithItsMessage()
        Dim before = PathConstants.Instance.CustomTemplatesPath
        Try
            openDemoOnReportStep()
            ActivationFeatures.FeatureReportCustomWordTemplates = True
            Dim custom = newFolder()
            Directory.CreateDirectory(Path.Combine(custom, "English_GB"))
            PathConstants.Instance.CustomTemplatesPath = custom & Path.DirectorySeparatorChar
            Dim styles = File.ReadAllText(standardTemplate("English_GB", "wordprocess.dot"))
            styles = styles.Substring(0, styles.IndexOf("<body>"))
            File.WriteAllText(Path.Combine(custom, "English_GB", "Part.dot"), styles & "<body><p><bookmark name=""p"">{&lt;AnyProcess template=gone.dot&gt;}</bookmark></p></body></document>")
            File.WriteAllText(Path.Combine(custom, "English_GB", "Plain.dot"), "<document><body><p><bookmark name=""t"">{&lt;ReportToolTitle&gt;}</bookmark></p></body></document>")
            Dim grid = W.ReportsContent.FlexGridReportWordTemplateList

            chooseTemplate(W.ReportsContent.TabReportWordTemplates, grid, "Part.dot")
            Dim report = Path.Combine(custom, "part.doc")
            Dim dialogs = runSavingTo(report, Sub() W.ReportsContent.btnReportGenerateWordReport.PerformClick())
            Assert.Contains(dialogs, Function(d) d.Contains(Torrelio.QuestTool.My.Resources.Resources.msgErrorGenericTemplateFileNotFound.Split("{"c)(0)) AndAlso d.Contains("gone.dot"))
            Assert.False(File.Exists(report))

            chooseTemplate(W.ReportsContent.TabReportWordTemplates, grid, "Plain.dot")
            report = Path.Combine(custom, "plain.doc")
            dialogs = runSavingTo(report, Sub() W.ReportsContent.btnReportGenerateWordReport.PerformClick())
            Assert.Contains(dialogs, Function(d) d.Contains("Style 'ReportHeading 1' was not found in the template."))
            Assert.False(File.Exists(report))
        Finally
            PathConstants.Instance.CustomTemplatesPath = before
            ActivationFeatures.initFeatures()
        End Try
    End Sub
End Class
