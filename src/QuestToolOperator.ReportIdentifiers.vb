' Builds the parsed layout trees that reports use for general questions and for identifier layout
' areas, and exposes the operator's state through interface properties. Each report entry point
' stores a ReportGenerator in QTOReportGenerator, runs one report or identifier lookup through it,
' and clears the field again if it created it. Layout assembly follows one pattern: read style and
' area strings with getLayoutAreaString, substitute field tags, wrap the content in the style
' parts, and parse the text into a LayoutNode tree with QuestToolHtmlParser. RegistryMergeName at
' the end only supplies fixed setting key names for merging, grouped into automatic and
' step-by-step options.
Imports System.IO
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Reporting
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.ChartingEngine
Imports Torrelio.QuestTool.BoilerPlates

Partial Public Class QuestToolOperator
  Implements IQuestToolOperator

  ''' <summary>
  ''' Process ids keyed by an integer; SortedList keeps keys ascending, so enumeration follows that
  ''' order. SortedProcesses returns this same list instance.
  ''' </summary>
  Private QTOSortedProcesses As New SortedList(Of Integer, String)
  ''' <summary>
  ''' General question ids in the same keyed, ascending form, returned as the same instance by
  ''' SortedGQs.
  ''' </summary>
  Private QTOSortedGQs As New SortedList(Of Integer, String)
  ''' <summary>
  ''' Processes selected for assessment, keyed by integer order and returned as the same instance by
  ''' AllProcessesToAssess.
  ''' </summary>
  Private QTOAllProcessesToAssess As New SortedList(Of Integer, String)
  ''' <summary>
  ''' Starts at 1, so the first general question row is row 1 until CurrentfillinGQrow is assigned.
  ''' </summary>
  Private QTOCurrentfillinGQrow As Integer = 1
  ''' <summary>
  ''' Setting it through the CurrentAssessmentUserValueChanged property also refreshes the window
  ''' title; writing the field directly does not.
  ''' </summary>
  Private QTOCurrentAssessmentUserValueChanged As Boolean = False
  Private QTOCurrentFillInProcessToDisplayIsVisible As Boolean = True
  Private QTOCurrentPreviewProcessToDisplayIsVisible As Boolean = True
  Private QTOAssessmentContainsAdvancedPractices As Boolean = False
  Private QTOAllFilledOut As Boolean = False

  ''' <summary>
  ''' The ToString text of each member (Main, Header, Footer) is the part name passed to
  ''' getLayoutAreaString to select one piece of a layout area.
  ''' </summary>
  Private Enum LayoutAreaPart
    Main
    Header
    Footer
  End Enum

  Private Enum passwordFormActionType
    createPassword
    removePassword
    askForPassword
  End Enum

#Region "report caller functions"

  ''' <summary>
  ''' Builds the general question layout for one process and stores both the raw layout text and its
  ''' parsed tree on reportProcess, which is then returned.
  ''' </summary>
  Private Function setupReportProcessGQ(ByVal processId As String,
                                        ByVal reportProcess As Reporting.IReportProcess) As Reporting.IReportProcess
    Dim tmpProc As Assessment.StandardTextsProcessDimension.Process
    tmpProc = New Assessment.StandardTextsProcessDimension.Process
    tmpProc.ProcessId = processId
    If tmpProc IsNot Nothing Then
      reportProcess.ProcessId = tmpProc.ProcessId
      ' The result is assigned back, so every later read of area strings uses the object this call
      ' returns.
      reportProcess = addAreaStringToCurrentProcess(reportProcess, Me.QTOAssessment.LayoutDefinitionGQ)
      Dim layoutString As String = ""
      Dim headerStyle As String
      Dim footerStyle As String
      Dim mainString As String
      Dim headerString As String
      Dim footerString As String
      Dim contentString As String
      Dim tmpStringBuilder As Text.StringBuilder
      Dim parser As New GuiParsing.QuestToolHtmlParser(Me)
      layoutString = ""
      ' Header and footer styles come from the shared StyleDefinitions.GQ area, not from the
      ' process, so every process gets the same outer wrapping.
      headerStyle = getLayoutAreaString("StyleDefinitions.GQ", reportProcess, LayoutAreaPart.Header.ToString)
      footerStyle = getLayoutAreaString("StyleDefinitions.GQ", reportProcess, LayoutAreaPart.Footer.ToString)
      mainString = getLayoutAreaString(tmpProc.ProcessId, reportProcess, LayoutAreaPart.Main.ToString)
      headerString = getLayoutAreaString(tmpProc.ProcessId, reportProcess, LayoutAreaPart.Header.ToString)
      footerString = getLayoutAreaString(tmpProc.ProcessId, reportProcess, LayoutAreaPart.Footer.ToString)
      ' Process text is joined in the order header, main, footer, and field tags are replaced once
      ' on the joined string rather than per part.
      tmpStringBuilder = New Text.StringBuilder
      tmpStringBuilder.Append(headerString)
      tmpStringBuilder.Append(mainString)
      tmpStringBuilder.Append(footerString)
      contentString = tmpStringBuilder.ToString()
      contentString = replaceFieldTagLayoutAreaPD(contentString, reportProcess, tmpProc, "")
      tmpStringBuilder = New Text.StringBuilder
      tmpStringBuilder.Append(headerStyle)
      tmpStringBuilder.Append(contentString)
      ' Two line breaks and a fixed text line separate the process content from the footer style.
      tmpStringBuilder.Append(System.Environment.NewLine)
      tmpStringBuilder.Append(System.Environment.NewLine)
      tmpStringBuilder.Append("%nbsp;")
      tmpStringBuilder.Append(System.Environment.NewLine)
      tmpStringBuilder.Append(footerStyle)
      layoutString = tmpStringBuilder.ToString()
      ' LayoutString is set first because the parser is given reportProcess.LayoutString rather
      ' than the local variable.
      reportProcess.LayoutString = layoutString
      reportProcess.RootNode = parser.ParseLayoutTextToTree(reportProcess.LayoutString, New GuiParsing.LayoutNode())
    End If
    Return reportProcess
  End Function

#End Region 'report caller functions

#Region "Report functions for identifiers"

  ''' <summary>
  ''' Creates a fresh generator, runs the requested report type, then clears the generator so the
  ''' next call starts over.
  ''' </summary>
  Public Sub generateReport(ByVal reportType As IQuestToolOperator.EnumReportType) Implements IQuestToolOperator.generateReport

    ' The ReportGenerator property reads this field, so it must be set before the Select;
    ' getIdentifiers and getTextForIdentifier find it non-Nothing while it is set and reuse it.
    Me.QTOReportGenerator = New Reporting.ReportGenerator(Me)

    Select Case reportType
      Case IQuestToolOperator.EnumReportType.HTMLReport
        ReportGenerator.generateThreadedHTMLReport()
      Case IQuestToolOperator.EnumReportType.PowerPointReport
        ReportGenerator.generateThreadedPowerPointReport()
      Case IQuestToolOperator.EnumReportType.WordReport
        ReportGenerator.generateThreadedWordReport()
      Case IQuestToolOperator.EnumReportType.ExcelReport
        ReportGenerator.GenerateExcelReport()
      ' MS Excel output runs only when ExcelInstalled returns True; otherwise nothing is generated
      ' and no message is raised here.
      Case IQuestToolOperator.EnumReportType.MSExcelReport
        If ReportGenerator.ExcelInstalled() Then
          ReportGenerator.GenerateMSExcelReport()
        End If
    End Select

    ' Cleared after every report type, including an unmatched type or a skipped MS Excel run.
    Me.QTOReportGenerator = Nothing

  End Sub

  ''' <summary>
  ''' Reuses a generator that already exists; otherwise creates one for this call only. The flag is
  ''' False exactly when this method created the generator, and only then is the field cleared
  ''' afterwards.
  ''' </summary>
  Public Sub getIdentifiers() Implements IQuestToolOperator.getIdentifiers
    Dim doReportGeneratorInitCleanup As Boolean = True
    If IsNothing(ReportGenerator) Then
      Me.QTOReportGenerator = New Reporting.ReportGenerator(Me)
      doReportGeneratorInitCleanup = False
    End If
    ReportGenerator.getAllIdentifiers()
    If Not doReportGeneratorInitCleanup Then
      QTOReportGenerator = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Same reuse-or-create pattern as getIdentifiers: an existing generator stays in place, while
  ''' one created here is cleared before returning the text.
  ''' </summary>
  Public Function getTextForIdentifier(ByVal identifier As String) As String Implements IQuestToolOperator.getTextForIdentifier

    Dim identifierText As String = ""
    Dim doReportGeneratorInitCleanup As Boolean = True
    If IsNothing(ReportGenerator) Then
      Me.QTOReportGenerator = New Reporting.ReportGenerator(Me)
      doReportGeneratorInitCleanup = False
    End If

    identifierText = ReportGenerator.getTextForIdentifier(identifier)

    If Not doReportGeneratorInitCleanup Then
      QTOReportGenerator = Nothing
    End If

    Return identifierText
  End Function

  ''' <summary>
  ''' Builds one parsed layout tree per layout area of reportProcess and stores it in
  ''' IdentifierLayouts under the area's id, choosing the main text by whether the id belongs to the
  ''' process or capability dimension layouts.
  ''' </summary>
  Public Sub addLayoutsDictForIdentifier(ByRef reportProcess As ReportIdentifierProcess) Implements IQuestToolOperator.addLayoutsDictForIdentifier
    Dim currentProcess As Assessment.StandardTextsProcessDimension.Process
    currentProcess = QTOAssessment.StandardTextsPD.Processes.Item(reportProcess.ProcessId)
    Dim PDGQLayoutIdList As List(Of String)
    PDGQLayoutIdList = New List(Of String)
    ' Ids of all process dimension area layouts. An id that is also in the capability list takes
    ' the process branch, because that list is tested first.
    For Each layout As Assessment.Layout.AreaLayout In Assessment.LayoutDefinitionPD.AreaLayoutList.Values
      PDGQLayoutIdList.Add(layout.AreaLayoutId)
    Next
    Dim CDGQLayoutIdList As List(Of String)
    CDGQLayoutIdList = New List(Of String)
    For Each layout As Assessment.Layout.AreaLayout In Assessment.LayoutDefinitionCD.AreaLayoutList.Values
      CDGQLayoutIdList.Add(layout.AreaLayoutId)
    Next

    ' An unknown process id leaves IdentifierLayouts unchanged.
    If Not IsNothing(currentProcess) Then
      Dim parser As New GuiParsing.QuestToolHtmlParser(Me)
      For Each layoutArea As GuiParsing.CurrentProcessLayout In reportProcess.LayoutAreas
        Dim layoutString As String = ""
        Dim headerStyle As String
        Dim footerStyle As String
        Dim mainString As String
        Dim recognizeString As String
        ' These style and template strings depend only on reportProcess, so every pass of the loop
        ' reads the same values.
        headerStyle = getLayoutAreaString("StyleDefinitions.PD", reportProcess, LayoutAreaPart.Header.ToString)
        footerStyle = getLayoutAreaString("StyleDefinitions.PD", reportProcess, LayoutAreaPart.Footer.ToString)
        mainString = ""
        ' Template text of the generic AnyPD area (header, main, footer), searched below for field
        ' tags that point at the current layout area.
        recognizeString = getLayoutAreaString("AnyPD.PD", reportProcess, LayoutAreaPart.Header.ToString) +
                          getLayoutAreaString("AnyPD.PD", reportProcess, LayoutAreaPart.Main.ToString) +
                          getLayoutAreaString("AnyPD.PD", reportProcess, LayoutAreaPart.Footer.ToString)
        Dim recognizeStringCD As String
        recognizeStringCD = getLayoutAreaString("AnyCD.CD", reportProcess, LayoutAreaPart.Header.ToString) +
                          getLayoutAreaString("AnyCD.CD", reportProcess, LayoutAreaPart.Main.ToString) +
                          getLayoutAreaString("AnyCD.CD", reportProcess, LayoutAreaPart.Footer.ToString)
        If PDGQLayoutIdList.Contains(layoutArea.AreaLayoutId) Then

          ' Matches an empty LayoutArea field tag for this area id; the other attribute values
          ' must fit \W*\w*\W*\w*, e.g. "1" or "-1.2" (- then 1 then . then 2).
          Dim regEx As New System.Text.RegularExpressions.Regex("<field displayLevel=""\W*\w*\W*\w*"" fieldType=""LayoutArea"" fieldId=""" +
                                                                layoutArea.AreaLayoutId + """ objectNumber=""\W*\w*\W*\w*"" " +
                                                                "processAttributeNumber=""\W*\w*\W*\w*"">\s*</field>")
          ' If the template refers to this area, only the matched tags, one per line, become the
          ' main text; otherwise the area's own header, main and footer HTML is used.
          If regEx.IsMatch(recognizeString) Then
            Dim matches As System.Text.RegularExpressions.MatchCollection
            matches = regEx.Matches(recognizeString)
            Dim tmp As String = ""
            For Each match As System.Text.RegularExpressions.Match In matches
              tmp = tmp + match.Value + System.Environment.NewLine
            Next
            mainString = tmp
          Else
            mainString = layoutArea.HeaderHtmlString + layoutArea.MainHtmlString + layoutArea.FooterHtmlString
          End If
          ' A failed substitution leaves an empty main text, so the area still gets a tree with
          ' only the style parts and the loop continues.
          Try
            mainString = replaceFieldTagLayoutAreaPD(mainString, reportProcess, currentProcess, "")
          Catch ex As Exception
            mainString = ""
          End Try
        ElseIf CDGQLayoutIdList.Contains(layoutArea.AreaLayoutId) Then

          ' Same tag pattern as the process branch, checked against the AnyCD template instead.
          Dim regEx As New System.Text.RegularExpressions.Regex("<field displayLevel=""\W*\w*\W*\w*"" fieldType=""LayoutArea"" fieldId=""" +
                      layoutArea.AreaLayoutId + """ objectNumber=""\W*\w*\W*\w*"" " +
                      "processAttributeNumber=""\W*\w*\W*\w*"">\s*</field>")
          If regEx.IsMatch(recognizeStringCD) Then
            Dim matches As System.Text.RegularExpressions.MatchCollection
            matches = regEx.Matches(recognizeStringCD)
            Dim tmp As String = ""
            For Each match As System.Text.RegularExpressions.Match In matches
              tmp = tmp + match.Value + System.Environment.NewLine
            Next
            mainString = tmp
          Else
            mainString = layoutArea.HeaderHtmlString + layoutArea.MainHtmlString + layoutArea.FooterHtmlString
          End If
          Dim count2Answer As Integer = 0

          Dim CDStringBuilder As New Text.StringBuilder
          ' get the process attribute's slider; a process attribute above the maximum capability level is not applicable
          ' only when the attribute's capability level is not above CLmax its text is added

          Dim listOfOrderedParsedCDs As New SortedList

          For Each PAttributeEntry As DictionaryEntry In QTOAssessment.StandardTextsCD.ProcessAttributes

            Dim currentProcessAttribute As Assessment.StandardTextsCapabilityDimension.ProcessAttrib
            currentProcessAttribute = PAttributeEntry.Value
            CDStringBuilder.Append(System.Environment.NewLine)

            Dim processAttributeBelongstoSliderId = currentProcessAttribute.Belongs2slider
            ' Level 1 applies when no slider has the attribute's Belongs2slider id; the first
            ' matching slider ends the search.
            Dim ClmaxForApplicableProcessAttribute As String = 1
            For cl As Integer = 0 To QTOAssessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1
              Dim tmpSlider As Assessment.GlobalSettings.Slider = CType(QTOAssessment.GlobalAssessmentSettings.Sliders.Slider(cl), Assessment.GlobalSettings.Slider)

              If tmpSlider.SliderId.Equals(processAttributeBelongstoSliderId) Then
                ClmaxForApplicableProcessAttribute = tmpSlider.CapLevel
                Exit For
              End If
            Next

            ' CLmax user value for this process; an empty or missing value falls back to
            ' MaxAssessedCapabilityLevel from the user settings.
            Dim Clmaxmaxreached As String = GetUserValue("CLmax", currentProcess.ProcessId, currentProcess.ProcessId)

            If String.IsNullOrEmpty(Clmaxmaxreached) Then
              Clmaxmaxreached = Me.QTOUserSettings.MaxAssessedCapabilityLevel
            End If
            ' Only attributes whose slider level does not exceed the reached maximum get their own
            ' parsed copy of the main text; e.g. with CLmax 2, an attribute on a level 3 slider is
            ' left out.
            If ClmaxForApplicableProcessAttribute <= Clmaxmaxreached Then

              Dim parsedCD As String = replaceFieldTagLayoutAreaCD(mainString, reportProcess, currentProcessAttribute, currentProcess, "")
              listOfOrderedParsedCDs.Add(PAttributeEntry.Key, parsedCD)
              count2Answer = count2Answer + 1
            End If

          Next
          For insertIndex As Integer = 1 To listOfOrderedParsedCDs.Count - 1
            Dim drinProcAttribLayouts As String = listOfOrderedParsedCDs.GetByIndex(insertIndex)
            CDStringBuilder.Append(drinProcAttribLayouts)
          Next

          ' The builder holds one line break per attribute, from the top of the attribute loop,
          ' followed by the selected parsed texts.
          mainString = CDStringBuilder.ToString()

        End If

        ' An area id in neither list keeps an empty main text, so its tree holds only the style
        ' parts.
        layoutString = headerStyle + mainString + footerStyle
        Dim layoutAreanode As GuiParsing.LayoutNode
        layoutAreanode = parser.ParseLayoutTextToTree(layoutString, New GuiParsing.LayoutNode())
        ' The parsed tree is placed under an extra parent node, and that parent is what
        ' IdentifierLayouts stores.
        Dim layoutAreaDictNode As New GuiParsing.LayoutNode()
        layoutAreaDictNode.ChildNodes.Add(layoutAreanode)
        ' The first entry for an area id is kept; a repeated id is only logged at debug level.
        If Not reportProcess.IdentifierLayouts.ContainsKey(layoutArea.AreaLayoutId) Then
          reportProcess.IdentifierLayouts.Add(layoutArea.AreaLayoutId, layoutAreaDictNode)
        Else
          Logger.log(Me).Debug("Identifier LayoutsDict already contains a  " + layoutArea.AreaLayoutId)
        End If
      Next
      parser = Nothing
    End If
  End Sub


  ''' <summary>
  ''' Returns the process objects of one layout area as a list from object number to object id,
  ''' leaving out objects whose Has2beanswered setting is "2".
  ''' </summary>
  Public Function getItemsForGenericIdentifier(ByRef reportProcess As ReportIdentifierProcess, ByVal layoutIdentifier As String) As SortedList(Of Integer, String) Implements IQuestToolOperator.getItemsForGenericIdentifier
    Dim cntExcludedProcObj As Integer
    Dim currentProcess As Assessment.StandardTextsProcessDimension.Process
    currentProcess = QTOAssessment.StandardTextsPD.Processes.Item(reportProcess.ProcessId)

    cntExcludedProcObj = 0


    getItemsForGenericIdentifier = New SortedList(Of Integer, String)
    For Each ProcessObjectEntry As DictionaryEntry In currentProcess.ProcessObjects
      Dim procObject As Assessment.StandardTextsProcessDimension.ProcessObject = ProcessObjectEntry.Value
      ' Objects of other layout areas are skipped.
      If procObject.AreaLayoutId.Equals(layoutIdentifier) Then
        Dim to_be_acounted As Boolean = True
        ' process attribut must not be processed, if are there attributes which are 'not applicable' then dont output them.
        Dim isnotapplicable As String = GetSettingsFieldsValue(currentProcess, "Has2beanswered",
                                                               procObject.ProcessObjectId, procObject.ProcessAttribId)
        ' Only the exact value "2" excludes an object; any other returned text, including an empty
        ' one, keeps it.
        If isnotapplicable.Equals("2") Then to_be_acounted = False
        If to_be_acounted Then
          cntExcludedProcObj = cntExcludedProcObj + 1
          ' Keys are ProcessObjectNumber converted with CInt, so the result is ordered numerically
          ' (2 before 10); two objects with the same number would make Add throw.
          getItemsForGenericIdentifier.Add(CInt(procObject.ProcessObjectNumber), procObject.ProcessObjectId)
        End If
      End If
    Next
  End Function

#End Region 'Report functions for identifiers

#Region "Properties"

  Public Property BoilerPlates As BoilerPlates.BoilerPlates Implements IQuestToolOperator.BoilerPlates
    Get
      Return pBoilerPlates
    End Get
    Set(value As BoilerPlates.BoilerPlates)
      pBoilerPlates = value
    End Set
  End Property

  Public Property ToolSettings As QuestToolSettings Implements IQuestToolOperator.ToolSettings
    Get
      Return QTOToolSettings
    End Get
    Set(ByVal value As QuestToolSettings)
      QTOToolSettings = value
    End Set
  End Property

  Public Property Assessment As CurrentQuestAssessment Implements IQuestToolOperator.Assessment
    Get
      Return QTOAssessment
    End Get
    Set(ByVal value As CurrentQuestAssessment)
      QTOAssessment = value
    End Set
  End Property

  Public Property UserSettings As UserSettings Implements IQuestToolOperator.UserSettings
    Get
      Return QTOUserSettings
    End Get
    Set(ByVal value As UserSettings)
      QTOUserSettings = value
    End Set
  End Property

  Public Property ReportMappingData As ReportMappingData Implements IQuestToolOperator.ReportMappingData
    Get
      Return QTOReportMappingData
    End Get
    Set(ByVal value As ReportMappingData)
      QTOReportMappingData = value
    End Set
  End Property

  Public Property CurrentSecondScreenProcess As GuiParsing.CurrentSecondScreenProcess Implements IQuestToolOperator.CurrentSecondScreenProcess
    Get
      Return _CurrentSecondScreenProcess
    End Get
    Set(value As GuiParsing.CurrentSecondScreenProcess)
      _CurrentSecondScreenProcess = value
    End Set
  End Property

  Public Property CurrentProcess As CurrentFillInProcess Implements IQuestToolOperator.CurrentProcess
    Get
      Return QTOCurrentProcess
    End Get
    Set(ByVal value As CurrentFillInProcess)
      QTOCurrentProcess = value
    End Set
  End Property

  Public Property CurrentPreviewProcess As CurrentPreviewProcess Implements IQuestToolOperator.CurrentPreviewProcess
    Get
      Return QTOPreviewProcess
    End Get
    Set(ByVal value As CurrentPreviewProcess)
      QTOPreviewProcess = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the list held by the operator, not a copy, so a caller's changes affect the operator's
  ''' own state.
  ''' </summary>
  Public ReadOnly Property SortedProcesses As SortedList(Of Integer, String) Implements IQuestToolOperator.SortedProcesses
    Get
      Return QTOSortedProcesses
    End Get
  End Property

  Public ReadOnly Property SortedGQs As SortedList(Of Integer, String) Implements IQuestToolOperator.SortedGQs
    Get
      Return QTOSortedGQs
    End Get
  End Property

  Public ReadOnly Property AllProcessesToAssess As SortedList(Of Integer, String) Implements IQuestToolOperator.AllProcessesToAssess
    Get
      Return QTOAllProcessesToAssess
    End Get
  End Property

  Public Property UserDictionaryPath As String Implements IQuestToolOperator.UserDictionaryPath
    Get
      Return QTODictPath
    End Get
    Set(ByVal value As String)
      QTODictPath = value
    End Set
  End Property

  Public Property CurrentfillinGQrow As Integer Implements IQuestToolOperator.CurrentfillinGQrow
    Get
      Return QTOCurrentfillinGQrow
    End Get
    Set(ByVal value As Integer)
      QTOCurrentfillinGQrow = value
    End Set
  End Property

  Public Property ChartingEngine As QuestChartingEngine Implements IQuestToolOperator.ChartingEngine
    Get
      Return QTOChartingEngine
    End Get
    Set(ByVal value As QuestChartingEngine)
      QTOChartingEngine = value
    End Set
  End Property

  Public ReadOnly Property BackupAssessmentThread As Threading.Thread Implements IQuestToolOperator.BackupAssessmentThread
    Get
      Return QTOBackupAssessmentThread
    End Get
  End Property

  Public Property AllFilledOut As Boolean Implements IQuestToolOperator.AllFilledOut
    Get
      Return QTOAllFilledOut
    End Get
    Set(value As Boolean)
      QTOAllFilledOut = value
    End Set
  End Property

  ''' <summary>
  ''' Besides storing the flag, refreshes the window title, but only while an assessment is loaded.
  ''' </summary>
  Public Property CurrentAssessmentUserValueChanged As Boolean Implements IQuestToolOperator.CurrentAssessmentUserValueChanged
    Get
      Return QTOCurrentAssessmentUserValueChanged
    End Get
    Set(ByVal value As Boolean)
      QTOCurrentAssessmentUserValueChanged = value
      If Not IsNothing(QTOAssessment) Then
        ' Without a saved path the title uses the newAssessment resource text; otherwise it uses
        ' the file name without extension, e.g. audit.qst shows as audit.
        Dim assessmentName As String = My.Resources.Resources.newAssessment
        If Not String.IsNullOrEmpty(Me.Assessment.AssessmentPath) Then
          assessmentName = System.IO.Path.GetFileNameWithoutExtension(Me.Assessment.AssessmentPath)
        End If
        MainWindowGui.setToolnameInWindow(assessmentName, value)
      End If
    End Set
  End Property

  Public Property CurrentFillInProcessToDisplayIsVisible As Boolean Implements IQuestToolOperator.CurrentFillInProcessToDisplayIsVisible
    Get
      Return Me.QTOCurrentFillInProcessToDisplayIsVisible
    End Get
    Set(ByVal value As Boolean)
      Me.QTOCurrentFillInProcessToDisplayIsVisible = value
    End Set
  End Property

  Public Property CurrentPreviewProcessToDisplayIsVisible As Boolean Implements IQuestToolOperator.CurrentPreviewProcessToDisplayIsVisible
    Get
      Return Me.QTOCurrentPreviewProcessToDisplayIsVisible
    End Get
    Set(ByVal value As Boolean)
      Me.QTOCurrentPreviewProcessToDisplayIsVisible = value
    End Set
  End Property


  ''' <summary>
  ''' Read-only; each report method above that creates the generator clears it again before
  ''' returning.
  ''' </summary>
  Public ReadOnly Property ReportGenerator As Reporting.ReportGenerator Implements IQuestToolOperator.ReportGenerator
    Get
      Return Me.QTOReportGenerator
    End Get
  End Property


