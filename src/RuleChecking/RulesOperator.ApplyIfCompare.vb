' Decides whether one ApplyIf condition of a rule fails for a given process by resolving two
' elements to values and comparing them. Each side starts from the current process id and splits
' off a trailing a, b, c or d. An other-process prefix can switch that side to another process.
' The element type then picks a mapping dictionary and a field ID, and AssessmentTool.GetUserValue
' reads the stored value; side B may instead be a literal. PA, BP and GP values are turned into
' NPLF form and then compared as integers or as strings, using module-level split arrays shared
' within RulesOperator.
Imports CoreAssessmentData.QuestTool_DataTypes


Imports Torrelio.QuestTool.Assessment

Namespace RuleChecking
Partial Public Module RulesOperator


    ''' <summary>
    ''' Returns False when the ApplyIf, the rule or the process is Nothing, and otherwise the
    ''' negation of the comparison, so True means the two values do not satisfy the ApplyIf's
    ''' Compare operator. Both sides are resolved the same way, apart from the Scope check in side
    ''' A's BP case and the literal Value case that only side B has.
    ''' </summary>
    Public Function CheckElementCompare(actualApplyIf As ApplyIf, currentProcess As Assessment.StandardTextsProcessDimension.Process, actualRule As Rule) As Boolean
        'ApplyIf ist Teil einer Rule
        'Aufruf an zwei Stellen:
        ' ##1 neuer ProzessId -> Enumerate Rules
        ' ##2 neuer Scope -> Enumerate Rules
        ' -> safeguard durch verzicht auf Überprüfung bei Enumerate Rules (und nur dort)
        If actualApplyIf Is Nothing Then Return False
        If actualRule Is Nothing Then Return False

        ' Every lookup below depends on the process id, so without a process nothing is read.
        If Not currentProcess Is Nothing Then
            Dim tempErrorID As String = actualRule.ID
            Dim tempElementAId As String
            Dim tempElementAFieldID As String
            tempElementAId = ElementCompareMapping(actualApplyIf.ElementAType)
            Dim tempElementAText As String = actualApplyIf.ElementAID
            Dim tempElementAProcessId As String = currentProcess.ProcessId
            Dim tempElementAProcessIdWithoutBase As String
            Dim tempElementAProcessIdBase As String
            ' A process id ending in one of these letters is split: "M2b" gives "M2" without the
            ' letter and "b" as the letter. "M2" keeps "M2" for both the id and the part without a
            ' letter, and the letter is empty. The part without the letter is what Replace looks
            ' for in mapped element texts further down.
            If InStr("abcd", Right(tempElementAProcessId, 1)) > 0 Then
                tempElementAProcessIdWithoutBase = Left(tempElementAProcessId, tempElementAProcessId.Length - 1)
                tempElementAProcessIdBase = Right(tempElementAProcessId, 1)
            Else
                tempElementAProcessIdWithoutBase = tempElementAProcessId
                tempElementAProcessIdBase = ""
            End If
            ' Fills the module-level tempElementIDSplittedA. An element id with exactly one
            ' RuleSeparatorOtherProcess names another process in its first part. That part is
            ' mapped through ProcessMapping into the process id used for the lookup, and the
            ' second part becomes the element text. Any other number of parts leaves both
            ' unchanged. A missing ProcessMapping key sets the process id to Nothing. The part
            ' without the letter still comes from the current process.
            tempElementIDSplittedA = tempElementAText.Split(RuleSeparatorOtherProcess)
            If tempElementIDSplittedA.Count = 2 Then
                ProcessMapping.TryGetValue(tempElementIDSplittedA(0), tempElementAProcessId)
                tempElementAText = tempElementIDSplittedA(1)
            End If


            ' Side B repeats the same letter split and other-process handling with its own
            ' variables and the module-level tempElementIDSplittedB.
            Dim tempElementBId As String
            Dim tempElementBFieldID As String
            tempElementBId = ElementCompareMapping(actualApplyIf.ElementBType)
            Dim tempElementBText As String = actualApplyIf.ElementBID
            Dim tempElementBProcessId As String = currentProcess.ProcessId
            Dim tempElementBProcessIdWithoutBase As String
            Dim tempElementBProcessIdBase As String
            If InStr("abcd", Right(tempElementBProcessId, 1)) > 0 Then
                tempElementBProcessIdWithoutBase = Left(tempElementBProcessId, tempElementBProcessId.Length - 1)
                tempElementBProcessIdBase = Right(tempElementBProcessId, 1)
            Else
                tempElementBProcessIdWithoutBase = tempElementBProcessId
                tempElementBProcessIdBase = ""
            End If
            tempElementIDSplittedB = tempElementBText.Split(RuleSeparatorOtherProcess)
            If tempElementIDSplittedB.Count = 2 Then
                ProcessMapping.TryGetValue(tempElementIDSplittedB(0), tempElementBProcessId)
                tempElementBText = tempElementIDSplittedB(1)
            End If

            Dim tempValueA As String
            Dim tempValueB As String
            Dim tempUserSelection As String = ""
            Dim tempStandardSelection As String = ""
            Dim tempStandardSelectionInt As Integer = 0
            Dim tempUserSelectionInt As Integer = 0




            tempElementAFieldID = ""
            tempElementBFieldID = ""
            tempValueA = ""
            tempValueB = ""
            tempStandardSelectionInt = 0
            tempUserSelectionInt = 0

            ' The type is matched against enum names as strings. Each case maps the element text
            ' to a lookup key and chooses the field ID that GetUserValue reads. A type that
            ' matches no case leaves the field ID empty and the text as given.
            Select Case actualApplyIf.ElementAType
                Case ElementCompareType.PA.ToString
                    ' Every TryGetValue here writes back into the element text, so a lookup miss
                    ' turns it into Nothing. PA and GP keys, for notes too, are "PA" or "GP", a
                    ' space, then the element text; BP keys are the raw text.
                    PAMapping.TryGetValue(actualApplyIf.ElementAType & " " & tempElementAText, tempElementAText)
                    tempElementAFieldID = ElementfieldIDs.ratingPercentPractice.ToString
                Case ElementCompareType.PANote.ToString
                    PAMapping.TryGetValue(ElementCompareType.PA.ToString & " " & tempElementAText, tempElementAText)
                    tempElementAFieldID = ElementfieldIDs.NotePA.ToString
                Case ElementCompareType.GP.ToString
                    GPMapping.TryGetValue(actualApplyIf.ElementAType & " " & tempElementAText, tempElementAText)
                    tempElementAFieldID = ElementfieldIDs.RatingGPs.ToString
                Case ElementCompareType.GPNote.ToString
                    GPMapping.TryGetValue(ElementCompareType.GP.ToString & " " & tempElementAText, tempElementAText)
                    tempElementAFieldID = ElementfieldIDs.GPNote.ToString
                Case ElementCompareType.BP.ToString
                    ' The BP text must contain at least one RuleSeparator, since its first two
                    ' parts are indexed. Those parts joined with "." (for example "X" and "Y" give
                    ' "X.Y") are compared with the rule's Scope. Only when they differ is the
                    ' process id replaced by the ProcessMapping entry for that joined value, and
                    ' this also overrides an other-process prefix.
                    If actualRule.Scope <> tempElementAText.Split(RuleSeparator)(0) & "." & tempElementAText.Split(RuleSeparator)(1) Then
                        ProcessMapping.TryGetValue(tempElementAText.Split(RuleSeparator)(0) & "." & tempElementAText.Split(RuleSeparator)(1), tempElementAProcessId)
                    End If
                    BPMapping.TryGetValue(tempElementAText, tempElementAText)
                    ' Puts the process id in effect into the mapped text. With the current process
                    ' "M2b", every "M2" in the mapped key becomes "M2b". With "M2" the replacement
                    ' changes nothing.
                    tempElementAText = Replace(tempElementAText, tempElementAProcessIdWithoutBase, tempElementAProcessId)
                    tempElementAFieldID = ElementfieldIDs.RatingBPs.ToString
                Case ElementCompareType.BPNote.ToString
                    BPMapping.TryGetValue(tempElementAText, tempElementAText)
                    tempElementAText = Replace(tempElementAText, tempElementAProcessIdWithoutBase, tempElementAProcessId)
                    tempElementAFieldID = ElementfieldIDs.BPNote.ToString
                ' For Process the mapped and adjusted text also becomes the process id, so
                ' GetUserValue receives the same string as process and as element.
                Case ElementCompareType.Process.ToString
                    ProcessMapping.TryGetValue(tempElementAText, tempElementAText)
                    tempElementAFieldID = ElementfieldIDs.RatingPercentP.ToString
                    tempElementAText = Replace(tempElementAText, tempElementAProcessIdWithoutBase, tempElementAProcessId)
                    tempElementAProcessId = tempElementAText
                Case ElementCompareType.Strength.ToString
                    ProcessMapping.TryGetValue(tempElementAText, tempElementAText)
                    tempElementAText = Replace(tempElementAText, tempElementAProcessIdWithoutBase, tempElementAProcessId)
                    tempElementAFieldID = ElementfieldIDs.NoteStrengths.ToString
                Case ElementCompareType.Weakness.ToString
                    ProcessMapping.TryGetValue(tempElementAText, tempElementAText)
                    tempElementAText = Replace(tempElementAText, tempElementAProcessIdWithoutBase, tempElementAProcessId)
                    tempElementAFieldID = ElementfieldIDs.NoteWeakness.ToString
                Case ElementCompareType.Improve.ToString
                    ProcessMapping.TryGetValue(tempElementAText, tempElementAText)
                    tempElementAText = Replace(tempElementAText, tempElementAProcessIdWithoutBase, tempElementAProcessId)
                    tempElementAFieldID = ElementfieldIDs.NoteImprove.ToString
                Case ElementCompareType.Note.ToString
                    ProcessMapping.TryGetValue(tempElementAText, tempElementAText)
                    tempElementAText = Replace(tempElementAText, tempElementAProcessIdWithoutBase, tempElementAProcessId)
                    tempElementAFieldID = ElementfieldIDs.NoteNote.ToString

            End Select
            ' A Nothing text means a lookup missed. Then only a message box naming the rule ID
            ' appears, and tempStandardSelection stays "", which later forces the string
            ' comparison.
            If Not IsNothing(tempElementAText) Then
                tempStandardSelection = AssessmentTool.GetUserValue(tempElementAFieldID, tempElementAProcessId, tempElementAText)
            Else
                MsgBox("Error at " & tempErrorID)
            End If

            Select Case actualApplyIf.ElementBType
                Case ElementCompareType.PA.ToString
                    PAMapping.TryGetValue(actualApplyIf.ElementBType & " " & tempElementBText, tempElementBText)
                    tempElementBFieldID = ElementfieldIDs.ratingPercentPractice.ToString
                Case ElementCompareType.PANote.ToString
                    PAMapping.TryGetValue(ElementCompareType.PA.ToString & " " & tempElementBText, tempElementBText)
                    tempElementBFieldID = ElementfieldIDs.NotePA.ToString
                Case ElementCompareType.GP.ToString
                    GPMapping.TryGetValue(actualApplyIf.ElementBType & " " & tempElementBText, tempElementBText)
                    tempElementBFieldID = ElementfieldIDs.RatingGPs.ToString
                Case ElementCompareType.GPNote.ToString
                    GPMapping.TryGetValue(ElementCompareType.GP.ToString & " " & tempElementBText, tempElementBText)
                    tempElementBFieldID = ElementfieldIDs.GPNote.ToString
                ' Side B's BP case has no Scope check, so its process id stays the current one or
                ' the one from the other-process prefix.
                Case ElementCompareType.BP.ToString
                    BPMapping.TryGetValue(tempElementBText, tempElementBText)
                    tempElementBText = Replace(tempElementBText, tempElementBProcessIdWithoutBase, tempElementBProcessId)
                    tempElementBFieldID = ElementfieldIDs.RatingBPs.ToString
                Case ElementCompareType.BPNote.ToString
                    BPMapping.TryGetValue(tempElementBText, tempElementBText)
                    tempElementBText = Replace(tempElementBText, tempElementBProcessIdWithoutBase, tempElementBProcessId)
                    tempElementBFieldID = ElementfieldIDs.BPNote.ToString
                Case ElementCompareType.Process.ToString
                    ProcessMapping.TryGetValue(tempElementBText, tempElementBText)
                    tempElementBText = Replace(tempElementBText, tempElementBProcessIdWithoutBase, tempElementBProcessId)
                    tempElementBFieldID = ElementfieldIDs.RatingPercentP.ToString
                    tempElementBProcessId = tempElementBText
                Case ElementCompareType.Strength.ToString
                    ProcessMapping.TryGetValue(tempElementBText, tempElementBText)
                    tempElementBText = Replace(tempElementBText, tempElementBProcessIdWithoutBase, tempElementBProcessId)
                    tempElementBFieldID = ElementfieldIDs.NoteStrengths.ToString
                Case ElementCompareType.Weakness.ToString
                    ProcessMapping.TryGetValue(tempElementBText, tempElementBText)
                    tempElementBText = Replace(tempElementBText, tempElementBProcessIdWithoutBase, tempElementBProcessId)
                    tempElementBFieldID = ElementfieldIDs.NoteWeakness.ToString
                Case ElementCompareType.Improve.ToString
                    ProcessMapping.TryGetValue(tempElementBText, tempElementBText)
                    tempElementBText = Replace(tempElementBText, tempElementBProcessIdWithoutBase, tempElementBProcessId)
                    tempElementBFieldID = ElementfieldIDs.NoteImprove.ToString
                Case ElementCompareType.Note.ToString
                    ProcessMapping.TryGetValue(tempElementBText, tempElementBText)
                    tempElementBText = Replace(tempElementBText, tempElementBProcessIdWithoutBase, tempElementBProcessId)
                    tempElementBFieldID = ElementfieldIDs.NoteNote.ToString
                ' Value makes side B a literal. ElementBID itself is the value, it is also held in
                ' the field ID variable, and GetUserValue is skipped below.
                Case ElementCompareType.Value.ToString
                    tempElementBFieldID = actualApplyIf.ElementBID
                    tempUserSelection = tempElementBFieldID
                    ' When side A is PA and the literal is numeric, the literal is read as a
                    ' slider percentage and turned into the same NPLF text that side A's value
                    ' gets below. Otherwise a literal that is a key of NPLFtoNumber is replaced by
                    ' its number, and any other literal is kept as written.
                    If actualApplyIf.ElementAType = ElementCompareType.PA.ToString And IsNumeric(tempUserSelection) Then
                        'calculate NPLF from Sliderposition
                        tempUserSelection = AssessmentTool.getSliderNumberFromSliderPercentage(tempUserSelection)
                        tempUserSelection = SliderNumberToNPLF(CInt(tempUserSelection)).ToString
                    ElseIf NPLFtoNumber.ContainsKey(tempUserSelection) Then
                        'calculate Number for NPLF
                        tempUserSelection = NPLFtoNumber(tempUserSelection)
                    End If
            End Select

            ' Side B's stored value is read here for every type except Value, after its field ID,
            ' process id and text have been settled above.
            If actualApplyIf.ElementBType <> ElementCompareType.Value.ToString Then
                tempUserSelection = AssessmentTool.GetUserValue(tempElementBFieldID, tempElementBProcessId, tempElementBText)
            End If

            'Unterschied zu ein und auswählen
            If actualApplyIf.ElementAType = ElementCompareType.PA.ToString Then
                ' Brings side A into comparable form. A PA value goes from slider percentage to
                ' slider number and, if that parses as an integer, to SliderNumberToNPLF's text.
                tempStandardSelection = AssessmentTool.getSliderNumberFromSliderPercentage(tempStandardSelection)
                If Integer.TryParse(tempStandardSelection, tempStandardSelectionInt) Then
                    tempStandardSelection = SliderNumberToNPLF(tempStandardSelectionInt).ToString
                End If
            ElseIf actualApplyIf.ElementAType = ElementCompareType.BP.ToString Or
                   actualApplyIf.ElementAType = ElementCompareType.GP.ToString Then
                ' BP and GP integer ratings go through PracticeRatingsToNPLF. Text that does not
                ' parse, such as an empty result, stays unchanged.
                If Integer.TryParse(tempStandardSelection, tempStandardSelectionInt) Then
                    tempStandardSelection = PracticeRatingsToNPLF(tempStandardSelectionInt).ToString
                End If
            End If

            ' Side B gets the same conversion chosen by its own type. A Value literal is not
            ' converted again here, because its type is Value and it was handled when it was read.
            If actualApplyIf.ElementBType = ElementCompareType.PA.ToString Then
                tempUserSelection = AssessmentTool.getSliderNumberFromSliderPercentage(tempUserSelection)
                If Integer.TryParse(tempUserSelection, tempUserSelectionInt) Then
                    tempUserSelection = SliderNumberToNPLF(tempUserSelectionInt).ToString
                End If
            ElseIf actualApplyIf.ElementBType = ElementCompareType.BP.ToString Or
                   actualApplyIf.ElementBType = ElementCompareType.GP.ToString Then
                If Integer.TryParse(tempUserSelection, tempUserSelectionInt) Then
                    tempUserSelection = PracticeRatingsToNPLF(tempUserSelectionInt).ToString
                End If
            End If


            ' The And evaluates both TryParse calls, so both integer variables are filled whenever
            ' possible. NumericCompare is used only when both sides parse: "2" against "3"
            ' compares 2 with 3, while "" against "3" goes to StringCompare. Either result is
            ' negated before returning.
            If Integer.TryParse(tempStandardSelection, tempStandardSelectionInt) And
                   Integer.TryParse(tempUserSelection, tempUserSelectionInt) Then
                Return Not (NumericCompare(tempStandardSelectionInt, tempUserSelectionInt, actualApplyIf.Compare))
            Else
                Return Not (StringCompare(tempStandardSelection, tempUserSelection, actualApplyIf.Compare))
            End If
        End If
        ' Reached only when currentProcess is Nothing.
        Return False
    End Function

End Module
End Namespace
