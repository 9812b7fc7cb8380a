' Renders the layout-node trees of the fill-in, preview and second-screen views onto off-screen
' bitmaps, and lays interactive WinForms controls over the target picture boxes. Paint handlers
' either walk a tree into a fresh bitmap of the box's size and copy it to the paint surface, or
' copy a bitmap already stored on the current process object; createBufferedImage can produce such
' bitmaps. Each walk starts at an entry method that resets a popup-label counter, then recurses
' depth-first through the children. Along the way it inherits font face, size, style flags and
' colour from parent nodes, wraps text wider than a node's maximum width, and creates or reuses
' underlined popup labels and input controls. The search text in match and the node list set by
' SetHighlightDict make drawHighlight paint yellow boxes behind matching text before that text is
' drawn.
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.SupportingControls
Imports Torrelio.QuestTool.UserControls
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.MainWindowDependent
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolSettings
Imports System.Drawing.Drawing2D
Imports Torrelio.QuestTool.GuiParsing

Namespace MainWindowDependent

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' the idea of this class is to summarise methods related to drawing
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Class PicBoxDrawing

#Region "fields"

        ''' <summary>
        ''' Source of every process, assessment, user-data and text lookup made while drawing. It is
        ''' set once by the constructor and read by every drawing method.
        ''' </summary>
        Private assTool As IQuestToolOperator
        ''' <summary>
        ''' Running number for popup-label keys in the fill-in view. drawChildNode and
        ''' drawChildNodeSecondScreen reset it to 1, and only drawChildNodeRecursive increments it,
        ''' once per popup line.
        ''' </summary>
        Private popupLabelIndexer As Integer = 1
        ''' <summary>
        ''' Separate running number for the preview's popup keys, reset by drawPreviewChildNode.
        ''' Drawing the description pane therefore never shifts the numbering of fill-in labels.
        ''' </summary>
        Private popupLabelIndexerForPreview As Integer = 1
        ''' <summary>
        ''' Nodes whose text gets search highlighting; drawHighlight does nothing for a node that is
        ''' not in this list. It is filled only through SetHighlightDict.
        ''' </summary>
        Private _highlightlist As List(Of LayoutNode)
        ''' <summary>
        ''' Current search text, shared by drawHighlight and the RTF box highlighting. Both
        ''' lower-case it and use it as a regular-expression pattern. Its measured size also gives
        ''' the width and height of each highlight rectangle.
        ''' </summary>
        Public match As String

        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' Gets or sets the searchmatch.
        ''' </summary>
        ''' <value>The searchmatch.</value>
        ''' ----------------------------------------------------------------------------
        Public Property searchmatch As String
            Get
                ' searchmatch and match share one storage, so a write through either one is seen
                ' by all the highlighting code.
                Return match
            End Get
            Set(value As String)
                match = value
            End Set
        End Property


#End Region

#Region "ctors"

        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        ''' ----------------------------------------------------------------------------
        Public Sub New(ByRef assTool As IQuestToolOperator)

            ' ----- Set the PicBoxDrawing class object to interact with the CoreAssessmentData class
            Me.assTool = assTool
            ' The highlight list and the search text start empty, so nothing is highlighted until
            ' both are set.
            _highlightlist = New List(Of LayoutNode)
            searchmatch = ""
        End Sub

#End Region

