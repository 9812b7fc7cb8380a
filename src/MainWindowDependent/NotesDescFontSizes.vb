' Maps step codes for the description and notes font sizes to point sizes and RTF size control
' words, applies them to the tool's design and user settings, and reloads the visible fill-in or
' preview process. Descriptions use codes "-2" to "+2" and notes use "-1" to "+3";
' getFontSizeForDescription and getFontSizeForNotes turn a code into points, and
' getFontSizeIdentifierByCurrentValue goes the other way, from the current point size to a
' neighbouring code. initializeFontSizes restores the stored codes, and changeFontSizeByButton
' handles the ribbon's bigger and smaller buttons. Both paths end in changeDescriptionsFontSize or
' changeUserFieldsFontSize, which store the code and write the size into the shared DesignSettings
' that the reverse lookup later reads back. The notes path also rewrites the RTF held in the
' assessment's user values, so saved notes take the new size.
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Logging

Namespace MainWindowDependent

Public Class NotesDescFontSizes

    ''' <summary>
    ''' Source of the settings, the current assessment and the process loaders; both change methods
    ''' do nothing beyond computing a size when it is Nothing.
    ''' </summary>
    Private assTool As IQuestToolOperator

    ''' <summary>
    ''' Notes code to RTF font-size control word. RTF sizes are in half-points, so each entry equals
    ''' the notes point size from getFontSizeForNotes: "+2" gives 8 + 3 = 11 points, and "\fs22" is
    ''' 11 points.
    ''' </summary>
    Private NDFSuserFieldsRTFWrapper As New SortedList(Of String, String)
    ''' <summary>
    ''' Ribbon menu item name to description code; initializeFontSizes also accepts these names as
    ''' stored settings.
    ''' </summary>
    Private pDescMenuItemNamesWrapper As New SortedList(Of String, String)
    Private pNotesMenuItemNamesWrapper As New SortedList(Of String, String)

    ''' <summary>
    ''' Base point size for descriptions, which every description code is an offset from;
    ''' initializeFontSizes replaces this default with the content font size from ColorManager.
    ''' </summary>
    Private NDFSInitialFillInFontSize As Single = 11
    ''' <summary>
    ''' Base point size for notes; initializeFontSizes sets it back to 8 each time it runs.
    ''' </summary>
    Private NDFSInitialUserFieldFontSize As Integer = 8

    ''' <summary>
    ''' Chooses which pane getFontSizeIdentifierByCurrentValue looks at.
    ''' </summary>
    Public Enum FontSizeSelector
        Descriptions
        Notes
    End Enum

    ''' <summary>
    ''' Step relative to the current size: one smaller, the same, or one bigger.
    ''' </summary>
    Public Enum FontSizeIdentifier
        Smaller
        Current
        Bigger
    End Enum

    ''' <summary>
    ''' Returns the list itself, not a copy, so a caller that changes it changes the lookups used by
    ''' replaceAllUserFieldsFontSize.
    ''' </summary>
    Public ReadOnly Property UserFieldsRTFWrapper() As SortedList(Of String, String)
        Get
            Return NDFSuserFieldsRTFWrapper
        End Get
    End Property

    Public ReadOnly Property DescMenuItemNamesWrapper() As SortedList(Of String, String)
        Get
            Return pDescMenuItemNamesWrapper
        End Get
    End Property

    Public ReadOnly Property NotesMenuItemNamesWrapper() As SortedList(Of String, String)
        Get
            Return pNotesMenuItemNamesWrapper
        End Get
    End Property

    Public Property InitialFillInFontSize() As Single
        Get
            Return NDFSInitialFillInFontSize
        End Get
        Set(ByVal value As Single)
            NDFSInitialFillInFontSize = value
        End Set
    End Property
    Public Property InitialUserFieldFontSize() As Integer
        Get
            Return NDFSInitialUserFieldFontSize
        End Get
        Set(ByVal value As Integer)
            NDFSInitialUserFieldFontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the operator and fills the three lookup tables, so codes and menu names can be
    ''' resolved as soon as the object exists.
    ''' </summary>
    Sub New(ByRef assTool As IQuestToolOperator)

        Me.assTool = assTool

        initializeUserFieldsRTFWrapper()
        initializeMenuItemNamesWrapper()
    End Sub

    ''' <summary>
    ''' Clear comes first because SortedList.Add throws on a duplicate key, so a second fill would
    ''' fail without it. Codes outside "-1" to "+3" have no entry.
    ''' </summary>
    Private Sub initializeUserFieldsRTFWrapper()
        UserFieldsRTFWrapper.Clear()
        UserFieldsRTFWrapper.Add("+3", "\fs26")
        UserFieldsRTFWrapper.Add("+2", "\fs22")
        UserFieldsRTFWrapper.Add("+1", "\fs18")
        UserFieldsRTFWrapper.Add("0", "\fs16")
        UserFieldsRTFWrapper.Add("-1", "\fs14")

    End Sub

    ''' <summary>
    ''' Description and notes tables hold different code ranges: "-2" to "+2" and "-1" to "+3".
    ''' </summary>
    Private Sub initializeMenuItemNamesWrapper()
        DescMenuItemNamesWrapper.Clear()
        NotesMenuItemNamesWrapper.Clear()

        NotesMenuItemNamesWrapper.Add("NotesVerySmallToolStripMenuItem", "-1")
        NotesMenuItemNamesWrapper.Add("NotesSmallToolStripMenuItem", "0")
        NotesMenuItemNamesWrapper.Add("NotesNormalToolStripMenuItem", "+1")
        NotesMenuItemNamesWrapper.Add("NotesLargeToolStripMenuItem", "+2")
        NotesMenuItemNamesWrapper.Add("NotesExtraLargeToolStripMenuItem", "+3")

        DescMenuItemNamesWrapper.Add("DescVerySmallToolStripMenuItem", "-2")
        DescMenuItemNamesWrapper.Add("DescSmallToolStripMenuItem", "-1")
        DescMenuItemNamesWrapper.Add("DescNormalToolStripMenuItem", "0")
        DescMenuItemNamesWrapper.Add("DescLargeToolStripMenuItem", "+1")
        DescMenuItemNamesWrapper.Add("DescExtraLargeToolStripMenuItem", "+2")


    End Sub

    ''' <summary>
    ''' Finds the code of the current size by exact comparison of the Single setting with each
    ''' base-plus-offset value, then picks the code for the requested step. Example: base 11 and
    ''' current 12 match "+1", so Bigger gives "+2" and Smaller gives "0". An empty string comes
    ''' back when the step would leave the range or when the current size matches no offset.
    ''' </summary>
    Public Function getFontSizeIdentifierByCurrentValue(ByVal fontSizeType As FontSizeSelector, ByVal whichOne As FontSizeIdentifier) As String

        Select Case fontSizeType

            Case FontSizeSelector.Descriptions
                Dim sizeIdentifier As String = ""
                Dim initialFontSize As Single = InitialFillInFontSize
                Dim currentFontSize As Single = assTool.ToolSettings.DesignSettings.FillInPaneFontSize
                ' The offsets +3, +1, 0, -1, -3 mirror getFontSizeForDescription, so a size set
                ' through a code is always found again here.
                Select Case currentFontSize
                    Case initialFontSize + 3
                        Select Case whichOne
                            Case FontSizeIdentifier.Smaller
                                sizeIdentifier = "+1"
                            Case FontSizeIdentifier.Current
                                sizeIdentifier = "+2"
                            Case FontSizeIdentifier.Bigger
                                ' Already at the largest description size, so no bigger code
                                ' exists.
                                sizeIdentifier = ""
                        End Select
                    Case initialFontSize + 1
                        Select Case whichOne
                            Case FontSizeIdentifier.Smaller
                                sizeIdentifier = "0"
                            Case FontSizeIdentifier.Current
                                sizeIdentifier = "+1"
                            Case FontSizeIdentifier.Bigger
                                sizeIdentifier = "+2"
                        End Select
                    Case initialFontSize
                        Select Case whichOne
                            Case FontSizeIdentifier.Smaller
                                sizeIdentifier = "-1"
                            Case FontSizeIdentifier.Current
                                sizeIdentifier = "0"
                            Case FontSizeIdentifier.Bigger
                                sizeIdentifier = "+1"
                        End Select
                    Case initialFontSize - 1
                        Select Case whichOne
                            Case FontSizeIdentifier.Smaller
                                sizeIdentifier = "-2"
                            Case FontSizeIdentifier.Current
                                sizeIdentifier = "-1"
                            Case FontSizeIdentifier.Bigger
                                sizeIdentifier = "0"
                        End Select
                    Case initialFontSize - 3
                        Select Case whichOne
                            Case FontSizeIdentifier.Smaller
                                ' Already at the smallest description size, so no smaller code
                                ' exists.
                                sizeIdentifier = ""
                            Case FontSizeIdentifier.Current
                                sizeIdentifier = "-2"
                            Case FontSizeIdentifier.Bigger
                                sizeIdentifier = "-1"
                        End Select
                End Select
                Return sizeIdentifier
            Case FontSizeSelector.Notes
                Dim sizeIdentifier As String = ""
                Dim initialNotesFontSize As Single = InitialUserFieldFontSize
                Dim currentUserFieldFontSize As Single = assTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize
                ' Offsets +5, +3, +1, 0, -1 mirror getFontSizeForNotes.
                Select Case currentUserFieldFontSize
                    Case initialNotesFontSize + 5
                        Select Case whichOne
                            Case FontSizeIdentifier.Smaller
                                sizeIdentifier = "+2"
                            Case FontSizeIdentifier.Current
                                sizeIdentifier = "+3"
                            Case FontSizeIdentifier.Bigger
                                sizeIdentifier = ""
                        End Select
                    Case initialNotesFontSize + 3
                        Select Case whichOne
                            Case FontSizeIdentifier.Smaller
                                sizeIdentifier = "+1"
                            Case FontSizeIdentifier.Current
                                sizeIdentifier = "+2"
                            Case FontSizeIdentifier.Bigger
                                sizeIdentifier = "+3"
                        End Select
                    Case initialNotesFontSize + 1
                        Select Case whichOne
                            Case FontSizeIdentifier.Smaller
                                sizeIdentifier = "0"
                            Case FontSizeIdentifier.Current
                                sizeIdentifier = "+1"
                            Case FontSizeIdentifier.Bigger
                                sizeIdentifier = "+2"
                        End Select
                    Case initialNotesFontSize
                        Select Case whichOne
                            Case FontSizeIdentifier.Smaller
                                sizeIdentifier = "-1"
                            Case FontSizeIdentifier.Current
                                sizeIdentifier = "0"
                            Case FontSizeIdentifier.Bigger
                                sizeIdentifier = "+1"
                        End Select
                    Case initialNotesFontSize - 1
                        Select Case whichOne
                            Case FontSizeIdentifier.Smaller
                                ' -1 is the smallest notes code, so no smaller one exists.
                                sizeIdentifier = ""
                            Case FontSizeIdentifier.Current
                                sizeIdentifier = "-1"
                            Case FontSizeIdentifier.Bigger
                                sizeIdentifier = "0"
                        End Select

                End Select
                Return sizeIdentifier

        End Select
        ' Reached only for a selector value outside the enum.
        Return ""
    End Function

    ''' <summary>
    ''' Resets the notes base to 8 and applies the stored codes. reload is passed through to decide
    ''' whether the visible process is loaded again.
    ''' </summary>
    Public Sub initializeFontSizes(ByVal reload As Boolean)

        'set initial size User Fields:
        InitialFillInFontSize = ColorManager.Instance().FontContent.FontSize
        InitialUserFieldFontSize = 8

        assTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize = InitialUserFieldFontSize

        Dim descCode = "0"
        ' The stored setting may hold a menu item name or a code: a name is turned into its code,
        ' a known code is kept, and anything else falls back to "0".
        If DescMenuItemNamesWrapper.Keys.Contains(assTool.UserSettings.DescriptionFontSize) Then
            descCode = DescMenuItemNamesWrapper.Item(assTool.UserSettings.DescriptionFontSize)
        ElseIf DescMenuItemNamesWrapper.Values.Contains(assTool.UserSettings.DescriptionFontSize) Then
            descCode = assTool.UserSettings.DescriptionFontSize
        End If

        Dim notesCode = "0"
        If NotesMenuItemNamesWrapper.Keys.Contains(assTool.UserSettings.NotesFontSize) Then
            notesCode = NotesMenuItemNamesWrapper.Item(assTool.UserSettings.NotesFontSize)
        ElseIf NotesMenuItemNamesWrapper.Values.Contains(assTool.UserSettings.NotesFontSize) Then
            notesCode = assTool.UserSettings.NotesFontSize
        End If

        ' Both calls write the resolved codes back to the user settings, so a stored menu name is
        ' replaced by its code.
        changeDescriptionsFontSize(descCode, reload)
        changeUserFieldsFontSize(notesCode, reload)

    End Sub

    ''' <summary>
    ''' Code to points for descriptions. Example: base 11 with "-2" gives 8. An unknown code keeps
    ''' the base size.
    ''' </summary>
    Public Function getFontSizeForDescription(ByVal descFontSize As String) As Single
        Dim result As Single = InitialFillInFontSize
        Select Case descFontSize
            Case "+2"
                result = InitialFillInFontSize + 3
            Case "+1"
                result = InitialFillInFontSize + 1
            Case "0"
                result = InitialFillInFontSize
            Case "-1"
                result = InitialFillInFontSize - 1
            Case "-2"
                result = InitialFillInFontSize - 3
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Code to points for notes. Example: base 8 with "+3" gives 13. An unknown code keeps the base
    ''' size.
    ''' </summary>
    Public Function getFontSizeForNotes(ByVal notesFontSize As String) As Integer
        Dim result As Integer = InitialUserFieldFontSize
        Select Case notesFontSize
            Case "+3"
                result = InitialUserFieldFontSize + 5
            Case "+2"
                result = InitialUserFieldFontSize + 3
            Case "+1"
                result = InitialUserFieldFontSize + 1
            Case "0"
                result = InitialUserFieldFontSize
            Case "-1"
                result = InitialUserFieldFontSize - 1

        End Select
        Return result
    End Function

    ''' <summary>
    ''' Applies a description code: sets the pane size, stores the code in the user settings and
    ''' through ChangedUserSetting, then reloads only when an assessment is open and reload is True.
    ''' </summary>
    Public Sub changeDescriptionsFontSize(ByVal descFontSize As String, ByVal reload As Boolean)
        Dim fontsize As Single = getFontSizeForDescription(descFontSize)
        If Not IsNothing(assTool) Then
            assTool.ToolSettings.DesignSettings.FillInPaneFontSize = fontsize

            assTool.UserSettings.DescriptionFontSize = descFontSize
            MainWindowModule.ChangedUserSetting(RegistryName.KeyDescriptionFontSize, descFontSize)
            If Not IsNothing(assTool.Assessment) And reload = True Then
                ' On the Step 2 tab the current fill-in process is reloaded; on any other tab the
                ' preview process is. Ids ending in ".GQ" go through the GQ loaders.
                If My.Forms.MainWindow.ribbonMain.SelectedTab.Name = My.Forms.MainWindow.ribbonTabStep2.Name Then
                    If (Not assTool.CurrentProcess.ProcessId.EndsWith(".GQ")) Then
                        assTool.LoadCurrentFillInProcess(assTool.CurrentProcess.ProcessId)
                    Else
                        assTool.LoadCurrentFillGQ(assTool.CurrentProcess.ProcessId)
                    End If
                Else
                    If (Not assTool.CurrentPreviewProcess.ProcessId.EndsWith(".GQ")) Then
                        assTool.LoadCurrentPreviewProcess(assTool.CurrentPreviewProcess.ProcessId)
                    Else
                        assTool.LoadCurrentPreviewGQ(assTool.CurrentPreviewProcess.ProcessId)
                    End If
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Applies a notes code. Unlike the description path, it also rewrites the RTF sizes of all
    ''' stored user values whenever an assessment exists, even when reload is False.
    ''' </summary>
    Public Sub changeUserFieldsFontSize(ByVal notesFontSize As String, ByVal reload As Boolean)

        Dim fontsize As Integer = getFontSizeForNotes(notesFontSize)
        If Not IsNothing(assTool) Then
            assTool.UserSettings.NotesFontSize = notesFontSize
            MainWindowModule.ChangedUserSetting(RegistryName.KeyNotesFontSize, notesFontSize)
            assTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize = fontsize
            If Not IsNothing(assTool.Assessment) Then
                Logger.log(Me).Debug("existing assessment")
                ' Slider highlighting is switched off while focus moves across both notes panes
                ' and switched on again afterwards.
                MainWindowModule.FillInGui.HighliteCurrentSlider = False
                My.Forms.MainWindow.FillinContent.PicInfoNotesPane.Focus()
                My.Forms.MainWindow.FillinContent.PicInfoNotesPaneSecond.Focus()
                MainWindowModule.FillInGui.HighliteCurrentSlider = True
                ' Lets queued window messages run before the stored values are rewritten.
                Application.DoEvents()
                ' Throws if the code has no entry in UserFieldsRTFWrapper, so the code must be in
                ' "-1" to "+3".
                replaceAllUserFieldsFontSize(notesFontSize, assTool.Assessment)
                If reload = True Then
                    ' Compares the tab objects, where the description path compares tab names.
                    If My.Forms.MainWindow.ribbonMain.SelectedTab.Equals(My.Forms.MainWindow.ribbonTabStep2) Then
                        If (Not assTool.CurrentProcess.ProcessId.EndsWith(".GQ")) Then
                            assTool.LoadCurrentFillInProcess(assTool.CurrentProcess.ProcessId)
                        Else
                            assTool.LoadCurrentFillGQ(assTool.CurrentProcess.ProcessId)
                        End If
                    Else
                        If (Not assTool.CurrentPreviewProcess.ProcessId.EndsWith(".GQ")) Then
                            assTool.LoadCurrentPreviewProcess(assTool.CurrentPreviewProcess.ProcessId)
                            ' Off Step 2, the preview and the current fill-in process are both
                            ' reloaded.
                            assTool.LoadCurrentFillInProcess(assTool.CurrentProcess.ProcessId)
                        Else
                            assTool.LoadCurrentPreviewGQ(assTool.CurrentPreviewProcess.ProcessId)
                            assTool.LoadCurrentFillGQ(assTool.CurrentProcess.ProcessId)
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Clears the search lists, then moves the matching pane one step. An empty code means the size
    ''' is at the end of its range or not found, so nothing changes. Buttons with other names only
    ''' log and return.
    ''' </summary>
    Public Sub changeFontSizeByButton(ByVal btn As C1.Win.C1Ribbon.RibbonButton)
        MainWindowModule.SearchGui.clearAllLists()


        Dim isCurrentUserFieldFontSizeSelected As Boolean = False ' start value
        Select Case btn.Name
            Case My.Forms.MainWindow.ribbonButtonFillinDescFontBigger.Name
                Dim d As String = getFontSizeIdentifierByCurrentValue(FontSizeSelector.Descriptions, FontSizeIdentifier.Bigger)
                If Not String.IsNullOrEmpty(d) Then changeDescriptionsFontSize(d, True)

            Case My.Forms.MainWindow.ribbonButtonFillinDescFontSmaller.Name
                Dim d As String = getFontSizeIdentifierByCurrentValue(FontSizeSelector.Descriptions, FontSizeIdentifier.Smaller)
                If Not String.IsNullOrEmpty(d) Then changeDescriptionsFontSize(d, True)

            Case My.Forms.MainWindow.ribbonButtonFillinNotesFontBigger.Name
                Dim d As String = getFontSizeIdentifierByCurrentValue(FontSizeSelector.Notes, FontSizeIdentifier.Bigger)
                If Not String.IsNullOrEmpty(d) Then changeUserFieldsFontSize(d, True)

            Case My.Forms.MainWindow.ribbonButtonFillinNotesFontSmaller.Name
                Dim d As String = getFontSizeIdentifierByCurrentValue(FontSizeSelector.Notes, FontSizeIdentifier.Smaller)
                If Not String.IsNullOrEmpty(d) Then changeUserFieldsFontSize(d, True)

            Case Else
                Logger.log(Me).Debug("Exitus changeFontSizeByButton")

                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Rewrites every RTF user value in place, first in each process's user values and then in the
    ''' first GQ value list, so stored notes carry the new size and the current user text font.
    ''' </summary>
    Public Sub replaceAllUserFieldsFontSize(ByVal notesFontSize As String, ByRef quest As CurrentQuestAssessment)
        Dim dStart As Date = Now
        Dim u As UserValue

        ' Only text that starts with "{\rtf" is changed; plain text and empty values are left as
        ' they are.
        For Each p As AssessedProcessEntry In quest.UserData.UserDataListProcesses.Values
            For Each u In p.ProcessUserValues.Values
                If Not String.IsNullOrEmpty(u.TextValue) Then
                    If u.TextValue.StartsWith("{\rtf") Then
                        Dim rtfIsOutput As Boolean = False
                        ' Matches a backslash, "fs" and one or two digits, so every size control
                        ' word in the text is replaced by the one for notesFontSize, whatever its
                        ' old size.
                        Dim expressionFontSize As String = "\\fs[0-9]{1,2}"
                        Dim textToReplaceWithOnlyNumberCodes As String = u.TextValue
                        Dim textToInsert As String = UserFieldsRTFWrapper.Item(notesFontSize) & ""
                        If System.Text.RegularExpressions.Regex.IsMatch(textToReplaceWithOnlyNumberCodes, expressionFontSize) Then
                            textToReplaceWithOnlyNumberCodes = System.Text.RegularExpressions.Regex.Replace(textToReplaceWithOnlyNumberCodes, expressionFontSize, textToInsert)
                        End If
                        u.TextValue = textToReplaceWithOnlyNumberCodes
                        ' The dot does not match a newline, and the pattern is greedy, so each
                        ' match runs from "\fcharset0" to the last semicolon on that line. All of
                        ' it becomes the user text font name and a semicolon.
                        Dim expressionFontType As String = "\\fcharset0.*;"
                        Dim textToReplaceWithOnlyStringCodes As String = u.TextValue
                        Dim codeFontString As String = "\fcharset0 " & ColorManager.Instance().FontUserText.FontName & ";"
                        If System.Text.RegularExpressions.Regex.IsMatch(textToReplaceWithOnlyStringCodes, expressionFontType) Then
                            textToReplaceWithOnlyStringCodes = System.Text.RegularExpressions.Regex.Replace(textToReplaceWithOnlyStringCodes, expressionFontType, codeFontString)
                        End If
                        u.TextValue = textToReplaceWithOnlyStringCodes


                    End If
                End If

            Next


        Next

        ' Only entry 0 of GQuserValues is visited.
        Dim gqValuesTemp As GQuserValues = DirectCast(quest.UserData.UserDataListGQ.GQuserValues(0), GQuserValues)
        Dim tempEntry As UserValueListEntry
        Dim tempUserValue As UserValue
        For i = 0 To gqValuesTemp.UserValueListEntry.Count - 1
            tempEntry = DirectCast(gqValuesTemp.UserValueListEntry(i), UserValueListEntry)
            tempUserValue = tempEntry.Value
            If Not String.IsNullOrEmpty(tempUserValue.TextValue) Then
                If tempUserValue.TextValue.StartsWith("{\rtf") Then
                    Dim rtfIsOutput As Boolean = False
                    ' Unlike the process loop, this pattern requires a space after the digits, so
                    ' only size words followed by a space are replaced. The replacement appends a
                    ' space to keep the text that follows separated.
                    Dim expressionFontSize As String = "\\fs[0-9]{1,2} "
                    Dim textToReplaceWithOnlyNumberCodes As String = tempUserValue.TextValue
                    Dim textToInsert As String = UserFieldsRTFWrapper.Item(notesFontSize) & " "
                    If System.Text.RegularExpressions.Regex.IsMatch(textToReplaceWithOnlyNumberCodes, expressionFontSize) Then
                        textToReplaceWithOnlyNumberCodes = System.Text.RegularExpressions.Regex.Replace(textToReplaceWithOnlyNumberCodes, expressionFontSize, textToInsert)
                    End If
                    tempUserValue.TextValue = textToReplaceWithOnlyNumberCodes
                    Dim expressionFontType As String = "\\fcharset0.*;"
                    Dim textToReplaceWithOnlyStringCodes As String = tempUserValue.TextValue
                    Dim codeFontString As String = "\fcharset0 " & ColorManager.Instance().FontUserText.FontName & ";"
                    If System.Text.RegularExpressions.Regex.IsMatch(textToReplaceWithOnlyStringCodes, expressionFontType) Then
                        textToReplaceWithOnlyStringCodes = System.Text.RegularExpressions.Regex.Replace(textToReplaceWithOnlyStringCodes, expressionFontType, codeFontString)
                    End If
                    tempUserValue.TextValue = textToReplaceWithOnlyStringCodes

                End If
            End If
        Next

        ' dStart was taken before both loops, so the time reported covers the whole rewrite.
        printTime("Font Size changing in UserValues lasted", dStart)
    End Sub

End Class
End Namespace
