' Turns a small HTML-like markup into a tree of LayoutNode objects, then works out a size and
' position for each node below the root so the tree can be drawn onto a bitmap.
' ParseLayoutTextToTree runs first. It streams the markup through an XmlReader, passes font
' formatting from parent to child, and applies class styles read from a comment inside a style
' element. One of three layout passes then walks the tree depth first: fill-in, second screen or
' preview. Each pass measures text with a Graphics made from the bitmap, wraps it, attaches or
' reuses WinForms controls for user fields, and pushes heights and widths up to the ancestors. The
' indexer fields are shared across the recursion, so pooled controls are handed out in document
' order.
Imports System.Drawing
Imports System.Xml
Imports System.IO
Imports Torrelio.QuestTool.Assessment.UserFieldDefinitions
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolSettings



Namespace GuiParsing
''' <summary>
''' Keeps state between calls. The parser fills the CSS tables, and the layout passes advance the
''' tab and pool indexers. One instance should therefore not run two passes at the same time.
''' </summary>
Public Class QuestToolHtmlParser

    ''' <summary>
    ''' Written into FormatAlignment by center, caption and h1 to h6 tags. An align attribute later
    ''' overwrites FormatAlignment with the raw attribute text instead of one of these values.
    ''' </summary>
    Private Enum Alignment
        Center
        Left
        Right
        Undefined

    End Enum

    ''' <summary>
    ''' Yes marks a flag switched on by a tag such as b or u. Child elements copy the parent's
    ''' state, so a flag stays on through nested tags.
    ''' </summary>
    Private Enum FormatState
        Yes
        No
        Undefined
    End Enum

    ''' <summary>
    ''' Pixel padding added to the width and height of rating and process-control nodes, and to the
    ''' width of evidence combo nodes. The width is still capped at the node's maximum width.
    ''' </summary>
    Private Const INT_ratingFieldOffset As Integer = 5
    ''' <summary>
    ''' Not Nothing only between a style start tag and its end tag. That window is what lets a
    ''' comment inside the style element be read as CSS definitions. Comments anywhere else are
    ''' ignored.
    ''' </summary>
    Private currentStyles As Hashtable
    ''' <summary>
    ''' Published when a style element closes and read by applyCSSstyle. A class attribute can only
    ''' be handled after some style block has closed, because applyCSSstyle enumerates this table.
    ''' </summary>
    Private cssstyles As Hashtable
    ''' <summary>
    ''' Supplies the settings, the standard texts, the user field definitions, the pooled-control
    ''' factories and the event handlers that get attached to newly created controls.
    ''' </summary>
    Private ParserAssessmentTool As IQuestToolOperator
    Private strtest As String
    ''' <summary>
    ''' Running TabIndex given to each user-field control in the order the pass meets them, hidden
    ''' controls included. Only DefineFinalNodeProperties resets it to 1.
    ''' </summary>
    Private tabIndexer As Integer
    ''' <summary>
    ''' The rtf, rating, process-control, evidence and applicable indexers are 1-based positions
    ''' into the matching GlobalControlsHolder pools. Each points at the next pooled control to
    ''' claim for a node that has none yet. When an indexer passes the pool's Count, the tool is
    ''' asked to add one more control first.
    ''' </summary>
    Private rtfIndexer As Integer
    Private ratingFieldIndexer As Integer
    Private processControlIndexer As Integer
    Private evidenceComboBoxIndexer As Integer
    Private applicableComboBoxIndexer As Integer
    ''' <summary>
    ''' Sets four of the indexers to 1. The evidence and applicable combo indexers start at 0 and
    ''' become 1 once DefineFinalNodeProperties runs. The concrete operator is stored through its
    ''' interface.
    ''' </summary>
    Public Sub New(ByVal questTool As QuestToolOperator)
        ParserAssessmentTool = questTool
        tabIndexer = 1
        rtfIndexer = 1
        ratingFieldIndexer = 1
        processControlIndexer = 1

    End Sub

    ''' <summary>
    ''' Builds the layout tree from the markup in one forward read, tracking a current node and its
    ''' parent. Element starts descend, text creates a leaf and steps straight back, and end tags
    ''' climb one level. When rootNode is Nothing, the method returns Nothing without parsing.
    ''' Otherwise it returns the node that is current after the last end tag. For well-formed input
    ''' that is the node of the outermost element, because its end tag finds no parent to climb to.
    ''' </summary>
    Public Function ParseLayoutTextToTree(ByVal layoutText As String, ByVal rootNode As LayoutNode) As LayoutNode

        If Not rootNode Is Nothing Then
            ' The XML declaration is prepended so the reader sees a full UTF-8 document. The
            ' layout text must be well-formed XML with one root element, or the XmlReader throws
            ' an XmlException during Read.
            Dim textBuffer As String = "<?xml version=""1.0"" encoding=""utf-8"" ?>"
            textBuffer = textBuffer & layoutText
            Dim myMemStream As New MemoryStream()
            ' The text is encoded as UTF-8 bytes so the bytes match the encoding named in the
            ' prepended declaration.
            myMemStream = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(textBuffer))
            Dim myStreamReader As New StreamReader(myMemStream)
            Dim reader As XmlReader = Xml.XmlReader.Create(myStreamReader)
            Dim currentNode As LayoutNode = Nothing
            Dim parentNode As LayoutNode = Nothing


            ' Only element starts, text, end tags and comments are handled. Whitespace between
            ' tags arrives as a separate node type, so it never becomes a text node.
            While reader.Read()
                Select Case reader.NodeType
                    Case XmlNodeType.Element
                        Select Case reader.Name
                            ' For Style nodes
                            Case "style"
                                ' A fresh table marks the start of a style block. The next comment
                                ' read before the matching end tag is parsed into it.
                                currentStyles = New Hashtable()

                            ' br and hr are normally written as empty elements, which produce no
                            ' end tag. Each becomes a text node whose Content is the tag name, and
                            ' the parser steps back to the parent at once. The layout passes later
                            ' recognise the contents "br" and "hr". Only a color attribute is read
                            ' for them here.
                            Case "br", "hr"
                                currentNode = createNewNode(currentNode, parentNode, "text")
                                parentNode = currentNode.ParentNode
                                currentNode.Content = reader.Name


                                If reader.HasAttributes Then
                                    While reader.MoveToNextAttribute()
                                        Dim attrName = reader.Name

                                        Select Case attrName
                                            Case "color"
                                                currentNode.FormatFGColor = reader.Value
                                        End Select
                                    End While
                                End If

                                ' Returning to the parent keeps the following siblings attached to
                                ' the same element, just as a real end tag would.
                                currentNode = parentNode
                                parentNode = currentNode.ParentNode

                            ' Every other element becomes a node typed by its tag name and is
                            ' added under the current node. Self-closing elements other than br
                            ' and hr produce no end tag, so the following content nests inside
                            ' them.
                            Case Else
                                currentNode = createNewNode(currentNode, parentNode, reader.Name)
                                parentNode = currentNode.ParentNode

                                ' Formatting is inherited before the tag applies its own flags, so
                                ' b containing i gives the inner node both bold and italic. The
                                ' font size is copied only when Val reads it as positive: "+2"
                                ' gives 2 and is inherited, while "-2" and "h+1" give -2 and 0 and
                                ' are not. Colours and border are not inherited here.
                                If Not IsNothing(parentNode) Then
                                    currentNode.FormatFontType = parentNode.FormatFontType
                                    If Val(parentNode.FormatFontSize) > 0 Then
                                        currentNode.FormatFontSize = parentNode.FormatFontSize
                                    End If
                                    currentNode.FormatBold = parentNode.FormatBold
                                    currentNode.FormatItalic = parentNode.FormatItalic
                                    currentNode.FormatStrike = parentNode.FormatStrike
                                    currentNode.FormatSubscript = parentNode.FormatSubscript
                                    currentNode.FormatSuperscript = parentNode.FormatSuperscript
                                    currentNode.FormatUnderline = parentNode.FormatUnderline
                                    currentNode.FormatAlignment = parentNode.FormatAlignment

                                End If

                                ' field and td nodes flow horizontally. Other tags leave
                                ' PositioningBehavior unchanged. Size changes are kept as strings
                                ' such as "+2" or "h-1" rather than numbers.
                                Select Case reader.Name
                                    Case "field"
                                        currentNode.PositioningBehavior = "horizontal"
                                    Case "td"
                                        currentNode.PositioningBehavior = "horizontal"
                                    Case "b" 'bold
                                        currentNode.FormatBold = FormatState.Yes
                                    Case "i" 'italic
                                        currentNode.FormatItalic = FormatState.Yes
                                    Case "strike", "s" 'strikethrough
                                        currentNode.FormatStrike = FormatState.Yes
                                    Case "u" 'underline
                                        currentNode.FormatUnderline = FormatState.Yes
                                    Case "sub" 'subscript
                                        currentNode.FormatSubscript = FormatState.Yes
                                    Case "sup" 'superscript
                                        currentNode.FormatSuperscript = FormatState.Yes
                                    Case "center" 'center
                                        currentNode.FormatAlignment = Alignment.Center
                                    Case "big" 'increases font size
                                        currentNode.FormatFontSize = "+2"
                                    Case "small" 'decreases font size
                                        currentNode.FormatFontSize = "-2"
                                    Case "caption" 'centers, bold & underline titles
                                        currentNode.FormatAlignment = Alignment.Center
                                        currentNode.FormatBold = FormatState.Yes
                                        currentNode.FormatUnderline = FormatState.Yes
                                        currentNode.FormatFontSize = "+3"
                                    Case "q" 'quotations make text Courier New and add border
                                        currentNode.FormatFontType = "Courier New"
                                        currentNode.FormatBorder = FormatState.Yes
                                    Case "strong" 'strong bolds, italicizes and increases font size
                                        currentNode.FormatBold = FormatState.Yes
                                        currentNode.FormatItalic = FormatState.Yes
                                        currentNode.FormatFontSize = "+1"
                                    Case "em" 'emphasis bolds
                                        currentNode.FormatBold = FormatState.Yes
                                    Case "a" 'anchor links underline and change color
                                        currentNode.FormatUnderline = FormatState.Yes
                                        currentNode.FormatFGColor = "#3366FF"
                                    Case "h1" 'Heading Level 1
                                        currentNode.FormatAlignment = Alignment.Center
                                        currentNode.FormatBold = FormatState.Yes
                                        currentNode.FormatFontSize = "h+1"
                                    Case "h2" 'Heading Level 2
                                        currentNode.FormatAlignment = Alignment.Center
                                        currentNode.FormatBold = FormatState.Yes
                                        currentNode.FormatItalic = FormatState.Yes
                                    Case "h3" 'Heading Level 3
                                        currentNode.FormatAlignment = Alignment.Center
                                        currentNode.FormatBold = FormatState.Yes
                                        currentNode.FormatUnderline = FormatState.Yes
                                        currentNode.FormatFontSize = "h-1"
                                    Case "h4" 'Heading Level 4
                                        currentNode.FormatAlignment = Alignment.Center
                                        currentNode.FormatBold = FormatState.Yes
                                        currentNode.FormatFontSize = "h-1"
                                    Case "h5" 'Heading Level 5
                                        currentNode.FormatAlignment = Alignment.Center
                                        currentNode.FormatItalic = FormatState.Yes
                                        currentNode.FormatUnderline = FormatState.Yes
                                    Case "h6" 'Heading Level 6
                                        currentNode.FormatAlignment = Alignment.Center
                                        currentNode.FormatUnderline = FormatState.Yes
                                    Case "col"
                                    Case "p"
                                    Case Else
                                        'nothing
                                End Select

                        End Select


                        ' Attributes are applied after the tag defaults, so they win. For example,
                        ' an h1 with align="left" ends up with FormatAlignment "left" instead of
                        ' Alignment.Center. Attribute order also matters: a class style overwrites
                        ' colour and font values set by earlier attributes, and later attributes
                        ' overwrite the style again.
                        If reader.HasAttributes Then
                            While reader.MoveToNextAttribute()
                                Dim attrName = reader.Name

                                Select Case attrName
                                    Case "objectNumber"
                                        currentNode.ObjectNumber = reader.Value
                                    Case "processAttributeNumber"
                                        currentNode.ProcessAttributeNumber = reader.Value
                                    Case "displayLevel"
                                        currentNode.DisplayLevel = reader.Value
                                    Case "fieldType"
                                        currentNode.FieldType = reader.Value
                                    Case "fieldId"
                                        ' fieldId becomes Content, which the layout passes use as
                                        ' the key into the user field list, the fix text list and
                                        ' the process-specific text lookup. src, href and name
                                        ' also write Content, and whichever of these comes last
                                        ' wins.
                                        currentNode.Content = reader.Value
                                    Case "bgcolor" 'For all others
                                        currentNode.FormatBGColor = reader.Value
                                    Case "width"
                                        currentNode.FormatDefinedWidth = reader.Value
                                    Case "text", "color"
                                        currentNode.FormatFGColor = reader.Value
                                    Case "align"
                                        ' Stores the raw attribute text, such as "left", in place
                                        ' of the enum value a tag may have set.
                                        currentNode.FormatAlignment = reader.Value
                                    Case "face"
                                        currentNode.FormatFontType = reader.Value
                                    Case "size"
                                        currentNode.FormatFontSize = reader.Value
                                    Case "valign"
                                        currentNode.FormatVAlignment = reader.Value
                                    Case "border"
                                        currentNode.FormatBorder = reader.Value
                                    Case "height"
                                        currentNode.FormatHeight = reader.Value
                                    Case "src", "href", "name"
                                        currentNode.Content = reader.Value
                                    Case "type"
                                        currentNode.FormatListStyle = reader.Value
                                    Case "class"
                                        ' applyCSSstyle returns the same node it receives, with
                                        ' the matching class style copied onto it.
                                        currentNode = applyCSSstyle(currentNode, reader.Value)

                                End Select
                            End While
                        End If


                    ' Text becomes a horizontal "text" leaf under the current element, and the
                    ' parser returns to that element. For p containing "a", then b with "c", then
                    ' "d", the p node gets three children: text "a", node b, text "d". Text nodes
                    ' do not copy the parent's formatting here.
                    Case XmlNodeType.Text

                        currentNode = createNewNode(currentNode, parentNode, "text")
                        parentNode = currentNode.ParentNode
                        currentNode.Content = reader.Value
                        currentNode.PositioningBehavior = "horizontal"
                        currentNode = parentNode
                        parentNode = currentNode.ParentNode

                    ' Closing a style element publishes the collected definitions. Each later
                    ' style block replaces the previous table entirely, so only the last block's
                    ' classes remain usable.
                    Case XmlNodeType.EndElement
                        Select Case reader.Name
                            ' For Style nodes
                            Case "style"
                                cssstyles = currentStyles
                                currentStyles = Nothing


                            Case Else
                                ' At the outermost end tag the parent is Nothing, so the current
                                ' node stays on the root element. That is the node returned.
                                If Not parentNode Is Nothing Then
                                    currentNode = parentNode
                                    parentNode = currentNode.ParentNode
                                End If

                        End Select
                    Case XmlNodeType.Comment

                        ' Outside a style element comments are ignored. Inside one, each comment
                        ' replaces the collected table, so only the last comment in a style block
                        ' counts.
                        If Not currentStyles Is Nothing Then
                            currentStyles = createCssStyles(reader.Value)
                        End If

                End Select
            End While
            ' Closing the reader first, then the StreamReader, then the MemoryStream releases the
            ' wrappers before the stream they read from.
            Dim newroot = currentNode
            reader.Close()
            myStreamReader.Close()
            myMemStream.Close()
            Return newroot

        Else

            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Scans every parsed definition and copies it onto the node when both the definition's tag
    ''' equals the node type and its class equals the attribute value. All six properties are
    ''' assigned whenever a definition matches, even ones the definition never set. Only these six
    ''' properties are transferred.
    ''' </summary>
    Private Function applyCSSstyle(ByVal current As LayoutNode, ByVal classname As String) As LayoutNode

        Dim theStyle As DictionaryEntry
        Dim theProperty As CssStyle
        Dim myEnumerator As IDictionaryEnumerator = cssstyles.GetEnumerator()
        While myEnumerator.MoveNext()
            theStyle = CType(myEnumerator.Current, DictionaryEntry)
            theProperty = DirectCast(theStyle.Value, CssStyle)
            If current.NodeType.Equals(theProperty.AffectedTag) AndAlso theProperty.AffectedClass.Equals(classname) Then

                current.FormatFGColor = theProperty.Color
                current.FormatFontType = theProperty.FontFamily
                current.FormatFontSize = theProperty.FontSize
                current.FormatVAlignment = theProperty.VerticalAlign
                current.FormatBGColor = theProperty.BackgroundColor
                current.FormatListStyle = theProperty.ListStyle


            End If

        End While
        Return current
    End Function


    ''' <summary>
    ''' Reads CSS written with angle brackets instead of braces: definitions end with "&gt;" and
    ''' separate name from properties with "&lt;". For example, "p.note &lt; color: red; font-size:
    ''' 10 &gt;" yields the key "p.note", tag "p", class "note", Color "red" and FontSize "10". A
    ''' name without a dot, a definition without "&lt;", a property without ":" or a repeated name
    ''' makes this throw. Unknown property names are skipped.
    ''' </summary>
    Private Shared Function createCssStyles(ByVal comment As String) As Hashtable

        Dim styles = New Hashtable()

        Dim trimmedString As String = comment.TrimStart
        trimmedString = trimmedString.TrimEnd
        Dim styledef As Array
        Dim cssStyle As CssStyle
        Dim i As Integer
        ' The text after the last ">" is usually empty once trimmed, and the empty-string test
        ' below skips it.
        styledef = trimmedString.Split(">")
        For i = 0 To styledef.Length - 1

            cssStyle = New CssStyle()
            Dim trimmedstyleDef As String = styledef.GetValue(i).ToString.TrimStart
            trimmedstyleDef = trimmedstyleDef.TrimEnd
            If Not String.IsNullOrEmpty(trimmedstyleDef) Then
                Dim attrPair As Array = trimmedstyleDef.Split("<")

                cssStyle.Name = attrPair.GetValue(0).ToString.TrimEnd
                ' Only the first dot splits the name, so "td.a.b" gives tag "td" and class "a".
                Dim nameArr As Array = cssStyle.Name.Split(".")
                cssStyle.AffectedTag = nameArr.GetValue(0).ToString.TrimEnd
                cssStyle.AffectedClass = nameArr.GetValue(1).ToString.TrimEnd
                Dim properties As String = attrPair.GetValue(1)

                ' A trailing ";" leaves an empty last segment, which is skipped. Values are cut at
                ' the second ":", so a value that contains a colon keeps only its first part.
                For Each prop As String In properties.Split(";")
                    Dim property1 As String = prop
                    If Not String.IsNullOrEmpty(property1) Then
                        Dim pair = property1.ToString.Split(":")
                        Dim feature As String = pair.GetValue(0).ToString.TrimStart
                        feature = feature.TrimEnd
                        Dim value As String = pair.GetValue(1).ToString.TrimStart
                        value = value.TrimEnd


                        Select Case feature
                            Case "color"
                                cssStyle.Color = value

                            Case "font-family"
                                cssStyle.FontFamily = value

                            Case "font-size"
                                cssStyle.FontSize = value

                            Case "font"
                                cssStyle.Font = value
                            Case "vertical-align"
                                cssStyle.VerticalAlign = value
                            Case "background-color"
                                cssStyle.BackgroundColor = value
                            Case "background"
                                cssStyle.Background = value
                            Case "list-style-type"
                                cssStyle.ListType = value
                            Case "list-style"
                                cssStyle.ListStyle = value
                            Case "border"
                                cssStyle.Border = value

                        End Select
                    End If


                Next

                ' The trimmed name is the key, so two definitions with the same name make
                ' Hashtable.Add throw an ArgumentException.
                styles.Add(cssStyle.Name, cssStyle)
            End If

        Next

        Return styles

    End Function
    ''' <summary>
    ''' The new node goes under current when there is one, otherwise under parent. It is added to
    ''' that node's ChildNodes and given its type. The parameters are ByVal, so callers read the new
    ''' node's ParentNode afterwards to update their own parent variable.
    ''' </summary>
    Private Shared Function createNewNode(ByVal current As LayoutNode, ByVal parent As LayoutNode, ByVal type As String) As LayoutNode
        If Not current Is Nothing Then
            parent = current
            current = Nothing
        End If
        current = New LayoutNode()
        current.ParentNode = parent
        If Not parent Is Nothing Then
            parent.ChildNodes.Add(current)
        End If
        current.NodeType = type
        Return current
    End Function


    ''' <summary>
    ''' Entry point of the fill-in pass. It validates its arguments, reads the note and description
    ''' settings, restarts every pool indexer, and lays out the children of node. The root itself is
    ''' not reset or measured. Its FormatMaxWidth, XCoordinate and YCoordinate are read as they
    ''' stand, and every child derives its own values from them.
    ''' </summary>
    Public Sub DefineFinalNodeProperties(ByVal node As LayoutNode, ByVal process As CurrentFillInProcess, ByVal bufferedBitmap As Image)

        If node Is Nothing Then Throw New ArgumentNullException("node")
        If process Is Nothing Then Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)
        If bufferedBitmap Is Nothing Then Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)


        ' getLineAmount returns -1 when no note intensity matches the setting. Throughout the
        ' pass, -1 hides note fields and any field with a negative DisplayLevel.
        Dim lines As Integer = getLineAmount(ParserAssessmentTool.UserSettings.NotesIntensity)
        ' For processes whose id ends in ".GQ", a -1 is raised to 1, so note fields stay visible
        ' there whatever the setting.
        If lines = -1 And process.ProcessId.EndsWith(".GQ") Then lines = 1
        Dim graphicsobject As Graphics = Graphics.FromImage(bufferedBitmap)
        ' Restarting the indexers makes each layout claim pooled controls from the first entry
        ' again, so repeated layouts hand out the same pool members in document order.
        tabIndexer = 1
        rtfIndexer = 1
        ratingFieldIndexer = 1
        processControlIndexer = 1
        evidenceComboBoxIndexer = 1
        applicableComboBoxIndexer = 1
        Dim stdUserTextFieldColor As Color = ColorTranslator.FromHtml(ParserAssessmentTool.ToolSettings.DesignSettings.StandardUserFieldsTextColor)

        ' Fields whose absolute DisplayLevel exceeds this value are hidden. For example, four
        ' items in the description combo and a DescriptionIntensity of 1 give 3, so a level of -4
        ' or 4 is hidden while 3 is shown.
        Dim maxDisplayLevel As Integer = My.Forms.MainWindow.ribbonComboBoxFillinDescription.Items.Count - ParserAssessmentTool.UserSettings.DescriptionIntensity

        ' The recursion adds one id per user field found. Clearing first keeps the list to exactly
        ' the fields of this layout.
        process.ListOfAllControlIds.Clear()

        ' The Graphics object is created once and shared by every measurement in the recursion. It
        ' is disposed only after the whole tree has been laid out.
        DefineFinalNodePropertiesrecursive(node, process, bufferedBitmap, graphicsobject, lines, stdUserTextFieldColor, maxDisplayLevel)
        graphicsobject.Dispose()

    End Sub

    ''' <summary>
    ''' For each child in order: reset its geometry, derive its maximum width, measure it by type,
    ''' position it against its parent and previous sibling, adjust its row for field texts, push
    ''' its size to the ancestors, record slider positions, then recurse. A node's position is fixed
    ''' before its own children are laid out. The children then grow the node through
    ''' AddHeightToParents.
    ''' </summary>
    Public Sub DefineFinalNodePropertiesrecursive(ByVal node As LayoutNode, ByVal process As CurrentFillInProcess, ByVal bufferedBitmap As Image, ByVal graphicsobject As Graphics, ByVal lines As Integer, ByVal stdUserTextFieldColor As Color, ByVal maxDisplayLevel As Integer)

        For elementCounter As Integer = 0 To node.ChildNodes.Count - 1
            Dim currentNode As LayoutNode = node.ChildNodes.Item(elementCounter)
            ' The same tree can go through this pass again, as the ControlIndex reuse shows.
            ' AddHeightToParents and AddWidthToParents add to existing values, so without this
            ' reset sizes would grow with every pass.
            currentNode.FormatHeight = 0
            currentNode.FormatWidth = 0
            currentNode.XCoordinate = 0
            currentNode.YCoordinate = 0

            ' "100%" copies the parent's maximum width. Any other value goes to
            ' getDefinedNodeWidth, which accepts a plain number or a number followed by one suffix
            ' character such as "%". For example, "50%" under a parent of 600 gives 300.
            If currentNode.FormatDefinedWidth.Equals("100%") Then
                currentNode.FormatMaxWidth = currentNode.ParentNode.FormatMaxWidth
            Else
                currentNode.FormatMaxWidth = getDefinedNodeWidth(currentNode, currentNode.ParentNode.FormatMaxWidth)
            End If

            Select Case currentNode.NodeType

                Case "field"

                    Select Case currentNode.FieldType

                        Case "prozessspezificText"


                            If Not (lines = -1 And CInt(currentNode.DisplayLevel) < 0) And Not (Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel) Then
                                Dim currentProcess As Assessment.StandardTextsProcessDimension.Process = DirectCast(ParserAssessmentTool.Assessment.StandardTextsPD.Processes(process.ProcessId), Assessment.StandardTextsProcessDimension.Process)

                                Dim procText As ProcessSpecText = ParserAssessmentTool.GetProcessSpecificText(currentProcess, currentNode.Content, currentNode.ObjectNumber, currentNode.ProcessAttributeNumber)
                                Dim procSpecText As String = procText.ProcSpecText

                                Dim heightAddition As Integer = 0
                                ' Texts of type PopupOnly get 3 extra pixels for every line
                                ' counted below.
                                If procText.PopupType.Equals("PopupOnly") Then
                                    heightAddition = 3
                                End If


                                Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)
                                Dim stringsize As SizeF = measureStringSize(procSpecText, aktFont, bufferedBitmap, graphicsobject)
                                Dim aktIndex As Integer = currentNode.ParentNode.ChildNodes.IndexOf(currentNode)
                                Dim summedWidth As Single = 0
                                Dim trNode = currentNode.ParentNode
                                ' Climbs to the enclosing td. A field must sit inside a td,
                                ' otherwise the climb runs past the root and fails on a Nothing
                                ' node.
                                Do While Not trNode.NodeType.Equals("td")
                                    trNode = trNode.ParentNode
                                Loop
                                Dim trIndex As Integer = trNode.ParentNode.ChildNodes.IndexOf(trNode)
                                ' Width already taken on the current row of the td by earlier
                                ' field nodes. Adding this text's width gives where the text would
                                ' end if placed on that row.
                                summedWidth = getChildrenWidth(trNode, currentNode, summedWidth)
                                summedWidth = summedWidth + stringsize.Width


                                stringsize.Height += heightAddition
                                currentNode.LastLineWidth = 0
                                Dim stringsize2 As New SizeF
                                ' The text alone is wider than the node: wrap it, clamp the width
                                ' to the maximum, and store the last line's width so the next
                                ' sibling can continue on that line. The height is the sum of the
                                ' wrapped lines plus the PopupOnly addition. If content earlier on
                                ' the row pushes past the maximum, one more first-line height is
                                ' added. For example, max 300, text 500 and preceding 100 give a
                                ' sum of 600, which differs from 500, so one extra line is added.
                                If stringsize.Width > Single.Parse(currentNode.FormatMaxWidth) Then

                                    Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(procSpecText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                    stringsize.Height = 0
                                    If summedWidth > Single.Parse(currentNode.FormatMaxWidth) And (Not summedWidth = stringsize.Width) Then
                                        stringsize2 = measureStringSize(wrappedlist(0), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height + heightAddition

                                    End If
                                    stringsize.Width = Single.Parse(currentNode.FormatMaxWidth)
                                    Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                    currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width

                                    For i As Integer = 0 To wrappedlist.Count - 1
                                        stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height + heightAddition
                                    Next

                                End If
                                ' The text fits by itself but not after the content before it on
                                ' the row, so it is wrapped and the height recounted from zero.
                                ' After the block above the width equals the maximum, so at most
                                ' one of the two blocks runs.
                                If summedWidth > Single.Parse(currentNode.FormatMaxWidth) And stringsize.Width < Single.Parse(currentNode.FormatMaxWidth) Then

                                    Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(procSpecText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                    Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                    currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width
                                    stringsize.Height = 0
                                    For i As Integer = 0 To wrappedlist.Count - 1
                                        stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height + heightAddition
                                    Next

                                End If


                                ' These values feed the positioning below and the propagation to
                                ' the parents.
                                currentNode.FormatWidth = stringsize.Width
                                currentNode.FormatHeight = stringsize.Height

                            End If

                        ' Same measuring and wrapping as process-specific texts, but without the
                        ' PopupOnly height addition. The text comes from GetFixText, keyed by the
                        ' node's Content.
                        Case "fixText"

                            Dim currentFixText As Assessment.FixTexts02.FixText = DirectCast(ParserAssessmentTool.Assessment.FixTexts.FixTextsList(currentNode.Content), FixTexts02.FixText)
                            ' Uses the same visibility rule as process-specific texts: notes off
                            ' with a negative level, or an absolute level above maxDisplayLevel,
                            ' hides the text.
                            If Not (lines = -1 And CInt(currentNode.DisplayLevel) < 0) And Not (Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel) Then

                                currentNode.LastLineWidth = 0
                                Dim newfixText As String = ParserAssessmentTool.GetFixText(currentNode.Content)
                                Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)

                                Dim stringsize As SizeF = measureStringSize(newfixText, aktFont, bufferedBitmap, graphicsobject)
                                Dim aktIndex As Integer = currentNode.ParentNode.ChildNodes.IndexOf(currentNode)
                                Dim summedWidth As Single = 0
                                Dim trNode = currentNode.ParentNode
                                Do While Not trNode.NodeType.Equals("td")
                                    trNode = trNode.ParentNode
                                Loop
                                Dim trIndex As Integer = trNode.ParentNode.ChildNodes.IndexOf(trNode)
                                summedWidth = getChildrenWidth(trNode, currentNode, summedWidth)
                                summedWidth = summedWidth + stringsize.Width

                                Dim stringsize2 As New SizeF
                                If stringsize.Width > Single.Parse(currentNode.FormatMaxWidth) Then

                                    Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(newfixText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                    stringsize.Height = 0

                                    If summedWidth > Single.Parse(currentNode.FormatMaxWidth) And (Not summedWidth = stringsize.Width) Then
                                        stringsize2 = measureStringSize(wrappedlist(0), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height

                                    End If

                                    stringsize.Width = Single.Parse(currentNode.FormatMaxWidth)
                                    Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                    currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width
                                    For i As Integer = 0 To wrappedlist.Count - 1
                                        stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height
                                    Next

                                End If
                                If summedWidth > Single.Parse(currentNode.FormatMaxWidth) And stringsize.Width < Single.Parse(currentNode.FormatMaxWidth) Then

                                    Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(newfixText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                    Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                    currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width
                                    stringsize.Height = 0
                                    For i As Integer = 0 To wrappedlist.Count - 1
                                        stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height
                                    Next
                                End If


                                currentNode.FormatWidth = stringsize.Width
                                currentNode.FormatHeight = stringsize.Height

                            End If

                        ' Keys that are not in the user field list produce no control and no size.
                        ' Each known field is registered as "ObjectNumber;Content", the same
                        ' string given to its control's Name below.
                        Case "UserField"

                            Dim currentUserfield As UserField = DirectCast(ParserAssessmentTool.Assessment.UserFields.UserFieldsList(currentNode.Content), UserField)
                            If currentUserfield IsNot Nothing Then
                                process.ListOfAllControlIds.Add(currentNode.ObjectNumber & ";" & currentNode.Content)
                                Dim predefValues As ArrayList = ParserAssessmentTool.GetPredefinedValues(currentUserfield)
                                Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)
                                Dim rectangleSize As SizeF = measureStringSize("teststring", aktFont, bufferedBitmap, graphicsobject)

                                Select Case currentUserfield.Type
                                    Case "ratingField"
                                        Dim newratingfield As Torrelio.QuestTool.UserControls.RatingScaleControl
                                        ' A negative ControlIndex means the node has no control
                                        ' yet. The next pooled control is claimed, added to the
                                        ' process list, and its position in that list is stored,
                                        ' so later passes fetch the same control instead of
                                        ' claiming another.
                                        If currentNode.ControlIndex < 0 Then
                                            If ratingFieldIndexer > GlobalControlsHolder.RatingFields.Count Then ParserAssessmentTool.addGlobalRatingField(ratingFieldIndexer)
                                            newratingfield = DirectCast(GlobalControlsHolder.RatingFields(ratingFieldIndexer), UserControls.RatingScaleControl)
                                            ratingFieldIndexer = ratingFieldIndexer + 1
                                            process.RatingFields.Add(newratingfield)
                                            currentNode.ControlIndex = process.RatingFields.Count - 1

                                            newratingfield.Name = currentNode.ObjectNumber & ";" & currentNode.Content
                                        Else
                                            newratingfield = DirectCast(process.RatingFields(currentNode.ControlIndex), UserControls.RatingScaleControl)

                                        End If

                                        ' The node is the control's width plus the offset, capped
                                        ' at the maximum width. For example, a 200 px control
                                        ' gives 205 under a maximum of 400 and 180 under a maximum
                                        ' of 180.
                                        If (newratingfield.Width + INT_ratingFieldOffset) > CInt(currentNode.FormatMaxWidth) Then
                                            currentNode.FormatWidth = currentNode.FormatMaxWidth
                                        Else
                                            currentNode.FormatWidth = newratingfield.Width + INT_ratingFieldOffset
                                        End If

                                        ' Tab order follows document order because the shared
                                        ' counter only rises as the recursion meets controls.
                                        newratingfield.TabIndex = tabIndexer
                                        tabIndexer = tabIndexer + 1

                                        currentNode.FormatHeight = newratingfield.Height + INT_ratingFieldOffset
                                    ' Same claim-or-reuse pattern as rating fields, but drawn from
                                    ' the process-control pool and with its own indexer.
                                    Case "processControl"
                                        Dim newProcessControl As UserControls.RatingScaleControl
                                        If currentNode.ControlIndex < 0 Then
                                            If processControlIndexer > GlobalControlsHolder.ProcessControls.Count Then ParserAssessmentTool.addGlobalProcessControl(processControlIndexer)
                                            newProcessControl = DirectCast(GlobalControlsHolder.ProcessControls(processControlIndexer), UserControls.RatingScaleControl)
                                            processControlIndexer = processControlIndexer + 1
                                            process.ProcessControls.Add(newProcessControl)

                                            currentNode.ControlIndex = process.ProcessControls.Count - 1
                                            newProcessControl.Name = currentNode.ObjectNumber & ";" & currentNode.Content
                                        Else
                                            newProcessControl = DirectCast(process.ProcessControls(currentNode.ControlIndex), UserControls.RatingScaleControl)


                                        End If

                                        If (newProcessControl.Width + INT_ratingFieldOffset) > CInt(currentNode.FormatMaxWidth) Then
                                            currentNode.FormatWidth = currentNode.FormatMaxWidth
                                        Else
                                            currentNode.FormatWidth = newProcessControl.Width + INT_ratingFieldOffset
                                        End If

                                        newProcessControl.TabIndex = tabIndexer
                                        tabIndexer = tabIndexer + 1

                                        currentNode.FormatHeight = newProcessControl.Height + INT_ratingFieldOffset

                                    ' A new TextBox is created the first time a node is seen.
                                    ' Handlers are attached only then, so laying out again does
                                    ' not subscribe the same handler twice.
                                    Case "TextOnly"
                                        Dim newuserfield As TextBox
                                        If currentNode.ControlIndex < 0 Then
                                            newuserfield = New TextBox
                                            newuserfield.ForeColor = stdUserTextFieldColor
                                            newuserfield.Font = New Font(newuserfield.Font.FontFamily, CInt(ParserAssessmentTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize), FontStyle.Regular)

                                            process.TextOnlyFields.Add(newuserfield)

                                            currentNode.ControlIndex = process.TextOnlyFields.Count - 1

                                            newuserfield.Name = currentNode.ObjectNumber & ";" & currentNode.Content

                                            AddHandler newuserfield.LostFocus, AddressOf ParserAssessmentTool.saveChangedUserValue
                                            AddHandler newuserfield.GotFocus, AddressOf ParserAssessmentTool.c1checkspelling
                                            AddHandler newuserfield.GotFocus, AddressOf ParserAssessmentTool.removePredefinedValue
                                            AddHandler newuserfield.Enter, AddressOf ParserAssessmentTool.scrollPicFillInBox

                                        Else

                                            newuserfield = DirectCast(process.TextOnlyFields(currentNode.ControlIndex), TextBox)
                                        End If
                                        ' The user-text font is applied on every pass and replaces
                                        ' the font chosen when the box was created.
                                        newuserfield.Font = New Font(ColorManager.Instance().FontUserText.FontName, CInt(ParserAssessmentTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize))
                                        newuserfield.TabIndex = tabIndexer
                                        tabIndexer = tabIndexer + 1

                                        ' Applies when the node spans the whole bitmap width. If
                                        ' the widths before it plus the parent's X come to under
                                        ' 20 px, the box takes 80% of the maximum. Otherwise it
                                        ' takes the space left minus 5, and keeps the zero width
                                        ' from the reset when that would be negative. For example,
                                        ' a maximum of 600 with 150 before it and X 0 gives 445.
                                        If (bufferedBitmap.Width).ToString.Equals(currentNode.FormatMaxWidth) Then
                                            Dim myNodesWidth As Integer = getWidthOfAllNodesBefore(currentNode, elementCounter)
                                            myNodesWidth = myNodesWidth + CInt(currentNode.ParentNode.XCoordinate)
                                            If myNodesWidth < 20 Then
                                                Try
                                                    currentNode.FormatWidth = CInt(CInt(currentNode.FormatMaxWidth) * 0.8)
                                                Catch ex As Exception
                                                    currentNode.FormatWidth = CInt(currentNode.FormatMaxWidth) - 5

                                                End Try

                                            Else
                                                Dim maxTextBoxWidth As Integer = CInt(currentNode.FormatMaxWidth) - myNodesWidth - 5
                                                If maxTextBoxWidth >= 0 Then currentNode.FormatWidth = maxTextBoxWidth
                                            End If

                                        Else
                                            ' A narrower node takes its whole maximum width less 5
                                            ' px.
                                            currentNode.FormatWidth = CInt(currentNode.FormatMaxWidth) - 5

                                        End If
                                        newuserfield.Width = CInt(currentNode.FormatWidth)
                                        ' Hidden when notes are off or the level is too deep. The
                                        ' node height of 0 then makes the box take no space in the
                                        ' layout.
                                        If lines = -1 Or Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel Then
                                            newuserfield.Visible = False
                                            currentNode.FormatHeight = 0

                                        Else
                                            newuserfield.Visible = True
                                            currentNode.FormatHeight = newuserfield.Height
                                        End If


                                    ' Rich text boxes come from their own pool, follow the same
                                    ' claim-or-reuse rule, and get colour, font and name when
                                    ' first claimed.
                                    Case "RTF"
                                        Dim newrichtextfield As TorrelioTextbox.hmstextbox
                                        If currentNode.ControlIndex < 0 Then
                                            If rtfIndexer > GlobalControlsHolder.RichTextBoxes.Count Then ParserAssessmentTool.addGlobalRTFBox(rtfIndexer)
                                            newrichtextfield = DirectCast(GlobalControlsHolder.RichTextBoxes(rtfIndexer), TorrelioTextbox.hmstextbox)
                                            rtfIndexer = rtfIndexer + 1

                                            newrichtextfield.ForeColor = stdUserTextFieldColor
                                            newrichtextfield.Font = New Font(newrichtextfield.Font.FontFamily, CInt(ParserAssessmentTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize), FontStyle.Regular)
                                            newrichtextfield.Name = currentNode.ObjectNumber & ";" & currentNode.Content
                                            process.RichTextTextBoxes.Add(newrichtextfield)
                                            currentNode.ControlIndex = process.RichTextTextBoxes.Count
                                        Else

                                            newrichtextfield = DirectCast(process.RichTextTextBoxes(currentNode.ControlIndex), TorrelioTextbox.hmstextbox)
                                        End If

                                        newrichtextfield.Font = New Font(ColorManager.Instance().FontUserText.FontName, CInt(ParserAssessmentTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize))
                                        newrichtextfield.TabIndex = tabIndexer
                                        tabIndexer = tabIndexer + 1
                                        ' The stored-value key puts Content before ObjectNumber,
                                        ' the reverse of the control's Name.
                                        Dim newuserFieldID As String = currentNode.Content & ";" & currentNode.ObjectNumber

                                        Dim predefvalue As String = ""
                                        ' Ordinary processes read the saved value from the
                                        ' process's user data. ".GQ" processes ask GetUserValueGQ
                                        ' instead. The ordinary path expects both the process
                                        ' entry and the value to exist.
                                        If Not process.ProcessId.EndsWith(".GQ") Then
                                            Dim aktentry As Assessment.UserInput.AssessedProcessEntry = DirectCast(ParserAssessmentTool.Assessment.UserData.UserDataListProcesses(process.ProcessId), UserInput.AssessedProcessEntry)
                                            Dim uservalue As UserInput.UserValue = DirectCast(aktentry.ProcessUserValues(newuserFieldID), UserInput.UserValue)
                                            predefvalue = uservalue.TextValue
                                        Else
                                            predefvalue = ParserAssessmentTool.GetUserValueGQ(newuserFieldID, currentNode.ObjectNumber)
                                        End If

                                        ' With no saved value, the first predefined value, if
                                        ' there is one, is loaded as RTF. A saved value is loaded
                                        ' instead and the box is updated so it repaints.
                                        If String.IsNullOrEmpty(predefvalue) Then
                                            If predefValues.Count > 0 Then newrichtextfield.Rtf = predefValues(0).ToString
                                        Else
                                            newrichtextfield.Rtf = predefvalue
                                            newrichtextfield.Update()
                                        End If

                                        ' Same width rule as plain text boxes: 80% of the maximum
                                        ' near the left edge, otherwise the remaining space minus
                                        ' 5, or the maximum minus 5 for narrower nodes.
                                        If (bufferedBitmap.Width).ToString.Equals(currentNode.FormatMaxWidth) Then
                                            Dim myNodesWidth As Integer = getWidthOfAllNodesBefore(currentNode, elementCounter)
                                            myNodesWidth = myNodesWidth + CInt(currentNode.ParentNode.XCoordinate)
                                            If myNodesWidth < 20 Then
                                                Try
                                                    currentNode.FormatWidth = CInt(CInt(currentNode.FormatMaxWidth) * 0.8)
                                                Catch ex As Exception
                                                    currentNode.FormatWidth = CInt(currentNode.FormatMaxWidth) - 5
                                                End Try

                                            Else
                                                Dim maxTextBoxWidth As Integer = CInt(currentNode.FormatMaxWidth) - myNodesWidth - 5
                                                If maxTextBoxWidth >= 0 Then currentNode.FormatWidth = maxTextBoxWidth
                                            End If

                                        Else
                                            currentNode.FormatWidth = CInt(currentNode.FormatMaxWidth) - 5

                                        End If
                                        newrichtextfield.Width = CInt(currentNode.FormatWidth)
                                        If lines = -1 Or Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel Then
                                            newrichtextfield.Height = 0
                                            newrichtextfield.Visible = False
                                        Else
                                            Dim maxheight As Integer = 5
                                            If lines > maxheight Then
                                                maxheight = lines
                                            End If
                                            newrichtextfield.hmssetconfig(lines, maxheight)
                                        End If
                                        currentNode.FormatHeight = newrichtextfield.Height
                                    ' Evidence combos come from their pool. When visible they are
                                    ' sized from the inner combo plus a 2 px height and 1 px width
                                    ' margin, and the node adds the offset to the width.
                                    Case "EvidenceCombo"
                                        Dim newevidencecombobox As Torrelio.QuestTool.UserControls.EvidenceComboBoxControl
                                        If currentNode.ControlIndex < 0 Then
                                            If evidenceComboBoxIndexer > GlobalControlsHolder.EvidenceComboBoxes.Count Then ParserAssessmentTool.addGlobalEvidenceComboBox(evidenceComboBoxIndexer)
                                            newevidencecombobox = DirectCast(GlobalControlsHolder.EvidenceComboBoxes(evidenceComboBoxIndexer), UserControls.EvidenceComboBoxControl)
                                            evidenceComboBoxIndexer = evidenceComboBoxIndexer + 1
                                            process.EvidenceComboBoxes.Add(newevidencecombobox)
                                            currentNode.ControlIndex = process.EvidenceComboBoxes.Count - 1
                                            newevidencecombobox.Name = currentNode.ObjectNumber & ";" & currentNode.Content
                                        Else
                                            newevidencecombobox = DirectCast(process.EvidenceComboBoxes(currentNode.ControlIndex), UserControls.EvidenceComboBoxControl)
                                        End If

                                        newevidencecombobox.TabIndex = tabIndexer
                                        tabIndexer = tabIndexer + 1
                                        If lines = -1 Or Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel Then
                                            newevidencecombobox.Height = 0

                                            newevidencecombobox.Visible = False
                                        Else

                                            newevidencecombobox.Height = newevidencecombobox.CmbEvidenceCombo.Height + 2
                                            newevidencecombobox.Width = newevidencecombobox.CmbEvidenceCombo.Width + 1


                                        End If
                                        currentNode.FormatHeight = newevidencecombobox.Height
                                        currentNode.FormatWidth = newevidencecombobox.Width + INT_ratingFieldOffset
                                    ' Applicable combos come from their pool. Visible ones are
                                    ' fixed at 26 px and the node reserves 28. The node width is
                                    ' the control's width.
                                    Case "ApplicableCombo"
                                        Dim newApplicableCombobox As Torrelio.QuestTool.UserControls.ApplicableComboBoxControl
                                        If currentNode.ControlIndex < 0 Then
                                            If applicableComboBoxIndexer > GlobalControlsHolder.ApplicableComboBoxes.Count Then ParserAssessmentTool.addGlobalApplicableComboBox(applicableComboBoxIndexer)
                                            newApplicableCombobox = DirectCast(GlobalControlsHolder.ApplicableComboBoxes(applicableComboBoxIndexer), UserControls.ApplicableComboBoxControl)
                                            applicableComboBoxIndexer = applicableComboBoxIndexer + 1
                                            process.ApplicableComboBoxes.Add(newApplicableCombobox)
                                            currentNode.ControlIndex = process.ApplicableComboBoxes.Count - 1
                                            newApplicableCombobox.Name = currentNode.ObjectNumber & ";" & currentNode.Content
                                        Else
                                            newApplicableCombobox = DirectCast(process.ApplicableComboBoxes(currentNode.ControlIndex), UserControls.ApplicableComboBoxControl)
                                        End If

                                        newApplicableCombobox.TabIndex = tabIndexer
                                        tabIndexer = tabIndexer + 1
                                        If lines = -1 Or Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel Then


                                            newApplicableCombobox.Height = 0
                                            newApplicableCombobox.Visible = False
                                            currentNode.FormatHeight = newApplicableCombobox.Height
                                        Else
                                            newApplicableCombobox.Height = 26
                                            currentNode.FormatHeight = newApplicableCombobox.Height + 2
                                        End If
                                        currentNode.FormatWidth = newApplicableCombobox.Width
                                    ' Check boxes and option buttons are created once at 25 px
                                    ' wide with handlers attached. Visible ones are 20 px high,
                                    ' hidden ones 0.
                                    Case "Checkbox"
                                        Dim newCheckBox As CheckBox
                                        If currentNode.ControlIndex < 0 Then
                                            newCheckBox = New CheckBox
                                            process.CheckBoxes.Add(newCheckBox)
                                            currentNode.ControlIndex = process.CheckBoxes.Count - 1


                                            newCheckBox.Name = currentNode.ObjectNumber & ";" & currentNode.Content
                                            newCheckBox.Width = 25
                                            AddHandler newCheckBox.Enter, AddressOf ParserAssessmentTool.scrollPicFillInBox
                                            AddHandler newCheckBox.CheckedChanged, AddressOf ParserAssessmentTool.saveChangedUserValue
                                        Else
                                            newCheckBox = DirectCast(process.CheckBoxes(currentNode.ControlIndex), CheckBox)
                                        End If
                                        newCheckBox.TabIndex = tabIndexer
                                        tabIndexer = tabIndexer + 1
                                        If lines = -1 Or Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel Then
                                            newCheckBox.Height = 0
                                            newCheckBox.Visible = False
                                        Else
                                            newCheckBox.Height = 20

                                        End If
                                        currentNode.FormatWidth = newCheckBox.Width
                                        currentNode.FormatHeight = newCheckBox.Height
                                    ' Combo boxes are created once as drop-down lists 250 px wide.
                                    ' Their items are cleared and refilled from the predefined
                                    ' values on every pass, so repeated layouts do not duplicate
                                    ' entries, and the first value is shown.
                                    Case "Combobox"
                                        Dim newCombo As ComboBox
                                        If currentNode.ControlIndex < 0 Then
                                            newCombo = New ComboBox
                                            newCombo.ForeColor = stdUserTextFieldColor
                                            newCombo.DropDownStyle = ComboBoxStyle.DropDownList
                                            process.ComboBoxes.Add(newCombo)
                                            currentNode.ControlIndex = process.ComboBoxes.Count - 1


                                            newCombo.Name = currentNode.ObjectNumber & ";" & currentNode.Content
                                            newCombo.Width = 250
                                            AddHandler newCombo.Enter, AddressOf ParserAssessmentTool.scrollPicFillInBox
                                            AddHandler newCombo.LostFocus, AddressOf ParserAssessmentTool.savecomboUserValue
                                        Else
                                            newCombo = DirectCast(process.ComboBoxes(currentNode.ControlIndex), ComboBox)
                                        End If
                                        newCombo.TabIndex = tabIndexer
                                        tabIndexer = tabIndexer + 1
                                        newCombo.Items.Clear()

                                        If predefValues.Count > 0 Then

                                            For dx As Integer = 0 To predefValues.Count - 1
                                                newCombo.Items.Add(predefValues(dx).ToString)
                                            Next
                                            newCombo.Text = predefValues(0).ToString
                                        End If

                                        If lines = -1 Or Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel Then
                                            newCombo.Height = 0
                                            newCombo.Visible = False

                                        Else
                                            newCombo.Height = 28

                                        End If
                                        currentNode.FormatHeight = newCombo.Height
                                        currentNode.FormatWidth = newCombo.Width
                                    Case "Option"
                                        Dim newOptionButton As RadioButton
                                        If currentNode.ControlIndex < 0 Then
                                            newOptionButton = New RadioButton
                                            process.OptionButtons.Add(newOptionButton)
                                            currentNode.ControlIndex = process.OptionButtons.Count - 1


                                            newOptionButton.Name = currentNode.ObjectNumber & ";" & currentNode.Content
                                            newOptionButton.Width = 25
                                            AddHandler newOptionButton.Enter, AddressOf ParserAssessmentTool.scrollPicFillInBox
                                            AddHandler newOptionButton.CheckedChanged, AddressOf ParserAssessmentTool.saveChangedUserValue
                                        Else
                                            newOptionButton = DirectCast(process.OptionButtons(currentNode.ControlIndex), RadioButton)
                                        End If
                                        newOptionButton.TabIndex = tabIndexer
                                        tabIndexer = tabIndexer + 1
                                        If lines = -1 Or Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel Then
                                            newOptionButton.Height = 0
                                            newOptionButton.Visible = False

                                        Else
                                            newOptionButton.Height = 20

                                        End If
                                        currentNode.FormatWidth = newOptionButton.Width
                                        currentNode.FormatHeight = newOptionButton.Height
                                End Select
                            End If

                    End Select

                ' Text nodes are measured from their trimmed content. "br" and "hr" are the
                ' contents the parser gives to those elements: hr spans the full maximum width at
                ' the height of a space, and br takes the height of a line break. "%nbsp;" is
                ' measured as one space. Longer text is wrapped like field texts, but without any
                ' row or popup adjustments.
                Case "text"
                    Dim newstring As String = currentNode.Content.Trim
                    Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)
                    Dim stringsize As SizeF
                    Select Case newstring
                        Case "%nbsp;"
                            stringsize = measureStringSize(" ", aktFont, bufferedBitmap, graphicsobject)
                        Case "hr"
                            stringsize = measureStringSize(" ", aktFont, bufferedBitmap, graphicsobject)
                            stringsize.Width = currentNode.FormatMaxWidth
                        Case "br"
                            stringsize = measureStringSize(Environment.NewLine, aktFont, bufferedBitmap, graphicsobject)
                        Case Else
                            stringsize = measureStringSize(newstring, aktFont, bufferedBitmap, graphicsobject)
                            If stringsize.Width > Single.Parse(currentNode.FormatMaxWidth) Then

                                stringsize.Width = Single.Parse(currentNode.FormatMaxWidth)
                                Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(currentNode.Content.Trim, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width
                                stringsize.Height = 0
                                For i As Integer = 0 To wrappedlist.Count - 1
                                    Dim stringsize2 As New SizeF
                                    stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                    stringsize.Height = stringsize.Height + stringsize2.Height
                                Next
                            End If


                    End Select
                    currentNode.FormatWidth = stringsize.Width
                    currentNode.FormatHeight = stringsize.Height

            End Select
            ' A vertical node starts below the parent's content so far. The parent's FormatHeight
            ' grows as earlier children report in, so vertical siblings stack.
            If currentNode.PositioningBehavior.Equals("vertical") Then

                currentNode.XCoordinate = currentNode.ParentNode.XCoordinate
                currentNode.YCoordinate = CInt(currentNode.ParentNode.YCoordinate) + CInt(currentNode.ParentNode.FormatHeight)
            ElseIf currentNode.PositioningBehavior.Equals("horizontal") Then
                Dim predecessorWidth As Integer = 0

                If elementCounter = 0 Then
                    currentNode.XCoordinate = currentNode.ParentNode.XCoordinate
                Else
                    Dim cumulatedWidth As Integer = getWidthOfAllNodesBefore(currentNode, elementCounter)
                    currentNode.XCoordinate = CInt(currentNode.ParentNode.XCoordinate) + cumulatedWidth
                    predecessorWidth = cumulatedWidth
                End If

                currentNode.YCoordinate = currentNode.ParentNode.YCoordinate


                If Not elementCounter = 0 Then
                    Dim aktPredecessor As LayoutNode = currentNode.ParentNode.ChildNodes.Item(elementCounter - 1)
                    Dim predecessorWidth2 As Double = predecessorWidth
                    If currentNode.FieldType.Equals("UserField") Then
                        Dim trNode As LayoutNode = currentNode.ParentNode
                        Do While Not trNode.NodeType.Equals("td")
                            trNode = trNode.ParentNode
                        Loop

                        If CInt(aktPredecessor.LastLineWidth) > 0 Then predecessorWidth2 = Double.Parse(aktPredecessor.LastLineWidth)

                    End If
                    If predecessorWidth2 + CInt(currentNode.FormatWidth) > CInt(currentNode.ParentNode.FormatMaxWidth) Then
                        If CInt(aktPredecessor.LastLineWidth) > 0 Then

                            currentNode.YCoordinate = CInt(aktPredecessor.YCoordinate) + CInt(aktPredecessor.FormatHeight) - CInt(currentNode.FormatHeight)

                            currentNode.XCoordinate = CInt(currentNode.ParentNode.XCoordinate) + CInt(aktPredecessor.LastLineWidth)

                            If CInt(currentNode.XCoordinate) + CInt(currentNode.FormatWidth) > CInt(currentNode.ParentNode.FormatMaxWidth) Then
                                currentNode.XCoordinate = CInt(currentNode.ParentNode.XCoordinate)
                                currentNode.YCoordinate = CInt(aktPredecessor.YCoordinate) + CInt(aktPredecessor.FormatHeight)
                                ' Passing the node height plus the parent height suits
                                ' AddHeightToParents: for a horizontal node it subtracts the
                                ' parent height again, so the parent grows by this node's height.
                                AddHeightToParents(currentNode, CInt(currentNode.FormatHeight) + CInt(currentNode.ParentNode.FormatHeight))
                            End If

                        Else
                            currentNode.YCoordinate = CInt(aktPredecessor.YCoordinate) + CInt(aktPredecessor.FormatHeight)
                            currentNode.XCoordinate = currentNode.ParentNode.XCoordinate
                            AddHeightToParents(currentNode, CInt(currentNode.FormatHeight) + CInt(currentNode.ParentNode.FormatHeight))
                        End If
                    Else
                        ' The node fits, but the predecessor wrapped, so the parent still grows by
                        ' this node's height.
                        If CInt(aktPredecessor.LastLineWidth) > 0 Then AddHeightToParents(currentNode, CInt(currentNode.FormatHeight) + CInt(currentNode.ParentNode.FormatHeight))
                    End If
                End If

            End If

            ' A second adjustment for field texts and user fields, made against the field before
            ' this one. That is the previous sibling, or the last child of the previous cell.
            If currentNode.FieldType = "prozessspezificText" Or currentNode.FieldType = "UserField" Or currentNode.FieldType = "fixText" Then
                Dim cumulatedRowheight As Single = 0

                Dim trNode = currentNode.ParentNode
                Dim myindex As Integer = currentNode.ParentNode.ChildNodes.IndexOf(currentNode)
                Do While Not trNode.NodeType.Equals("td")
                    trNode = trNode.ParentNode
                Loop
                Dim parentIndex As Integer = trNode.ParentNode.ChildNodes.IndexOf(trNode)
                Dim node4bcompared = getNodeBefore(trNode, currentNode, myindex, parentIndex)
                ' Without an earlier field there is nothing to align to, so the node goes straight
                ' to size propagation.
                If IsNothing(node4bcompared) Then GoTo nextstep
                Dim maxRowheight As Single = getmaxRowHeight(trNode, currentNode, cumulatedRowheight)

                cumulatedRowheight = getChildrenWidth(trNode, currentNode, cumulatedRowheight)
                Dim cumulatedWidth As Single = cumulatedRowheight
                cumulatedRowheight = cumulatedRowheight + Single.Parse(currentNode.FormatWidth)
                ' If this node would overflow the row while still on the earlier field's line, it
                ' moves down by the tallest field on the row. If that is 0, it uses the earlier
                ' field's height. For example, max 300, 250 already used and width 80 give 330, so
                ' Y grows by, say, 20.
                If cumulatedRowheight > Single.Parse(currentNode.FormatMaxWidth) And currentNode.YCoordinate = node4bcompared.YCoordinate Then
                    If maxRowheight = 0 Then maxRowheight = Single.Parse(node4bcompared.FormatHeight)
                    currentNode.YCoordinate = Single.Parse(currentNode.YCoordinate) + maxRowheight
                ElseIf Single.Parse(node4bcompared.LastLineWidth) + Single.Parse(currentNode.FormatWidth) < Single.Parse(currentNode.FormatMaxWidth) AndAlso Not IsNothing(node4bcompared) Then

                    Dim currentProcess As Assessment.StandardTextsProcessDimension.Process = DirectCast(ParserAssessmentTool.Assessment.StandardTextsPD.Processes(process.ProcessId), Assessment.StandardTextsProcessDimension.Process)
                    Dim processORfixText As String = String.Empty

                    Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(node4bcompared)
                    Dim stringsize As SizeF = New SizeF
                    If node4bcompared.FieldType.Equals("prozessspezificText") Then
                        processORfixText = ParserAssessmentTool.GetProcessSpecificText(currentProcess, node4bcompared.Content, node4bcompared.ObjectNumber, node4bcompared.ProcessAttributeNumber).ProcSpecText
                    ElseIf node4bcompared.FieldType.Equals("fixText") Then
                        processORfixText = ParserAssessmentTool.GetFixText(node4bcompared.Content)
                    End If
                    If Not String.IsNullOrEmpty(processORfixText) Then
                        Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(processORfixText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                        If wrappedlist.Count > 1 And node4bcompared.YCoordinate = currentNode.YCoordinate Then
                            stringsize.Height = 0
                            For i As Integer = 0 To wrappedlist.Count - 2
                                Dim stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                stringsize.Height += stringsize2.Height
                            Next
                            currentNode.YCoordinate = Single.Parse(currentNode.YCoordinate) + stringsize.Height
                        ElseIf wrappedlist.Count = 1 Then
                            Dim lastlinewithstring = measureStringSize(wrappedlist(0), aktFont, bufferedBitmap, graphicsobject)


                            If Single.Parse(node4bcompared.XCoordinate) + lastlinewithstring.Width + Single.Parse(currentNode.FormatWidth) < Single.Parse(currentNode.FormatMaxWidth) Then
                                currentNode.YCoordinate = node4bcompared.YCoordinate
                                If Single.Parse(currentNode.XCoordinate) < (Single.Parse(node4bcompared.XCoordinate) + Single.Parse(node4bcompared.FormatWidth)) Then
                                    currentNode.XCoordinate = Single.Parse(node4bcompared.XCoordinate) + Single.Parse(node4bcompared.FormatWidth)
                                End If

                            End If

                        End If
                    End If

                End If
                If Not IsNothing(node4bcompared) Then
                    ' When the node already sits on a different line from the earlier field,
                    ' nothing changes if it fits after that field's wrapped last line or within
                    ' the row's remaining width. If it overflows the row, it returns to the cell's
                    ' left edge, or to 0 when the td's X is not positive.
                    If Not node4bcompared.YCoordinate = currentNode.YCoordinate Then
                        If Single.Parse(node4bcompared.XCoordinate) + Single.Parse(node4bcompared.LastLineWidth) + Single.Parse(currentNode.FormatWidth) < Single.Parse(currentNode.FormatMaxWidth) And CInt(node4bcompared.LastLineWidth) > 0 Then GoTo nextstep


                        If cumulatedWidth < Single.Parse(currentNode.FormatMaxWidth) And Not cumulatedWidth + Single.Parse(currentNode.FormatWidth) > Single.Parse(currentNode.FormatMaxWidth) Then GoTo nextstep
                        If cumulatedWidth < Single.Parse(currentNode.FormatMaxWidth) And cumulatedWidth + Single.Parse(currentNode.FormatWidth) > Single.Parse(currentNode.FormatMaxWidth) Then

                            If CInt(trNode.XCoordinate) <= 0 Then
                                currentNode.XCoordinate = 0
                            Else
                                currentNode.XCoordinate = trNode.XCoordinate
                            End If


                            ' Under a vertical parent, a node no taller than one line of the
                            ' earlier field's font grows the parent. "AqpT" supplies that line
                            ' height, having both tall and descending letters. For a horizontal
                            ' node, as field elements are, the parent grows by twice the node's
                            ' height.
                            If currentNode.ParentNode.PositioningBehavior.Equals("vertical") Then
                                Dim stringheight As SizeF = measureStringSize("AqpT", PicBoxDrawing.getNodeFontStyle(node4bcompared), bufferedBitmap, graphicsobject)
                                If CInt(currentNode.FormatHeight) <= CInt(stringheight.Height) Then
                                    AddHeightToParents(currentNode, CInt(currentNode.FormatHeight) * 2 + CInt(currentNode.ParentNode.FormatHeight))
                                End If
                            End If
                        Else

                            If CInt(trNode.XCoordinate) <= 0 Then
                                currentNode.XCoordinate = 0
                            Else
                                currentNode.XCoordinate = trNode.XCoordinate
                            End If
                        End If

                    End If
                End If
            End If

' Every path, including the early jumps, ends here so each node's size still reaches its
' ancestors.
nextstep:   If CInt(currentNode.FormatHeight) > 0 Then
                AddHeightToParents(currentNode, CInt(currentNode.FormatHeight))
            End If

            If CInt(currentNode.FormatWidth) > 0 Then
                AddWidthToParents(currentNode, CInt(currentNode.FormatWidth))
            End If

            ' For nodes tied to an attribute other than "1", the slider that attribute belongs to
            ' records this node's Y. This happens only while the stored value is negative, so the
            ' first such node in document order sets the position and later ones leave it. The
            ' process id and attribute number must both be known keys.
            If Not currentNode.ProcessAttributeNumber.Equals("1") Then
                Dim currentProcess As Assessment.StandardTextsProcessDimension.Process = DirectCast(ParserAssessmentTool.Assessment.StandardTextsPD.Processes(process.ProcessId), Assessment.StandardTextsProcessDimension.Process)
                Dim currentProcessAttribute As Assessment.StandardTextsCapabilityDimension.ProcessAttrib = DirectCast(ParserAssessmentTool.Assessment.StandardTextsCD.ProcessAttributes(currentNode.ProcessAttributeNumber), Assessment.StandardTextsCapabilityDimension.ProcessAttrib)
                Dim sliderupDown As String = currentProcessAttribute.Belongs2slider
                Dim oldySpacing As Integer = CInt(AssessmentConfiguration.SliderPositions(sliderupDown))
                If oldySpacing < 0 Then
                    AssessmentConfiguration.SliderPositions.Remove(sliderupDown)
                    AssessmentConfiguration.SliderPositions.Add(sliderupDown, CInt(currentNode.YCoordinate))
                End If
            End If

            ' Children are laid out after their parent's own size and position are set. They start
            ' from the parent's X and Y and then grow it.
            If currentNode.ChildNodes.Count > 0 Then
                DefineFinalNodePropertiesrecursive(currentNode, process, bufferedBitmap, graphicsobject, lines, stdUserTextFieldColor, maxDisplayLevel)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Entry point of the second-screen pass. Unlike the fill-in pass it does not reset the tab or
    ''' pool indexers, does not use a note setting, and does not clear any control id list.
    ''' </summary>
    Public Sub DefineFinalNodePropertiesSecondScreen(ByVal node As LayoutNode, ByVal process As CurrentSecondScreenProcess, ByVal bufferedBitmap As Image)

        If node Is Nothing Then Throw New ArgumentNullException("node")
        If process Is Nothing Then Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)
        If bufferedBitmap Is Nothing Then Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)

        Dim graphicsobject As Graphics = Graphics.FromImage(bufferedBitmap)

        Dim maxDisplayLevel As Integer = My.Forms.MainWindow.ribbonComboBoxFillinDescription.Items.Count - ParserAssessmentTool.UserSettings.DescriptionIntensity
        DefineFinalNodePropertiesrecursiveSecondScreen(node, process, bufferedBitmap, graphicsobject, maxDisplayLevel)
        graphicsobject.Dispose()

    End Sub

    ''' <summary>
    ''' Same stages as the fill-in pass, with notes treated as off (lines is -1), so any negative
    ''' DisplayLevel hides process and fix texts. No controls are attached and no slider positions
    ''' are recorded.
    ''' </summary>
    Public Sub DefineFinalNodePropertiesrecursiveSecondScreen(ByVal node As LayoutNode, ByVal process As CurrentSecondScreenProcess, ByVal bufferedBitmap As Image, ByVal graphicsobject As Graphics, ByVal maxDisplayLevel As Integer)
        Dim lines As Integer = -1

        Dim myWidth As String
        Dim myHeight As String
        Dim nodeinvisible As Boolean
        For elementCounter As Integer = 0 To node.ChildNodes.Count - 1

            Dim currentNode As LayoutNode = node.ChildNodes.Item(elementCounter)
            currentNode.FormatHeight = 0
            currentNode.FormatWidth = 0
            currentNode.XCoordinate = 0
            currentNode.YCoordinate = 0

            If currentNode.FormatDefinedWidth.Equals("100%") Then
                currentNode.FormatMaxWidth = currentNode.ParentNode.FormatMaxWidth
            Else
                currentNode.FormatMaxWidth = getDefinedNodeWidth(currentNode, currentNode.ParentNode.FormatMaxWidth)
            End If

            Select Case currentNode.NodeType

                Case "field"

                    Select Case currentNode.FieldType

                        Case "prozessspezificText"


                            If Not (lines = -1 And CInt(currentNode.DisplayLevel) < 0) And Not (Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel) Then
                                Dim currentProcess As Assessment.StandardTextsProcessDimension.Process = DirectCast(ParserAssessmentTool.Assessment.StandardTextsPD.Processes(process.ProcessId), Assessment.StandardTextsProcessDimension.Process)

                                Dim procText As ProcessSpecText = ParserAssessmentTool.GetProcessSpecificText(currentProcess, currentNode.Content, currentNode.ObjectNumber, currentNode.ProcessAttributeNumber)
                                Dim procSpecText As String = procText.ProcSpecText

                                Dim heightAddition As Integer = 0
                                If procText.PopupType.Equals("PopupOnly") Then
                                    heightAddition = 3
                                End If


                                Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)
                                Dim stringsize As SizeF = measureStringSize(procSpecText, aktFont, bufferedBitmap, graphicsobject)
                                Dim aktIndex As Integer = currentNode.ParentNode.ChildNodes.IndexOf(currentNode)
                                Dim summedWidth As Single = 0
                                Dim trNode = currentNode.ParentNode
                                Do While Not trNode.NodeType.Equals("td")
                                    trNode = trNode.ParentNode
                                Loop
                                Dim trIndex As Integer = trNode.ParentNode.ChildNodes.IndexOf(trNode)
                                summedWidth = getChildrenWidth(trNode, currentNode, summedWidth)
                                summedWidth = summedWidth + stringsize.Width


                                currentNode.LastLineWidth = 0
                                Dim stringsize2 As New SizeF
                                If stringsize.Width > Single.Parse(currentNode.FormatMaxWidth) Then

                                    Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(procSpecText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                    stringsize.Height = 0
                                    If summedWidth > Single.Parse(currentNode.FormatMaxWidth) And (Not summedWidth = stringsize.Width) Then
                                        stringsize2 = measureStringSize(wrappedlist(0), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height

                                    End If
                                    stringsize.Width = Single.Parse(currentNode.FormatMaxWidth)
                                    Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                    currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width

                                    For i As Integer = 0 To wrappedlist.Count - 1
                                        stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height
                                    Next

                                End If
                                If summedWidth > Single.Parse(currentNode.FormatMaxWidth) And stringsize.Width < Single.Parse(currentNode.FormatMaxWidth) Then

                                    Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(procSpecText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                    Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                    currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width
                                    stringsize.Height = 0
                                    For i As Integer = 0 To wrappedlist.Count - 1
                                        stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height
                                    Next

                                End If

                                currentNode.FormatWidth = stringsize.Width
                                currentNode.FormatHeight = stringsize.Height

                            End If


                        Case "fixText"

                            Dim currentFixText As Assessment.FixTexts02.FixText = DirectCast(ParserAssessmentTool.Assessment.FixTexts.FixTextsList(currentNode.Content), FixTexts02.FixText)
                            If Not (lines = -1 And CInt(currentNode.DisplayLevel) < 0) And Not (Math.Abs(CInt(currentNode.DisplayLevel)) > maxDisplayLevel) Then


                                Dim newfixText As String = ParserAssessmentTool.GetFixText(currentNode.Content)
                                Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)

                                Dim stringsize As SizeF = measureStringSize(newfixText, aktFont, bufferedBitmap, graphicsobject)
                                Dim aktIndex As Integer = currentNode.ParentNode.ChildNodes.IndexOf(currentNode)
                                Dim summedWidth As Single = 0
                                Dim trNode = currentNode.ParentNode
                                Do While Not trNode.NodeType.Equals("td")
                                    trNode = trNode.ParentNode
                                Loop
                                Dim trIndex As Integer = trNode.ParentNode.ChildNodes.IndexOf(trNode)
                                summedWidth = getChildrenWidth(trNode, currentNode, summedWidth)
                                summedWidth = summedWidth + stringsize.Width
                                currentNode.LastLineWidth = 0
                                Dim stringsize2 As New SizeF
                                If stringsize.Width > Single.Parse(currentNode.FormatMaxWidth) Then

                                    Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(newfixText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                    stringsize.Height = 0

                                    If summedWidth > Single.Parse(currentNode.FormatMaxWidth) And (Not summedWidth = stringsize.Width) Then
                                        stringsize2 = measureStringSize(wrappedlist(0), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height

                                    End If

                                    stringsize.Width = Single.Parse(currentNode.FormatMaxWidth)
                                    Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                    currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width
                                    For i As Integer = 0 To wrappedlist.Count - 1
                                        stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height
                                    Next

                                End If
                                If summedWidth > Single.Parse(currentNode.FormatMaxWidth) And stringsize.Width < Single.Parse(currentNode.FormatMaxWidth) Then

                                    Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(newfixText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                    Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                    currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width
                                    stringsize.Height = 0
                                    For i As Integer = 0 To wrappedlist.Count - 1
                                        stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height
                                    Next
                                End If


                                currentNode.FormatWidth = stringsize.Width
                                currentNode.FormatHeight = stringsize.Height

                            End If

                        ' No control is made here. The node keeps the zero width and height from
                        ' the reset, so user fields take no space in this pass.
                        Case "UserField"

                            myWidth = currentNode.FormatWidth
                            myHeight = currentNode.FormatHeight
                            nodeinvisible = False
                    End Select
                Case "text"
                    Dim newstring As String = currentNode.Content.Trim

                    Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)
                    Dim stringsize As SizeF
                    Select Case newstring
                        Case "%nbsp;"
                            stringsize = measureStringSize(" ", aktFont, bufferedBitmap, graphicsobject)
                        Case "hr"
                            stringsize = measureStringSize(" ", aktFont, bufferedBitmap, graphicsobject)
                            stringsize.Width = currentNode.FormatMaxWidth
                        Case "br"
                            stringsize = measureStringSize(Environment.NewLine, aktFont, bufferedBitmap, graphicsobject)
                        Case Else
                            stringsize = measureStringSize(newstring, aktFont, bufferedBitmap, graphicsobject)
                            If stringsize.Width > Single.Parse(currentNode.FormatMaxWidth) Then

                                stringsize.Width = Single.Parse(currentNode.FormatMaxWidth)
                                Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(currentNode.Content.Trim, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width
                                stringsize.Height = 0
                                For i As Integer = 0 To wrappedlist.Count - 1
                                    Dim stringsize2 As New SizeF
                                    stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                    stringsize.Height = stringsize.Height + stringsize2.Height
                                Next
                            End If


                    End Select
                    currentNode.FormatWidth = stringsize.Width
                    currentNode.FormatHeight = stringsize.Height

            End Select
            ' Positioning, the row adjustment and the propagation below follow the fill-in pass
            ' step for step, using the sizes measured above.
            If currentNode.PositioningBehavior.Equals("vertical") Then

                currentNode.XCoordinate = currentNode.ParentNode.XCoordinate
                currentNode.YCoordinate = CInt(currentNode.ParentNode.YCoordinate) + CInt(currentNode.ParentNode.FormatHeight)
            ElseIf currentNode.PositioningBehavior.Equals("horizontal") Then
                Dim predecessorWidth As Integer = 0

                If elementCounter = 0 Then
                    currentNode.XCoordinate = currentNode.ParentNode.XCoordinate
                Else
                    Dim cumulatedWidth As Integer = getWidthOfAllNodesBefore(currentNode, elementCounter)
                    currentNode.XCoordinate = CInt(currentNode.ParentNode.XCoordinate) + cumulatedWidth
                    predecessorWidth = cumulatedWidth
                End If

                currentNode.YCoordinate = currentNode.ParentNode.YCoordinate


                If Not elementCounter = 0 Then
                    Dim aktPredecessor As LayoutNode = currentNode.ParentNode.ChildNodes.Item(elementCounter - 1)
                    Dim predecessorWidth2 As Double = predecessorWidth
                    If currentNode.FieldType.Equals("UserField") Then
                        Dim trNode As LayoutNode = currentNode.ParentNode
                        Do While Not trNode.NodeType.Equals("td")
                            trNode = trNode.ParentNode
                        Loop

                        If CInt(aktPredecessor.LastLineWidth) > 0 Then predecessorWidth2 = Double.Parse(aktPredecessor.LastLineWidth)

                    End If
                    If predecessorWidth2 + CInt(currentNode.FormatWidth) > CInt(currentNode.ParentNode.FormatMaxWidth) Then
                        If CInt(aktPredecessor.LastLineWidth) > 0 Then

                            currentNode.YCoordinate = CInt(aktPredecessor.YCoordinate) + CInt(aktPredecessor.FormatHeight) - CInt(currentNode.FormatHeight)

                            currentNode.XCoordinate = CInt(currentNode.ParentNode.XCoordinate) + CInt(aktPredecessor.LastLineWidth)

                            If CInt(currentNode.XCoordinate) + CInt(currentNode.FormatWidth) > CInt(currentNode.ParentNode.FormatMaxWidth) Then
                                currentNode.XCoordinate = CInt(currentNode.ParentNode.XCoordinate)
                                currentNode.YCoordinate = CInt(aktPredecessor.YCoordinate) + CInt(aktPredecessor.FormatHeight)
                                AddHeightToParents(currentNode, CInt(currentNode.FormatHeight) + CInt(currentNode.ParentNode.FormatHeight))
                            End If

                        Else
                            currentNode.YCoordinate = CInt(aktPredecessor.YCoordinate) + CInt(aktPredecessor.FormatHeight)
                            currentNode.XCoordinate = currentNode.ParentNode.XCoordinate
                            AddHeightToParents(currentNode, CInt(currentNode.FormatHeight) + CInt(currentNode.ParentNode.FormatHeight))
                        End If
                    Else
                        If CInt(aktPredecessor.LastLineWidth) > 0 Then AddHeightToParents(currentNode, CInt(currentNode.FormatHeight) + CInt(currentNode.ParentNode.FormatHeight))
                    End If
                End If

            End If

            If currentNode.FieldType = "prozessspezificText" Or currentNode.FieldType = "UserField" Or currentNode.FieldType = "fixText" Then
                Dim cumulatedRowheight As Single = 0

                Dim trNode = currentNode.ParentNode
                Dim myindex As Integer = currentNode.ParentNode.ChildNodes.IndexOf(currentNode)
                Do While Not trNode.NodeType.Equals("td")
                    trNode = trNode.ParentNode
                Loop
                Dim parentIndex As Integer = trNode.ParentNode.ChildNodes.IndexOf(trNode)
                Dim node4bcompared = getNodeBefore(trNode, currentNode, myindex, parentIndex)
                If IsNothing(node4bcompared) Then GoTo nextstep
                Dim maxRowheight As Single = getmaxRowHeight(trNode, currentNode, cumulatedRowheight)

                cumulatedRowheight = getChildrenWidth(trNode, currentNode, cumulatedRowheight)
                Dim cumulatedWidth As Single = cumulatedRowheight
                cumulatedRowheight = cumulatedRowheight + Single.Parse(currentNode.FormatWidth)
                If cumulatedRowheight > Single.Parse(currentNode.FormatMaxWidth) And currentNode.YCoordinate = node4bcompared.YCoordinate Then
                    If maxRowheight = 0 Then maxRowheight = Single.Parse(node4bcompared.FormatHeight)
                    currentNode.YCoordinate = Single.Parse(currentNode.YCoordinate) + maxRowheight
                ElseIf Single.Parse(node4bcompared.LastLineWidth) + Single.Parse(currentNode.FormatWidth) < Single.Parse(currentNode.FormatMaxWidth) AndAlso Not IsNothing(node4bcompared) Then


                    Dim currentProcess As Assessment.StandardTextsProcessDimension.Process = DirectCast(ParserAssessmentTool.Assessment.StandardTextsPD.Processes(process.ProcessId), Assessment.StandardTextsProcessDimension.Process)
                    Dim processORfixText As String = String.Empty

                    Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(node4bcompared)
                    Dim stringsize As SizeF = New SizeF
                    If node4bcompared.FieldType.Equals("prozessspezificText") Then
                        processORfixText = ParserAssessmentTool.GetProcessSpecificText(currentProcess, node4bcompared.Content, node4bcompared.ObjectNumber, node4bcompared.ProcessAttributeNumber).ProcSpecText
                    ElseIf node4bcompared.FieldType.Equals("fixText") Then
                        processORfixText = ParserAssessmentTool.GetFixText(node4bcompared.Content)
                    End If
                    If Not String.IsNullOrEmpty(processORfixText) Then
                        Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(processORfixText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                        If wrappedlist.Count > 1 And node4bcompared.YCoordinate = currentNode.YCoordinate Then
                            stringsize.Height = 0
                            For i As Integer = 0 To wrappedlist.Count - 2
                                Dim stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                stringsize.Height += stringsize2.Height
                            Next
                            currentNode.YCoordinate = Single.Parse(currentNode.YCoordinate) + stringsize.Height
                        ElseIf wrappedlist.Count = 1 Then
                            Dim lastlinewithstring = measureStringSize(wrappedlist(0), aktFont, bufferedBitmap, graphicsobject)


                            If Single.Parse(node4bcompared.XCoordinate) + lastlinewithstring.Width + Single.Parse(currentNode.FormatWidth) < Single.Parse(currentNode.FormatMaxWidth) Then
                                currentNode.YCoordinate = node4bcompared.YCoordinate
                                If Single.Parse(currentNode.XCoordinate) < (Single.Parse(node4bcompared.XCoordinate) + Single.Parse(node4bcompared.FormatWidth)) Then
                                    currentNode.XCoordinate = Single.Parse(node4bcompared.XCoordinate) + Single.Parse(node4bcompared.FormatWidth)
                                End If

                            End If

                        End If
                    End If

                End If
                If Not IsNothing(node4bcompared) Then
                    If Not node4bcompared.YCoordinate = currentNode.YCoordinate Then
                        If Single.Parse(node4bcompared.XCoordinate) + Single.Parse(node4bcompared.LastLineWidth) + Single.Parse(currentNode.FormatWidth) < Single.Parse(currentNode.FormatMaxWidth) And CInt(node4bcompared.LastLineWidth) > 0 Then GoTo nextstep


                        If cumulatedWidth < Single.Parse(currentNode.FormatMaxWidth) And Not cumulatedWidth + Single.Parse(currentNode.FormatWidth) > Single.Parse(currentNode.FormatMaxWidth) Then GoTo nextstep
                        If cumulatedWidth < Single.Parse(currentNode.FormatMaxWidth) And cumulatedWidth + Single.Parse(currentNode.FormatWidth) > Single.Parse(currentNode.FormatMaxWidth) Then

                            If CInt(trNode.XCoordinate) <= 0 Then
                                currentNode.XCoordinate = 0
                            Else
                                currentNode.XCoordinate = trNode.XCoordinate
                            End If


                            If currentNode.ParentNode.PositioningBehavior.Equals("vertical") Then
                                Dim stringheight As SizeF = measureStringSize("AqpT", PicBoxDrawing.getNodeFontStyle(node4bcompared), bufferedBitmap, graphicsobject)
                                If CInt(currentNode.FormatHeight) <= CInt(stringheight.Height) Then
                                    AddHeightToParents(currentNode, CInt(currentNode.FormatHeight) * 2 + CInt(currentNode.ParentNode.FormatHeight))
                                End If
                            End If
                        Else

                            If CInt(trNode.XCoordinate) <= 0 Then
                                currentNode.XCoordinate = 0
                            Else
                                currentNode.XCoordinate = trNode.XCoordinate
                            End If
                        End If

                    End If
                End If
            End If

' Shared end point for each child, reached normally or through the early jumps in the row
' adjustment.
nextstep:   If CInt(currentNode.FormatHeight) > 0 Then
                AddHeightToParents(currentNode, CInt(currentNode.FormatHeight))
            End If

            If CInt(currentNode.FormatWidth) > 0 Then
                AddWidthToParents(currentNode, CInt(currentNode.FormatWidth))
            End If

            If currentNode.ChildNodes.Count > 0 Then
                DefineFinalNodePropertiesrecursiveSecondScreen(currentNode, process, bufferedBitmap, graphicsobject, maxDisplayLevel)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Offset of a node from its parent's left edge. When the node itself is "100%" wide it sums
    ''' its predecessors' measured widths. Otherwise it sums their allotted maximum widths. For
    ''' example, predecessors with maximums 200 and 150 before a "50%" node give 350.
    ''' </summary>
    Private Function getWidthOfAllNodesBefore(ByRef node As LayoutNode, ByVal currentIndex As Integer) As Integer
        Dim width As Integer = 0
        If currentIndex > 0 Then
            For i As Integer = 0 To currentIndex - 1
                Dim predecessorNode As LayoutNode = DirectCast(node.ParentNode.ChildNodes.Item(i), LayoutNode)

                If node.FormatDefinedWidth.Equals("100%") Then
                    width = width + CInt(predecessorNode.FormatWidth)

                Else
                    width = width + CInt(predecessorNode.FormatMaxWidth)

                End If
            Next
        End If
        Return width
    End Function

    ''' <summary>
    ''' Looks up the note intensity whose Index equals the setting and returns its Number. With no
    ''' match it returns -1, which the layout passes treat as notes switched off.
    ''' </summary>
    Public Function getLineAmount(ByVal index As Integer) As Integer
        Dim intensityNumber As Integer = -1
        For notecounter As Integer = 0 To ToolSettings.ToolConfiguration.CurrentToolLanguage.Notes.Note.Count - 1
            Dim tempIntensity As Intensity = DirectCast(ToolSettings.ToolConfiguration.CurrentToolLanguage.Notes.Note(notecounter), Intensity)
            If tempIntensity.Index = index Then
                intensityNumber = tempIntensity.Number
                Exit For
            End If
        Next
        Return intensityNumber
    End Function


    ''' <summary>
    ''' Entry point of the preview pass. It parses the user-text colour once, creates the shared
    ''' Graphics, and disposes it after the recursion. The indexers and any control id list are left
    ''' untouched.
    ''' </summary>
    Public Sub DefineFinalNodePropertiesPreview(ByVal node As LayoutNode, ByVal process As CurrentPreviewProcess, ByVal bufferedBitmap As Image, ByVal inclusiveUserFields As Boolean)


        Dim stdUserTextFieldColor As Color = ColorTranslator.FromHtml(ParserAssessmentTool.ToolSettings.DesignSettings.StandardUserFieldsTextColor)
        Dim graphicsobject As Graphics = Graphics.FromImage(bufferedBitmap)

        DefineFinalNodePropertiesPreviewrecursive(node, process, bufferedBitmap, inclusiveUserFields, stdUserTextFieldColor, graphicsobject)
        graphicsobject.Dispose()

    End Sub

    ''' <summary>
    ''' A simpler layout used for previews. Process texts are always shown. Fix texts are shown when
    ''' user fields are included or the text is marked for the prepare view. Only processControl
    ''' user fields get a control. There is no row adjustment against earlier fields, and width
    ''' reaches the parent only from the first child.
    ''' </summary>
    Public Sub DefineFinalNodePropertiesPreviewrecursive(ByVal node As LayoutNode, ByVal process As CurrentPreviewProcess, ByVal bufferedBitmap As Image, ByVal inclusiveUserFields As Boolean, ByVal stdUserTextFieldColor As Color, ByVal graphicsobject As Graphics)
        'Set node Attributes 
        If node Is Nothing AndAlso process Is Nothing AndAlso bufferedBitmap Is Nothing Then Throw New ArgumentNullException(My.Resources.msgErrorCreateImage)

        For elementCounter As Integer = 0 To node.ChildNodes.Count - 1
            Dim currentNode As LayoutNode = node.ChildNodes.Item(elementCounter)
            currentNode.FormatHeight = 0
            currentNode.FormatWidth = 0
            currentNode.XCoordinate = 0
            currentNode.YCoordinate = 0

            If currentNode.FormatDefinedWidth.Equals("100%") Then
                currentNode.FormatMaxWidth = currentNode.ParentNode.FormatMaxWidth
            Else
                currentNode.FormatMaxWidth = getDefinedNodeWidth(currentNode, currentNode.ParentNode.FormatMaxWidth)
            End If


            Select Case currentNode.NodeType

                Case "field"

                    Select Case currentNode.FieldType

                        Case "prozessspezificText"


                            Dim currentProcess As Assessment.StandardTextsProcessDimension.Process = DirectCast(ParserAssessmentTool.Assessment.StandardTextsPD.Processes(process.ProcessId), Assessment.StandardTextsProcessDimension.Process)

                            Dim procText As ProcessSpecText = ParserAssessmentTool.GetProcessSpecificText(currentProcess, currentNode.Content, currentNode.ObjectNumber, currentNode.ProcessAttributeNumber)
                            Dim procSpecText As String = procText.ProcSpecText

                            Dim heightAddition As Integer = 0
                            If procText.PopupType.Equals("PopupOnly") Then
                                heightAddition = 3
                            End If

                            Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)
                            Dim stringsize As SizeF = measureStringSize(procSpecText, aktFont, bufferedBitmap, graphicsobject)

                            Dim summedWidth As Integer
                            Dim precedingWidth As Integer = 0
                            Dim previousNode As LayoutNode

                            ' Sums the widths of the earlier siblings. On the last step, if the
                            ' text plus that sum passes the maximum, the width becomes the sum so
                            ' the text is wrapped below. For example, 120 before, text 250 and max
                            ' 300 give 370. summedWidth starts at 0 when no such overflow happens.
                            For j As Integer = 1 To elementCounter
                                previousNode = DirectCast(currentNode.ParentNode.ChildNodes(j - 1), LayoutNode)
                                precedingWidth = precedingWidth + CInt(previousNode.FormatWidth)

                                If elementCounter = j And stringsize.Width + precedingWidth > CInt(currentNode.FormatMaxWidth) Then
                                    stringsize.Width = stringsize.Width + precedingWidth
                                    summedWidth = stringsize.Width
                                End If
                            Next

                            stringsize.Height = stringsize.Height + heightAddition
                            currentNode.LastLineWidth = 0
                            If stringsize.Width > CInt(currentNode.FormatMaxWidth) Then
                                stringsize.Width = CInt(currentNode.FormatMaxWidth)


                                Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(procSpecText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width


                                stringsize.Height = 0
                                Dim stringsize2 As New SizeF
                                For i As Integer = 0 To wrappedlist.Count - 1
                                    stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                    stringsize.Height = stringsize.Height + stringsize2.Height + heightAddition
                                Next

                                ' After an overflow caused by earlier siblings, one more line is
                                ' added, using the last line's height plus the PopupOnly addition.
                                If summedWidth > CInt(currentNode.FormatMaxWidth) Then
                                    stringsize.Height = stringsize.Height + stringsize2.Height + heightAddition
                                End If

                            End If


                            currentNode.FormatWidth = stringsize.Width
                            currentNode.FormatHeight = stringsize.Height


                        Case "fixText"

                            Dim currentFixText As Assessment.FixTexts02.FixText = DirectCast(ParserAssessmentTool.Assessment.FixTexts.FixTextsList(currentNode.Content), FixTexts02.FixText)
                            ' Content must be a key of the fix text list: Or evaluates both sides,
                            ' so ShownInPrepare is read even when inclusiveUserFields is True.
                            If inclusiveUserFields Or (Not inclusiveUserFields And currentFixText.ShownInPrepare) Then

                                Dim newfixText As String = ParserAssessmentTool.GetFixText(currentNode.Content)
                                Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)
                                Dim stringsize As SizeF = measureStringSize(newfixText, aktFont, bufferedBitmap, graphicsobject)

                                currentNode.LastLineWidth = 0

                                If stringsize.Width > CInt(currentNode.FormatMaxWidth) Then
                                    stringsize.Width = CInt(currentNode.FormatMaxWidth)
                                    Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(newfixText, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                    Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                    currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width

                                    stringsize.Height = 0
                                    For i As Integer = 0 To wrappedlist.Count - 1
                                        Dim stringsize2 As New SizeF
                                        stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                        stringsize.Height = stringsize.Height + stringsize2.Height
                                    Next
                                End If


                                currentNode.FormatHeight = stringsize.Height
                                currentNode.FormatWidth = stringsize.Width
                            End If




                        Case "UserField"

                            Dim currentUserfield As UserField = DirectCast(ParserAssessmentTool.Assessment.UserFields.UserFieldsList(currentNode.Content), UserField)
                            If Not currentUserfield Is Nothing Then
                                Dim predefValues As ArrayList = ParserAssessmentTool.GetPredefinedValues(currentUserfield)
                                Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)
                                Dim rectangleSize As SizeF = measureStringSize("teststring", aktFont, bufferedBitmap, graphicsobject)
                                ' Process-control fields get a drop-down list created once per
                                ' node and stored in the process's list. Its name joins process
                                ' id, object number, attribute number and Content. Items are the
                                ' constant KeyVal list, shown by Value and selected by Key.
                                If currentUserfield.Type = "processControl" Then
                                    Dim newComboBox As ComboBox
                                    If currentNode.ControlIndex < 0 Then
                                        newComboBox = New ComboBox
                                        newComboBox.ForeColor = stdUserTextFieldColor
                                        newComboBox.DropDownStyle = ComboBoxStyle.DropDownList

                                        process.ComboBoxesForPC.Add(newComboBox)
                                        currentNode.ControlIndex = process.ComboBoxesForPC.Count - 1
                                        newComboBox.Name = process.ProcessId & ";" & currentNode.ObjectNumber & ";" & currentNode.ProcessAttributeNumber & ";" & currentNode.Content
                                        newComboBox.DisplayMember = "Value"
                                        newComboBox.ValueMember = "Key"
                                        newComboBox.Items.Clear()
                                        Dim myentry As Torrelio.QuestTool.SupportingControls.KeyVal
                                        Dim longesttext As String = ""
                                        For Each myentry In Torrelio.QuestTool.Constants.QuestToolConstants.PROCESS_CONTROL_LIST
                                            newComboBox.Items.Add(myentry)
                                            If myentry.Value.Length > longesttext.Length Then longesttext = myentry.Value
                                        Next

                                        ' The combo is sized to the longest entry text plus 25 px,
                                        ' measured in the combo's own font.
                                        Dim newcomboWidth = measureStringSize(longesttext, newComboBox.Font, New Bitmap(500, 30), graphicsobject)
                                        newComboBox.Width = newcomboWidth.Width + 25

                                        Logging.Logger.log(Me).Debug("newcomboWidth == " & newComboBox.Width)

                                        ' Handlers are attached only when the combo is created, so
                                        ' laying out again does not subscribe them twice.
                                        AddHandler newComboBox.Enter, AddressOf ParserAssessmentTool.scrollPicPreviewBox
                                        AddHandler newComboBox.Enter, AddressOf ParserAssessmentTool.comboEnter
                                        AddHandler newComboBox.Leave, AddressOf ParserAssessmentTool.comboLeave
                                        AddHandler newComboBox.SelectedValueChanged, AddressOf ParserAssessmentTool.saveProcessControlHas2BeAnswered
                                    Else
                                        newComboBox = DirectCast(process.ComboBoxesForPC(currentNode.ControlIndex), ComboBox)
                                    End If
                                    ' The height is set to 28 on every pass, and the node takes
                                    ' the combo's height and width.
                                    newComboBox.Height = 28
                                    currentNode.FormatHeight = newComboBox.Height
                                    currentNode.FormatWidth = newComboBox.Width

                                End If
                            End If


                    End Select
                ' Text nodes use the same br, hr, "%nbsp;" and wrapping rules as in the other
                ' passes.
                Case "text"
                    Dim newstring As String = currentNode.Content.Trim
                    Dim aktFont As Font = PicBoxDrawing.getNodeFontStyle(currentNode)
                    Dim stringsize As SizeF
                    Select Case newstring
                        Case "%nbsp;"
                            stringsize = measureStringSize(" ", aktFont, bufferedBitmap, graphicsobject)
                        Case "hr"
                            stringsize = measureStringSize(" ", aktFont, bufferedBitmap, graphicsobject)
                            stringsize.Width = currentNode.FormatMaxWidth
                        Case "br"
                            stringsize = measureStringSize(Environment.NewLine, aktFont, bufferedBitmap, graphicsobject)
                        Case Else
                            stringsize = measureStringSize(newstring, aktFont, bufferedBitmap, graphicsobject)
                            If stringsize.Width > Single.Parse(currentNode.FormatMaxWidth) Then

                                stringsize.Width = Single.Parse(currentNode.FormatMaxWidth)
                                Dim wrappedlist As ArrayList = PicBoxDrawing.wrapString(currentNode.Content.Trim, currentNode.FormatMaxWidth, aktFont, bufferedBitmap, graphicsobject)
                                Dim anotherdummystring As String = wrappedlist(wrappedlist.Count - 1)
                                currentNode.LastLineWidth = measureStringSize(anotherdummystring, aktFont, bufferedBitmap, graphicsobject).Width
                                stringsize.Height = 0
                                For i As Integer = 0 To wrappedlist.Count - 1
                                    Dim stringsize2 As New SizeF
                                    stringsize2 = measureStringSize(wrappedlist(i), aktFont, bufferedBitmap, graphicsobject)
                                    stringsize.Height = stringsize.Height + stringsize2.Height
                                Next
                            End If


                    End Select
                    currentNode.FormatWidth = stringsize.Width
                    currentNode.FormatHeight = stringsize.Height

            End Select


            'Set node Position
            If currentNode.PositioningBehavior.Equals("vertical") Then

                currentNode.XCoordinate = currentNode.ParentNode.XCoordinate
                currentNode.YCoordinate = CInt(currentNode.ParentNode.YCoordinate) + CInt(currentNode.ParentNode.FormatHeight)

            ElseIf currentNode.PositioningBehavior.Equals("horizontal") Then

                ' This computes the same offset as getWidthOfAllNodesBefore, written inline.
                If elementCounter = 0 Then
                    currentNode.XCoordinate = currentNode.ParentNode.XCoordinate
                Else
                    Dim previousNode As LayoutNode
                    Dim previousWidth As Integer = 0

                    For j As Integer = 0 To elementCounter - 1
                        previousNode = DirectCast(currentNode.ParentNode.ChildNodes.Item(j), LayoutNode)

                        If currentNode.FormatDefinedWidth.Equals("100%") Then
                            previousWidth = previousWidth + CInt(previousNode.FormatWidth)
                        Else
                            previousWidth = previousWidth + CInt(previousNode.FormatMaxWidth)
                        End If
                    Next

                    currentNode.XCoordinate = CInt(currentNode.ParentNode.XCoordinate) + previousWidth
                End If

                currentNode.YCoordinate = currentNode.ParentNode.YCoordinate

                'If are we not in the first iterationstep of loop1 then...
                If Not elementCounter = 0 Then
                    Dim predecessorNode As LayoutNode = DirectCast(currentNode.ParentNode.ChildNodes.Item(elementCounter - 1), LayoutNode)
                    ' Overflow here is judged by the node's right edge against the parent's
                    ' maximum width. A wrapped predecessor lets the node continue after its last
                    ' line, otherwise the node drops below the predecessor.
                    If CInt(currentNode.XCoordinate) + CInt(currentNode.FormatWidth) > CInt(currentNode.ParentNode.FormatMaxWidth) Then

                        If CInt(predecessorNode.LastLineWidth) > 0 Then

                            'if x-coordinate + width of currentNode is bigger than formatmaxwidth then update x-coordinate and y-coordinate.

                            currentNode.YCoordinate = CInt(predecessorNode.YCoordinate) + CInt(predecessorNode.FormatHeight) - CInt(currentNode.FormatHeight)
                            currentNode.XCoordinate = CInt(currentNode.ParentNode.XCoordinate) + CInt(predecessorNode.LastLineWidth)

                            If CInt(currentNode.XCoordinate) + CInt(currentNode.FormatWidth) > CInt(currentNode.ParentNode.FormatMaxWidth) Then

                                currentNode.XCoordinate = CInt(currentNode.ParentNode.XCoordinate)
                                currentNode.YCoordinate = CInt(predecessorNode.YCoordinate) + CInt(predecessorNode.FormatHeight)
                                AddHeightToParents(currentNode, CInt(currentNode.FormatHeight) + CInt(currentNode.ParentNode.FormatHeight))

                            End If

                        Else

                            currentNode.YCoordinate = CInt(predecessorNode.YCoordinate) + CInt(predecessorNode.FormatHeight)
                            currentNode.XCoordinate = currentNode.ParentNode.XCoordinate

                            AddHeightToParents(currentNode, CInt(currentNode.FormatHeight) + CInt(currentNode.ParentNode.FormatHeight))
                        End If

                    End If

                End If

            End If

            If CInt(currentNode.FormatHeight) > 0 Then
                AddHeightToParents(currentNode, CInt(currentNode.FormatHeight))
            End If
            ' Only the first child widens the parent, and only by how far it exceeds the parent's
            ' current width. For example, parent 300 and child 450 add 150, while a child of 250
            ' adds nothing.
            Dim newWidth As Integer = CInt(currentNode.FormatWidth) - CInt(currentNode.ParentNode.FormatWidth)

            If elementCounter = 0 AndAlso CInt(currentNode.FormatWidth) > 0 AndAlso newWidth > 0 Then
                AddWidthToParents(currentNode, newWidth)
            End If
            ' Recurses for every child. For a leaf the loop simply runs zero times.
            DefineFinalNodePropertiesPreviewrecursive(currentNode, process, bufferedBitmap, inclusiveUserFields, stdUserTextFieldColor, graphicsobject)

        Next 'children of a node
    End Sub

    ''' <summary>
    ''' Turns a defined width into pixels as a string. A plain number is used as is. Otherwise the
    ''' last character is dropped and the rest is a percentage of the parent. "33%" of 333 gives 333
    ''' / 100 × 33 = 109.89, which rounds to 110. Suffixes longer than one character, such as "px",
    ''' fail the integer conversion.
    ''' </summary>
    Private Shared Function getDefinedNodeWidth(ByVal node As LayoutNode, ByVal parentWidth As String) As String
        Dim newNodeWidth As Integer

        If IsNumeric(node.FormatDefinedWidth) Then

            newNodeWidth = CInt(node.FormatDefinedWidth)

        Else
            Dim stringRemovalLength As Integer = node.FormatDefinedWidth.Length - 1
            Dim newstring As String = node.FormatDefinedWidth.Substring(0, stringRemovalLength)
            Dim percentage As Integer = CInt(newstring)
            newNodeWidth = CInt(parentWidth) / 100 * percentage
        End If

        Return CStr(newNodeWidth)

    End Function

    ''' <summary>
    ''' A horizontal child shares a row, so the parent grows only by how much the child exceeds its
    ''' current height. Parent 20 and child 30 give 30; a child of 15 changes nothing. The growth
    ''' then moves up: a horizontal parent passes its whole new height for the same comparison one
    ''' level higher, and a vertical parent passes only the increase.
    ''' </summary>
    Private Sub AddHeightToParents(ByVal ChildNode As LayoutNode, ByVal newHeight As Integer)
        If Not ChildNode.ParentNode Is Nothing Then

            ' Check if subtracting/adding height of a horizontally aligned ChildNode
            If ChildNode.PositioningBehavior.Equals("horizontal") Then

                ' Subtract height of any earliery added horizontally aligned ChildNode
                newHeight -= CInt(ChildNode.ParentNode.FormatHeight)

                ' Set newHeight to 0 in case the element to be added (rest) is smaller than the current amount (latest child)
                If newHeight < 0 Then newHeight = 0
                ChildNode.ParentNode.FormatHeight = CInt(ChildNode.ParentNode.FormatHeight) + newHeight

                ' Add height (only if the height difference is positive)
                If newHeight > 0 Then
                    If ChildNode.ParentNode.PositioningBehavior.Equals("horizontal") Then
                        AddHeightToParents(ChildNode.ParentNode, CInt(ChildNode.ParentNode.FormatHeight))
                    Else
                        AddHeightToParents(ChildNode.ParentNode, newHeight)
                    End If

                End If

                ' Else ignore any earliery added vertically aligned ChildNode
            Else

                ChildNode.ParentNode.FormatHeight = CInt(ChildNode.ParentNode.FormatHeight) + newHeight
                ' Add height (only when height is positive)
                If newHeight > 0 Then AddHeightToParents(ChildNode.ParentNode, newHeight)

            End If

        End If

    End Sub

    ''' <summary>
    ''' A horizontal child widens its parent by newWidth. A vertical child only raises the parent to
    ''' at least the child's own width. The same newWidth is then carried to every ancestor, each
    ''' applying the rule for the node below it.
    ''' </summary>
    Private Sub AddWidthToParents(ByVal ChildNode As LayoutNode, ByVal newWidth As Integer)
        If Not ChildNode.ParentNode Is Nothing Then

            If ChildNode.PositioningBehavior.Equals("horizontal") Then

                ChildNode.ParentNode.FormatWidth = CInt(ChildNode.ParentNode.FormatWidth) + newWidth

            Else

                ' only the biggest total width can be displayed
                If CInt(ChildNode.ParentNode.FormatWidth) < CInt(ChildNode.FormatWidth) Then
                    ChildNode.ParentNode.FormatWidth = ChildNode.FormatWidth


                End If

            End If

            AddWidthToParents(ChildNode.ParentNode, newWidth)

        End If

    End Sub

    ''' <summary>
    ''' Width already used on the current row of the td before ChildNode. Field nodes are visited in
    ''' document order and their widths summed, and the sum restarts from a field's own width once
    ''' it reaches ChildNode's maximum. For example, with max 300, fields of 200 and 150 give 200,
    ''' then 350, restarted to 150, so 150 is returned. Non-field nodes are searched through the
    ''' recursive helper.
    ''' </summary>
    Private Function getChildrenWidth(ByVal tdNode As LayoutNode, ByVal ChildNode As LayoutNode, ByVal tempWidth As Single) As Single

        For i As Integer = 0 To tdNode.ChildNodes.Count - 1

            Dim node As LayoutNode = DirectCast(tdNode.ChildNodes(i), LayoutNode)
            If node.NodeType.Equals("field") Then
                If node.Equals(ChildNode) Then
                    Return tempWidth

                End If

                tempWidth += Single.Parse(node.FormatWidth)
                If tempWidth >= Single.Parse(ChildNode.FormatMaxWidth) Then

                    tempWidth = Single.Parse(node.FormatWidth)

                End If

            Else

                tempWidth = getChildrenWidthRecursive(node, ChildNode, tempWidth)

            End If
        Next
        Return tempWidth
    End Function

    ''' <summary>
    ''' Same walk one level down. Returning on ChildNode ends only this level; the caller keeps its
    ''' own loop going with the value returned.
    ''' </summary>
    Private Function getChildrenWidthRecursive(ByVal parentNode As LayoutNode, ByVal ChildNode As LayoutNode, ByVal tempWidth As Single) As Single

        For i As Integer = 0 To parentNode.ChildNodes.Count - 1

            Dim node As LayoutNode = DirectCast(parentNode.ChildNodes(i), LayoutNode)

            If node.NodeType.Equals("field") Then

                If node.Equals(ChildNode) Then
                    Return tempWidth

                End If

                tempWidth += Single.Parse(node.FormatWidth)

                If tempWidth >= Single.Parse(ChildNode.FormatMaxWidth) Then

                    tempWidth = Single.Parse(node.FormatWidth)

                End If

            Else

                tempWidth = getChildrenWidthRecursive(node, ChildNode, tempWidth)

            End If
        Next
        Return tempWidth
    End Function

    ''' <summary>
    ''' Finds the field to align with. That is the previous sibling, or else the last child of the
    ''' td's previous sibling. An empty previous cell makes the lookup throw, which is logged and
    ''' returns Nothing. Nothing is also returned when both the node and its td are the first
    ''' children of their parents.
    ''' </summary>
    Private Function getNodeBefore(ByVal tdNode As LayoutNode, ByVal ChildNode As LayoutNode, ByVal myIndex As Integer, ByVal parentIndex As Integer) As LayoutNode
        Dim node4bcompared As LayoutNode = Nothing

        If ChildNode.ParentNode.ChildNodes.Count > 1 And myIndex > 0 Then
            node4bcompared = DirectCast(ChildNode.ParentNode.ChildNodes.Item(myIndex - 1), LayoutNode)

        Else
            Dim newTDNode As LayoutNode
            Dim newLineBreak As LayoutNode
            If parentIndex > 0 Then
                newTDNode = DirectCast(tdNode.ParentNode.ChildNodes(parentIndex - 1), LayoutNode)
                Try
                    node4bcompared = DirectCast(newTDNode.ChildNodes.Item(newTDNode.ChildNodes.Count - 1), LayoutNode)
                Catch ex As Exception
                    Logging.Logger.log(Me).Debug("Error in 'getNOdeBefore' !!!!!!!!")
                    Return node4bcompared
                End Try


            Else
                newLineBreak = ChildNode.ParentNode
                Do While Not newLineBreak.NodeType.Equals("td")
                    newLineBreak = newLineBreak.ParentNode
                Loop
                parentIndex = newLineBreak.ParentNode.ChildNodes.IndexOf(newLineBreak)
                If parentIndex > 0 Then
                    newLineBreak = DirectCast(newLineBreak.ParentNode.ChildNodes(parentIndex - 1), LayoutNode)

                    node4bcompared = DirectCast(newLineBreak.ChildNodes.Item(newLineBreak.ChildNodes.Count - 1), LayoutNode)

                End If


            End If
        End If

        Return node4bcompared
    End Function

    ''' <summary>
    ''' Height of the tallest field on ChildNode's row in the td, found by replaying the same width
    ''' wrapping as getChildrenWidth. When the width passes the maximum, the row restarts with that
    ''' field. For example, with max 300, (200 wide, 20 high) then (150 wide, 40 high) gives 40.
    ''' Fields nested under other nodes advance the width but are not counted for height.
    ''' </summary>
    Private Function getmaxRowHeight(ByVal tdNode As LayoutNode, ByVal ChildNode As LayoutNode, ByVal tempWidth As Single) As Single
        Dim maxRowheight As Single = 0
        For j As Integer = 0 To tdNode.ChildNodes.Count - 1
            Dim detail As LayoutNode = DirectCast(tdNode.ChildNodes.Item(j), LayoutNode)
            If detail.NodeType.Equals("field") Then
                If detail.Equals(ChildNode) Then Return maxRowheight

                If Single.Parse(detail.FormatHeight) > maxRowheight Then
                    maxRowheight = Single.Parse(detail.FormatHeight)

                End If
                tempWidth = tempWidth + Single.Parse(detail.FormatWidth)
                If tempWidth > Single.Parse(ChildNode.FormatMaxWidth) Then
                    tempWidth = Single.Parse(detail.FormatWidth)
                    maxRowheight = Single.Parse(detail.FormatHeight)
                End If
            Else

                tempWidth = getmaxRowHeightRecursive(detail, ChildNode, tempWidth)
            End If
        Next
        Return maxRowheight
    End Function

    ''' <summary>
    ''' Walks nested nodes only to keep the running row width in step with the wrapping, and returns
    ''' that width rather than a height.
    ''' </summary>
    Private Function getmaxRowHeightRecursive(ByVal parentNode As LayoutNode, ByVal ChildNode As LayoutNode, ByVal tempWidth As Single) As Single
        For j As Integer = 0 To parentNode.ChildNodes.Count - 1
            Dim detail As LayoutNode = DirectCast(parentNode.ChildNodes.Item(j), LayoutNode)
            If detail.NodeType.Equals("field") Then
                If detail.Equals(ChildNode) Then Return tempWidth

                tempWidth = tempWidth + Single.Parse(detail.FormatWidth)
                If tempWidth > Single.Parse(ChildNode.FormatMaxWidth) Then
                    tempWidth = Single.Parse(detail.FormatWidth)
                End If
            Else

                tempWidth = getmaxRowHeightRecursive(detail, ChildNode, tempWidth)
            End If
        Next
        Return tempWidth
    End Function
End Class
End Namespace
