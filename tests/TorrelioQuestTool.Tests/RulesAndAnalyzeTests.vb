Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Torrelio.Activation
Imports Torrelio.QuestTool
Imports Torrelio.QuestTool.RuleChecking

''' <summary>
''' The rule checker and the Analyze step on the demo assessment,
''' whose ratings break R01 (PA 1.1 of DEV.1 is P), R03 (DEV.1.BP2 is N) and R05 (GP 2.1.1 of REQ.2
''' is P), keep R02 (REQ.2.BP1 is L), and leave R06 (agile rule) to the assessor at REQ.2.
''' </summary>
<Collection("Program")>
Public Class RulesAndAnalyzeTests

    ''' <summary>
    ''' Every test reaches the program's controls through this cast of the shared fixture window,
    ''' and all control access below runs inside ProgramFixture.Run blocks.
    ''' </summary>
    Private Shared ReadOnly Property Main As MainWindow
        Get
            Return CType(ProgramFixture.Window, MainWindow)
        End Get
    End Property

    ''' <summary>Clicks a ribbon button as a user does (the stand-in keeps its click Friend).</summary>
    Private Shared Sub Click(item As C1.Win.C1Ribbon.RibbonButton)
        ' Looks up the non-public instance method PerformUserClick and invokes it with no
        ' arguments, so the button's own click path runs as it does for a mouse click. If the
        ' method were absent, GetMethod would return Nothing and Invoke would throw a
        ' NullReferenceException.
        GetType(C1.Win.C1Ribbon.RibbonButton).GetMethod("PerformUserClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, Nothing)
    End Sub

    ''' <summary>Raises a control's protected On... event method, as the mouse would.</summary>
    Private Shared Sub Raise(target As Object, method As String, ParamArray args As Object())
        ' Walks from the runtime type up through its base types and stops at the first type that
        ' declares the named method itself. DeclaredOnly limits each lookup to that one type, so
        ' the override nearest the runtime type wins.
        Dim m As MethodInfo = Nothing
        Dim t As Type = target.GetType()
        While m Is Nothing AndAlso t IsNot Nothing
            m = t.GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            t = t.BaseType
        End While
        ' If no type in the chain declares the name, m is still Nothing and this throws. The args
        ' must match the found method's parameters in count and type.
        m.Invoke(target, args)
    End Sub

    ''' <summary>Licence flags on as the test's own call (the rule checker's dock is shown with the
    ''' boilerplates and document list), the program's update after activation, the demo, step 2.</summary>
    Private Shared Sub OpenDemoWithRuleChecker()
        ' The flags are set before updateGuiAfterActivationCheck reads them, so the GUI update
        ' shows the rule checker. Every test that calls this resets the flags with initFeatures in
        ' its Finally block.
        ActivationFeatures.FeatureRuleChecking = True
        ActivationFeatures.FeatureCanUseBoilerPlatesDocList = True
        ProgramFixture.Run(Sub()
                               MainWindowModule.updateGuiAfterActivationCheck(False)
                               MainWindowModule.FileHandling.openDemoFile()
                               Main.ribbonMain.SelectedTab = Main.ribbonTabStep2
                           End Sub)
    End Sub

    ''' <summary>
    ''' Sets no licence flags. It opens the demo, selects the step 3 tab, then selects the chart. An
    ''' unknown chart id makes SelectChart throw inside the Run call.
    ''' </summary>
    Private Shared Sub OpenDemoOnAnalyze(chartId As String)
        ProgramFixture.Run(Sub()
                               MainWindowModule.FileHandling.openDemoFile()
                               Main.ribbonMain.SelectedTab = Main.ribbonTabStep3
                               SelectChart(chartId)
                           End Sub)
    End Sub

    ''' <summary>Clicks the row of the chart in the charts grid (UI thread).</summary>
    Private Shared Sub SelectChart(chartId As String)
        ' The scan includes row 0 and matches the chart id against the text in column 2. The first
        ' matching row is used.
        Dim g = Main.AnalyzeContent.FlexGridCharts
        For r As Integer = 0 To g.Rows.Count - 1
            If CStr(g(r, 2)) = chartId Then
                g.Row = r
                ' Setting Row alone only moves the selection. Raising OnClick runs the grid's
                ' click handling, which is what loads the chart.
                Raise(g, "OnClick", EventArgs.Empty)
                Return
            End If
        Next
        ' This is reached only when no row carries the id. The exception message is the id itself.
        Throw New ArgumentException(chartId)
    End Sub

    ''' <summary>Every rule row of the result grid as "rule@process=status".</summary>
    Private Shared Function RuleResults(Optional visibleOnly As Boolean = False) As List(Of String)
        ' The scan runs inside ProgramFixture.Run and the list it builds is returned through it.
        ' Rows whose UserData is not a RuleCheckFlexGridRow are skipped.
        Return ProgramFixture.Run(Function()
                                      Dim g = Main.flexgridAllRules
                                      Dim list As New List(Of String)
                                      For r As Integer = 0 To g.Rows.Count - 1
                                          Dim row = TryCast(g.Rows(r).UserData, RuleCheckFlexGridRow)
                                          ' With visibleOnly False every rule row counts. With
                                          ' True, only rows the result filter leaves visible
                                          ' count.
                                          If row IsNot Nothing AndAlso (g.Rows(r).Visible OrElse Not visibleOnly) Then
                                              list.Add(row.RelatedRule.ID & "@" & row.RelatedProcess.ProcessId & "=" & CStr(g(r, 2)))
                                          End If
                                      Next
                                      Return list
                                  End Function)
    End Function

    ''' <summary>
    ''' Returns the first grid row for this rule and process pair. It is not wrapped in Run, so
    ''' callers must invoke it from inside a ProgramFixture.Run block. A missing pair throws with
    ''' "rule@process" as the message.
    ''' </summary>
    Private Shared Function RuleRow(ruleId As String, processId As String) As Integer
        Dim g = Main.flexgridAllRules
        For r As Integer = 0 To g.Rows.Count - 1
            Dim row = TryCast(g.Rows(r).UserData, RuleCheckFlexGridRow)
            If row IsNot Nothing AndAlso row.RelatedRule.ID = ruleId AndAlso row.RelatedProcess.ProcessId = processId Then Return r
        Next
        Throw New ArgumentException(ruleId & "@" & processId)
    End Function

    ''' <summary>
    ''' The file goes to the temp folder under the tool's own assessment extension. The caller owns
    ''' the returned path and deletes it.
    ''' </summary>
    Private Shared Function SaveAndReopen(name As String) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), name & "." & MainWindowModule.AssessmentTool.ToolSettings.AssessmentFileExtension)
        ProgramFixture.Run(Sub()
                               ' The path is set before SaveAssessment, because the save writes to
                               ' AssessmentPath. After closing, LoadAssessment reads the same file
                               ' back, so later assertions see only what survived the file.
                               MainWindowModule.AssessmentTool.Assessment.AssessmentPath = path
                               MainWindowModule.AssessmentTool.SaveAssessment()
                               MainWindowModule.AssessmentTool.CloseAssessment(False)
                               MainWindowModule.AssessmentTool.LoadAssessment(path)
                           End Sub)
        Return path
    End Function

