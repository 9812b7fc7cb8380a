' Runs a case-insensitive text search over an assessment's standard texts, fix texts, document
' list and RTF process notes, and shows the hits in the findings grid and as highlights in the
' fill-in picture. findallmatches fills the list fields with raw hits. highlightMatches maps those
' hits onto layout nodes of the current process and summarises other processes through
' countmatches. buildFlexGridFindings turns the result into grid rows and then empties the hit
' lists, so performSearch must run the three in exactly that order, each reading what the previous
' one left in the fields. focusOnMatch reacts to a chosen grid row by loading a process, scrolling
' the fill-in pane or jumping in the document list, while clearAllLists resets all of this state
' and the visible results.
Imports log4net
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Contents
Imports Torrelio.QuestTool.QtImageVb
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.MainWindowDependent
Imports Torrelio.QuestTool.SupportingControls

Namespace MainWindowDependent

Public Class SearchGui

    ''' <summary>
    ''' Operator whose current process, assessment content and process-name lookups every search
    ''' step reads; it is kept for the lifetime of this object.
    ''' </summary>
    Private assTool As IQuestToolOperator
    Private lang As String

    ''' <summary>
    ''' Process dimension hits from findallmatches, each carrying the id of the process it was found
    ''' in; read by findMatchingNodes and countmatches, then emptied by buildFlexGridFindings.
    ''' </summary>
    Private _matchesPD_ProcessObjects As New List(Of ProcessObjectInformation)()
    ''' <summary>
    ''' Capability dimension hits; these are gathered once per search and are not tied to a process,
    ''' so the same entries are offered to every process.
    ''' </summary>
    Private _matchesCD_ProcessAttrObjects As New List(Of ProcessAttrObjectInformation)()
    ''' <summary>
    ''' Layout nodes to draw highlighted in the fill-in picture; only the keys are used and every
    ''' value is an empty string.
    ''' </summary>
    Private highlightdictionary As New Dictionary(Of LayoutNode, String)
    ''' <summary>
    ''' Pairs of a matched layout node and the process id it was searched under, in tree-walk order;
    ''' this list both caps the walk at 100 entries and feeds the findings grid rows.
    ''' </summary>
    Private flexgridlist As New List(Of KeyValuePair(Of LayoutNode, String))
    'List of processes to show in edditbox: processname
    Private _otherprocessesflexgridlist As New List(Of String)
    ''' <summary>
    ''' Entries from both dimensions share this list, so the first element is either a process id or
    ''' a process attribute id; findMatchingNodes compares it with a node's ObjectNumber.
    ''' </summary>
    Private _matchesSpecTexts As New List(Of String())                'list of containing {processObjectid, specificTextId, Text}
    ''' <summary>
    ''' Each entry is {fix text, fix text key}; matching against layout nodes uses only the key at
    ''' index 1.
    ''' </summary>
    Private _matchesFixTexts As New List(Of String())
    ''' <summary>
    ''' Document list entries whose DocId or Link contains the term; their Id values also drive the
    ''' highlighting on the document list page.
    ''' </summary>
    Private _matchesUserDataDocList As New List(Of DocumentList.DocumentListEntry)
    ''' <summary>
    ''' Pairs of process id and the note or weakness user value whose plain text matched;
    ''' findMatchingNodes finds them again by reference.
    ''' </summary>
    Private _matchesRTFs As New List(Of KeyValuePair(Of String, UserValue))
    ''' <summary>
    ''' Search terms oldest first; a repeated term moves to the end instead of appearing twice.
    ''' </summary>
    Private _searchHistory As New List(Of String)

    Public Sub New(ByRef assTool As IQuestToolOperator)
        Me.assTool = assTool
    End Sub


#Region "Processes"

    ''' <summary>
    ''' Called from MainWindow_Searchbox_KeyUp
    ''' Sets Mouse waiting, finds all occurences, highlights them in the current process layout, sets mouse normal again
    ''' </summary>
    Public Sub performSearch(match As String, processid As String)
        Torrelio.QuestTool.MainWindowModule.SetMouseWaiting()

        ' Ids starting with GQ get no search at all, so the grid, highlights and lists keep
        ' whatever the previous search left.
        If Not processid.StartsWith("GQ") Then
            ' The three steps must run in this order: findallmatches fills the hit lists,
            ' highlightMatches reads them to pick layout nodes and count other processes, and
            ' buildFlexGridFindings renders the grid and then empties the hit lists.
            findallmatches(match)
            highlightMatches(processid, match)
            buildFlexGridFindings(match)
        End If
        MainWindowModule.SetMouseNormal()

    End Sub

    ''' <summary>
    ''' Rebuilds the findings grid from flexgridlist, then the other-process summary rows and the
    ''' document list rows, and finally drops the hit lists, so it has to be the last step of a
    ''' search.
    ''' </summary>
    Private Sub buildFlexGridFindings(ByVal match As String)
        Dim flexgrid As C1.Win.C1FlexGrid.C1FlexGrid = MainWindow.C1FlexGridFindings
        With flexgrid
            ' All rows are removed first so rows from a previous search never mix with the new
            ' ones.
            .Rows.RemoveRange(0, .Rows.Count)
            ' findMatchingNodes stops descending once 100 hits are recorded, so 100 or more is
            ' shown as 99+; e.g. 1 hit uses the singular text, 5 the plural and 130 gives 99+.
            If flexgridlist.Count < 100 Then
                MainWindow.SearchInfoLabel.Text = flexgridlist.Count.ToString & My.Resources.matchesfoundPl
                If flexgridlist.Count = 1 Then MainWindow.SearchInfoLabel.Text = flexgridlist.Count.ToString() & My.Resources.matchesfoundSng
            Else
                MainWindow.SearchInfoLabel.Text = "99+" & My.Resources.matchesfoundPl
            End If
            ' An empty term blanks the label even though the count text was already set above.
            If match = "" Then MainWindow.SearchInfoLabel.Text = ""
            Dim ProcessList As New List(Of String)
            Dim pIdLength As Integer = assTool.CurrentProcess.ProcessId.Length
            For Each KvPair As KeyValuePair(Of LayoutNode, String) In flexgridlist
                Dim node As LayoutNode = KvPair.Key

                Dim matchLocation = ""
                ' The first cell tells the user where the hit lies: fixed and process specific
                ' texts count as PAM, user fields as notes.
                If (node.FieldType = "prozessspezificText" Or node.FieldType = "fixText") Then
                    matchLocation = "PAM"
                ElseIf node.FieldType = "UserField" Then
                    matchLocation = "Note"
                Else
                    matchLocation = "Unkown"
                End If
                ' The node's stored process id is turned into a display name; one header row is
                ' added per distinct name, so hits from the same process are grouped beneath it.
                Dim processName As String = assTool.getProcessNameForProcessId(KvPair.Value, False)
                ' The name is split at its first space: the part before becomes the header's first
                ' cell, which focusOnMatch later reads back as the node data to find the process.
                Dim idStartIndex As Integer = processName.IndexOf(" ".ToCharArray)

                If Not String.IsNullOrEmpty(processName) Then
                    If Not ProcessList.Contains(processName) Then
                        ProcessList.Add(processName)
                        ' Each pipe-separated part fills one cell, e.g. the name "P1 Planning"
                        ' gives header cells "P1" and " Planning".
                        .AddItem(processName.Substring(0, idStartIndex) & "|" & processName.Substring(idStartIndex))
                        ' IsNode makes the row a tree header; focusOnMatch ignores such rows and
                        ' uses their data to decide what a child row means.
                        .Rows(.Rows.Count - 1).IsNode = True
                    End If
                Else
                    processName = "Unkown"
                End If
                ' Child row: location, node content and the node's Y coordinate; the third cell is
                ' what focusOnMatch scrolls to.
                .AddItem(matchLocation & "|" & node.Content & "|" & node.YCoordinate)

            Next

            ' Summary rows for other processes exist only after an all-processes search; each item
            ' already carries its three cells, with the process id last.
            If _otherprocessesflexgridlist.Count > 0 Then
                .AddItem(My.Resources.otherProcesses)
                .Rows(.Rows.Count - 1).IsNode = True
                For Each item In _otherprocessesflexgridlist
                    .AddItem(item)
                Next
            End If
            If _matchesUserDataDocList.Count > 0 Then
                ' The header's first cell "DocID" is the key focusOnMatch switches on; each
                ' child's third cell is the entry Id used to jump to that row.
                .AddItem("DocID|Document List")
                .Rows(.Rows.Count - 1).IsNode = True
                For Each item In _matchesUserDataDocList
                    .AddItem(item.DocId & "|" & item.Link & "|" & CStr(item.Id))
                Next
            End If
            If .Rows.Count > 0 Then
                Torrelio.QuestTool.MainWindowModule.FlexGridGui.formatFlexGridFindings()
            End If
            .Redraw = True
        End With
        ' Only the hit lists are emptied here while flexgridlist and highlightdictionary stay, so
        ' the highlight handed to the picture remains but countmatches and findMatchingNodes have
        ' nothing to work on until findallmatches runs again.
        _matchesPD_ProcessObjects.Clear()
        _matchesFixTexts.Clear()
        _matchesSpecTexts.Clear()
        _matchesCD_ProcessAttrObjects.Clear()
        _matchesUserDataDocList.Clear()
        _matchesRTFs.Clear()
        _otherprocessesflexgridlist.Clear()
    End Sub

    ''' <summary>
    ''' Updates the ComboBox listing previous matches
    ''' </summary>
    ''' <param name="match"></param>
    Private Sub updateSearchHistory(ByVal match As String)
        'updating the searchHistory
        If _searchHistory.Contains(match) Then
            ' Removing first moves a repeated term to the end: history a, b, c searched for a
            ' becomes b, c, a.
            _searchHistory.Remove(match)
        End If
        _searchHistory.Add(match)
        With MainWindow.SearchBox
            ' The combo box is refilled from the list each time so its item order always mirrors
            ' _searchHistory.
            .Items.Clear()
            For Each s In _searchHistory
                .Items.Add(s)
            Next
            ' Places the caret after the typed text so typing can continue.
            .SelectionStart = .Text.Length
        End With

    End Sub

    ''' <summary>
    ''' Empties all lists that might have results substance
    ''' </summary>
    Public Sub clearAllLists()
        _matchesPD_ProcessObjects.Clear()
        _matchesCD_ProcessAttrObjects.Clear()
        highlightdictionary.Clear()
        flexgridlist.Clear()
        _otherprocessesflexgridlist.Clear()
        _matchesSpecTexts.Clear()
        _matchesFixTexts.Clear()
        _matchesUserDataDocList.Clear()
        _matchesRTFs.Clear()
        ' Unlike buildFlexGridFindings this also clears highlightdictionary and flexgridlist, and
        ' it resets the label and the grid rows.
        MainWindow.SearchInfoLabel.Text = ""
        MainWindow.C1FlexGridFindings.Rows.RemoveRange(0, MainWindow.C1FlexGridFindings.Rows.Count)

        'emptying search highlight:
        MainWindowModule.PicBoxDrawing.match = ""
        ' A blank term and an empty node list turn off highlighting in the drawing code; the
        ' buffered fill-in image is not rebuilt here.
        MainWindowModule.PicBoxDrawing.SetHighlightDict(New List(Of Object))
    End Sub

#End Region


#Region "Matching"

    ''' <summary>
    ''' For the given processes (searchOptions), updates all lists. This is then used to obtain the list of layoutnodes
    ''' </summary>
    ''' <param name="match"></param>
    Private Sub findallmatches(match As String)
        ' Fresh lists are created before the empty check, so an empty term leaves every hit list
        ' empty and the later steps show no results.
        _matchesPD_ProcessObjects = New List(Of ProcessObjectInformation)()
        _matchesFixTexts = New List(Of String())()
        _matchesSpecTexts = New List(Of String())()
        _matchesCD_ProcessAttrObjects = New List(Of ProcessAttrObjectInformation)()
        _matchesUserDataDocList = New List(Of DocumentList.DocumentListEntry)()
        _matchesRTFs = New List(Of KeyValuePair(Of String, UserValue))()
        _otherprocessesflexgridlist = New List(Of String)()

        ' With VB string comparison Nothing also equals "", so a missing term is caught; only
        ' nonempty terms reach the history.
        If match = "" Or match Is Nothing Then Exit Sub
        updateSearchHistory(match)

        ' Lower-casing here and on each text gives a case-insensitive substring test: "Plan"
        ' matches "planning" and "PLANS".
        match = match.ToLower

        ' searchOptions holds the process ids whose process dimension texts and notes are
        ' searched; with neither radio button checked it stays empty and only capability, fix text
        ' and document list hits remain possible.
        Dim searchOptions As List(Of String) = New List(Of String)() 'searchfor=processids or userfields
        If MainWindow.RadioButtonThisProcess.Checked Then
            searchOptions.Add(assTool.CurrentProcess.ProcessId)
        ElseIf MainWindow.RadioButtonAllProcesses.Checked Then
            For Each kvPair In assTool.AllProcessesToAssess()
                ' Ids ending in .GQ are left out of an all-processes search.
                If Not kvPair.Value.EndsWith(".GQ") Then searchOptions.Add(kvPair.Value)
            Next
        End If

        ' Every text is read in the current assessment language, so hits depend on which language
        ' is active.
        Dim langId As String = AssessmentConfiguration.CurrentAssessmentLanguageId


        'find all processnames and find all objects, that include  -->  Add the objectinformation to list
        If MainWindow.CheckBoxPAM.Checked Then 'search checked in PAM
            For Each processid As String In searchOptions

                If processid.EndsWith(".GQ") Then
                    Dim normalProcessId As String = processid.TrimEnd(".GQ".ToCharArray)
                    Dim normalProcess As UserFieldDefinitions.UserField = assTool.Assessment.UserFields.UserFieldsList(normalProcessId)

                Else 'process is a normal Process
                    Dim process As StandardTextsProcessDimension.Process = assTool.Assessment.StandardTextsPD.Processes(processid)

                    '=====================================================================================
                    'Für jedes Processobject im Process
                    For Each _objentry In process.ProcessObjects
                        Dim processObject As ProcessObject = _objentry.Value
                        'Alle SpecificTexts im Processobject
                        For Each entry In processObject.SpecificTexts
                            Dim specificText As SpecificText = entry.Value
                            'if the text contains searchtext
                            If specificText.SpecificTextId <> "Has2beanswered" And specificText.SpecificTextId <> "PracticeWeighting" And specificText.SpecificTextId <> "GenericPracticeWeighting" Then
                                Dim specificTextVal As String = specificText.SpecificTextValue.Item(langId).ContentList.LangText
                                If specificTextVal.ToLower.Contains(match) Then
                                    ' then add to _matchesPD_ProcessObjects
                                    Dim procObjInfo As New ProcessObjectInformation()
                                    procObjInfo.ProcessObject = processObject
                                    ' Each hit keeps the process id, which countmatches later uses
                                    ' to count hits per process.
                                    procObjInfo.ProcessId = processid
                                    procObjInfo.SpecTextConst = specificText.SpecificTextId
                                    procObjInfo.Text = specificTextVal
                                    _matchesPD_ProcessObjects.Add(procObjInfo)

                                End If
                            End If
                        Next
                    Next

                    '=========================================================================================
                    For Each entry In process.SpecificTextsAnyPD
                        'Falls der Suchtext vorkommt: Dann   -->  Add the objectinformation to list
                        Dim specificText As SpecificText = entry.Value
                        Dim anyPdSpecTextVal As String = specificText.SpecificTextValue.Item(langId).ContentList.LangText
                        If anyPdSpecTextVal.ToLower.Contains(match) Then
                            ' then add to _matchesSpecTexts
                            Dim specTextInfo(3) As String
                            ' The array is {process id, text id, text}, the order
                            ' findMatchingNodes and countmatches index into.
                            specTextInfo = {process.ProcessId, specificText.SpecificTextId, anyPdSpecTextVal}
                            _matchesSpecTexts.Add(specTextInfo)
                        End If
                    Next
                    '==========================================================================================
                End If
            Next

            'String von SpecificTexts, die pro Aussage mehrmals vorkommen
            '=========================================================================================
            For Each _objEntry In assTool.Assessment.StandardTextsCD.ProcessAttributes
                Dim capDim_processattribute As StandardTextsCapabilityDimension.ProcessAttrib = _objEntry.Value
                'For Each ProcessAttributeObject in ProcessAttribute
                For Each entry In capDim_processattribute.ProcessAttribObjects
                    Dim processAttributeObject As ProcessAttribObject = entry.Value
                    For Each __entry In processAttributeObject.SpecificTexts
                        Dim specTextValue As SpecificText = __entry.Value
                        If specTextValue.SpecificTextId <> "Has2beanswered" And specTextValue.SpecificTextId <> "PracticeWeighting" And specTextValue.SpecificTextId <> "GenericPracticeWeighting" Then
                            Dim specTextVal As String = specTextValue.SpecificTextValue.Item(langId).ContentList.LangText
                            ''wenn Text match in ProcessAttributeObject
                            If specTextVal.ToLower.Contains(match) Then
                                ' add to _matches_CD... 
                                Dim processAttrObjectInfo As ProcessAttrObjectInformation
                                ' ProcessAttrObjectInformation is a structure, so the Dim above
                                ' already gives a usable value and Add stores a copy of it.
                                processAttrObjectInfo.ProcessAttrObject = processAttributeObject
                                processAttrObjectInfo.SpecTextConst = specTextValue.SpecificTextId
                                processAttrObjectInfo.Text = specTextVal
                                _matchesCD_ProcessAttrObjects.Add(processAttrObjectInfo)
                            End If
                        End If
                    Next
                Next
            Next


            '======================================================================================
            ' variabler Text --> Add to _matchesSpecTexts
            For Each _objEntry In assTool.Assessment.StandardTextsCD.ProcessAttributes
                Dim processAttrib As StandardTextsCapabilityDimension.ProcessAttrib = _objEntry.Value
                For Each __entry In processAttrib.SpecificTextsAnyCD
                    Dim specTextValue As SpecificText = __entry.Value
                    Dim specTextVal As String = specTextValue.SpecificTextValue.Item(langId).ContentList.LangText
                    If specTextVal.ToLower.Contains(match) Then
                        Dim specTextInfo(3) As String
                        specTextInfo = {processAttrib.ProcessAttribId, specTextValue.SpecificTextId, specTextVal}
                        _matchesSpecTexts.Add(specTextInfo)

                    End If
                Next
            Next

            '==============================================================================================
            'FixTexts
            For Each __entry1 In assTool.Assessment.FixTexts.FixTextsList
                Dim fixTxtVal As FixTexts02.FixText = __entry1.Value
                Dim fixTxtText As String = fixTxtVal.FixTextValue.Item(langId).ContentList.LangText
                If fixTxtText.ToLower.Contains(match) Then
                    'add to _matchesFixTexts
                    _matchesFixTexts.Add(New String() {fixTxtText, __entry1.Key.ToString})
                End If
            Next

        End If

        'DocumentList
        If Not assTool.Assessment.UserData.DocumentList Is Nothing AndAlso MainWindow.CheckBoxDocList.Checked Then
            'Find in DocumentList.Links
            For Each documentListEntry As DocumentList.DocumentListEntry In assTool.Assessment.UserData.DocumentList.DocumentListEntries

                If documentListEntry.DocId.ToLower.Contains(match) Or documentListEntry.Link.ToLower.Contains(match) Then
                    _matchesUserDataDocList.Add(documentListEntry)
                End If
            Next
        End If

        'Find in Processnotes - look for RTF box that match
        'check only for current process or all processes

        '======================================================================================
        If Not assTool.Assessment.UserData.UserDataListProcesses Is Nothing AndAlso MainWindow.CheckBoxNotes.Checked Then
            'for each process involved in search
            For Each process As String In searchOptions
                Dim specifyPDuserVals As AssessedProcessEntry = assTool.Assessment.UserData.UserDataListProcesses(process)

                'fiendet alle UserValues im Process, die Notes oder weaknesses sind

                For Each _entry In specifyPDuserVals.ProcessUserValues
                    Dim userVal As UserValue = _entry.Value
                    ' A user value counts as a note when its field id contains "note" or
                    ' "weakness" in any case, e.g. "ProcessNote1" or "WeaknessText".
                    If userVal.UserFieldId.ToLower.Contains("note") Or userVal.UserFieldId.ToLower.Contains("weakness") Then
                        If userVal.TextValue IsNot "" And userVal.TextValue IsNot Nothing Then
                            ' User values hold RTF, so a temporary RichTextBox converts it to
                            ' plain text; matching the raw RTF would hit control words instead of
                            ' the visible text.
                            Dim rtfbox As New RichTextBox()    'create a rtfbox, so that the rtf can be read
                            Try
                                rtfbox.Rtf = userVal.TextValue
                            Catch ex As Exception
                                Logger.log(Me).Error("could not parse rtf to text")
                            End Try
                            If rtfbox.Text.ToLower.Contains(match) Then
                                ' The process id is stored alongside the value so countmatches can
                                ' count note hits per process.
                                Dim kvPair As New KeyValuePair(Of String, UserValue)(process, userVal)  'new object to save the process and userValue

                                _matchesRTFs.Add(kvPair)                       'add KvPair to RTFMatches
                            End If
                            ' Disposed for each value so controls do not pile up during a long
                            ' note search.
                            rtfbox.Dispose()
                        End If
                    End If
                Next
            Next
        End If

    End Sub
    '======================================================================================

    ''' <summary>
    ''' If there are any results matching the given searchterm, then the row with this query is entered. FocusOn goes to the page on which the match is and synchronizes
    '''  - CurrentProcess
    '''  - FillinContent
    '''  - Document List
    '''  - Boilerplates
    '''  - ProcessList
    ''' </summary>
    Public Sub focusOnMatch()
        Dim flexgrid As C1.Win.C1FlexGrid.C1FlexGrid = MainWindow.C1FlexGridFindings
        With flexgrid
            If .Rows.Count > 0 Then
                ' The row under the grid's cursor is used; header rows do nothing, while for a
                ' child row the parent header's data decides whether it is a document entry,
                ' another process summary or a PAM or note hit.
                Dim row As C1.Win.C1FlexGrid.Row = .Rows(.Row)
                If Not row.IsNode Then

                    ' Column 2 holds a Y coordinate for PAM and note hits, an entry Id for
                    ' document rows and a process id for other-process rows, despite the variable
                    ' name.
                    Dim ycoord As String = row(2).ToString
                    ' Node.Data of a child row is the tree cell of its header row, e.g. "DocID",
                    ' the other-processes label or the text before the first space of a process
                    ' name.
                    Dim match As String = CStr(row.Node.Data)

                    'switch case for different cases
                    Select Case match
                        'Document List
                        Case "DocID"
                            ' The setting is a string, so the page choice depends on the exact
                            ' text "True".
                            If MainWindowModule.AssessmentTool.UserSettings.BoilerPlatesDocListExpanded = "True" Then
                                MainWindow.C1DockingTabPageboilerplates.Show()
                            Else
                                MainWindow.C1DockingTab1.SelectedIndex = 0
                            End If
                            ToolBoxDocListBoilerPlatesForC1DockingTab.goToRowFlexGridDocList(CInt(ycoord))
                        ' Only the text before any pipe in the resource is compared, as that is
                        ' what ended up in the header's first cell.
                        Case My.Resources.otherProcesses.Split("|"c)(0)
                            ' Selecting a row for the process already shown does nothing.
                            If Not assTool.CurrentProcess.ProcessId = ycoord Then
                                'change to other process in othr processes
                                assTool.LoadCurrentFillInProcess(ycoord)
                                ' The process is selected in both fill-in lists when found; only a
                                ' positive row index leads to a selection.
                                Dim index1 As Integer = MainWindow.FillinContent.FlexGridAllFillin.FindRow(ycoord, 1, 4, True, True, False)
                                Dim index2 As Integer = MainWindow.FillinContent.FlexGridCategoryFillin.FindRow(ycoord, 1, 4, True, True, False)
                                If index1 > 0 Then MainWindow.FillinContent.FlexGridAllFillin.Select(index1, 1)
                                If index2 > 0 Then MainWindow.FillinContent.FlexGridCategoryFillin.Select(index2, 1)

                                ' The search is rerun so highlights and the grid reflect the newly
                                ' loaded process; this rebuilds the very grid the user clicked in.
                                performSearch(MainWindow.SearchBox.Text, ycoord)
                                flexgrid.Refresh()
                            End If
                        Case Else 'Suche in PAM oder in Note
                            'if match in another process: change process first!
                            If Not assTool.getProcessNameForProcessId(assTool.CurrentProcess.ProcessId, False).Contains(match) Then
                                Dim processname As String = ""
                                For Each i In assTool.SortedProcesses
                                    If assTool.getProcessNameForProcessId(i.Value, False).Contains(match) Then processname = i.Value
                                Next
                                assTool.LoadCurrentFillInProcess(processname)
                            End If
                            ' Keeps the view inside the pane: e.g. pane height 2000, view height
                            ' 600 and Y 1700 give 2300 > 2000, so Y becomes the scrollbar maximum
                            ' minus 600; a negative result is then raised to 0.
                            If CInt(ycoord) + MainWindow.FillinContent.Height > MainWindow.FillinContent.PicInfoNotesPane.Height Then
                                ycoord = CStr(MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum - MainWindow.FillinContent.Height)
                            End If
                            If CInt(ycoord) < 0 Then ycoord = "0"
                            ' Moving the pane up by Y scrolls it; exceptions from these settings
                            ' are swallowed, so a failed scroll does not interrupt the user.
                            Try
                                MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = CInt(ycoord)
                                MainWindow.FillinContent.PicInfoNotesPane.Top = 0 - CInt(ycoord)
                                MainWindowModule.MainWindowGui.hiliteCurrentSlider(CInt(ycoord), MainWindow.FillinContent.PicInfoNotesPane)
                            Catch
                            End Try
                    End Select
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' takes the current match and processid. And finds from the layoutnodes, those nodes to diplay the results.
    ''' This is done, by only displaying all the layoutnodes, that have a new line in them. This can then be seen when the match is highlighted. There is a funtion, that checks if the match starts at this line.
    ''' </summary>
    ''' <param name="processid"></param>
    ''' <param name="match"></param>
    Private Sub highlightMatches(ByVal processid As String, ByVal match As String)
        ' Both collections are rebuilt from scratch each search; a blank term leaves them empty,
        ' which removes every highlight.
        highlightdictionary.Clear()
        flexgridlist.Clear()
        If Not (match = "" Or match Is Nothing) Then

            If MainWindow.RadioButtonThisProcess.Checked Then
                ' Only the current process's layout tree is walked, so node highlights always come
                ' from it; other processes get only summary counts.
                findMatchingNodes(processid, assTool.CurrentProcess.RootNode)
            ElseIf MainWindow.RadioButtonAllProcesses.Checked Then
                findMatchingNodes(processid, assTool.CurrentProcess.RootNode)
                ' Cleared again before the count loop so each other process adds at most one
                ' summary row.
                _otherprocessesflexgridlist.Clear()
                For Each pID As String In assTool.AllProcessesToAssess.Values
                    ' The searched process is skipped; every other process to assess is counted
                    ' via countmatches.
                    If Not pID = processid Then countmatches(pID)
                Next

            End If

        End If

        ' The drawing code takes a plain list of nodes, so the dictionary keys are copied into
        ' one.
        Dim highlightDictAsList As New List(Of Object)
        For Each kvPair As KeyValuePair(Of LayoutNode, String) In highlightdictionary
            highlightDictAsList.Add(kvPair.Key)
        Next
        MainWindowModule.PicBoxDrawing.match = match
        MainWindowModule.PicBoxDrawing.SetHighlightDict(highlightDictAsList)

        'Here a new bufferedimage of the process is created, highlighted and displayed in the picture box. 
        assTool.CurrentProcess.BufferedFillInImage = MainWindowModule.PicBoxDrawing.createBufferedImage(MainWindow.FillinContent.PicInfoNotesPane, assTool.CurrentProcess.RootNode, "fillin")
        GC.Collect()  'to reduce memoryuse
        ' Refresh makes the picture box show the image just rebuilt with the new highlight list.
        MainWindow.FillinContent.PicInfoNotesPane.Refresh()


        'Document List and Boilerplates page
        Dim searchhightldoclist As New List(Of Integer)
        ' Ids of matched document entries are passed to the document list page, which highlights
        ' them when redrawn.
        For Each entry In _matchesUserDataDocList
            'add to the doclist content in toolboxdocboilerplatesforc1dockingtab
            searchhightldoclist.Add(entry.Id)
        Next
        ToolBoxDocListBoilerPlates.SearchHighlightsDocList = searchhightldoclist
        ' Both branches call the same refresh, so the document list is redrawn whichever layout
        ' setting is active.
        If MainWindowModule.AssessmentTool.UserSettings.BoilerPlatesDocListExpanded = "True" Then
            ToolBoxDocListBoilerPlatesForC1DockingTab.updateDocumentList(False)
        Else
            ToolBoxDocListBoilerPlatesForC1DockingTab.updateDocumentList(False)
        End If
    End Sub

    ''' <summary>
    '''  go recursively through the layoutnode and check if the match continues on this node and add it to the highlightlist
    ''' </summary>
    ''' <param name="parentnode"></param>
    Private Sub findMatchingNodes(processid As String, parentnode As LayoutNode)
        ' Depth-first walk over the layout tree. The 100 cap is tested only on entry, so one
        ' node's children are all examined even if the count passes 100 meanwhile; deeper calls
        ' then return at once.
        If flexgridlist.Count < 100 Then  'don't show the search result if theres more than 99 ;)

            For i = 0 To parentnode.ChildNodes.Count - 1
                Dim child As LayoutNode = parentnode.ChildNodes(i)

                ' Nodes with zero width or height are not examined, but their children still are,
                ' because the recursive call below sits outside this test.
                If CInt(child.FormatWidth) > 0 And CInt(child.FormatHeight) > 0 Then    'nicht sichtbar, wenn die vorkommen
                    Select Case child.NodeType
                        Case "field"
                            Select Case child.FieldType
                                Case "prozessspezificText"

                                    '================================================================================
                                    'findets im _matchesPD_ProcessObjects
                                    Dim procObjInfo As List(Of ProcessObjectInformation) = _matchesPD_ProcessObjects.FindAll(Function(x) x.ProcessObject.ProcessObjectId = child.ObjectNumber And x.SpecTextConst = child.Content)
                                    If procObjInfo.Count > 0 Then
                                        highlightdictionary.Add(child, "")
                                        Dim matchPair As New KeyValuePair(Of LayoutNode, String)(child, processid)
                                        flexgridlist.Add(matchPair)
                                    End If
                                    '================================================================================
                                    '_matchesCD_ProcessObjects
                                    Dim procAttrObjInfo As List(Of ProcessAttrObjectInformation) = _matchesCD_ProcessAttrObjects.FindAll(Function(x) x.ProcessAttrObject.ProcessAttribObjectId = child.ObjectNumber And x.SpecTextConst = child.Content)
                                    If procAttrObjInfo.Count > 0 Then
                                        highlightdictionary.Add(child, "")
                                        Dim matchPair As New KeyValuePair(Of LayoutNode, String)(child, processid)
                                        flexgridlist.Add(matchPair)
                                    End If
                                    '================================================================================
                                    '_matchesSpecTexts
                                    'findets im _matchesSpecTexts  
                                    Dim matchingSpecText As List(Of String()) = _matchesSpecTexts.FindAll(Function(x) x(0) = child.ObjectNumber And x(1) = child.Content)
                                    If matchingSpecText.Count > 0 Then
                                        highlightdictionary.Add(child, "")
                                        Dim matchPair As New KeyValuePair(Of LayoutNode, String)(child, processid)
                                        flexgridlist.Add(matchPair)
                                    End If
                                Case "fixText"
                                    ' A fix text node matches when the stored fix text key
                                    ' equals the node's Content.
                                    Dim matchingFixTexts As List(Of String()) = _matchesFixTexts.FindAll(Function(x) x(1) = child.Content)
                                    If matchingFixTexts.Count > 0 Then
                                        highlightdictionary.Add(child, "")
                                        Dim matchPair As New KeyValuePair(Of LayoutNode, String)(child, processid)
                                        flexgridlist.Add(matchPair)
                                    End If
                                Case "UserField"    'RTF
                                    ' For user fields, Content is the user field id; only RTF
                                    ' fields are notes that can hold hits.
                                    Dim userfield As UserFieldDefinitions.UserField = assTool.Assessment.UserFields.UserFieldsList(child.Content)
                                    If Not userfield Is Nothing AndAlso userfield.Type = "RTF" Then

                                        'the userValue to look for in the list
                                        Dim userVal As UserInput.UserValue = Nothing

                                        Dim selectedNode As Control = Nothing
                                        ' User values are keyed as field id and object number
                                        ' joined by a semicolon, e.g. field "N1" and object "7"
                                        ' give "N1;7".
                                        Dim uvIDasstring As String = child.Content & ";" & child.ObjectNumber
                                        ' The value is read from the current process, which is the
                                        ' tree being walked.
                                        Dim assessedProcessEntry As UserInput.AssessedProcessEntry = assTool.Assessment.UserData.UserDataListProcesses.Item(assTool.CurrentProcess.ProcessId)
                                        If Not IsNothing(assessedProcessEntry) Then
                                            userVal = assessedProcessEntry.ProcessUserValues.Item(uvIDasstring)

                                            'look for the user val in List
                                            Dim indexOfval As Integer = _matchesRTFs.FindIndex(Function(x) x.Value Is userVal)

                                            If Not indexOfval = -1 Then
                                                Dim matchPair As New KeyValuePair(Of LayoutNode, String)(child, processid)
                                                ' Note hits go into the findings list only and are
                                                ' not added to highlightdictionary, so they get no
                                                ' highlight in the picture.
                                                flexgridlist.Add(matchPair)
                                            End If
                                        End If
                                    End If
                            End Select
                    End Select
                End If
                findMatchingNodes(processid, child)
            Next

        End If
    End Sub


    ''' <summary>
    ''' Resolves a node's text colour: "undefined" inherits from the parent, recursing upward, and
    ''' walking past the root returns Nothing, i.e. an empty Color; other values are parsed as HTML
    ''' colour strings such as "#FF0000" or names.
    ''' </summary>
    Private Function getNodeFGColor(node As LayoutNode) As Color
        If node Is Nothing Then
            Return Nothing
        End If
        Dim color As Color
        Select Case node.FormatFGColor
            Case "undefined"
                color = getNodeFGColor(node.ParentNode)
            Case Else
                color = System.Drawing.ColorTranslator.FromHtml(node.FormatFGColor)
        End Select
        Return color
    End Function

    ''' <summary>
    ''' count matches of the match in other processes
    ''' </summary>
    ''' <param name="processID"></param>
    Private Sub countmatches(processID As String)
        ' Builds one summary row for another process from the hit lists; processes with no PAM and
        ' no note hits add nothing.
        Dim p As String = assTool.getProcessNameForProcessId(processID, False)
        Dim match As String
        Dim PAM As String = " x PAM, "
        Dim Notes As String = " x " + My.Resources.notes
        Dim matches As Integer = 0
        Dim matchesUV As Integer = 0
        ' The short name is the text before the first space, plus the last two characters when the
        ' name contains "#": "X1 Alpha #3" gives "X1 #3".
        Dim pname As String = p.Split(" ".ToCharArray)(0)
        If p.Contains("#") = True Then pname = pname & " " & p.Substring(p.Length - 2)

        '=============================================================================================================================
        'add all matches in _matchesPD_ProcessObjects to matches
        matches = matches + _matchesPD_ProcessObjects.FindAll(Function(x) x.ProcessId = processID).Count
        ' CLmax of this process limits which capability hits count; without a stored value the
        ' user setting is used.
        Dim clstring As String = assTool.GetProcessUserValue("CLmax", processID)
        If String.IsNullOrEmpty(clstring) Then clstring = assTool.UserSettings.MaxAssessedCapabilityLevel
        Dim cl As Integer = 0
        'find cl in assTools
        For x As Integer = 0 To assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1
            ' cl is the number of sliders whose capability level is at most the limit, e.g.
            ' sliders at levels 0, 1, 2, 3 and a limit of 2 give cl = 3.
            If CInt(assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider(x).CapLevel) <= CInt(clstring) Then
                cl = cl + 1
            End If
        Next
        Try
            ' The two characters after ".PA" in an attribute object id are read as its number,
            ' e.g. "X.PA21.1" yields 21, counted only if 21 <= cl. An id that fails to parse
            ' aborts the whole capability count for this process, which then adds nothing.
            matches = matches + _matchesCD_ProcessAttrObjects.FindAll(Function(x) CInt(x.ProcessAttrObject.ProcessAttribObjectId.Substring(x.ProcessAttrObject.ProcessAttribObjectId.IndexOf(".PA") + 3, 2)) <= cl).Count
        Catch
            Logger.log(Me).Debug("error at converting integer to string in 'countmatches'")
        End Try

        ' Variable texts count only when their owner id equals this process id; entries owned by a
        ' process attribute carry an attribute id instead.
        matches = matches + _matchesSpecTexts.FindAll(Function(x) x(0) = processID).Count

        'USERVALUE MATCHES
        matchesUV = matchesUV + _matchesRTFs.FindAll(Function(x) x.Key = processID).Count

        ' Row cells: short name, a count text such as "4 x PAM, 1 x " followed by the notes
        ' resource, and the process id that focusOnMatch reads from column 2.
        match = pname & "|" & matches.ToString & PAM & matchesUV.ToString & Notes & "|" & processID
        If (matches = 0 And matchesUV = 0) Then Exit Sub
        _otherprocessesflexgridlist.Add(match)
    End Sub
#End Region

    ''' <summary>
    ''' One capability dimension hit: the attribute object, the text id and the matched text; unlike
    ''' process hits it carries no process id.
    ''' </summary>
    Private Structure ProcessAttrObjectInformation
        Public ProcessAttrObject As ProcessAttribObject
        Public SpecTextConst As String
        Public Text As String
    End Structure

    ''' <summary>
    ''' One process dimension hit: the process object, the specific text id, the matched text and
    ''' the id of the process it was found in.
    ''' </summary>
    Private Structure ProcessObjectInformation
        Public ProcessObject As ProcessObject
        Public ProcessId As String
        Public SpecTextConst As String
        Public Text As String
    End Structure

End Class
End Namespace
