' Merges the user's answers from a second assessment file into the assessment that is currently
' loaded. mergeAssessment loads the second file into pSecondQuestionnaire and builds maps of user
' values for processes and general-question (GQ) sections from both assessments. It then walks the
' current assessment's entries in the order given by their "assessedOrder" values. An automatic
' merge calls mergeProcessAutomatic or mergeGQAutomatic as a dry run and then as a write pass,
' counts the outcomes in a MergeResult and shows them in a results form. A step-by-step merge
' loads each entry into the fill-in pane and asks the user about each control through a tooltip
' dialog. pSecondQuestionnaire holds the second assessment only while one mergeAssessment call
' runs, and releaseResources clears it.
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.UserFieldDefinitions
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Assessment.GlobalSettings
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.UserControls
Namespace Merging
''' <summary>
''' Keeps the tool operator it merges into and, during a merge, the second assessment. An instance
''' can run several merges, because each mergeAssessment call replaces pSecondQuestionnaire.
''' </summary>
Public Class MergeOperator

    ''' <summary>
    ''' The operator given to the constructor. Every method reaches the current assessment, the
    ''' current process, the settings and the save routines through it.
    ''' </summary>
    Private pAssTool As QuestToolOperator
    ''' <summary>
    ''' Set by mergeAssessment from options.PathToFile and reset to Nothing by releaseResources.
    ''' mergeChartingValues reads it, so that method only works while a merge is in progress.
    ''' </summary>
    Private pSecondQuestionnaire As CurrentQuestAssessment


    Private ReadOnly Property AssTool As QuestToolOperator
        Get
            Return pAssTool
        End Get

    End Property

    ''' <summary>
    ''' Only stores the reference. The parameter is never reassigned, so ByRef has no effect beyond
    ''' this assignment.
    ''' </summary>
    Public Sub New(ByRef toolOperator As QuestToolOperator)
        pAssTool = toolOperator
    End Sub


#Region "Handle questionnaire"

    ''' <summary>
    ''' Lets the user pick a file and passes the path to the overload below. It returns Nothing when
    ''' the dialog ends with anything other than OK, or when loading fails.
    ''' </summary>
    Private Function loadQuestionnaire() As CurrentQuestAssessment

        Dim questionnaire As CurrentQuestAssessment = Nothing

        Dim fileDialogBox As OpenFileDialog = New OpenFileDialog
        Dim fileExtension As String = ""
        ' In debug mode the filter uses "*", so files with any extension are listed. Otherwise
        ' only the configured extension is offered; an extension "abc" gives the filter
        ' "Assessment files (*.abc)|*.abc".
        If AssTool.IsDebugMode Then
            fileExtension = "*"
        Else
            fileExtension = AssTool.ToolSettings.AssessmentFileExtension
        End If
        fileDialogBox.Filter = "Assessment files (*." & fileExtension & ")|*." & fileExtension

        Dim path As String = ""

        ' Only OK leads to loading. Cancel, Abort and any other result leave questionnaire as
        ' Nothing.
        Select Case (fileDialogBox.ShowDialog())
            Case DialogResult.OK
                path = fileDialogBox.FileName
                questionnaire = loadQuestionnaire(path)
            Case DialogResult.Cancel

            Case DialogResult.Abort


        End Select
        Return questionnaire
    End Function

    ''' <summary>
    ''' Reports every exception from getAssessmentFromPath in an error box instead of passing it on.
    ''' A NullReferenceException shows a generic resource message in place of its own text. When the
    ''' result is Nothing, a second box about the second questionnaire follows, so a failed load
    ''' shows two messages.
    ''' </summary>
    Private Function loadQuestionnaire(ByVal path As String) As CurrentQuestAssessment

        Dim questionnaire As CurrentQuestAssessment = Nothing

        Try
            questionnaire = AssTool.getAssessmentFromPath(path)

        Catch ex As InvalidOperationException
            MessageBoxes.showErrorMessageBox(ex.Message)
        Catch ex As NullReferenceException
            Dim msg As String = ex.Message
            msg = My.Resources.Resources.msgErrorAnyErrorOnLoadingAssessment
            MessageBoxes.showErrorMessageBox(msg)
        Catch ex As Exception
            MessageBoxes.showErrorMessageBox(ex.Message)
        End Try

        If IsNothing(questionnaire) Then
            MessageBoxes.showErrorMessageBox(My.Resources.Resources.mergeMsgErrorSecondQuest)
        Else
            ' Records on the loaded assessment the file it came from.
            questionnaire.AssessmentPath = path
        End If
        Return questionnaire

    End Function

#End Region

#Region "Lists for merging"

    ''' <summary>
    ''' Builds a map from process id to that process's user values. The SortedList is new, but its
    ''' entries refer to the same UserValue objects, so later writes to TextValue through these
    ''' lists change the assessment itself. When ignoreMergeOptions is True the scope filter is
    ''' skipped, and every process except System.Charting is included.
    ''' </summary>
    Private Function getProcessListFromQuestionnaire(ByRef quest As CurrentQuestAssessment, ByVal options As MergeOptions, ByVal ignoreMergeOptions As Boolean) As SortedList(Of String, SortedList(Of String, UserValue))
        Dim processesAndUserValues As SortedList(Of String, SortedList(Of String, UserValue)) = New SortedList(Of String, SortedList(Of String, UserValue))

        For Each entry As AssessedProcessEntry In quest.UserData.UserDataListProcesses.Values

            'Security:System.Charting should not be changed
            If entry.ProcessId.Equals("System.Charting") Then
                Continue For
            End If

            ' With OnlyGeneralQuestions and WholeQuestionnaire, no process is filtered out here.
            Select Case options.WhatToMerge
                Case MergeOptions.MergeScope.CurrentProcess
                    ' For CurrentProcess, only the entry whose id equals the tool's current
                    ' process id is kept.
                    If Not ignoreMergeOptions AndAlso Not AssTool.CurrentProcess.ProcessId.Equals(entry.ProcessId) Then
                        Continue For
                    End If
                Case MergeOptions.MergeScope.AllSelectedProcesses
                    Dim key As String = "assessed" & ";" & entry.ProcessId
                    ' For AllSelectedProcesses, the process's "assessed;<processId>" value must be
                    ' exactly "1". For example, a process with that value "0" is left out.
                    If Not ignoreMergeOptions AndAlso Not entry.ProcessUserValues.Item(key).TextValue.Equals("1") Then
                        Continue For
                    End If
                Case MergeOptions.MergeScope.WholeQuestionnaire
                    'do nothing
                Case MergeOptions.MergeScope.OnlyGeneralQuestions

            End Select

            ' Copies the entries of the non-generic ProcessUserValues into a typed list, so
            ' callers can look values up by string key and iterate KeyValuePairs.
            Dim prozessListe As SortedList(Of String, UserValue) = New SortedList(Of String, UserValue)
            For Each oValue As DictionaryEntry In entry.ProcessUserValues
                prozessListe.Add(oValue.Key, oValue.Value)
            Next

            ' The result is keyed by ProcessId. An id that appeared twice would make Add throw an
            ' ArgumentException.
            processesAndUserValues.Add(entry.ProcessId, prozessListe)
        Next


        Return processesAndUserValues
    End Function

    ''' <summary>
    ''' Groups the entries of the first GQuserValues block by DataObjectId, giving one group per
    ''' general-question section, and keys each group by UserFieldId. It then keeps the groups that
    ''' have an "assessed" field and pass the scope filter. ignoreMergeOptions skips only the scope
    ''' filter, not the "assessed" check.
    ''' </summary>
    Private Function getGQListFromQuestionnaire(ByRef quest As CurrentQuestAssessment, ByRef options As MergeOptions, ByVal ignoreMergeOptions As Boolean) As SortedList(Of String, SortedList(Of String, UserValue))

        'this SortedList contains the GQProcessId in the key and the list of userValues as the value
        Dim checkListeGQ As SortedList(Of String, SortedList(Of String, UserValue)) = New SortedList(Of String, SortedList(Of String, UserValue))

        'first copy all necessary userdata to check if all values, requested by merge, are true
        For Each valueEntry As UserValueListEntry In CType(quest.UserData.UserDataListGQ.GQuserValues(0), GQuserValues).UserValueListEntry
            ' The group for a DataObjectId is created the first time that id is seen.
            If Not checkListeGQ.ContainsKey(valueEntry.Value.DataObjectId) Then
                checkListeGQ.Add(valueEntry.Value.DataObjectId, New SortedList(Of String, UserValue))
            End If
            ' When a UserFieldId appears twice in one section, the value stored first stays in the
            ' group, and the later one is only logged.
            If checkListeGQ(valueEntry.Value.DataObjectId).ContainsKey(valueEntry.Value.UserFieldId) Then
                Dim oldAnsw As String = checkListeGQ(valueEntry.Value.DataObjectId).Item(valueEntry.Value.UserFieldId).TextValue
                If String.IsNullOrEmpty(oldAnsw) Then
                    oldAnsw = valueEntry.Value.TextValue
                End If
                Logger.log(Me).Debug("HEY: doubled entry found in GQ-Section: " & valueEntry.Key)
            Else
                checkListeGQ(valueEntry.Value.DataObjectId).Add(valueEntry.Value.UserFieldId, valueEntry.Value)
            End If
        Next

        'second copy these values into new list to avoid Collection Was Modified Exception
        Dim pGQListToCheck As SortedList(Of String, SortedList(Of String, UserValue)) = New SortedList(Of String, SortedList(Of String, UserValue))
        ' A section without an "assessed" field is dropped whatever the scope or
        ' ignoreMergeOptions.
        For Each aEntry In checkListeGQ
            'for each DataObject the entry "assessed" has to exist before continuing
            If Not aEntry.Value.ContainsKey("assessed") Then
                Continue For
            End If

            Select Case options.WhatToMerge
                Case MergeOptions.MergeScope.CurrentProcess
                    ' For CurrentProcess, the section's DataObjectId is compared with the current
                    ' process id. A GQ section is therefore kept only when it is the item
                    ' currently open.
                    If Not ignoreMergeOptions AndAlso Not AssTool.CurrentProcess.ProcessId.Equals(aEntry.Key) Then
                        Continue For
                    End If
                Case MergeOptions.MergeScope.AllSelectedProcesses
                    ' AllSelectedProcesses and OnlyGeneralQuestions both keep only sections whose
                    ' "assessed" value is "1".
                    If Not ignoreMergeOptions AndAlso Not aEntry.Value.Item("assessed").TextValue.Equals("1") Then
                        Continue For
                    End If
                Case MergeOptions.MergeScope.WholeQuestionnaire
                    'do nothing
                Case MergeOptions.MergeScope.OnlyGeneralQuestions
                    Dim keyOnlyGQ As String = "assessed"
                    If Not ignoreMergeOptions AndAlso Not aEntry.Value.Item(keyOnlyGQ).TextValue.Equals("1") Then
                        Continue For
                    End If
            End Select

            ' Adds the group list itself rather than a copy, so its UserValue objects still belong
            ' to the assessment.
            pGQListToCheck.Add(aEntry.Key, aEntry.Value)
        Next

        Return pGQListToCheck


    End Function