#Region "Rule checker"

    <Fact>
    Public Sub RuleCheckFindsTheViolationsOfTheRatingsAndRefreshFollowsAChangedRating()
        Try
            OpenDemoWithRuleChecker()
            ' Across these tests SQ.X.P001 is REQ.1, SQ.X.P002 is REQ.2 and SQ.X.P003 is DEV.1, as
            ' the class summary and the clipboard report show.
            ProgramFixture.Run(Sub() Click(Main.ribbonButtonRuleCheckAllProcesses))
            Dim results = RuleResults()
            Assert.Contains("R01@SQ.X.P003=Error", results)
            Assert.Contains("R03@SQ.X.P003=Warning", results)
            Assert.Contains("R05@SQ.X.P002=Warning", results)
            Assert.Contains("R06@SQ.X.P002=Indetermined", results)
            Assert.Contains("R01@SQ.X.P001=Satisfied", results)
            Assert.Contains("R02@SQ.X.P002=Satisfied", results)
            Assert.Contains("R04@SQ.X.P003=na", results)
            ' The default filter shows only errors and warnings. Satisfied, na and Indetermined
            ' rows exist but are hidden. Both sides are sorted, so the grid order does not matter.
            Assert.Equal({"R01@SQ.X.P003=Error", "R05@SQ.X.P002=Warning", "R03@SQ.X.P003=Warning"}.OrderBy(Function(s) s), RuleResults(True).OrderBy(Function(s) s))
            ' The filter menu items carry the counts, with a plural ending when the count exceeds
            ' one: "1 Error" but "2 Warnings".
            Assert.Equal("1 Error", ProgramFixture.Run(Function() Main.toolstripAllRules.ToolStripMenuItemError.Text))
            Assert.Equal("2 Warnings", ProgramFixture.Run(Function() Main.toolstripAllRules.ToolStripMenuItemWarning.Text))
            ' the first check counts its new rule entries, so it does not also report "no violation found"
            Assert.DoesNotContain("PassedAllCheckAllProcesses", ProgramFixture.Run(Function() Enumerable.Range(0, Main.flexgridAllRules.Rows.Count).Select(Function(r) CStr(Main.flexgridAllRules.Rows(r).UserData?.ToString())).ToList()))

            ' PA 1.1 of DEV.1 slid up to 90 %, then Refresh checks all processes again
            ProgramFixture.Run(Sub()
                                   ' The value is written straight into the assessment without
                                   ' going through the rating UI. The Refresh click then reruns
                                   ' the all-processes check, and R01 at DEV.1 is no longer
                                   ' raised.
                                   MainWindowModule.AssessmentTool.SaveProcessAttributeUserValue("ratingPercentPractice", "90", "SL01", "SQ.X.P003")
                                   Main.btnRuleCheckerRefresh.PerformClick()
                               End Sub)
            Assert.Contains("R01@SQ.X.P003=Satisfied", RuleResults())

            ProgramFixture.Run(Sub()
                                   ' Checking only the current process replaces the grid's
                                   ' contents. Afterwards it holds exactly the five DEV.1 rows and
                                   ' nothing from other processes. The stored 90 % keeps R01
                                   ' satisfied.
                                   MainWindowModule.AssessmentTool.LoadCurrentFillInProcess("SQ.X.P003")
                                   Click(Main.ribbonButtonRuleCheckCurrentProcess)
                               End Sub)
            results = RuleResults()
            Assert.Equal({"R01@SQ.X.P003=Satisfied", "R03@SQ.X.P003=Warning", "R04@SQ.X.P003=na", "R05@SQ.X.P003=na", "R06@SQ.X.P003=na"}, results.OrderBy(Function(s) s))
        Finally
            ' Tests in the "Program" collection share one window and run one after another.
            ' Resetting the licence flags here keeps later tests from inheriting the rule checker.
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub OverriddenAndCommentedRuleResultsAreKeptAfterSaveAndOpen()
        Try
            OpenDemoWithRuleChecker()
            ' REQ.2 is the process shown; a comment typed in the result list is kept on its row's process
            ProgramFixture.Run(Sub()
                                   ' REQ.2 is made the process on display before the check runs.
                                   MainWindowModule.AssessmentTool.LoadCurrentFillInProcess("SQ.X.P002")
                                   Click(Main.ribbonButtonRuleCheckAllProcesses)
                               End Sub)
            ProgramFixture.Run(Sub()
                                   ' Actions > rules that cannot be determined set to satisfied (R06, an error rule)
                                   Main.toolstripAllRules.ToolStripMenuItemRulToSat.PerformClick()
                                   ' a double click on the R05 row at REQ.2 opens its notes cell; the assessor types a comment
                                   Dim g = Main.flexgridAllRules
                                   ' Selecting the R05 row at REQ.2 first makes the double click
                                   ' edit that row's notes cell.
                                   g.Row = RuleRow("R05", "SQ.X.P002")
                                   Raise(g, "OnDoubleClick", EventArgs.Empty)
                                   ' Single also asserts that exactly one TextBox editor is open
                                   ' in the grid.
                                   Dim editor = g.Controls.OfType(Of TextBox)().Single()
                                   editor.Text = "Plan exists, not yet released"
                                   ' Raising EndEdit commits the typed text to the row's process.
                                   ' It is found on the grid's own type or one of its bases.
                                   Raise(g, "EndEdit", True, True)
                               End Sub)
            Assert.Contains("R06@SQ.X.P002=Satisfied", RuleResults())
            ' Both the override and the comment are checked only after a round trip through the
            ' saved file.
            Dim path As String = SaveAndReopen("rules-override")
            Try
                Dim rules = MainWindowModule.AssessmentTool.Assessment.AssessmentRules
                ' After the reload the override lives in the data model as UserStatus on the R06
                ' application at REQ.2.
                Dim r06 = rules.Single(Function(r) r.ID = "R06").AppliedAtList.Single(Function(a) a.ProcessID = "SQ.X.P002")
                Assert.Equal("Satisfied", r06.UserStatus)
                Dim r05 = rules.Single(Function(r) r.ID = "R05").AppliedAtList
                Assert.Equal("Plan exists, not yet released", r05.Single(Function(a) a.ProcessID = "SQ.X.P002").Comment)
                ' The comment must be stored only on the REQ.2 application of R05. Every other
                ' application of R05 has an empty comment.
                Assert.Empty(r05.Where(Function(a) a.ProcessID <> "SQ.X.P002" AndAlso Not String.IsNullOrEmpty(a.Comment)))
                ' A fresh check after reopening must not overwrite the loaded user status or the
                ' comment.
                ProgramFixture.Run(Sub()
                                       Main.ribbonMain.SelectedTab = Main.ribbonTabStep2
                                       Click(Main.ribbonButtonRuleCheckAllProcesses)
                                   End Sub)
                Assert.Contains("R06@SQ.X.P002=Satisfied", RuleResults())
                ' The notes text sits in column 1 of the row right after the rule's own row.
                Assert.Contains("Plan exists, not yet released", ProgramFixture.Run(Function() CStr(Main.flexgridAllRules(RuleRow("R05", "SQ.X.P002") + 1, 1))))
            Finally
                ' The inner Finally deletes the saved file. The outer one still resets the licence
                ' flags.
                IO.File.Delete(path)
            End Try
        Finally
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub FilterShowsTheChosenResultsAndEnvironmentsSetWhichRulesApply()
        Try
            OpenDemoWithRuleChecker()
            ProgramFixture.Run(Sub()
                                   Click(Main.ribbonButtonRuleCheckAllProcesses)
                                   ' Each filter item toggles its category. After these clicks
                                   ' errors are hidden and indetermined results are shown, while
                                   ' warnings stay visible.
                                   Main.toolstripAllRules.ToolStripMenuItemError.PerformClick()
                                   Main.toolstripAllRules.ToolStripMenuItemIndetermined.PerformClick()
                               End Sub)
            Assert.Equal({"R03@SQ.X.P003=Warning", "R05@SQ.X.P002=Warning", "R06@SQ.X.P002=Indetermined"}, RuleResults(True).OrderBy(Function(s) s))

            ' the demo is rated for agile development (AGE); unticking it makes the agile rule R06 not apply
            Dim gq As String = Nothing
            ProgramFixture.Run(Sub()
                                   ' Unticking AGE writes "0" into the questionnaire answer
                                   ' GQAAChkAGL. The refresh then marks R06 as ignored instead of
                                   ' Indetermined.
                                   Main.toolstripAllRules.ToolStripMenuItemAGE.PerformClick()
                                   Main.btnRuleCheckerRefresh.PerformClick()
                                   gq = MainWindowModule.AssessmentTool.GetProcessUserValue("GQAAChkAGL", "GQAboutassessment.GQ")
                               End Sub)
            ' Index 1 of SpecificEnvironments is the flag that the AGE item controls, as this test
            ' shows.
            Assert.False(RulesOperator.SpecificEnvironments(1))
            Assert.Equal("0", gq)
            Assert.Contains("R06@SQ.X.P002=ignored", RuleResults())
            ' Ignored results are hidden by the current filter, so R06 is in the grid but not
            ' among the visible rows.
            Assert.DoesNotContain(RuleResults(True), Function(r) r.StartsWith("R06"))
            ' ticked again, the answer reads "1" as the demo and the HTML report have it
            ProgramFixture.Run(Sub()
                                   ' Ticking AGE again restores the answer without a refresh. Only
                                   ' the stored value is read back.
                                   Main.toolstripAllRules.ToolStripMenuItemAGE.PerformClick()
                                   gq = MainWindowModule.AssessmentTool.GetProcessUserValue("GQAAChkAGL", "GQAboutassessment.GQ")
                               End Sub)
            Assert.Equal("1", gq)
        Finally
            ' The two filter clicks are repeated because the filter state outlives the test on the
            ' shared window. Repeating them restores errors to visible and indetermined to hidden.
            ProgramFixture.Run(Sub()
                                   Main.toolstripAllRules.ToolStripMenuItemError.PerformClick()
                                   Main.toolstripAllRules.ToolStripMenuItemIndetermined.PerformClick()
                               End Sub)
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    <Fact>
    Public Sub RuleCheckResultIsCopiedToTheClipboardAsRtf()
        Try
            OpenDemoWithRuleChecker()
            Dim rtf As String = Nothing
            Dim text As String = Nothing
            ProgramFixture.Run(Sub()
                                   ' Clearing first ensures the RTF read below comes from this
                                   ' copy and not from an earlier one.
                                   Clipboard.Clear()
                                   Click(Main.ribbonButtonRuleCheckAllProcesses)
                                   Click(Main.ribbonButtonCopyRuleCheckResultToClipboard)
                                   rtf = CStr(Clipboard.GetData(DataFormats.Rtf))
                                   ' A RichTextBox turns the RTF into plain text. Carriage returns
                                   ' are stripped, so each line break is a single LF that the
                                   ' assertions can match.
                                   Using box As New RichTextBox With {.Rtf = rtf}
                                       text = box.Text.Replace(vbCr, "")
                                   End Using
                               End Sub)
            Assert.StartsWith("{\rtf", rtf)
            ' The report opens with a summary naming the rule count and every checked process.
            ' Sections headed ERRORS, WARNINGS and INDETERMINED follow, with one line per result
            ' in the form "ID at process: name".
            Assert.Contains("Checking of 6 rules at processes DEV.1, MGT.1, REQ.1, REQ.2 completed.", text)
            Assert.Contains("ERRORS:" & vbLf & "R01 at DEV.1: A rated process must achieve its purpose", text)
            Assert.Contains("WARNINGS:" & vbLf & "R03 at DEV.1: ", text)
            Assert.Contains(vbLf & "R05 at REQ.2: ", text)
            Assert.Contains("INDETERMINED:" & vbLf & "R06 at REQ.2: Agile", text)
        Finally
            ActivationFeatures.initFeatures()
        End Try
    End Sub

