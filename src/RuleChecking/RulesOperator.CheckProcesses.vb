' Runs the rule checks over one process or over all processes and turns the results into counts,
' menu captions, grid row heights and percentages. The TryParse functions read the rules from an
' XML file into RulesAvailableInXml, clear RulesListForLevelOneCheck and call NewRulesOperator.
' CheckAllProcesses resets every total, then calls CheckCurrentProcess once per process, and
' CheckCurrentProcess hands each process to CheckLevelOneConditions. AddViolation keeps
' module-level tallies: plain dictionaries for the current process and AP_ dictionaries for the
' all-processes summary that GetAPPercentages reads. The flag CheckAllProcessesToAssess decides
' whether CheckCurrentProcess clears the grid and totals on each call or lets them build up across
' processes.
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Constants
Imports System.IO
Imports Torrelio.QuestTool.CoreAssessmentData
Imports System.Xml
Imports System.Xml.Serialization
Imports Torrelio.QuestTool.Spice4Aspice
Imports System.Reflection
Imports Torrelio.Activation


Namespace RuleChecking
Partial Public Module RulesOperator


    ' #############################################################################
    ' ### Function GetAPPercentages
    ' ###   Used for displaying All Processes Passed All rules Webpage (Percentages)
    ' ### Input: Type of Percentage: e.g. Errors / Warnings / Determined / Indetermined /NotApplicable
    ' #############################################################################
    Private Function GetAPPercentages(ByVal type As String) As Single

        ' ### Init Function Result
        tempPercentageValue = 0

        ' Each of these dictionaries maps a key to a count, so summing its Values gives the total
        ' number of checks of that kind across all processes; for ignored checks the key is a
        ' (rule, process) pair, so each process counts separately.
        Dim sumapplicablerules As Integer
        Dim sumrulesnotapplicable As Integer
        Dim sumlistamounterrors As Integer
        Dim sumlistamountwarnings As Integer
        Dim sumlistamountignored As Integer
        Dim sumlistamountindetermined As Integer

        ' ### Rules NOT applicable at all (through other Conditions (e.g. CL))
        sumrulesnotapplicable = AP_RulesNotApplicableInXml.Sum(Function(a) a.Value)

        ' ### Rules applicable AllProcesses list + NotApplicable List for Calculation of "Total Amount" of Rule Checks
        sumapplicablerules = AP_RulesApplicableList.Sum(Function(a) a.Value)

        ' ### Rules Passed
        Dim sumlistamountpassed As Integer = AP_RulesPassedList.Sum(Function(a) a.Value)
        ' ### Takes all Rule Checks marked Satisfied.
        ' ### Be aware that these Rules may be in AP_RulesViolatedList but not AP_MandatoryRulesViolatedList

        ' ### Errors,Warnings,Ignored of All Processes Passed All Rules List
        sumlistamounterrors = AP_ListAmountofErrors.Sum(Function(a) a.Value)
        ' Warnings and ignored checks are summed the same way; ignored checks also enter the
        ' denominator below, while errors and warnings do not.
        sumlistamountwarnings = AP_ListAmountofWarnings.Sum(Function(a) a.Value)
        sumlistamountignored = AP_ListAmountofIgnored.Sum(Function(a) a.Value)

        ' ### Indetermined of All Processes Passed All Rules List
        sumlistamountindetermined = AP_ListAmountofIndetermined.Sum(Function(a) a.Value)

        ' ### Result of addition
        Dim sum As Integer = sumapplicablerules + sumrulesnotapplicable + sumlistamountignored

        ' ### Calculation of Percentages
        If sum > 0 Then
            ' The denominator is applicable + not applicable + ignored checks, and a sum of 0
            ' skips this block so the result is 0. The product 100.0F * count is a Single, so the
            ' division does not truncate. Example: 40 applicable, 8 not applicable and 2 ignored
            ' give 50; 30 passed then give 60 for CheckedAndPassed, and the 8 not applicable give
            ' 16.
            Select Case type
                Case "CheckedAndPassed"
                    tempPercentageValue = 100.0F * (sumlistamountpassed) / sum
                Case "NotApplicable"
                    tempPercentageValue = 100.0F * (sumrulesnotapplicable) / sum
                Case "Errors"
                    tempPercentageValue = 100.0F * (sumlistamounterrors) / sum
                Case "Warnings"
                    tempPercentageValue = 100.0F * (sumlistamountwarnings) / sum
                Case "Ignored"
                    tempPercentageValue = 100.0F * (sumlistamountignored) / sum
                Case "Indetermined"
                    tempPercentageValue = 100.0F * (sumlistamountindetermined) / sum
                ' Any type string not listed leaves the value at 0, the same result as an empty
                ' tally.
                Case Else
            End Select
        End If

        ' tempPercentageValue is module-level state, reset to 0 at the start of every call, so one
        ' call's result never carries over into the next.
        GetAPPercentages = tempPercentageValue

    End Function

    ' #############################################################################
    ' ### Function XMLSerialize
    ' ###  Serialized Object Class in XML-File
    ' ### Input: Object to be serialized, Path of XML-File (FileName)
    ' #############################################################################
    Public Sub XMLSerialize(Of T)(ByVal Obj As Object, ByVal FileName As String)
        ' Writes Obj as XML, using the serializer for T.
        Dim Ser As XmlSerializer
        Dim Strm As FileStream
        ' The serializer is built for T rather than for Obj's runtime type, so Obj has to be
        ' serializable as a T.
        Ser = New XmlSerializer(GetType(T))
        ' FileMode.Create makes a new file or truncates an existing one, so any earlier content is
        ' replaced.
        Strm = New FileStream(FileName, FileMode.Create)
        Ser.Serialize(Strm, Obj)
        ' Closing the stream flushes the serialized XML to disk.
        Strm.Close()
    End Sub

    ' #############################################################################
    ' ### Function XMLDeSerialize
    ' ###  DESerialized Object Class-XML
    ' ### Input: ByRef Object to be deserialized from XML, Path of XML-File (FileName)
    ' #############################################################################
    Public Sub XMLDeSerialize(Of T)(ByRef Obj As List(Of Rule), ByVal FileName As String)
        ' An error, e.g. an IOException, goes to the caller, which reports it and marks the rule
        ' file invalid.
        Dim Ser As XmlSerializer
        Dim Strm As FileStream
        Ser = New XmlSerializer(GetType(T))
        ' The stream is opened before the Try, so a missing or locked file throws straight to the
        ' caller without reaching the Finally.
        Strm = New FileStream(FileName, FileMode.Open)
        Try
            ' DTDs are skipped instead of processed and no resolver is set, so the reader loads no
            ' external entities or documents.
            Dim Settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing}
            ' Obj is ByRef, so the caller's variable, RulesAvailableInXml in both TryParse
            ' functions, is replaced by the new list; if Deserialize throws, the assignment never
            ' happens and the variable keeps its previous contents.
            Obj = Ser.Deserialize(XmlReader.Create(Strm, Settings))
        Finally
            ' Runs after success or failure, so the file is released either way.
            Strm.Close()
        End Try

    End Sub


    ' #############################################################################
    ' ### Function TryParseXMLRuleFile
    ' ###   Checks if Rulechecking Feature is Activated and file is available
    ' ###   Checks if RulesListForLevelOneCheck already has been filled is yes, nothing to do (Cache)
    ' ###


    Public Function TryParseXMLRuleFile(ByVal path As String) As Boolean

        ' Returns True and sets RuleFileIsValid only when a rule list ends up loaded and
        ' NewRulesOperator has run; every other path sets RuleFileIsValid to False and returns
        ' False.
        Try
            ' Three cases: the configured rules file exists and nothing is loaded yet, so path is
            ' read; a list is already loaded, so it is reused without reading; otherwise nothing
            ' is loaded and the file is missing. Existence is tested on
            ' AssessmentConfiguration.QuestionnaireFileRules, while the read uses path.
            If File.Exists(AssessmentConfiguration.QuestionnaireFileRules) = True And RulesAvailableInXml.Count = 0 Then

                ' Cleared so that the NewRulesOperator call below starts from an empty list.
                RulesListForLevelOneCheck.Clear()

                XMLDeSerialize(Of List(Of Rule))(RulesAvailableInXml, path)

                'Fill Rules Operator Data Structures (e.g. RulesListForLevelOneCheck)
                NewRulesOperator()
                RuleFileIsValid = True
                Return True

            ElseIf RulesAvailableInXml.Count > 0 Then
                ' Cached branch: rules loaded earlier are kept whether or not the file still
                ' exists, and only the structures built by NewRulesOperator are rebuilt.
                RulesListForLevelOneCheck.Clear()
                NewRulesOperator()
                RuleFileIsValid = True
                Return True
            Else
                ' Reached only with a missing file and an empty rule list; the message is shown
                ' only when rule checking is activated, but the result is False either way.
                RuleFileIsValid = False
                If ActivationFeatures.FeatureRuleChecking Then
                    MsgBox(path & " " & My.Resources.msgErrorRulesFileNotFoundText, MsgBoxStyle.Information, My.Resources.msgErrorRulesFileNotFoundHeader)

                End If

            End If


        Catch ex As Exception

            ' Any exception from reading, deserializing or NewRulesOperator ends here, and the
            ' message includes ex.Message.
            RuleFileIsValid = False
            If ActivationFeatures.FeatureRuleChecking Then
                MsgBox(path & " " & My.Resources.msgErrorRulesNotValidText & vbNewLine & ex.Message, MsgBoxStyle.Information, My.Resources.msgErrorRulesNotValidHeader)
            End If
        End Try
        ' Both the missing-file branch and the Catch fall through to this False.
        Return False
    End Function

    ''' <summary>
    ''' Unlike TryParseXMLRuleFile, ignores any cached list: whenever the configured rules file
    ''' exists, path is read again, replaces RulesAvailableInXml, and the derived structures are
    ''' rebuilt.
    ''' </summary>
    Public Function TryParseXMLRuleFileForced(ByVal path As String) As Boolean

        Try
            If File.Exists(AssessmentConfiguration.QuestionnaireFileRules) Then

                RulesListForLevelOneCheck.Clear()

                XMLDeSerialize(Of List(Of Rule))(RulesAvailableInXml, path)

                NewRulesOperator()
                RuleFileIsValid = True
                Return True

            Else
                ' No cached-list fallback here, so a missing file always means False, even when
                ' rules were loaded before.
                RuleFileIsValid = False
                If ActivationFeatures.FeatureRuleChecking Then
                    MsgBox(path & " " & My.Resources.msgErrorRulesFileNotFoundText, MsgBoxStyle.Information, My.Resources.msgErrorRulesFileNotFoundHeader)
                End If

            End If


        Catch ex As Exception

            RuleFileIsValid = False

            If ActivationFeatures.FeatureRuleChecking Then
                ' This message omits ex.Message, unlike the one in TryParseXMLRuleFile.
                MsgBox(path & " " & My.Resources.msgErrorRulesNotValidText, MsgBoxStyle.Information, My.Resources.msgErrorRulesNotValidHeader)
            End If
        End Try
        ' Reached from the missing-file branch and from the Catch.
        Return False
    End Function

    ' #############################################################################
    ' ### Function CheckCurrentProcess
    ' ###   
    ' ###

    Public Sub CheckCurrentProcess(ByVal processid As String, ByVal currentprocess As Process, ByVal cllevel As String)
        'clear All Lists for GUI in StartSearch
        SearchGui.clearAllLists()


        ' Assigned before RulesForCurrentProcess is cleared below and refilled by
        ' CheckLevelOneConditions.
        RulesForCurrentProcessSave = RulesForCurrentProcess

        If cllevel IsNot String.Empty Then

            ' When CheckAllProcessesToAssess is True, the grids, totals and AP_ entry lists are
            ' left alone, so they build up over the processes that CheckAllProcesses passes in;
            ' CheckAllProcesses resets the totals itself before its loop.
            If CheckAllProcessesToAssess = False Then
                'clear flexgrid and variables
                MainWindow.flexgridAllRules.Rows.RemoveRange(0, MainWindow.flexgridAllRules.Rows.Count)
                MainWindow.flexgridRuleDetails.Rows.RemoveRange(0, MainWindow.flexgridRuleDetails.Rows.Count)

                ' Running totals go back to 0 so the labels show only this process.
                RulesApplicableForAllProcesses = 0
                AmountOfErrors = 0
                AmountOfWarnings = 0
                AmountOfIgnores = 0
                AmountOfSatisfied = 0
                AmountOfIndetermined = 0
                AmountOfNotApplicable = 0
                AP_FlexGridEntriesList.Clear()
                AP_ClipboardEntriesList.Clear()

            End If

            ' Per-process tallies and rule lists are cleared on every call in both modes, so they
            ' only ever hold the current process's results.
            ListAmountofErrors.Clear()
            ListAmountofIgnores.Clear()
            ListAmountofWarnings.Clear()
            ListAmountofSatisfied.Clear()
            ListAmountofIndetermined.Clear()
            ListAmountofNotApplicable.Clear()
            RulesListViolated.Clear()
            RulesListPassed.Clear()
            RulesForCurrentProcess.Clear()
            RulesNotApplicableInXmlfield.Clear()
            RulesNotApplicableInXml.Clear()
            RulesApplicableInXml.Clear()

            'Selects and fills the list (RulesForCurrentProcess) of the to be checked rules concerning current process
            CheckLevelOneConditions(cllevel, processid, currentprocess)

            ' Labels and row heights are set here only in single-process mode; CheckAllProcesses
            ' calls SetLabels once after its loop instead.
            If CheckAllProcessesToAssess = False Then

                ' A Nothing process still goes through CheckLevelOneConditions above but skips the
                ' label and height updates.
                If currentprocess IsNot Nothing Then

                    SetLabels()

                    If MainWindow.flexgridAllRules.Rows.Count > 0 Then

                        ' Rows are treated as pairs: index visits 1, 3, 5 and so on; the even row
                        ' before each gets the default height and the odd row is sized to its
                        ' column-1 text. With 5 rows, rows 0 and 2 get the default, rows 1 and 3
                        ' are measured, and row 4 is not touched.
                        For index = 1 To MainWindow.flexgridAllRules.Rows.Count - 1 Step 2

                            MainWindow.flexgridAllRules.Rows(index - 1).Height = MainWindow.flexgridAllRules.Rows.DefaultSize

                            'added 23.02.2016
                            Dim currentgridrow As C1.Win.C1FlexGrid.Row = MainWindow.flexgridAllRules.Rows(index)

                            Dim rulegriddetails As String = (MainWindow.flexgridAllRules.GetData(index, 1)).ToString
                            ' The height comes from calculateTextHeight, so it is at least 20.
                            currentgridrow.Height = calculateTextHeight(rulegriddetails, MainWindow.flexgridAllRules)


                        Next

                    End If

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Estimates the pixel height that text needs when wrapped to the grid's width minus one
    ''' default column width; the result is never below 20, which is also the result when that width
    ''' is 0 or less.
    ''' </summary>
    Public Function calculateTextHeight(text As String, ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid) As Single

        Dim result As Single = 0

        Dim width As Single = flex.Width - flex.Cols.DefaultSize

        If width > 0 Then

            ' The bitmap exists only to get a Graphics object for measuring; its height of 500
            ' does not cap the measured height.
            Dim bitmap = New Bitmap(CInt(width), 500)

            Dim grafic = Graphics.FromImage(bitmap)

            ' <br> markers become carriage returns so MeasureString breaks lines there and the
            ' breaks can be counted.
            text = text.Replace("<br>", vbCr)

            Dim linecounter As Int32 = text.Count(Function(n) n = Chr(13))

            result = grafic.MeasureString(text, flex.Font, width).Height

            ' Each break adds one extra font height to the measured height. Example: a measured
            ' height of 30 with two breaks and a 13-pixel font gives 56.
            result = result + (linecounter * flex.Font.Height)

            ' Both GDI+ objects are disposed as soon as the measurement is taken.
            grafic.Dispose()
            bitmap.Dispose()

        End If

        ' The 20-pixel floor keeps short or empty text at a usable row height.
        If result < 20 Then
            result = 20
        End If

        Return result

    End Function

    ''' <summary>
    ''' Builds the rule-result menu captions from the module totals and resource strings, then
    ''' composes the status bar text from those captions, so the captions have to be set first.
    ''' </summary>
    Private Sub SetLabels()
        ' #### set Labels for rules result in StatusBar
        If AmountOfErrors > 1 Then
            ' Only counts above 1 use the plural text; 0 and 1 both use the singular.
            MainWindow.toolstripAllRules.ToolStripMenuItemError.Text = AmountOfErrors.ToString & " " & My.Resources.rulChkErrorsAndUCASE
        Else
            MainWindow.toolstripAllRules.ToolStripMenuItemError.Text = AmountOfErrors.ToString & " " & My.Resources.rulChkErrorAnd
        End If

        If AmountOfWarnings > 1 Then
            MainWindow.toolstripAllRules.ToolStripMenuItemWarning.Text = AmountOfWarnings.ToString & " " & My.Resources.rulChkWarnings
        Else
            MainWindow.toolstripAllRules.ToolStripMenuItemWarning.Text = AmountOfWarnings.ToString & " " & My.Resources.rulChkWarning
        End If
        ' Ignored, satisfied, indetermined and not-applicable captions use one text whatever the
        ' count.
        MainWindow.toolstripAllRules.ToolStripMenuItemIgnored.Text = AmountOfIgnores.ToString & " " & My.Resources.ignored
        MainWindow.toolstripAllRules.ToolStripMenuItemSatisfied.Text = AmountOfSatisfied.ToString & " " & My.Resources.satisfied
        MainWindow.toolstripAllRules.ToolStripMenuItemIndetermined.Text = AmountOfIndetermined.ToString & " " & My.Resources.notdetermined
        MainWindow.toolstripAllRules.ToolStripMenuItemNA.Text = AmountOfNotApplicable.ToString & " " & My.Resources.notApplicable
        MainWindow.toolstripAllRules.ToolStripMenuItemSelectAll.Text = My.Resources.all
        MainWindow.toolstripAllRules.ToolStripMenuItemSpecificEnvironments.Text = My.Resources.rulChkSpecificEnvironments
        MainWindow.toolstripAllRules.ToolStripMenuItemMBD.Text = My.Resources.rulChkMBD
        MainWindow.toolstripAllRules.ToolStripMenuItemAGE.Text = My.Resources.rulChkAGE

        ' IsPAM4 only changes the caption text of the DID menu item; the item itself stays the
        ' same.
        If QuestToolConstants.IsPAM4 Then
            MainWindow.toolstripAllRules.ToolStripMenuItemDID.Text = My.Resources.rulChkDEX
        Else
            MainWindow.toolstripAllRules.ToolStripMenuItemDID.Text = My.Resources.rulChkDID
        End If

        MainWindow.toolstripAllRules.ToolStripMenuItemTPS.Text = My.Resources.rulChkTPS
        MainWindow.toolstripAllRules.ToolStripMenuItemPLS.Text = My.Resources.rulChkPLS
        MainWindow.toolstripAllRules.ToolStripMenuItemAPA.Text = My.Resources.rulChkAPA
        MainWindow.toolstripAllRules.ToolStripMenuItemActions.Text = My.Resources.rulChkActions
        MainWindow.toolstripAllRules.ToolStripMenuItemRecToSat.Text = My.Resources.rulChkRecToSat
        MainWindow.toolstripAllRules.ToolStripMenuItemRulToSat.Text = My.Resources.rulChkRulToSat
        MainWindow.toolstripAllRules.ToolStripMenuItemRecToRaised.Text = My.Resources.rulChkRecToRai
        MainWindow.toolstripAllRules.ToolStripMenuItemRulToRaised.Text = My.Resources.rulChkRulToRai
        MainWindow.toolstripAllRules.ToolStripMenuItemRecToIndet.Text = My.Resources.rulChkRecToInd
        MainWindow.toolstripAllRules.ToolStripMenuItemRulToIndet.Text = My.Resources.rulChkRulToInd
        ' ######################################################################################################################## '


        ' #### show rule-checking results in status bar
        SetStatusBarText("Rule-Checker: " & MainWindow.toolstripAllRules.ToolStripMenuItemError.Text & " / " _
                         & MainWindow.toolstripAllRules.ToolStripMenuItemWarning.Text & " / " _
                         & MainWindow.toolstripAllRules.ToolStripMenuItemIgnored.Text & " / " _
                         & MainWindow.toolstripAllRules.ToolStripMenuItemSatisfied.Text & " / " _
                         & MainWindow.toolstripAllRules.ToolStripMenuItemIndetermined.Text & " / " _
                         & MainWindow.toolstripAllRules.ToolStripMenuItemNA.Text)
        ' ######################################################################################################################## '
    End Sub


    ''' <summary>
    ''' Overload for tallies with no process; it passes an empty process id, which only matters for
    ''' the two Ignored cases keyed by (rule, process).
    ''' </summary>
    Private Sub AddViolation(ByVal type As String, ByVal ruleid As String)
        AddViolation(type, ruleid, "")
    End Sub

    Private Sub AddViolation(ByVal type As String, ByVal ruleid As String, ByVal processid As String)

        ' Each case adds 1 under its key, creating the key with 1 the first time, so repeated
        ' calls for one rule build up a count until the dictionary is cleared.
        Select Case type

            ' ##########################################################################################
            ' #### for QuestTool One-Process
            ' ##########################################################################################
            Case "Indetermined"
                If ListAmountofIndetermined.ContainsKey(ruleid) Then
                    ListAmountofIndetermined(ruleid) = ListAmountofIndetermined(ruleid) + 1
                Else
                    ListAmountofIndetermined.Add(ruleid, 1)
                End If
            Case "Satisfied"
                If ListAmountofSatisfied.ContainsKey(ruleid) Then
                    ListAmountofSatisfied(ruleid) = ListAmountofSatisfied(ruleid) + 1
                Else
                    ListAmountofSatisfied.Add(ruleid, 1)
                End If
            Case "Error"
                If ListAmountofErrors.ContainsKey(ruleid) Then
                    ListAmountofErrors(ruleid) = ListAmountofErrors(ruleid) + 1
                Else
                    ListAmountofErrors.Add(ruleid, 1)
                End If

            Case "Warning"
                If ListAmountofWarnings.ContainsKey(ruleid) Then
                    ListAmountofWarnings(ruleid) = ListAmountofWarnings(ruleid) + 1
                Else
                    ListAmountofWarnings.Add(ruleid, 1)
                End If
            Case "Ignored"
                ' Tuples compare by value, so a new Tuple with the same rule id and process id
                ' finds the existing entry; one rule ignored in two processes gets two entries.
                If ListAmountofIgnores.ContainsKey(New Tuple(Of String, String)(ruleid, processid)) Then
                    ListAmountofIgnores(New Tuple(Of String, String)(ruleid, processid)) = ListAmountofIgnores(New Tuple(Of String, String)(ruleid, processid)) + 1
                Else
                    ListAmountofIgnores.Add(New Tuple(Of String, String)(ruleid, processid), 1)
                End If
            ' ##########################################################################################
            ' #### for AllProcesses Passed All Rules
            ' ##########################################################################################

            Case "AP_RuleNotApplicable"
                ' The AP_ tallies below feed GetAPPercentages and are cleared at the start of
                ' CheckAllProcesses, so they span every process in one run.
                If AP_RulesNotApplicableInXml.ContainsKey(ruleid) Then
                    AP_RulesNotApplicableInXml(ruleid) = AP_RulesNotApplicableInXml(ruleid) + 1
                Else
                    AP_RulesNotApplicableInXml.Add(ruleid, 1)
                End If
            Case "AP_RuleApplicable"
                If AP_RulesApplicableList.ContainsKey(ruleid) Then
                    AP_RulesApplicableList(ruleid) = AP_RulesApplicableList(ruleid) + 1
                Else
                    AP_RulesApplicableList.Add(ruleid, 1)
                End If
            Case "AP_RulePassed"
                If AP_RulesPassedList.ContainsKey(ruleid) Then
                    AP_RulesPassedList(ruleid) = AP_RulesPassedList(ruleid) + 1
                Else
                    AP_RulesPassedList.Add(ruleid, 1)
                End If
            Case "AP_RuleViolated"
                If AP_RulesViolatedList.ContainsKey(ruleid) Then
                    AP_RulesViolatedList(ruleid) = AP_RulesViolatedList(ruleid) + 1
                Else
                    AP_RulesViolatedList.Add(ruleid, 1)
                End If

            Case "AP_RuleError"
                If AP_ListAmountofErrors.ContainsKey(ruleid) Then
                    AP_ListAmountofErrors(ruleid) = AP_ListAmountofErrors(ruleid) + 1
                Else
                    AP_ListAmountofErrors.Add(ruleid, 1)
                End If

            Case "AP_RuleWarning"
                If AP_ListAmountofWarnings.ContainsKey(ruleid) Then
                    AP_ListAmountofWarnings(ruleid) = AP_ListAmountofWarnings(ruleid) + 1
                Else
                    AP_ListAmountofWarnings.Add(ruleid, 1)
                End If
            Case "AP_Ignored"
                ' Keyed by (rule, process) like the single-process Ignored case, so
                ' GetAPPercentages counts each ignored pair separately.
                If AP_ListAmountofIgnored.ContainsKey(New Tuple(Of String, String)(ruleid, processid)) Then
                    AP_ListAmountofIgnored(New Tuple(Of String, String)(ruleid, processid)) = AP_ListAmountofIgnored(New Tuple(Of String, String)(ruleid, processid)) + 1
                Else
                    AP_ListAmountofIgnored.Add(New Tuple(Of String, String)(ruleid, processid), 1)
                End If
            Case "AP_RuleIndetermined"
                If AP_ListAmountofIndetermined.ContainsKey(ruleid) Then
                    AP_ListAmountofIndetermined(ruleid) = AP_ListAmountofIndetermined(ruleid) + 1
                Else
                    AP_ListAmountofIndetermined.Add(ruleid, 1)
                End If
            ' Any type not listed above becomes a key of its own: ruleid is ignored and
            ' AP_ListOfProcessesWithRules counts how often that type string arrived. A misspelt
            ' type, such as "Errors" for "Error", also ends up here.
            Case Else

                If AP_ListOfProcessesWithRules.ContainsKey(type) Then
                    AP_ListOfProcessesWithRules(type) = AP_ListOfProcessesWithRules(type) + 1
                Else
                    AP_ListOfProcessesWithRules.Add(type, 1)
                End If
        End Select

    End Sub

    ' #####################################################################################################################################
    ' ### Function CheckAllProcesses
    ' ### Assessment Over all Processes and finding out if they pass all rules
    ' #####################################################################################################################################
    Public Sub CheckAllProcesses(ByVal allprocesstocheck As SortedList(Of Integer, String), ByVal clevel As String)
        ' BeginUpdate holds grid repainting while rows are added for every process; the EndUpdate
        ' at the end repaints once.
        MainWindow.flexgridAllRules.BeginUpdate()

        ' Reset here because CheckCurrentProcess leaves these totals alone when
        ' CheckAllProcessesToAssess is True.
        AmountOfErrors = 0              ' ### Amount of Errors (Violations of Mandatory Rules)
        AmountOfWarnings = 0            ' ### Amount of Recommended Rules Violated
        AmountOfIgnores = 0
        AmountOfSatisfied = 0
        AmountOfIndetermined = 0
        AmountOfNotApplicable = 0

        ' ### Clear Collections
        ListAmountofErrors.Clear()
        ListAmountofWarnings.Clear()
        ListAmountofIgnores.Clear()
        ListAmountofSatisfied.Clear()
        ListAmountofIndetermined.Clear()
        ListAmountofNotApplicable.Clear()

        '### ProcessPassedAllRules Assessment
        AP_ListAmountofErrors.Clear()
        ' The AP_ tallies start empty so GetAPPercentages reflects this run only.
        AP_ListAmountofWarnings.Clear()
        AP_ListAmountofIgnored.Clear()
        AP_RulesApplicableList.Clear()
        AP_RulesNotApplicableInXml.Clear()
        AP_RulesPassedList.Clear()
        AP_RulesViolatedList.Clear()
        AP_FlexGridEntriesList.Clear()
        AP_ClipboardEntriesList.Clear()
        AP_ListAmountofIndetermined.Clear()

        ' Starts True; only a failing process in the loop below can turn it False.
        AllProcessesPassedAllRules = True
        RulesPassedListAllRulesCheck = ""
        RulesNotApplicableListAllRulesCheck = ""
        RulesApplicableForAllProcesses = 0
        RulesAmountOfPassedForAllProcesses = 0
        RulesAmountOfNotApplicableForAllProcesses = 0
        RulesListAP_Violated.Clear()

        ' ### Loop for Process-by-Process Checking
        For Each allp In allprocesstocheck

            ' Processes run in the key order of the SortedList. The process id passed on is the
            ' first space-separated token of the process name, so "ABC.1 Some Name" gives "ABC.1",
            ' and the Process object comes from RuleCheckTestFunction for the same id.
            CheckCurrentProcess(AssessmentTool.getProcessNameForProcessId(allp.Value, False).Split(" "c)(0), AssessmentTool.RuleCheckTestFunction(allp.Value), clevel)
            ' ################################################################################################################ '

            If Not ProcessPassedAllRules Then
                ' ProcessPassedAllRules is read after each call, and one failing process is enough
                ' to make the overall result False.
                AllProcessesPassedAllRules = False
            End If
        Next

        ' The pass summary row is added once, and only in all-processes mode, with a blank Rule
        ' and Process.
        If AllProcessesPassedAllRules And CheckAllProcessesToAssess Then
            AddflexgridAllRulesListEntry("PassedAllCheckAllProcesses", "sfd", New Rule, "", "", New Process)
        End If
        ' Labels are set once from the totals built up over every process.
        SetLabels()


        If MainWindow.flexgridAllRules.Rows.Count > 0 Then


        End If


        ' Pairs with the BeginUpdate above; the grid is repainted here.
        MainWindow.flexgridAllRules.EndUpdate()
    End Sub


    ' #####################################################################################################################################
    ' ### Function NumericCompare: Comparision of (Process) Attributes with values in Rules
    ' ###   for numeric and string
    ' ### Input: Attribute Value (ValueA - Checking Process Attribute)
    ' ###        Rule Value (ValueB - Value of Rule in XML)
    ' ###        Compare Type (e.g. ! for not)
    ' #####################################################################################################################################
    Private Function NumericCompare(ByVal ValueA As Integer, ByVal ValueB As Integer, ByVal CompareType As String) As Boolean
        ' ### Attention: AttributeValue and RuleValue switched vice versa when compared
        NumericCompare = False
        ' ValueA is the process attribute and ValueB the rule value; an unknown operator shows a
        ' message and leaves the result False.
        Select Case CompareType
            Case "<"
                NumericCompare = ValueA < ValueB

            Case "<="
                NumericCompare = ValueA <= ValueB

            Case ">"
                NumericCompare = ValueA > ValueB

            Case ">="
                NumericCompare = ValueA >= ValueB

            Case "=="
                NumericCompare = ValueA = ValueB

            Case "!="
                NumericCompare = ValueA <> ValueB

            ' =+-1 allows a difference of at most one either way: A=3 and B=4 give True, A=3 and
            ' B=5 give False. !=+-1 is its exact opposite and is True for a difference of 2 or
            ' more.
            Case "=+-1"
                NumericCompare = Math.Abs(ValueA - ValueB) <= 1

            Case "!=+-1"
                NumericCompare = Math.Abs(ValueA - ValueB) > 1

            Case Else
                MsgBox("A Rule contains incompatible compare-character. Please use one of the following: <,<=,>,>=,==,!=,=+-1,!=+-1")


        End Select

    End Function

    ' #####################################################################################################################################
    ' ### Function StringCompare: Comparision of (Process) Attributes with values in Rules
    ' ###   for numeric and string
    ' ### Input: Attribute Value (ValueA - Checking Process Attribute)
    ' ###        Rule Value (ValueB - Value of Rule in XML)
    ' ###        Compare Type (e.g. ! for not)
    ' #####################################################################################################################################
    Private Function StringCompare(ByVal ValueA As String, ByVal ValueB As String, ByVal CompareType As String) As Boolean
        ' ### Attention: AttributeValue and RuleValue switched vice versa when compared
        StringCompare = False
        ' The ordering operators compare text under the project's Option Compare setting, not as
        ' numbers, so with binary comparison "10" < "9" is True.
        Select Case CompareType
            Case "<"
                StringCompare = ValueA < ValueB

            Case "<="
                StringCompare = ValueA <= ValueB

            Case ">"
                StringCompare = ValueA > ValueB

            Case ">="
                StringCompare = ValueA >= ValueB

            Case "=="
                StringCompare = ValueA = ValueB

            Case "!="
                StringCompare = ValueA <> ValueB

            ' The tolerance operators are accepted without a message but leave the result False
            ' for strings.
            Case "=+-1"

            Case "!=+-1"

            ' Any other operator shows a message, and the result stays False.
            Case Else
                MsgBox("A Rule contains incompatible compare-character. Please use one of the following: <,<=,>,>=,==,!=,=+-1,!=+-1")


        End Select

    End Function

End Module


End Namespace
