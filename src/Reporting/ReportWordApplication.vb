Imports System.Collections.Generic
Imports System.Drawing.Imaging
Imports System.IO
Imports Torrelio.QuestTool.Assessment.DocumentList
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Assessment.Utils
Imports Torrelio.QuestTool.GuiParsing

Namespace Reporting
Public Class ReportWordApplication
    Inherits ReportApplication
    Implements IDisposable

    ''' <summary>
    ''' Above this page count, or above MAXIMUM_WORDS_NUMBER words when pages cannot be counted, the
    ''' table of contents is not updated.
    ''' </summary>
    Private Const MAXIMUM_PAGES_NUMBER As Integer = 999
    Private Const MAXIMUM_WORDS_NUMBER As Integer = 499999
    ''' <summary>
    ''' Shared by all instances: the constructor reuses a running Word, and closeWithoutSaving quits
    ''' it and clears it for every instance.
    ''' </summary>
    Private Shared RWAWordApp As NetOffice.WordApi.Application
    Private RWAWordDoc As NetOffice.WordApi.Document
    Private RWATemplatePath As String = ""
    Private RWABookmarkList As New Hashtable()
    Private RWAHeadingListReport As SortedList(Of String, String)
    Private Shared RWAWordShouldBeVisible As Boolean = False
    Private Shared RWAEnableMacros As Boolean = True
    Private Shared pFormatNotesAsUserValue As Boolean = False
    Private RWASaveFilePath As String = ""
    Private RWAReportBuffer As ReportBufferClass
    Private RWAGenerateSingleProcess As Boolean = False

    'Flags for Spellchecking and Autocorrection
    Private RWACheckSpellingAsYouType As Boolean = True
    Private RWACheckGrammarAsYouType As Boolean = True
    Private RWACheckGrammarWithSpelling As Boolean = True
    Private RWASuggestSpellingCorrections As Boolean = True
    Private RWAReplaceSelection As Boolean = True
    Private RWASavePropertiesPrompt As Boolean = False

    'Flag which holds if the Dispose Method has already been called
    Protected disposed As Boolean = False

    'The Color which is standard in QT for userFields
    Private RWAstdUserTextFieldColor As Color

    ' The list of macros which can be used in order to have a better performance / functionality
    Private RWAMacroImageSubstitutionEnabled As Boolean = False
    Private RWAMacroUserTextSubstitutionEnabled As Boolean = False
    Private RWAMacroLineSubstitutionEnabled As Boolean = False
    Private RWAMacroInsertFileEnabled As Boolean = False
    Private RWAMacroFormatHeadingEnabled As Boolean = False
    Private RWAMacroTooMuchLinesRemoverEnabled As Boolean = False
    Private RWAMacroEmptyHeadingsRemoverEnabled As Boolean = False
    Private RWAMacroIdentifierRemoverEnabled As Boolean = False
    Private RWAMacroFormatUserValueEnabled As Boolean = False
    Private pIdfUserValueFormatting As Boolean = True
    Private pIdfIncludeLegend As TriState = TriState.UseDefault
    Private RWARTFFilePaths As List(Of String)
    Private RWAChartFilePaths As List(Of String)

    Private RWAShowLegendForCharts As Boolean = False
    Private RWALegendPlaceholderWritten As Boolean = False
    Private RWAShowMacroMessage As Boolean = True

    Private pTemporaryRTFFontFamily As String = "Verdana"
    Private pTemporaryRTFFontSize As Single = 10
    Private pTemporaryRTFFontColor As Color = Color.Empty
    Private pTemporaryRTFBox As RichTextBox
    Private pTemporaryRTFBoxWithCorrectFormat As RichTextBox

#Region "Properties"
    'Definition of the uniform properties
    Private Property wordApplication() As NetOffice.WordApi.Application
        Get
            Return RWAWordApp
        End Get
        Set(ByVal Value As NetOffice.WordApi.Application)
            RWAWordApp = Value
        End Set
    End Property

    Private ReadOnly Property TemporaryRichTextBox() As RichTextBox
        Get
            If IsNothing(pTemporaryRTFBox) = True Then
                pTemporaryRTFBox = New RichTextBox()
            End If
            Return pTemporaryRTFBox
        End Get
    End Property

    Private ReadOnly Property TemporaryRichTextBoxWithCorrectFormat() As RichTextBox
        Get
            If IsNothing(pTemporaryRTFBoxWithCorrectFormat) = True Then
                pTemporaryRTFBoxWithCorrectFormat = New RichTextBox()
                pTemporaryRTFBoxWithCorrectFormat.ForeColor = TorrelioTextbox.Constants.TorrelioTextBoxConstants.STD_USERFIELD_COLOR
                pTemporaryRTFBoxWithCorrectFormat.BackColor = Color.White
                Try
                    pTemporaryRTFBoxWithCorrectFormat.Font = New Font(New FontFamily("Verdana"), 10, FontStyle.Regular)
                Catch ex As Exception
                End Try
            End If
            Return pTemporaryRTFBoxWithCorrectFormat
        End Get
    End Property

    Private Property wordDocument() As NetOffice.WordApi.Document
        Get
            Return RWAWordDoc
        End Get
        Set(ByVal value As NetOffice.WordApi.Document)
            RWAWordDoc = value
        End Set
    End Property

    Public ReadOnly Property templatePath() As String
        Get
            Return RWATemplatePath
        End Get
    End Property

    Public Property BookmarkList() As Hashtable
        Get
            Return RWABookmarkList
        End Get

        Set(ByVal value As Hashtable)
            RWABookmarkList = value
        End Set
    End Property

    Private ReadOnly Property HeadingListReport() As SortedList(Of String, String)
        Get
            Return RWAHeadingListReport
        End Get
    End Property

    Public ReadOnly Property SaveFilePath() As String
        Get
            Return RWASaveFilePath
        End Get
    End Property

    Private ReadOnly Property ReportBuffer() As ReportBufferClass
        Get
            Return RWAReportBuffer
        End Get
    End Property

    Public Shared Property WordShouldBeVisible() As Boolean
        Get
            Return RWAWordShouldBeVisible
        End Get
        Set(ByVal Value As Boolean)
            RWAWordShouldBeVisible = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only in the constructor and when flushing. Changing it later does not repeat the macro
    ''' test.
    ''' </summary>
    Public Shared Property MacrosEnabled() As Boolean
        Get
            Return RWAEnableMacros
        End Get
        Set(ByVal Value As Boolean)
            RWAEnableMacros = Value
        End Set
    End Property

    Public Shared Property FormatNotesAsUserValue() As Boolean
        Get
            Return pFormatNotesAsUserValue
        End Get
        Set(ByVal Value As Boolean)
            pFormatNotesAsUserValue = Value
        End Set
    End Property

    Public Property GenerateSingleProcess() As Boolean
        Get
            Return RWAGenerateSingleProcess
        End Get
        Set(ByVal Value As Boolean)
            RWAGenerateSingleProcess = Value
        End Set
    End Property

    Public Property IdfUserValueFormatting() As Boolean
        Get
            Return pIdfUserValueFormatting
        End Get
        Set(ByVal Value As Boolean)
            pIdfUserValueFormatting = Value
        End Set
    End Property

    Public Property IdfIncludeLegend() As TriState
        Get
            Return pIdfIncludeLegend
        End Get
        Set(ByVal Value As TriState)
            pIdfIncludeLegend = Value
        End Set
    End Property