#Region "public methods "
        ''' <summary>
        ''' Replaces the whole highlight set with the given items. Each item must be a LayoutNode.
        ''' The list is cleared first, so an item of another type makes CType throw part way
        ''' through, leaving only the items before it in the set.
        ''' </summary>
        Public Sub SetHighlightDict(highlightlist As List(Of Object))

            _highlightlist.Clear()

            Dim o As Object
            For Each o In highlightlist
                _highlightlist.Add(CType(o, LayoutNode))
            Next

        End Sub

        ''' ------------------------------------------------------------------------------
        ''' <summary>
        ''' Purpose: Create Bitmap, in the Bitmaps Dimensions
        ''' The Bitmap is created in the size of the picturebox - that shall be drawn in.
        ''' </summary>
        ''' <param name="pictureBoxToDrawOn">could be the promptpicture, the originalprompt
        ''' picture or the Fullscreen</param>
        ''' <returns>Bitmap</returns>
        ''' ------------------------------------------------------------------------------
        Public Function createBufferedImage(ByVal pictureBoxToDrawOn As Control, ByVal rootNode As LayoutNode, ByVal whichOne As String) As Image


            Dim bufferedBitmap As Image
            Dim pb1 As PictureBox

            ' The Control argument is converted to PictureBox because the drawing walks take a
            ' PictureBox. A control of any other type makes this assignment throw
            ' InvalidCastException before any mode is checked. A Nothing argument passes through
            ' as Nothing.
            pb1 = pictureBoxToDrawOn

            ' whichOne picks the view. "fillin" draws the current fill-in process, "prepare" only
            ' allocates a bitmap, and "secondscreen" draws the second-screen process. Each mode
            ' returns Nothing when its process or the target box is missing, and any other string
            ' returns Nothing at once.
            If whichOne = "fillin" Then
                If assTool.CurrentProcess IsNot Nothing Then
                    If pictureBoxToDrawOn IsNot Nothing Then


                        'create bitmap image in the dimensions
                        bufferedBitmap = New Bitmap(pictureBoxToDrawOn.Width, pictureBoxToDrawOn.Height)

                        'start bufferstopwatch
                        Dim checktime As DateTime = DateTime.Now

                        ' Draws rootNode with the current fill-in process into the new bitmap.
                        ' Popup labels and input controls are placed on pb1 as a side effect, so
                        ' building this image also changes the box's child controls. The time
                        ' since checktime is handed to printTime afterwards.
                        drawChildNode(rootNode, assTool.CurrentProcess, pb1, bufferedBitmap)
                        'get duration
                        printTime("Child Draw needed", checktime)
                    Else
                        ' No target box means no bitmap; the caller must handle Nothing.
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            ElseIf whichOne = "prepare" Then
                ' In this mode the bitmap is returned blank, at the box's size, because nothing is
                ' drawn onto it. The description pane's content comes from drawDescriptionPane,
                ' which draws into its own bitmap.
                If assTool.CurrentPreviewProcess IsNot Nothing Then
                    If pictureBoxToDrawOn IsNot Nothing Then

                        bufferedBitmap = New Bitmap(pictureBoxToDrawOn.Width, pictureBoxToDrawOn.Height)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            ElseIf whichOne = "secondscreen" Then
                ' Needs a second-screen process as well as a target box; either one missing gives
                ' Nothing.
                If assTool.CurrentSecondScreenProcess IsNot Nothing Then
                    If pictureBoxToDrawOn IsNot Nothing Then
                        'create bitmap image in the dimensions
                        bufferedBitmap = New Bitmap(pictureBoxToDrawOn.Width, pictureBoxToDrawOn.Height)

                        'start bufferstopwatch
                        Dim checktime As DateTime = DateTime.Now

                        ' Same as the fill-in branch but with the second-screen walk. That walk
                        ' draws text only and adds no popup labels or input controls to pb1.
                        drawChildNodeSecondScreen(rootNode, assTool.CurrentSecondScreenProcess, pb1, bufferedBitmap)
                        'get duration
                        printTime("Child Draw Second Screen needed", checktime)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If

            Else
                ' An unrecognised mode string gives Nothing, not an exception.
                Return Nothing
            End If

            ' This method keeps no reference to the bitmap it returns; whatever the caller does
            ' with it, such as storing it on a process object, happens outside.
            Return bufferedBitmap

        End Function

        ''' <summary>
        ''' Paint handler for the description pane. Unlike the info-notes and second-screen panes,
        ''' it rebuilds its image on every paint. A new bitmap the size of picDescription is drawn
        ''' from the preview process's root node and copied to the paint surface at 0,0. Without a
        ''' preview process nothing is painted.
        ''' </summary>
        Public Sub drawDescriptionPane(e As PaintEventArgs)


            If e IsNot Nothing Then
                If assTool.CurrentPreviewProcess IsNot Nothing Then


                    'create Graphics environment
                    Dim graphicArea As Graphics
                    graphicArea = e.Graphics


                    'create OffscreenBitmap with the same width/height of the visible picturebox 
                    Dim OffscreenBitmap As Image = New Bitmap(MainWindow.PrepareContent.picDescription.Width, MainWindow.PrepareContent.picDescription.Height)

                    ' Goes through drawPreviewChildNode so the preview popup counter restarts at 1
                    ' on each paint. The same keys then come up again, and the labels made by
                    ' earlier paints are reused instead of duplicated.
                    drawPreviewChildNode(assTool.CurrentPreviewProcess.RootNode, assTool.CurrentPreviewProcess, MainWindow.PrepareContent.picDescription, OffscreenBitmap)

                    'draw OffsreenBitmap 'pb_FullScreen'-PictureBox
                    graphicArea.DrawImage(OffscreenBitmap, 0, 0)

                End If

            End If

        End Sub

        ''' <summary>
        ''' Paint handler for the process-name box. It draws the fill-in process's
        ''' RootNodeProcessName tree into a bitmap the size of PicProcessName, then copies the
        ''' bitmap to the paint surface. Nothing is painted when the event args, the process or that
        ''' root node is missing.
        ''' </summary>
        Public Sub drawProcessNameField(e As PaintEventArgs)

            If e IsNot Nothing Then

                If assTool.CurrentProcess IsNot Nothing Then

                    If assTool.CurrentProcess.RootNodeProcessName IsNot Nothing Then

                        'create Graphics environment
                        Dim graphicArea As Graphics
                        graphicArea = e.Graphics


                        'create OffscreenBitmap with the same width/height of the visible picturebox 
                        Dim OffscreenBitmap As Image = New Bitmap(MainWindow.FillinContent.PicProcessName.Width, MainWindow.FillinContent.PicProcessName.Height)

                        ' Each call of drawChildNode restarts the popup counter. The keys carry the
                        ' box name, so the name box's labels do not take over those of the other
                        ' fill-in boxes in the process's popup table.
                        drawChildNode(assTool.CurrentProcess.RootNodeProcessName, assTool.CurrentProcess, MainWindow.FillinContent.PicProcessName, OffscreenBitmap)


                        'draw OffsreenBitmap 'pb_FullScreen'-PictureBox
                        graphicArea.DrawImage(OffscreenBitmap, 0, 0)

                    End If

                End If

            End If


        End Sub


        ''' <summary>
        ''' Same pattern as drawProcessNameField for the purpose box, using RootNodeProcessPurpose
        ''' and PicProcessPurpose. drawChildNode resets the counter and its keys carry this box's
        ''' Name, so labels here are numbered from 1 separately from those of the other boxes.
        ''' </summary>
        Public Sub drawPurposeField(e As PaintEventArgs)

            If e IsNot Nothing Then

                If assTool.CurrentProcess IsNot Nothing Then

                    If assTool.CurrentProcess.RootNodeProcessPurpose IsNot Nothing Then


                        'create Graphics environment
                        Dim graphicArea As Graphics
                        graphicArea = e.Graphics


                        'create OffscreenBitmap with the same width/height of the visible picturebox 
                        Dim OffscreenBitmap As Image = New Bitmap(MainWindow.FillinContent.PicProcessPurpose.Width, MainWindow.FillinContent.PicProcessPurpose.Height)

                        drawChildNode(assTool.CurrentProcess.RootNodeProcessPurpose, assTool.CurrentProcess, MainWindow.FillinContent.PicProcessPurpose, OffscreenBitmap)


                        'draw OffsreenBitmap 'pb_FullScreen'-PictureBox
                        graphicArea.DrawImage(OffscreenBitmap, 0, 0)

                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Paint handler for the info-notes pane. It does no layout work: it only copies the
        ''' fill-in process's BufferedFillInImage at 0,0. What appears is whatever image was last
        ''' stored there, and nothing is painted until one is stored. createBufferedImage with
        ''' "fillin" returns such an image but does not store it itself.
        ''' </summary>
        Public Sub drawInfoNotesPane(e As PaintEventArgs)
            If e IsNot Nothing Then

                If assTool.CurrentProcess IsNot Nothing Then

                    ' Without a stored image the pane is left as the control paints it by default.
                    If assTool.CurrentProcess.BufferedFillInImage IsNot Nothing Then


                        'create Graphics environment
                        Dim graphicArea As Graphics
                        graphicArea = e.Graphics

                        'draw the buffered fill-in image
                        graphicArea.DrawImage(assTool.CurrentProcess.BufferedFillInImage, 0, 0)

                    End If

                End If

            End If


        End Sub

        ''' <summary>
        ''' Paint handler for the second screen, following the info-notes pattern. It copies
        ''' CurrentSecondScreenProcess.BufferedImage at 0,0 and paints nothing when the process or
        ''' that image is missing.
        ''' </summary>
        Public Sub drawSecondScreen(e As PaintEventArgs)


            If e IsNot Nothing Then

                If assTool.CurrentSecondScreenProcess IsNot Nothing Then


                    If assTool.CurrentSecondScreenProcess.BufferedImage IsNot Nothing Then


                        'create Graphics environment
                        Dim graphicArea As Graphics
                        graphicArea = e.Graphics


                        graphicArea.DrawImage(assTool.CurrentSecondScreenProcess.BufferedImage, 0, 0)

                    End If

                End If

            End If

        End Sub


        ''' <summary>
        ''' Same as drawSecondScreen but copies the process's BufferedImageOne. No drawing walk runs
        ''' here, so the picture changes only when a new image is stored on the process.
        ''' </summary>
        Public Sub drawSecondScreenOne(e As PaintEventArgs)

            If e IsNot Nothing Then

                If assTool.CurrentSecondScreenProcess IsNot Nothing Then

                    If assTool.CurrentSecondScreenProcess.BufferedImageOne IsNot Nothing Then


                        Dim graphicArea As Graphics
                        graphicArea = e.Graphics

                        'draw the buffered image
                        graphicArea.DrawImage(assTool.CurrentSecondScreenProcess.BufferedImageOne, 0, 0)

                    End If

                End If

            End If


        End Sub

        ''' <summary>
        ''' Same as drawSecondScreen but copies BufferedImageTwo. The process must exist and hold
        ''' that image, otherwise nothing is painted.
        ''' </summary>
        Public Sub drawSecondScreenTwo(e As PaintEventArgs)

            If e IsNot Nothing Then

                If assTool.CurrentSecondScreenProcess IsNot Nothing Then


                    If assTool.CurrentSecondScreenProcess.BufferedImageTwo IsNot Nothing Then


                        'create Graphics environment
                        Dim graphicArea As Graphics
                        graphicArea = e.Graphics

                        'draw the buffered image
                        graphicArea.DrawImage(assTool.CurrentSecondScreenProcess.BufferedImageTwo, 0, 0)

                    End If

                End If
            End If

        End Sub

        ''' <summary>
        ''' Sets the heights of the drawing boxes. Both info-notes panes get the same fill-in
        ''' height, and the description pane and the purpose box each get their own value. The
        ''' process-name box keeps its height. Widths are left unchanged.
        ''' </summary>
        Public Sub definePictureBoxSizes(ByVal fillInPictureHeight As Integer, ByVal preparePictureHeight As Integer, ByVal picturePurposeHeight As Integer)


            MainWindow.FillinContent.PicInfoNotesPane.Height = fillInPictureHeight
            MainWindow.FillinContent.PicInfoNotesPaneSecond.Height = fillInPictureHeight
            MainWindow.PrepareContent.picDescription.Height = preparePictureHeight


            MainWindow.FillinContent.PicProcessPurpose.Height = picturePurposeHeight
            ' Runs after all four heights are set, so any scroll values it derives from the boxes
            ' see the new sizes.
            SetScrollBarValues()

        End Sub

#End Region


#Region "private methods "

        ''' ------------------------------------------------------------------------------
        ''' <summary>
        ''' Purpose: Resets the preview popup label indexer and starts drawing the preview
        ''' </summary>
        ''' <param name="parentNode">Layout element to be drawn</param>
        ''' <param name="activeProcess">Current preview</param>
        ''' <param name="boxToDrawOn">the picturebox of the description pane</param>
        ''' <param name="bufferedBitmap">the object to save the bitmap</param>
        ''' ------------------------------------------------------------------------------
        Private Sub drawPreviewChildNode(ByVal parentNode As LayoutNode, ByVal activeProcess As CurrentPreviewProcess, ByVal boxToDrawOn As PictureBox, ByVal bufferedBitmap As Image)

            ' ----- Set popupLabel indexer for the preview
            popupLabelIndexerForPreview = 1

            ' The counter was reset just above, so the first popup line of this walk gets the key
            ' PopupLabel.1. Each recursion level creates its own Graphics over bufferedBitmap.
            drawPreviewChildNodeRecursive(parentNode, activeProcess, boxToDrawOn, bufferedBitmap)

        End Sub

        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' Purpose: Draw the content of the preview nodes recursively
        ''' </summary>
        ''' <param name="parentNode">The node to be drawn on the screen</param>
        ''' <param name="activeProcess">the current preview process object</param>
        ''' <param name="boxToDrawOn">the description picturebox</param>
        ''' <param name="bufferedBitmap">The objects to save the bitmap</param>
        ''' ----------------------------------------------------------------------------
        Private Sub drawPreviewChildNodeRecursive(ByVal parentNode As LayoutNode, ByVal activeProcess As CurrentPreviewProcess, ByVal boxToDrawOn As PictureBox, ByVal bufferedBitmap As Image)

            ' Nothing is drawn while no assessment is loaded, because the text, user-field and
            ' user-data lookups below all go through assTool.Assessment.
            If assTool.Assessment IsNot Nothing Then

                'make sure all objectes exist
                If parentNode Is Nothing AndAlso activeProcess Is Nothing AndAlso boxToDrawOn Is Nothing And bufferedBitmap Is Nothing Then
                    Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)
                End If

                If parentNode IsNot Nothing Then

                    ' High-quality smoothing affects drawn lines such as the "hr" rule.
                    ' AntiAliasGridFit renders text antialiased and fitted to the pixel grid.
                    Dim bufferedGraphics As Graphics = Graphics.FromImage(bufferedBitmap)
                    bufferedGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
                    bufferedGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

                    Dim i As Integer
                    Dim childNode As LayoutNode
                    Dim nodeColor As Color
                    Dim standardProcess As StandardTextsProcessDimension.Process
                    Dim popUpIndicateValue As Integer
                    Dim nodeStringFont As Font
                    Dim nodeTextSize As SizeF
                    Dim processSpecPopup As String
                    Dim processSpecificText As ProcessSpecText
                    Dim lineIndex As Integer
                    Dim wrappedTextArray As ArrayList
                    Dim processSpecTextFont As Font
                    Dim popupLabelControlIndex As Integer
                    Dim popupLabelKey As String
                    Dim popupLabelYCoordinate As Single
                    Dim popupLabel As BufferedLabel
                    Dim nodeUserField As UserFieldDefinitions.UserField
                    Dim aProcess As AssessedProcessEntry
                    Dim predifinedValues As ArrayList
                    Dim uvEvidence As UserValue
                    Dim controlName As Control
                    Dim dataBindValue As String
                    Dim dataBindKey As String
                    Dim settingsProcess As StandardTextsProcessDimension.Process
                    Dim has2BeAnswered As String
                    Dim mappingValue As KeyVal
                    Dim processControlCombo As ComboBox
                    Dim controlIndex As Integer
                    Dim nodeContent As String

                    ' ----- Cycle through each child node of the current node
                    For i = 0 To parentNode.ChildNodes.Count - 1
                        ' A child is drawn only when both its width and height are above zero. The
                        ' recursive call after that check runs for every child, however, so the
                        ' children of a zero-size node are still visited and drawn.
                        childNode = parentNode.ChildNodes(i)

                        ' ----- Draw node if visible
                        If CType(childNode.FormatWidth, Integer) > 0 And CType(childNode.FormatHeight, Integer) > 0 Then

                            ' Resolved once per node by walking up to the first ancestor with a
                            ' defined colour whenever this node's colour is "undefined".
                            nodeColor = getNodeFGColor(childNode)
                            Select Case childNode.NodeType
                                Case "field"
                                    Select Case childNode.FieldType
                                        Case "prozessspezificText"
                                            ' Process-specific texts are looked up in the standard
                                            ' texts of the preview process by the node's content,
                                            ' object number and attribute number. The returned
                                            ' ProcessSpecText holds both the text and its
                                            ' PopupType.
                                            standardProcess = CType(assTool.Assessment.StandardTextsPD.Processes(activeProcess.ProcessId), StandardTextsProcessDimension.Process)
                                            processSpecificText = assTool.GetProcessSpecificText(standardProcess, childNode.Content, childNode.ObjectNumber, childNode.ProcessAttributeNumber)
                                            processSpecPopup = processSpecificText.ProcSpecText
                                            nodeStringFont = getNodeFontStyle(childNode)
                                            nodeTextSize = measureStringSize(processSpecPopup, nodeStringFont, bufferedBitmap, bufferedGraphics)
                                            ' ----- Additional space between popup label lines
                                            popUpIndicateValue = 0
                                            ' Any PopupType other than "PopupOnly" draws the text
                                            ' straight into the bitmap. "PopupOnly" text instead
                                            ' becomes clickable labels over the box, one per
                                            ' wrapped line.
                                            If Not processSpecificText.PopupType.Equals("PopupOnly") Then
                                                ' FormatMaxWidth is parsed as a Single. Text
                                                ' measured wider than it is wrapped; otherwise it is
                                                ' drawn in one call at the node's position.
                                                If nodeTextSize.Width > Single.Parse(childNode.FormatMaxWidth) Then
                                                    displayWrappedText(processSpecPopup, bufferedGraphics, childNode, nodeStringFont, bufferedBitmap, CType(childNode.FormatMaxWidth, Integer), nodeColor)
                                                Else
                                                    ' ----- Print text to full screen
                                                    Using processSpecTextBrush = New SolidBrush(nodeColor)

                                                        bufferedGraphics.DrawString(processSpecPopup & System.Environment.NewLine, nodeStringFont, processSpecTextBrush, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                                    End Using
                                                End If
                                            Else
                                                ' In the preview, popup lines are spaced 3 extra
                                                ' pixels apart.
                                                popUpIndicateValue = 3
                                                If nodeTextSize.Width > Single.Parse(childNode.FormatMaxWidth) Then
                                                    ' An overlong popup text is split into lines by
                                                    ' wrapString; a short one becomes a single-line
                                                    ' list, so the loop below handles both cases the
                                                    ' same way.
                                                    wrappedTextArray = wrapString(processSpecPopup, CType(childNode.FormatMaxWidth, Integer), nodeStringFont, bufferedBitmap, bufferedGraphics)
                                                Else
                                                    wrappedTextArray = New ArrayList()
                                                    wrappedTextArray.Add(processSpecPopup)
                                                End If

                                                For lineIndex = 0 To wrappedTextArray.Count - 1

                                                    ' Line n sits at the node's Y plus n times (text
                                                    ' height + 3). With Y = 100 and a measured height of
                                                    ' 15, lines land at 100, 118 and 136.
                                                    popupLabelYCoordinate = CSng(childNode.YCoordinate) + (lineIndex * CSng(nodeTextSize.Height + popUpIndicateValue))
                                                    ' ----- Give popup labels a unique ID
                                                    popupLabelKey = "PopupLabel." & popupLabelIndexerForPreview
                                                    ' ----- Increment popupLabelIndexer for next popup label
                                                    popupLabelIndexerForPreview += 1
                                                    ' Labels are found by Name, so a repaint that
                                                    ' produces the same key reuses the label from an
                                                    ' earlier paint instead of adding a second one.
                                                    ' Preview keys carry no box name, unlike the fill-in
                                                    ' keys.
                                                    popupLabelControlIndex = boxToDrawOn.Controls.IndexOfKey(popupLabelKey)
                                                    If popupLabelControlIndex > -1 Then
                                                        popupLabel = CType(boxToDrawOn.Controls.Item(popupLabelControlIndex), BufferedLabel)
                                                    Else
                                                        ' A label is created only the first time its key is
                                                        ' seen on this box. AutoSize makes it follow its
                                                        ' text, and the transparent background lets the
                                                        ' drawn bitmap show around it.
                                                        popupLabel = New BufferedLabel
                                                        popupLabel.Width = 10
                                                        popupLabel.AutoSize = True
                                                        popupLabel.BackColor = Color.Transparent

                                                        ' The fore colour is data-bound to PicBoxLinkColor
                                                        ' on the shared ColorManager instance rather than
                                                        ' assigned once.
                                                        popupLabel.DataBindings.Add(New Binding("ForeColor", ColorManager.Instance, "PicBoxLinkColor"))

                                                        popupLabel.Name = popupLabelKey
                                                        ' Handlers are attached only when the label is
                                                        ' created, so a reused label never gets them twice.
                                                        AddHandler popupLabel.Click, AddressOf showPopupText
                                                        AddHandler popupLabel.MouseEnter, AddressOf changeCursorToHand
                                                        AddHandler popupLabel.MouseLeave, AddressOf changeCursorToNormal
                                                        boxToDrawOn.Controls.Add(popupLabel)
                                                    End If

                                                    ' ----- Always setup popupLabels
                                                    processSpecTextFont = New Font(nodeStringFont, FontStyle.Underline)
                                                    ' The Font(Font, FontStyle) constructor replaces the
                                                    ' whole style, so the label is underlined but loses
                                                    ' any bold or italic from the node's font.
                                                    popupLabel.Font = processSpecTextFont

                                                    ' ----- Always set popupLabel text and position
                                                    popupLabel.Text = CStr(wrappedTextArray.Item(lineIndex))
                                                    ' Text, position and visibility are set on every
                                                    ' draw, so a reused label follows the current
                                                    ' wrapping and node coordinates.
                                                    popupLabel.Top = CInt(popupLabelYCoordinate)
                                                    popupLabel.Left = CInt(childNode.XCoordinate)
                                                    popupLabel.Visible = True

                                                    ' PopupLabels pairs each key with the
                                                    ' ProcessSpecText behind its label. An existing
                                                    ' entry is overwritten, so the key always points at
                                                    ' the text from the latest draw.
                                                    If activeProcess.PopupLabels.IndexOfKey(popupLabelKey) <= -1 Then
                                                        activeProcess.PopupLabels.Add(popupLabelKey, processSpecificText)
                                                    Else
                                                        activeProcess.PopupLabels.Item(popupLabelKey) = processSpecificText
                                                    End If

                                                Next lineIndex
                                            End If

                                        Case "UserField"
                                            ' ----- Show nothing for width or height = 0
                                            If CType(childNode.FormatWidth, Integer) > 0 Or CType(childNode.FormatHeight, Integer) > 0 Then

                                                ' User fields are looked up by the node's content.
                                                ' When the lookup gives Nothing, the node gets no
                                                ' control.
                                                nodeUserField = CType(assTool.Assessment.UserFields.UserFieldsList(childNode.Content), UserFieldDefinitions.UserField)

                                                ' ----- Get the content of the node
                                                If nodeUserField IsNot Nothing Then
                                                    controlName = Nothing
                                                    dataBindValue = ""
                                                    ' The key joins the node's content and object number
                                                    ' with ";". For example, content "Comment" and
                                                    ' object number "3.1" give "Comment;3.1". This key
                                                    ' addresses the stored user value.
                                                    dataBindKey = childNode.Content & ";" & childNode.ObjectNumber

                                                    ' Object numbers ending in ".GQ" first take their
                                                    ' value from GetUserValueGQ.
                                                    If childNode.ObjectNumber.EndsWith(".GQ") Then
                                                        dataBindValue = assTool.GetUserValueGQ(dataBindKey, childNode.ObjectNumber)
                                                    End If

                                                    ' When the preview process has an entry in the user
                                                    ' data, the value stored there under dataBindKey
                                                    ' replaces any ".GQ" value found above.
                                                    aProcess = CType(assTool.Assessment.UserData.UserDataListProcesses.Item(assTool.CurrentPreviewProcess.ProcessId), AssessedProcessEntry)

                                                    If Not IsNothing(aProcess) Then
                                                        uvEvidence = CType(aProcess.ProcessUserValues(dataBindKey), UserValue)
                                                        dataBindValue = uvEvidence.TextValue
                                                    End If

                                                    predifinedValues = New ArrayList()
                                                    ' Predefined values are fetched only when no stored
                                                    ' value was found.
                                                    If String.IsNullOrEmpty(dataBindValue) Then
                                                        predifinedValues = assTool.GetPredefinedValues(nodeUserField)
                                                    End If

                                                    Select Case nodeUserField.Type
                                                        ' Only process-control fields get a control in the
                                                        ' preview: the combo at this node's ControlIndex,
                                                        ' showing at most 5 items at a time.
                                                        Case "processControl"
                                                            controlName = CType(activeProcess.ComboBoxesForPC(childNode.ControlIndex), ComboBox)
                                                            processControlCombo = CType(activeProcess.ComboBoxesForPC(childNode.ControlIndex), ComboBox)
                                                            processControlCombo.MaxDropDownItems = 5
                                                            settingsProcess = CType(AssessmentTool.Assessment.StandardTextsPD.Processes(activeProcess.ProcessId), StandardTextsProcessDimension.Process)
                                                            ' The combo's selection comes from the
                                                            ' "Has2beanswered" setting for this object and
                                                            ' attribute number, not from the stored user value.
                                                            has2BeAnswered = AssessmentTool.GetSettingsFieldsValue(settingsProcess, "Has2beanswered", childNode.ObjectNumber, childNode.ProcessAttributeNumber)
                                                            ' A numeric setting such as "2" is passed as 2 to
                                                            ' getCorrectMappingValueForProcessControl, and
                                                            ' anything non-numeric passes 0. The resulting
                                                            ' KeyVal becomes the selected item.
                                                            If IsNumeric(has2BeAnswered) Then
                                                                mappingValue = QuestToolConstants.getCorrectMappingValueForProcessControl(CInt(has2BeAnswered))
                                                            Else
                                                                mappingValue = QuestToolConstants.getCorrectMappingValueForProcessControl(0)
                                                            End If
                                                            processControlCombo.SelectedItem = mappingValue
                                                    End Select

                                                    ' A control already on the box is just made visible
                                                    ' again. Otherwise it is added, shown and brought to
                                                    ' the front of the box's other children.
                                                    If controlName IsNot Nothing Then
                                                        controlIndex = boxToDrawOn.Controls.IndexOf(controlName)
                                                        If controlIndex > -1 Then
                                                            boxToDrawOn.Controls.Item(controlIndex).Visible = True
                                                        Else
                                                            boxToDrawOn.Controls.Add(controlName)
                                                            Logger.log(Me).Debug("had to add: " & controlName.Name)
                                                            controlName.Visible = True
                                                            controlName.BringToFront()
                                                        End If

                                                        ' Types are compared exactly, not by inheritance.
                                                        ' Rating scales and combo boxes are raised 3 pixels
                                                        ' and text boxes lowered 1 against the node's Y. For
                                                        ' Y = 120 a combo's top is 117 and a text box's top
                                                        ' is 121; any other type sits at 120.
                                                        If GetType(UserControls.RatingScaleControl).Equals(controlName.GetType) Then
                                                            controlName.Top = CInt(childNode.YCoordinate) - 3
                                                        ElseIf GetType(TextBox).Equals(controlName.GetType) Then
                                                            controlName.Top = CInt(childNode.YCoordinate) + 1
                                                        ElseIf GetType(ComboBox).Equals(controlName.GetType) Then
                                                            controlName.Top = CInt(childNode.YCoordinate) - 3
                                                        Else
                                                            controlName.Top = CInt(childNode.YCoordinate)
                                                        End If
                                                        controlName.Left = CInt(childNode.XCoordinate)
                                                    End If
                                                End If
                                            End If

                                        Case "fixText"
                                            ' Fixed texts resolve their content through GetFixText
                                            ' and follow the same wrap-or-draw rule as other text.
                                            drawFixText(childNode, bufferedBitmap, bufferedGraphics, nodeColor)

                                    End Select
                                Case "text"
                                    ' Content is trimmed first, so the markers "%nbsp;", "br" and
                                    ' "hr" still match with surrounding spaces, and ordinary text
                                    ' is measured and drawn without them.
                                    nodeContent = childNode.Content.Trim
                                    nodeStringFont = getNodeFontStyle(childNode)
                                    Select Case nodeContent
                                        ' The space and line-break markers are always drawn in
                                        ' black, whatever the node colour.
                                        Case "%nbsp;"

                                            bufferedGraphics.DrawString(" ", nodeStringFont, Brushes.Black, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                        Case "br"

                                            bufferedGraphics.DrawString(System.Environment.NewLine, nodeStringFont, Brushes.Black, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                        Case "hr"

                                            ' ----- Draw horizontal line
                                            Using horizontalLinePen As New Pen(nodeColor, 1)
                                                ' The rule runs across the node's width at its
                                                ' vertical middle. FormatHeight / 2 gives a Double,
                                                ' and CInt rounds halves to even. Y = 40 and height
                                                ' 9 give 44.5, so the line is drawn at y = 44.
                                                bufferedGraphics.DrawLine(horizontalLinePen, CInt(childNode.XCoordinate), CInt(CInt(childNode.YCoordinate) + (CInt(childNode.FormatHeight) / 2)), CInt(childNode.XCoordinate) + CInt(childNode.FormatWidth), CInt(CInt(childNode.YCoordinate) + (CInt(childNode.FormatHeight) / 2)))
                                            End Using
                                        Case Else

                                            ' ----- Check to see if text is wider than maxwidth
                                            nodeTextSize = measureStringSize(nodeContent, nodeStringFont, bufferedBitmap, bufferedGraphics)
                                            ' Wider text goes through displayWrappedText, which
                                            ' also paints search highlights. Plain text drawn in a
                                            ' single call here gets no highlight.
                                            If nodeTextSize.Width > Single.Parse(childNode.FormatMaxWidth) Then
                                                displayWrappedText(nodeContent, bufferedGraphics, childNode, nodeStringFont, bufferedBitmap, CType(childNode.FormatMaxWidth, Integer), nodeColor)
                                            Else
                                                ' ----- Print text to full screen
                                                Using processSpecTextBrush = New SolidBrush(nodeColor)

                                                    bufferedGraphics.DrawString(nodeContent & System.Environment.NewLine, nodeStringFont, processSpecTextBrush, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                                End Using
                                            End If
                                    End Select
                            End Select

                        End If

                        ' ----- Call any child nodes
                        drawPreviewChildNodeRecursive(childNode, activeProcess, boxToDrawOn, bufferedBitmap)

                    Next
                End If
            End If

        End Sub

        ''' ------------------------------------------------------------------------------
        ''' <summary>
        ''' Purpose: Weiterleiten einer Anweisung an die Draw-function
        ''' </summary>
        ''' <param name="parentNode">Layout element to be drawn</param>
        ''' <param name="activeProcess">Current Fill-in view</param>
        ''' <param name="boxToDrawOn">the picturebox for full screen image</param>
        ''' <param name="bufferedBitmap">the opbject to save the bitmap</param>
        ''' ------------------------------------------------------------------------------
        Private Sub drawChildNode(ByVal parentNode As LayoutNode, ByVal activeProcess As CurrentFillInProcess, ByVal boxToDrawOn As PictureBox, ByVal bufferedBitmap As Image)

            Dim bufferedGraphics As Graphics

            ' All drawing in this walk shares one Graphics over bufferedBitmap. It is created here
            ' and disposed only after the whole recursion has returned.
            If assTool.Assessment IsNot Nothing Then

                'make sure all objectes exist
                If parentNode Is Nothing AndAlso activeProcess Is Nothing AndAlso boxToDrawOn Is Nothing And bufferedBitmap Is Nothing Then
                    Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)
                End If

                ' Logs the target box's Name on each walk.
                Logger.log(Me).Debug(boxToDrawOn.Name)

                'create maGraphicArea as a new bufferedBitmap
                bufferedGraphics = Graphics.FromImage(bufferedBitmap)

                bufferedGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
                bufferedGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

                ' ----- Set popupLabel indexer
                popupLabelIndexer = 1

                ' The counter was reset just before this call, so keys start at
                ' PopupLabel.<box name>.1 on every drawing of this box.
                drawChildNodeRecursive(parentNode, activeProcess, boxToDrawOn, bufferedBitmap, bufferedGraphics)
                ' Disposed last, since every recursion level draws through this one object.
                bufferedGraphics.Dispose()

            End If

        End Sub

        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' Purpose: Draw the content of the nodes recursively
        ''' </summary>
        ''' <param name="parentNode">The node to be drawn on the screen</param>
        ''' <param name="activeProcess">the current fillin process object</param>
        ''' <param name="boxToDrawOn">the fullscreen picturebox</param>
        ''' <param name="bufferedBitmap">The objects to save the bitmap</param>
        ''' ----------------------------------------------------------------------------
        Private Sub drawChildNodeRecursive(ByVal parentNode As LayoutNode, ByVal activeProcess As CurrentFillInProcess, ByVal boxToDrawOn As PictureBox, ByVal bufferedBitmap As Image, bufferedGraphics As Graphics)

            ' ----- Get the node color
            Dim nodeColor As Color
            Dim standardProcess As StandardTextsProcessDimension.Process
            Dim nodeStringFont As Font
            Dim processSpecPopup As String
            Dim nodeTextSize As SizeF
            Dim processSpecificText As ProcessSpecText

            Dim wrappedTextArray As ArrayList
            Dim lineIndex As Integer
            Dim i As Integer
            Dim popupLabelKey As String
            Dim popupLabelYCoordinate As Single
            Dim popupLabelControlIndex As Integer
            Dim popupLabel As BufferedLabel

            ' Same gate as the entry method: nothing is drawn while no assessment is loaded.
            If assTool.Assessment IsNot Nothing Then

                'make sure all objectes exist
                If parentNode Is Nothing AndAlso activeProcess Is Nothing AndAlso boxToDrawOn Is Nothing And bufferedBitmap Is Nothing Then
                    Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)
                End If

                ' ----- Cycle through each child node of the current node
                For i = 0 To parentNode.ChildNodes.Count - 1
                    ' As in the preview walk, the recursive call at the bottom of the loop visits
                    ' the children of every node, whether or not that node was drawn.
                    Dim childNode As LayoutNode = parentNode.ChildNodes(i)

                    ' ----- Draw node if visible
                    If CType(childNode.FormatWidth, Integer) > 0 And CType(childNode.FormatHeight, Integer) > 0 Then

                        nodeColor = getNodeFGColor(childNode)
                        Select Case childNode.NodeType
                            Case "field"
                                Select Case childNode.FieldType
                                    Case "prozessspezificText"
                                        ' The text is looked up in the standard texts of
                                        ' activeProcess's process id, keyed by the node's content,
                                        ' object number and attribute number.
                                        standardProcess = CType(assTool.Assessment.StandardTextsPD.Processes(activeProcess.ProcessId), StandardTextsProcessDimension.Process)
                                        processSpecificText = assTool.GetProcessSpecificText(standardProcess, childNode.Content, childNode.ObjectNumber, childNode.ProcessAttributeNumber)
                                        processSpecPopup = processSpecificText.ProcSpecText
                                        nodeStringFont = getNodeFontStyle(childNode)
                                        nodeTextSize = measureStringSize(processSpecPopup, nodeStringFont, bufferedBitmap, bufferedGraphics)
                                        ' Same split as in the preview: non-"PopupOnly" text is
                                        ' painted into the bitmap, and "PopupOnly" text becomes
                                        ' clickable labels. Here the label lines follow each other
                                        ' with no extra spacing.
                                        If Not processSpecificText.PopupType.Equals("PopupOnly") Then
                                            If nodeTextSize.Width > Single.Parse(childNode.FormatMaxWidth) Then
                                                displayWrappedText(processSpecPopup, bufferedGraphics, childNode, nodeStringFont, bufferedBitmap, CType(childNode.FormatMaxWidth, Integer), nodeColor)
                                            Else
                                                ' ----- Print text to full screen
                                                Using processSpecTextBrush = New SolidBrush(nodeColor)

                                                    ' The highlight is filled before DrawString so the
                                                    ' text lands on top of the yellow box.
                                                    drawHighlight(childNode, processSpecPopup, nodeStringFont, bufferedBitmap, bufferedGraphics, 0)
                                                    bufferedGraphics.DrawString(processSpecPopup & System.Environment.NewLine, nodeStringFont, processSpecTextBrush, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                                End Using
                                            End If
                                        Else
                                            If nodeTextSize.Width > Single.Parse(childNode.FormatMaxWidth) Then
                                                wrappedTextArray = wrapString(processSpecPopup, CType(childNode.FormatMaxWidth, Integer), nodeStringFont, bufferedBitmap, bufferedGraphics)
                                            Else
                                                wrappedTextArray = New ArrayList()
                                                wrappedTextArray.Add(processSpecPopup)
                                            End If

                                            For lineIndex = 0 To wrappedTextArray.Count - 1

                                                drawHighlight(childNode, wrappedTextArray.Item(lineIndex).ToString(), nodeStringFont, bufferedBitmap, bufferedGraphics, 0)

                                                ' Line n sits at Y plus n times the measured height
                                                ' of the text. With Y = 100 and a height of 15, the
                                                ' lines land at 100, 115 and 130.
                                                popupLabelYCoordinate = CSng(childNode.YCoordinate) + (lineIndex * nodeTextSize.Height)
                                                ' ----- Give popup labels a unique ID
                                                popupLabelKey = "PopupLabel." & boxToDrawOn.Name & "." & popupLabelIndexer
                                                ' ----- Increment popupLabelIndexer for next popup label
                                                popupLabelIndexer += 1
                                                ' A control with this Name already on the box is
                                                ' reused. A new label is made only on the first draw
                                                ' that reaches this number for this box.
                                                popupLabelControlIndex = boxToDrawOn.Controls.IndexOfKey(popupLabelKey)
                                                If popupLabelControlIndex > -1 Then
                                                    popupLabel = CType(boxToDrawOn.Controls.Item(popupLabelControlIndex), BufferedLabel)
                                                Else
                                                    popupLabel = New BufferedLabel
                                                    popupLabel.Width = 10
                                                    popupLabel.AutoSize = True
                                                    popupLabel.BackColor = Color.Transparent

                                                    popupLabel.DataBindings.Add(New Binding("ForeColor", ColorManager.Instance, "PicBoxLinkColor"))

                                                    popupLabel.Name = popupLabelKey
                                                    AddHandler popupLabel.Click, AddressOf showPopupText
                                                    AddHandler popupLabel.MouseEnter, AddressOf changeCursorToHand
                                                    AddHandler popupLabel.MouseLeave, AddressOf changeCursorToNormal
                                                    boxToDrawOn.Controls.Add(popupLabel)
                                                    Logger.log(Me).Debug("added Popup Label with Name: " & popupLabel.Name)

                                                End If

                                                ' ----- Always setup popupLabels
                                                Dim processSpecTextFont As New Font(nodeStringFont, FontStyle.Underline)
                                                ' As in the preview, the underline style replaces
                                                ' the node's other style flags on the label.
                                                popupLabel.Font = processSpecTextFont

                                                ' ----- Always set popupLabel text and position
                                                popupLabel.Text = CStr(wrappedTextArray.Item(lineIndex))
                                                If childNode.Content.Equals("GWPAcr") Then
                                                    popupLabel.Text = CheckAdvancedPracticePopup(activeProcess.ProcessId, childNode.ObjectNumber, popupLabel.Text)
                                                End If
                                                popupLabel.Top = CInt(popupLabelYCoordinate)
                                                popupLabel.Left = CInt(childNode.XCoordinate)
                                                popupLabel.Visible = True
                                                ' Marks the text as shown through a popup label.
                                                ' This is the only place in these walks that sets
                                                ' VisibleForSplitScreen.
                                                processSpecificText.VisibleForSplitScreen = True

                                                ' As in the preview, the entry for this key is added
                                                ' once and replaced on every later draw.
                                                If activeProcess.PopupLabels.IndexOfKey(popupLabelKey) <= -1 Then
                                                    activeProcess.PopupLabels.Add(popupLabelKey, processSpecificText)
                                                Else
                                                    activeProcess.PopupLabels.Item(popupLabelKey) = processSpecificText
                                                End If

                                            Next lineIndex
                                        End If


                                    Case "UserField"
                                        ' This part handles the controls for UserField nodes.
                                        ' ----- Show nothing for width or height = 0

                                        If CType(childNode.FormatWidth, Integer) > 0 Or CType(childNode.FormatHeight, Integer) > 0 Then

                                            Dim nodeUserField As UserFieldDefinitions.UserField

                                            ' Same lookup as in the preview. A content name the
                                            ' assessment does not know leaves the node without a
                                            ' control.
                                            nodeUserField = CType(assTool.Assessment.UserFields.UserFieldsList(childNode.Content), UserFieldDefinitions.UserField)

                                            ' ----- Get the content of the node
                                            If nodeUserField IsNot Nothing Then
                                                Dim controlName As Control = Nothing
                                                Dim dataBindValue As String = ""
                                                Dim dataBindKey As String = ""

                                                ' The key is content and object number joined by
                                                ' ";", the same form used in the preview.
                                                dataBindKey = childNode.Content & ";" & childNode.ObjectNumber

                                                If childNode.ObjectNumber.EndsWith(".GQ") Then
                                                    ' ".GQ" objects get a first value from
                                                    ' GetUserValueGQ. A stored process value found below
                                                    ' replaces it.
                                                    dataBindValue = assTool.GetUserValueGQ(dataBindKey, childNode.ObjectNumber)
                                                End If

                                                ' checking the user value for evidence combo
                                                Dim aProcess As AssessedProcessEntry
                                                ' The stored value is looked up through the id of
                                                ' assTool.CurrentProcess. When an entry exists, its
                                                ' value for dataBindKey becomes dataBindValue.
                                                aProcess = CType(assTool.Assessment.UserData.UserDataListProcesses.Item(assTool.CurrentProcess.ProcessId), AssessedProcessEntry)

                                                ' ----- If the aProcess isn't the default value set to the user data name attribute
                                                Dim uvEvidence As UserInput.UserValue

                                                If Not IsNothing(aProcess) Then
                                                    uvEvidence = CType(aProcess.ProcessUserValues(dataBindKey), UserValue)
                                                    dataBindValue = uvEvidence.TextValue
                                                End If

                                                Dim predifinedValues As ArrayList = New ArrayList()
                                                If String.IsNullOrEmpty((dataBindValue)) Then
                                                    ' Predefined values are fetched only when no value
                                                    ' was found. Each case below uses the first one as
                                                    ' its fallback.
                                                    predifinedValues = assTool.GetPredefinedValues(nodeUserField)
                                                End If


                                                Select Case nodeUserField.Type
                                                    ' Each case takes its control from activeProcess's
                                                    ' collection for its type, at the node's
                                                    ' ControlIndex. It then fills the control in order
                                                    ' of precedence: the stored value first, then the
                                                    ' first predefined value, then a type default.
                                                    Case "ratingField"
                                                        controlName = CType(activeProcess.RatingFields(childNode.ControlIndex), UserControls.RatingScaleControl)
                                                        If String.IsNullOrEmpty((dataBindValue)) Then
                                                            ' With no stored value a rating field shows "-1",
                                                            ' unless a predefined value exists, in which case
                                                            ' its first entry wins.
                                                            controlName.Text = "-1"
                                                            If predifinedValues.Count > 0 Then
                                                                controlName.Text = predifinedValues(0).ToString
                                                            End If
                                                        Else
                                                            controlName.Text = dataBindValue
                                                        End If
                                                    Case "processControl"
                                                        ' Process controls are rating scale controls here
                                                        ' too and are filled exactly like rating fields.
                                                        controlName = CType(activeProcess.ProcessControls(childNode.ControlIndex), UserControls.RatingScaleControl)
                                                        If String.IsNullOrEmpty((dataBindValue)) Then
                                                            controlName.Text = "-1"
                                                            If predifinedValues.Count > 0 Then
                                                                controlName.Text = predifinedValues(0).ToString
                                                            End If
                                                        Else
                                                            controlName.Text = dataBindValue
                                                        End If

                                                    Case "TextOnly"
                                                        ' Plain text boxes take both width and height from
                                                        ' the node. With neither a stored nor a predefined
                                                        ' value, their text is left as it was.
                                                        controlName = CType(activeProcess.TextOnlyFields(childNode.ControlIndex), TextBox)
                                                        controlName.Width = CType(childNode.FormatWidth, Integer)
                                                        controlName.Height = CType(childNode.FormatHeight, Integer)
                                                        If String.IsNullOrEmpty((dataBindValue)) Then
                                                            If predifinedValues.Count > 0 Then
                                                                controlName.Text = predifinedValues(0).ToString
                                                            End If
                                                        Else
                                                            controlName.Text = dataBindValue
                                                        End If
                                                    Case "RTF"
                                                        ' RTF boxes are made visible at once and take only
                                                        ' the node's width; their height is not set here.
                                                        Dim richTextControl As TorrelioTextbox.hmstextbox = CType(activeProcess.RichTextTextBoxes(childNode.ControlIndex), TorrelioTextbox.hmstextbox)
                                                        richTextControl.Visible = True
                                                        richTextControl.Width = CType(childNode.FormatWidth, Integer)

                                                        If String.IsNullOrEmpty((dataBindValue)) Then

                                                            If predifinedValues.Count > 0 Then
                                                                ' A predefined value is loaded as RTF, so it is
                                                                ' expected to be RTF markup.
                                                                richTextControl.Rtf = predifinedValues(0).ToString

                                                            End If

                                                        Else
                                                            richTextControl.Rtf = dataBindValue

                                                            ' Search highlighting in the RTF box runs only when
                                                            ' the notes check box is ticked and match is
                                                            ' non-empty. It applies only to stored content, not
                                                            ' to predefined values.
                                                            If MainWindow.CheckBoxNotes.Checked And Not match = "" And Not match Is Nothing Then
                                                                Try
                                                                    ' Both the text and the pattern are lower-cased,
                                                                    ' which makes the search case-insensitive. match is
                                                                    ' a regular expression, so characters such as "." or
                                                                    ' "*" keep their pattern meaning.
                                                                    For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(richTextControl.Text.ToLower, match.ToLower())

                                                                        ' The selection spans match.Length characters from
                                                                        ' each match start. The yellow used here is the same
                                                                        ' as drawHighlight's.
                                                                        richTextControl.Select(m.Index, match.Length)
                                                                        richTextControl.SelectionBackColor = Color.FromArgb(255, 220, 0)
                                                                    Next
                                                                Catch ex As ArgumentException
                                                                    ' An invalid pattern makes Regex throw
                                                                    ' ArgumentException. It is logged, and the box keeps
                                                                    ' the content set above.
                                                                    Logger.log(Me).Debug("Error with RegularExpression: invalid search entry?")
                                                                End Try
                                                            End If
                                                            ' updateLinks runs after the highlighting, and only
                                                            ' for stored content.
                                                            richTextControl.updateLinks()

                                                        End If
                                                        ' Assigned last so the placement code below works on
                                                        ' the RTF box.
                                                        controlName = richTextControl

                                                    Case "EvidenceCombo"
                                                        controlName = CType(activeProcess.EvidenceComboBoxes(childNode.ControlIndex), EvidenceComboBoxControl)
                                                        controlName.Width = CType(childNode.FormatWidth, Integer)
                                                        If String.IsNullOrEmpty((dataBindValue)) Then
                                                            Try
                                                                ' With no stored value, the evidence combo is first
                                                                ' set to "2". Any exception from that assignment is
                                                                ' swallowed, and a predefined value then overrides
                                                                ' it.
                                                                controlName.Text = "2"
                                                            Catch ex As Exception

                                                            End Try

                                                            If predifinedValues.Count > 0 Then

                                                                controlName.Text = predifinedValues(0).ToString
                                                            End If
                                                        Else
                                                            controlName.Text = dataBindValue
                                                        End If
                                                    Case "ApplicableCombo"
                                                        ' Applicable combos follow the evidence-combo
                                                        ' pattern, with "0" as their default text.
                                                        controlName = CType(activeProcess.ApplicableComboBoxes(childNode.ControlIndex), ApplicableComboBoxControl)
                                                        controlName.Width = CType(childNode.FormatWidth, Integer)
                                                        If String.IsNullOrEmpty((dataBindValue)) Then
                                                            Try
                                                                controlName.Text = "0"
                                                            Catch ex As Exception

                                                            End Try

                                                            If predifinedValues.Count > 0 Then

                                                                controlName.Text = predifinedValues(0).ToString
                                                            End If
                                                        Else
                                                            controlName.Text = dataBindValue
                                                        End If

                                                    Case "Checkbox"
                                                        ' Check boxes are unchecked by "0" or an empty
                                                        ' string and checked by any other value. With
                                                        ' neither a stored nor a predefined value, the box
                                                        ' keeps its current state.
                                                        controlName = CType(activeProcess.CheckBoxes(childNode.ControlIndex), CheckBox)
                                                        Dim userCheckBox As CheckBox = CType(activeProcess.CheckBoxes(childNode.ControlIndex), CheckBox)

                                                        If String.IsNullOrEmpty((dataBindValue)) Then
                                                            If predifinedValues.Count > 0 Then
                                                                ' The predefined fallback uses the same rule: "0" or
                                                                ' an empty first entry unchecks, anything else
                                                                ' checks.
                                                                If predifinedValues(0).ToString = "0" Or predifinedValues(0).ToString = "" Then
                                                                    userCheckBox.Checked = False
                                                                Else
                                                                    userCheckBox.Checked = True
                                                                End If
                                                            End If
                                                        ElseIf dataBindValue = "0" Then
                                                            userCheckBox.Checked = False
                                                        Else
                                                            userCheckBox.Checked = True
                                                        End If
                                                    Case "Combobox"
                                                        ' Combo boxes are sorted and show up to 10 items.
                                                        ' The stored value is written to SelectedText,
                                                        ' SelectedValue and Text with no predefined
                                                        ' fallback, so an empty value clears the displayed
                                                        ' text.
                                                        controlName = CType(activeProcess.ComboBoxes(childNode.ControlIndex), ComboBox)
                                                        Dim userComboBox As ComboBox = CType(activeProcess.ComboBoxes(childNode.ControlIndex), ComboBox)
                                                        userComboBox.Sorted = True
                                                        userComboBox.MaxDropDownItems = 10
                                                        userComboBox.SelectedText = dataBindValue
                                                        userComboBox.SelectedValue = dataBindValue
                                                        userComboBox.Text = dataBindValue
                                                    Case "Option"
                                                        ' Option buttons follow the check-box rule: "0" or
                                                        ' an empty string unchecks, any other value checks.
                                                        controlName = CType(activeProcess.OptionButtons(childNode.ControlIndex), RadioButton)
                                                        Dim userRadioButton As RadioButton = CType(activeProcess.OptionButtons(childNode.ControlIndex), RadioButton)
                                                        If String.IsNullOrEmpty((dataBindValue)) Then
                                                            If predifinedValues.Count > 0 Then
                                                                If predifinedValues(0).ToString = "0" Or predifinedValues(0).ToString = "" Then
                                                                    userRadioButton.Checked = False
                                                                Else
                                                                    userRadioButton.Checked = True
                                                                End If
                                                            End If
                                                        ElseIf dataBindValue = "0" Then
                                                            userRadioButton.Checked = False
                                                        Else
                                                            userRadioButton.Checked = True
                                                        End If
                                                End Select

                                                If controlName IsNot Nothing Then
                                                    ' RTF boxes are placed at the node's exact
                                                    ' coordinates. Their Rtf is read before the control
                                                    ' is added and moved, then written back after
                                                    ' setCorrectPointsLocation, so the box ends with the
                                                    ' content set above.
                                                    If GetType(TorrelioTextbox.hmstextbox).Equals(controlName.GetType) Then
                                                        Dim controlRTF As TorrelioTextbox.hmstextbox = DirectCast(controlName, TorrelioTextbox.hmstextbox)
                                                        Dim rtfString As String = controlRTF.Rtf
                                                        Dim i2 As Integer = boxToDrawOn.Controls.IndexOf(controlRTF)
                                                        If i2 > -1 Then
                                                            boxToDrawOn.Controls.Item(i2).Visible = True
                                                        Else
                                                            boxToDrawOn.Controls.Add(controlRTF)
                                                            Logger.log(Me).Debug("had to add: " & controlRTF.Name)
                                                        End If

                                                        controlRTF.Top = CInt(childNode.YCoordinate)
                                                        controlRTF.Left = CInt(childNode.XCoordinate)
                                                        controlRTF.setCorrectPointsLocation()
                                                        controlRTF.Rtf = rtfString

                                                    Else
                                                        ' Other controls are reused or added just as in the
                                                        ' preview walk.
                                                        Dim controlIndex As Integer = boxToDrawOn.Controls.IndexOf(controlName)
                                                        If controlIndex > -1 Then
                                                            boxToDrawOn.Controls.Item(controlIndex).Visible = True
                                                        Else
                                                            boxToDrawOn.Controls.Add(controlName)
                                                            Logger.log(Me).Debug("had to add: " & controlName.Name)
                                                            controlName.Visible = True
                                                            controlName.BringToFront()
                                                        End If

                                                        ' Unlike the preview, combo boxes get no offset
                                                        ' here. Only exact RatingScaleControl instances move
                                                        ' up 3 pixels and exact TextBox instances down 1;
                                                        ' node Y = 120 gives 117 and 121.
                                                        If GetType(UserControls.RatingScaleControl).Equals(controlName.GetType) Then
                                                            controlName.Top = CInt(childNode.YCoordinate) - 3
                                                        ElseIf GetType(TextBox).Equals(controlName.GetType) Then
                                                            controlName.Top = CInt(childNode.YCoordinate) + 1
                                                        Else
                                                            controlName.Top = CInt(childNode.YCoordinate)
                                                        End If
                                                        controlName.Left = CInt(childNode.XCoordinate)
                                                    End If

                                                End If
                                            End If
                                        End If

                                    Case "fixText"
                                        ' Fixed texts use the same helper as in the preview, so
                                        ' they are highlighted when their node is in the highlight
                                        ' list.
                                        drawFixText(childNode, bufferedBitmap, bufferedGraphics, nodeColor)

                                End Select
                            Case "text"
                                Dim nodeContent As String = childNode.Content.Trim
                                nodeStringFont = getNodeFontStyle(childNode)
                                Select Case nodeContent
                                    ' The markers are handled exactly as in the preview walk, the
                                    ' space and line break in black.
                                    Case "%nbsp;"

                                        bufferedGraphics.DrawString(" ", nodeStringFont, Brushes.Black, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                    Case "br"

                                        bufferedGraphics.DrawString(System.Environment.NewLine, nodeStringFont, Brushes.Black, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                    Case "hr"

                                        ' ----- Draw horizontal line
                                        Using horizontalLinePen As New Pen(nodeColor, 1)
                                            ' Same midline rule as the preview: Y plus half of
                                            ' FormatHeight, rounded by CInt.
                                            bufferedGraphics.DrawLine(horizontalLinePen, CInt(childNode.XCoordinate), CInt(CInt(childNode.YCoordinate) + (CInt(childNode.FormatHeight) / 2)), CInt(childNode.XCoordinate) + CInt(childNode.FormatWidth), CInt(CInt(childNode.YCoordinate) + (CInt(childNode.FormatHeight) / 2)))
                                        End Using
                                    Case Else

                                        ' ----- Check to see if text is wider than maxwidth
                                        nodeTextSize = measureStringSize(nodeContent, nodeStringFont, bufferedBitmap, bufferedGraphics)
                                        ' Text wider than FormatMaxWidth is wrapped and
                                        ' highlighted by displayWrappedText; otherwise it is drawn
                                        ' in one call with no highlight.
                                        If nodeTextSize.Width > Single.Parse(childNode.FormatMaxWidth) Then
                                            displayWrappedText(nodeContent, bufferedGraphics, childNode, nodeStringFont, bufferedBitmap, CType(childNode.FormatMaxWidth, Integer), nodeColor)
                                        Else
                                            ' ----- Print text to full screen
                                            Using processSpecTextBrush = New SolidBrush(nodeColor)

                                                bufferedGraphics.DrawString(nodeContent & System.Environment.NewLine, nodeStringFont, processSpecTextBrush, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                            End Using
                                        End If
                                End Select
                        End Select


                    End If

                    ' ----- Call any child nodes
                    drawChildNodeRecursive(childNode, activeProcess, boxToDrawOn, bufferedBitmap, bufferedGraphics)


                Next
            End If

        End Sub

        ''' <summary>
        ''' Checks the advanced practice popup.
        ''' </summary>
        ''' <param name="processid">The processid.</param>
        ''' <param name="PaAndGp_ID">Pa and GP id.</param>
        ''' <param name="popuptext">The popuptext.</param>
        ''' <returns>System.String.</returns>
        Private Function CheckAdvancedPracticePopup(ByVal processid As String, ByVal PaAndGp_ID As String, ByVal popuptext As String) As String


            Dim advancedPractice As Assessment.AdvancedPractices02.AdvancedPractice
            If Not assTool.Assessment.AdvancedPractices Is Nothing Then
                For Each advancedPractice In assTool.Assessment.AdvancedPractices.AdvancedPracticesList.Values
                    ' A practice matches only when both its process id and its GP id equal the
                    ' arguments. Each match is logged.
                    If advancedPractice.AdvancedPracticeProcessId.Equals(processid) And advancedPractice.AdvancedPracticeGpId.Equals(PaAndGp_ID) Then
                        Logger.log(Me).Debug("Advanced practice popup: " & advancedPractice.AdvancedPracticeProcessId)
                    End If
                Next
            End If
            Return popuptext

        End Function

        ''' ------------------------------------------------------------------------------
        ''' <summary>
        ''' Purpose: Weiterleiten einer Anweisung an die Draw-function
        ''' </summary>
        ''' <param name="parentNode">Layout element to be drawn</param>
        ''' <param name="activeProcess">Current 2nd Screen view</param>
        ''' <param name="boxToDrawOn">the picturebox for full screen image</param>
        ''' <param name="bufferedBitmap">the opbject to save the bitmap</param>
        ''' ------------------------------------------------------------------------------
        Private Sub drawChildNodeSecondScreen(ByVal parentNode As LayoutNode, ByVal activeProcess As CurrentSecondScreenProcess, ByVal boxToDrawOn As PictureBox, ByVal bufferedBitmap As Image)

            ' Second-screen entry with the same set-up as drawChildNode: one Graphics for the
            ' whole walk, disposed after it returns.
            Dim bufferedGraphics As Graphics

            If assTool.Assessment IsNot Nothing Then

                'make sure all objectes exist
                If parentNode Is Nothing AndAlso activeProcess Is Nothing AndAlso boxToDrawOn Is Nothing And bufferedBitmap Is Nothing Then
                    Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)
                End If

                Logger.log(Me).Debug(boxToDrawOn.Name)

                'create maGraphicArea as a new bufferedBitmap
                bufferedGraphics = Graphics.FromImage(bufferedBitmap)

                bufferedGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
                bufferedGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

                ' ----- Set popupLabel indexer
                popupLabelIndexer = 1

                ' The walk below adds no popup labels, so the counter reset above does not affect
                ' its output.
                drawChildNodeRecursiveSecondScreen(parentNode, activeProcess, boxToDrawOn, bufferedBitmap, bufferedGraphics)
                bufferedGraphics.Dispose()

            End If

        End Sub

        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' Purpose: Draw the content of the nodes recursively
        ''' </summary>
        ''' <param name="parentNode">The node to be drawn on the screen</param>
        ''' <param name="activeProcess">the current 2nd screen process object</param>
        ''' <param name="boxToDrawOn">the fullscreen picturebox</param>
        ''' <param name="bufferedBitmap">The objects to save the bitmap</param>
        ''' ----------------------------------------------------------------------------
        Private Sub drawChildNodeRecursiveSecondScreen(ByVal parentNode As LayoutNode, ByVal activeProcess As CurrentSecondScreenProcess, ByVal boxToDrawOn As PictureBox, ByVal bufferedBitmap As Image, bufferedGraphics As Graphics)

            ' The second-screen walk draws text only: process-specific texts, fixed texts and the
            ' text markers. User-field nodes get no control, and process-specific texts are always
            ' painted inline, whatever their PopupType.
            If assTool.Assessment IsNot Nothing Then


                'make sure all objectes exist
                If parentNode Is Nothing AndAlso activeProcess Is Nothing AndAlso boxToDrawOn Is Nothing And bufferedBitmap Is Nothing Then
                    Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)
                End If

                ' ----- Cycle through each child node of the current node
                For i As Integer = 0 To parentNode.ChildNodes.Count - 1
                    ' As in the other walks, children of zero-size nodes are still visited.
                    Dim childNode As LayoutNode = parentNode.ChildNodes(i)


                    ' ----- Draw node if visible
                    If CType(childNode.FormatWidth, Integer) > 0 And CType(childNode.FormatHeight, Integer) > 0 Then


                        Dim nodeColor As Color = getNodeFGColor(childNode)
                        Select Case childNode.NodeType
                            Case "field"
                                Select Case childNode.FieldType
                                    Case "prozessspezificText"
                                        ' The text is looked up in the standard texts of the
                                        ' second-screen process's id, with the same three keys as
                                        ' in the other walks.
                                        Dim standardProcess As StandardTextsProcessDimension.Process = CType(assTool.Assessment.StandardTextsPD.Processes(activeProcess.ProcessId), StandardTextsProcessDimension.Process)
                                        Dim processSpecificText As ProcessSpecText = assTool.GetProcessSpecificText(standardProcess, childNode.Content, childNode.ObjectNumber, childNode.ProcessAttributeNumber)
                                        Dim processSpecPopup As String = processSpecificText.ProcSpecText
                                        Dim nodeStringFont As Font = getNodeFontStyle(childNode)
                                        Dim nodeTextSize As SizeF = measureStringSize(processSpecPopup, nodeStringFont, bufferedBitmap, bufferedGraphics)

                                        ' Unwrapped process texts here get no highlight; wrapped
                                        ' ones are highlighted through displayWrappedText.
                                        If nodeTextSize.Width > Single.Parse(childNode.FormatMaxWidth) Then
                                            displayWrappedText(processSpecPopup, bufferedGraphics, childNode, nodeStringFont, bufferedBitmap, CType(childNode.FormatMaxWidth, Integer), nodeColor)
                                        Else
                                            ' ----- Print text to full screen
                                            Using processSpecTextBrush = New SolidBrush(nodeColor)

                                                bufferedGraphics.DrawString(processSpecPopup & System.Environment.NewLine, nodeStringFont, processSpecTextBrush, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                            End Using
                                        End If


                                    Case "fixText"
                                        drawFixText(childNode, bufferedBitmap, bufferedGraphics, nodeColor)

                                End Select
                            ' The text markers are handled as in the other walks; ordinary text is
                            ' trimmed, measured and wrapped against FormatMaxWidth.
                            Case "text"
                                Dim nodeContent As String = childNode.Content.Trim
                                Dim nodeStringFont As Font = getNodeFontStyle(childNode)
                                Select Case nodeContent
                                    Case "%nbsp;"

                                        bufferedGraphics.DrawString(" ", nodeStringFont, Brushes.Black, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                    Case "br"

                                        bufferedGraphics.DrawString(System.Environment.NewLine, nodeStringFont, Brushes.Black, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                    Case "hr"

                                        ' ----- Draw horizontal line
                                        Using horizontalLinePen As New Pen(nodeColor, 1)
                                            bufferedGraphics.DrawLine(horizontalLinePen, CInt(childNode.XCoordinate), CInt(CInt(childNode.YCoordinate) + (CInt(childNode.FormatHeight) / 2)), CInt(childNode.XCoordinate) + CInt(childNode.FormatWidth), CInt(CInt(childNode.YCoordinate) + (CInt(childNode.FormatHeight) / 2)))
                                        End Using
                                    Case Else

                                        ' ----- Check to see if text is wider than maxwidth
                                        Dim nodeTextSize As SizeF = measureStringSize(nodeContent, nodeStringFont, bufferedBitmap, bufferedGraphics)
                                        If nodeTextSize.Width > Single.Parse(childNode.FormatMaxWidth) Then
                                            displayWrappedText(nodeContent, bufferedGraphics, childNode, nodeStringFont, bufferedBitmap, CType(childNode.FormatMaxWidth, Integer), nodeColor)
                                        Else
                                            ' ----- Print text to full screen
                                            Using processSpecTextBrush = New SolidBrush(nodeColor)

                                                bufferedGraphics.DrawString(nodeContent & System.Environment.NewLine, nodeStringFont, processSpecTextBrush, New PointF(CType(childNode.XCoordinate, Single), CType(childNode.YCoordinate, Single)))

                                            End Using
                                        End If
                                End Select
                        End Select

                    End If

                    ' ----- Call any child nodes
                    drawChildNodeRecursiveSecondScreen(childNode, activeProcess, boxToDrawOn, bufferedBitmap, bufferedGraphics)


                Next
            End If

        End Sub

        ''' ------------------------------------------------------------------------------
        ''' <summary>Purpose: Create a new text frame with wrapped text.
        '''	Precondition: BufferedGraphics has been initialized to the correct page
        '''	Postcondition: Wrapped text has been added to the BufferedGraphics
        ''' </summary>
        ''' <param name="textToDisplay">Text to draw to full screen</param>
        ''' <param name="bufferedBitmap">Buffered Graphics object in which the text
        ''' is drawn to.</param>
        ''' <param name="node">Current node being displayed on screen</param>
        ''' <param name="textFont">Font to be displayed</param>
        ''' <param name="currentImage">Bitmap of current page (Fill-in, prepare, secondScreen)</param>
        ''' <param name="width">Pagewidth unto which node is to be wrapped.</param>
        ''' <param name="nodeColor">Color of the text in this node.</param>
        ''' ------------------------------------------------------------------------------
        Private Sub displayWrappedText(ByVal textToDisplay As String, ByVal bufferedBitmap As Graphics, ByVal node As LayoutNode, ByVal textFont As Font, ByVal currentImage As Image, ByVal width As Integer, ByVal nodeColor As Color)

            ' The parameter named bufferedBitmap is the Graphics being drawn on, and currentImage
            ' is the bitmap. This is the reverse of how the callers name their arguments.
            Dim currentLineHeight As Single
            Dim wrappedTextArray As ArrayList
            Dim i As Integer

            If node Is Nothing AndAlso bufferedBitmap Is Nothing AndAlso currentImage Is Nothing Then
                Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)
            End If

            ' Splits the text into lines no wider than width, breaking inside words where needed.
            wrappedTextArray = wrapString(textToDisplay, width, textFont, currentImage, bufferedBitmap)
            For i = 0 To wrappedTextArray.Count - 1

                Dim previousHeight As New SizeF
                ' Line i is placed at i times the height of line i−1, so equal heights stack the
                ' lines evenly. A line height of 16 and Y = 50 give 50, 66 and 82.
                If i - 1 < 0 Then
                    previousHeight.Height = 0
                Else
                    previousHeight = measureStringSize(CStr(wrappedTextArray.Item(i - 1)), textFont, currentImage, bufferedBitmap)
                End If

                currentLineHeight = CSng(node.YCoordinate) + (i * CSng(previousHeight.Height))

                ' The same offset goes to drawHighlight, which adds it to the node's Y so each
                ' line's highlights land on that line.
                drawHighlight(node, wrappedTextArray.Item(i).ToString(), textFont, currentImage, bufferedBitmap, i * CSng(previousHeight.Height))

                Using processSpecTextBrush = New SolidBrush(nodeColor)

                    ' Every line starts at the node's X; only the vertical position changes.
                    bufferedBitmap.DrawString(CStr(wrappedTextArray.Item(i)) & System.Environment.NewLine, textFont, processSpecTextBrush, New PointF(CType(node.XCoordinate, Single), currentLineHeight))

                End Using
            Next i

        End Sub

        ''' ------------------------------------------------------------------------------
        ''' <summary>
        ''' Wraps a string similar to the Word Wrap format in text boxes.
        ''' </summary>
        ''' <param name="textToWrap">Text to fit into current page width.</param>
        ''' <param name="maxWidth">Page width.</param>
        ''' <param name="textFont">Font in which to write to the full screen.</param>
        ''' <param name="bufferedBitmap">bitmap file of current page.</param>
        ''' <param name="graphicsobject">Graphics environment.</param>
        ''' <returns>ArrayList of text lines as needed</returns>
        ''' ------------------------------------------------------------------------------
        Public Function wrapString(ByVal textToWrap As String, ByVal maxWidth As Integer, ByVal textFont As Font, ByVal bufferedBitmap As Image, ByVal graphicsobject As Graphics) As ArrayList

            ' Holds one string per output line. Words are appended with a trailing space, so most
            ' lines end in a space.
            Dim returnString As New ArrayList

            ' Nothing throws ArgumentNullException before any work is done.
            If textToWrap Is Nothing Then
                Throw New ArgumentNullException("textToWrap")
            End If

            ' Rewrites the text so each newline becomes its own space-separated token. On Windows,
            ' "Alpha\r\nBeta" turns into "Alpha \r\n Beta", which the split below cuts into
            ' "Alpha", the newline and "Beta". A blank line survives: "A\r\n\r\nB" becomes "A \r\n
            ' \r\n B", whose two newline tokens produce an empty line between "A " and "B ".
            If textToWrap.Contains(System.Environment.NewLine) Then
                Dim newString As String = ""
                ' Length of NewLine, 2 for "\r\n" on Windows, used to step past each newline.
                Dim newLineLength As Integer = System.Environment.NewLine.ToString.Length
                Dim newLineIndex As Integer
                Do
                    newLineIndex = textToWrap.IndexOf(System.Environment.NewLine)

                    If textToWrap.StartsWith(" ") Then
                        newString = newString & textToWrap.Substring(0, newLineIndex)
                    Else
                        newString = newString & textToWrap.Substring(0, newLineIndex)
                    End If

                    ' Guarantees a space before the newline so it never sticks to the preceding
                    ' word.
                    If Not newString.EndsWith(" ") Then
                        newString = newString & " "
                    End If

                    newString = newString & System.Environment.NewLine

                    ' A space after the newline separates it from the next word in the same way.
                    newString = newString & " "

                    ' Keeps only the text after this newline for the next pass of the loop.
                    textToWrap = textToWrap.Substring(newLineIndex + newLineLength, textToWrap.Length - newLineIndex - newLineLength)

                Loop While textToWrap.Contains(System.Environment.NewLine)

                If Not textToWrap.StartsWith(" ") Then
                    newString = newString & textToWrap

                Else
                    newString = newString & textToWrap
                End If

                ' From here on, the text holds newlines only as separate tokens.
                textToWrap = newString

            End If

            Dim rawtext() As String
            ' Splitting on single spaces means two consecutive spaces produce an empty word.
            rawtext = textToWrap.Split(New Char() {" "c})
            Dim theStringBuilder As New Text.StringBuilder()

            ' Measured size of the line being built, trailing space included. Every time a line is
            ' flushed it is re-measured from the emptied builder.
            Dim currentWordBounds As New SizeF(0, 0)

            'get the single words of a sentence
            For i As Integer = 0 To rawtext.Length - 1

                Dim currentWord As String = ""
                currentWord = rawtext.GetValue(i)

                ' A newline token ends the current line; the token itself goes into no line.
                If currentWord.IndexOf(System.Environment.NewLine) > -1 Then
                    returnString.Add(theStringBuilder.ToString())
                    theStringBuilder.Remove(0, theStringBuilder.Length)
                    currentWordBounds = measureStringSize(theStringBuilder.ToString(), textFont, bufferedBitmap, graphicsobject)
                Else


                    'get the current size of the word
                    Dim bounds As New SizeF
                    ' Each word is first measured alone to decide which of the three paths below
                    ' it takes.
                    bounds = measureStringSize(currentWord, textFont, bufferedBitmap, graphicsobject)

                    ' For an overlong word, the words collected in theStringBuilder are stored as
                    ' a line first; then each piece is added straight to the result as its own
                    ' entry.
                    Dim theCharStringBuilder As New Text.StringBuilder()
                    ' ----- Check complete word won't fit in target width
                    If bounds.Width > maxWidth Then
                        ' Words already collected become a line of their own before the overlong
                        ' word is cut.
                        If theStringBuilder.Length > 0 Then
                            returnString.Add(theStringBuilder.ToString())
                            theStringBuilder.Remove(0, theStringBuilder.Length)
                            currentWordBounds = measureStringSize(theStringBuilder.ToString(), textFont, bufferedBitmap, graphicsobject)
                        End If

                        ' ----- Set stringbounds to width=0 and height=0
                        Dim tempBounds = New SizeF
                        ' Width of the piece being built from the overlong word, starting empty.
                        tempBounds.Width = 0
                        tempBounds.Height = 0

                        ' ----- If not, cycle through each letter
                        For charIndex As Integer = 0 To currentWord.Length - 1
                            ' A character joins the piece while the piece's width plus the
                            ' character's width stays within maxWidth. If every character measured
                            ' exactly 10 and maxWidth were 60, a 14-character word would give
                            ' pieces of 6, 6 and 2 characters.
                            Dim theChar = currentWord.Chars(charIndex)
                            ' ----- Determine width of single character
                            Dim wordChar As SizeF = measureStringSize(theChar, textFont, bufferedBitmap, graphicsobject)

                            ' ----- Determine current line width plus char breaks line
                            If (tempBounds.Width + wordChar.Width) <= maxWidth Then
                                ' ----- Add letter to current line
                                theCharStringBuilder.Append(theChar)
                                ' The piece is re-measured as a whole after each character, rather
                                ' than summing character widths.
                                tempBounds = measureStringSize(theCharStringBuilder.ToString, textFont, bufferedBitmap, graphicsobject)

                            Else
                                ' ----- Add current line to array
                                returnString.Add(theCharStringBuilder.ToString)
                                ' The full piece becomes an entry and a new piece begins.
                                theCharStringBuilder.Remove(0, theCharStringBuilder.Length)
                                'Remember to add the current char.
                                theCharStringBuilder.Append(theChar)  ' If you skip the current char then it just disappears.
                                tempBounds = measureStringSize(theCharStringBuilder.ToString, textFont, bufferedBitmap, graphicsobject)
                            End If
                        Next charIndex
                        ' The last piece of an overlong word is an entry of its own, so the next
                        ' words begin a new line.
                        returnString.Add(theCharStringBuilder.ToString)
                        ' ----- If complete word will fit and current line and complete word
                    ElseIf CInt(bounds.Width + currentWordBounds.Width) <= maxWidth - 1 Then
                        ' ----- Add the entire word to string
                        theStringBuilder.Append(currentWord)
                        ' A word joins the line when CInt of its width plus the line's width is at
                        ' most maxWidth − 1. With maxWidth 200 and a line measuring 150, a 45-wide
                        ' word fits (195) and a 50-wide one does not (200).
                        theStringBuilder.Append(" ")
                        currentWordBounds = measureStringSize(theStringBuilder.ToString, textFont, bufferedBitmap, graphicsobject)

                    Else
                        ' ----- Check for a hyphenated word (ie, Multi-level)
                        If currentWord.Contains("-") Then
                            ' ----- Split into words based on hyphen
                            For Each hyphenedWord As String In currentWord.Split(New Char() {"-"c})
                                ' ----- Get bounds of the word
                                Dim hyphenedWordBounds As SizeF = measureStringSize(hyphenedWord, textFont, bufferedBitmap, graphicsobject)
                                ' ----- Determine if word will fit in current line
                                If hyphenedWordBounds.Width + currentWordBounds.Width <= maxWidth Then
                                    ' ----- Word fits, Combine words and add hyphen
                                    theStringBuilder.Append(hyphenedWord)
                                    ' A word that does not fit is split at its hyphens. Each part
                                    ' is followed by a hyphen, whether it stays on the line or
                                    ' starts a new one; the last part is followed by a space.
                                    theStringBuilder.Append("-")
                                    currentWordBounds = measureStringSize(theStringBuilder.ToString, textFont, bufferedBitmap, graphicsobject)
                                Else
                                    ' ----- Doesn't fit, create new line and add word
                                    returnString.Add(theStringBuilder.ToString())
                                    ' The line is flushed and the hyphen part starts the next one,
                                    ' followed by its hyphen.
                                    theStringBuilder.Remove(0, theStringBuilder.Length)
                                    theStringBuilder.Append(hyphenedWord)
                                    theStringBuilder.Append("-")
                                    currentWordBounds = measureStringSize(theStringBuilder.ToString, textFont, bufferedBitmap, graphicsobject)
                                End If
                            Next
                            theStringBuilder.Replace("-", " ", theStringBuilder.Length - 1, 1)
                            ' ----- Complete word won't fit in current line, so create a new blank theStringBuilder with the current word
                        Else
                            ' A word without hyphens that does not fit closes the current line and
                            ' starts the next one, followed by a space.
                            returnString.Add(theStringBuilder.ToString())
                            theStringBuilder.Remove(0, theStringBuilder.Length)
                            theStringBuilder.Append(currentWord)
                            theStringBuilder.Append(" ")
                            currentWordBounds = measureStringSize(theStringBuilder.ToString, textFont, bufferedBitmap, graphicsobject)
                        End If
                    End If
                End If

            Next i
            ' The line in progress is always added at the end, so the returned list is never
            ' empty.
            returnString.Add(theStringBuilder.ToString())
            Return returnString

        End Function

        ''' ------------------------------------------------------------------------------
        ''' <summary>
        ''' Purpose: Handles the basic font stuff: font, fontsize, boldness, italics...
        ''' </summary>
        ''' <param name="node">current LayoutNode whose font we need to know for word
        ''' wrapping</param>
        ''' <returns>Font of current node</returns>
        ''' ------------------------------------------------------------------------------
        Public Function getNodeFontStyle(ByVal node As LayoutNode) As Font

            ' ----- Get and set the font style
            Dim tempFont As Font
            Dim nodeFontFamily As FontFamily
            Dim fontSize As Integer
            Dim nodeStyle As FontStyle
            Dim parentFonttype As String


            ' A missing node gives Nothing instead of a font.
            If node Is Nothing Then
                Return Nothing
            End If

            ' ----- getting font attributes
            ' check if Font is undefined and if yes get father's one
            Select Case node.FormatFontType
                ' An "undefined" face takes the nearest ancestor's face. New FontFamily throws
                ' ArgumentException for a name that is not an installed family.
                Case "undefined"

                    parentFonttype = getParentFonttype(node)
                    nodeFontFamily = New FontFamily(parentFonttype)

                Case Else
                    nodeFontFamily = New FontFamily(node.FormatFontType)

            End Select

            ' check if fontsize = 0 and if yes check father
            Select Case node.FormatFontSize
                ' Size "0" means the size is inherited from the parent chain.
                Case "0"
                    Dim size As Integer = getParentFontsize(node)

                    fontSize = size

                Case Else
                    ' ----- Get the chars font size from its parent if contains "h"
                    Try
                        ' Numeric sizes are used directly. Other strings, such as "h2", are
                        ' resolved by getParentFontsize as an offset from the parent's size.
                        If IsNumeric(node.FormatFontSize) Then
                            fontSize = CInt(node.FormatFontSize)
                        Else
                            Dim size As Integer = getParentFontsize(node)
                            Logger.log(Me).Debug("There is something to check in the getNodeFontStyle!")
                            fontSize = size
                        End If
                    Catch ce As InvalidCastException
                        ' A size that CInt cannot convert falls back to the same parent lookup.
                        Dim size As Integer = getParentFontsize(node)
                        fontSize = size

                    End Try

            End Select

            ' ----- check if fontstyle should take attributes from node or parentnodes
            nodeStyle = FontStyle.Regular

            ' check if format attribut bold is inherited and if yes look for father
            Select Case node.FormatBold
                ' Each style attribute uses "0" to switch its flag on and "2" to inherit it from
                ' the nearest ancestor that decides it. Any other value, such as "1", leaves the
                ' flag off.
                Case CStr(2)
                    nodeStyle = getParentFontstyle(node, nodeStyle, "bold")
                Case CStr(0)
                    ' ----- Do a simple 0 + 1 = 1
                    nodeStyle += FontStyle.Bold
            End Select

            ' check if format attribut underline is inherited and if yes look for father


            Select Case node.FormatUnderline
                Case CStr(2)
                    nodeStyle = getParentFontstyle(node, nodeStyle, "underline")
                Case CStr(0)
                    ' ----- Do a simple 0 + 4 = 4
                    nodeStyle += FontStyle.Underline
            End Select

            ' check if format attribut italic is inherited and if yes look for father

            Select Case node.FormatItalic
                Case CStr(2)
                    nodeStyle = getParentFontstyle(node, nodeStyle, "italic")
                Case CStr(0)
                    ' ----- Do a simple 0 + 2 = 2
                    nodeStyle += FontStyle.Italic

            End Select

            ' check if format attribut strike is inherited and if yes look for father

            Select Case node.FormatStrike
                Case CStr(2)
                    nodeStyle = getParentFontstyle(node, nodeStyle, "strike")
                Case CStr(0)
                    ' ----- Do a simple 0 + 8 = 8
                    nodeStyle += FontStyle.Strikeout

            End Select

            ' ----- Create the font from gleaned information
            tempFont = New Font(nodeFontFamily, fontSize, nodeStyle)

            ' Flags are added as numbers, and each attribute adds its flag at most once, so the
            ' sum equals the flag combination. Bold "0" and italic "0" give 0 + 1 + 2 = 3, which
            ' is Bold Or Italic. The size is taken in points.
            Return tempFont


        End Function


        ''' ------------------------------------------------------------------------------
        ''' <summary>Purpose: Gets the fontstyle from parent nodes.</summary>
        ''' <param name="node">Current node whose font we need for word wrapping.</param>
        ''' <param name="nodeFontstyle">FontStyle: Indicates whether font is bold, italic, underline, strike etc.</param>
        ''' <param name="fontStyleType">the font attribute to look up: bold, underline, italic or strike</param>
        ''' <returns>FontStyle of current node and/or parent node</returns>
        ''' ------------------------------------------------------------------------------
        Public Function getParentFontstyle(ByVal node As LayoutNode, ByVal nodeFontstyle As FontStyle, ByVal fontStyleType As String) As FontStyle

            ' Walks up while the attribute is "2". The first ancestor with "0" adds the flag to
            ' nodeFontstyle, and one with "1" returns it unchanged. For example, if a node and its
            ' parent have bold "2" and the grandparent has "0", Regular becomes Bold.
            Dim ParentFontstyle As FontStyle

            If node IsNot Nothing Then
                Select Case fontStyleType
                    Case "bold"

                        Select Case node.FormatBold

                            Case CStr(2)
                                ' The same node is checked again one level higher; the attribute
                                ' name stays fixed throughout the walk.
                                ParentFontstyle = getParentFontstyle(node.ParentNode, nodeFontstyle, fontStyleType)
                            Case CStr(0)
                                ' ----- Do a simple 0 + 1 = 1
                                ParentFontstyle = nodeFontstyle + FontStyle.Bold
                            Case CStr(1)
                                ParentFontstyle = nodeFontstyle
                        End Select

                    Case "underline"
                        Select Case node.FormatUnderline
                            Case CStr(2)
                                ParentFontstyle = getParentFontstyle(node.ParentNode, nodeFontstyle, fontStyleType)
                            Case CStr(0)
                                ' ----- Do a simple 0 + 4 = 4
                                ParentFontstyle = nodeFontstyle + FontStyle.Underline
                            Case CStr(1)
                                ParentFontstyle = nodeFontstyle
                        End Select


                    Case "italic"
                        Select Case node.FormatItalic
                            Case CStr(2)
                                ParentFontstyle = getParentFontstyle(node.ParentNode, nodeFontstyle, fontStyleType)
                            Case CStr(0)
                                ' ----- Do a simple 0 + 2 = 2
                                ParentFontstyle = nodeFontstyle + FontStyle.Italic
                            Case CStr(1)
                                ParentFontstyle = nodeFontstyle
                        End Select


                    Case "strike"

                        Select Case node.FormatStrike
                            Case CStr(2)
                                ParentFontstyle = getParentFontstyle(node.ParentNode, nodeFontstyle, fontStyleType)
                            Case CStr(0)
                                ' ----- Do a simple 0 + 8 = 8
                                ParentFontstyle = nodeFontstyle + FontStyle.Strikeout
                            Case CStr(1)
                                ParentFontstyle = nodeFontstyle
                        End Select
                End Select

                Return ParentFontstyle
            Else
                ' Past the root no ancestor has decided, so the style is returned without the
                ' flag.
                Return nodeFontstyle
            End If

        End Function

        ''' ------------------------------------------------------------------------------
        ''' <summary>'Purpose: Get Font style from parent node
        '''	'Note: Publish Data generates the text blocks as "<font face="Arial" size="3">Text Content</font>"
        ''' </summary>
        ''' <param name="node">Current node whose parentFonttype we need for word wrapping.</param>
        ''' <returns>Font family (as string) from parent node</returns>
        ''' ------------------------------------------------------------------------------
        Private Function getParentFonttype(ByVal node As LayoutNode) As String

            ' Returns the node's own face, or walks up through "undefined" ancestors to the first
            ' one that names a face.
            Dim ParentFonttype As String

            ' get parent class and ask for font
            If IsNothing(node) Then
                Return ""

            Else
                Select Case node.FormatFontType

                    Case "undefined"

                        ' Recursion ends at the first defined face or at a Nothing parent.
                        ParentFonttype = getParentFonttype(node.ParentNode)
                    Case Else
                        ParentFonttype = node.FormatFontType

                End Select
            End If


            Return ParentFonttype

        End Function

        ''' ------------------------------------------------------------------------------
        ''' <summary>'Purpose: Get Fontsize style from parent node
        '''	'Note: Publish Data generates text content as "<Text FontSize="10" ...
        '''	'Contained text XML data is not always filled (nothing), therefore we have to check the FormatFontSize on nothing.
        '''	'Object is not always valid (IsNothing), therefore we have to check the object and, if neccessary, pass the request to the parent node.
        ''' </summary>
        ''' <param name="node">Current node whose parentFontsize we need for word wrapping.</param>
        ''' <returns>Parent Font Family (as Integer)</returns>
        ''' ------------------------------------------------------------------------------
        Private Function getParentFontsize(ByVal node As LayoutNode) As Integer

            ' Resolves a size string to points. "0" defers to the parent, and a leading "h" marks
            ' an offset from the parent's resolved size.
            Dim size As Integer

            ' get parent class and ask for font size

            Select Case node.FormatFontSize

                Case "0"
                    size = getParentFontsize(node.ParentNode)


                Case Else
                    ' With a parent of "0" and a grandparent of "10", a node of "h2" resolves to
                    ' 10 + 2 = 12, and "h-1" would give 9.
                    If node.FormatFontSize.StartsWith("h") Then
                        size = CInt(getParentFontsize(node.ParentNode)) + CInt(node.FormatFontSize.Substring(1, node.FormatFontSize.Length - 1))
                    Else
                        ' Other strings are read by Val, which takes the leading number: "12px"
                        ' gives 12, and text with no leading digits gives 0.
                        size = CInt(Val(node.FormatFontSize))

                    End If


            End Select

            Return size

        End Function

        ''' ------------------------------------------------------------------------------
        ''' <summary>'Purpose: Get Font Foreground color from parent, if undefined in child
        ''' Note: Publish Data generates text content as "<Text FontSize="10" ...
        '''	Contained text XML data is not always filled (nothing), therefore we have to check the FormatFontSize on nothing.
        '''	Object is not always valid (IsNothing), therefore we have to check the object and, if neccessary, pass the request to the parent node.
        ''' </summary>
        ''' <param name="node">LayoutNode,  the node parsed in from the frontend</param>
        ''' <returns>Foregroundcolor as color</returns>
        ''' ------------------------------------------------------------------------------

        Private Function getNodeFGColor(ByVal node As LayoutNode) As Color

            ' Resolves a node's text colour: "undefined" inherits from the parent chain, anything
            ' else is parsed as an HTML colour.
            Dim nodeColor, parentColor As Color

            If node Is Nothing Then
                ' Returning Nothing from a Color function yields the structure's default value,
                ' Color.Empty.
                Return Nothing
            End If
            ' get parent class and ask for font
            Select Case node.FormatFGColor
                Case "undefined"

                    ' Walks up until a node defines a colour; every node on the way must say
                    ' "undefined".
                    parentColor = getNodeFGColor(node.ParentNode)
                    nodeColor = parentColor


                Case Else

                    ' ColorTranslator.FromHtml accepts forms such as "#FF0000" or names such as
                    ' "Red"; a string it cannot parse throws.
                    nodeColor = ColorTranslator.FromHtml(node.FormatFGColor)


            End Select


            Return nodeColor

        End Function

        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' Purpose: Display the fix text element.  We need to check to see if it's
        '''            too wide for the current control.
        ''' Returns: Void         
        ''' Dependencies:
        '''     assTool.GetFixText, DisplayWrappedText
        ''' </summary>
        ''' <param name="ChildNode">Current layout node to be drawn (child node)</param>
        ''' <param name="bufferedBitmap">image object to be drawn on</param>
        ''' <param name="BufferedGraphics">Environment to be drawn in</param>
        ''' <param name="NodeColor">color the fixtext is to be drawn in</param>
        ''' ----------------------------------------------------------------------------
        Private Sub drawFixText(ByVal ChildNode As LayoutNode, ByVal bufferedBitmap As Image, ByVal BufferedGraphics As Graphics, ByVal NodeColor As Color)

            Dim displayString As String
            Dim nodeStringFont As Font
            Dim nodeTextSize As SizeF


            ' The node's content is a key for GetFixText, not the text to show.
            displayString = assTool.GetFixText(ChildNode.Content)
            nodeStringFont = getNodeFontStyle(ChildNode)
            nodeTextSize = measureStringSize(displayString, nodeStringFont, bufferedBitmap, BufferedGraphics)
            ' Wrapped fixed text is highlighted line by line inside displayWrappedText.
            If nodeTextSize.Width > Single.Parse(ChildNode.FormatMaxWidth) Then
                displayWrappedText(displayString, BufferedGraphics, ChildNode, nodeStringFont, bufferedBitmap, CType(ChildNode.FormatMaxWidth, Integer), NodeColor)
            Else

                ' The highlight is painted first so the text is drawn over it.
                Me.drawHighlight(ChildNode, displayString, nodeStringFont, bufferedBitmap, BufferedGraphics, 0)

                Using processSpecTextBrush = New SolidBrush(NodeColor)

                    BufferedGraphics.DrawString(displayString & System.Environment.NewLine, nodeStringFont, processSpecTextBrush, New PointF(CType(ChildNode.XCoordinate, Single), CType(ChildNode.YCoordinate, Single)))

                End Using
            End If

        End Sub

        Private Sub drawHighlight(ByVal Node As LayoutNode, ByVal textInNode As String, ByVal NodeFont As Font, ByVal bufferedBitmap As Image, ByVal BufferedGraphics As Graphics, ByVal yOffset As Single)

            ' Only nodes in the highlight list are handled. For each match in each row, the text
            ' before the match is measured to find where the match starts, and a rectangle the
            ' size of the search text is filled there.
            If _highlightlist.Contains(Node) Then
                ' The search text's own size is used for every rectangle, whatever text the
                ' pattern actually matched.
                Dim highlightBounds As SizeF = measureStringSize(match, NodeFont, bufferedBitmap, BufferedGraphics)
                ' highlight
                Dim highlightBeginnString, DeaultLine As String
                Dim splittedstrings() As String
                ' Splitting on the CR and LF characters with empty entries removed means the row
                ' index counts only non-empty lines.
                splittedstrings = textInNode.Split(System.Environment.NewLine.ToCharArray, StringSplitOptions.RemoveEmptyEntries)

                For indexinternRow As Integer = 0 To splittedstrings.Length - 1
                    Dim rowstring As String = splittedstrings(indexinternRow)

                    Try

                        ' The lower-cased row is searched with the lower-cased pattern. An invalid
                        ' pattern is caught below.
                        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(rowstring.ToLower, match.ToLower())

                            DeaultLine = ""
                            ' The prefix begins with one newline per earlier row, so measuring it
                            ' gives a height that covers all rows above plus this one.
                            For indexOflineSpace As Integer = 1 To indexinternRow
                                DeaultLine &= System.Environment.NewLine

                            Next

                            ' The row's text before the match gives the horizontal start of the
                            ' match.
                            If m.Index > 0 Then
                                highlightBeginnString = rowstring.Substring(0, m.Index)
                                DeaultLine &= highlightBeginnString
                            Else
                                ' For a match at the start of the row, a single space is measured
                                ' so the prefix is never blank.
                                DeaultLine &= " "
                            End If

                            Dim indexOfRowBeginInTextRowTextBitmapSize As SizeF

                            indexOfRowBeginInTextRowTextBitmapSize = measureStringSize(DeaultLine, NodeFont, bufferedBitmap, BufferedGraphics)

                            Dim highlightX, highlightY As Single
                            ' The x position is the node's X plus 0.99 times (prefix width − 5).
                            ' With X = 50 and a prefix width of 105, that is 50 + 100 × 0.99 =
                            ' 149.
                            highlightX = CDbl(Node.XCoordinate) + (indexOfRowBeginInTextRowTextBitmapSize.Width - 5) * 0.99

                            ' This is the bottom edge of the row; the rectangle is drawn upward
                            ' from it by the search text's height. With a line height of 15, row
                            ' index 1, yOffset 0 and Y = 200, highlightY is 230 and the rectangle
                            ' spans 215 to 230.
                            highlightY = CSng(Node.YCoordinate) + indexOfRowBeginInTextRowTextBitmapSize.Height + yOffset

                            Using highlightBrush = New SolidBrush(Color.FromArgb(CType(255, Byte), CType(220, Byte), CType(0, Byte)))

                                ' Same yellow as the RTF box highlighting.
                                BufferedGraphics.FillRectangle(highlightBrush, highlightX, highlightY - highlightBounds.Height, highlightBounds.Width, highlightBounds.Height)
                            End Using

                        Next
                    Catch ex As Exception
                        ' An exception stops highlighting for the rest of this row only; later
                        ' rows are still searched.
                        Logger.log(Me).Debug("Error with RegularExpression: invalid search entry?")
                    End Try

                Next


            End If
        End Sub

#End Region

    End Class

End Namespace