#End Region

#Region "Rules the checker rests on"

    ''' <summary>A rule on PA 1.1 (REQ.1 rates it F, i.e. 3) against a fixed rating.</summary>
    <Theory>
    <InlineData("<", "L", False)>
    <InlineData("<=", "F", True)>
    <InlineData(">", "L", True)>
    <InlineData(">=", "F", True)>
    <InlineData("==", "L", False)>
    <InlineData("!=", "L", True)>
    <InlineData("=+-1", "L", True)>
    <InlineData("!=+-1", "P", True)>
    Public Sub EachCompareOperatorRaisesTheRuleWhenItHolds(compare As String, value As String, raised As Boolean)
        ' Each case compares REQ.1's PA 1.1 rating against a fixed letter on the N, P, L, F scale,
        ' where F is 3, L is 2 and P is 1. For example, "=+-1" with L holds because 3 is within
        ' one step of 2. "!=+-1" with P holds because 3 is two steps from 1.
        Dim passes As Boolean
        ProgramFixture.Run(Sub()
                               MainWindowModule.FileHandling.openDemoFile()
                               ' Loads the configured rule file so the rule checker has its rule
                               ' data before the check below.
                               RulesOperator.TryParseXMLRuleFile(AssessmentConfiguration.QuestionnaireFileRules)
                               Dim rule As New Rule With {.ID = "T1", .RaiseIf = New RaiseIf With {.ElementAType = "PA", .ElementAID = "1", .Compare = compare, .ElementBType = "Value", .ElementBID = value}}
                               Dim process = MainWindowModule.AssessmentTool.RuleCheckTestFunction("SQ.X.P001")
                               ' the flexgrid row the compare writes its texts into exists after a check
                               RulesOperator.CheckCurrentProcess("REQ.1", process, "2")
                               ' CheckElementCompare returns whether the rule passes. A rule is
                               ' raised when its RaiseIf comparison holds, so raised is the
                               ' negation of passes.
                               passes = RulesOperator.CheckElementCompare(rule.RaiseIf, process, rule.ID, rule)
                           End Sub)
        Assert.Equal(raised, Not passes)
    End Sub

    <Fact>
    Public Sub AnUnknownCompareOperatorIsReportedAndRaisesNothing()
        Dim passes As Boolean
        Dim dialogs = ProgramFixture.DialogsDuring(Sub()
                                                       MainWindowModule.FileHandling.openDemoFile()
                                                       RulesOperator.TryParseXMLRuleFile(AssessmentConfiguration.QuestionnaireFileRules)
                                                       ' "=<" is not one of the accepted operators; "<="
                                                       ' is.
                                                       Dim rule As New Rule With {.ID = "T1", .RaiseIf = New RaiseIf With {.ElementAType = "BP", .ElementAID = "REQ.1.BP.1", .Compare = "=<", .ElementBType = "Value", .ElementBID = "L"}, .Scope = "REQ.1"}
                                                       Dim process = MainWindowModule.AssessmentTool.RuleCheckTestFunction("SQ.X.P001")
                                                       RulesOperator.CheckCurrentProcess("REQ.1", process, "2")
                                                       passes = RulesOperator.CheckElementCompare(rule.RaiseIf, process, rule.ID, rule)
                                                   End Sub)
        ' On an unknown operator the compare reports a dialog and counts the rule as passing, so
        ' nothing is raised.
        Assert.True(passes)
        Assert.Contains(dialogs, Function(d) d.Contains("incompatible compare-character"))
    End Sub

    ''' <summary>
    ''' One rule per branch of the check, read from a rule file as the Ctrl+Shift refresh reads
    ''' it. REQ.2 rates PA 1.1 L (67 %), PA 2.1 P (33 %), BP1 and BP2 L; DEV.1 leaves PA 2.1 unrated.
    ''' </summary>
    <Fact>
    Public Sub EachApplyIfRaiseIfAndAppliedAtBranchGivesItsResult()
        ' Each condition is written as TypeA|IdA|Compare|TypeB|IdB. The arguments after the ID are
        ' type, minimum capability level, scope, ApplyIf (empty for none), RaiseIf and
        ' determinable.
        Dim rules As String = "<?xml version=""1.0""?><ArrayOfRule>" &
            RuleXml("B1", "Error", "2", "REQ.2", "", "BP|REQ.2.BP.1|<|Value|L", "1") &
            RuleXml("B2", "Error", "2", "REQ.2", "", "BP|REQ.2.BP.1|>=|Value|L", "1") &
            RuleXml("B3", "Warning", "2", "REQ.2", "", "BP|REQ.2.BP.1|>=|Value|L", "0") &
            RuleXml("B4", "Error", "2", "*", "PA|1|==|Value|F", "PA|1|<|Value|F", "1") &
            RuleXml("B5", "Error", "2", "*", "PA|2|>=|Value|N", "PA|2|<|PA|1", "1") &
            RuleXml("B6", "Error", "3", "*", "", "PA|1|<|Value|F", "1") &
            RuleXml("B7", "Error", "2", "*,!REQ.2", "", "PA|1|<|Value|F", "1") &
            RuleXml("B8", "Error", "2", "REQ.2", "", "BP|REQ.2.BP.2|==|BP|REQ.2.BP.1", "1") &
            "</ArrayOfRule>"
        ' The file is written to the temp folder and removed in the Finally block.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "rules-branches.xml")
        IO.File.WriteAllText(file, rules)
        Try
            ActivationFeatures.FeatureRuleChecking = True
            OpenDemoWithRuleChecker()
            ProgramFixture.Run(Sub()
                                   ' The forced parse replaces the demo's rules with the B rules
                                   ' and reports success as True.
                                   Assert.True(RulesOperator.TryParseXMLRuleFileForced(file))
                                   ' R.. of the demo are gone; an ignored application is kept ignored
                                   RulesOperator.RulesAvailableInXml.Single(Function(r) r.ID = "B4").AppliedAtList.Add(New AppliedAt With {.ProcessID = "SQ.X.P001", .Ignored = "1", .Status = "Raised"})
                                   ' The ignored B4 application at REQ.1 is added before the check
                                   ' runs.
                                   Click(Main.ribbonButtonRuleCheckAllProcesses)
                               End Sub)
            Dim results = RuleResults()
            Assert.Contains("B1@SQ.X.P002=Satisfied", results)      ' raise condition does not hold
            Assert.Contains("B2@SQ.X.P002=Error", results)          ' holds, no apply condition
            Assert.Contains("B3@SQ.X.P002=Indetermined", results)   ' holds, but the rule is not determinable
            Assert.Contains("B4@SQ.X.P002=na", results)             ' holds, but its apply condition (PA 1.1 is F) does not
            Assert.Contains("B4@SQ.X.P001=ignored", results)        ' does not hold at REQ.1, which is ignored there
            Assert.Contains("B5@SQ.X.P003=na", results)             ' apply condition fails: PA 2.1 of DEV.1 not rated
            Assert.Contains("B5@SQ.X.P002=Error", results)          ' holds, PA 2.1 (P) below PA 1.1 (L), and applies
            Assert.Contains("B6@SQ.X.P002=na", results)             ' needs capability level 3, the assessment goes to 2
            ' The scope "*,!REQ.2" excludes REQ.2, so B7 gets no row there at all, not even na.
            Assert.DoesNotContain(results, Function(r) r.StartsWith("B7@SQ.X.P002"))
            ' DEV.1 rates PA 1.1 P, which is below F, so B7 is raised there.
            Assert.Contains("B7@SQ.X.P003=Error", results)
            Assert.Contains("B8@SQ.X.P002=Error", results)          ' element against element: BP2 = BP1 = L
        Finally
            IO.File.Delete(file)
            ActivationFeatures.initFeatures()
        End Try
    End Sub

    Private Shared Function RuleXml(id As String, type As String, clMin As String, scope As String, applyIf As String, raiseIf As String, determinable As String) As String
        ' Splits the condition at "|" and expects at least five parts. A pipe inside a value would
        ' shift the fields, and fewer than five parts throws IndexOutOfRangeException.
        Dim cond = Function(tag As String, c As String)
                       Dim p = c.Split("|"c)
                       ' The operator is escaped because "<" and ">" would otherwise break the
                       ' XML. For example, ">=" is written as "&gt;=".
                       Return "<" & tag & "><ElementAType>" & p(0) & "</ElementAType><ElementAID>" & p(1) & "</ElementAID><Compare>" & Security.SecurityElement.Escape(p(2)) &
                              "</Compare><ElementBType>" & p(3) & "</ElementBType><ElementBID>" & p(4) & "</ElementBID></" & tag & ">"
                   End Function
        ' An empty applyIf leaves ApplyIfsList empty, so the rule applies without a condition.
        ' AppliedAtList starts empty for every generated rule.
        Return "<Rule><ID>" & id & "</ID><Type>" & type & "</Type><NameEN>" & id & "</NameEN><NameDE>" & id & "</NameDE><PreconditionCLmin>" & clMin &
               "</PreconditionCLmin><Scope>" & Security.SecurityElement.Escape(scope) & "</Scope><ApplyIfsList>" & If(applyIf = "", "", cond("ApplyIf", applyIf)) & "</ApplyIfsList>" &
               cond("RaiseIf", raiseIf) & "<AffectedProcessElement>PA</AffectedProcessElement><RuleSet>1</RuleSet><AppliedAtList /><Determinable>" & determinable & "</Determinable></Rule>"
    End Function

    <Fact>
    Public Sub ARuleFileThatDoesNotParseIsReportedAndLeavesTheCheckerInvalid()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "rules-broken.xml")
        ' The end tag "</Rul>" does not match "<Rule>", so the file is not well-formed XML.
        IO.File.WriteAllText(file, "<?xml version=""1.0""?><ArrayOfRule><Rule><ID>X1</ID></Rul></ArrayOfRule>")
        Try
            ActivationFeatures.FeatureRuleChecking = True
            Dim parsed As Boolean = True
            Dim dialogs = ProgramFixture.DialogsDuring(Sub()
                                                           MainWindowModule.FileHandling.openDemoFile()
                                                           parsed = RulesOperator.TryParseXMLRuleFileForced(file)
                                                       End Sub)
            ' A failed parse returns False and also marks the checker's rule file as invalid.
            Assert.False(parsed)
            Assert.False(RulesOperator.RuleFileIsValid)
            ' Exactly one dialog is shown, and its text names the file path.
            Assert.Single(dialogs)
            Assert.Contains(file, dialogs(0))
        Finally
            IO.File.Delete(file)
            ActivationFeatures.initFeatures()
        End Try
    End Sub

#End Region

#Region "Charts"

    ''' <summary>
    ''' Reads the Y value of the first point in the given series of chart group 0.
    ''' </summary>
    Private Shared Function SeriesY(chart As C1.Win.C1Chart.C1Chart, series As Integer) As Double
        Return chart.ChartGroups(0).ChartData.SeriesList(series).Y(0)
    End Function

    ''' <summary>The process chart shows each attribute's percentage, read from the ratings, on its series.</summary>
    <Fact>
    Public Sub ProcessChartsCarryTheAttributeRatingsAndNextMovesToTheNextChart()
        OpenDemoOnAnalyze("PRC.SQ.X.P002")
        ProgramFixture.Run(Sub()
                               Dim tool = MainWindowModule.AssessmentTool
                               Dim chart = Main.AnalyzeContent.ChartingComponent
                               Assert.Equal("PRC.SQ.X.P002", Main.StatusLabelAnalyzeCurrentChartId.Text)
                               For pa As Integer = 1 To 3
                                   ' The stored percentage string is turned into a fraction; for
                                   ' example, "67" becomes 0.67. The ratings are read from CD.PA01
                                   ' through CD.PA03.
                                   Dim rating As Double = CDbl(tool.GetUserValue("ratingPercentPractice", "SQ.X.P002", "CD.PA0" & pa)) / 100
                                   ' Attribute n is drawn as a pair of series. Series 2n-1 carries
                                   ' the rating and series 2n-2 the remainder. For PA 1 that is
                                   ' series 1 and 0, for PA 3 series 5 and 4.
                                   Assert.Equal(rating, SeriesY(chart, 2 * (pa - 1) + 1), 6)
                                   Assert.Equal(1 - rating, SeriesY(chart, 2 * (pa - 1)), 6)
                               Next
                               Assert.Equal({0.67, 0.33, 0.67}, {SeriesY(chart, 1), SeriesY(chart, 3), SeriesY(chart, 5)})
                               ' Next moves from REQ.2 to DEV.1, whose PA 1.1 is drawn at 0.16.
                               Click(Main.ribbonButtonAnalyzeNavNext)
                               Assert.Equal("PRC.SQ.X.P003", Main.StatusLabelAnalyzeCurrentChartId.Text)
                               Assert.Equal(0.16, SeriesY(chart, 1), 6)
                           End Sub)
    End Sub

    <Fact>
    Public Sub DisplayOptionsRedrawTheChartAndAreKept()
        OpenDemoOnAnalyze("PRC.SQ.X.P001")
        ProgramFixture.Run(Sub()
                               Dim chart = Main.AnalyzeContent.ChartingComponent
                               ' Collects the texts of visible, non-empty chart labels, re-read on
                               ' each call so every assertion sees the chart as currently drawn.
                               Dim labels = Function() Enumerable.Range(0, chart.ChartLabels.LabelsCollection.Count).Select(Function(i) chart.ChartLabels.LabelsCollection(i)).Where(Function(l) l.Visible AndAlso l.Text <> "").Select(Function(l) l.Text).ToList()
                               Click(Main.ribbonToggleButtonAnalyzeValuesPercent)
                               ' With percent values on, REQ.1 shows one label per attribute. The
                               ' choice is also stored in the user settings as "percent".
                               Assert.Equal({"100%", "67%", "67%"}, labels())
                               Assert.Equal("percent", MainWindowModule.AssessmentTool.UserSettings.ChartsShowValues)
                               Click(Main.ribbonToggleButtonAnalyzeValuesPercent)
                               Assert.Empty(labels())

                               Dim inverted As Boolean = chart.ChartArea.Inverted
                               ' Clicks whichever orientation button is not pressed, so the chart
                               ' flips either way. The same expression at the end flips it back
                               ' for later tests.
                               Click(If(Main.ribbonToggleButtonAnalyzeVertical.Pressed, Main.ribbonToggleButtonAnalyzeHorizontal, Main.ribbonToggleButtonAnalyzeVertical))
                               Assert.NotEqual(inverted, chart.ChartArea.Inverted)

                               Dim size As Single = chart.Font.Size
                               Click(Main.ribbonButtonAnalyzeFontBigger)
                               Assert.True(chart.Font.Size > size)
                               ' The status bar shows the font size as a whole number.
                               Assert.Equal(CInt(chart.Font.Size).ToString, Main.StatusLabelAnalyzeFontSize.Text)
                               Click(Main.ribbonButtonAnalyzeFontSmaller)

                               Click(Main.ribbonToggleButtonAnalyzeShow3D)
                               ' The 3D choice is stored as the Pressed flag's text, "True" or
                               ' "False". The second click restores the original state.
                               Assert.Equal(Main.ribbonToggleButtonAnalyzeShow3D.Pressed.ToString, MainWindowModule.AssessmentTool.UserSettings.ChartsShow3D)
                               Click(Main.ribbonToggleButtonAnalyzeShow3D)
                               Click(If(Main.ribbonToggleButtonAnalyzeVertical.Pressed, Main.ribbonToggleButtonAnalyzeHorizontal, Main.ribbonToggleButtonAnalyzeVertical))
                           End Sub)
    End Sub

    <Fact>
    Public Sub AnnotationAliasAndReportChoiceOfAChartAreSaved()
        OpenDemoOnAnalyze("CLC.ALL")
        ProgramFixture.Run(Sub()
                               With Main.AnalyzeContent
                                   .RTFChartAnnotation.Text = "Two processes reach level 2."
                                   ' Raising OnLeave lets the annotation box save its text. The
                                   ' alias and the report checkbox need no such event before the
                                   ' save.
                                   Raise(.RTFChartAnnotation, "OnLeave", EventArgs.Empty)
                                   .txtAliasname.Text = "Levels reached"
                                   .chkChartinReport.Checked = Not .chkChartinReport.Checked
                               End With
                           End Sub)
        ' The checkbox state is read as "1" or "0", the same form the chart value is expected to
        ' take after the reload.
        Dim inReport As String = ProgramFixture.Run(Function() If(Main.AnalyzeContent.chkChartinReport.Checked, "1", "0"))
        Dim path As String = SaveAndReopen("charts-annotated")
        Try
            Dim tool = MainWindowModule.AssessmentTool
            Assert.Contains("Two processes reach level 2.", tool.GetChartUservalue("Annotation", "CLC.ALL"))
            ' The annotation is stored as RTF that contains the typed text.
            Assert.StartsWith("{\rtf", tool.GetChartUservalue("Annotation", "CLC.ALL"))
            Assert.Equal("Levels reached", tool.GetChartUservalue("Aliasname", "CLC.ALL"))
            Assert.Equal(inReport, tool.GetChartUservalue("InReport", "CLC.ALL"))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ChartImageAndChartIdAreCopiedToTheClipboard()
        OpenDemoOnAnalyze("PAC.ALL")
        ProgramFixture.Run(Sub()
                               ' Mono's clipboard drops bitmaps, so only the clearing the copy begins with shows
                               Clipboard.SetText("before")
                               Dim chart = Main.AnalyzeContent.ChartingComponent
                               Dim back As Color = chart.BackColor
                               Click(Main.ribbonButtonAnalyzeCopyToClipboard)
                               ' The copy begins by clearing the clipboard, so the earlier text is
                               ' gone.
                               Assert.False(Clipboard.ContainsText())
                               ' After the copy the chart header is hidden, and the background
                               ' colour is the same as before the copy.
                               Assert.False(chart.Header.Visible)
                               Assert.Equal(back, chart.BackColor)

                               ' The chart id is copied only when the status strip is clicked
                               ' while the pointer is over the chart-id label. The enter and leave
                               ' events bracket that click.
                               Raise(Main.StatusLabelAnalyzeCurrentChartId, "OnMouseEnterItem")
                               Raise(Main.StatusStrip, "OnClick", EventArgs.Empty)
                               Raise(Main.StatusLabelAnalyzeCurrentChartId, "OnMouseLeaveItem")
                               Assert.Equal("PAC.ALL", Clipboard.GetText())
                           End Sub)
    End Sub

    <Fact>
    Public Sub FullScreenChartWindowShowsAndFollowsTheChart()
        OpenDemoOnAnalyze("PRC.SQ.X.P001")
        ProgramFixture.Run(Sub()
                               Click(Main.ribbonToggleButtonAnalyzeFullScreen)
                               Dim window = Main.ChartsFullScreenWindow
                               Try
                                   Assert.True(window.Visible)
                                   ' REQ.1 rates PA 1.1 at 100 %, so series 1 of the full-screen
                                   ' chart is 1.0.
                                   Assert.Equal(1.0, SeriesY(window.ChartingComponent, 1))
                                   Assert.Equal("PRC.SQ.X.P001", window.StatusLabelCurrentChartId.Text)
                                   ' Next in the full-screen window moves that window to REQ.2 and
                                   ' also moves the main Analyze chart.
                                   Click(window.ribbonButtonAnalyzeNavNext)
                                   Assert.Equal("PRC.SQ.X.P002", window.StatusLabelCurrentChartId.Text)
                                   Assert.Equal(0.67, SeriesY(window.ChartingComponent, 1), 6)
                                   Assert.Equal(0.67, SeriesY(Main.AnalyzeContent.ChartingComponent, 1), 6)
                               Finally
                                   ' Closing through the window's own button also releases the
                                   ' ribbon toggle, as the assertions below check.
                                   Click(window.ribbonButtonCloseFullScreen)
                               End Try
                               Assert.False(window.Visible)
                               Assert.False(Main.ribbonToggleButtonAnalyzeFullScreen.Pressed)
                               ' opened again, the ribbon toggle closes the new window too
                               Click(Main.ribbonToggleButtonAnalyzeFullScreen)
                               ' Each open creates a new window, so the property is read again
                               ' before the toggle closes it.
                               window = Main.ChartsFullScreenWindow
                               Click(Main.ribbonToggleButtonAnalyzeFullScreen)
                               Assert.False(window.Visible)
                           End Sub)
    End Sub

#End Region
End Class