#End Region


    Public Sub New(ByVal templatePath As String, ByVal saveFilePath As String, ByVal displayNotes As Boolean, ByVal maxDisplayLevel As Integer, ByVal userDefinedSequence As Boolean, ByVal userColor As Color, ByVal showLegendForCharts As Boolean)

        MyBase.New(maxDisplayLevel, displayNotes, "Generate Word Report", userDefinedSequence, showLegendForCharts)
        RWATemplatePath = templatePath
        RWASaveFilePath = saveFilePath
        RWAstdUserTextFieldColor = userColor

        'This is tricky because we do not want to reinitialize it each time the wordApp will be generated but also not stand alone. 
        'This is e.g. important, if you generate CIC afterwards, the wordApp will open twice which is not necessary!	
        If IsNothing(wordApplication) = True Then
            wordApplication = New NetOffice.WordApi.Application()
            wordApplication.Visible = WordShouldBeVisible
            switchAutoSpelling(False)

        Else
            RWAShowMacroMessage = False
        End If
            ' Each instance works on a new document created from the template, never on the
            ' template file itself.
            wordDocument = wordApplication.Documents.Add(templatePath)

        'Check which Macros are available in the current template
        If MacrosEnabled Then
            ' Must run before initializeHeadingLists, because that method adds the "UserValue"
            ' style only when the formatUserValue macro has passed this test.
            testMacros()
        End If

        'Generate all needed Headings for our Document
        RWAHeadingListReport = New SortedList(Of String, String)

        ' A missing required style has already been reported to the user; the exception stops
        ' construction.
        If initializeHeadingLists() = False Then
            If RWAShowMacroMessage Then
                closeWithoutSaving()
            Else
                closeDocument()
            End If
            Throw New FieldAccessException()

        End If

        ' Replaces the lazily built box with one that uses the font taken from the template style.
        ' Because the field is already set, the getter's own defaults (foreground and background
        ' color, Verdana) are not applied to this box. If the style font cannot be built, the box
        ' keeps its default family at size 10.
        pTemporaryRTFBoxWithCorrectFormat = New RichTextBox
        Try
            pTemporaryRTFBoxWithCorrectFormat.Font = New Font(pTemporaryRTFFontFamily, pTemporaryRTFFontSize, FontStyle.Regular)
        Catch ex As Exception
            pTemporaryRTFBoxWithCorrectFormat.Font = New Font(pTemporaryRTFBoxWithCorrectFormat.Font.FontFamily, 10, FontStyle.Regular)
        End Try

        'The Bookmark list contains all the Bookmarks which are currently set in the answer template
        initializeBookmarkList()

        RWAReportBuffer = New ReportBufferClass()
        RWARTFFilePaths = New List(Of String)
        RWAChartFilePaths = New List(Of String)

    End Sub

    'Implement IDisposable.
    'Do not make this method virtual.
    'A derived class should not be able to override this method.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        'Take yourself off of the finalization queue
        'to prevent finalization code for this object
        'from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub

    'Dispose(bool disposing) executes in two distinct scenarios.
    'If disposing equals true, the method has been called directly
    'or indirectly by a user's code. Managed and unmanaged resources
    'can be disposed.
    'If disposing equals false, the method has been called by the
    'runtime from inside the finalizer and you should not reference
    'other objects. Only unmanaged resources can be disposed.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        'Check to see if Dispose has already been called.
        If Not Me.disposed Then
            'Release unmanaged resources. If disposing is false,
            'only the following code is executed.
            deleteTempFiles()
            ' Disposing any instance quits the shared Word application used by all instances. The
            ' disposing flag is not checked, so all of this cleanup runs on every first call.
            closeChartingComponent()
            closeWithoutSaving()
        End If
        disposed = True
    End Sub

    Private Sub closeChartingComponent()
        ReportApplication.destroyChartingComponent()
    End Sub

    Private Sub deleteTempFiles()
        ' Files that cannot be deleted are only logged, and the lists are cleared anyway.
        If RWARTFFilePaths.Count > 0 Then
            For Each tempStr As String In RWARTFFilePaths
                Try
                    File.Delete(tempStr)
                Catch ex As Exception
                    Logging.Logger.log(Me).Debug("Could not delete file in path: " & tempStr)
                End Try
            Next
            Call RWARTFFilePaths.Clear()

        End If

        If RWAChartFilePaths.Count > 0 Then
            For Each tempStr As String In RWAChartFilePaths
                Try
                    File.Delete(tempStr)
                Catch ex As Exception
                    Logging.Logger.log(Me).Debug("Could not delete file in path: " & tempStr)
                End Try
            Next
            Call RWAChartFilePaths.Clear()

        End If

    End Sub

    ' Initialize all possible headers and their corresponding styles in the template
    Private Function initializeHeadingLists() As Boolean
        HeadingListReport.Add("Heading 1", "ReportHeading 1")
        HeadingListReport.Add("Heading 2", "ReportHeading 2")
        HeadingListReport.Add("Heading 3", "ReportHeading 3")
        HeadingListReport.Add("Heading 4", "ReportHeading 4")
        HeadingListReport.Add("Standard", "ReportStandard")

        ' Put all Headings together in order to try to use them
        Dim listOfAllHeadings As New SortedList(Of String, String)
        ' Copies the list first, because the loop below may remove the optional heading from
        ' HeadingListReport, and removing from a SortedList while enumerating it throws.
        For Each element As KeyValuePair(Of String, String) In HeadingListReport
            listOfAllHeadings.Add(element.Key, element.Value)
        Next
        For Each element As KeyValuePair(Of String, String) In listOfAllHeadings
            Dim tempStyle As NetOffice.WordApi.Style
            Try
                tempStyle = wordDocument.Styles(element.Value)
                Try
                    If element.Value.Equals("ReportStandard") Then
                        pTemporaryRTFFontFamily = tempStyle.Font.Name
                        pTemporaryRTFFontSize = tempStyle.Font.Size
                    End If
                Catch ex As Exception
                    Logging.Logger.log(Me).Debug("Could not set RTFs FontFamily / Size / Color with Style: 'ReportStandard'")
                End Try
            Catch ex As Exception
                Dim foundStyle As Boolean = False
                ' Only the style mapped to "h4" may be missing; it is dropped so formatText
                ' ignores it. Any other missing style shows an error and makes the constructor
                ' throw.
                If element.Key.Equals(WordConstants.REPORT_HEADER_MAPPING_LIST("h4")) Then
                    ' Its not so bad if h4 was not there.
                    ' However h1; h2, h3 and standard has to be there. 
                    HeadingListReport.Remove(element.Key)
                Else
                    MessageBoxes.showErrorMessageBox("Style '" & element.Value & "' was not found in the template." & Environment.NewLine & _
                                                     "Report generation aborted.")

                    Return False
                End If
            End Try
        Next
        ' Runs after the loop, so the ReportUserValue font overrides the ReportStandard font read
        ' above for the RTF notes.
        If RWAMacroFormatUserValueEnabled Then
            HeadingListReport.Add("UserValue", "ReportUserValue")
            Dim tempStyle As NetOffice.WordApi.Style
            Try
                tempStyle = wordDocument.Styles("ReportUserValue")
                Try
                    pTemporaryRTFFontFamily = tempStyle.Font.Name
                    pTemporaryRTFFontSize = tempStyle.Font.Size
                    ' Word stores colors as OLE values with red in the low byte, which FromOle
                    ' turns into a .NET Color. If this read fails the color stays Empty, and
                    ' addRTFText then does no recoloring.
                    pTemporaryRTFFontColor = ColorTranslator.FromOle(tempStyle.Font.Color)

                Catch ex As Exception
                    Logging.Logger.log(Me).Debug("Could not set RTFs FontFamily / Size / Color with Style: 'ReportUserValue'")
                End Try
            Catch ex As Exception
                MessageBoxes.showErrorMessageBox("Style 'ReportUserValue' was not found in the template." & Environment.NewLine & _
                                             "Report generation aborted.")
                Return False
            End Try
        End If

        Return True
    End Function

    ' Initialize the BookmarkList
    Public Sub initializeBookmarkList()
        BookmarkList.Clear()
        For Each bookmark As NetOffice.WordApi.Bookmark In wordDocument.Bookmarks
            ' Gets only a string without a line break or anything else
            Dim bookmarkText As String = bookmark.Range.Text
            If Not String.IsNullOrEmpty(bookmarkText) Then
                ' Removes CR and LF. "{<" and ">}" must be removed before the single "<" and ">".
                ' Otherwise "{<name>}" would leave "{name}" instead of "name".
                bookmarkText = bookmarkText.Replace(vbCr, "")
                bookmarkText = bookmarkText.Replace(vbLf, "")
                bookmarkText = bookmarkText.Replace("{<", "")
                bookmarkText = bookmarkText.Replace(">}", "")
                bookmarkText = bookmarkText.Replace("<", "")
                bookmarkText = bookmarkText.Replace(">", "")
                bookmarkText = bookmarkText.Trim()
                ' Hashtable.Add throws on a duplicate key; Word bookmark names are unique within
                ' one document.
                BookmarkList.Add(bookmark.Name, bookmarkText)
            Else
                ' Bookmarks without text are not added to the list.
                Logging.Logger.log(Me).Debug("There is an empty bookmark called: " & bookmark.Name)
            End If
        Next
    End Sub

    Private Sub switchAutoSpelling(ByVal bool As Boolean)
        If bool Then
            If Not IsNothing(wordApplication) Then
                wordApplication.Options.CheckSpellingAsYouType = RWACheckSpellingAsYouType
                wordApplication.Options.CheckGrammarAsYouType = RWACheckGrammarAsYouType
                wordApplication.Options.CheckGrammarWithSpelling = RWACheckGrammarWithSpelling
                wordApplication.Options.SuggestSpellingCorrections = RWASuggestSpellingCorrections
                ' Failures on these two options are only logged and do not stop the switch.
                Try
                    wordApplication.Options.SavePropertiesPrompt = RWASavePropertiesPrompt
                Catch ex As Exception
                    Logging.Logger.log(Me).Debug("Could not update SavePropertiesPrompt in MS Word")
                End Try
                Try
                    wordApplication.Options.ReplaceSelection = RWAReplaceSelection
                Catch ex As Exception
                    Logging.Logger.log(Me).Debug("Could not update ReplaceSelection in MS Word")
                End Try
            End If
        Else
            ' Passing False first stores the user's current Word options in the fields and then
            ' switches them off for generation. Passing True writes the stored values back.
            ' Without an earlier False call, the field initializers are what gets restored.
            RWACheckSpellingAsYouType = wordApplication.Options.CheckSpellingAsYouType
            RWACheckGrammarAsYouType = wordApplication.Options.CheckGrammarAsYouType
            RWACheckGrammarWithSpelling = wordApplication.Options.CheckGrammarWithSpelling
            RWASuggestSpellingCorrections = wordApplication.Options.SuggestSpellingCorrections
            Try
                RWASavePropertiesPrompt = wordApplication.Options.SavePropertiesPrompt
            Catch ex As Exception
                Logging.Logger.log(Me).Debug("Could not update SavePropertiesPrompt in MS Word")
            End Try

            Try
                RWAReplaceSelection = wordApplication.Options.ReplaceSelection
            Catch ex As Exception
                Logging.Logger.log(Me).Debug("Could not update ReplaceSelection in MS Word")
            End Try
            wordApplication.Options.CheckSpellingAsYouType = False
            wordApplication.Options.CheckGrammarAsYouType = False
            wordApplication.Options.CheckGrammarWithSpelling = False
            wordApplication.Options.SuggestSpellingCorrections = False
            Try
                wordApplication.Options.SavePropertiesPrompt = False
            Catch ex As Exception
                Logging.Logger.log(Me).Debug("Could not update SavePropertiesPrompt in MS Word")
            End Try
            Try
                ' With ReplaceSelection on, TypeText overwrites the selected range.
                ' setCurrentRange relies on this so that written text replaces the bookmark's
                ' placeholder content.
                wordApplication.Options.ReplaceSelection = True
            Catch ex As Exception
                Logging.Logger.log(Me).Debug("Could not update ReplaceSelection in MS Word")
            End Try
        End If
    End Sub

    ' This function checks which Macros are included in the template and if they can be applied.
    Private Sub testMacros()
        ' List of macros which will not be executed
        Dim macrosWhichCanNotBeExecuted As New List(Of String)

        ' Test whether the macro imageSubstitution works
        Try
            ' Each test runs the macro with tags that do not occur in the document. Success only
            ' proves the macro exists and accepts these arguments. A failure switches that feature
            ' to the direct Word calls.
            wordApplication.Run("imageSubstitution", "<<{{uselessTagToTest}}>>", "uselessPath")
            RWAMacroImageSubstitutionEnabled = True
        Catch ex As Exception
            RWAMacroImageSubstitutionEnabled = False
            Logging.Logger.log(Me).Debug("Word Macro 'imageSubstitution' does not work. Reason: " + ex.Message)
            macrosWhichCanNotBeExecuted.Add("imageSubstitution")
        End Try

        ' Test whether the macro userTextSubstitution works
        Try
            wordApplication.Run("userTextSubstitution", "(\{\<uselessStartTag\>\})(?*)(\{\<uselessEndTag\>\})", "\2", RWAstdUserTextFieldColor.R, RWAstdUserTextFieldColor.G, RWAstdUserTextFieldColor.B)
            RWAMacroUserTextSubstitutionEnabled = True
        Catch ex As Exception
            RWAMacroUserTextSubstitutionEnabled = False
            Logging.Logger.log(Me).Debug("Word Macro 'userTextSubstitution' does not work. Reason: " + ex.Message)
            macrosWhichCanNotBeExecuted.Add("userTextSubstitution")
        End Try

        ' Test whether the macro lineSubstitution works
        Try
            wordApplication.Run("lineSubstitution", "{<hr/>}")
            RWAMacroLineSubstitutionEnabled = True
        Catch ex As Exception
            RWAMacroLineSubstitutionEnabled = False
            Logging.Logger.log(Me).Debug("Word Macro 'lineSubstitution' does not work. Reason: " + ex.Message)
            macrosWhichCanNotBeExecuted.Add("lineSubstitution")
        End Try

        ' Test whether the macro insertFile works
        Try
            wordApplication.Run("insertFile", "(\{\<uselessTagToTest=)(?*)(\>\})", "uselessPath", "False")
            RWAMacroInsertFileEnabled = True
        Catch ex As Exception
            RWAMacroInsertFileEnabled = False
            Logging.Logger.log(Me).Debug("Word Macro 'insertFile' does not work. Reason: " + ex.Message)
            macrosWhichCanNotBeExecuted.Add("insertFile")
        End Try

        ' Test whether the macro formatHeading works
        Try
            wordApplication.Run("formatHeading", "{<uselessTagToTest>}", "ReportStandard")
            RWAMacroFormatHeadingEnabled = True
        Catch ex As Exception
            RWAMacroFormatHeadingEnabled = False
            Logging.Logger.log(Me).Debug("Word Macro 'formatHeading' does not work. Reason: " + ex.Message)
            macrosWhichCanNotBeExecuted.Add("formatHeading")
        End Try
        ' Test whether the macro formatUserValue works
        Try
            ' A failure here and in the three remover tests below only disables the feature. These
            ' macros are not listed in the message to the user.
            wordApplication.Run("formatUserValue", "(\{\<uselessTagToTest\>\})(?*)(\{\</uselessTagToTest\>\})", "ReportStandard")
            RWAMacroFormatUserValueEnabled = True
        Catch ex As Exception
            RWAMacroFormatUserValueEnabled = False
            Logging.Logger.log(Me).Debug("Word Macro 'formatUserValue' does not work. Reason: " + ex.Message)
        End Try

        ' Test whether the macro emptyHeadingsRemover works
        Try
            wordApplication.Run("emptyHeadingsRemover", "True")
            RWAMacroEmptyHeadingsRemoverEnabled = True
        Catch ex As Exception
            RWAMacroEmptyHeadingsRemoverEnabled = False
            Logging.Logger.log(Me).Debug("Word Macro 'emptyheadingsRemover' does not work. Reason: " + ex.Message)
        End Try

        ' Test whether the macro identifierRemover works
        Try
            wordApplication.Run("identifierRemover", "True")
            RWAMacroIdentifierRemoverEnabled = True
        Catch ex As Exception
            RWAMacroIdentifierRemoverEnabled = False
            Logging.Logger.log(Me).Debug("Word Macro 'identifierRemover' does not work. Reason: " + ex.Message)
        End Try
        ' Test whether the macro tooMuchLinesRemover works
        Try
            wordApplication.Run("tooMuchLinesRemover", "True")
            RWAMacroTooMuchLinesRemoverEnabled = True
        Catch ex As Exception
            RWAMacroTooMuchLinesRemoverEnabled = False
            Logging.Logger.log(Me).Debug("Word Macro 'tooMuchLinesRemover' does not work. Reason: " + ex.Message)
        End Try

        ' Display a message if there was at least one macro which can not be executed
        If RWAShowMacroMessage And macrosWhichCanNotBeExecuted.Count > 0 Then
            Dim macroTextString As String = ""

            macroTextString = My.Resources.Resources.reportingWordNotExecuteMacrosPartOne
            macroTextString = macroTextString & Environment.NewLine & Environment.NewLine
            ' List all macros which only work in newer templates
            For Each macroString As String In macrosWhichCanNotBeExecuted
                macroTextString = macroTextString & "  " & macroString & Environment.NewLine
            Next
            macroTextString = macroTextString & Environment.NewLine & Environment.NewLine
            macroTextString = macroTextString & My.Resources.Resources.reportingWordNotExecuteMacrosPartTwo
            MessageBoxes.showInfoMessageBox(macroTextString, My.Resources.Resources.msgReportingWordCaption)
        End If

    End Sub

#Region "Add Functions"
    Public Sub addCheckBox(ByVal userValue As String)
        If userValue.Equals("1") Then
            Dim checkedPath As String = ImageNameConstants.getImagePath("checkBox-checked.jpg")
            addImageToWord(checkedPath)
        Else
            Dim notCheckedPath As String = ImageNameConstants.getImagePath("checkBox-notchecked.jpg")
            addImageToWord(notCheckedPath)
        End If
    End Sub

    Public Sub addGenericTemplate(ByVal filePath As String)
        insertFile(filePath)
    End Sub

    Public Sub addHorizontalLine()
        If RWAMacroLineSubstitutionEnabled Then
            Me.addText("{<hr/>}")
        Else
            addHorizontalLineToWord()
        End If
    End Sub

    Public Sub addRatingField(ByVal userValue As String, ByVal identifier As String)
        If RWAMacroImageSubstitutionEnabled Then
            ' The trailing space separates the placeholder from following text; the image is put
            ' in later by ExecuteRatingMacros.
            addText("{<" & identifier & userValue & ">} ")
        Else
            Dim path As String

            Select Case identifier
                Case "ratingPic"
                    ' Without the macro the image path is looked up under the same key the
                    ' placeholder would use, e.g. "ratingPic3".
                    path = GlobalControlsHolder.TemporaryRatingPics(identifier + userValue)
                Case "ratingAttributeField"
                    path = GlobalControlsHolder.TemporaryRatingAttributeFields(identifier + userValue)
                Case "ratingAttributePic"
                    path = GlobalControlsHolder.TemporaryRatingAttributePics(identifier + userValue)
                Case "ratingField"
                    path = GlobalControlsHolder.TemporaryRatingFields(identifier + userValue)
                Case Else
                    path = ""
            End Select

            addImageToWord(path)
        End If
    End Sub

    Public Sub addProcessControl(ByVal userValue As String)
        If RWAMacroImageSubstitutionEnabled Then
            addText("{<processControl" & userValue & ">} ")
        Else
            Dim path As String
            path = GlobalControlsHolder.TemporaryProcessControls("processControl" & userValue)
            addImageToWord(path)
        End If
    End Sub

    Public Sub addChart(ByVal chartsId As String, ByVal chartGroupId As String, ByVal chartLegendId As String)
        'Generate the temporary image file for the reporting
        Dim tempPath As String = Path.GetTempFileName()

        generateChart(chartsId, chartGroupId, tempPath, False, ImageFormat.Wmf)

        ' In templates which Macros are already available
        If RWAMacroInsertFileEnabled Then
            ' Only the file name goes into the placeholder. executeAllMacros passes the folder of
            ' the first listed chart once, so every chart file must stay in that same temp folder.
            addText("{<imageFilePath=" & Path.GetFileName(tempPath) & ">} ")
            ' The file is kept until deleteTempFiles, after the insertFile macro has read it.
            RWAChartFilePaths.Add(tempPath)
            ' TriState.True always adds the legend and TriState.False never does; UseDefault
            ' follows ShowLegendForCharts. The non-macro branch below checks only
            ' ShowLegendForCharts.
            If IdfIncludeLegend = TriState.True Or (ShowLegendForCharts = True And IdfIncludeLegend <> TriState.False) Then
                ' The standard slider legend is left out for groups starting with "CLC" or "ML"
                ' and for "FQD.CLC".
                If Not (chartLegendId.Equals("StandardSliderLegend") AndAlso (chartGroupId.StartsWith("CLC") Or chartGroupId.Equals("FQD.CLC") Or chartGroupId.StartsWith("ML"))) Then
                    addText("{<" & chartLegendId & ">} ")
                    RWALegendPlaceholderWritten = True
                End If
            End If
        Else
            addImageToWord(tempPath)
            Try

                ' AddPicture is called with the picture saved in the document and not linked, so
                ' the temp file can be removed at once.
                File.Delete(tempPath)

            Catch ex As Exception
                    'Doesn´'t matter, if file can´t be deleted.
                End Try


            If ShowLegendForCharts Then
                If Not (chartLegendId.Equals("StandardSliderLegend") AndAlso (chartGroupId.StartsWith("CLC") Or chartGroupId.Equals("FQD.CLC") Or chartGroupId.StartsWith("ML"))) Then
                    addImageToWord(GlobalControlsHolder.ChartLegends(chartLegendId))
                End If
            End If
        End If
    End Sub

    Public Sub addOption(ByVal userValue As String)
        If userValue.Equals("1") Then
            Dim optionCheckedPath As String = ImageNameConstants.getImagePath("option-checked.jpg")
            addImageToWord(optionCheckedPath)
        Else
            Dim optionNotCheckedPath As String = ImageNameConstants.getImagePath("option-notchecked.jpg")
            addImageToWord(optionNotCheckedPath)
        End If
    End Sub

    Public Sub addRTFText(ByVal rtfText As String)
        If Not String.IsNullOrEmpty(rtfText) Then
            Dim tempPath As String = ""
            Try
                'Here we need to write into a temporary file. Afterwards we can insert this file.
                ' Furthermore, because of the chance to format notes as user content, we need to eliminate situations there are some
                ' different colors like blue for links and so on within a userTextBox.

                ' insert RTF to screen in order to do some formating				
                With TemporaryRichTextBox()
                    .Rtf = rtfText
                    .SelectAll()

                    'copy fonts, e.g. to realign the font size, font color. Afterwards we can eliminate the
                    ' not needed. afterwards, paste back to .Rtf so the thinks are placed correctly
                    With TemporaryRichTextBoxWithCorrectFormat
                        .Text = "" ' just to make sure its empty
                        ' The whole text is selected; Mono gives no SelectedRtf for a box never shown.
                        .Rtf = TemporaryRichTextBox.Rtf
                        .SelectAll()
                        ' For each character, the box font's family and size are applied while the
                        ' character's own style (bold, italic and so on) is kept.
                        For i As Integer = 0 To .SelectionLength
                            .Select(0 + i, 1)
                            If Not (IsNothing(.SelectionFont)) Then
                                ' we do not want bold/italic/underline/etc.
                                .SelectionFont = New Font(.Font, .SelectionFont.Style)
                            Else
                                .SelectionFont = New Font(.Font, .Font.Style)
                            End If
                            ' Recolors text in the standard user color to the ReportUserValue
                            ' style color, but only when that color was read from the template and
                            ' differs. Example: with a red style color, characters in the user
                            ' color turn red; others keep their color.
                            If (Not (pTemporaryRTFFontColor.IsEmpty) AndAlso Not (pTemporaryRTFFontColor.Equals(RWAstdUserTextFieldColor))) Then
                                If .SelectionColor.Equals(RWAstdUserTextFieldColor) Then
                                    'kind of hacking, it is always a bit complicated to switch within RichTextBoxes. Make it easy.
                                    .SelectionColor = pTemporaryRTFFontColor
                                End If
                            End If
                            Dim adjustedText As String = .SelectedText

                        Next


                    End With
                End With

                ' Word inserts RTF from a file, so the formatted note is written to a temp file
                ' first.
                tempPath = Path.GetTempFileName()

                Dim writer As New System.IO.StreamWriter(tempPath, False)

                writer.Write(TemporaryRichTextBoxWithCorrectFormat.Rtf)
                writer.Close()
                writer = Nothing
                If RWAMacroInsertFileEnabled Then
                    ' The UserValue tags are added only when the macro, IdfUserValueFormatting and
                    ' the shared FormatNotesAsUserValue flag are all on. The formatUserValue macro
                    ' later styles the text between them.
                    If RWAMacroFormatUserValueEnabled And IdfUserValueFormatting And pFormatNotesAsUserValue Then
                        addText("{<UserValue>}")

                    End If


                    addText("{<fileName=" & Path.GetFileName(tempPath) & ">}")
                    If RWAMacroFormatUserValueEnabled And IdfUserValueFormatting And pFormatNotesAsUserValue Then
                        addText("{</UserValue>}")

                    End If

                    ' The temp file is kept for the insertFile macro; its folder is taken from the
                    ' first entry in this list.
                    RWARTFFilePaths.Add(tempPath)
                Else
                    ' Without the macro the file is inserted at the cursor right away and can then
                    ' be deleted.
                    addRTFBoxToWord(tempPath)
                    File.Delete(tempPath)
                End If

            Catch ex As Exception
                Logging.Logger.log(Me).Debug("Could not add RTF text to the report. Reason: " & ex.Message)
                If Not String.IsNullOrEmpty(tempPath) AndAlso Not RWARTFFilePaths.Contains(tempPath) Then
                    Try
                        File.Delete(tempPath)
                    Catch ex2 As Exception
                        Logging.Logger.log(Me).Debug("Could not delete file in path: " & tempPath)
                    End Try
                End If
            End Try
        End If

    End Sub

#Region "Add Text Functions"
    Public Sub addSpace()
        ' Do this check only if bufferedString is not empty
        If ReportBuffer.BufferedString.Length > 0 Then
            ' Get the last character in the bufferedString
            Dim lastChar As Char = ReportBuffer.BufferedString.Chars(ReportBuffer.BufferedString.Length - 1)
            ' Avoids a double space or a space right after a line break. An empty buffer gets no
            ' space at all.
            If isNewLine(lastChar) Or lastChar.Equals(" "c) Then
                ' Do not insert a Space !
            Else
                Call writeText(" ")
            End If
        End If
    End Sub

    Public Sub addSpace(ByVal count As Integer)
        For i As Integer = 1 To count
            Call writeText(" ")
        Next
    End Sub

    Public Sub addText(ByVal text As String)
        ' Special case to insert empty strings in order to make sure a function is needed or not.
        If Not String.IsNullOrEmpty(text) Or text.Equals(" ") Then
            Call writeText(text)
        End If
    End Sub

    Public Sub addText(ByVal text As String, ByVal forceWrite As Boolean)
        Call addText(text)
        If forceWrite Then
            ' forceWrite sends the buffer to Word trimmed, right after this text.
            Call writeBufferedStringToWord(True)
        End If
    End Sub
    Public Sub addTable(ByVal writelist As DocumentList)

        'Add 1:1 Table

        formatText("h1")
        addText(My.Resources.Resources.documentList)
        newLine()

        'Set the inital values for the table e.g. the position in Word etc.
        formatText("standard")
        newLine()
        ' Heading and spacing text has to be in Word before the table is created at the cursor.
        writeBufferedStringToWord(True)

        Dim wordRange As NetOffice.WordApi.Range
        wordRange = wordDocument.Application.Selection.Range

        Dim oSavedStyle As Single
        ' The size at the cursor is saved before the table and set on the whole table afterwards.
        oSavedStyle = wordRange.Font.Size

        'default a table with 1:1 content
        Dim oTable1To1 As NetOffice.WordApi.Table
        ' One header row plus one row per entry. Example: 3 entries give 4 rows, and entry 0 goes
        ' into row 2.
        oTable1To1 = wordDocument.Tables.Add(wordRange, writelist.DocumentListEntries.Count + 1, 3)
        oTable1To1.Borders.Enable = 1


        'Add HeaderRow
        oTable1To1.Cell(1, 1).Range.Text = My.Resources.Resources.docListHeaderID
        oTable1To1.Cell(1, 2).Range.Text = My.Resources.Resources.docListHeaderDocId
        oTable1To1.Cell(1, 3).Range.Text = My.Resources.Resources.docListHeaderDocLink


        oTable1To1.Borders.InsideColor = NetOffice.WordApi.Enums.WdColor.wdColorBlack
        oTable1To1.Borders.OutsideColor = NetOffice.WordApi.Enums.WdColor.wdColorBlack
        oTable1To1.Borders.InsideLineWidth = NetOffice.WordApi.Enums.WdLineWidth.wdLineWidth025pt
        oTable1To1.Borders.OutsideLineWidth = NetOffice.WordApi.Enums.WdLineWidth.wdLineWidth150pt


        Dim row As NetOffice.WordApi.Row = oTable1To1.Rows(1)
            row.Borders(NetOffice.WordApi.Enums.WdBorderType.wdBorderBottom).LineWidth = NetOffice.WordApi.Enums.WdLineWidth.wdLineWidth150pt

            row.Range.Bold = 1
        DirectCast(oTable1To1.Range.ParagraphFormat, NetOffice.WordApi.ParagraphFormat).Alignment = NetOffice.WordApi.Enums.WdParagraphAlignment.wdAlignParagraphLeft


        'Generate the whole table with id, docId and link
        For i As Integer = 1 To oTable1To1.Rows.Count - 1
            oTable1To1.Cell(i + 1, 1).Range.Text = writelist.DocumentListEntries(i - 1).Id.ToString()

            DirectCast(oTable1To1.Cell(i + 1, 1).Range.ParagraphFormat, NetOffice.WordApi.ParagraphFormat).Alignment = NetOffice.WordApi.Enums.WdParagraphAlignment.wdAlignParagraphCenter

            oTable1To1.Cell(i + 1, 2).Range.Text = writelist.DocumentListEntries(i - 1).DocId
            Dim completeAssessmentDirectory As String
            Dim myLink As String = writelist.DocumentListEntries(i - 1).Link
            If Not String.IsNullOrEmpty(MainWindowModule.AssessmentTool.Assessment.AssessmentPath()) Then
                completeAssessmentDirectory = Path.GetDirectoryName(MainWindowModule.AssessmentTool.Assessment.AssessmentPath())
            End If
            oTable1To1.Cell(i + 1, 3).Range.Text = myLink

        Next

        'set old fontSize
		oTable1To1.Range.Font.Size = oSavedStyle
        'set first column to center
        DirectCast(oTable1To1.Cell(1, 1).Range.ParagraphFormat, NetOffice.WordApi.ParagraphFormat).Alignment = NetOffice.WordApi.Enums.WdParagraphAlignment.wdAlignParagraphCenter
        oTable1To1.Columns(1).AutoFit()
        oTable1To1.Columns(2).AutoFit()
        oTable1To1.Columns(3).AutoFit()

		' Repeats the header row at the top of each page the table spans.
		oTable1To1.Rows.Item(1).HeadingFormat = True

    End Sub


    Public Sub addUserText(ByVal text As String)
        If Not String.IsNullOrEmpty(text) Then
            ' There are three ways to write user text. With formatUserValue, UserValue tags are
            ' later styled by that macro. With userTextSubstitution only, {<start>}/{<end>} tags
            ' are later colored by that macro. Without macros, the text is typed in the user color
            ' at once.
            If RWAMacroUserTextSubstitutionEnabled Then
                If RWAMacroFormatUserValueEnabled Then
                    Dim newText As String = ""
                    If IdfUserValueFormatting Then
                        newText &= "{<UserValue>}"
                    End If
                    newText &= text
                    If IdfUserValueFormatting Then
                        newText &= "{</UserValue>}"
                    End If


                    addText(newText & " ")

                Else

                    Dim newText As String = ""
                    If IdfUserValueFormatting Then
                        newText &= "{<start>}"
                    End If
                    newText &= text
                    If IdfUserValueFormatting Then
                        newText &= "{<end>}"
                    End If

                    addText(newText & " ")
                End If
            Else
                If IdfUserValueFormatting Then
                    Call writeUserTextToWord(text, RWAstdUserTextFieldColor)
                Else
                    addText(text)

                End If
            End If
        End If
    End Sub
#End Region

#End Region

    ' A newline will only be added, if not two newlines are directly after each other.
    Public Sub newLine()
        If ReportBuffer.BufferedString.Length > 3 Then
            If ReportBuffer.BufferedString.EndsWith(Environment.NewLine) Then

                ' Looks at the two characters just before the final CRLF. Example: for a buffer
                ' ending "text\r\n\r\n" they are "\r\n", so no third line break is added and at
                ' most one blank line is ever produced. Length > 3 keeps the index Length - 4
                ' valid.
                Dim lastTwoChars As String = ReportBuffer.BufferedString.Substring(ReportBuffer.BufferedString.Length - 4, 2)
                If isNewLine(lastTwoChars) Then
                    ' Do not add a new line character.
                Else
                    Call writeText(Environment.NewLine)
                End If
            Else
                Call writeText(Environment.NewLine)
            End If
        ElseIf ReportBuffer.BufferedString.Length > 1 Then
            If ReportBuffer.BufferedString.EndsWith(Environment.NewLine) Then
                ' Do not add a new line character.
            Else
                Call writeText(Environment.NewLine)
            End If
        Else
            ' An empty or one-character buffer always gets the line break. The check only sees
            ' text that has not been flushed yet, so right after a flush a line break is always
            ' added.
            Call writeText(Environment.NewLine)
        End If
    End Sub

	 ' Add a new line for the given line count
    Public Sub newLine(ByVal rows As Integer)
        For i As Integer = 1 To rows
            Call writeText(Environment.NewLine)
        Next
    End Sub

    ' Write the gathered text to Word
    Private Sub writeText(ByVal text As String)
        ' Text only collects in the buffer; Word gets it when writeBufferedStringToWord runs.
        ReportBuffer.BufferedString &= text
    End Sub

    Public Sub flushBufferedString(ByVal trimText As Boolean)
        Call writeBufferedStringToWord(trimText)
    End Sub

#Region "WordAction Functions"
    Private Sub addImageToWord(ByVal filePath As String)
        Call addImageToWord(filePath, 0, 0)
    End Sub

    Private Sub addImageToWord(ByVal filePath As String, ByVal scaleHeight As Integer, ByVal scaleWidth As Integer)
        Call writeBufferedStringToWord(False)
        Call flushBufferedString(True)
        ' Clears any selected text so the picture is inserted at a collapsed cursor.
        wordDocument.Application.Selection.Text = ""


        Dim image As NetOffice.WordApi.InlineShape = wordDocument.Application.Selection.InlineShapes.AddPicture(filePath, False, True, wordDocument.Application.Selection.Range)

        ' Scaling is applied only when either value is above zero; the one-argument overload
        ' passes 0, 0, so the picture keeps its size.
        If scaleHeight > 0 Or scaleWidth > 0 Then
            image.ScaleHeight = scaleHeight
            image.ScaleWidth = scaleWidth
        End If

        Try
            ' Looks at the character after the picture to decide where typing continues. A space
            ' or paragraph mark gets a separating space in the buffer. A tab or a single character
            ' moves the cursor back in front of it. ChrW(7) is Word's end-of-cell mark.
            wordDocument.Application.Selection.Range.Next.Select()
            If wordDocument.Application.Selection.Text = vbTab Then
                wordApplication.Selection.MoveRight()
                wordApplication.Selection.MoveLeft()
            ElseIf wordDocument.Application.Selection.Text = " " Or wordDocument.Application.Selection.Text = vbCr Then
                addSpace(1)
            ElseIf Len(wordDocument.Application.Selection.Text) = 1 Or wordDocument.Application.Selection.Text.EndsWith(ChrW(7)) Then ' Len = 1 is for checking the new insert starting point - if we receive a tabulator, the point is before it and we must remove it
                wordApplication.Selection.MoveLeft()
            Else
                addSpace(1)
            End If
        Catch ex As Exception
            ' No Action, if there are problems like the char is already at the lowest position
        End Try
    End Sub

    Private Sub addHorizontalLineToWord()
        Call writeBufferedStringToWord(False)
        Dim tempRange As NetOffice.WordApi.Range
        tempRange = wordDocument.Application.Selection.Range
        Try
            tempRange = tempRange.Previous()

        Catch ex As Exception


        End Try
        wordDocument.Application.Selection.InlineShapes.AddHorizontalLineStandard(tempRange)
    End Sub

    Public Sub addHtmlFile(ByVal filePath As String)
        Dim oRange As NetOffice.WordApi.Range
        oRange = wordDocument.Application.Selection.Range
        wordDocument.Application.Selection.InsertFile(filePath, oRange, False, False, False)
    End Sub

    Private Sub addRTFBoxToWord(ByVal filePath As String)
        Call writeBufferedStringToWord(False)
        Dim oRange As NetOffice.WordApi.Range
        oRange = wordDocument.Application.Selection.Range
        wordDocument.Application.Selection.InsertFile(filePath, oRange, False, False, False)
    End Sub

    Private Sub insertFile(ByVal filePath As String)
        Call writeBufferedStringToWord(True)
        Dim oRange As NetOffice.WordApi.Range
        oRange = wordDocument.Application.Selection.Range
        wordDocument.Application.Selection.InsertFile(filePath)
    End Sub

    Private Sub writeUserTextToWord(ByVal text As String, ByVal userColor As Color)
        Call writeBufferedStringToWord(False)
        Dim standardColor As NetOffice.WordApi.Enums.WdColor
        standardColor = wordDocument.Application.Selection.Font.Color
        ' VB's RGB packs red into the low byte, which matches Word's color format. Example: RGB(0,
        ' 0, 255) = 16711680 is blue.
        wordDocument.Application.Selection.Font.Color = RGB(userColor.R, userColor.G, userColor.B)
        wordDocument.Application.Selection.TypeText(text)
        ' The earlier color is restored so text typed afterwards is not colored.
        wordDocument.Application.Selection.Font.Color = standardColor
    End Sub

    ' Write the userText to the Word document
    Private Sub writeBufferedStringToWord(ByVal trimText As Boolean)
        If Not String.IsNullOrEmpty(ReportBuffer.BufferedString()) Then
            Dim hasBeenProcessed As Boolean = False
            If trimText Then
                ' Trimming can leave the buffer empty. In that case, when macros are off, a single
                ' space is still typed.
                ReportBuffer.BufferedString = ReportBuffer.BufferedString.Trim()
                If String.IsNullOrEmpty(ReportBuffer.BufferedString()) And Not MacrosEnabled Then
                    ReportBuffer.BufferedString = " "
                End If
            End If

            Dim maxCharacterLength As Integer = 30000
            ' Take only the first 30.000 characters
            If ReportBuffer.BufferedString.Length > maxCharacterLength Then
                ' Calculate the times it has to repeat that action
                Dim iRepeatStop As Integer = (ReportBuffer.BufferedString.Length - 1) \ maxCharacterLength
                For iRepeat As Integer = 0 To iRepeatStop
                    ' Characters still left from the start of this chunk, capped at one full chunk
                    ' below.
                    Dim helpStringLength As Integer = ReportBuffer.BufferedString.Length - (iRepeat * maxCharacterLength)
                    If helpStringLength >= maxCharacterLength Then
                        helpStringLength = maxCharacterLength
                    End If
                    Dim helpString As String = ReportBuffer.BufferedString.Substring(maxCharacterLength * iRepeat, helpStringLength)
                    wordDocument.Application.Selection.TypeText(helpString)
                Next

            Else
                wordDocument.Application.Selection.TypeText(ReportBuffer.BufferedString)
            End If

            ' The buffer is emptied only after everything has been typed into Word.
            ReportBuffer.BufferedString = ""
        End If
    End Sub

    Public Sub formatText(ByVal whichOne As String)
        whichOne = whichOne.ToLower()

        ' whichOne is lower-cased first, so CurrentHeading always holds the lower-case key.
        If ReportBuffer.CurrentHeading.Equals(whichOne) Then
            ' This text has already the right format

        Else
            ' Get the right Style correlating to the needed
            If Not HeadingListReport.ContainsKey(WordConstants.REPORT_HEADER_MAPPING_LIST(whichOne)) Then
                ' The Style does not exist in list.
                Return
            Else
                ' With the macro, the heading marker is buffered along with the text, so nothing
                ' needs flushing here. Without it, pending text must reach Word before the
                ' selection style changes, or that text would take the new style.
                If RWAMacroFormatHeadingEnabled Then

                Else
                    writeBufferedStringToWord(False)
                End If
                ' Set before the style is applied, so a failed style change still counts as the
                ' current heading.
                ReportBuffer.CurrentHeading = whichOne

                ' Macro only does not work with user heading but with correct changings to the macro and the standard template it will work
                Try
                    If RWAMacroFormatHeadingEnabled = True Then
                        ' Example: "h1" writes the marker for the mapped heading name. In
                        ' executeAllMacros, formatHeading turns that marker into the mapped Report
                        ' style.
                        addText("{<" & WordConstants.REPORT_HEADER_MAPPING_LIST(whichOne) & ">}")
                        Return

                    Else
                        wordDocument.Application.Selection.Style = wordDocument.Styles(HeadingListReport(WordConstants.REPORT_HEADER_MAPPING_LIST(whichOne)))
                    End If
                Catch ex As Exception
                End Try

            End If
        End If
    End Sub
#End Region


    Public Sub goToEnd()
        wordDocument.Application.Selection.EndKey(NetOffice.WordApi.Enums.WdUnits.wdStory)
    End Sub

    ' Initialize the actual Bookmark
    Public Sub setCurrentRange(ByVal bookId As String)
        ' Pending text is flushed first so that it lands at the old cursor position, not inside
        ' the bookmark.
        Call writeBufferedStringToWord(True)
        Dim endPosition As Integer
        Dim startPosition As Integer
        Dim startsInFirstSection As Boolean

        ' Get position of the bookmark
        Dim bookmarkRange As NetOffice.WordApi.Range
        bookmarkRange = wordDocument.Bookmarks(bookId).Range

        ' Get SectionNumber of the start of the bookmarkrange
        Dim tempSectionNumber As Integer = 1
        tempSectionNumber = bookmarkRange.Sections.First.Index

        ' Go to the section and let word handle the rest
        wordDocument.Application.Selection.GoTo(NetOffice.WordApi.Enums.WdGoToItem.wdGoToSection, NetOffice.WordApi.Enums.WdGoToDirection.wdGoToFirst, tempSectionNumber, "")

        ' If the Selection.StoryType is not equal to the bookmark range the Goto did not work.
        ' Do the Goto manually.
        If wordDocument.Application.Selection.StoryType <> bookmarkRange.StoryType Then
            With wordDocument.Application.ActiveWindow
                ' Close window's extra panes.
                If .View.SplitSpecial <> NetOffice.WordApi.Enums.WdSpecialPane.wdPaneNone Then
                    .Panes(2).Close()
                End If
                ' Ensure ActivePane is not in normal or outline view.
                If .ActivePane.View.Type = NetOffice.WordApi.Enums.WdViewType.wdNormalView Or .ActivePane.View.Type = NetOffice.WordApi.Enums.WdViewType.wdOutlineView Then .ActivePane.View.Type = NetOffice.WordApi.Enums.WdViewType.wdPrintView

                ' Set the view type to where the bookRange resides.
                Select Case bookmarkRange.StoryType
                    Case NetOffice.WordApi.Enums.WdStoryType.wdEndnotesStory : .ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekEndnotes
                    Case NetOffice.WordApi.Enums.WdStoryType.wdEvenPagesHeaderStory : .ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekEvenPagesHeader
                    Case NetOffice.WordApi.Enums.WdStoryType.wdEvenPagesFooterStory : .ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekEvenPagesFooter
                    Case NetOffice.WordApi.Enums.WdStoryType.wdFirstPageHeaderStory : .ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekFirstPageHeader
                    Case NetOffice.WordApi.Enums.WdStoryType.wdFirstPageFooterStory : .ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekFirstPageFooter
                    Case NetOffice.WordApi.Enums.WdStoryType.wdFootnotesStory : .ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekFootnotes
                    Case NetOffice.WordApi.Enums.WdStoryType.wdMainTextStory : .ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekMainDocument
                    Case NetOffice.WordApi.Enums.WdStoryType.wdPrimaryHeaderStory : .ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekPrimaryHeader
                    Case NetOffice.WordApi.Enums.WdStoryType.wdPrimaryFooterStory : .ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekPrimaryFooter
                    Case Else : .ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekMainDocument
                End Select
            End With
        End If

        startPosition = bookmarkRange.Start
        endPosition = bookmarkRange.End

        ' Some bookmarks does not fit under the sections. Hence in these cases this is necessary
        startsInFirstSection = False
        Try
            ' Selects the bookmark content so the next typed text replaces it (ReplaceSelection is
            ' on). On failure the selection stays where GoTo left it.
            wordDocument.Application.Selection.SetRange(startPosition, endPosition)
        Catch ex As Exception
        End Try

    End Sub


    Public Sub deleteCurrentRange(ByVal bookId As String)
        Try
            wordDocument.Bookmarks(bookId).Range.Delete()
        Catch ex As Exception
        End Try
    End Sub

    ' Hacks : This deletes some "other more funny" strings which can not be removed in another way. But be careful. This can delete text you would
    ' not want to delete.
    Public Sub deleteStrangeThings()
        ' Delete these marker characters in order to prevent ugly gaptexts
        Dim tempBool As Boolean = wordDocument.Content.Find.Execute("\@/  ", True, False, False, False, False, True, 1, Nothing, "", 2)
        tempBool = wordDocument.Content.Find.Execute("\@/ ", True, False, False, False, False, True, 1, Nothing, "", 2)
        tempBool = wordDocument.Content.Find.Execute("\@/", True, False, False, False, False, True, 1, Nothing, "", 2)

    End Sub

    Private Sub executeAllMacros()
        Logging.Logger.log(Me).Debug("MACRO REPLACING")
        Dim myDateTime As DateTime = DateTime.Now
        If RWAMacroImageSubstitutionEnabled Then
            ' Execute the Macro to replace the temporary pictures and userTextfields with rating pictures
            ExecuteRatingMacros(GlobalControlsHolder.TemporaryRatingFields)
            ExecuteRatingMacros(GlobalControlsHolder.TemporaryRatingPics)
            ExecuteRatingMacros(GlobalControlsHolder.TemporaryRatingAttributeFields)
            ExecuteRatingMacros(GlobalControlsHolder.TemporaryRatingAttributePics)
            ExecuteRatingMacros(GlobalControlsHolder.TemporaryProcessControls)

            If ShowLegendForCharts Or RWALegendPlaceholderWritten Then
                StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgMacroChartLegend

                Try
                    For Each element As KeyValuePair(Of String, String) In GlobalControlsHolder.ChartLegends
                        wordApplication.Run("imageSubstitution", "{<" & element.Key & ">}", element.Value)
                    Next
                Catch ex As Exception
                    Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorChartLegend
                    MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
                End Try

                ' Proceed the current element in the status bar
                If StatusBarValues.CurrentValue <= StatusBarValues.MaxValue - 1 Then
                    StatusBarValues.CurrentValue += 1
                End If
            End If
        End If

        If RWAMacroUserTextSubstitutionEnabled Then
            'Execute the Macro to replace the temporary userTextFields
            StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgMacroUserTexts
            Try
                wordApplication.Run("userTextSubstitution", "(\{\<start\>\})(?*)(\{\<end\>\})", "\2", RWAstdUserTextFieldColor.R, RWAstdUserTextFieldColor.G, RWAstdUserTextFieldColor.B)
            Catch ex As Exception
                Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorUserTexts
                MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
            End Try
            ' Proceed the current element in the status bar
            If StatusBarValues.CurrentValue <= StatusBarValues.MaxValue - 1 Then
                StatusBarValues.CurrentValue += 1
            End If
        End If

        ' All notes and all charts are inserted with one macro call each, using only the folder of
        ' the first temp file. The file names come from the placeholders.
        If RWAMacroInsertFileEnabled Then
            ' Execute the Macro insert Files.
            If RWARTFFilePaths.Count > 0 Then
                Dim filePath As String = Path.GetDirectoryName(RWARTFFilePaths.Item(0))
                StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgMacroInsertNotes
                Try
                    wordApplication.Run("insertFile", "(\{\<fileName=)(?*)(\>\})", filePath, "False")
                Catch ex As Exception
                    Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorInsertNotes
                    MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
                End Try
                ' Proceed the current element in the status bar
                If StatusBarValues.CurrentValue <= StatusBarValues.MaxValue - 1 Then
                    StatusBarValues.CurrentValue += 1
                End If
            End If

            If RWAChartFilePaths.Count > 0 Then
                Dim filePath As String = Path.GetDirectoryName(RWAChartFilePaths.Item(0))

                StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgMacroInsertCharts
                Try
                    wordApplication.Run("insertFile", "(\{\<imageFilePath=)(?*)(\>\})", filePath, "True")
                Catch ex As Exception
                    Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorInsertCharts
                    MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
                End Try

                ' Proceed the current element in the status bar
                If StatusBarValues.CurrentValue <= StatusBarValues.MaxValue - 1 Then
                    StatusBarValues.CurrentValue += 1
                End If

            End If
        End If

        ' Walks the headings in reverse key order. The UserValue entries are skipped here and
        ' handled by formatUserValue below.
        If RWAMacroFormatHeadingEnabled Then
            ' remove ur/uvn
            Dim keys As IList(Of String) = HeadingListReport.Keys
            For i = HeadingListReport.Count - 1 To 0 Step -1
                Dim sItem As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(keys(i), HeadingListReport(keys(i)))

                If sItem.Key.Equals("UserValue") Or sItem.Key.Equals("UserValueNotes") Then
                    ' Don´t modify user value and user value notes.
                Else
                    StatusBarValues.StatusText = String.Format(My.Resources.Resources.reportingStatusMsgMacroFormatHeading, sItem.Key)
                    Try
                        wordApplication.Run("formatHeading", "{<" & sItem.Key & ">}", sItem.Value)
                    Catch ex As Exception
                        Dim errorMessageString As String = String.Format(My.Resources.Resources.reportingMacroErrorFormatHeading, sItem.Key)
                        MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
                    End Try
                    ' Proceed the current element in the status bar
                    If StatusBarValues.CurrentValue <= StatusBarValues.MaxValue - 1 Then
                        StatusBarValues.CurrentValue += 1
                    End If
                End If
            Next


        End If

        If RWAMacroFormatUserValueEnabled Then

            ' Excecute formatUserValue only if RWAMacroFormatUserValueEnabled is true.
            For Each headingItem As KeyValuePair(Of String, String) In HeadingListReport
                If headingItem.Key.Equals("UserValue") Or headingItem.Key.Equals("UserValueNotes") Then
                    StatusBarValues.StatusText = String.Format(My.Resources.Resources.reportingStatusMsgMacroFormatHeading, headingItem.Key)
                    Try
                        ' handle uravalue and user Value NOTES, too. set as a macro keyword
                        wordApplication.Run("formatUserValue", "(\{\<" & headingItem.Key & "\>\})(?*)(\{\</" & headingItem.Key & "\>\})", headingItem.Value)
                    Catch ex As Exception
                        Dim errorMessageString As String = String.Format(My.Resources.Resources.reportingMacroErrorFormatHeading, headingItem.Key)
                        MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
                    End Try
                    ' Proceed the current element in the status bar
                    If StatusBarValues.CurrentValue <= StatusBarValues.MaxValue - 1 Then
                        StatusBarValues.CurrentValue += 1
                    End If
                    End If
            Next
        End If


        If RWAMacroLineSubstitutionEnabled Then
            'Execute the Macro to replace the lines
            StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgMacroInsertLines
            Try
                wordApplication.Run("lineSubstitution", "{<hr/>}")
            Catch ex As Exception
                Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorInsertLines
                MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
            End Try
            ' Proceed the current element in the status bar
            If StatusBarValues.CurrentValue <= StatusBarValues.MaxValue - 1 Then
                StatusBarValues.CurrentValue += 1
            End If
        End If

        If RWAMacroIdentifierRemoverEnabled Then
            StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgMacroRemoveEmptyIdentifier
            'EXECUTE the Macro to remove the identifierRemover. 
            Try
                wordApplication.Run("identifierRemover", "False")
            Catch ex As Exception
                Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorRemoveIdentifier
                MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
            End Try
        End If
        ' Repeats the macro while it returns a number above 1 that differs from the last call.
        ' Example: 5, 3, 3 stops at the second 3. A non-numeric result counts as 0 and ends the
        ' loop.
        If RWAMacroEmptyHeadingsRemoverEnabled Then
            StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgMacroRemoveEmptyHeadings
            'Execute the Macro to remove the emptyHeadings
            Try
                Dim iResult As Integer = 0
                Dim iResultBefore As Integer = 0
                Dim sResult As String
                ' repeat emptyHeadingsRemover until all possible empty headings are removed.
                Do
                    iResultBefore = iResult
                    sResult = CStr(wordApplication.Run("emptyHeadingsRemover", "dummy"))
                    If (IsNumeric(sResult)) Then
                        iResult = CType((sResult), Integer)
                        Logging.Logger.log(Me).Debug("EmptyHeadingsRemover at: " & iResult)
                    Else
                        iResult = 0
                    End If
                Loop While iResult > 1 And iResultBefore <> iResult

            Catch ex As Exception
                Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorRemoveEmptyHeadings
                MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
            End Try

        End If

        ' Same repetition as above, but it continues down to a result of 1, ending only at 0 or
        ' when the result repeats.
        If RWAMacroTooMuchLinesRemoverEnabled Then
        	StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgMacroRemoveTooMuchLines
            Try
                'Execute the Macro to remove too much lines
                Dim iResult As Integer = 0
                Dim iResultBefore As Integer = 0
                Dim sResult As String
                Do
                    iResultBefore = iResult
                    sResult = CStr(wordApplication.Run("tooMuchLinesRemover", "dummy"))
                    If (IsNumeric(sResult)) Then
                        iResult = CType((sResult), Integer)
                        Logging.Logger.log(Me).Debug("tooMuchLinesRemover at: " & iResult)
                    Else
                        iResult = 0

                    End If
                Loop While iResult > 0 And iResultBefore <> iResult

            Catch ex As Exception
                Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorRemoveTooMuchLines
                MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
            End Try
        End If

        ' The page count is used first; the word count is tried only if the page count fails.
        ' Above 999 pages or 499999 words, or if neither count is known, the table of contents is
        ' not updated and a message is shown.
        StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgUpdateToC
        Dim wordcount As Integer = -1
        Dim pagecount As Integer = -1
        Try
            pagecount = wordApplication.ActiveDocument.ComputeStatistics(NetOffice.WordApi.Enums.WdStatistic.wdStatisticPages)
            Logging.Logger.log(Me).Debug("######################################################################")

            Logging.Logger.log(Me).Debug(" Number of pages: " & pagecount)
            Logging.Logger.log(Me).Debug("######################################################################")
        Catch ex As Exception
            Logging.Logger.log(Me).Debug("Could not get the pagesCount")

            Try
                wordcount = wordApplication.ActiveDocument.Words.Count
                Logging.Logger.log(Me).Debug("######################################################################")
                Logging.Logger.log(Me).Debug(" Number of words: " & wordcount)
                Logging.Logger.log(Me).Debug("######################################################################")

            Catch ex2 As Exception
                Logging.Logger.log(Me).Debug("Could not get the words count")
            End Try
        End Try
        ' Update the table of contend only if the document is not to big
        If pagecount > -1 Then
            If pagecount > MAXIMUM_PAGES_NUMBER Then
                Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorUpdateToC
                MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)

            Else
                Try
                    wordApplication.Run("updateTableOfContents", "dummy")
                Catch ex As Exception
                    Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorUpdateToC
                    MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
                End Try
            End If
        ElseIf wordcount > -1 Then
            If wordcount > MAXIMUM_WORDS_NUMBER Then
                Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorUpdateToC
                MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)

            Else
                Try
                    wordApplication.Run("updateTableOfContents", "dummy")
                Catch ex As Exception
                    Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorUpdateToC
                    MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
                End Try
            End If

        Else
            ' If do not know if we can update the table of contend so not do it
            Dim errorMessageString As String = My.Resources.Resources.reportingMacroErrorUpdateToC
            MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
        End If

        ' Proceed the current element in the status bar
        If StatusBarValues.CurrentValue <= StatusBarValues.MaxValue - 1 Then
            StatusBarValues.CurrentValue += 1
        End If
        MainWindowModule.printTime("MACRO ZEUGS lasted", myDateTime)
    End Sub

    Private Sub ExecuteRatingMacros(ByVal myList As SortedList(Of String, String))
        ' Each key is the placeholder text written by addRatingField or addProcessControl, and its
        ' value is the image that replaces it. Example: "ratingPic" with "3" is written as
        ' "{<ratingPic3>}".
        For Each element As KeyValuePair(Of String, String) In myList
            ' If the key first 5 Letters are equal to "chart" then they are chartkeys and do not need to be replaced with a rating value
            If Not element.Key.StartsWith("chart") Then
                Logging.Logger.log(Me).Debug("Replacing for: " & element.Key)
                StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgMacroRatingField & " " & element.Key
                Try
                    wordApplication.Run("imageSubstitution", "{<" & element.Key & ">}", element.Value)
                Catch ex As Exception
                    Dim errorMessageString As String = String.Format(My.Resources.Resources.reportingMacroErrorRatingField, element.Key)
                    MessageBoxes.showInfoMessageBox(errorMessageString, My.Resources.Resources.reportingMacroErrorHeading)
                End Try
                ' Proceed the current element in the status bar
                If StatusBarValues.CurrentValue <= StatusBarValues.MaxValue - 1 Then
                    StatusBarValues.CurrentValue += 1
                End If
            End If
        Next
    End Sub

    Private Sub blub()
        Dim oRichTextBox As New System.Windows.Forms.RichTextBox
        Dim odata As Object = System.Windows.Forms.Clipboard.GetDataObject()

        With oRichTextBox
            .SelectAll()
            .Copy()
            .Select(.Text.Length, 1)
            .Paste()
        End With

        System.Windows.Forms.Clipboard.SetDataObject(odata)

    End Sub

    ' Add a word bookMark in order to be able to address the positions
    Private Sub addBookmark(ByVal bookId As String, ByVal content As String)
        ' The bookmark covers exactly the typed content: TypeText leaves the cursor at the end, so
        ' Selection.Start after typing is the end position.
        Dim bookStart, bookEnd As Integer

        bookStart = wordApplication.Selection.Start

        wordApplication.Selection.TypeText(content)
        bookEnd = wordApplication.Selection.Start

        ' Select the complete bookmarkContentText in order to generate the Bookmark
        wordApplication.Selection.SetRange(bookStart, bookEnd)


        wordDocument.Bookmarks.Add(bookId, wordApplication.Selection.Range)

        ' Go to the end of the bookmark in order to prevent setting it to anything
        wordApplication.Selection.SetRange(wordApplication.Selection.End, wordApplication.Selection.End)


    End Sub


    ' Close the Word Document
    Private Sub closeWithoutSaving()
        Try
            ' Puts the user's Word options back before Word is quit; a failure here does not stop
            ' the shutdown.
            switchAutoSpelling(True)
        Catch ex As Exception
            Logging.Logger.log(Me).Debug("WARNING: autospelling switcher does not work")
        End Try

        closeDocument()

        ' Close the Word Application
        Try
            wordApplication.Quit(False) ' SaveChanges = False weil dass unser Macro Absturz verursacht.
            wordApplication.Dispose()

        Catch ex As Exception
            ' when closing without saving Macro still running MACRO zeugs, haven´t figured out, better Macro would be to run before.
            ' Then this kind of error will not appear anymore,
        End Try
        ' Cleared so the next constructor starts a new Word and takes a fresh options snapshot.
        wordApplication = Nothing
    End Sub


    ' Close the Word Document
    Private Sub closeDocument()
        Try
            ' Closes without saving; the report is only saved through SaveAndClose.
            wordDocument.Close(False)
            wordDocument.Dispose()
        Catch ex As Exception ' No handling in here, this should not appear since a word document must be new
        End Try
        wordDocument = Nothing
    End Sub

    Public Sub SaveAndClose(ByVal closeWordApplication As Boolean)
        writeBufferedStringToWord(True)
        Try
            Dim window As NetOffice.WordApi.Window = wordDocument.Application.ActiveWindow
            ' Returns to the main document in case a header or footer bookmark was written last.
            window.ActivePane.View.SeekView = NetOffice.WordApi.Enums.WdSeekView.wdSeekMainDocument
        Catch ex As Exception
            Logging.Logger.log(Me).Debug("Could not set back the range to the wdMainDocument")
        End Try
        ' Execute all macros at the end of the Document

        executeAllMacros()

        ' Save the Word Document
        StatusBarValues.StatusText = My.Resources.Resources.reportingStatusMsgSaveFile
        ' Temp files are deleted only after executeAllMacros, whose insertFile calls still read
        ' them.
        Call deleteTempFiles()
        wordDocument.AttachedTemplate = New NetOffice.WordApi.Template    'Attach empty template to processed word-file

        ' Exception only happens in old implementations, hence because of this it should work without using closeDocument
        Try
            SaveFile()
        Catch ex As Exception
            ' Just dispose the Wordapplication itself and show a little hint.
            MessageBoxes.showErrorMessageBox("Could not save the file. Close Word while generating the Report!")
        End Try

        ' True quits the shared Word. False closes only this document and keeps Word running for
        ' the next report, which reuses it.
        If closeWordApplication Then 'When called for 1 assessment
            closeWithoutSaving()
        Else
            'When called for multipleAssessment
            closeDocument()
        End If
    End Sub

    Private Sub SaveFile()
        Try
            ' Saved in the Word 97-2003 .doc format. Errors are shown to the user here and not
            ' passed on.
            Dim FileFormat As Object = NetOffice.WordApi.Enums.WdSaveFormat.wdFormatDocument
            wordDocument.SaveAs(SaveFilePath, FileFormat)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ' Checks if a string is a new line or not
    Private Function isNewLine(ByVal stringToCheck As String) As Boolean
        ' Matches a full CRLF, or a lone CR or LF. A single Char argument is widened to String.
        If stringToCheck = Environment.NewLine Or stringToCheck = vbCr Or stringToCheck = vbLf Then
            Return True
        Else
            Return False
        End If
    End Function
   

End Class
End Namespace
