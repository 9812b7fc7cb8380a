' Builds and shows the content of the fill-in pane and the preview pane for a selected process or
' GQ. LoadCurrentFillGQ clears the fill-in panes, recreates the spell checker and calls
' loadCurrentFillInGQHelper. The helper parses the name and purpose layouts into LayoutNode trees
' and sizes their picture boxes from the measured heights. It then calls createFillInPaneImage,
' which joins layout area strings into one layout, parses it, applies design settings, measures it
' and stores a buffered image. createFillInPaneImage reads the shared QTOCurrentProcess, so it
' must run after the helper assigns it; the preview loaders likewise replace QTOPreviewProcess on
' each call.
Option Explicit On

Imports Torrelio.QuestTool.Assessment.GlobalSettings
Imports System.Text
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Assessment
Imports C1.Win.C1SpellChecker
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Assessment.UserFieldDefinitions
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.ChartingEngine
Imports System.Runtime.InteropServices
Imports C1.Win.C1Command
Imports Torrelio.QuestTool.Assessment.GlobalSettings.Units
Imports System.Drawing.Drawing2D
Imports Torrelio.QuestTool.UI
Imports Torrelio.QuestTool.Assessment.GlobalSettings.UnitItem
Imports System.Web.HttpUtility
Imports C1.Win.C1SuperTooltip
Imports Torrelio.Activation
Imports Torrelio.QuestTool.Assessment.UserInput.GQuserValues
Imports Torrelio.QuestTool.Assessment.UserInput.UserValueListEntry
Imports Torrelio.QuestTool.GuiParsing.LayoutNode
Imports System.Drawing


Partial Public Class QuestToolOperator
    Implements IQuestToolOperator


#Region "Members"