#End Region


#Region "Start Merging"


    ''' <summary>
    ''' Entry point of a merge. The steps run in a fixed order: guards, loading the second file,
    ''' normalising its font sizes, building and ordering the lists, merging each entry, merging
    ''' charting values, refreshing the fill-in view, releasing the second file, and reporting. Only
    ''' entries of the current assessment drive the loop; matching entries of the second file are
    ''' looked up by key.
    ''' </summary>
    Public Sub mergeAssessment(ByVal options As MergeOptions)

        ' A merge needs a current assessment to write into.
        If IsNothing(AssTool.Assessment) Then
            MessageBoxes.showInfoMessageBox("Cannot merge assessments when no one is loaded. Please open any assessment.")
            Return
        End If

        ' Checks that the file exists before loading, so a wrong path gives its own message
        ' instead of a load error.
        If Not IO.File.Exists(options.PathToFile) Then
            MessageBoxes.showErrorMessageBox(My.Resources.Resources.mergeMsgErrorInvalidPath)
            Return
        End If

        SetMouseWaiting()

        ' Drops a second assessment left over from an earlier merge before the new one is loaded.
        If Not IsNothing(pSecondQuestionnaire) Then
            pSecondQuestionnaire = Nothing
        End If
        pSecondQuestionnaire = loadQuestionnaire(options.PathToFile)

        SetMouseNormal()

        ' loadQuestionnaire has already shown the error, so the merge stops here without changing
        ' anything.
        If IsNothing(pSecondQuestionnaire) Then
            Return
        End If

        'since the second questionnaire can have any font sizes in the texts, we have to replace 
        '   all contents temporarily to a medium size
        NotesDescFontSizes.replaceAllUserFieldsFontSize(NotesDescFontSizes.getFontSizeIdentifierByCurrentValue(MainWindowDependent.NotesDescFontSizes.FontSizeSelector.Notes, MainWindowDependent.NotesDescFontSizes.FontSizeIdentifier.Current), pSecondQuestionnaire)

        ' Only the automatic merge keeps the wait cursor for the rest of the run. The step-by-step
        ' merge shows dialogs and leaves the normal cursor.
        If options.MergeType = MergeOptions.MergeTypes.AutomaticMerge Then
            SetMouseWaiting()
        End If

        ' Keyed by the integer assessedOrder, so processes and GQ sections are merged in the order
        ' they were assessed, mixed together. For example, GQ order 1, process order 2 and GQ
        ' order 3 are visited in exactly that sequence.
        Dim processesAndUserValuesOrdered As SortedList(Of Integer, KeyValuePair(Of String, SortedList(Of String, UserValue))) = New SortedList(Of Integer, KeyValuePair(Of String, SortedList(Of String, UserValue)))

        ' The current assessment's list follows the chosen scope. The second file's list ignores
        ' the scope, so every entry that might match is available for lookup.
        Dim myProcList As SortedList(Of String, SortedList(Of String, UserValue)) = getProcessListFromQuestionnaire(AssTool.Assessment, options, False)
        Dim checkProcList As SortedList(Of String, SortedList(Of String, UserValue)) = getProcessListFromQuestionnaire(pSecondQuestionnaire, options, True)

        For Each mEntry As KeyValuePair(Of String, SortedList(Of String, UserValue)) In myProcList
            'add the processes to the ordered list
            Dim strOrder As String = ""
            Try
                ' The order comes from "assessedOrder;<processId>". A missing key, a non-numeric
                ' value or an order already used throws, and the entry is logged and never merged.
                ' For example, if two processes both have order "3", the second Add throws an
                ' ArgumentException and that process is skipped.
                strOrder = mEntry.Value("assessedOrder" & ";" & mEntry.Key).TextValue
                processesAndUserValuesOrdered.Add(CInt(strOrder), mEntry)
            Catch ex As Exception
                Logger.log(Me).Debug("Process-Entry has no assessed order!!!: " & mEntry.Key)
            End Try
        Next

        Dim myGQList As SortedList(Of String, SortedList(Of String, UserValue)) = New SortedList(Of String, SortedList(Of String, UserValue))
        Dim checkGQList As SortedList(Of String, SortedList(Of String, UserValue)) = New SortedList(Of String, SortedList(Of String, UserValue))
        ' GQ sections are collected only for CurrentProcess, OnlyGeneralQuestions, or when
        ' IncludeGeneralQuestions is set. Otherwise myGQList stays empty and no GQ section is
        ' merged.
        If options.WhatToMerge = MergeOptions.MergeScope.CurrentProcess Or options.WhatToMerge = MergeOptions.MergeScope.OnlyGeneralQuestions OrElse options.IncludeGeneralQuestions Then
            myGQList = getGQListFromQuestionnaire(AssTool.Assessment, options, False)
            checkGQList = getGQListFromQuestionnaire(pSecondQuestionnaire, options, True)
        End If

        For Each mEntry As KeyValuePair(Of String, SortedList(Of String, UserValue)) In myGQList
            Dim strOrder As String = ""
            'add the GQ-entries to the ordered list
            Try
                ' A GQ group is keyed by UserFieldId, so its order field is the plain
                ' "assessedOrder" with no id suffix.
                strOrder = mEntry.Value("assessedOrder").TextValue
                processesAndUserValuesOrdered.Add(CInt(strOrder), mEntry)
            Catch ex As Exception
                Logger.log(Me).Debug("GQ-Entry has no assessed order!!!: " & mEntry.Key)
            End Try
        Next

        ' Collects the counts and per-process details that the results form shows after an
        ' automatic merge.
        Dim mergeResult As MergeResults.MergeResult = New MergeResults.MergeResult

        ' pEntry.Key is a process id or a GQ section id, and pEntry.Value holds the current
        ' assessment's values for it.
        For Each pEntry As KeyValuePair(Of String, SortedList(Of String, UserValue)) In processesAndUserValuesOrdered.Values
            Dim merge As Boolean = False
            Try
                Select Case options.MergeType
                    Case MergeOptions.MergeTypes.AutomaticMerge
                        ' True when the current entry is answered, has the NotClear, NotApplicable
                        ' or NotRateable flag, or holds any non-empty value outside the
                        ' bookkeeping fields. Such an entry counts once for the current file and
                        ' once in the total.
                        If checkIfAnyUserValueExists(pEntry.Key, pEntry.Value, True) Then
                            merge = True
                            ' A key ending in ".GQ" marks a general-question section; all other
                            ' keys are processes.
                            If pEntry.Key.EndsWith(".GQ") Then
                                mergeResult.OverviewGeneralQuestions.AmountOfCurrentQuest += 1
                                mergeResult.OverviewGeneralQuestions.TotalAmount += 1
                            Else
                                mergeResult.OverviewProcesses.AmountOfCurrentQuest += 1
                                mergeResult.OverviewProcesses.TotalAmount += 1
                            End If
                            ' With OnlyIfFirstIsEmpty, an entry that already holds data is counted
                            ' but not merged.
                            If options.OnlyIfFirstIsEmpty Then
                                Continue For
                            End If
                        End If

                        Dim result As Integer
                        If pEntry.Key.EndsWith(".GQ") Then
                            ' checkGQList.Item throws KeyNotFoundException when the second file
                            ' lacks the section. The catch below then skips the entry.
                            result = mergeGQAutomatic(pEntry, checkGQList.Item(pEntry.Key), options, False)
                            ' A result of 0 means no non-empty value came from the merge file, so
                            ' the section adds nothing to the merge-file count.
                            If result.Equals(0) Then
                                Continue For
                            End If
                            mergeResult.OverviewGeneralQuestions.AmountOfMergeFile += 1
                            ' Keeps the total at one per entry that has data in either file. For
                            ' example, data in both files gives AmountOfCurrentQuest 1,
                            ' AmountOfMergeFile 1 and TotalAmount 1.
                            If Not merge Then
                                mergeResult.OverviewGeneralQuestions.TotalAmount += 1
                            End If
                        Else
                            Dim procResult As MergeResults.ProcessDetail = New MergeResults.ProcessDetail
                            procResult.ProcessId = pEntry.Key
                            procResult.ProcessName = AssTool.getProcessNameForProcessId(pEntry.Key, False)
                            ' The first call is a dry run with a throwaway detail object. It
                            ' returns 1 when a flag blocks the merge or when a merge-file value
                            ' differs. Because Or evaluates both sides, the dry run also happens
                            ' when merge is already True. The process is listed in the details
                            ' when it held data or the dry run reported a change.
                            If merge Or mergeProcessAutomatic(pEntry, checkProcList.Item(pEntry.Key), options, True, New MergeResults.ProcessDetail).Equals(1) Then
                                mergeResult.ProcessDetails.Add(pEntry.Key, procResult)
                            End If
                            ' The write pass fills procResult. That object was added to
                            ' ProcessDetails above, so the listed entry receives these counts and
                            ' its status.
                            result = mergeProcessAutomatic(pEntry, checkProcList.Item(pEntry.Key), options, False, procResult)
                            'When the process was merged...
                            If Not result.Equals(0) Then
                                mergeResult.OverviewProcesses.AmountOfMergeFile += 1
                                If Not merge Then
                                    mergeResult.OverviewProcesses.TotalAmount += 1
                                End If
                            End If
                        End If
                    ' In step-by-step mode, each entry is shown in the UI and the user decides
                    ' value by value.
                    Case MergeOptions.MergeTypes.StepByStepMerge
                        Dim merged As Integer = 0
                        If pEntry.Key.EndsWith(".GQ") Then
                            merged = mergeGQStepByStep(pEntry, checkGQList.Item(pEntry.Key), options)
                        Else
                            merged = mergeProcessStepByStep(pEntry, checkProcList.Item(pEntry.Key), options)
                        End If
                        ' A result of 1 means the user cancelled a dialog. The whole merge then
                        ' stops here, without the charting merge, the view refresh or the
                        ' completion message.
                        If merged = 1 Then
                            releaseResources()
                            Return
                        End If
                End Select
            Catch ex As KeyNotFoundException
                Logger.log(Me).Debug("Key not found for merging: " & pEntry.Key)
            End Try

        Next


        ' Charting values are merged only in an automatic merge whose scope is not CurrentProcess
        ' or OnlyGeneralQuestions, and only when IncludeChartingValues is set. priorityForFirst
        ' True means only empty charting values of the current assessment are filled.
        If options.MergeType = MergeOptions.MergeTypes.AutomaticMerge AndAlso Not (options.WhatToMerge = MergeOptions.MergeScope.CurrentProcess Or options.WhatToMerge = MergeOptions.MergeScope.OnlyGeneralQuestions) AndAlso options.IncludeChartingValues Then
            mergeChartingValues(True)
        End If

        If options.MergeType = MergeOptions.MergeTypes.AutomaticMerge Then
            ' Rebuilds the navigation trees and reloads the open process or GQ section, so the
            ' merged values appear on screen.
            FlexGridGui.updateFillInNavigationTrees()
            Dim processIdToLoad As String = AssTool.CurrentProcess.ProcessId
            If processIdToLoad.EndsWith(".GQ") Then
                AssTool.LoadCurrentFillGQ(processIdToLoad)
            Else
                AssTool.LoadCurrentFillInProcess(processIdToLoad)
            End If
        End If

        ' The second assessment is released before the final dialog, and the cursor is back to
        ' normal while that dialog is shown.
        releaseResources()

        ' Owner is set to the main window, so the results form opens modal over it.
        If options.MergeType = MergeOptions.MergeTypes.AutomaticMerge Then
            Dim resultWindow As MergeResultsForm = New MergeResultsForm
            resultWindow.MergeResult = mergeResult
            resultWindow.Owner = MainWindow
            resultWindow.ShowDialog()
        Else
            MessageBoxes.showInfoMessageBox(My.Resources.Resources.mergeMsgCompleted, My.Resources.Resources.mergeMerging)
        End If


    End Sub

    ''' <summary>
    ''' Called on both exits of mergeAssessment that follow loading: normal completion and
    ''' cancellation in step-by-step mode.
    ''' </summary>
    Private Sub releaseResources()
        pSecondQuestionnaire = Nothing
        SetMouseNormal()
    End Sub

#End Region

#Region "Process Merging Methods"


    ''' <summary>
    ''' Runs in two modes. With justCheckForAChange True, no user value is written: it returns 1
    ''' when a flag blocks the merge or when a relevant merge-file value is found or differs, and it
    ''' fills only the counters of the detail object it is given. With it False, it writes the merge
    ''' file's values into the current entry, saves attribute ratings, sets "answered" and refreshes
    ''' the navigation trees. It returns 1 if any merged value from the merge file was non-empty.
    ''' </summary>
    Private Function mergeProcessAutomatic(ByRef myProcEntry As KeyValuePair(Of String, SortedList(Of String, UserValue)), ByRef secondUserValues As SortedList(Of String, UserValue), ByVal options As MergeOptions, ByVal justCheckForAChange As Boolean, ByRef procDetail As MergeResults.ProcessDetail) As Integer
        Dim result As Integer = 0

        ' Process fields carry the process id as a suffix after a semicolon. For a process "P1"
        ' the key is "answered;P1".
        Dim keyAnswered As String = "answered" & ";" & myProcEntry.Key

        Dim keyNotClear As String = "NotClear" & ";" & myProcEntry.Key
        Dim keyNotApplicable As String = "NotApplicable" & ";" & myProcEntry.Key


        'Don't merge When notClear NotApplicable or NotRateable is ticked
        Dim keyNotRateable As String = "NotRateable" & ";" & myProcEntry.Key
        'check if notClear was set in the activated File
        If myProcEntry.Value(keyNotClear).TextValue.Equals("1") Or myProcEntry.Value(keyNotApplicable).TextValue.Equals("1") Or myProcEntry.Value(keyNotRateable).TextValue.Equals("1") Then
            procDetail.Status = False
            Dim firstNotStr As String = ""
            If myProcEntry.Value(keyNotRateable).TextValue.Equals("1") Then
                firstNotStr = My.Resources.Resources.notRateable
            End If
            If myProcEntry.Value(keyNotApplicable).TextValue.Equals("1") Then
                firstNotStr = My.Resources.Resources.notApplicable
            End If
            If myProcEntry.Value(keyNotClear).TextValue.Equals("1") Then
                firstNotStr = My.Resources.Resources.notClear
            End If
            Dim firstQuestString As String = My.Resources.Resources.mergeCurrentQuestionnaire
            procDetail.StatusInfo = String.Format(My.Resources.Resources.mergeMsgStatusInfoCannotMerge, firstQuestString, firstNotStr)
            ' The dry run returns 1 so that mergeAssessment lists the process together with the
            ' reason it could not be merged. The write pass returns 0, so nothing counts as
            ' merged.
            If justCheckForAChange Then
                Return 1
            End If
            Return 0
        End If

        'check if notClear was set in the File which should be merged
        If secondUserValues.Item(keyNotApplicable).TextValue.Equals("1") Or secondUserValues.Item(keyNotClear).TextValue.Equals("1") Or secondUserValues.Item(keyNotRateable).TextValue.Equals("1") Then
            procDetail.Status = False
            Dim firstNotStr As String = ""
            If secondUserValues.Item(keyNotRateable).TextValue.Equals("1") Then
                firstNotStr = My.Resources.Resources.notRateable
            End If
            If secondUserValues.Item(keyNotApplicable).TextValue.Equals("1") Then
                firstNotStr = My.Resources.Resources.notApplicable
            End If
            If secondUserValues.Item(keyNotClear).TextValue.Equals("1") Then
                firstNotStr = My.Resources.Resources.notClear
            End If
            Dim secondQuestString As String = My.Resources.Resources.mergeMergeFile
            procDetail.StatusInfo = String.Format(My.Resources.Resources.mergeMsgStatusInfoCannotMerge, secondQuestString, firstNotStr)
            If justCheckForAChange Then
                Return 1
            End If
            Return 0
        End If

        ' Bookkeeping fields skipped by the value loop below. Attribute ratings
        ' ("ratingPercentPractice") are merged separately further down.
        Dim checkedKeys As List(Of String) = New List(Of String)
        checkedKeys.Add("answered")
        checkedKeys.Add("assessed")
        checkedKeys.Add("assessedOrder")
        checkedKeys.Add("CLmax")
        checkedKeys.Add("CLreached")
        checkedKeys.Add("NotApplicable")
        checkedKeys.Add("NotClear")
        checkedKeys.Add("NotRateable")
        checkedKeys.Add("locked")
        checkedKeys.Add("RatingPercentP")
        checkedKeys.Add("ratingPercentPractice")
        checkedKeys.Add("instances")

        Dim providesAnswer As Boolean = False

        ' Expects "answered" text that CBool can convert, such as "1" or "0". It decides below
        ' whether current values are cleared before merging.
        Dim secondIsAnswered = CBool(secondUserValues.Item(keyAnswered).TextValue)

        Dim allMergedUserValuesAreAnswered As Boolean

        For Each mUserVEntry As KeyValuePair(Of String, UserValue) In myProcEntry.Value

            If checkedKeys.Contains(mUserVEntry.Value.UserFieldId) Then
                Continue For
            End If

            Dim fieldDefinition As UserField = Nothing
            ' The field definition's Type decides the category of the value: notes, ratings or
            ' inspection combos. Other types are merged without being counted.
            fieldDefinition = CType(AssTool.Assessment.UserFields.UserFieldsList.Item(mUserVEntry.Value.UserFieldId), UserField)

            Dim valueToMerge As Boolean = False

            Select Case fieldDefinition.Type
                ' Notes are counted before the IncludeNotes check. The counts therefore describe
                ' the current file even when notes are excluded from the merge.
                Case "RTF", "TextOnly"
                    If Not String.IsNullOrEmpty(mUserVEntry.Value.TextValue) Then
                        procDetail.MergedNotes.AffectedFromCurrentQuest += 1
                        valueToMerge = True
                        If Not justCheckForAChange Then
                            allMergedUserValuesAreAnswered = False
                        End If
                    Else
                        procDetail.MergedNotes.NotAffected += 1
                    End If
                    If Not options.IncludeNotes Then
                        Continue For
                    End If
                ' Ratings are counted the same way as notes, then skipped if IncludeRatings is
                ' off.
                Case "ratingField", "processControl"
                    If Not String.IsNullOrEmpty(mUserVEntry.Value.TextValue) Then
                        procDetail.MergedRatings.AffectedFromCurrentQuest += 1
                        valueToMerge = True
                    Else
                        procDetail.MergedRatings.NotAffected += 1
                    End If
                    If Not options.IncludeRatings Then
                        Continue For
                    End If
                ' Inspection combos are not counted; they are only filtered by IncludeInspections.
                Case "ApplicableCombo", "EvidenceCombo"
                    If Not options.IncludeInspections Then
                        Continue For
                    End If
                Case Else
                    valueToMerge = False
            End Select





            ' Values the merge file lacks are left as they are.
            If Not secondUserValues.ContainsKey(mUserVEntry.Key) Then
                Continue For
            End If

            Dim secondValue As UserValue = secondUserValues.Item(mUserVEntry.Key)

            ' Without AppendValuesToProcess, and when the merge file marks the process as
            ' answered, the write pass clears the current value first. The CurrentQuestionnaire
            ' priority check below then sees an empty value and lets the merge-file value through.
            If Not options.AppendValuesToProcess Then
                If secondIsAnswered AndAlso Not justCheckForAChange Then
                    mUserVEntry.Value.TextValue = ""
                End If
            End If


            ' Priority applies in the write pass, and in the dry run unless the merge is step by
            ' step. With CurrentQuestionnaire priority a non-empty current value is kept. Only RTF
            ' notes with CombineNotes set go on, to be combined.
            If Not justCheckForAChange OrElse Not options.MergeType = MergeOptions.MergeTypes.StepByStepMerge Then
                Select Case options.Priority
                    Case MergeOptions.Priorities.ImportedQuestionnaire
                        'merge
                    Case MergeOptions.Priorities.CurrentQuestionnaire
                        If Not String.IsNullOrEmpty(mUserVEntry.Value.TextValue) Then
                            If fieldDefinition.Type.Equals("RTF") Then
                                If Not options.CombineNotes Then
                                    Continue For
                                Else
                                    'merge
                                End If
                            Else
                                Continue For
                            End If
                        Else
                            'merge
                        End If
                    Case Else
                        'merge
                End Select
            End If

            ' Any non-empty merge-file value sets the result to 1. In a step-by-step dry run with
            ' the DifferentValues scope, identical values are skipped so they do not count as a
            ' change.
            If Not String.IsNullOrEmpty(secondValue.TextValue) Then
                If justCheckForAChange Then
                    If options.MergeType = MergeOptions.MergeTypes.StepByStepMerge AndAlso options.StepByStepScope.Equals(MergeOptions.MergeStepByStepScopes.DifferentValues) AndAlso mUserVEntry.Value.TextValue.Equals(secondValue.TextValue) Then
                        Continue For
                    End If
                End If
                result = 1
            End If

            Dim samevalue As Boolean = False
            If mUserVEntry.Value.TextValue.Equals(secondValue.TextValue) Then
                samevalue = True
            End If

            ' The automatic dry run stops at the first value that differs, even if the merge-file
            ' value is empty. For example, current "2" and merge file "" return 1.
            If justCheckForAChange AndAlso options.MergeType = MergeOptions.MergeTypes.AutomaticMerge AndAlso Not samevalue Then
                Return 1
            End If

            If Not justCheckForAChange Then
                ' RTF notes are combined when notes are included and CombineNotes is set. Every
                ' other value is replaced by the merge-file text, so an empty merge-file value
                ' leaves the current value empty.
                If fieldDefinition.Type.Equals("RTF") AndAlso options.IncludeNotes AndAlso options.CombineNotes Then

                    mUserVEntry.Value.TextValue = getCombinedRTFValue(mUserVEntry.Value.TextValue, secondValue.TextValue, options)
                Else
                    mUserVEntry.Value.TextValue = secondValue.TextValue
                End If

                ' A value counts as coming from the merge file when that value is non-empty or
                ' differs. If it had been counted as not affected before, that count is moved,
                ' which keeps the note and rating counts consistent.
                If Not String.IsNullOrEmpty(secondValue.TextValue) Or Not samevalue Then
                    Select Case fieldDefinition.Type
                        Case "RTF", "TextOnly"
                            procDetail.MergedNotes.AffectedFromMergeFile += 1
                            If Not valueToMerge Then
                                procDetail.MergedNotes.NotAffected -= 1
                            End If
                        Case "ratingField", "processControl"
                            procDetail.MergedRatings.AffectedFromMergeFile += 1
                            If Not valueToMerge Then
                                procDetail.MergedRatings.NotAffected -= 1
                            End If
                        Case "ApplicableCombo"

                        Case "EvidenceCombo"

                    End Select


                End If

                ' A rating or process-control value that ends up non-empty marks the process as
                ' answered after the loop.
                If Not String.IsNullOrEmpty(mUserVEntry.Value.TextValue) AndAlso (fieldDefinition.Type.Equals("ratingField") Or fieldDefinition.Type.Equals("processControl")) Then
                    providesAnswer = True
                End If

            End If

        Next

        ' Starts the not-affected count at the number of process attributes. Each attribute that
        ' holds or receives a rating then reduces it.
        procDetail.MergedAttributeRatings.NotAffected = AssTool.Assessment.StandardTextsCD.ProcessAttributes.Count

        If Not justCheckForAChange Then
            allMergedUserValuesAreAnswered = False
        End If

        'merge attribute ratings, if in custom Options
        If options.IncludeAttributeRating Then
            For Each mUserValue As UserValue In myProcEntry.Value.Values
                If mUserValue.UserFieldId.Equals("ratingPercentPractice") Then
                    'check if second quest also has the attribute
                    Dim attrib = CType(AssTool.Assessment.StandardTextsCD.ProcessAttributes.Item(mUserValue.DataObjectId), StandardTextsCapabilityDimension.ProcessAttrib)

                    Dim sliderId As String = attrib.Belongs2slider
                    ' The key is built as UserFieldId;DataObjectId, which matches how process
                    ' values are keyed in this list.
                    Dim firstValue = myProcEntry.Value.Item(mUserValue.UserFieldId & ";" & mUserValue.DataObjectId).TextValue

                    Dim valueToMerge As Boolean = False
                    If Not String.IsNullOrEmpty(firstValue) Then
                        procDetail.MergedAttributeRatings.AffectedFromCurrentQuest += 1
                        procDetail.MergedAttributeRatings.NotAffected -= 1
                        valueToMerge = True
                    End If

                    ' Priority is checked only in an automatic merge. With CurrentQuestionnaire, a
                    ' non-empty current rating is kept.
                    If options.MergeType = MergeOptions.MergeTypes.AutomaticMerge Then
                        Select Case options.Priority
                            Case MergeOptions.Priorities.ImportedQuestionnaire
                                'merge
                            Case MergeOptions.Priorities.CurrentQuestionnaire
                                If Not String.IsNullOrEmpty(firstValue) Then
                                    Continue For
                                End If
                            Case Else
                                'merge
                        End Select
                    End If

                    Dim secondIsDifferent As Boolean = False

                    ' firstValue takes the merge file's rating only when that rating exists and
                    ' differs. Otherwise the current rating is saved again unchanged.
                    If secondUserValues.ContainsKey(mUserValue.UserFieldId & ";" & mUserValue.DataObjectId) Then
                        Dim secondValue = secondUserValues.Item(mUserValue.UserFieldId & ";" & mUserValue.DataObjectId).TextValue
                        If Not secondValue.Equals(firstValue) Then
                            secondIsDifferent = True
                            firstValue = secondValue
                        End If
                    End If

                    ' A differing rating is enough for the dry run to report a change.
                    If justCheckForAChange Then
                        If secondIsDifferent Then
                            Return 1
                        End If
                    End If

                    If Not justCheckForAChange Then
                        ' Saved through SaveProcessAttributeUserValue with the slider id rather
                        ' than by setting TextValue directly.
                        AssTool.SaveProcessAttributeUserValue("ratingPercentPractice", firstValue, sliderId, myProcEntry.Key)
                        If Not String.IsNullOrEmpty(firstValue) Or secondIsDifferent Then
                            procDetail.MergedAttributeRatings.AffectedFromMergeFile += 1
                            If Not valueToMerge Then
                                procDetail.MergedAttributeRatings.NotAffected -= 1
                            End If
                        End If

                    End If
                End If
            Next

        End If

        ' Marks the process as answered when a merged rating value is present.
        If providesAnswer AndAlso Not justCheckForAChange Then
            myProcEntry.Value.Item(keyAnswered).TextValue = "1"
        End If

        ' Only the write pass refreshes the navigation tree for this process.
        If Not justCheckForAChange Then
            FlexGridGui.updateProcessFillInNavigationTrees(myProcEntry.Key)
        End If
        Return result

    End Function

    ''' <summary>
    ''' General-question version of mergeProcessAutomatic with the same two modes and return values.
    ''' It has no flag checks, no note, rating or inspection options, no RTF combining and no
    ''' counting. Every field except the three bookkeeping ones is merged, and keys are plain
    ''' UserFieldIds.
    ''' </summary>
    Private Function mergeGQAutomatic(ByRef myGQEntry As KeyValuePair(Of String, SortedList(Of String, UserValue)), ByRef secondUserValues As SortedList(Of String, UserValue), ByVal options As MergeOptions, ByVal justCheckForAChange As Boolean) As Integer

        Dim result As Integer = 0
        Dim keyAnswered As String = "answered"

        Dim checkedKeys As List(Of String) = New List(Of String)
        checkedKeys.Add("answered")
        checkedKeys.Add("assessed")
        checkedKeys.Add("assessedOrder")

        Dim providesAnswer As Boolean = False

        ' Expects "answered" text that CBool can convert, such as "1" or "0".
        Dim secondIsAnswered = CBool(secondUserValues.Item(keyAnswered).TextValue)

        For Each myUserValueEntry As KeyValuePair(Of String, UserValue) In myGQEntry.Value

            If checkedKeys.Contains(myUserValueEntry.Value.UserFieldId) Then
                Continue For
            End If

            ' Without AppendValuesToProcess, and when the merge file's section is answered, the
            ' write pass clears each current value that the merge file also has.
            If Not options.AppendValuesToProcess Then
                If secondIsAnswered AndAlso Not justCheckForAChange AndAlso secondUserValues.ContainsKey(myUserValueEntry.Key) Then
                    myUserValueEntry.Value.TextValue = ""
                End If
            End If


            If Not justCheckForAChange OrElse Not options.MergeType = MergeOptions.MergeTypes.StepByStepMerge Then
                ' With CurrentQuestionnaire priority, every non-empty current value is kept.
                Select Case options.Priority
                    Case MergeOptions.Priorities.ImportedQuestionnaire
                        'merge
                    Case MergeOptions.Priorities.CurrentQuestionnaire
                        If Not String.IsNullOrEmpty(myUserValueEntry.Value.TextValue) Then
                            Continue For
                        Else
                            'merge
                        End If
                    Case Else
                        'merge
                End Select
            End If

            If Not secondUserValues.ContainsKey(myUserValueEntry.Key) Then
                Continue For
            End If

            ' A non-empty merge-file value sets the result to 1, except that in a step-by-step dry
            ' run with the DifferentValues scope identical values are skipped.
            If Not String.IsNullOrEmpty(secondUserValues.Item(myUserValueEntry.Key).TextValue) Then

                If justCheckForAChange Then
                    If options.MergeType = MergeOptions.MergeTypes.StepByStepMerge AndAlso options.StepByStepScope.Equals(MergeOptions.MergeStepByStepScopes.DifferentValues) AndAlso myUserValueEntry.Value.TextValue.Equals(secondUserValues.Item(myUserValueEntry.Key).TextValue) Then
                        Continue For
                    Else
                        result = 1
                    End If
                Else
                    result = 1
                End If

            End If

            ' The write pass copies the merge-file text as it is, including empty text. Any
            ' non-empty result marks the section as answered.
            If Not justCheckForAChange Then
                myUserValueEntry.Value.TextValue = secondUserValues.Item(myUserValueEntry.Key).TextValue
                If Not String.IsNullOrEmpty(myUserValueEntry.Value.TextValue) Then
                    providesAnswer = True
                End If
            End If

        Next

        If providesAnswer AndAlso Not justCheckForAChange Then
            myGQEntry.Value.Item("answered").TextValue = "1"
        End If
        Return result

    End Function

    ''' <summary>
    ''' Runs an interactive merge of one process. A dry run skips processes with nothing to merge.
    ''' Otherwise the process is loaded into the fill-in pane, the flags are settled, and each
    ''' visible control with a value to merge opens a tooltip dialog; the attribute sliders follow.
    ''' Choices are written through the controls and the tool's save routines. The method returns 1
    ''' only when the user cancels, which stops the whole merge.
    ''' </summary>
    Private Function mergeProcessStepByStep(ByRef myProcEntry As KeyValuePair(Of String, SortedList(Of String, UserValue)), ByRef secondUserValues As SortedList(Of String, UserValue), ByVal options As MergeOptions) As Integer

        Dim keyAnswered As String = "answered" & ";" & myProcEntry.Key

        ' A process blocked by a flag makes the dry run return 1, so the flag handling below is
        ' reached for it.
        If mergeProcessAutomatic(myProcEntry, secondUserValues, options, True, New MergeResults.ProcessDetail).Equals(0) Then
            Return 0
        End If
        'since the notClear Textbox and other comments may have changed, load the process again!!!
        AssTool.LoadCurrentFillInProcess(myProcEntry.Key)
        ' If the "all" navigation tab is already selected, fillInTabChanged rebuilds its content.
        ' Otherwise that tab is selected.
        Dim currentTabPage = CStr(MainWindow.FillinContent.TabNavigation.SelectedIndex)
        Select Case currentTabPage
            Case CStr(MainWindow.FillinContent.TabNavigation.TabPages.IndexOf(MainWindow.FillinContent.TabNavigationAll))
                FlexGridGui.fillInTabChanged(currentTabPage)
            Case Else
                MainWindow.FillinContent.TabNavigation.SelectedTab = MainWindow.FillinContent.TabNavigationAll
        End Select

        MainWindow.Refresh()


        'First check the general checkboxes: notClear etc
        Dim keyNotClear As String = "NotClear" & ";" & myProcEntry.Key
        Dim keyNotApplicable As String = "NotApplicable" & ";" & myProcEntry.Key
        Dim keyNotRateable As String = "NotRateable" & ";" & myProcEntry.Key

        Dim firstNotClear As Boolean = myProcEntry.Value.Item(keyNotClear).TextValue.Equals("1")
        Dim firstNotApplic As Boolean = myProcEntry.Value.Item(keyNotApplicable).TextValue.Equals("1")
        Dim firstNotRateable As Boolean = myProcEntry.Value.Item(keyNotRateable).TextValue.Equals("1")

        Dim secondNotApplicable As Boolean = secondUserValues.Item(keyNotApplicable).TextValue.Equals("1")
        Dim secondNotClear As Boolean = secondUserValues.Item(keyNotClear).TextValue.Equals("1")
        Dim secondNotRateable As Boolean = secondUserValues.Item(keyNotRateable).TextValue.Equals("1")
        ' When the current process has a flag: identical flags in both files end without a prompt,
        ' flags in the merge file lead to an offer to take them, and otherwise an info box
        ' explains that the current process blocks the merge. In every case no values are merged.
        If firstNotClear Or firstNotApplic Or firstNotRateable Then
            If firstNotClear = secondNotClear And firstNotRateable = secondNotRateable And firstNotApplic = secondNotApplicable Then

                Return 0
            End If
            If secondNotClear Or secondNotApplicable Or secondNotRateable Then

                Select Case MessageBoxes.showQuestionMessageBox(My.Resources.Resources.mergeMsgMergeProcessNotClearEtc, My.Resources.Resources.mergeMerging, MessageBoxButtons.YesNo)
                    Case DialogResult.Yes
                        ' The merge file's flags are written into the checkboxes of the fill-in
                        ' pane.
                        MainWindow.FillinContent.CheckBoxNotClear.Checked = secondNotClear
                        MainWindow.FillinContent.CheckBoxNotApplicable.Checked = secondNotApplicable
                        MainWindow.FillinContent.CheckBoxNotRateable.Checked = secondNotRateable
                    Case DialogResult.No

                    Case Else

                End Select
            Else
                MessageBoxes.showInfoMessageBox(My.Resources.Resources.mergeMsgCurrentProcessNotClearEtc, My.Resources.Resources.mergeMerging)
            End If

            Return 0
        End If

        ' When only the merge file has a flag, the user may take the flags. The process's values
        ' are not merged either way.
        If secondNotClear Or secondNotApplicable Or secondNotRateable Then
            Select Case MessageBoxes.showQuestionMessageBox(My.Resources.Resources.mergeMsgMergeProcessNotClearEtc, My.Resources.Resources.mergeMerging, MessageBoxButtons.YesNo)
                Case DialogResult.Yes
                    MainWindow.FillinContent.CheckBoxNotClear.Checked = secondNotClear
                    MainWindow.FillinContent.CheckBoxNotApplicable.Checked = secondNotApplicable
                    MainWindow.FillinContent.CheckBoxNotRateable.Checked = secondNotRateable
                Case DialogResult.No

            End Select

            Return 0
        End If

        Dim providesAnswer As Boolean = False

        Dim secondIsAnswered = CBool(secondUserValues.Item(keyAnswered).TextValue)


        ' The loop runs over a copy of ListOfAllControlIds, so it does not depend on the live list
        ' while dialogs are open and values are saved.
        Dim allControlIds As List(Of String) = New List(Of String)
        For Each cId As String In AssTool.CurrentProcess.ListOfAllControlIds
            allControlIds.Add(cId)
        Next

        For Each controlId In allControlIds
            ' ControlCollection.Item with a name returns Nothing when no control has that name.
            ' Hidden and missing controls are skipped.
            Dim fillInControl = MainWindow.FillinContent.PicInfoNotesPane.Controls.Item(controlId)
            If Not IsNothing(fillInControl) AndAlso fillInControl.Visible Then

                ' A control named "A;B" maps to the user-value key "B;A".
                Dim controlIdList = fillInControl.Name.Split(";"c)
                Dim dataObjectId As String = controlIdList(1) & ";" & controlIdList(0)
                ' SortedList.Item throws KeyNotFoundException when the current process lacks the
                ' key. mergeAssessment catches it, and the rest of this process is skipped.
                Dim firstUserValue = myProcEntry.Value.Item(dataObjectId)
                If Not secondUserValues.ContainsKey(dataObjectId) Then
                    Continue For
                End If
                Dim userValue2 = secondUserValues.Item(dataObjectId)

                Dim fieldDefinition As UserField = Nothing
                fieldDefinition = CType(AssTool.Assessment.UserFields.UserFieldsList.Item(firstUserValue.UserFieldId), UserField)

                Dim valueToMerge As Boolean = False
                Select Case fieldDefinition.Type
                    Case "RTF", "TextOnly"
                        ' Fields excluded by the options are skipped before any dialog opens.
                        If Not options.IncludeNotes Then
                            Continue For
                        End If
                    Case "ratingField", "processControl"
                        If Not options.IncludeRatings Then
                            Continue For
                        End If
                    Case "ApplicableCombo", "EvidenceCombo"
                        If Not options.IncludeInspections Then
                            Continue For
                        End If
                    Case Else
                        valueToMerge = False
                End Select


                ' With DifferentValues, a control is shown only when the merge-file value is
                ' non-empty and differs. With any other scope, every control that has a
                ' counterpart is shown.
                If options.StepByStepScope.Equals(MergeOptions.MergeStepByStepScopes.DifferentValues) Then
                    If String.IsNullOrEmpty(userValue2.TextValue) Then
                        Continue For
                    End If
                    If firstUserValue.TextValue.Equals(userValue2.TextValue) Then
                        Continue For
                    End If
                End If

                ' Gives the control focus before the tooltip is shown next to it.
                fillInControl.Select()

                '#2 Open the ToolTipWindow
                Dim tooltip As SupportingControls.ToolTipWindow = ToolTipHandling.getMergeWindow(fieldDefinition.Type, firstUserValue.TextValue, userValue2.TextValue, options)
                'check if the ToolTipWindow has to be moved
                Dim pictureControl As PictureBox = MainWindow.FillinContent.PicInfoNotesPane
                Dim doMoveWindow As Boolean = False
                ' If the control's top in the pane minus the tooltip height is below -60, the
                ' tooltip is anchored at the top. For example, 30 - 150 = -120 anchors it at the
                ' top.
                Dim absolutTopOfTextbox As Integer = fillInControl.Top + pictureControl.Top
                Dim diffOfHeights As Integer = absolutTopOfTextbox - tooltip.Height
                Dim fitOnTopOfScreen As Boolean = False
                If diffOfHeights < -60 Then

                    tooltip.AnchorPosition = SupportingControls.ToolTipWindow.AnchorPositions.TOP
                End If
                ' If the space right of the control minus the tooltip width is less than half the
                ' tooltip width, the anchor is moved away from the edge. For example, a pane 600
                ' wide, control left 450 and tooltip 200 give -50 < 100, so the offset is 170.
                Dim diffOfWidths As Integer = pictureControl.Width - fillInControl.Left
                Dim remainingWidth As Integer = diffOfWidths - tooltip.Width
                If remainingWidth < CInt(tooltip.Width / 2) Then

                    tooltip.AnchorAwayFromEdge = tooltip.Width - 30
                End If

                ' MergeIsActive stays True only while the tooltip dialog is open and is reset
                ' after every outcome.
                MainWindowModule.ToolTipHandling.MergeIsActive = True
                'show tooltip
                Select Case tooltip.ShowDialog(fillInControl)
                    ' On accept, RTF fields take the merge file's Rtf and are saved. Combos take
                    ' its text, or "2" (evidence) and "0" (applicable) when that text is empty,
                    ' with no explicit save call. Other fields take the text and are saved.
                    Case DialogResult.OK, DialogResult.Yes

                        Select Case fieldDefinition.Type
                            Case "RTF"
                                CType(fillInControl, TorrelioTextbox.hmstextbox).Rtf = userValue2.TextValue
                                AssTool.saveRTFUserValue(fillInControl, Nothing)
                            Case "EvidenceCombo"
                                If String.IsNullOrEmpty(userValue2.TextValue) Then
                                    fillInControl.Text = "2"
                                Else
                                    fillInControl.Text = userValue2.TextValue
                                End If

                            Case "ApplicableCombo"
                                If String.IsNullOrEmpty(userValue2.TextValue) Then
                                    fillInControl.Text = "0"
                                Else
                                    fillInControl.Text = userValue2.TextValue
                                End If

                            Case Else
                                fillInControl.Text = userValue2.TextValue
                                AssTool.saveChangedUserValue(fillInControl, Nothing)
                        End Select

                        MainWindow.FillinContent.PicInfoNotesPane.Focus()
                    ' Retry combines the two notes with getCombinedRTFValue, so the control is
                    ' treated as the RTF textbox type.
                    Case DialogResult.Retry

                        Dim box As TorrelioTextbox.hmstextbox = CType(fillInControl, TorrelioTextbox.hmstextbox)
                        box.Rtf = getCombinedRTFValue(firstUserValue.TextValue, userValue2.TextValue, options)


                        AssTool.saveRTFUserValue(fillInControl, Nothing)
                        MainWindow.FillinContent.PicInfoNotesPane.Focus()
                    Case DialogResult.No
                        MainWindow.FillinContent.PicInfoNotesPane.Focus()
                    ' Cancel or Abort closes the tooltip, resets the merge flag and returns 1,
                    ' which ends the whole merge.
                    Case DialogResult.Cancel, DialogResult.Abort

                        tooltip.Close(True)
                        tooltip = Nothing
                        ToolTipHandling.MergeIsActive = False
                        FillInGui.ActivePicInfoNotesPane.Focus()
                        Return 1

                End Select
                tooltip.Close(True)
                tooltip = Nothing
                ToolTipHandling.MergeIsActive = False

            End If
        Next

        ' Builds a map from slider id to each visible slider on the fill-in panel, so each slider
        ' can be matched to its process attribute.
        If options.IncludeAttributeRating Then
            Dim sliders As SortedList(Of String, SliderControl) = New SortedList(Of String, SliderControl)

            'Find all sliders and the belonging attributes
            'for each slider, the iterating slider will be searched in the processAttributes
            '   therefore, the sliderId must be known and saved in a SortedList(Of {SliderId}, mySlider)
            Dim sliderCount As Integer = AssTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count
            For index As Integer = 0 To sliderCount - 1
                Dim sliderSettings As Slider = CType(AssTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Item(index), Slider)
                Dim mySlider As SliderControl = CType(MainWindow.FillinContent.pnlFillin.Controls.Item(sliderSettings.SliderId), SliderControl)
                If Not IsNothing(mySlider) AndAlso mySlider.Visible Then
                    sliders.Add(sliderSettings.SliderId, mySlider)
                End If
            Next

            For Each iSliderEntry As KeyValuePair(Of String, SliderControl) In sliders

                ' A slider percentage that is non-numeric or negative counts as empty. For
                ' example, "-1" becomes "".
                Dim myPercentage As String = iSliderEntry.Value.Percentage
                If Not IsNumeric(myPercentage) OrElse CInt(myPercentage) < 0 Then
                    myPercentage = ""
                End If

                Dim myMatchingUserValue As UserValue = Nothing
                ' The first attribute that belongs to the slider decides the key. If the merge
                ' file lacks that attribute's rating, the slider is skipped.
                For Each kAttribEntry As DictionaryEntry In AssTool.Assessment.StandardTextsCD.ProcessAttributes
                    Dim kProcAttrib = CType(kAttribEntry.Value, StandardTextsCapabilityDimension.ProcessAttrib)
                    If kProcAttrib.Belongs2slider.Equals(iSliderEntry.Key) Then
                        Dim key As String = "ratingPercentPractice" & ";" & kProcAttrib.ProcessAttribId
                        If Not secondUserValues.ContainsKey(key) Then
                            Exit For
                        End If
                        myMatchingUserValue = secondUserValues.Item(key)
                        Exit For
                    End If
                Next

                If IsNothing(myMatchingUserValue) Then
                    Continue For
                End If

                '#1 check if the values are the same
                If options.StepByStepScope.Equals(MergeOptions.MergeStepByStepScopes.DifferentValues) Then
                    ' With DifferentValues, a slider is skipped when its percentage equals the
                    ' merge file's rating.
                    If myPercentage.Equals(myMatchingUserValue.TextValue) Then
                        Continue For
                    End If
                End If

                Dim attributeTooltip As SupportingControls.ToolTipWindow = ToolTipHandling.getMergeWindow("AttributeRating", myPercentage, myMatchingUserValue.TextValue, options)


                ' On accept, only the slider's Percentage is set here; no save routine is called
                ' in this method. Cancel or Abort returns 1 and stops the merge.
                Select Case attributeTooltip.ShowDialog(iSliderEntry.Value)
                    Case DialogResult.OK, DialogResult.Yes
                        iSliderEntry.Value.Percentage = myMatchingUserValue.TextValue
                        MainWindow.FillinContent.PicInfoNotesPane.Focus()
                    Case DialogResult.No
                        MainWindow.FillinContent.PicInfoNotesPane.Focus()

                    Case DialogResult.Cancel, DialogResult.Abort
                        attributeTooltip.Close(True)
                        attributeTooltip = Nothing
                        FillInGui.ActivePicInfoNotesPane.Focus()
                        Return 1
                End Select
                attributeTooltip.Close(True)
                attributeTooltip = Nothing

            Next

        End If

        Return 0

    End Function

    ''' <summary>
    ''' Interactive merge of one GQ section, following the same pattern as mergeProcessStepByStep.
    ''' It has no flag handling and no attribute sliders, but it handles radio-button "Option"
    ''' fields. A dry run returning 0 skips the section. The method returns 1 only on cancel.
    ''' </summary>
    Private Function mergeGQStepByStep(ByRef myProcEntry As KeyValuePair(Of String, SortedList(Of String, UserValue)), ByRef secondUserValues As SortedList(Of String, UserValue), ByVal options As MergeOptions) As Integer
        Dim keyAnswered As String = "answered"

        If Not mergeGQAutomatic(myProcEntry, secondUserValues, options, True).Equals(0) Then
            'since the notes may have changed, load the process again!!!
            AssTool.LoadCurrentFillGQ(myProcEntry.Key)
            ' Reloads the section and rebuilds the selected tab, so the controls show the current
            ' values before any dialog opens.
            FlexGridGui.fillInTabChanged(CStr(MainWindow.FillinContent.TabNavigation.SelectedIndex))
            MainWindow.Refresh()

            Dim checkedKeys As List(Of String) = New List(Of String)
            checkedKeys.Add("answered")
            checkedKeys.Add("assessed")
            checkedKeys.Add("assessedOrder")


            Dim providesAnswer As Boolean = False

            Dim secondIsAnswered = CBool(secondUserValues.Item(keyAnswered).TextValue)

            Dim allControlIds As List(Of String) = New List(Of String)
            For Each cId As String In AssTool.CurrentProcess.ListOfAllControlIds
                allControlIds.Add(cId)
            Next

            For Each controlId In allControlIds
                Dim fillInControl = MainWindow.FillinContent.PicInfoNotesPane.Controls.Item(controlId)
                If Not IsNothing(fillInControl) AndAlso fillInControl.Visible Then
                    'processId;dataObjectId;userfieldId
                    Dim userValueKey = fillInControl.Name.Split(";"c)(1)
                    Dim firstUserValue = myProcEntry.Value.Item(userValueKey)


                    If Not secondUserValues.ContainsKey(userValueKey) Then
                        Continue For
                    End If

                    Dim userValue2 = secondUserValues.Item(userValueKey)

                    Dim fieldDefinition As UserField = Nothing
                    fieldDefinition = CType(AssTool.Assessment.UserFields.UserFieldsList.Item(firstUserValue.UserFieldId), UserField)

                    ' With DifferentValues, empty or identical merge-file values are skipped.
                    If options.StepByStepScope.Equals(MergeOptions.MergeStepByStepScopes.DifferentValues) Then
                        If String.IsNullOrEmpty(userValue2.TextValue) Then
                            Continue For
                        End If
                        If firstUserValue.TextValue.Equals(userValue2.TextValue) Then
                            Continue For
                        End If
                    End If

                    ' AutoCheck is switched off so that giving the radio button focus with Select
                    ' does not check it. It is switched back on when an Option field is accepted,
                    ' on No, and on Cancel.
                    If GetType(RadioButton).Equals(fillInControl.GetType) Then
                        CType(fillInControl, RadioButton).AutoCheck = False
                    End If


                    fillInControl.Select()

                    '#2 Open the ToolTipWindow
                    Dim tooltip As SupportingControls.ToolTipWindow = ToolTipHandling.getMergeWindow(fieldDefinition.Type, firstUserValue.TextValue, userValue2.TextValue, options)
                    'check if the ToolTipWindow has to be moved
                    Dim pictureControl As PictureBox = MainWindow.FillinContent.PicInfoNotesPane
                    Dim doMoveWindow As Boolean = False
                    Dim absolutTopOfTextbox As Integer = fillInControl.Top + pictureControl.Top
                    Dim diffOfHeights As Integer = absolutTopOfTextbox - tooltip.Height
                    Dim fitOnTopOfScreen As Boolean = False
                    If diffOfHeights < -60 Then

                        tooltip.AnchorPosition = SupportingControls.ToolTipWindow.AnchorPositions.TOP
                    End If
                    Dim diffOfWidths As Integer = pictureControl.Width - fillInControl.Left
                    Dim remainingWidth As Integer = diffOfWidths - tooltip.Width
                    If remainingWidth < CInt(tooltip.Width / 2) Then

                        tooltip.AnchorAwayFromEdge = tooltip.Width - 30
                    End If

                    'show tooltip
                    Select Case tooltip.ShowDialog(fillInControl)
                        Case DialogResult.OK, DialogResult.Yes

                            Select Case fieldDefinition.Type
                                Case "RTF"
                                    CType(fillInControl, TorrelioTextbox.hmstextbox).Rtf = userValue2.TextValue
                                    AssTool.saveRTFUserValue(fillInControl, Nothing)
                                Case "EvidenceCombo"
                                    If String.IsNullOrEmpty(userValue2.TextValue) Then
                                        fillInControl.Text = "2"
                                    Else
                                        fillInControl.Text = userValue2.TextValue
                                    End If

                                Case "ApplicableCombo"
                                    If String.IsNullOrEmpty(userValue2.TextValue) Then
                                        fillInControl.Text = "0"
                                    Else
                                        fillInControl.Text = userValue2.TextValue
                                    End If

                                ' An accepted radio button is checked only when the merge file's
                                ' value is "1"; any other value unchecks it.
                                Case "Option"
                                    Dim currentRadioButton As RadioButton = CType(fillInControl, RadioButton)
                                    currentRadioButton.AutoCheck = True
                                    If userValue2.TextValue.Equals("1") Then
                                        currentRadioButton.Checked = True
                                    Else
                                        currentRadioButton.Checked = False
                                    End If

                                Case Else
                                    fillInControl.Text = userValue2.TextValue
                                    AssTool.saveChangedUserValue(fillInControl, Nothing)
                            End Select

                            MainWindow.FillinContent.PicInfoNotesPane.Focus()
                        Case DialogResult.Retry
                            Dim box As TorrelioTextbox.hmstextbox = CType(fillInControl, TorrelioTextbox.hmstextbox)
                            box.Rtf = getCombinedRTFValue(firstUserValue.TextValue, userValue2.TextValue, options)
                            AssTool.saveRTFUserValue(fillInControl, Nothing)
                            MainWindow.FillinContent.PicInfoNotesPane.Focus()
                        Case DialogResult.No
                            If GetType(RadioButton).Equals(fillInControl.GetType) Then
                                CType(fillInControl, RadioButton).AutoCheck = True
                            End If
                            MainWindow.FillinContent.PicInfoNotesPane.Focus()
                        ' Cancel restores AutoCheck before returning 1, which ends the whole
                        ' merge.
                        Case DialogResult.Cancel, DialogResult.Abort
                            If GetType(RadioButton).Equals(fillInControl.GetType) Then
                                CType(fillInControl, RadioButton).AutoCheck = True
                            End If
                            tooltip.Close(True)
                            tooltip = Nothing
                            FillInGui.ActivePicInfoNotesPane.Focus()
                            Return 1
                    End Select
                    tooltip.Close(True)
                    tooltip = Nothing

                End If
            Next
        End If
        Return 0
    End Function