#End Region 'Properties

  ''' <summary>
  ''' Yes, No and Undefined are fixed at 0, 1 and 2, so an integer 2 converts back to Undefined.
  ''' </summary>
  Public Enum FormatState As Integer
    Yes = 0
    No = 1
    Undefined = 2
  End Enum
End Class


''' <summary>
''' Holds the fixed names of the merge settings as shared strings exposed through read-only shared
''' properties; the class only groups these names and holds no other state.
''' </summary>
Public NotInheritable Class RegistryMergeName


#Region "Registry Key Names"

  ''' <summary>
  ''' Begins with a backslash so it can be appended directly to a parent key path.
  ''' </summary>
  Private Shared pMergeSubPath As String = "\merging"

  Private Shared pKeyPathToFile As String = "pathToFile"
  Private Shared pKeyPrefixCurrent As String = "prefixCurrent"
  Private Shared pKeyPrefixMergeFile As String = "prefixMergeFile"
  Private Shared pKeyCombineNotes As String = "combineNotes"
  Private Shared pKeyAppendPrefixToNotes As String = "appendPrefixToNotes"
  Private Shared pKeyIncludeRatings As String = "includeRatings"
  Private Shared pKeyIncludeNotes As String = "includeNotes"
  Private Shared pKeyIncludeInspections As String = "includeInspections"
  Private Shared pKeyIncludeAttributeRating As String = "includeAttributeRating"
  ''' <summary>
  ''' The stored name (onlyWhenFirstEmpty) differs from the field and property name, so search
  ''' stored settings by this string, not by the property name.
  ''' </summary>
  Private Shared pKeyOnlyWhenFirstIsEmpty As String = "onlyWhenFirstEmpty"
  ''' <summary>
  ''' Stored as priorityAutoMerge, shorter than the property name KeyPriortyAutomaticMerge.
  ''' </summary>
  Private Shared pKeyPriortyAutomaticMerge As String = "priorityAutoMerge"
  ''' <summary>
  ''' Stored as appendValuesAutomaticMerge, although the property is called
  ''' KeyAppendValuesToFirstProcess.
  ''' </summary>
  Private Shared pKeyAppendValuesToFirstProcess As String = "appendValuesAutomaticMerge"
  Private Shared pKeyWhatToMergeAutomatic As String = "whatToMergeAutomatic"
  ''' <summary>
  ''' Automatic and step-by-step merging use separate names for the general question option
  ''' (includeGQAuto here, includeGQStepByStep below), so each mode keeps its own value.
  ''' </summary>
  Private Shared pKeyIncludeGeneralQuestionsAutomatic As String = "includeGQAuto"
  Private Shared pKeyIncludeChartingValuesAutomatic As String = "includeChartingValuesAuto"


  Private Shared pKeyStepByStepScope As String = "stepByStepScope"

  Private Shared pKeyWhatToMergeStepByStep As String = "whatToMergeStepByStep"
  Private Shared pKeyIncludeGeneralQuestionsStepByStep As String = "includeGQStepByStep"

  Private Shared pKeySelectedTab As String = "selectedTab"

  ''' <summary>
  ''' Private constructor, so the class cannot be instantiated and is used only through its shared
  ''' properties.
  ''' </summary>
  Private Sub New()

  End Sub

#End Region ' Registry Key Names

#Region "Subpath Merging"
  ''' <summary>
  ''' The only path value here; all other members return names of single settings.
  ''' </summary>
  Public Shared ReadOnly Property MergeSubPath As String
    Get
      Return pMergeSubPath
    End Get
  End Property

