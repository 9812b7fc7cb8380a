' Saves user settings and recent-file lists under the current user's registry key, and keeps track
' of the order in which processes and GQ entries are assessed. Two sorted lists give the default
' order: QTOSortedProcesses, built from each process's original order number, and QTOSortedGQs,
' built from each layout area's GQSort, with GQ positions numbered after all processes. Each
' entry's "assessedOrder", "assessed" and "answered" values are stored as strings through
' SaveProcessUserValue. ProcessesInAssessmentChanged turns those stored values into
' QTOAllProcessesToAssess, a list numbered from 1 with no gaps, and ChangeAssessmentOrder shifts
' stored orders and then calls it. The defineOriginal methods must fill the sorted lists before
' any order method reads them.
Imports System.Threading
Imports C1.Win.C1Chart
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.LayoutAreaDefinitions
Imports Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.ChartingEngine
Imports Torrelio.QuestTool.FileHandling
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.ToolSettings
Imports Microsoft.Win32

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator

    ''' <summary>
    ''' Writes each setting value under RegistryName.Path and then the recent-file entries under
    ''' RegistryName.PathRecent, creating either key when OpenSubKey returns Nothing.
    ''' </summary>
    Public Sub SaveAllUserSettings() Implements IQuestToolOperator.SaveAllUserSettings
        Dim regKeyHandle As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryName.Path, True)
        If regKeyHandle Is Nothing Then
            regKeyHandle = Registry.CurrentUser.CreateSubKey(RegistryName.Path)
        End If
        regKeyHandle.SetValue(RegistryName.KeyGuiLanguage, QTOUserSettings.GuiLanguage)
        regKeyHandle.SetValue(RegistryName.KeyChartsAxis, QTOUserSettings.ChartingAxis)
        regKeyHandle.SetValue(RegistryName.KeyChartsShow3D, QTOUserSettings.ChartsShow3D)
        regKeyHandle.SetValue(RegistryName.KeyChartsShowValues, QTOUserSettings.ChartsShowValues)
        regKeyHandle.SetValue(RegistryName.KeyRatingType, QTOUserSettings.RatingType)
        regKeyHandle.SetValue(RegistryName.KeySpellingLanguage, QTOUserSettings.SpellingLanguage)
        regKeyHandle.SetValue(RegistryName.KeyNoticeIntensity, QTOUserSettings.NotesIntensity)
        regKeyHandle.SetValue(RegistryName.KeyDescriptionIntensity, QTOUserSettings.DescriptionIntensity)
        regKeyHandle.SetValue(RegistryName.KeyRatingCalculation, QTOUserSettings.RatingCalculation)
        regKeyHandle.SetValue(RegistryName.KeyWindowPosition, QTOUserSettings.WindowPosition)
        regKeyHandle.SetValue(RegistryName.KeyWindowState, QTOUserSettings.WindowState)
        regKeyHandle.SetValue(RegistryName.KeyMaxCL, QTOUserSettings.MaxAssessedCapabilityLevel)
        regKeyHandle.Close()
        ' The handle variable is reused for the second key only after the first key has been
        ' closed.
        regKeyHandle = Registry.CurrentUser.OpenSubKey(RegistryName.PathRecent, True)
        If regKeyHandle Is Nothing Then
            regKeyHandle = Registry.CurrentUser.CreateSubKey(RegistryName.PathRecent)
        End If
        ' RecentFiles, LastProcesses and LastTabs are read with the same index, so the last two
        ' need at least as many entries as RecentFiles. Value names get the index as a suffix: the
        ' first file is stored as KeyLastFileName & "0". Values with higher indexes left by an
        ' earlier, longer list are not deleted here.
        For iFile As Integer = 0 To QTOUserSettings.RecentFiles.Count - 1
            Dim recentFile As String = CStr(QTOUserSettings.RecentFiles(iFile))
            Dim keyNameRF As String = RegistryName.KeyLastFileName & CStr(iFile)
            regKeyHandle.SetValue(keyNameRF, recentFile)
            Dim lastProcess As String = CStr(QTOUserSettings.LastProcesses(iFile))
            Dim keyNameLP As String = RegistryName.KeyLastProcess & CStr(iFile)
            regKeyHandle.SetValue(keyNameLP, lastProcess)
            Dim lastTab As String = CStr(QTOUserSettings.LastTabs(iFile))
            Dim keyNameLT As String = RegistryName.KeyLastTab & CStr(iFile)
            regKeyHandle.SetValue(keyNameLT, lastTab)
        Next
        regKeyHandle.Close()
    End Sub

    ''' <summary>
    ''' Writes one string value directly under RegistryName.Path, creating the key when it is
    ''' absent.
    ''' </summary>
    Public Sub SaveUserSetting(ByVal keyName As String, ByVal value As String) Implements IQuestToolOperator.SaveUserSetting
        Dim RegKeyHandle As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryName.Path, True)
        If RegKeyHandle Is Nothing Then
            RegKeyHandle = Registry.CurrentUser.CreateSubKey(RegistryName.Path)
        End If
        RegKeyHandle.SetValue(keyName, value)
        RegKeyHandle.Close()
    End Sub

    Public Sub SaveUserSetting(ByVal subPath As String, ByVal keyName As String, ByVal value As String) Implements IQuestToolOperator.SaveUserSetting
        Dim RegKeyHandle As RegistryKey
        ' The subkey path is a plain concatenation with no separator added, so any backslash must
        ' already be part of subPath or RegistryName.Path.
        Dim RegPath As String = RegistryName.Path & subPath
        RegKeyHandle = Registry.CurrentUser.OpenSubKey(RegPath, True)
        If RegKeyHandle Is Nothing Then
            RegKeyHandle = Registry.CurrentUser.CreateSubKey(RegPath)
        End If
        RegKeyHandle.SetValue(keyName, value)
        RegKeyHandle.Close()
    End Sub

    ''' <summary>
    ''' Writes the same index-suffixed recent-file, last-process and last-tab values as
    ''' SaveAllUserSettings, and then has the main window rebuild its recent-files list from the
    ''' settings.
    ''' </summary>
    Public Sub SaveRecentFilesList() Implements IQuestToolOperator.SaveRecentFilesList
        Dim regKeyHandle As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryName.PathRecent, True)
        If regKeyHandle Is Nothing Then
            regKeyHandle = Registry.CurrentUser.CreateSubKey(RegistryName.PathRecent)
        End If
        For iFile As Integer = 0 To QTOUserSettings.RecentFiles.Count - 1
            Dim recentFile As String = CStr(QTOUserSettings.RecentFiles(iFile))
            Dim keyNameRF As String = RegistryName.KeyLastFileName & CStr(iFile)
            regKeyHandle.SetValue(keyNameRF, recentFile)
            Dim lastProcess As String = CStr(QTOUserSettings.LastProcesses(iFile))
            Dim keyNameLP As String = RegistryName.KeyLastProcess & CStr(iFile)
            regKeyHandle.SetValue(keyNameLP, lastProcess)
            Dim lastTab As String = CStr(QTOUserSettings.LastTabs(iFile))
            Dim keyNameLT As String = RegistryName.KeyLastTab & CStr(iFile)
            regKeyHandle.SetValue(keyNameLT, lastTab)
        Next
        regKeyHandle.Close()
        MainWindowModule.FileHandling.setRecentFilesList()
    End Sub

    ''' <summary>
    ''' Counts only the entries of QTOSortedProcesses whose stored "assessed" value is exactly "1".
    ''' GQ entries are not counted here. The count is then pushed to the selection bar in the GUI.
    ''' </summary>
    Public Sub CalculateAmountProcessesInAssessment() Implements IQuestToolOperator.CalculateAmountProcessesInAssessment
        Dim iProcess As Integer = 0
        For ProcessCounter As Integer = 1 To QTOSortedProcesses.Count
            Dim ProcessId As String = QTOSortedProcesses(ProcessCounter)
            Dim assessedProcess As String = GetProcessUserValue("assessed", ProcessId)
            If assessedProcess.Equals("1") Then
                iProcess += 1
            End If
        Next
        AssessmentConfiguration.SelectedProcessesAmount = iProcess
        MainWindowModule.PrepareGui.updateSelectedBar()
    End Sub

    ''' <summary>
    ''' Sets the default order for a new assessment. Processes get orders 1 to N, and GQs get N+1
    ''' onward. For example, with 3 processes and 2 GQs the GQs get orders 4 and 5. Every entry is
    ''' marked as assessed and unanswered, and the in-memory list to assess is then built with the
    ''' same numbering.
    ''' </summary>
    Private Sub defineInitialAssessmentOrder()
        For iProcess As Integer = 1 To QTOSortedProcesses.Count
            Dim processId As String = QTOSortedProcesses(iProcess)
            SaveProcessUserValue(processId, "assessedOrder", CStr(iProcess))
            SaveProcessUserValue(processId, "assessed", "1")
            SaveProcessUserValue(processId, "answered", "0")
        Next
        For iGQ As Integer = 1 To QTOSortedGQs.Count
            Dim processId As String = QTOSortedGQs(iGQ)
            SaveProcessUserValue(processId, "assessedOrder", CStr(iGQ + QTOSortedProcesses.Count))
            SaveProcessUserValue(processId, "assessed", "1")
            SaveProcessUserValue(processId, "answered", "0")
        Next
        setAllProcessesToAssess()
    End Sub

    ''' <summary>
    ''' Rebuilds QTOAllProcessesToAssess with the default numbering, processes first and then GQs.
    ''' It does not read or change any stored user value.
    ''' </summary>
    Private Sub setAllProcessesToAssess()
        QTOAllProcessesToAssess.Clear()
        For iProcess As Integer = 1 To QTOSortedProcesses.Count
            Dim ProcessId As String = QTOSortedProcesses(iProcess)
            QTOAllProcessesToAssess.Add(iProcess, ProcessId)
        Next
        For iGQ As Integer = 1 To QTOSortedGQs.Count
            Dim ProcessId As String = QTOSortedGQs(iGQ)
            QTOAllProcessesToAssess.Add(iGQ + QTOSortedProcesses.Count, ProcessId)
        Next
    End Sub

    ''' <summary>
    ''' Restores the default order numbers without un-selecting anything. Processes keep their
    ''' stored "assessed" flag. For GQs, an empty flag becomes "1", and "answered" is reset to "0".
    ''' The in-memory list contains every entry, whether it is assessed or not.
    ''' </summary>
    Public Sub ResetAssessmentOrder() Implements IQuestToolOperator.ResetAssessmentOrder
        QTOAllProcessesToAssess.Clear()
        For iProcess As Integer = 1 To QTOSortedProcesses.Count
            Dim ProcessId As String = QTOSortedProcesses(iProcess)
            SaveProcessUserValue(ProcessId, "assessedOrder", CStr(iProcess))
            QTOAllProcessesToAssess.Add(iProcess, ProcessId)
        Next
        For iGQ As Integer = 1 To QTOSortedGQs.Count
            Dim ProcessId As String = QTOSortedGQs(iGQ)
            SaveProcessUserValue(ProcessId, "assessedOrder", CStr(iGQ + QTOSortedProcesses.Count))
            Dim assessedGQ As String = GetProcessUserValue("assessed", ProcessId)
            If String.IsNullOrEmpty(assessedGQ) Then
                assessedGQ = "1"
            End If
            SaveProcessUserValue(ProcessId, "assessed", assessedGQ)
            SaveProcessUserValue(ProcessId, "answered", "0")
            QTOAllProcessesToAssess.Add(iGQ + QTOSortedProcesses.Count, ProcessId)
        Next
    End Sub

    ''' <summary>
    ''' Builds the list to assess from the stored values. Assessed entries are keyed by their stored
    ''' order in a SortedList, so iteration runs in ascending order, and then they are renumbered
    ''' from 1. For example, assessed orders 1, 3 and 4 become keys 1, 2 and 3. SortedList.Add
    ''' throws on a repeated key, so stored orders must be distinct among assessed entries.
    ''' </summary>
    Public Sub ProcessesInAssessmentChanged() Implements IQuestToolOperator.ProcessesInAssessmentChanged
        Dim sortedProcessesToAssess As New SortedList(Of Integer, String)
        QTOAllProcessesToAssess.Clear()
        ' Processes are read in dictionary order rather than from QTOSortedProcesses. This is
        ' harmless because the SortedList orders them by stored order.
        For Each dictProcess As DictionaryEntry In Assessment.StandardTextsPD.Processes
            Dim process As StandardTextsProcessDimension.Process = CType(dictProcess.Value, StandardTextsProcessDimension.Process)
            Dim processOrder As Integer = CInt(GetProcessUserValue("assessedOrder", process.ProcessId))
            ' CBool on the stored string turns "1" into True and "0" into False. An empty or
            ' non-numeric value would throw here.
            Dim processAssessed As Boolean = CBool(GetProcessUserValue("assessed", process.ProcessId))
            If processAssessed Then
                sortedProcessesToAssess.Add(processOrder, process.ProcessId)
            End If
        Next
        For iGQ As Integer = 1 To QTOSortedGQs.Count
            Dim gqId As String = QTOSortedGQs(iGQ)
            Dim assessedGQ As Boolean = CBool(GetProcessUserValue("assessed", gqId))
            Dim GQassessedOrder As Integer = CInt(GetProcessUserValue("assessedOrder", gqId))
            If assessedGQ Then
                sortedProcessesToAssess.Add(GQassessedOrder, gqId)
            End If
        Next
        Dim iCounter As Integer = 0
        For Each assessedProcess As KeyValuePair(Of Integer, String) In sortedProcessesToAssess
            Dim ProcessId As String = assessedProcess.Value
            iCounter += 1
            QTOAllProcessesToAssess.Add(iCounter, ProcessId)
        Next
        ' Unlike CalculateAmountProcessesInAssessment, this count includes assessed GQ entries.
        AssessmentConfiguration.SelectedProcessesAmount = QTOAllProcessesToAssess.Count
        ' The autofill runs only when the assessment defines the "GQAAassproc" user field. An
        ' exception raised by it is caught, so the rebuilt list and the count set above remain in
        ' place.
        If QTOAssessment.UserFields.UserFieldsList.ContainsKey("GQAAassproc") Then
            Try
                Logger.log(Me).Debug("vor Autofill: " & CStr(DateTime.Now.Second) & ":" & CStr(DateTime.Now.Millisecond))
                AutoFillAssessedProcessesGQ()
                Logger.log(Me).Debug("nach Autofill: " & CStr(DateTime.Now.Second) & ":" & CStr(DateTime.Now.Millisecond))
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the GQ field that lists the assessed processes. It takes the first word of each
    ''' process name, counts how often each word occurs, and stores the result as RTF. For example,
    ''' names "A.1 x", "B.2 y" and "A.1 z" give "A.1 (2), B.2 (1)", listed in order of first
    ''' appearance.
    ''' </summary>
    Public Sub AutoFillAssessedProcessesGQ() Implements IQuestToolOperator.AutoFillAssessedProcessesGQ
        ' Only the first GQuserValues entry is searched, and only the value with the exact key
        ' "GQAAassproc;GQAboutassessment.GQ" is filled.
        Dim GQUSerValues As GQuserValues = CType(QTOAssessment.UserData.UserDataListGQ.GQuserValues(0), GQuserValues)
        For Each uservalue As UserValueListEntry In GQUSerValues.UserValueListEntry
            If uservalue.Key.Equals("GQAAassproc;GQAboutassessment.GQ") Then
                Dim Processwithassessment As String = ""
                'hole erst alle Processes und lösche die GQs raus
                Dim Processnames As New List(Of String)
                For Each processtoassess As KeyValuePair(Of Integer, String) In QTOAllProcessesToAssess
                    ' Any entry whose id contains "GQ" anywhere is left out, not only ids ending
                    ' in ".GQ".
                    If Not processtoassess.Value.Contains("GQ") Then
                        Processnames.Add(getProcessNameForProcessId(processtoassess.Value, False).Split(" ".ToCharArray())(0))
                    End If
                Next
                'loe als erstes die nachfolgenden doppelten raus
                If Processnames.Count >= 1 Then
                    Dim smatch As String
                    Dim anzahlprocess As Integer = 1
                    ' Each pass removes every copy of the first remaining name, so the list
                    ' shrinks on every pass and the loop ends.
                    While Processnames.Count >= 1
                        smatch = Processnames(0)
                        anzahlprocess = Processnames.FindAll(Function(s As String) (s.Equals(smatch))).Count
                        Processnames.RemoveAll(Function(s As String) (s.Equals(smatch)))
                        Processwithassessment = Processwithassessment & smatch & " (" & anzahlprocess.ToString() & "), "
                    End While
                End If
                ' TrimEnd treats ", " as a set of characters, so it strips every trailing comma
                ' and space, not just one separator.
                If Processwithassessment.EndsWith(", ") Then
                    Processwithassessment = Processwithassessment.TrimEnd(", ".ToCharArray())
                End If
                ' The RichTextBox is used only to turn the plain text into RTF markup before it is
                ' assigned to the field's text value.
                Dim rtb As New RichTextBox
                rtb.Text = Processwithassessment
                uservalue.Value.TextValue = rtb.Rtf
                rtb.Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves the entry at stored order assessmentOrder by direction places, and each entry it
    ''' passes moves one place back the other way. For example, moving order 2 by +2 gives the
    ''' entries at 3 and 4 the orders 2 and 3, and the moved entry gets 4. All entries are included,
    ''' assessed or not, and the list to assess is rebuilt at the end.
    ''' </summary>
    Public Sub ChangeAssessmentOrder(ByVal oldProcessId As String, ByVal assessmentOrder As Integer, ByVal direction As Integer) Implements IQuestToolOperator.ChangeAssessmentOrder
        Dim sortedProcessesToAssess As New SortedList(Of Integer, String)
        For Each dictProcess As DictionaryEntry In Assessment.StandardTextsPD.Processes
            Dim process As StandardTextsProcessDimension.Process = CType(dictProcess.Value, StandardTextsProcessDimension.Process)
            Dim processOrder As Integer = CInt(GetProcessUserValue("assessedOrder", process.ProcessId))
            sortedProcessesToAssess.Add(processOrder, process.ProcessId)
        Next
        For iGQ As Integer = 1 To QTOSortedGQs.Count
            Dim gqId As String = QTOSortedGQs(iGQ)
            Dim GQassessedOrder As Integer = CInt(GetProcessUserValue("assessedOrder", gqId))
            sortedProcessesToAssess.Add(GQassessedOrder, gqId)
        Next
        ' A target outside the range from 1 to the entry count leaves every stored order
        ' unchanged.
        If (assessmentOrder + direction <= 0) Or
            (assessmentOrder + direction > sortedProcessesToAssess.Count) Then
            Exit Sub
        End If
        Dim plusminus As Integer = 1
        If direction < 0 Then
            plusminus = -1
        End If
        For iCounter As Integer = 1 To Math.Abs(direction)
            Dim iPointer As Integer = iCounter * plusminus + assessmentOrder
            ' Looks up the entry by stored order, so this expects the stored orders to run without
            ' gaps from 1.
            Dim changeProcessId As String = sortedProcessesToAssess(iPointer)
            ' iPointer minus plusminus moves each passed entry one step toward the moved entry's
            ' old position.
            SaveProcessUserValue(changeProcessId, "assessedOrder", CStr(iPointer + (plusminus * -1)))
        Next
        SaveProcessUserValue(oldProcessId, "assessedOrder", CStr(assessmentOrder + direction))
        ProcessesInAssessmentChanged()
    End Sub

    ''' <summary>
    ''' Does nothing until a charting engine has been created.
    ''' </summary>
    Public Sub DisplayChart(ByVal LayoutId As String, ByVal DataId As String, ByVal Chartobject As C1Chart) Implements IQuestToolOperator.DisplayChart
        If Not QTOChartingEngine Is Nothing Then
            QTOChartingEngine.DisplayChart(LayoutId, DataId, Chartobject, False)
        End If
    End Sub

    ''' <summary>
    ''' Finds the first process attribute bound to sliderId and stores the value in that attribute's
    ''' field of the current process. It then recalculates the percentage rating and the reached
    ''' capability level for that attribute. Nothing happens when there is no current process, and
    ''' only the first matching attribute is updated.
    ''' </summary>
    Public Sub SaveProcessAttributeUserValue(ByVal fieldId As String, ByVal value As String, ByVal sliderId As String) Implements IQuestToolOperator.SaveProcessAttributeUserValue
        If Not QTOCurrentProcess Is Nothing Then
            Dim process As StandardTextsProcessDimension.Process = CType(QTOAssessment.StandardTextsPD.Processes(QTOCurrentProcess.ProcessId), StandardTextsProcessDimension.Process)
            Dim assessedProcess As AssessedProcessEntry = CType(QTOAssessment.UserData.UserDataListProcesses(QTOCurrentProcess.ProcessId), AssessedProcessEntry)
            For Each dictProcessAttrib As DictionaryEntry In QTOAssessment.StandardTextsCD.ProcessAttributes
                Dim processAttrib As StandardTextsCapabilityDimension.ProcessAttrib = CType(dictProcessAttrib.Value, StandardTextsCapabilityDimension.ProcessAttrib)
                Dim belongs2Slider As String = processAttrib.Belongs2slider
                If belongs2Slider.Equals(sliderId) Then
                    ' The field key has the form "fieldId;attributeId", so the attribute takes the
                    ' place of the data object id.
                    Dim sFieldId As String = fieldId & ";" & processAttrib.ProcessAttribId
                    Dim userValue As UserValue = CType(assessedProcess.ProcessUserValues(sFieldId), UserValue)
                    userValue.TextValue = value
                    calulateProcessPercentRating()
                    calculateReachedCL(processAttrib.ProcessAttribId, belongs2Slider, value)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does the same as the overload above for an explicit processId, passing that id on to both
    ''' recalculations.
    ''' </summary>
    Public Sub SaveProcessAttributeUserValue(ByVal fieldId As String, ByVal value As String, ByVal sliderId As String, ByVal processId As String) Implements IQuestToolOperator.SaveProcessAttributeUserValue
        Dim process As StandardTextsProcessDimension.Process = CType(QTOAssessment.StandardTextsPD.Processes(processId), StandardTextsProcessDimension.Process)
        Dim assessedProcess As AssessedProcessEntry = CType(QTOAssessment.UserData.UserDataListProcesses(processId), AssessedProcessEntry)
        For Each dictProcessAttrib As DictionaryEntry In QTOAssessment.StandardTextsCD.ProcessAttributes
            Dim processAttrib As StandardTextsCapabilityDimension.ProcessAttrib = CType(dictProcessAttrib.Value, StandardTextsCapabilityDimension.ProcessAttrib)
            Dim belongs2Slider As String = processAttrib.Belongs2slider
            If belongs2Slider.Equals(sliderId) Then
                Dim sFieldId As String = fieldId & ";" & processAttrib.ProcessAttribId
                Dim userValue As UserValue = CType(assessedProcess.ProcessUserValues(sFieldId), UserValue)
                userValue.TextValue = value
                calulateProcessPercentRating(processId)
                calculateReachedCL(processAttrib.ProcessAttribId, belongs2Slider, value, processId)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Requires a current process. The field key is "fieldId;processId". After the value is
    ''' written, the navigation trees are refreshed for that process.
    ''' </summary>
    Public Sub SaveCurrentProcessUserValue(ByVal fieldId As String, ByVal value As String) Implements IQuestToolOperator.SaveCurrentProcessUserValue
        Dim assessedProcess As AssessedProcessEntry = CType(QTOAssessment.UserData.UserDataListProcesses(QTOCurrentProcess.ProcessId), AssessedProcessEntry)
        Dim id As String = String.Concat(fieldId, ";", QTOCurrentProcess.ProcessId)
        Dim userValue As UserValue = CType(assessedProcess.ProcessUserValues(id), UserValue)
        userValue.TextValue = value
        MainWindowModule.FlexGridGui.updateProcessFillInNavigationTrees(QTOCurrentProcess.ProcessId)
    End Sub

    ''' <summary>
    ''' Chart settings are stored as user values of the "System.Charting" entry under the field
    ''' "field;chartid". Saving one also flags the assessment as changed.
    ''' </summary>
    Public Sub SaveChartUservalue(ByVal field As String, ByVal chartid As String, ByVal value As String) Implements IQuestToolOperator.SaveChartUservalue
        SaveProcessUserValue("System.Charting", field & ";" & chartid, value)
        Logger.log(Me).Debug("save chart uservalue was called ...")
        CurrentAssessmentUserValueChanged = True
    End Sub

    Public Function GetChartUservalue(ByVal field As String, ByVal chartid As String) As String Implements IQuestToolOperator.GetChartUservalue
        ' GetProcessUserValue takes the field first and the id second, the reverse of
        ' SaveProcessUserValue.
        Return GetProcessUserValue(field & ";" & chartid, "System.Charting")
    End Function

    ''' <summary>
    ''' The full key is "fieldId;processId", which is compared against "UserFieldId;DataObjectId".
    ''' </summary>
    Public Sub SaveProcessUserValue(ByVal processId As String, ByVal fieldId As String, ByVal value As String) Implements IQuestToolOperator.SaveProcessUserValue
        Dim sFieldId As String = fieldId & ";" & processId
        ' For ids ending in ".GQ", the first GQ value list is searched one entry at a time, and
        ' the method returns on the first match. A GQ id that is not found falls through to the
        ' process lookup.
        If processId.EndsWith(".GQ") Then
            Dim GQUSerValues As GQuserValues = CType(QTOAssessment.UserData.UserDataListGQ.GQuserValues(0), GQuserValues)
            For i As Integer = 0 To GQUSerValues.UserValueListEntry.Count - 1
                Dim uvletry As UserValueListEntry = CType(GQUSerValues.UserValueListEntry(i), UserValueListEntry)
                Dim uservalue As UserValue = uvletry.Value
                Dim uvcompare As String = uservalue.UserFieldId & ";" & uservalue.DataObjectId
                If uvcompare = sFieldId Then
                    uservalue.TextValue = value
                    Exit Sub
                End If
            Next
        End If
        Dim assessedProcess As AssessedProcessEntry = CType(QTOAssessment.UserData.UserDataListProcesses(processId), AssessedProcessEntry)
        ' When processId has no entry in the process list, nothing is stored.
        If Not assessedProcess Is Nothing Then
            Dim userValue As UserValue = CType(assessedProcess.ProcessUserValues(sFieldId), UserValue)
            userValue.TextValue = value
        End If
    End Sub

    ''' <summary>
    ''' Orders processes by OriginalOrderNr, so every such value must convert to an integer and be
    ''' unique among processes.
    ''' </summary>
    Private Sub defineOriginalProcessOrder()
        QTOSortedProcesses.Clear()
        For Each dictProcess As DictionaryEntry In QTOAssessment.StandardTextsPD.Processes
            Dim iPOS As String = ""
            Dim process As StandardTextsProcessDimension.Process = CType(dictProcess.Value, StandardTextsProcessDimension.Process)
            iPOS = process.OriginalOrderNr
            QTOSortedProcesses.Add(CInt(iPOS), process.ProcessId)
        Next
        AssessmentConfiguration.TotalProcessAmount = QTOSortedProcesses.Count
    End Sub

    Private Sub defineOriginalGQOrder()
        QTOSortedGQs.Clear()
        For Each dictGQ As DictionaryEntry In QTOAssessment.LayoutAreasGQ.LayoutAreaDictionary
            Dim LayoutArea As LayoutArea = CType(dictGQ.Value, LayoutArea)
            Dim GQSort As Integer = LayoutArea.GQSort
            ' Layout areas with a GQSort of 0 or less are left out of the GQ order.
            If GQSort > 0 Then
                Dim gqID As String = LayoutArea.Name
                ' The ".GQ" suffix makes the id match the GQ branch of SaveProcessUserValue.
                If Not gqID.EndsWith(".GQ") Then
                    gqID = gqID & ".GQ"
                End If
                QTOSortedGQs.Add(GQSort, gqID)
            End If
        Next
        AssessmentConfiguration.TotalGQAmount = QTOSortedGQs.Count
    End Sub

    ''' <summary>
    ''' Reverse lookup over the list to assess. It returns 0, a key that never occurs in that list,
    ''' when the id is not being assessed.
    ''' </summary>
    Public Function GetProcessNumberFromProcessId(ByVal processId As String) As Integer Implements IQuestToolOperator.GetProcessNumberFromProcessId
        For Each kvp As KeyValuePair(Of Integer, String) In QTOAllProcessesToAssess
            If kvp.Value.Equals(processId) Then
                Return kvp.Key
            End If
        Next
        Return 0
    End Function

    Public Sub createThreadedAssessmentBackupFile() Implements IQuestToolOperator.createThreadedAssessmentBackupFile
        If Not IsNothing(QTOAssessment) Then
            ' A new backup thread starts only when none exists or the previous one has finished. A
            ' request made while a backup is running is logged and dropped, not queued.
            If QTOBackupAssessmentThread Is Nothing OrElse
                Not QTOBackupAssessmentThread.IsAlive Then
                QTOBackupAssessmentThread = New Thread(AddressOf createAssessmentBackupFile)
                ' As a background thread, it does not keep the application alive when the
                ' foreground threads exit.
                QTOBackupAssessmentThread.IsBackground = True
                QTOBackupAssessmentThread.Name = "SPiCE Backup Thread"
                QTOBackupAssessmentThread.Start()
            Else
                Logger.log(Me).Debug("backup thread is still running...")
            End If
        Else
            Logger.log(Me).Debug("no assessment to backup")
        End If
    End Sub
End Class