#End Region


    ''' <summary>
    '''sets the design properties of "process name, process purpose, fill in pane" 
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="designSettings"></param>
    ''' <remarks></remarks>
    Private Sub setDesignProperties(ByVal node As LayoutNode, ByVal designSettings As DesignSettings, ByVal maxWidth As String)
        ' Copies the fill-in pane format settings onto the root node so the parser lays the whole
        ' tree out with them; maxWidth arrives as a string because FormatMaxWidth is a string
        ' property.
        node.FormatBold = designSettings.FillInPaneBold
        node.FormatItalic = designSettings.FillInPaneItalic
        node.FormatStrike = designSettings.FillInPaneStrike
        node.FormatUnderline = designSettings.FillInPaneUnderline
        node.FormatAlignment = designSettings.FillInPaneAlignment
        node.FormatSubscript = designSettings.FillInPaneSubscript
        node.FormatSuperscript = designSettings.FillInPaneSuperscript
        node.FormatBGColor = designSettings.FillInPaneBackgroundColor
        ' The foreground colour comes from ColorManager, not from designSettings;
        ' ColorTranslator.ToHtml turns it into an HTML colour string such as a name or #RRGGBB.
        node.FormatFGColor = System.Drawing.ColorTranslator.ToHtml(ColorManager.Instance.PicBoxForeColor)
        node.FormatFontType = designSettings.FillInPaneFontType
        node.FormatFontSize = designSettings.FillInPaneFontSize
        node.FormatBorder = designSettings.FillInPaneBorder
        node.FormatBorderWidth = designSettings.FillInPaneBorderWidth
        node.FormatBorderColor = designSettings.FillInPaneBorderColor
        node.PositioningBehavior = designSettings.FillInPanePositioningBehavior
        node.FormatMaxWidth = maxWidth
    End Sub

    ''' <summary>
    ''' loads content of the given GQ into the fill-in pane.
    ''' </summary>
    ''' <param name="GQname"></param>
    ''' <remarks></remarks>
    Public Sub LoadCurrentFillGQ(ByVal GQname As String) Implements IQuestToolOperator.LoadCurrentFillGQ
        ' Without a loaded assessment there is nothing to parse, and a Nothing GQname also leaves
        ' the pane untouched.
        If IsNothing(QTOAssessment) Then Exit Sub
        If GQname IsNot Nothing Then


            ' When the view-all-processes feature is not active, the notes pane is shown and its
            ' hide timer is stopped, so the pane is not hidden while it is being rebuilt.
            If Not ActivationFeatures.FeatureViewAllProcesses Then
                FillInGui.switchPicInfoNotesPane(True)
                MainWindow.TimerHidePicInfoNotesPane.Stop()
            End If
            ' Slider highlighting is turned off while the old controls are hidden and renamed,
            ' then turned back on after the clearing loops.
            FillInGui.HighliteCurrentSlider = False

            ToolTipHandling.closeSuggestedForm(True)

            'set focus to the PicInfoNotesPane in order for copy of first screen to second screen to work. 
            'If focus is on another object, the screenshot of the first screen will not include the contents of 
            'MainWindow.PicInfoNotes.The focus must be on the pic. Otherwise no refresh will happen. 
            MainWindow.FillinContent.PicInfoNotesPane.Focus()
            MainWindow.FillinContent.PicInfoNotesPaneSecond.Focus()

            ' Old controls are not removed here, only hidden, given tab index 0 and renamed to
            ' NoName; controls whose names start with PopupLabel keep their names.
            For Each ctrl As Control In MainWindow.FillinContent.PicInfoNotesPane.Controls
                ctrl.TabIndex = 0
                ctrl.Visible = False
                If Not ctrl.Name.StartsWith("PopupLabel") Then
                    ctrl.Name = "NoName"
                End If
            Next

            ' The second pane gets the same treatment so the split-screen copy starts from the
            ' same hidden state.
            For Each ctrl As Control In MainWindow.FillinContent.PicInfoNotesPaneSecond.Controls
                ctrl.TabIndex = 0
                ctrl.Visible = False
                If Not ctrl.Name.StartsWith("PopupLabel") Then
                    ctrl.Name = "NoName"
                End If

            Next

            MainWindow.FillinContent.PicInfoNotesPane.Focus()

            FillInGui.HighliteCurrentSlider = True


            Try
                ' Dispose raises an exception when no speller exists yet; it is caught and ignored
                ' so the first load works the same as later ones.
                c1spellv4.Dispose() 'dispose in order to see, if reference was created. freed
            Catch ex As Exception

            End Try
            c1spellv4 = Nothing

            ' Each load gets a fresh spell checker, which initializeC1Speller configures before
            ' the helper builds the pane.
            c1spellv4 = New C1SpellChecker()
            initializeC1Speller()

            ' The start time feeds printTime, so the logged duration covers the helper and the
            ' second-screen reload.
            Dim start As DateTime = System.DateTime.Now
            loadCurrentFillInGQHelper(GQname)
            ' The second window is reloaded only when it exists, and it uses its own two picture
            ' boxes and split state.
            If Not IsNothing(MainWindow.SecondWindow) Then
                loadCurrentSecondScreenProcess(MainWindow.SecondWindow.picBoxScreenOne, MainWindow.SecondWindow.picBoxScreenTwo, MainWindow.SecondWindow.SplitShown)
            End If
            printTime("gqDisplay lasted", start)
            ' A forced collection runs only when useTheGCCollectorCall is set, after all bitmaps
            ' from this load have been disposed or handed over.
            If useTheGCCollectorCall Then GC.Collect()


        End If
    End Sub

    Private Sub loadCurrentFillInGQHelper(ByVal GQname As String)
        ' The wait cursor stays on until SetMouseNormal at the end of the helper.
        SetMouseWaiting()

        'remove old current fill in process
        If QTOCurrentProcess IsNot Nothing Then
            ' The previous fill-in process is disposed before a new one is built, so only one
            ' CurrentFillInProcess is held in QTOCurrentProcess at a time.
            QTOCurrentProcess.Dispose()
            QTOCurrentProcess = Nothing
        End If


        Dim processObject As New StandardTextsProcessDimension.Process
        processObject.ProcessId = GQname
        If processObject Is Nothing Then Exit Sub

        ' Both notes panes stay hidden until the new content is ready; they are made visible again
        ' near the end of this method.
        MainWindow.FillinContent.PicInfoNotesPane.Visible = False
        MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = False
        MainWindow.FillinContent.PicFillIn.Refresh()
        MainWindow.FillinContent.CheckBoxNotApplicable.Visible = False
        MainWindow.FillinContent.CheckBoxNotClear.Visible = False
        MainWindow.FillinContent.CheckBoxNotRateable.Visible = False
        ' The panes are moved back to the top and the scrollbars set to their minimum, so a new
        ' process always opens scrolled to the start.
        MainWindow.FillinContent.PicInfoNotesPane.Top = 0
        MainWindow.FillinContent.PicInfoNotesPaneSecond.Top = 0

        MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = MainWindow.FillinContent.ScrollbarInfoNotesPane.Minimum
        MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Value = MainWindow.FillinContent.ScrollBarInfoNotesPaneSecond.Minimum

        Dim CurrentProcess As New CurrentFillInProcess

        ' The process number is derived from the GQ id and stored globally before the layout
        ' strings are built.
        AssessmentConfiguration.CurrentProcessNumber = GetProcessNumberFromProcessId(processObject.ProcessId)

        FillInGui.hideUnusedSliders(-1)
        CurrentProcess.ProcessId = processObject.ProcessId

        ' addAreaStringToCurrentProcess fills in the area strings from the GQ layout definition
        ' and returns the process, which is cast back to CurrentFillInProcess.
        CurrentProcess = CType(addAreaStringToCurrentProcess(CurrentProcess, QTOAssessment.LayoutDefinitionGQ), CurrentFillInProcess)

        ' From this point the helpers read the new process through QTOCurrentProcess.
        QTOCurrentProcess = CurrentProcess


        QTOCurrentProcess.LoadedCapabilityLevel = STR_ResetValue


        Dim Parser As New QuestToolHtmlParser(Me)

        'Parse process name 
        Dim layoutStringHeader = getLayoutAreaString(GQname, CurrentProcess, LayoutAreaPart.Header.ToString())
        ' The header area of this GQ's own layout becomes the tree shown in the process name box.
        QTOCurrentProcess.RootNodeProcessName = Parser.ParseLayoutTextToTree(layoutStringHeader, New LayoutNode)


        ' The name tree is limited to the current width of the name picture box, so long names
        ' wrap instead of overflowing.
        QTOCurrentProcess.RootNodeProcessName.FormatMaxWidth = CStr(MainWindow.FillinContent.PicProcessName.Width)

        setProcessNameRootLayout(CurrentProcess)

        ' Das Namensfeld ist evtl. noch zu klein, weil es anwenderseitig resized wurde. In diesem
        ' Fall anpassen und wenn nötig weiteren Platz vom "Zweckfeld" nehmen.
        Dim PicProcessNameImage As Image
        If MainWindow.FillinContent.PicProcessName.Image Is Nothing Then
            ' In der Designphase, d.h. wenn das Bild initial leer ist, müssen wir die Standard-
            ' höhe einstellen, andernfalls bekommen wir eine ArgumentException (Image-Höhe muss
            ' größer als 0 sein)
            MainWindow.FillinContent.PicProcessName.Height = 23
            MainWindow.FillinContent.PicPurposeField.Top = MainWindow.FillinContent.PicProcessName.Bottom + 2    ' Gleich unter dem Namensfeld plazieren
            MainWindow.FillinContent.PicPurposeField.Height = 73
            ' This bitmap is only a surface for measuring; it is disposed right after
            ' DefineFinalNodeProperties because the picture box does not own it.
            PicProcessNameImage = New Bitmap(MainWindow.FillinContent.PicProcessName.Width, MainWindow.FillinContent.PicProcessName.Height) ' Dummy
        Else
            PicProcessNameImage = MainWindow.FillinContent.PicProcessName.Image
        End If
        Parser.DefineFinalNodeProperties(CurrentProcess.RootNodeProcessName, CurrentProcess, PicProcessNameImage)
        ' An image owned by the picture box is kept; only the local bitmap is disposed.
        If PicProcessNameImage IsNot MainWindow.FillinContent.PicProcessName.Image Then PicProcessNameImage.Dispose()
        PicProcessNameImage = Nothing   ' Gibt das Bitmap frei

        ' If the measured name is taller than its box, the box grows and the purpose field gives
        ' up space; e.g. height 80 in a 23 box gives extendHeight 57, capped to 38, so the box
        ' becomes 80, and the purpose field moves down 38 and shrinks by 38.
        If CInt(CurrentProcess.RootNodeProcessName.FormatHeight) > MainWindow.FillinContent.PicProcessName.Height Then
            Dim extendHeight As Integer = CInt(CurrentProcess.RootNodeProcessName.FormatHeight) - MainWindow.FillinContent.PicProcessName.Height
            If extendHeight > 38 Then extendHeight = 38
            MainWindow.FillinContent.PicProcessName.Height = CInt(CurrentProcess.RootNodeProcessName.FormatHeight)
            MainWindow.FillinContent.PicPurposeField.Top = MainWindow.FillinContent.PicPurposeField.Top + extendHeight
            MainWindow.FillinContent.PicPurposeField.Height = MainWindow.FillinContent.PicPurposeField.Height - extendHeight
        End If


        'Parse process purpose
        Dim layoutStringPurpose = getLayoutAreaString("StyleDefinitions.GQ", CurrentProcess, LayoutAreaPart.Main.ToString())
        CurrentProcess.RootNodeProcessPurpose = Parser.ParseLayoutTextToTree(layoutStringPurpose, New LayoutNode)

        setProcessPurposeRootLayout(CurrentProcess)

        Dim PicProcessPurposeImage As Image
        If MainWindow.FillinContent.PicProcessPurpose.Image Is Nothing Then
            With MainWindow.FillinContent.PicProcessPurpose
                Dim width As Integer = .Width ' Je nach Zeitpunkt kann .Width oder .Height auch 0 sein (noch nicht
                Dim height As Integer = .Height ' initialisiert).
                ' Bitmap throws an ArgumentException for a zero width or height, so both are
                ' raised to at least 1.
                If width = 0 Then width = 1
                If height = 0 Then height = 1
                PicProcessPurposeImage = New System.Drawing.Bitmap(width, height)
            End With
        Else
            PicProcessPurposeImage = MainWindow.FillinContent.PicProcessPurpose.Image
        End If
        Parser.DefineFinalNodeProperties(CurrentProcess.RootNodeProcessPurpose, CurrentProcess, PicProcessPurposeImage)

        ' Dito wie oben beim Namensfeld
        If CInt(CurrentProcess.RootNodeProcessPurpose.FormatHeight) > MainWindow.FillinContent.PicPurposeField.Height Then

            ' Zunächst mal wird die ScrollbarPurposeField neben das PicProcessPurpose-Feld gesetzt
            Dim ScrollbarPurposeFieldWidth = MainWindow.FillinContent.ScrollBarPurposeField.Width
            Dim PurposeFieldWidth = MainWindow.FillinContent.PicPurposeField.Width - ScrollbarPurposeFieldWidth
            MainWindow.FillinContent.PicProcessPurpose.Width = PurposeFieldWidth
            MainWindow.FillinContent.ScrollBarPurposeField.Visible = True
            MainWindow.FillinContent.ScrollBarPurposeField.BringToFront()

            ' Jetzt wieder den Text mit der neuen Werte parsen
            With MainWindow.FillinContent.PicProcessPurpose
                If .Height = 0 Then .Height = 1
                ' The first measuring bitmap is disposed unless it belongs to the picture box, and
                ' a new one at the narrower width replaces it.
                If PicProcessPurposeImage IsNot .Image Then PicProcessPurposeImage.Dispose()
                PicProcessPurposeImage = New Bitmap(MainWindow.FillinContent.PicProcessPurpose.Width, MainWindow.FillinContent.PicProcessPurpose.Height)
            End With
            ' Größeneigenschaften vorher zurücksetzen, weil das Bild seit dem ersten
            ' Setzen bereits alle Eigenschaften hat und diese als Initialwert hergenommen
            ' werden, was dazu führt, daß die Zweckwerte von der Designphase an genommen
            ' werden.
            CurrentProcess.RootNodeProcessPurpose.FormatHeight = CStr(0)
            CurrentProcess.RootNodeProcessPurpose.FormatWidth = CStr(0)
            ' Measuring again at the new width sets the purpose tree's final height and width.
            Parser.DefineFinalNodeProperties(CurrentProcess.RootNodeProcessPurpose, CurrentProcess, PicProcessPurposeImage)

        Else
            ' When the purpose text fits, the scrollbar is hidden and PicProcessPurpose keeps its
            ' width.
            MainWindow.FillinContent.ScrollBarPurposeField.Visible = False
            MainWindow.FillinContent.PicPurposeField.Refresh()
        End If
        ' Same ownership rule as for the name image: only a bitmap created in this method is
        ' disposed.
        If PicProcessPurposeImage IsNot MainWindow.FillinContent.PicProcessPurpose.Image Then PicProcessPurposeImage.Dispose()

        MainWindow.FillinContent.PicProcessName.Visible = True
        MainWindow.FillinContent.PicProcessName.Refresh()
        MainWindow.FillinContent.PicProcessPurpose.Visible = True
        MainWindow.FillinContent.PicProcessPurpose.Refresh()
        MainWindow.FillinContent.ScrollBarPurposeField.Refresh()


        'load user input and field definition objects
        Dim AssessedProcess As New Torrelio.QuestTool.Assessment.UserInput.AssessedProcessEntry
        AssessedProcess.ProcessId = CurrentProcess.ProcessId

        Dim treeHashtable = New Hashtable()


        Dim treeisEmpty = True

        Dim entryIndex As Integer
        ' The first GQuserValues list and its entry at index 0 are read; entryIndex is never
        ' assigned, so it stays 0.
        Dim GQuserValues = DirectCast(QTOAssessment.UserData.UserDataListGQ.GQuserValues(0), GQuserValues)
        Dim UserValueListEntry = DirectCast(GQuserValues.UserValueListEntry(entryIndex), UserValueListEntry)

        Dim UserValue = UserValueListEntry.Value

        Dim userFieldsHashtable As UserField

        ' Any exception from the user field lookup is caught and ignored, so loading continues.
        Try
            userFieldsHashtable = DirectCast(QTOAssessment.UserFields _
                .UserFieldsList(UserValue.UserFieldId), UserField)
        Catch ex As Exception

        End Try

        ' The main body of the pane is built last, after QTOCurrentProcess and both root trees
        ' exist.
        createFillInPaneImage(Parser, processObject)

        ' The loaded GQ becomes the first entry of the last-processes list; the recent files list
        ' is saved only when its first entry is the open assessment.
        QTOUserSettings.LastProcesses(0) = QTOCurrentProcess.ProcessId
        If QTOUserSettings.RecentFiles(0).Equals(QTOAssessment.AssessmentPath) Then SaveRecentFilesList()
        MainWindow.FillinContent.PicInfoNotesPane.Visible = True
        ' Controls are copied to the second pane only when split screen is on, before that pane is
        ' shown again.
        If UserSettings.ShowSplitScreen Then FillInGui.copyControlsForSplitScreen(CurrentProcess)
        MainWindow.FillinContent.PicInfoNotesPaneSecond.Visible = True
        SetMouseNormal()

        Parser = Nothing

    End Sub


    Public Sub ResetChart() Implements IQuestToolOperator.ResetChart
        If QTOChartingEngine IsNot Nothing Then
            ' Does nothing when no charting engine exists.
            QTOChartingEngine.ResetChartData()
        End If
    End Sub

    ''' <summary>
    ''' loads the content of a preview process
    ''' </summary>
    ''' <param name="processId"></param>
    ''' <remarks></remarks>
    Public Sub LoadCurrentPreviewProcess(ByVal processId As String) Implements IQuestToolOperator.LoadCurrentPreviewProcess
        ' Nothing is loaded without an assessment.
        If IsNothing(QTOAssessment) Then Exit Sub

        ' As in the fill-in path, the description pane is shown and its hide timer stopped while
        ' content is rebuilt; the timer may be restarted at the end.
        If Not ActivationFeatures.FeatureViewAllProcesses Then
            PrepareGui.switchPicDescription(True)
            MainWindow.TimerHidePicPrepare.Stop()
        End If

        ' The old preview process is disposed, and the variable is replaced a few lines later.
        If QTOPreviewProcess IsNot Nothing Then
            QTOPreviewProcess.Dispose()
        End If

        ' remove all children from the picDescription-Panel so that when switching from process
        ' "concept" to another process, the old content is not refreshed when scrolling
        For i = MainWindow.PrepareContent.picDescription.Controls.Count - 1 To 0 Step -1
            Dim ctrl As Control = CType(MainWindow.PrepareContent.picDescription.Controls(i), Control)
            ctrl.Dispose()
            ctrl = Nothing
        Next

        Dim processObject As StandardTextsProcessDimension.Process

        ' The process is looked up by id; if it is not found the method exits with the pane
        ' already emptied and the old preview disposed.
        processObject = CType(QTOAssessment.StandardTextsPD.Processes(processId), StandardTextsProcessDimension.Process)
        If processObject Is Nothing Then Exit Sub

        MainWindow.PrepareContent.picDescription.Visible = False
        MainWindow.PrepareContent.picDescription.Refresh()
        ' The panel is hidden, moved to the top and the scrollbar reset, so the new description
        ' opens scrolled to the start.
        MainWindow.PrepareContent.picDescription.Top = 0

        MainWindow.PrepareContent.ScrollBarPrepareWindow.Value = MainWindow.PrepareContent.ScrollBarPrepareWindow.Minimum

        Dim CurrentProcess As New Torrelio.QuestTool.GuiParsing.CurrentPreviewProcess
        CurrentProcess.ProcessId = processObject.ProcessId

        ' Area strings from the process layout definition are added first, then those from the
        ' capability layout definition, onto the same preview process.
        CurrentProcess = CType(addAreaStringToCurrentProcess(CurrentProcess, QTOAssessment.LayoutDefinitionPD), Torrelio.QuestTool.GuiParsing.CurrentPreviewProcess)
        CurrentProcess = CType(addAreaStringToCurrentProcess(CurrentProcess, QTOAssessment.LayoutDefinitionCD), Torrelio.QuestTool.GuiParsing.CurrentPreviewProcess)

        QTOPreviewProcess = CurrentProcess

        ' The parser gets the operator as its context; it is dropped once the description image is
        ' built.
        Dim Parser As New QuestToolHtmlParser(Me)

        createDescriptionPaneImage(Parser, processObject)

        MainWindow.PrepareContent.picDescription.Visible = True
        MainWindow.PrepareContent.picDescription.Refresh()

        Parser = Nothing
        ' The hide timer restarts only when the feature is not active, at least three sorted
        ' processes exist, and processId is none of the entries at positions 1 to 3.
        If Not ActivationFeatures.FeatureViewAllProcesses AndAlso QTOSortedProcesses.Count >= 3 Then
            If Not (processId.Equals(QTOSortedProcesses(1)) Or processId.Equals(QTOSortedProcesses(2)) Or processId.Equals(QTOSortedProcesses(3))) Then
                MainWindow.TimerHidePicPrepare.Start()
                Logger.log(Me).Debug("prepare timer started at: " & System.DateTime.Now.Second & ":" & System.DateTime.Now.Millisecond)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads a GQ into the preview pane in the same way, but builds the process object from the
    ''' name without a lookup, uses only the GQ layout definition and never restarts the hide timer.
    ''' </summary>
    Public Sub LoadCurrentPreviewGQ(ByVal GQname As String) Implements IQuestToolOperator.LoadCurrentPreviewGQ

        If IsNothing(QTOAssessment) Then Exit Sub

        If Not ActivationFeatures.FeatureViewAllProcesses Then
            PrepareGui.switchPicDescription(True)
            MainWindow.TimerHidePicPrepare.Stop()
        End If

        If QTOPreviewProcess IsNot Nothing Then
            QTOPreviewProcess.Dispose()
        End If
        ' remove all children from the picDescription-Panel so that when switching from process
        ' "concept" to another process, the old content is not refreshed when scrolling
        For i = MainWindow.PrepareContent.picDescription.Controls.Count - 1 To 0 Step -1
            Dim ctrl As Control = CType(MainWindow.PrepareContent.picDescription.Controls(i), Control)
            Logger.log(Me).Debug("Disposing ctrl with name: " & ctrl.Name)
            ctrl.Dispose()
            ctrl = Nothing
        Next

        ' A new Process object carrying only the GQ name is passed on, since the lookup that
        ' LoadCurrentPreviewProcess does is skipped here.
        Dim processObject As New StandardTextsProcessDimension.Process
        processObject.ProcessId = GQname


        MainWindow.PrepareContent.picDescription.Visible = False
        MainWindow.PrepareContent.picDescription.Refresh()
        MainWindow.PrepareContent.picDescription.Top = 0

        MainWindow.PrepareContent.ScrollBarPrepareWindow.Value = MainWindow.PrepareContent.ScrollBarPrepareWindow.Minimum

        Dim CurrentProcess As New Torrelio.QuestTool.GuiParsing.CurrentPreviewProcess
        CurrentProcess.ProcessId = GQname

        ' Only the GQ layout definition supplies area strings for a GQ preview.
        CurrentProcess = CType(addAreaStringToCurrentProcess(CurrentProcess, QTOAssessment.LayoutDefinitionGQ), Torrelio.QuestTool.GuiParsing.CurrentPreviewProcess)

        QTOPreviewProcess = CurrentProcess

        Dim Parser As New QuestToolHtmlParser(Me)

        createDescriptionPaneImage(Parser, processObject)

        MainWindow.PrepareContent.picDescription.Visible = True

        MainWindow.PrepareContent.picDescription.Refresh()

        Parser = Nothing

    End Sub

#Region "helper functions: create pane image"
    ''' <summary>
    ''' Builds the full fill-in layout string as header, process text, capability blocks, a spacer
    ''' and footer, then parses, measures and renders it into a buffered image.
    ''' </summary>
    Private Sub createFillInPaneImage(ByVal Parser As QuestToolHtmlParser, ByVal processObject As StandardTextsProcessDimension.Process)

        Dim mainAreaString As String

        Dim layoutStringFillIn As String
        Dim CDheaderLayoutContent As String
        Dim CDmainLayoutContent As String
        Dim CDfooterLayoutContent As String
        Dim sb_CD As StringBuilder
        Dim i As Integer
        Dim layoutString As String = ""

        Dim layoutStringHeader As String
        Dim layoutStringFooter As String

        ' An id ending in .GQ takes its outer header and footer from StyleDefinitions.GQ; any
        ' other id uses StyleDefinitions.PD.
        If processObject.ProcessId.EndsWith(".GQ") Then
            layoutStringHeader = getLayoutAreaString("StyleDefinitions.GQ", QTOCurrentProcess, LayoutAreaPart.Header.ToString())
            layoutStringFooter = getLayoutAreaString("StyleDefinitions.GQ", QTOCurrentProcess, LayoutAreaPart.Footer.ToString())
        Else
            layoutStringHeader = getLayoutAreaString("StyleDefinitions.PD", QTOCurrentProcess, LayoutAreaPart.Header.ToString())
            layoutStringFooter = getLayoutAreaString("StyleDefinitions.PD", QTOCurrentProcess, LayoutAreaPart.Footer.ToString())
        End If

        '######### PART I: Beschreibungstext ###########
        Dim PDmainLayoutContent As String
        Dim PDfooterLayoutContent As String


        ' A GQ uses its own layout areas for the description text, while every other process
        ' shares the areas of AnyPD.PD.
        If processObject.ProcessId.EndsWith(".GQ") Then
            PDmainLayoutContent = getLayoutAreaString(processObject.ProcessId, QTOCurrentProcess, LayoutAreaPart.Main.ToString())
            layoutStringFillIn = getLayoutAreaString(processObject.ProcessId, QTOCurrentProcess, LayoutAreaPart.Header.ToString())
            PDfooterLayoutContent = getLayoutAreaString(processObject.ProcessId, QTOCurrentProcess, LayoutAreaPart.Footer.ToString())
        Else
            PDmainLayoutContent = getLayoutAreaString("AnyPD.PD", QTOCurrentProcess, LayoutAreaPart.Main.ToString())
            layoutStringFillIn = getLayoutAreaString("AnyPD.PD", QTOCurrentProcess, LayoutAreaPart.Header.ToString())
            PDfooterLayoutContent = getLayoutAreaString("AnyPD.PD", QTOCurrentProcess, LayoutAreaPart.Footer.ToString())
        End If


        ' The process text is built from header, main and footer, in that order, before its field
        ' tags are replaced.
        Dim sb_PD As New StringBuilder
        sb_PD.Append(layoutStringFillIn)
        sb_PD.Append(PDmainLayoutContent)
        sb_PD.Append(PDfooterLayoutContent)
        mainAreaString = sb_PD.ToString()

        ' Field tags are filled in from the current process and the process object once, over the
        ' whole joined string.
        mainAreaString = replaceFieldTagLayoutAreaPD(mainAreaString, QTOCurrentProcess, processObject, "")

        '########## PART II: capabilityDimension ############

        CDmainLayoutContent = getLayoutAreaString("AnyCD.CD", QTOCurrentProcess, LayoutAreaPart.Main.ToString())

        CDheaderLayoutContent = getLayoutAreaString("AnyCD.CD", QTOCurrentProcess, LayoutAreaPart.Header.ToString())

        CDfooterLayoutContent = getLayoutAreaString("AnyCD.CD", QTOCurrentProcess, LayoutAreaPart.Footer.ToString())

        ' The capability header, main and footer form one template that is filled in again for
        ' each process attribute that qualifies.
        Dim sb_CD_comp As New StringBuilder
        sb_CD_comp.Append(CDheaderLayoutContent)
        sb_CD_comp.Append(CDmainLayoutContent)
        sb_CD_comp.Append(CDfooterLayoutContent)

        Dim CDAreaString As String = sb_CD_comp.ToString()

        'mainAreaString shouldn't be sorted
        i = 0

        ' ... but the next loop should
        sb_CD = New StringBuilder
        Dim pair As DictionaryEntry
        Dim sortedEntries = New SortedList
        Dim currentCapLevel As String

        Dim processAttr As StandardTextsCapabilityDimension.ProcessAttrib

        ' GQ ids get no capability blocks, so buffer stays empty for them.
        If Not processObject.ProcessId.EndsWith(".GQ") Then
            For Each pair In QTOAssessment.StandardTextsCD.ProcessAttributes



                processAttr = CType(pair.Value, StandardTextsCapabilityDimension.ProcessAttrib)
                ' The newline is appended before the filter, so each attribute adds one, even when
                ' it is skipped, and all these newlines come before the sorted blocks.
                sb_CD.Append(Environment.NewLine)


                Dim attrSliderId As String = processAttr.Belongs2slider
                ' The level defaults to 1 when no slider matches Belongs2slider, and such an
                ' attribute is then skipped by the check below.
                Dim capLevel As String = 1
                ' CapLevel des Sliders ermitteln

                For j = 0 To QTOAssessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1
                    ' The first slider whose id equals the attribute's slider id gives the
                    ' capability level.
                    Dim sliderEntry As GlobalSettings.Slider = CType(QTOAssessment.GlobalAssessmentSettings.Sliders.Slider(j), Slider)

                    If sliderEntry.SliderId.Equals(attrSliderId) Then
                        capLevel = CStr(sliderEntry.CapLevel)
                        Exit For ' Gleich rausspringen, wenn slider-id gefunden
                    End If
                Next j

                ' Ist die aktuelle Fähigkeitsstufe kleiner oder gleich dem Maxima aus dem Status-Button?
                currentCapLevel = GetUserValue("CLmax", processObject.ProcessId, processObject.ProcessId)
                If String.IsNullOrEmpty(currentCapLevel) Then
                    currentCapLevel = QTOUserSettings.MaxAssessedCapabilityLevel
                End If

                ' Both sides are compared as strings, so only levels above "1" and not above the
                ' current maximum get a block.
                If capLevel <= currentCapLevel And capLevel > "1" Then

                    Dim stringSort As String = replaceFieldTagLayoutAreaCD(CDAreaString, QTOCurrentProcess, processAttr, processObject, "")

                    ' The SortedList orders blocks by the attribute's key; keys come from the
                    ' ProcessAttributes dictionary, so they are distinct.
                    sortedEntries.Add(pair.Key, stringSort)

                    i += 1
                End If

            Next pair


            ' Blocks are appended in key order, not in the order the dictionary was enumerated.
            For j = 0 To sortedEntries.Count - 1
                Dim myString As String = CStr(sortedEntries.GetByIndex(j))  ' liefert einen Eintrag pro Durchlauf, also von 0 bis Count - 1
                sb_CD.Append(myString)
            Next


        End If

        Dim buffer As String = sb_CD.ToString()

        ' Final layout: style header, process text, newline, capability blocks, newline, %nbsp;
        ' spacer, newline, style footer.
        Dim Slider As StringBuilder = New StringBuilder()
        Slider.Append(layoutStringHeader)                     'header
        Slider.Append(mainAreaString)
        Slider.Append(Environment.NewLine)
        Slider.Append(buffer)
        Slider.Append(Environment.NewLine)
        Slider.Append("%nbsp;")
        Slider.Append(Environment.NewLine)
        Slider.Append(layoutStringFooter)               'footer

        layoutString = Slider.ToString()

        ' The layout string is kept on the process before it is parsed into the root tree.
        QTOCurrentProcess.LayoutString = layoutString

        QTOCurrentProcess.RootNode = Parser.ParseLayoutTextToTree(QTOCurrentProcess.LayoutString, New LayoutNode)
        ' Design settings go on the root before measuring, with the notes pane width as the
        ' maximum width.
        setDesignProperties(QTOCurrentProcess.RootNode, QTOToolSettings.DesignSettings, CStr(MainWindow.FillinContent.PicInfoNotesPane.Width))


        ' The bitmap matches the notes pane size and serves only for measuring; it is disposed
        ' right after DefineFinalNodeProperties.
        Dim InfonotesPaneImage As New Bitmap(MainWindow.FillinContent.PicInfoNotesPane.Width, MainWindow.FillinContent.PicInfoNotesPane.Height)
        Dim startdate = System.DateTime.Now
        Parser.DefineFinalNodeProperties(QTOCurrentProcess.RootNode, QTOCurrentProcess, InfonotesPaneImage)
        Logger.log(Me).Debug("DefineProps needed: " & System.DateTime.Now.Subtract(startdate).Seconds & ":" & System.DateTime.Now.Subtract(startdate).Milliseconds)
        InfonotesPaneImage.Dispose()

        InfonotesPaneImage = Nothing

        ' Picture box sizes come from the measured body height, the description panel height and
        ' the measured purpose height.
        PicBoxDrawing.definePictureBoxSizes(CInt(QTOCurrentProcess.RootNode.FormatHeight), MainWindow.PrepareContent.picDescription.Height, CInt(QTOCurrentProcess.RootNodeProcessPurpose.FormatHeight))

        ' The rendered fill-in image is kept on QTOCurrentProcess for drawing into the notes pane.
        QTOCurrentProcess.BufferedFillInImage = PicBoxDrawing.createBufferedImage(MainWindow.FillinContent.PicInfoNotesPane, CurrentProcess.RootNode, "fillin")


    End Sub

#End Region

End Class