#End Region 'Subpath Merging

#Region "automatic merging"

  ''' <summary>
  ''' Settings for automatic merging start here and run through KeyIncludeChartingValuesAutomatic.
  ''' </summary>
  Public Shared ReadOnly Property KeyPrefixCurrent As String
    Get
      Return pKeyPrefixCurrent
    End Get
  End Property

  Public Shared ReadOnly Property KeyPrefixMergeFile As String
    Get
      Return pKeyPrefixMergeFile
    End Get
  End Property

  Public Shared ReadOnly Property KeyCombineNotes As String
    Get
      Return pKeyCombineNotes
    End Get
  End Property

  Public Shared ReadOnly Property KeyAppendPrefixToNotes As String
    Get
      Return pKeyAppendPrefixToNotes
    End Get
  End Property

  ''' <summary>
  ''' Declared with the automatic group, although its field is listed first among the key names.
  ''' </summary>
  Public Shared ReadOnly Property KeyPathToFile As String
    Get
      Return pKeyPathToFile
    End Get
  End Property

  Public Shared ReadOnly Property KeyIncludeRatings As String
    Get
      Return pKeyIncludeRatings
    End Get
  End Property

  Public Shared ReadOnly Property KeyIncludeNotes As String
    Get
      Return pKeyIncludeNotes
    End Get
  End Property

  Public Shared ReadOnly Property KeyIncludeInspections As String
    Get
      Return pKeyIncludeInspections
    End Get
  End Property

  Public Shared ReadOnly Property KeyIncludeAttributeRating As String
    Get
      Return pKeyIncludeAttributeRating
    End Get
  End Property

  Public Shared ReadOnly Property KeyOnlyWhenFirstIsEmpty As String
    Get
      Return pKeyOnlyWhenFirstIsEmpty
    End Get
  End Property
  Public Shared ReadOnly Property KeyPriortyAutomaticMerge As String
    Get
      Return pKeyPriortyAutomaticMerge
    End Get
  End Property
  Public Shared ReadOnly Property KeyAppendValuesToFirstProcess As String
    Get
      Return pKeyAppendValuesToFirstProcess
    End Get
  End Property
  Public Shared ReadOnly Property KeyWhatToMergeAutomatic As String
    Get
      Return pKeyWhatToMergeAutomatic
    End Get
  End Property
  ''' <summary>
  ''' Automatic counterpart of KeyIncludeGeneralQuestionsStepByStep; the two names differ, so the
  ''' two modes never overwrite each other's value.
  ''' </summary>
  Public Shared ReadOnly Property KeyIncludeGeneralQuestionsAutomatic As String
    Get
      Return pKeyIncludeGeneralQuestionsAutomatic
    End Get
  End Property
  Public Shared ReadOnly Property KeyIncludeChartingValuesAutomatic As String
    Get
      Return pKeyIncludeChartingValuesAutomatic
    End Get
  End Property

#End Region 'automatic merging

#Region "step-by-step merging"


  ''' <summary>
  ''' Settings for step-by-step merging start here; they are read through the same kind of shared
  ''' read-only properties as the automatic ones.
  ''' </summary>
  Public Shared ReadOnly Property KeyStepByStepScope As String
    Get
      Return pKeyStepByStepScope
    End Get
  End Property
  Public Shared ReadOnly Property KeyWhatToMergeStepByStep As String
    Get
      Return pKeyWhatToMergeStepByStep
    End Get
  End Property

  Public Shared ReadOnly Property KeyIncludeGeneralQuestionsStepByStep As String
    Get
      Return pKeyIncludeGeneralQuestionsStepByStep
    End Get
  End Property

  ''' <summary>
  ''' Stored as selectedTab; placed in the step-by-step region along with its field, which sits
  ''' apart from the other key names.
  ''' </summary>
  Public Shared ReadOnly Property KeySelectedTab As String
    Get
      Return pKeySelectedTab
    End Get
  End Property

#End Region ' step-by-step merging

End Class
