' Loads the selected process into the fill-in pane and builds the cached drawings shown on the
' second screen. LoadCurrentFillInProcessHelper disposes the previous QTOCurrentProcess and resets
' slider state. It then parses the process name and purpose layouts into node trees, sizes the
' picture boxes to the measured text and restores checkbox flags and slider positions from the
' stored user values. loadCurrentSecondScreenProcess reads QTOCurrentProcess, which the helper
' must have set. From it, the second-screen method builds three layout strings: the full one, the
' process part only and the capability attributes only. Each is parsed, measured on a throwaway
' bitmap and rendered into a buffered image.
Imports System.Xml
Imports System.Text
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.UserControls
Imports Torrelio.QuestTool.Pagination
Imports Torrelio.QuestTool.Spx
Imports Torrelio.QuestTool.Reporting.Doc
Imports Torrelio.QuestTool.Reporting.Word
Imports Microsoft.Office.Interop
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports Torrelio.QuestTool.Reporting.PowerPoint
Imports Torrelio.QuestTool.QuestToolEnumUtilities

Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Object

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator


#Region " ++++++++++++++++++++++++++++++++ G L O B A L    V A R I A B L E S +++++++++++++++++++++++++++++++++ "

#End Region ' global variables

    ''' <summary>
    ''' Rebuilds the fill-in pane for processId. If the id is not in StandardTextsPD.Processes, the
    ''' method calls itself with the first key that the collection enumerates. If that collection is
    ''' empty, nothing is loaded.
    ''' </summary>
    Private Sub LoadCurrentFillInProcessHelper(ByVal processId As String)

        ' The matching SetMouseNormal is at the end of the found branch; in the fallback branch
        ' the recursive call restores the cursor.
        SetMouseWaiting()

        ' The old process object is released before a new one is built, so nothing below can read
        ' stale nodes from it.
        If (QTOCurrentProcess IsNot Nothing) Then

            QTOCurrentProcess.Dispose()
            QTOCurrentProcess = Nothing

        End If

        ' A missing id yields Nothing and sends control to the fallback branch at the end of the
        ' method.
        Dim currentProcess As StandardTextsProcessDimension.Process = QTOAssessment.StandardTextsPD.Processes(processId)

        If (currentProcess IsNot Nothing) Then

            Dim capabilityLevel As String
            Dim slider As GlobalSettings.Slider
            ' Only the first slider in the global settings is touched here; its control is shown
            ' with a border when its id is set.
            slider = QTOAssessment.GlobalAssessmentSettings.Sliders.Slider(0)
            If (Not String.IsNullOrEmpty(slider.SliderId)) Then
                Dim sCtrl As SliderControl
                ' The slider control is found by name among the pnlFillin controls, so the control
                ' name must equal SliderId.
                sCtrl = CType(MainWindow.FillinContent.pnlFillin.Controls(slider.SliderId), SliderControl)
                sCtrl.showBorder
            End If

            ' Both notes panes stay hidden while the pane is rebuilt. They are shown again near
            ' the end according to CurrentFillInProcessToDisplayIsVisible.
            MainWindow.FillinContent.PicInfoNotesPane.Visible = False
            MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = False
            MainWindow.FillinContent.PicFillIn.Refresh()

            ' The three flag checkboxes start visible. The purpose-field height chosen further
            ' down reads their visibility after setFillInWindowSettings has run.
            MainWindow.FillinContent.CheckBoxNotApplicable.Visible = True
            MainWindow.FillinContent.CheckBoxNotClear.Visible = True
            MainWindow.FillinContent.CheckBoxNotRateable.Visible = True

            FillInGui.setFillInWindowSettings()

            ' Every known slider key is kept, but its value is set to STR_ResetValue. The values
            ' stored for this process are applied later through SetSliderValue.
            Dim SliderPositionsTemp As New Hashtable
            For Each item As DictionaryEntry In AssessmentConfiguration.SliderPositions
                SliderPositionsTemp.Add(item.Key, STR_ResetValue)
            Next

            AssessmentConfiguration.SliderPositions = SliderPositionsTemp

            ' The notes images are moved back to the top and their scrollbars to their minimum, so
            ' a new process never opens scrolled.
            MainWindow.FillinContent.PicInfoNotesPane.Top = 0
            MainWindow.FillinContent.PicInfoNotesPaneSecond.Top = 0
            MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = MainWindow.FillinContent.ScrollbarInfoNotesPane.Minimum
            MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value = MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Minimum

            Dim NewLoadCurrentProcess As New Torrelio.QuestTool.GuiParsing.CurrentFillInProcess()

            ' The process number is stored in the shared configuration before any layout is built,
            ' so code that runs later can read it.
            AssessmentConfiguration.CurrentProcessNumber = GetProcessNumberFromProcessId(currentProcess.ProcessId)

            ''---- find value of Capability level, it not found use student qlevel ---  
            capabilityLevel = GetProcessUserValue("CLmax", currentProcess.ProcessId)

            ' An empty CLmax user value falls back to the user setting; for example "" becomes
            ' MaxAssessedCapabilityLevel. The value must convert to Integer for hideUnusedSliders,
            ' or CType throws.
            If String.IsNullOrEmpty(capabilityLevel) Then
                capabilityLevel = QTOUserSettings.MaxAssessedCapabilityLevel
            End If

            ''---- pass capability level to AssessmentConfiguration and userInterface 
            FillInGui.hideUnusedSliders(CType(capabilityLevel, Integer))
            FillInGui.setOptionalSliderText(currentProcess.ProcessId)

            ' Area strings are gathered first from the process-dimension layout and then from the
            ' capability-dimension layout. Each call returns the object, which is assigned back.
            NewLoadCurrentProcess.ProcessId = currentProcess.ProcessId
            NewLoadCurrentProcess = addAreaStringToCurrentProcess(NewLoadCurrentProcess, QTOAssessment.LayoutDefinitionPD)
            NewLoadCurrentProcess = addAreaStringToCurrentProcess(NewLoadCurrentProcess, QTOAssessment.LayoutDefinitionCD)

            ' From here QTOCurrentProcess and NewLoadCurrentProcess refer to the same object, so
            ' the code below uses the two names interchangeably.
            QTOCurrentProcess = NewLoadCurrentProcess
            QTOCurrentProcess.LoadedCapabilityLevel = capabilityLevel

            ' One parser instance serves the name, the purpose and createFillInPaneImage further
            ' down.
            Dim htmlParser As New Torrelio.QuestTool.GuiParsing.QuestToolHtmlParser(Me)
            Dim sLayoutString As String
            Dim image As Image

            ' The Main part of the "ProcessName.PD" area is parsed into a tree. The tree's maximum
            ' width is set to the name box width so the text wraps inside it.
            sLayoutString = getLayoutAreaString("ProcessName.PD", NewLoadCurrentProcess, LayoutAreaPart.Main.ToString)
            '---- parse to RootNode
            QTOCurrentProcess.RootNodeProcessName = htmlParser.ParseLayoutTextToTree(sLayoutString, New Torrelio.QuestTool.GuiParsing.LayoutNode)

            '**** set FormatMaxWidth of RootNode   ****
            QTOCurrentProcess.RootNodeProcessName.FormatMaxWidth = MainWindow.FillinContent.PicProcessName.Width

            ' The root layout is set before the final node properties are computed, because that
            ' step measures the text.
            setProcessNameRootLayout(NewLoadCurrentProcess)

            ' When the box has no image yet, its height and the purpose field's position and size
            ' are reset. The purpose field gets 118 when all three checkboxes are hidden and 73
            ' otherwise, and a scratch bitmap of the box size is used for measuring.
            If (MainWindow.FillinContent.PicProcessName.Image Is Nothing) Then

                    MainWindow.FillinContent.PicProcessName.Height = 23
                    MainWindow.FillinContent.PicPurposeField.Top = MainWindow.FillinContent.PicProcessName.Bottom + 2
                    If (MainWindow.FillinContent.CheckBoxNotApplicable.Visible = False And _
                        MainWindow.FillinContent.CheckBoxNotRateable.Visible = False And _
                        MainWindow.FillinContent.CheckBoxNotClear.Visible = False) Then
                        MainWindow.FillinContent.PicPurposeField.Height = 118
                    Else
                        MainWindow.FillinContent.PicPurposeField.Height = 73
                    End If

                    MainWindow.FillinContent.PicPurposeField.Refresh()

                    image = New Bitmap(MainWindow.FillinContent.PicProcessName.Width, MainWindow.FillinContent.PicProcessName.Height)

                Else

                ' An existing image is reused for measuring, so it must not be disposed below.
                image = MainWindow.FillinContent.PicProcessName.Image

            End If
            ''**** define TextPartList and Final node properties --------------  
            htmlParser.DefineFinalNodeProperties(NewLoadCurrentProcess.RootNodeProcessName, NewLoadCurrentProcess, image)
            ''**** free memory  
            If (image IsNot MainWindow.FillinContent.PicProcessName.Image) Then
                ' Only the scratch bitmap created above is disposed; the picture box keeps its own
                ' image.
                image.Dispose()
            End If
            image = Nothing

            ' When the measured text is taller than the box, the box grows to fit, and the purpose
            ' field moves down and shrinks by the same overflow, capped at 38. Example:
            ' FormatHeight 80 and box height 23 give 57, capped to 38; the box becomes 80, and the
            ' purpose field moves down 38 and loses 38 in height.
            If (CType(NewLoadCurrentProcess.RootNodeProcessName.FormatHeight, Integer) > MainWindow.FillinContent.PicProcessName.Height) Then  'ValueHeight more space available or scrollbar   

                Dim ValueHeight As Integer = CType(NewLoadCurrentProcess.RootNodeProcessName.FormatHeight, Integer) - MainWindow.FillinContent.PicProcessName.Height

                If (ValueHeight > 38) Then
                    ValueHeight = 38
                End If

                MainWindow.FillinContent.PicProcessName.Height = CType(NewLoadCurrentProcess.RootNodeProcessName.FormatHeight, Integer)
                MainWindow.FillinContent.PicPurposeField.Top = MainWindow.FillinContent.PicPurposeField.Top + ValueHeight
                MainWindow.FillinContent.PicPurposeField.Height = MainWindow.FillinContent.PicPurposeField.Height - ValueHeight

            End If


            Dim sLayoutStringProcessPurpose As String
            Dim imageProcessPurpose As Image
            Dim width As Integer
            Dim height As Integer

            ' The purpose image and its scrollbar are reset to the top before the new text is laid
            ' out.
            MainWindow.FillinContent.PicProcessPurpose.Top = 0
            MainWindow.FillinContent.ScrollBarPurposeField.Value = MainWindow.FillinContent.ScrollBarPurposeField.Minimum


            ' The purpose tree is built the same way as the name tree, from the Main part of
            ' "ProcessPurpose.PD", and wraps at the purpose image width.
            sLayoutStringProcessPurpose = getLayoutAreaString("ProcessPurpose.PD", NewLoadCurrentProcess, LayoutAreaPart.Main.ToString)
            '---- parse to RootNode
            NewLoadCurrentProcess.RootNodeProcessPurpose = htmlParser.ParseLayoutTextToTree(sLayoutStringProcessPurpose, New Torrelio.QuestTool.GuiParsing.LayoutNode)

            '**** set FormatMaxWidth of RootNode   ****
            NewLoadCurrentProcess.RootNodeProcessPurpose.FormatMaxWidth = MainWindow.FillinContent.PicProcessPurpose.Width


            setProcessPurposeRootLayout(NewLoadCurrentProcess)

            ' Bitmap rejects a zero width or height, so each is raised to at least 1; for example
            ' a 0 x 40 box gives a 1 x 40 scratch bitmap.
            If (MainWindow.FillinContent.PicProcessPurpose.Image Is Nothing) Then

                width = MainWindow.FillinContent.PicProcessPurpose.Width
                height = MainWindow.FillinContent.PicProcessPurpose.Height

                If (width = 0) Then
                    width = 1
                End If

                If (height = 0) Then
                    height = 1
                End If

                imageProcessPurpose = New Bitmap(width, height)
            Else

                imageProcessPurpose = MainWindow.FillinContent.PicProcessPurpose.Image

            End If


            ''**** define TextPartList and Final node properties --------------
            htmlParser.DefineFinalNodeProperties(NewLoadCurrentProcess.RootNodeProcessPurpose, NewLoadCurrentProcess, imageProcessPurpose)

            ' Layout runs in two passes. If the first measurement is taller than the visible
            ' field, the image is narrowed to leave room for the scrollbar and the tree is laid
            ' out again at the new width.
            If (CType(NewLoadCurrentProcess.RootNodeProcessPurpose.FormatHeight, Integer) > MainWindow.FillinContent.PicPurposeField.Height) Then  'ValueHeight = more space available or scrollbar   

                '-----PurposeField image not big enough -----
                Dim scrollbarWidthPurposeField As Integer = MainWindow.FillinContent.ScrollBarPurposeField.Width
                ' Example: field width 300 and scrollbar width 17 give an image width of 283.
                Dim picWidth As Integer = MainWindow.FillinContent.PicPurposeField.Width - scrollbarWidthPurposeField

                MainWindow.FillinContent.PicProcessPurpose.Width = picWidth
                MainWindow.FillinContent.ScrollBarPurposeField.Visible = True
                MainWindow.FillinContent.ScrollBarPurposeField.BringToFront()

                ' Guards the Bitmap constructor below against a zero height.
                If (MainWindow.FillinContent.PicProcessPurpose.Height = 0) Then
                    MainWindow.FillinContent.PicProcessPurpose.Height = 1
                End If

                ' The first-pass scratch bitmap is disposed before it is replaced, unless it is
                ' the picture box's own image.
                If (imageProcessPurpose IsNot MainWindow.FillinContent.PicProcessPurpose.Image) Then
                    imageProcessPurpose.Dispose()
                End If
                imageProcessPurpose = New Bitmap(MainWindow.FillinContent.PicProcessPurpose.Width, MainWindow.FillinContent.PicProcessPurpose.Height)

                'SetProperty to 0 to reset formatting
                NewLoadCurrentProcess.RootNodeProcessPurpose.FormatHeight = 0
                ' Zeroing the measured size makes the second DefineFinalNodeProperties call
                ' recompute the layout instead of reusing the first pass.
                NewLoadCurrentProcess.RootNodeProcessPurpose.FormatWidth = 0

                ''**** define TextPartList and Final node properties --------------
                htmlParser.DefineFinalNodeProperties(NewLoadCurrentProcess.RootNodeProcessPurpose, NewLoadCurrentProcess, imageProcessPurpose)
            Else

                '-----PurposeField image fits into PicProcessPurpose -----
                MainWindow.FillinContent.ScrollBarPurposeField.Visible = False
                ' The text fits, so the scrollbar is hidden and the field is repainted without it.
                MainWindow.FillinContent.PicPurposeField.Refresh()
            End If


            ''**** free memory
            If (imageProcessPurpose IsNot MainWindow.FillinContent.PicProcessPurpose.Image) Then
                ' As in the first pass, only a bitmap created here is disposed.
                imageProcessPurpose.Dispose()
            End If
            imageProcessPurpose = Nothing

            MainWindow.FillinContent.PicProcessName.Visible = True
            MainWindow.FillinContent.PicProcessName.Refresh()
            MainWindow.FillinContent.PicProcessPurpose.Visible = True
            MainWindow.FillinContent.PicProcessPurpose.Refresh()
            MainWindow.FillinContent.ScrollBarPurposeField.Refresh()

            ''---------- load user Data ------------------------
            Dim userEntry As AssessedProcessEntry = CType(QTOAssessment.UserData.UserDataListProcesses(QTOCurrentProcess.ProcessId), AssessedProcessEntry)
            Dim checkBoxsHashTable As New Hashtable
            ' Stays True unless one of the three flags is stored as "1". The next loop reads it to
            ' decide whether sliders get their saved positions.
            Dim setSliderPos As Boolean = True

            ' First pass over the stored values: it sets the three checkboxes and clears
            ' setSliderPos. It has to finish before the slider pass, because any one set flag
            ' changes how every slider is restored.
            For Each dataObject As DictionaryEntry In CType(userEntry.ProcessUserValues, Hashtable)

                Dim userValues As UserValue = CType(dataObject.Value, UserValue)
                ' A flag counts only when its DataObjectId is the process id itself and its text
                ' is exactly "1". Any other text, including empty, unticks that checkbox.
                If (userValues.DataObjectId.Equals(QTOCurrentProcess.ProcessId) And userValues.UserFieldId.Equals("NotClear")) Then
                    If (Not String.IsNullOrEmpty(userValues.TextValue) AndAlso userValues.TextValue.Equals("1")) Then
                        UpdateCheckBoxes("NotClear", True)
                        setSliderPos = False
                    Else
                        UpdateCheckBoxes("NotClear", False)
                    End If
                ElseIf (userValues.DataObjectId.Equals(QTOCurrentProcess.ProcessId) And userValues.UserFieldId.Equals("NotRateable")) Then
                    If (Not String.IsNullOrEmpty(userValues.TextValue) AndAlso userValues.TextValue.Equals("1")) Then
                        UpdateCheckBoxes("NotRateable", True)
                        setSliderPos = False
                    Else
                        UpdateCheckBoxes("NotRateable", False)
                    End If
                ElseIf (userValues.DataObjectId.Equals(QTOCurrentProcess.ProcessId) And userValues.UserFieldId.Equals("NotApplicable")) Then
                    If (Not String.IsNullOrEmpty(userValues.TextValue) AndAlso userValues.TextValue.Equals("1")) Then
                        UpdateCheckBoxes("NotApplicable", True)
                        setSliderPos = False
                    Else
                        UpdateCheckBoxes("NotApplicable", False)
                    End If
                End If
            Next

            ' Second pass: each "ratingPercentPractice" entry names a process attribute, and that
            ' attribute's Belongs2slider gives the slider to position.
            For Each dataObject As DictionaryEntry In CType(userEntry.ProcessUserValues, Hashtable)

                Dim userValues As UserValue = CType(dataObject.Value, UserValue)
                If (userValues.UserFieldId.Equals("ratingPercentPractice")) Then

                    ' The attribute is looked up by the value's DataObjectId, so every such entry
                    ' must refer to a known attribute.
                    Dim processAttrib As StandardTextsCapabilityDimension.ProcessAttrib = CType(QTOAssessment.StandardTextsCD.ProcessAttributes(userValues.DataObjectId), StandardTextsCapabilityDimension.ProcessAttrib)
                    Dim sliderName As String = processAttrib.Belongs2slider
                    Dim sliderValue As String = ""
                    'CR1139: do not set slider postion when "practice rated" is N
                    If (setSliderPos) Then
                        ' When any flag is set, sliderValue stays "", so each slider is set to an
                        ' empty value instead of the stored rating.
                        sliderValue = userValues.TextValue
                    End If
                    SetSliderValue(sliderName, sliderValue, False)

                End If
            Next

            ' The pane image is built only after the checkboxes and sliders hold their restored
            ' state.
            createFillInPaneImage(htmlParser, currentProcess)

            ' The loaded process becomes the first entry of the last-processes list.
            QTOUserSettings.LastProcesses(0) = QTOCurrentProcess.ProcessId

            ' The recent-files list is saved only when its first entry is the assessment that is
            ' open now.
            If (QTOUserSettings.RecentFiles(0).Equals(QTOAssessment.AssessmentPath)) Then
                Me.SaveRecentFilesList()
            End If

            ' The second notes pane takes the first pane's height so both match in split-screen
            ' mode.
            MainWindow.FillinContent.PicInfoNotesPaneSecond.Height = MainWindow.FillinContent.PicInfoNotesPane.Height
            MainWindow.FillinContent.PicInfoNotesPane.Visible = CurrentFillInProcessToDisplayIsVisible

            ' Controls are copied for split screen only when that setting is on, and only after
            ' the first pane is complete.
            If (UserSettings.ShowSplitScreen) Then
                FillInGui.copyControlsForSplitScreen(NewLoadCurrentProcess)
            End If

            MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = CurrentFillInProcessToDisplayIsVisible

            SetMouseNormal()
            htmlParser = Nothing

        Else
            ' if cursor position not found we simply take the first one

            For Each processCandidate As DictionaryEntry In QTOAssessment.StandardTextsPD.Processes

                LoadCurrentFillInProcessHelper(processCandidate.Key.ToString)
                Exit For

            Next


        End If

    End Sub


    ''' <summary>
    ''' Builds the second-screen drawings for QTOCurrentProcess into picBox1 and picBox2. It returns
    ''' after resetting the child controls when there is no current process or its id cannot be
    ''' resolved.
    ''' </summary>
    Public Sub loadCurrentSecondScreenProcess(ByVal picBox1 As PictureBox, ByVal picBox2 As PictureBox, ByVal splitShown As Boolean) Implements IQuestToolOperator.loadCurrentSecondScreenProcess

        ' Old child controls are hidden and renamed to "NoName", except those whose name starts
        ' with "PopupLabel", so lookups by their former names no longer match them.
        For Each childControl As Control In picBox1.Controls
            childControl.TabIndex = 0
            childControl.Visible = False
            If Not (CType(childControl, Control).Name.StartsWith("PopupLabel")) Then
                CType(childControl, Control).Name = "NoName"
            End If
        Next

        For Each childControl As Control In picBox2.Controls
            childControl.TabIndex = 0
            childControl.Visible = False
            If Not (CType(childControl, Control).Name.StartsWith("PopupLabel")) Then
                CType(childControl, Control).Name = "NoName"
            End If
        Next

        ' The previous second-screen process is disposed even when no new one is built below.
        If (Me.CurrentSecondScreenProcess IsNot Nothing) Then

            Me.CurrentSecondScreenProcess.Dispose()
            Me.CurrentSecondScreenProcess = Nothing
        End If

        ' Depends on LoadCurrentFillInProcessHelper having set QTOCurrentProcess.
        If (Not IsNothing(QTOCurrentProcess)) Then

            Dim processId As String = QTOCurrentProcess.ProcessId
            Dim currentProcess As StandardTextsProcessDimension.Process = New StandardTextsProcessDimension.Process

            ' An id ending in ".GQ" is not looked up. A bare Process carrying only the id stands
            ' for it, so later steps use only that id.
            If (processId.EndsWith(".GQ")) Then      '''ProcessID= Identifier.GQ
                currentProcess.ProcessId = processId
            Else
                currentProcess = QTOAssessment.StandardTextsPD.Processes(processId)
            End If

            ' An unknown non-".GQ" id ends the method, leaving the cleared picture boxes as they
            ' are.
            If (currentProcess Is Nothing) Then
                Exit Sub
            End If

            picBox1.Visible = False
            picBox1.Top = 0

            Dim NewLoadCurrentProcess As New Torrelio.QuestTool.GuiParsing.CurrentSecondScreenProcess()

            NewLoadCurrentProcess.ProcessId = processId
            ' The process name label is updated on both the toolbar and the ribbon of the second
            ' window, if that window exists.
            NewLoadCurrentProcess.ProcessName = getProcessNameForProcessId(processId, False)
            If (Not IsNothing(MainWindow.SecondWindow)) Then
                MainWindow.SecondWindow.toolStripLabelProcessName.Text = NewLoadCurrentProcess.ProcessName
                MainWindow.SecondWindow.ribbonLabelProcessName.Text = NewLoadCurrentProcess.ProcessName
            End If

            If (processId.EndsWith(".GQ")) Then                                     ''' GQ

                ' ".GQ" entries have no capability level and use only the ".GQ" layout definition.
                NewLoadCurrentProcess.LoadedCapabilityLevel = STR_ResetValue    ''' reset
                NewLoadCurrentProcess = addAreaStringToCurrentProcess(NewLoadCurrentProcess, QTOAssessment.LayoutDefinitionGQ)

            Else

                '---- find value of Capability level, if not found use student qlevel ---  
                NewLoadCurrentProcess.LoadedCapabilityLevel = GetProcessUserValue("CLmax", processId)
                ' The same CLmax fallback as in the fill-in helper: an empty value takes
                ' MaxAssessedCapabilityLevel.
                If String.IsNullOrEmpty(NewLoadCurrentProcess.LoadedCapabilityLevel) Then
                    NewLoadCurrentProcess.LoadedCapabilityLevel = QTOUserSettings.MaxAssessedCapabilityLevel
                End If

                NewLoadCurrentProcess = addAreaStringToCurrentProcess(NewLoadCurrentProcess, QTOAssessment.LayoutDefinitionPD)
                NewLoadCurrentProcess = addAreaStringToCurrentProcess(NewLoadCurrentProcess, QTOAssessment.LayoutDefinitionCD)

            End If

            ' Must be assigned before replaceFieldTagLayoutAreaCD, which reads
            ' Me.CurrentSecondScreenProcess while the attribute entries are built.
            Me.CurrentSecondScreenProcess = NewLoadCurrentProcess


            Dim sHtmlParser As New Torrelio.QuestTool.GuiParsing.QuestToolHtmlParser(Me)


            '*************Read layout files only local static resource
            Dim sLayoutStringCD As String
            Dim completeLayoutString As String = ""
            completeLayoutString = ""


            Dim sLayoutStringStyleDefinitionPD As String
            Dim sLayoutStringStyleDefinitionFooter As String

            ' Style header and footer come from "StyleDefinitions.GQ" or "StyleDefinitions.PD".
            ' They wrap each of the three layout strings built below.
            If (processId.EndsWith(".GQ")) Then      '''ProcessID= Identifier.GQ
                sLayoutStringStyleDefinitionPD = getLayoutAreaString("StyleDefinitions.GQ", NewLoadCurrentProcess, LayoutAreaPart.Header.ToString)
                sLayoutStringStyleDefinitionFooter = getLayoutAreaString("StyleDefinitions.GQ", NewLoadCurrentProcess, LayoutAreaPart.Footer.ToString)
            Else
                sLayoutStringStyleDefinitionPD = getLayoutAreaString("StyleDefinitions.PD", NewLoadCurrentProcess, LayoutAreaPart.Header.ToString)
                sLayoutStringStyleDefinitionFooter = getLayoutAreaString("StyleDefinitions.PD", NewLoadCurrentProcess, LayoutAreaPart.Footer.ToString)
            End If


            Dim sLayoutAnyGQ As String
            Dim sLayoutHeader As String
            Dim sLayoutFooter As String

            ' A ".GQ" id uses its own layout area; any other process uses the shared "AnyPD.PD"
            ' area. Both are joined as header, main, footer.
            If (processId.EndsWith(".GQ")) Then      '''ProcessID= Identifier.GQ

                sLayoutAnyGQ = getLayoutAreaString(processId, NewLoadCurrentProcess, LayoutAreaPart.Main.ToString)
                sLayoutHeader = getLayoutAreaString(processId, NewLoadCurrentProcess, LayoutAreaPart.Header.ToString)
                sLayoutFooter = getLayoutAreaString(processId, NewLoadCurrentProcess, LayoutAreaPart.Footer.ToString)

            Else
                sLayoutAnyGQ = getLayoutAreaString("AnyPD.PD", NewLoadCurrentProcess, LayoutAreaPart.Main.ToString)
                sLayoutHeader = getLayoutAreaString("AnyPD.PD", NewLoadCurrentProcess, LayoutAreaPart.Header.ToString)
                sLayoutFooter = getLayoutAreaString("AnyPD.PD", NewLoadCurrentProcess, LayoutAreaPart.Footer.ToString)
            End If

            Dim sbLayoutPD As StringBuilder = New StringBuilder()
            sbLayoutPD.Append(sLayoutHeader)
            sbLayoutPD.Append(sLayoutAnyGQ)
            sbLayoutPD.Append(sLayoutFooter)

            completeLayoutString = sbLayoutPD.ToString()

            ' Field tags in the joined process layout are replaced with the values for this
            ' process.
            completeLayoutString = replaceFieldTagLayoutAreaPD(completeLayoutString, NewLoadCurrentProcess, currentProcess, "")   '''not added again - we dont know if the same text is relvant

            Dim sLayoutCDCapEntry As String
            Dim sLayoutCDCapFooter As String
            Dim sLayoutCDCapHeader As String


            ' The "AnyCD.CD" template is joined once as header, entry, footer, then filled once
            ' for each attribute that passes the level check below.
            sLayoutCDCapEntry = getLayoutAreaString("AnyCD.CD", NewLoadCurrentProcess, LayoutAreaPart.Main.ToString)
            sLayoutCDCapHeader = getLayoutAreaString("AnyCD.CD", NewLoadCurrentProcess, LayoutAreaPart.Header.ToString)
            sLayoutCDCapFooter = getLayoutAreaString("AnyCD.CD", NewLoadCurrentProcess, LayoutAreaPart.Footer.ToString)

            Dim sbLayoutCD As StringBuilder = New StringBuilder()
            sbLayoutCD.Append(sLayoutCDCapHeader)
            sbLayoutCD.Append(sLayoutCDCapEntry)
            sbLayoutCD.Append(sLayoutCDCapFooter)

            sLayoutStringCD = sbLayoutCD.ToString()

            Dim attributesCounter As Integer = 0

            Dim sbCompleteLayoutCapAttributes As StringBuilder = New StringBuilder()
            ' Entries are keyed by the attribute key, so the SortedList emits them in key order
            ' regardless of how ProcessAttributes enumerates. Keys come from one dictionary, so
            ' they are distinct.
            Dim unsortedSortedLayoutsHashlist As SortedList = New SortedList()

            ' ".GQ" processes get no capability attributes, so the attribute-only layout holds
            ' just the style parts.
            If (Not currentProcess.ProcessId.EndsWith(".GQ")) Then

                For Each dataObject As DictionaryEntry In QTOAssessment.StandardTextsCD.ProcessAttributes
                    Dim processAttrib As StandardTextsCapabilityDimension.ProcessAttrib = CType(dataObject.Value, StandardTextsCapabilityDimension.ProcessAttrib)

                    '-----------------------check which Capability slider belongs to attributes -------------------------------------------------
                    sbCompleteLayoutCapAttributes.Append(Environment.NewLine)

                    Dim processLevel As String = "1"
                    Dim sliderName As String = processAttrib.Belongs2slider
                    ' The attribute's level is the CapLevel of its matching slider, or "1" when no
                    ' slider id matches.
                    For i As Integer = 0 To QTOAssessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1

                        Dim slider As GlobalSettings.Slider = QTOAssessment.GlobalAssessmentSettings.Sliders.Slider(i)
                        If slider.SliderId.Equals(sliderName) Then
                            processLevel = slider.CapLevel
                            Exit For
                        End If
                    Next


                    Dim sLCapLevelMaxUserValue = GetUserValue("CLmax", currentProcess.ProcessId, currentProcess.ProcessId)

                    If (String.IsNullOrEmpty(sLCapLevelMaxUserValue)) Then

                        sLCapLevelMaxUserValue = QTOUserSettings.MaxAssessedCapabilityLevel

                    End If

                    '-----------------------------check if this capabilityAttribute is not hidden based on CapabilityLevel --------------------------
                    If (processLevel <= sLCapLevelMaxUserValue And processLevel > "1") Then

                        ' Reached only when the level is above "1" and not above the max level,
                        ' compared as strings. Example with max "3": level "2" is included and
                        ' level "1" is not.
                        Dim completeLayoutCapEntry As String = replaceFieldTagLayoutAreaCD(sLayoutStringCD, Me.CurrentSecondScreenProcess, processAttrib, currentProcess, "")
                        unsortedSortedLayoutsHashlist.Add(dataObject.Key, completeLayoutCapEntry)
                        attributesCounter += 1

                    End If
                Next

                ' Filled entries are appended in the SortedList's key order.
                For index = 0 To unsortedSortedLayoutsHashlist.Count - 1

                    Dim sortedLayout As String = CType(unsortedSortedLayoutsHashlist.GetByIndex(index), String)
                    sbCompleteLayoutCapAttributes.Append(sortedLayout)
                Next

            End If

            Dim sCompleteLayoutCapAttributes As String = sbCompleteLayoutCapAttributes.ToString()

            Dim sbLayoutString As StringBuilder = New StringBuilder()

            ' LayoutString is the full view: style header, process part, attribute part, a
            ' "%nbsp;" line and style footer.
            sbLayoutString.Append(sLayoutStringStyleDefinitionPD)

            sbLayoutString.Append(completeLayoutString)
            sbLayoutString.Append(Environment.NewLine)
            sbLayoutString.Append(sCompleteLayoutCapAttributes)
            sbLayoutString.Append(Environment.NewLine)
            sbLayoutString.Append("%nbsp;")
            sbLayoutString.Append(Environment.NewLine)

            sbLayoutString.Append(sLayoutStringStyleDefinitionFooter)

            Dim sCompleteLayoutStringTextPart As String = ""
            sCompleteLayoutStringTextPart = sbLayoutString.ToString()

            NewLoadCurrentProcess.LayoutString = sCompleteLayoutStringTextPart


            ' LayoutStringOne keeps only the process part, for the first box in split view.
            Dim sbLayoutStringOne As StringBuilder = New StringBuilder()
            sbLayoutStringOne.Append(sLayoutStringStyleDefinitionPD)
            sbLayoutStringOne.Append(completeLayoutString)

            sbLayoutStringOne.Append(Environment.NewLine)
            sbLayoutStringOne.Append("%nbsp;")
            sbLayoutStringOne.Append(Environment.NewLine)
            sbLayoutStringOne.Append(sLayoutStringStyleDefinitionFooter)

            NewLoadCurrentProcess.LayoutStringOne = sbLayoutStringOne.ToString()


            ' LayoutStringTwo keeps only the attribute part, for the second box.
            Dim sbLayoutStringTwo As StringBuilder = New StringBuilder()
            sbLayoutStringTwo.Append(sLayoutStringStyleDefinitionPD)
            sbLayoutStringTwo.Append(sCompleteLayoutCapAttributes)

            sbLayoutStringTwo.Append(Environment.NewLine)
            sbLayoutStringTwo.Append("%nbsp;")
            sbLayoutStringTwo.Append(Environment.NewLine)
            sbLayoutStringTwo.Append(sLayoutStringStyleDefinitionFooter)

            NewLoadCurrentProcess.LayoutStringTwo = sbLayoutStringTwo.ToString()


            '---- parse to RootNode
            NewLoadCurrentProcess.RootNode = sHtmlParser.ParseLayoutTextToTree(NewLoadCurrentProcess.LayoutString, New Torrelio.QuestTool.GuiParsing.LayoutNode)
            ' RootNode and RootNodeOne are laid out for picBox1's width, and RootNodeTwo for
            ' picBox2's width.
            setDesignProperties(NewLoadCurrentProcess.RootNode, QTOToolSettings.DesignSettings, picBox1.Width)

            NewLoadCurrentProcess.RootNodeOne = sHtmlParser.ParseLayoutTextToTree(NewLoadCurrentProcess.LayoutStringOne, New Torrelio.QuestTool.GuiParsing.LayoutNode)
            setDesignProperties(NewLoadCurrentProcess.RootNodeOne, QTOToolSettings.DesignSettings, picBox1.Width)

            NewLoadCurrentProcess.RootNodeTwo = sHtmlParser.ParseLayoutTextToTree(NewLoadCurrentProcess.LayoutStringTwo, New Torrelio.QuestTool.GuiParsing.LayoutNode)
            setDesignProperties(NewLoadCurrentProcess.RootNodeTwo, QTOToolSettings.DesignSettings, picBox2.Width)


            ' Each tree is measured on a throwaway bitmap of the box's current size. Its height is
            ' then copied to the box before the buffered image is drawn, so each image fits its
            ' text.
            Dim bmp As Image = New Bitmap(picBox1.Width, picBox1.Height)

            Dim timeBeforeProps As DateTime = DateTime.Now
            sHtmlParser.DefineFinalNodePropertiesSecondScreen(NewLoadCurrentProcess.RootNode, NewLoadCurrentProcess, bmp)
            ' Logs the Seconds and Milliseconds components of the elapsed time for the first
            ' measurement.
            Logging.Logger.log(Me).Debug("DefineProps needed: " & Now.Subtract(timeBeforeProps).Seconds & ":" & Now.Subtract(timeBeforeProps).Milliseconds)
            bmp.Dispose()
            bmp = Nothing

            ' picBox1 is resized to the full tree here and to RootNodeOne below, so each buffered
            ' image matches its own tree.
            picBox1.Height = CType(NewLoadCurrentProcess.RootNode.FormatHeight, Integer)

            NewLoadCurrentProcess.BufferedImage = PicBoxDrawing.createBufferedImage(picBox1, NewLoadCurrentProcess.RootNode, "secondscreen")

            bmp = New Bitmap(picBox1.Width, picBox1.Height)
            sHtmlParser.DefineFinalNodePropertiesSecondScreen(NewLoadCurrentProcess.RootNodeOne, NewLoadCurrentProcess, bmp)
            bmp.Dispose()
            bmp = Nothing
            picBox1.Height = CType(NewLoadCurrentProcess.RootNodeOne.FormatHeight, Integer)
            NewLoadCurrentProcess.BufferedImageOne = PicBoxDrawing.createBufferedImage(picBox1, NewLoadCurrentProcess.RootNodeOne, "secondscreen")

            ' The attribute-only tree is measured and drawn against picBox2.
            bmp = New Bitmap(picBox2.Width, picBox2.Height)
            sHtmlParser.DefineFinalNodePropertiesSecondScreen(NewLoadCurrentProcess.RootNodeTwo, NewLoadCurrentProcess, bmp)
            bmp.Dispose()
            bmp = Nothing
            picBox2.Height = CType(NewLoadCurrentProcess.RootNodeTwo.FormatHeight, Integer)
            NewLoadCurrentProcess.BufferedImageTwo = PicBoxDrawing.createBufferedImage(picBox2, NewLoadCurrentProcess.RootNodeTwo, "secondscreen")

            ' The boxes end sized for the active view: in split view picBox1 shows only the
            ' process part, otherwise the full layout.
            If (splitShown) Then
                picBox1.Height = CType(NewLoadCurrentProcess.RootNodeOne.FormatHeight, Integer)
            Else
                picBox1.Height = CType(NewLoadCurrentProcess.RootNode.FormatHeight, Integer)
            End If


            ' Both boxes are shown only after all three images exist; picBox1 was hidden above
            ' while they were built.
            picBox1.Visible = True
            picBox2.Visible = True

            sHtmlParser = Nothing

        End If

    End Sub

End Class