#End Region

    ''' <summary>
    ''' Copies charting values from the second assessment's System.Charting process into the current
    ''' one. Only keys present in both are handled. An empty current value is always filled, and a
    ''' non-empty one is overwritten only when priorityForFirst is False. Any exception is logged
    ''' and swallowed, so values changed before it stay changed.
    ''' </summary>
    Private Sub mergeChartingValues(ByVal priorityForFirst As Boolean)
        Try
            Dim chartingProcId As String = "System.Charting"
            Dim myChartingProcess = CType(AssTool.Assessment.UserData.UserDataListProcesses.Item(chartingProcId), AssessedProcessEntry)
            Dim secondChartingProcess = CType(pSecondQuestionnaire.UserData.UserDataListProcesses.Item(chartingProcId), AssessedProcessEntry)

            For Each chartValueEntry As UserValue In secondChartingProcess.ProcessUserValues.Values
                ' Charting values are looked up with a three-part key:
                ' UserFieldId;DataObjectId;processId.
                Dim dictKey As String = chartValueEntry.UserFieldId & ";" & chartValueEntry.DataObjectId & ";" & chartingProcId

                If Not myChartingProcess.ProcessUserValues.ContainsKey(dictKey) Then
                    Continue For
                End If
                Dim myChartingValueEntry As UserValue = CType(myChartingProcess.ProcessUserValues.Item(dictKey), UserValue)

                If String.IsNullOrEmpty(myChartingValueEntry.TextValue) Then
                    myChartingValueEntry.TextValue = chartValueEntry.TextValue
                Else
                    'merge
                    Logger.log(Me).Debug("my user value is not empty: " & myChartingValueEntry.UserFieldId & ";" & myChartingValueEntry.DataObjectId & ": " & myChartingValueEntry.TextValue)
                    Logger.log(Me).Debug("Second value: " & chartValueEntry.TextValue)
                    If Not priorityForFirst Then
                        myChartingValueEntry.TextValue = chartValueEntry.TextValue

                    End If

                End If
            Next
        Catch ex As Exception
            Logger.log(Me).Debug("Unknown error in mergeCharting Values")
        End Try

    End Sub


    ''' <summary>
    ''' Returns the merged Value made of the first and the second value
    ''' The first value ends with a newLine
    ''' </summary>
    Private Function getCombinedRTFValue(firstRTFValue As String, secondRTFValue As String, ByVal options As MergeOptions) As String
        ' Joins two RTF notes into one RTF text: the first note, an optional bold prefix before
        ' it, a line break, an optional bold prefix for the merge file, then the second note. For
        ' example, "A" and "B" with prefixes "Current" and "Merge" give the lines "Current:", "A",
        ' "Merge:", "B". Two empty notes give "".
        If String.IsNullOrEmpty(firstRTFValue) AndAlso String.IsNullOrEmpty(secondRTFValue) Then
            Return ""
        End If
        ' The prefixes use the configured user-field text colour, converted from its HTML colour
        ' string.
        Dim userTextColor = ColorTranslator.FromHtml(AssTool.ToolSettings.DesignSettings.StandardUserFieldsTextColor)
        ' Two shared RichTextBoxes serve as scratch space. Their content is overwritten on each
        ' call, so any other user of them loses what they held.
        Dim textBox As RichTextBox = GlobalControlsHolder.TemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperation
        Dim abusedTextbox As RichTextBox = GlobalControlsHolder.TemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperationTheSecond
        textBox.Text = ""
        'add firstRTFValue to the text
        textBox.Select(textBox.Text.Length, 1)
        abusedTextbox.Rtf = firstRTFValue
        abusedTextbox.SelectAll()
        ' The empty box takes the first note as its whole Rtf: under Mono a note without a closing
        ' paragraph mark loses its line end through SelectedRtf, and the next text joins its line.
        textBox.Rtf = abusedTextbox.Rtf
        ' Then the current prefix goes in front of the first note.
        If options.AppendPrefixToNotes AndAlso Not String.IsNullOrEmpty(options.PrefixCurrent) AndAlso Not String.IsNullOrEmpty(firstRTFValue) Then

            'add prefix text in bold at the start of the text, before the first note
            textBox.Select(0, 0)
            textBox.SelectionColor = userTextColor
            ' The prefix is bold and uses the configured fill-in font size.
            textBox.SelectionFont = New Font(textBox.Font.FontFamily, CInt(AssTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize), FontStyle.Bold)
            Dim prefix As String = options.PrefixCurrent
            ' A colon is appended when missing. For example, "Current" becomes "Current:", while
            ' "Current:" stays as it is.
            If Not prefix.EndsWith(":") Then
                prefix += ":"
            End If
            textBox.SelectedText = prefix & System.Environment.NewLine
            ' Back to the end, where the line end below and the merge-file part go.
            textBox.Select(textBox.TextLength, 0)
        End If
        ' RichTextBox text ends lines with a line feed, the second character of
        ' Environment.NewLine on Windows and all of it on Linux. A newline is added unless the text
        ' already ends with one, so after nonempty text the merge-file part starts on its own line.
        If Not String.IsNullOrEmpty(textBox.Text) AndAlso Not textBox.Text.EndsWith(vbLf) Then
            textBox.SelectedText = System.Environment.NewLine
        End If

        ' The merge-file prefix is added only when there is a second note to follow it.
        If options.AppendPrefixToNotes AndAlso Not String.IsNullOrEmpty(options.PrefixMergeFile) AndAlso Not String.IsNullOrEmpty(secondRTFValue) Then

            'add prefix text in bold at the end of the text
            textBox.Select(textBox.Text.Length, 1)
            textBox.SelectionColor = userTextColor
            textBox.SelectionFont = New Font(textBox.Font.FontFamily, CInt(AssTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize), FontStyle.Bold)
            Dim prefix As String = options.PrefixMergeFile
            If Not prefix.EndsWith(":") Then
                prefix += ":"
            End If
            textBox.SelectedText = prefix & System.Environment.NewLine
        End If
        'add secondRTFValue to the text
        textBox.Select(textBox.Text.Length, 1)
        ' The second note is loaded into the scratch box so that its selected RTF can be pasted at
        ' the end, keeping its formatting.
        abusedTextbox.Rtf = secondRTFValue
        ' Mono selects nothing on the first SelectAll after a new Rtf; the second selects it all.
        abusedTextbox.SelectAll()
        abusedTextbox.SelectAll()
        textBox.SelectedRtf = abusedTextbox.SelectedRtf

        ' Returns the whole RTF of the combined box, the first note included.
        Return textBox.Rtf
    End Function

    ''' <summary>
    ''' Reports whether an entry already holds user data. With checkNotClearEtc True, an answered
    ''' entry counts, and so does a process with a NotClear, NotApplicable or NotRateable flag.
    ''' Otherwise any non-empty value outside the bookkeeping fields makes it True. GQ sections use
    ''' the plain "answered" key; processes use "answered;&lt;processId&gt;".
    ''' </summary>
    Private Function checkIfAnyUserValueExists(ByVal procId As String, ByVal userValuesList As SortedList(Of String, UserValue), ByVal checkNotClearEtc As Boolean) As Boolean

        Dim checkedKeys As List(Of String) = New List(Of String)

        Dim keyAnswered As String = ""
        If procId.EndsWith(".GQ") Then
            keyAnswered = "answered"
        Else
            keyAnswered = "answered" & ";" & procId


            'Security: Check notClear etc first
            'Security: when not Clear is set, don't merge
            Dim keyNotClear As String = "NotClear" & ";" & procId
            Dim keyNotApplicable As String = "NotApplicable" & ";" & procId
            Dim keyNotRateable As String = "NotRateable" & ";" & procId
            ' SortedList.Item throws KeyNotFoundException when a flag key is missing. The caller's
            ' catch then skips the entry.
            If checkNotClearEtc AndAlso (userValuesList.Item(keyNotClear).TextValue.Equals("1") Or userValuesList.Item(keyNotApplicable).TextValue.Equals("1") Or userValuesList.Item(keyNotRateable).TextValue.Equals("1")) Then
                Return True
            End If
        End If


        'Check if gq or process is answered
        If checkNotClearEtc AndAlso userValuesList.Item(keyAnswered).TextValue.Equals("1") Then
            Return True
        End If
        checkedKeys.Add("answered")
        checkedKeys.Add("assessed")
        checkedKeys.Add("assessedOrder")

        checkedKeys.Add("CLmax")
        checkedKeys.Add("CLreached")
        checkedKeys.Add("NotApplicable")
        checkedKeys.Add("NotClear")
        checkedKeys.Add("NotRateable")
        checkedKeys.Add("locked")
        checkedKeys.Add("RatingPercentP")
        checkedKeys.Add("ratingPercentPractice")



        ' Fields are compared by UserFieldId, so the skip list works for both process and GQ keys.
        For Each mUserVEntry As KeyValuePair(Of String, UserValue) In userValuesList

            If checkedKeys.Contains(mUserVEntry.Value.UserFieldId) Then
                Continue For
            End If

            If Not String.IsNullOrEmpty(mUserVEntry.Value.TextValue) Then
                Return True
            End If
        Next
        Return False

    End Function

End Class
End Namespace
