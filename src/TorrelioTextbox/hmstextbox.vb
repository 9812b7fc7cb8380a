Imports System.Text.RegularExpressions
Imports System.Text
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Logging

Namespace TorrelioTextbox

#Region "TorrelioTextbox"
    Partial Public Class hmstextbox
        Inherits TestLinkClass
        'Declare the graphics object to be used
        Dim grsave As Graphics
        Dim grstate As Drawing2D.GraphicsState
        Dim rtfSize As SizeF
        ''' <summary>
        ''' Margin used by getfocus when the grown box is checked against its grandparent's height:
        ''' the height is clamped only when it minus this value exceeds the grandparent's height,
        ''' and the clamp then leaves one more pixel of room.
        ''' </summary>
        Public Const CorrectionValHeight As Integer = 24
        ''' <summary>
        ''' Fixed height of the closed box in lines, set by hmssetconfig. Zero means the closed box
        ''' sizes itself to its text, up to privmaxautosizelines.
        ''' </summary>
        Private privintcountlines As Integer
        ''' <summary>
        ''' Cap in lines for autosizing, and the overflow threshold for the "..." marker when
        ''' privintcountlines is zero. It stays 0 until hmssetconfig sets it to 50.
        ''' </summary>
        Private privmaxautosizelines As Integer
        ''' <summary>
        ''' Height in lines that getfocus gives the box while it is being edited.
        ''' </summary>
        Private privmaxeditlines As Integer
        Private privstrlanguage As String
        ''' <summary>
        ''' Offset added to the menu position in menushow. Y is always used; X only for left
        ''' alignment.
        ''' </summary>
        Private pointoffsetform As Point
        ''' <summary>
        ''' Maps each button of the old-text dropdown to a pair of (LastChangedDate text, RTF of the
        ''' old text). CreateOldTextDropdown rebuilds it on every hover over the copy button, and
        ''' InsertOldText reads the RTF back by button.
        ''' </summary>
        Private oldTextDropDownButtonWithTextDictionary As Dictionary(Of ToolStripButton, Tuple(Of String, String))

        ''' <summary>
        ''' Shared by every instance, so a colour picked in one box becomes the preset of the
        ''' pickers the next time menushow runs in any box.
        ''' </summary>
        Private Shared _ForeColorPicked As Color = Constants.TorrelioTextBoxConstants.STD_USERFIELD_COLOR
        Private Shared _BackColorPicked As Color = Color.White
        ''' <summary>
        ''' When False, getfocus gives an empty or prompt-text box the user's standard text colour.
        ''' </summary>
        Private Shared ColorSelectedbefore As Boolean = False
        ''' <summary>
        ''' True only while menushow sets the pickers' colours. The Color-taking picker handlers
        ''' then just store the colour and leave the selection alone.
        ''' </summary>
        Dim _MenuPreparing As Boolean

        ''' <summary>
        ''' Chooses where menushow puts the menu. Right lines up the menu's right edge with the
        ''' box's right edge. Left starts it at pointoffsetform.X from the box's left edge.
        ''' </summary>
        Public Enum MenuAlignment
            Right = 0
            Left = 1
        End Enum
        ''' <summary>
        ''' Shared, so one alignment applies to every box.
        ''' </summary>
        Public Shared myMenuAlignment As MenuAlignment = MenuAlignment.Right

#Region "Custom Events"

        ''' <summary>
        ''' Raised from KeyDown for Tab. KeyDown marks the key handled and KeyPress swallows the tab
        ''' character, so the box itself never receives a tab and only listeners react to it.
        ''' </summary>
        Public Event tabPressedEvent(ByVal sender As Object, ByVal e As KeyEventArgs)

        ''' <summary>
        ''' Raised before the dropped data is inserted. afterDragDrop follows after insertion. Both
        ''' pass Nothing as event data.
        ''' </summary>
        Public Event beforeDragDrop(ByVal sender As Object, ByVal e As EventArgs)
        Public Event afterDragDrop(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' Raised through updateLinks after focus, after every insertText and after redefineRTFBox,
        ''' with the box itself as the only argument.
        ''' </summary>
        Public Event checkDocLinks(ByVal sender As hmstextbox)

#End Region
        ''' <summary>
        ''' Spell checker of the textbox
        ''' </summary>
        Public hmsspellc1v4 As C1.Win.C1SpellChecker.C1SpellChecker

        ''' <summary>
        ''' True while the mouse is over the menu or a hosted picker, and while the highlight dialog
        ''' is open. getfocus, afterPredefinedThings and hmshidemenu return at once while it is set,
        ''' so moving into the menu neither regrows the box nor hides the menu.
        ''' </summary>
        Public colorSelectorFocused As Boolean
#Region "Enhancements"

        ''' <summary>
        ''' Zur Rückgabe der Anzahl der Eingabezeilen
        ''' </summary>

        Public ReadOnly Property IntCountLines() As Integer
            Get
                IntCountLines = privintcountlines
            End Get
        End Property

        Public ReadOnly Property MaxEditLines() As Integer
            Get
                MaxEditLines = privmaxeditlines
            End Get
        End Property

#End Region
        Private Sub setColors()
            ' Binds the marker's back colour to ColorManager's property, so the marker follows
            ' that setting whenever it changes.
            hmspoints.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "TorrelioTextBoxPointBackColor"))
        End Sub

        ''' <summary>
        ''' Autosize of the box based on lines of text
        ''' </summary>

        Sub hmsautosize()
            Dim intlines As Integer
            Dim intHeight As Integer
            ' Line count is clamped to 1..privmaxautosizelines. Before hmssetconfig has run, the
            ' cap is 0, so the clamp gives 0 lines and a height of 5.
            intlines = getLinesLength()
            If intlines < 1 Then intlines = 1
            If intlines > privmaxautosizelines Then intlines = privmaxautosizelines
            ' Each line counts as Font.Height plus 0.2, plus 5 for the border. With Font.Height 13
            ' and 3 lines: 3 * 13.2 + 5 = 44.6, and CInt rounds this to 45.
            intHeight = CInt(intlines * (Font.Height + 0.2) + 5)
            Height = intHeight
        End Sub

        ''' <summary>
        ''' Setting up the menubar for RTF-Box
        ''' </summary>
        Private Sub makemenu()

            m.Name = "SpellingToolbar"
            m.Dock = DockStyle.None
            m.GripStyle = ToolStripGripStyle.Hidden
            m.Renderer = New CustomToolStripRenderer()

            ' Images are registered under keys, and the buttons below look them up by those keys.
            ' These Add calls run on every call, while the items are only built once.
            icons.Images.Add("bold", ImageNameConstants.getImage("bold.gif"))
            icons.Images.Add("underline", ImageNameConstants.getImage("underline.png"))
            icons.Images.Add("italic", ImageNameConstants.getImage("italic.bmp"))
            icons.Images.Add("highlight", ImageNameConstants.getImage("highlight.bmp"))
            icons.Images.Add("forecolor", ImageNameConstants.getImage("forecolor.bmp"))
            icons.Images.Add("listbullets", ImageNameConstants.getImage("list_bullets.bmp"))
            icons.Images.Add("copy-icon", ImageNameConstants.getImage("copy-icon.png"))
            ' Items are built only on the first call, so calling makemenu again adds no duplicate
            ' buttons. The MouseEnter/MouseLeave handlers at the end sit outside this guard and
            ' are attached on every call.
            If m.Items.Count = 0 Then
                ' Item order in the menu: bold, italic, underline, bullets, then the fore and back
                ' colour pickers, then the copy-old-text dropdown.
                m.Items.Add("", icons.Images("bold"), (New EventHandler(AddressOf Me.fett)))
                m.Items.Add("", icons.Images("italic"), (New EventHandler(AddressOf Me.italic)))
                m.Items.Add("", icons.Images("underline"), (New EventHandler(AddressOf Me.underline)))
                m.Items.Add("", icons.Images("listbullets"), (New EventHandler(AddressOf Me.bullet)))
                Dim i As Integer
                ' Covers only the four image buttons added so far. Magenta pixels in their images
                ' are drawn transparent, while the pickers and the copy button added later are not
                ' touched.
                For i = 0 To m.Items.Count - 1
                    m.Items.Item(i).ImageTransparentColor = Color.Magenta
                Next

                Dim foreColorImage As Image = ImageNameConstants.getImage("forecolor.png")
                Dim backgroundImage As Image = ImageNameConstants.getImage("highlight.png")

                Dim foreColorPicker As MBColorPickerButton = New MBColorPickerButton(foreColorImage)
                ' Kept in a field so that menushow and getfocus can set the picker's colour later.
                ' menushow dereferences it, so makemenu has to run before menushow.
                _MBColorPickerForeColor = foreColorPicker
                foreColorPicker.BaseColor = Color.Transparent
                foreColorPicker.PickedColor = _ForeColorPicked
                ' Both overloads share the name foreColorPicker_foreColorChanged. AddressOf picks
                ' the one matching each event's delegate: the Color overload for
                ' PickedColorChange, the (sender, e) overload for Click.
                AddHandler foreColorPicker.PickedColorChange, AddressOf Me.foreColorPicker_foreColorChanged
                AddHandler foreColorPicker.Click, AddressOf Me.foreColorPicker_foreColorChanged
                ' Hovering the hosted picker is forwarded to the menu's own hover handlers, so
                ' colorSelectorFocused stays True while the mouse is on a picker.
                AddHandler foreColorPicker.MouseEnter, AddressOf Me.testMouseOver
                AddHandler foreColorPicker.MouseLeave, AddressOf Me.testMouseOut
                ' The picker is a control, so it must be wrapped in a ToolStripControlHost before
                ' it can sit among the menu's items.
                Dim foreColorPickerHost As ToolStripControlHost = New ToolStripControlHost(foreColorPicker)
                ' Mono's host disposes its button when finalized, which can meet the button's own
                ' finalized buffer and end the program; the menu disposes its items instead.
                GC.SuppressFinalize(foreColorPickerHost)
                m.Items.Add(foreColorPickerHost)


                ' Built the same way as the fore colour picker. Its colour goes to
                ' SelectionBackColor and it does not set the MainWindow colour flag.
                Dim backgroundColorPicker As MBColorPickerButton = New MBColorPickerButton(backgroundImage)
                _MBColorPickerBackground = backgroundColorPicker
                backgroundColorPicker.BaseColor = Color.Transparent
                backgroundColorPicker.PickedColor = _BackColorPicked
                AddHandler backgroundColorPicker.PickedColorChange, AddressOf Me.highlightColorPicker_highlightColorChanged
                AddHandler backgroundColorPicker.Click, AddressOf Me.highlightColorPicker_highlightColorChanged
                AddHandler backgroundColorPicker.MouseEnter, AddressOf Me.testMouseOver
                AddHandler backgroundColorPicker.MouseLeave, AddressOf Me.testMouseOut
                Dim backgroundColorPickerHost As ToolStripControlHost = New ToolStripControlHost(backgroundColorPicker)
                GC.SuppressFinalize(backgroundColorPickerHost)
                m.Items.Add(backgroundColorPickerHost)

                ' Two MouseEnter handlers run on hover. One rebuilds the dropdown's entries from
                ' the other assessed processes, and the other swaps the icon.
                copyOldTextDropDownButton.Image = ImageNameConstants.getImage("copy-icon.png")
                copyOldTextDropDownButton.Anchor = AnchorStyles.Bottom
                AddHandler copyOldTextDropDownButton.MouseEnter, AddressOf Me.CreateOldTextDropdown
                AddHandler copyOldTextDropDownButton.MouseEnter, AddressOf Me.mouseOverCopyOldTextDropDownButton
                AddHandler copyOldTextDropDownButton.MouseLeave, AddressOf Me.mouseLeaveCopyOldTextDropDownButton
                AddHandler copyOldTextDropDownButton.MouseDown, AddressOf Me.mouseDownCopyOldTextDropDownButton
                AddHandler copyOldTextDropDownButton.MouseUp, AddressOf Me.mouseUpCopyOldTextDropDownButton
                copyOldTextDropDownButton.ToolTipText = My.Resources.copyOldTextTooltip
                m.Items.Add(copyOldTextDropDownButton)
            End If

            'Don´t autohide when mouse leaves - set it manual to visible to false!
            AddHandler m.MouseEnter, AddressOf menuMouseOver
            AddHandler m.MouseLeave, AddressOf menuMouseLeave
        End Sub

        Private _MBColorPickerForeColor As MBColorPickerButton
        Private _MBColorPickerBackground As MBColorPickerButton
        Private Sub testMouseOver(ByVal sender As Object, ByVal e As EventArgs)
            menuMouseOver(sender, e)
        End Sub
        Private Sub testMouseOut(ByVal sender As Object, ByVal e As EventArgs)
            menuMouseLeave(sender, e)
        End Sub


        ''' <summary>
        ''' Stores the colour as the shared preset first, even while menushow is preparing. Only
        ''' afterwards does it apply the colour to the selection and record it in
        ''' COLOR_AFTER_CHANGE, which KeyDown uses for the first key typed into an empty box. Any
        ''' failure is swallowed.
        ''' </summary>
        Private Sub foreColorPicker_foreColorChanged(pickedColor As Color)
            _ForeColorPicked = pickedColor
            If _MenuPreparing Then
                Return
            End If
            Try
                Me.SelectionColor = pickedColor
                MainWindow.ColorChangedBeforeWriting = True
                ' Reads back SelectionColor instead of pickedColor, so the stored value is what
                ' the box actually reports.
                Constants.TorrelioTextBoxConstants.COLOR_AFTER_CHANGE = Me.SelectionColor
                ' Clearing the flag lets the next focus or hide event run normally after a colour
                ' has been chosen.
                colorSelectorFocused = False
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Click path: applies the picker's current colour. It does not update the shared preset
        ''' and ignores _MenuPreparing.
        ''' </summary>
        Private Sub foreColorPicker_foreColorChanged(sender As Object, ByVal e As EventArgs)
            Try
                Me.SelectionColor = DirectCast(sender, MBColorPickerButton).PickedColor
                MainWindow.ColorChangedBeforeWriting = True
                Constants.TorrelioTextBoxConstants.COLOR_AFTER_CHANGE = Me.SelectionColor
                colorSelectorFocused = False
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Same sequence as the fore colour handler, but for the highlight. It stores the shared
        ''' preset, skips the selection while preparing, and raises no MainWindow flag.
        ''' </summary>
        Private Sub highlightColorPicker_highlightColorChanged(pickedColor As Color)
            _BackColorPicked = pickedColor
            If _MenuPreparing Then
                Return
            End If
            Try
                Me.SelectionBackColor = pickedColor
                colorSelectorFocused = False
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Click path for the highlight: applies the picker's colour to the selection without
        ''' touching the shared preset.
        ''' </summary>
        Private Sub highlightColorPicker_highlightColorChanged(sender As Object, ByVal e As EventArgs)
            Try
                Me.SelectionBackColor = DirectCast(sender, MBColorPickerButton).PickedColor
                colorSelectorFocused = False
            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' Replaces the renderer with CustomToolStripRenderer(False) and repaints. menuMouseLeave
        ''' does the same with True, so the menu's look follows the mouse.
        ''' </summary>
        Private Sub menuMouseOver(ByVal sender As Object, ByVal e As EventArgs)
            colorSelectorFocused = True
            Logger.log(Me).Debug("mouse over .......-")
            m.Renderer = New CustomToolStripRenderer(False)
            m.Refresh()
        End Sub

        Private Sub menuMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            colorSelectorFocused = False
            Logger.log(Me).Debug("mouse out .......-")
            m.Renderer = New CustomToolStripRenderer(True)
            m.Refresh()
        End Sub


        ''' <summary>
        ''' These four handlers give the copy button its icon states: highlighted on enter and on
        ''' mouse up, clicked on mouse down, plain on leave.
        ''' </summary>
        Private Sub mouseOverCopyOldTextDropDownButton(ByVal sender As Object, ByVal e As EventArgs)
            Dim copyOldTextDropDownButton As ToolStripDropDownButton = DirectCast(sender, ToolStripDropDownButton)
            copyOldTextDropDownButton.Image = ImageNameConstants.getImage("copy-icon-highlighted.png")
        End Sub

        Private Sub mouseLeaveCopyOldTextDropDownButton(ByVal sender As Object, ByVal e As EventArgs)
            Dim copyOldTextDropDownButton As ToolStripDropDownButton = DirectCast(sender, ToolStripDropDownButton)
            copyOldTextDropDownButton.Image = ImageNameConstants.getImage("copy-icon.png")
        End Sub

        Private Sub mouseDownCopyOldTextDropDownButton(ByVal sender As Object, ByVal e As EventArgs)
            Dim copyOldTextDropDownButton As ToolStripDropDownButton = DirectCast(sender, ToolStripDropDownButton)
            copyOldTextDropDownButton.Image = ImageNameConstants.getImage("copy-icon-clicked.png")
        End Sub

        Private Sub mouseUpCopyOldTextDropDownButton(ByVal sender As Object, ByVal e As EventArgs)
            Dim copyOldTextDropDownButton As ToolStripDropDownButton = DirectCast(sender, ToolStripDropDownButton)
            copyOldTextDropDownButton.Image = ImageNameConstants.getImage("copy-icon-highlighted.png")
        End Sub


        ''' <summary>
        ''' Function to count the lines in the RTF-Box
        ''' </summary>
        Function getLinesLength() As Integer
            Dim inti As Integer = 1
            inti = CInt(IIf(Text.Length = 0, 1, Me.GetLineFromCharIndex(Text.Length) + 1))
            getLinesLength = inti
        End Function


        ''' <summary>
        ''' Set the configurations for hmstextbox
        ''' </summary>
        ''' <param name="intcountlines">How many lines RTF-Box will be heigh</param>
        ''' <param name="maxeditlines">How many lines will be shown during editing process</param>
        Sub hmssetconfig(ByVal intcountlines As Integer, ByVal maxeditlines As Integer)
            ' intcountlines 0 selects autosizing. Any other value fixes the closed height to that
            ' many lines.
            privintcountlines = intcountlines
            privmaxeditlines = maxeditlines
            privmaxautosizelines = 50
            Dim intHeight As Integer
            'part 1 - autosize
            If intcountlines = 0 Then
                hmsautosize()
            Else
                ' Same height formula as hmsautosize. With 4 lines and Font.Height 15: 4 * 15.2 +
                ' 5 = 65.8, which gives 66.
                intHeight = CInt(intcountlines * (Font.Height + 0.2) + 5)
                Height = intHeight
            End If 'intcountlines = 0
            'part 2 - introducing more text
            If (privintcountlines <> 0 And getLinesLength() > privintcountlines) Or (privintcountlines = 0 And getLinesLength() > privmaxautosizelines) Then
                ' The marker is a 16x13 "..." label aligned bottom-right. Its position is set
                ' later by setCorrectPointsLocation.
                hmspoints.Text = "..."
                hmspoints.Width = 16
                hmspoints.Height = 13
                hmspoints.TextAlign = ContentAlignment.BottomRight
                ' A box without a parent yet places the marker in
                ' MainWindow.FillinContent.PicInfoNotesPane instead.
                If IsNothing(Parent) Then
                    MainWindow.FillinContent.PicInfoNotesPane.Controls.Add(hmspoints)
                    Logger.log(Me).Debug("Message for the Tom")
                Else
                    Parent.Controls.Add(hmspoints)
                End If
            End If 'privintcountlines

        End Sub

        ''' <summary>
        ''' Acts only when the marker already sits in the parent's controls, and needs Parent to be
        ''' set. While the text still overflows, the marker is put one pixel inside the box's
        ''' bottom-right corner; otherwise it is removed. For a box at (10,20) sized 200x45, the
        ''' marker goes to (193,51).
        ''' </summary>
        Sub setCorrectPointsLocation()
            If Parent.Controls.IndexOf(hmspoints) > -1 Then
                If (privintcountlines <> 0 And getLinesLength() > privintcountlines) _
                Or (privintcountlines = 0 And getLinesLength() > privmaxautosizelines) Then
                    hmspoints.Location = New Point((Location.X + Width - hmspoints.Width - 1), (Location.Y + Height - hmspoints.Height - 1))
                    hmspoints.Visible = True
                    hmspoints.BringToFront()
                Else
                    Parent.Controls.Remove(hmspoints)
                End If
            End If
        End Sub

        Sub menushow()
            ' Set before the pickers receive their colours, so the Color handlers only store them
            ' and leave the selection untouched.
            _MenuPreparing = True

            ' Shows the colours last picked in any box, since the presets are shared.
            _MBColorPickerForeColor.PickedColor = _ForeColorPicked
            _MBColorPickerBackground.PickedColor = _BackColorPicked

            Dim intx As Integer = 0

            ' Right alignment: box's right edge minus m.Width. Left alignment: box's left edge
            ' plus pointoffsetform.X.
            If myMenuAlignment = MenuAlignment.Right Then
                intx = Location.X + Width - m.Width
            Else
                intx = Location.X + pointoffsetform.X
            End If
            m.Location = New Point(intx, Location.Y + pointoffsetform.Y)

            ' Needs a Parent. Without one this throws, and afterPredefinedThings swallows the
            ' exception, so no menu appears.
            Parent.Controls.Add(m)
            m.Renderer = New CustomToolStripRenderer()
            m.BringToFront()

            ' Position is computed again after m has been added to the parent and given a new
            ' renderer, so right alignment uses the width m has at that point.
            If myMenuAlignment = MenuAlignment.Right Then
                intx = Location.X + Width - m.Width
            Else
                intx = Location.X + pointoffsetform.X
            End If
            m.Location = New Point(intx, Location.Y + pointoffsetform.Y)
            m.Visible = True
            _MenuPreparing = False
        End Sub

        'Sub to exist
        Private Sub form1_Paint(ByVal sender As [Object], ByVal e As PaintEventArgs)
            'Create pen.
            Dim g As Graphics = e.Graphics
            ' The rectangle uses Location, which is in the parent's coordinates, together with the
            ' box's Size. The pen is disposed once it has drawn.
            Dim redPen As New Pen(Color.Red, 2)
            ' Create rectangle.
            g.DrawRectangle(redPen, New Rectangle(Location, Size))
            redPen.Dispose()
        End Sub
        ''' <summary>
        ''' Focus path: bring to front, add a border, grow to the edit height, keep within the
        ''' grandparent, drop the marker, check links, then colour empty or prompt text. Any
        ''' exception ends the method quietly and skips the remaining steps.
        ''' </summary>
        Private Sub getfocus(ByVal sender As Object, ByVal e As EventArgs)
            If colorSelectorFocused Then
                Return
            End If
            BringToFront()
            Dim intheight As Integer
            Dim intlines As Integer

            Try

                BorderStyle = BorderStyle.FixedSingle
                ' A new border recreates the window. .NET gives the new window the focus back, Mono
                ' does not, and the keys typed next would go nowhere.
                If Not Focused Then BeginInvoke(New MethodInvoker(Sub() Focus()))
                ' Mono keeps the mouse with the box when the new window comes while a click is
                ' handled, as if the button were still held; Windows ends the capture with the click.
                Capture = False
                ' Autosize mode grows to the text when it exceeds the edit lines but not the cap
                ' of 50, and otherwise uses the edit lines or the cap. With 5 edit lines: 8 lines
                ' of text give 8, 3 give 5, and 70 give 50. A fixed-height box always uses the
                ' edit lines.
                intlines = getLinesLength()
                If privintcountlines = 0 Then
                    If privmaxeditlines < intlines And intlines <= privmaxautosizelines Then
                        intheight = intlines
                    ElseIf intlines > privmaxautosizelines Then
                        intheight = privmaxautosizelines
                    Else
                        intheight = privmaxeditlines
                    End If
                Else
                    intheight = privmaxeditlines
                End If
                Height = CInt(intheight * (Font.Height + 0.2) + 5)
                Dim theParent As Control
                Dim parentOfParent As Control

                Try
                    theParent = Parent
                    If Not IsNothing(theParent) Then
                        parentOfParent = theParent.Parent
                        If Not IsNothing(parentOfParent) Then
                            ' Clamped only when the height exceeds the grandparent by more than
                            ' CorrectionValHeight. With a grandparent of 300: height 320 stays
                            ' (296 is not above 300), while height 340 becomes 300 - 24 - 1 = 275.
                            If Height - CorrectionValHeight > parentOfParent.Height Then
                                Height = parentOfParent.Height - CorrectionValHeight - 1
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
                ' The marker is hidden while editing. redefineRTFBox adds it back when the box
                ' closes.
                Parent.Controls.Remove(hmspoints)

                updateLinks()

                ' Empty text, or text beginning with one of the English or German prompt words,
                ' counts as not yet written.
                If Text = "" OrElse Text.StartsWith("Enter ", StringComparison.Ordinal) OrElse Text.StartsWith("Geben ", StringComparison.Ordinal) OrElse Text.StartsWith("Führen ", StringComparison.Ordinal) Then

                    If CBool(AssessmentTool.UserSettings.FixedColorForNotes) Then

                        If Not ColorSelectedbefore Then
                            ' StandardTextBoxColor is read as "R,G,B" with full alpha. With fewer
                            ' than three parts, or a part that is not numeric, the outer Catch
                            ' ends the method.
                            Dim ColorString As String() = AssessmentTool.UserSettings.StandardTextBoxColor.Split(","c)
                            Dim TextColor As Color = Color.FromArgb(255, CInt(ColorString(0)), CInt(ColorString(1)), CInt(ColorString(2)))
                            Me.SelectionColor = TextColor
                            ' Only this instance's picker shows the applied colour. The shared
                            ' preset is left as it was.
                            _MBColorPickerForeColor.PickedColor = Me.SelectionColor

                        End If
                    End If
                End If

            Catch ex As Exception
                Return
            End Try

        End Sub


        ''' <summary>
        ''' Shows the menu, then puts the caret at the end of the text. Unlike getfocus, it colours
        ''' the box only when the text is empty, skips the prompt check and ignores
        ''' ColorSelectedbefore.
        ''' </summary>
        Public Sub afterPredefinedThings(ByVal sender As Object, ByVal e As EventArgs)
            If colorSelectorFocused Then
                Return
            End If
            Try
                ' Requires makemenu to have built the pickers and a Parent to be set. Otherwise
                ' menushow throws and the Catch swallows it.
                menushow()

                Dim fuckedUpString As String = Text
                ' An empty box gets an empty selection: .NET clips the one past the end to it, Mono
                ' fails on it at the colour calls.
                Me.Select(TextLength, If(TextLength = 0, 0, 1))

                'self-explaining -- just to check if setting of color was made
                If Text = "" Then
                    If CBool(AssessmentTool.UserSettings.FixedColorForNotes) Then

                        Dim ColorString As String() = AssessmentTool.UserSettings.StandardTextBoxColor.Split(","c)
                        Dim TextColor As Color = Color.FromArgb(255, CInt(ColorString(0)), CInt(ColorString(1)), CInt(ColorString(2)))
                        SelectionColor = TextColor
                    End If
                End If


            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' The only place the link check is raised, so all link updates go through here.
        ''' </summary>
        Sub updateLinks()
            RaiseEvent checkDocLinks(Me)
        End Sub

        ''' <summary>
        ''' Prüfen der Tastatureingabe auf einen Shortcut zur Vorlagen-Einfügung
        ''' </summary>
        Private Function checkShortcuts(ByVal sender As Object, ByVal e As KeyEventArgs) As Boolean

            ' Digit keys 1 to 9 map to ids 1 to 9, and 0 maps to 10. The list is rebuilt on every
            ' call.
            Dim myShortcuts As New SortedList(Of Keys, Integer)
            myShortcuts.Add(Keys.D1, 1)
            myShortcuts.Add(Keys.D2, 2)
            myShortcuts.Add(Keys.D3, 3)
            myShortcuts.Add(Keys.D4, 4)
            myShortcuts.Add(Keys.D5, 5)
            myShortcuts.Add(Keys.D6, 6)
            myShortcuts.Add(Keys.D7, 7)
            myShortcuts.Add(Keys.D8, 8)
            myShortcuts.Add(Keys.D9, 9)
            myShortcuts.Add(Keys.D0, 10)

            Dim tmpBp As BoilerPlates.BoilerPlate
            Dim strInsert As String

            ' Ctrl+digit inserts the boilerplate whose Id equals the mapped number. True is
            ' returned for every Ctrl+digit, even when nothing matched or the lists are missing,
            ' so the key is always swallowed.
            If e.Control And myShortcuts.Keys.Contains(e.KeyCode) Then
                If Not IsNothing(AssessmentTool) AndAlso _
                   Not IsNothing(AssessmentTool.BoilerPlates) AndAlso _
                   Not IsNothing(AssessmentTool.BoilerPlates.BoilerPlatesList) Then
                    For Each tmpBp In AssessmentTool.BoilerPlates.BoilerPlatesList
                        If tmpBp.Id.Equals(myShortcuts.Item(e.KeyCode)) Then
                            'shortcut schlucken
                            If Not tmpBp.Rtf = "" Then
                                insertText(tmpBp.Rtf, True)
                            Else
                                ' A leading space separates the insertion from the text before it.
                                ' It is dropped when the box is empty or already ends in a space.
                                ' With "abc" and "Hello" the insertion is " Hello"; with "abc " it
                                ' is "Hello".
                                strInsert = " "
                                strInsert = strInsert & tmpBp.Text
                                If String.IsNullOrEmpty(Text) OrElse Text.EndsWith(" ") Then
                                    If strInsert.StartsWith(" ") Then
                                        strInsert = strInsert.Substring(1)
                                    End If
                                End If

                                insertText(strInsert, False)

                                Exit For
                            End If
                        End If
                    Next
                End If

                Return True

            ElseIf e.Alt And e.Shift And myShortcuts.Keys.Contains(e.KeyCode) Then
                Dim tmpDl As Assessment.DocumentList.DocumentListEntry
                If Not IsNothing(AssessmentTool) AndAlso _
                   Not IsNothing(AssessmentTool.Assessment) AndAlso _
                   Not IsNothing(AssessmentTool.Assessment.UserData.DocumentList) AndAlso _
                   Not IsNothing(AssessmentTool.Assessment.UserData.DocumentList.DocumentListEntries) Then
                    For Each tmpDl In AssessmentTool.Assessment.UserData.DocumentList.DocumentListEntries
                        If tmpDl.Id.Equals(myShortcuts.Item(e.KeyCode)) Then
                            strInsert = " "

                            strInsert = strInsert & ">>" & tmpDl.DocId & "<<"
                            If String.IsNullOrEmpty(Text) OrElse Text.EndsWith(" ") Then
                                If strInsert.StartsWith(" ") Then
                                    strInsert = strInsert.Substring(1)
                                End If
                            End If

                            insertText(strInsert, False)

                            Exit For
                        End If
                    Next
                End If

                Return True

            Else
                Return False
            End If

        End Function


        ''' <summary>
        ''' Order matters. Tab leaves at once. A pending picker colour is applied before the first
        ''' character of an empty box. Shortcuts then return early, before paste, style toggles and
        ''' colour keys are tried.
        ''' </summary>
        Private Sub hmstextbox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode = System.Windows.Forms.Keys.Tab Then
                RaiseEvent tabPressedEvent(sender, e)
                e.Handled = True
                Logger.log(Me).Debug("Tab was pressed")
                Return
            ElseIf MainWindow.ColorChangedBeforeWriting And Text = "" Then
                ' The flag is cleared here, so the picked colour is applied to the caret only
                ' once, on the first key into an empty box.
                MainWindow.ColorChangedBeforeWriting = False
                Me.SelectionColor = Constants.TorrelioTextBoxConstants.COLOR_AFTER_CHANGE
            End If

            If checkShortcuts(sender, e) Then
                e.Handled = True
                Logger.log(Me).Debug("Shortcut found")
                Return
            ElseIf e.Control And e.KeyCode = Keys.C Then
                Dim boolRtfCopy As Boolean = False
                Dim iData As IDataObject = Clipboard.GetDataObject()
                If iData.GetDataPresent(DataFormats.Rtf) Then
                    Dim Key_Rtf As String = iData.GetData(DataFormats.Rtf).ToString
                End If
                Dim boolTextCopy As Boolean = False
            End If


            ' And binds tighter than Or, so this reads as (Ctrl and V) or (Shift and Insert).
            If e.Control And e.KeyCode = Keys.V Or (e.Shift And e.KeyCode = Keys.Insert) Then
                ' With no text on the clipboard the key is not marked handled and goes on to the
                ' control.
                If Clipboard.GetText.Length > 0 Then
                    Dim iData As IDataObject = Clipboard.GetDataObject()


                    Dim UserFieldFarbe As Color = ColorTranslator.FromHtml(AssessmentTool.ToolSettings.DesignSettings.StandardUserFieldsTextColor)


                    Dim textboxControl As New RichTextBox
                    textboxControl.Font = Font
                    textboxControl.ForeColor = ForeColor
                    textboxControl.BackColor = Me.BackColor

                    ' Unprotecting the current selection lets the pasted content replace it.
                    SelectionProtected = False

                    If iData.GetDataPresent(DataFormats.Rtf) Then
                        Dim rtfText As String = iData.GetData(DataFormats.Rtf).ToString
                        ' Protection control words are stripped so pasted text does not arrive
                        ' protected in this box.
                        rtfText = rtfText.Replace("\protect", "")
                        insertText(rtfText, True)
                    ElseIf iData.GetDataPresent(DataFormats.Text) Then
                        Dim textstring As String = iData.GetData(DataFormats.Text).ToString
                        insertText(textstring, False)
                    End If

                    SelectionProtected = False
                    ' Marked handled because insertText has already inserted the content;
                    ' otherwise the control would paste a second copy.
                    e.Handled = True

                End If
            End If

            If e.Control Then

                Select Case e.KeyCode
                    Case Keys.B
                        fett(sender, e)
                    Case Keys.I
                        italic(sender, e)
                    Case Keys.U
                        underline(sender, e)
                    Case Keys.Space
                        resetFormatting(sender, e)
                        ' Suppressed so the space is not typed into the text that was just reset.
                        e.SuppressKeyPress = True
                End Select
                If e.Shift Then
                    Select Case e.KeyCode
                        Case Keys.F
                            fett(sender, e)
                        Case Keys.K
                            italic(sender, e)
                    End Select
                End If

            End If
            If e.Shift And e.Alt Then
                Select Case e.KeyCode
                    Case Keys.N
                        SelectionColor = Constants.TorrelioTextBoxConstants.STD_USERFIELD_COLOR
                    Case Keys.S
                        SelectionColor = Constants.TorrelioTextBoxConstants.FORE_COLOR_SEAGREEN
                    Case Keys.W
                        SelectionColor = Constants.TorrelioTextBoxConstants.FORE_COLOR_ORANGE
                    Case Keys.I
                        SelectionColor = Constants.TorrelioTextBoxConstants.FORE_COLOR_DARKRED
                End Select
                e.SuppressKeyPress = True
            End If

        End Sub

        Private Sub hmstextbox_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragDrop

            ' Handlers receive Nothing as event data both before and after the drop.
            RaiseEvent beforeDragDrop(sender, Nothing) 'Data/event Handover for Saved Textblocks

            'Nothing because it is not needed in this case

            Dim boolRtfCopy As Boolean = False

            Logger.log(Me).Debug("DragDrop")
            If DragDropEffects.Move = e.Effect Then
                Logger.log(Me).Debug("move detected")
            End If
            If DragDropEffects.Copy = e.Effect Then
                Logger.log(Me).Debug("Copy detected")
            End If
            If DragDropEffects.Link = e.Effect Then
                Logger.log(Me).Debug("link detected")
            End If
            If e.Data.GetDataPresent(DataFormats.Text) Then
                Logger.log(Me).Debug("Dataformat Text detected")
            End If
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Logger.log(Me).Debug("dataformat file drop detected")
            End If

            ' Everything from here to the Debug call only writes the drop's properties to the log.
            Dim sb As New StringBuilder
            sb.AppendFormat("{0} = {1}", "Data", e.Data)
            sb.AppendLine()
            sb.AppendFormat("{0} = {1}", "KeyState", e.KeyState)
            sb.AppendLine()
            sb.AppendFormat("{0} = {1}", "X", e.X)
            sb.AppendLine()
            sb.AppendFormat("{0} = {1}", "Y", e.Y)
            sb.AppendLine()
            sb.AppendFormat("{0} = {1}", "AllowedEffect", e.AllowedEffect)
            sb.AppendLine()
            sb.AppendFormat("{0} = {1}", "Effect", e.Effect)
            sb.AppendLine()
            Logger.log(Me).Debug(sb.ToString() + " - DragDrop Event")
            Dim insert As String

            ' The drop must carry a text format. GetData then returns the text, which may itself
            ' be RTF source.
            insert = e.Data.GetData(DataFormats.Text).ToString

            ' Same leading-space rule as for the shortcut insertions.
            If String.IsNullOrEmpty(Text) OrElse Text.EndsWith(" ") Then
                If insert.StartsWith(" ") Then
                    insert = insert.Substring(1)
                End If
            End If
            ' An empty box that has not had the focus gets the empty selection the focus gives it
            ' (afterPredefinedThings); Mono fails on the colour calls of insertText otherwise.
            If TextLength = 0 Then Me.Select(0, 0)
            ' Dropped text beginning with the RTF header is inserted as RTF; anything else is
            ' inserted as plain text.
            If insert.StartsWith("{\rtf") Then
                insertText(insert, True)
            Else
                insertText(insert, False)
            End If

            RaiseEvent afterDragDrop(sender, Nothing) 'Data/event Handover for Saved Textblocks

        End Sub

        ''' <summary>
        ''' Builds the content in a scratch RichTextBox. It gives every character the box's font
        ''' family and size while keeping that character's style, turns lines with a leading tab
        ''' pair into bullets, then writes the result over the box's current selection.
        ''' </summary>
        Public Sub insertText(ByVal text As String, ByVal isRTF As Boolean)
            Dim startInsert As Integer
            Dim userfieldColor As Color = ColorTranslator.FromHtml(AssessmentTool.ToolSettings.DesignSettings.StandardUserFieldsTextColor)
            Dim textboxControl As New RichTextBox
            textboxControl.Font = Font
            ' Plain text takes the colours at the caret, so it matches the text around it. RTF
            ' input keeps its own colours.
            textboxControl.ForeColor = SelectionColor
            textboxControl.BackColor = SelectionBackColor

            If isRTF Then
                textboxControl.Rtf = text
            Else
                textboxControl.SelectedText = text
            End If

            textboxControl.SelectAll()
            ' Goes up to SelectionLength inclusive; the last pass selects past the end. New
            ' Font(Me.Font, style) keeps the box's family and size with the character's style. A
            ' character without a SelectionFont gets the box's own style.
            For rtbLoop As Integer = 0 To textboxControl.SelectionLength
                textboxControl.Select(0 + rtbLoop, 1)
                If Not IsNothing(textboxControl.SelectionFont) Then
                    textboxControl.SelectionFont = New Font(Me.Font, textboxControl.SelectionFont.Style)
                Else
                    textboxControl.SelectionFont = New Font(Me.Font, Me.Font.Style)
                End If
                Dim newColor As Color = Color.FromArgb(textboxControl.SelectionColor.A, textboxControl.SelectionColor.R, textboxControl.SelectionColor.G, textboxControl.SelectionColor.B)

                newColor = Color.FromArgb(textboxControl.SelectionBackColor.A, textboxControl.SelectionBackColor.R, textboxControl.SelectionBackColor.G, textboxControl.SelectionBackColor.B)
            Next


            startInsert = 0
            Dim textLocationPosition As Integer
            ' IndexOf searches from just after the previous line, so repeated identical lines map
            ' to successive positions in the text.
            For intLineNumber As Integer = 0 To textboxControl.Lines.Length - 1
                Dim line As String = textboxControl.Lines(intLineNumber)


                textLocationPosition = textboxControl.Text.IndexOf(line, startInsert)
                startInsert = textLocationPosition + line.Length
                Dim boolBulletpoint As Boolean = False
                textboxControl.Select(textLocationPosition, line.Length)
                Dim selectedText As String = textboxControl.SelectedText
                ' Indent is cleared for every line, so inserted paragraphs start flush left.
                textboxControl.SelectionIndent = 0
                ' A line whose second character is a tab loses its first two characters, and its
                ' first remaining character is made a bullet. "\t\tItem" becomes a bulleted
                ' "Item". startInsert moves back by the two removed characters.
                If selectedText.IndexOf(ChrW(9)) > -1 Then
                    Dim boolTabStopAtStartFound As Boolean = False
                    If selectedText.Length > 1 Then
                        Dim charToCheck As Char = selectedText.Chars(1)
                        Select Case charToCheck
                            Case ChrW(9)
                                textboxControl.Select(textLocationPosition, 2)
                                textboxControl.SelectedText = ""
                                startInsert = startInsert - 2
                                ' When the bulleted line was the last one, a line break is
                                ' appended after it.
                                If textboxControl.TextLength = startInsert Then
                                    textboxControl.Select(startInsert, 1)
                                    textboxControl.SelectedText = Environment.NewLine
                                End If
                                textboxControl.Select(textLocationPosition, 1)
                                textboxControl.SelectionBullet = True
                        End Select
                    End If
                End If
            Next

            textboxControl.SelectAll()
            ' SelectedRtf replaces the box's current selection, or inserts at the caret when
            ' nothing is selected.
            SelectedRtf = textboxControl.SelectedRtf
            ' The caret position is read before updateLinks raises checkDocLinks and set again
            ' afterwards with nothing selected, so whatever the handlers select is undone.
            Dim myPos As Integer = SelectionStart
            updateLinks()
            Me.Select(myPos, 0)
        End Sub

        Private Sub hmstextbox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
            ' Setting Handled in KeyDown does not stop the tab character, so it is swallowed here
            ' too. Chr(Keys.Tab) is character 9.
            If CStr(e.KeyChar) = Chr(Keys.Tab) Then
                e.Handled = True
                Logger.log(Me).Debug("Tab was pressed")
            End If
        End Sub

#Region "Anzeige,Aufbau und Archivierung"

        ''' <summary>
        ''' Skipped while the mouse is over the menu or a picker, so leaving the box for the menu
        ''' does not close it.
        ''' </summary>
        Private Sub hmshidemenu(ByVal sender As Object, ByVal e As EventArgs)
            If colorSelectorFocused Then
                Return
            End If
            redefineRTFBox()
        End Sub

        ''' <summary>
        ''' Closes the box again: removes m, restores the closed height, shows the "..." marker when
        ''' the text overflows, and rechecks links. Any failure is only logged.
        ''' </summary>
        Sub redefineRTFBox()
            Try
                Parent.Controls.Remove(m) ' close menu in any case

                If privintcountlines = 0 Then
                    hmsautosize()
                Else
                    Dim intheight As Integer = privintcountlines
                    Height = CInt(intheight * (Font.Height + 0.2) + 5)
                End If

                If (privintcountlines <> 0 And getLinesLength() > privintcountlines) Or (privintcountlines = 0 And getLinesLength() > privmaxautosizelines) Then
                    hmspoints.Text = "..."
                    hmspoints.Width = 16
                    hmspoints.Height = 13
                    hmspoints.TextAlign = ContentAlignment.BottomRight
                    ' Added before setCorrectPointsLocation is called, because that method only
                    ' places a marker that is already among the parent's controls.
                    Parent.Controls.Add(hmspoints)
                    setCorrectPointsLocation()
                End If
                updateLinks()

            Catch ex As Exception
                Logger.log(Me).Debug("BLUB")
            End Try
        End Sub
#End Region

#Region "Formatierung"

        Private Sub bullet(ByVal sender As Object, ByVal e As EventArgs)
            SelectionBullet = Not SelectionBullet
        End Sub
        ''' <summary>
        ''' Name must contain a ";". The field key is built from the part after it, then ";", then
        ''' the part before it, so "12;Notes.P001" becomes "Notes.P001;12". A Name without ";"
        ''' throws at splittedFieldname(1).
        ''' </summary>
        Private Sub CreateOldTextDropdown(ByVal sender As Object, ByVal e As EventArgs)
            Dim shortenedFieldname As String = Name
            Dim splittedFieldname As String() = shortenedFieldname.Split(CChar(";"))
            Dim fieldnameWithoutFollowingNumber As String = splittedFieldname(1)
            Dim shortendedFieldnameCutOffNumber As String = ";"
            shortendedFieldnameCutOffNumber += Name.Split(CChar(";"))(0)
            Dim fieldname As String = fieldnameWithoutFollowingNumber + shortendedFieldnameCutOffNumber

            Dim previousText As New RichTextBox
            Dim currentText As New RichTextBox

            Dim textfield As String = Name

            ' Disposes index 0 as many times as there were items. Disposing a ToolStripItem
            ' removes it from its owner's collection, so the next item moves to index 0.
            For i As Integer = 0 To copyOldTextDropDown.Items.Count - 1
                copyOldTextDropDown.Items.Item(0).Dispose()
            Next
            copyOldTextDropDown.Items.Clear()
            oldTextDropDownButtonWithTextDictionary.Clear()
            For Each MyAssessedProcessActivity As KeyValuePair(Of Integer, String) In AssessmentTool.AllProcessesToAssess
                ' Skips .GQ processes and processes not yet assessed. And does not short-circuit,
                ' so the "assessed" value is read for every process.
                If Not MyAssessedProcessActivity.Value.Contains(".GQ") And CBool(AssessmentTool.GetProcessUserValue("assessed", MyAssessedProcessActivity.Value)) Then ' und Prozess bereits bewertet wurde

                    Dim actUserValue As Assessment.UserInput.AssessedProcessEntry = DirectCast(AssessmentTool.Assessment.UserData.UserDataListProcesses.Item(MyAssessedProcessActivity.Value), Assessment.UserInput.AssessedProcessEntry)

                    ' Finds ".P" followed by three digits and an optional lowercase letter,
                    ' preferring the form with the letter. The field's process part is swapped for
                    ' the current process's, so "Notes.P001;12" with process "X.P014b" becomes
                    ' "Notes.P014b;12". fieldname keeps the replaced value for the next process.
                    Dim pmatch1 As Match = Regex.Match(fieldname, "\.P\d\d\d[a-z]|\.P\d\d\d")
                    Dim pmatch2 As Match = Regex.Match(MyAssessedProcessActivity.Value, "\.P\d\d\d[a-z]|\.P\d\d\d")
                    If pmatch1.Success And pmatch2.Success Then
                        fieldname = fieldname.Replace(pmatch1.Value, pmatch2.Value)
                    End If

                    Dim fieldContentHash As Assessment.UserInput.UserValue = DirectCast(actUserValue.ProcessUserValues.Item(fieldname), Assessment.UserInput.UserValue)

                    If (fieldContentHash IsNot Nothing) Then
                        previousText.Rtf = Rtf
                        currentText.Rtf = fieldContentHash.TextValue
                        ' Empty texts and the "enter notes here" prompt get no button.
                        If currentText.Text <> "" And currentText.Text <> My.Resources.guiEnterNotesHere Then
                            Dim button As New ToolStripButton

                            Dim lastChangedDate As String = AssessmentTool.GetProcessUserValue("LastChangedDate", MyAssessedProcessActivity.Value)
                            button.Text = currentText.Text

                            Dim foundOldTexts As New List(Of String)
                            For Each oldTextRtf As Tuple(Of String, String) In oldTextDropDownButtonWithTextDictionary.Values
                                foundOldTexts.Add(oldTextRtf.Item2)
                            Next

                            ' Identical RTF gets only one button, the one from the first process
                            ' that has it, along with that process's date.
                            If Not foundOldTexts.Contains(currentText.Rtf) Then
                                'it is not guaranteed that the found date is from the same activity!
                                'could have been from another section and therefore the fieldname would not be the same
                                AddHandler button.Click, AddressOf Me.InsertOldText
                                oldTextDropDownButtonWithTextDictionary.Add(button, New Tuple(Of String, String)(lastChangedDate, currentText.Rtf))
                            End If
                        End If
                    End If
                End If
            Next

            Dim foundOldTextButtonsWithoutTimestamps As New List(Of ToolStripButton)
            For Each entry In oldTextDropDownButtonWithTextDictionary
                ' Entries without a timestamp get a fixed one in the loop below, so that
                ' Date.Parse in the sort does not fail on an empty string.
                If entry.Value.Item1 = "" Then
                    foundOldTextButtonsWithoutTimestamps.Add(entry.Key)
                End If
            Next

            For Each foundButtonWithoutTimestamp In foundOldTextButtonsWithoutTimestamps
                oldTextDropDownButtonWithTextDictionary(foundButtonWithoutTimestamp) = New Tuple(Of String, String)("01.01.2000 00:00:00", _
                                                                                                                     oldTextDropDownButtonWithTextDictionary(foundButtonWithoutTimestamp).Item2)

            Next

            'Order by LastChangedDate
            Dim tenFoundButtonsOrdered As List(Of ToolStripButton) = (From entry In oldTextDropDownButtonWithTextDictionary Order By Date.Parse(entry.Value.Item1) Descending Select entry.Key).ToList
            For Each oldTextDropDownButton In tenFoundButtonsOrdered
                ' Labels longer than 40 characters are cut to 40 plus "...", and the full text
                ' moves to the tooltip. A 55-character text shows its first 40 characters.
                If oldTextDropDownButton.Text.Length > 40 Then
                    oldTextDropDownButton.ToolTipText = oldTextDropDownButton.Text
                    oldTextDropDownButton.Text = oldTextDropDownButton.Text.Substring(0, 40)
                    oldTextDropDownButton.Text += "..."
                Else
                    oldTextDropDownButton.AutoToolTip = False
                End If
                copyOldTextDropDown.Items.Add(oldTextDropDownButton)
            Next

            ' With nothing found, a single disabled entry shows the "no entries" text instead of
            ' an empty dropdown.
            If copyOldTextDropDown.Items.Count = 0 Then
                Dim entry As New ToolStripButton
                entry.Text = My.Resources.copyOldTextNoEntries
                entry.AutoToolTip = False
                entry.Enabled = False
                copyOldTextDropDown.Items.Add(entry)
            End If
            copyOldTextDropDownButton.DropDown = copyOldTextDropDown

            previousText.Dispose()
            currentText.Dispose()
        End Sub

        Private Sub InsertOldText(ByVal sender As Object, ByVal e As EventArgs)
            Dim senderToolStripButton As ToolStripButton = CType(sender, ToolStripButton)
            ' Inserts the stored RTF of the clicked button at the caret, replacing any selection.
            insertText(oldTextDropDownButtonWithTextDictionary(senderToolStripButton).Item2, True)
        End Sub

        Private Sub numbered(ByVal sender As Object, ByVal e As EventArgs)
            'To much work
        End Sub
        ''' <summary>
        ''' Toggles: if every character already has the style it is removed from the whole
        ''' selection, otherwise it is added to the whole selection. A half-bold selection therefore
        ''' becomes fully bold.
        ''' </summary>
        Private Sub fett(ByVal sender As Object, ByVal e As EventArgs)
            If selectionHasStyle(FontStyle.Bold) Then
                formatSelectedText(FontStyle.Bold, False)
            Else
                formatSelectedText(FontStyle.Bold, True)
            End If
        End Sub

        Private Sub italic(ByVal sender As Object, ByVal e As EventArgs)
            If selectionHasStyle(FontStyle.Italic) Then
                formatSelectedText(FontStyle.Italic, False)
            Else
                formatSelectedText(FontStyle.Italic, True)
            End If
        End Sub

        Private Sub underline(ByVal sender As Object, ByVal e As EventArgs)
            If selectionHasStyle(FontStyle.Underline) Then
                formatSelectedText(FontStyle.Underline, False)
            Else
                formatSelectedText(FontStyle.Underline, True)
            End If
        End Sub

        ''' <summary>
        ''' Whether every character of the selection has the style. Mono gives no SelectionFont for a
        ''' selection over runs of different style, where Windows gives the styles that they share.
        ''' </summary>
        Private Function selectionHasStyle(ByVal style As FontStyle) As Boolean
            Dim selFont As Font = Nothing
            Try
                selFont = SelectionFont
            Catch ex As NullReferenceException
                ' Mono's getter throws with the caret after the last line break.
            End Try
            ' Fast path, used when the box reports one font for the whole selection.
            If selFont IsNot Nothing Then Return (selFont.Style And style) = style
            ' Fallback checks each selected character in the shared scratch box, whose content is
            ' overwritten here. With an empty selection and no font the loop does not run and the
            ' result is True.
            Dim temphmsrtf As RichTextBox = GuiParsing.GlobalControlsHolder.TemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperation
            temphmsrtf.Rtf = Rtf
            For i As Integer = SelectionStart To SelectionStart + SelectionLength - 1
                temphmsrtf.Select(i, 1)
                If temphmsrtf.SelectionFont Is Nothing OrElse (temphmsrtf.SelectionFont.Style And style) <> style Then Return False
            Next
            Return True
        End Function

        Private Sub resetFormatting(ByVal sender As Object, ByVal e As EventArgs)
            ' A scratch hmstextbox holds the selected plain text in the box's family and size, in
            ' the scratch box's default style and the standard user-field colour. Its RTF replaces
            ' the selection, and the same range is selected again afterwards.
            Dim resetFont As New hmstextbox, hmspos As Integer, hmslen As Integer
            hmspos = SelectionStart
            hmslen = SelectionLength
            SelectionProtected = False
            resetFont.Text = SelectedText
            resetFont.Font = New Font(Font.FontFamily, Font.Size, resetFont.Font.Style)
            resetFont.ForeColor = Constants.TorrelioTextBoxConstants.STD_USERFIELD_COLOR
            insertText(resetFont.Rtf, True)
            Me.Select(hmspos, hmslen)
            resetFont.Dispose()
        End Sub

        Private Sub formatSelectedText(ByVal baseFontStyle As FontStyle, ByVal selectIt As Boolean)
            Dim mysplitpos As Integer, mysplitlen As Integer
            Try
                mysplitpos = SelectionStart
                mysplitlen = SelectionLength
                ' With nothing selected, only the typing font at the caret changes. Without a
                ' SelectionFont this throws and is logged by the Catch.
                If mysplitlen = 0 Then

                    If selectIt Then
                        SelectionFont = New Font(SelectionFont, SelectionFont.Style Or baseFontStyle)
                        Return

                    End If
                    SelectionFont = New Font(SelectionFont, SelectionFont.Style And Not baseFontStyle)
                    Return

                End If
                ' Works on a copy of the whole RTF in the shared scratch box and writes it back at
                ' the end, overwriting that box's previous content.
                Dim temphmsrtf As RichTextBox = GuiParsing.GlobalControlsHolder.TemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperation
                temphmsrtf.Rtf = Rtf
                temphmsrtf.Select(mysplitpos, mysplitlen)
                ' Each run of neighbouring characters in one font gets the style change at once: Mono
                ' writes one RTF run per character changed alone, and misreads a row of such runs.
                Dim runStart As Integer = mysplitpos
                Dim runFont As Font = Nothing
                ' Runs one step past the selection. That last step has no font, which ends the
                ' final run. With fonts R,R,B,B,R over five characters the runs are [0,2), [2,4)
                ' and [4,5), each restyled from its own font.
                For i As Integer = mysplitpos To mysplitpos + mysplitlen
                    Dim charFont As Font = Nothing
                    If i < mysplitpos + mysplitlen Then
                        temphmsrtf.Select(i, 1)
                        charFont = temphmsrtf.SelectionFont
                    End If
                    If runFont IsNot Nothing AndAlso Not runFont.Equals(charFont) Then
                        temphmsrtf.Select(runStart, i - runStart)
                        If selectIt Then
                            temphmsrtf.SelectionFont = New Font(runFont, runFont.Style Or baseFontStyle)
                        Else
                            temphmsrtf.SelectionFont = New Font(runFont, runFont.Style And Not baseFontStyle)
                        End If
                        runStart = i
                    End If
                    runFont = charFont
                Next
                ' Replacing the whole Rtf loses the selection, so it is set again to the original
                ' range.
                Rtf = temphmsrtf.Rtf
                Me.Select(mysplitpos, mysplitlen)

            Catch ex As Exception
                Logger.log(Me).Debug("Unknown error by formatting the text in a textbox")
            End Try
        End Sub

        ''' <summary>
        ''' Sub for showing and managing the add of colors in RTF-Box
        ''' </summary>
        Private Sub highlight(ByVal sender As Object, ByVal e As EventArgs)
            ' Set first so the focus changes caused by the modal dialog do not resize the box or
            ' close the menu. It is cleared on both the cancel and the apply path.
            colorSelectorFocused = True
            Dim hmscolor As Color
            Dim frm1 As New frm_colorselect
            frm1.grp_fore.Visible = False
            frm1.grp_high.Visible = True
            frm1.ShowDialog()

            If frm1.DialogResult = DialogResult.Cancel Then
                colorSelectorFocused = False
                Return
            End If
            ' Radio buttons are checked in order and the last checked one wins. With none checked,
            ' the empty Color is applied.
            hmscolor = New Color
            If frm1.RadioButton11.Checked Then
                hmscolor = Constants.TorrelioTextBoxConstants.HIGHLIGHT_COLOR_RED
            End If
            If frm1.RadioButton8.Checked Then
                hmscolor = Constants.TorrelioTextBoxConstants.HIGHLIGHT_COLOR_WHITE
            End If
            If frm1.RadioButton12.Checked Then
                hmscolor = Constants.TorrelioTextBoxConstants.HIGHLIGHT_COLOR_YELLOW
            End If
            If frm1.RadioButton13.Checked Then
                hmscolor = Constants.TorrelioTextBoxConstants.HIGHLIGHT_COLOR_GREEN
            End If
            If frm1.RadioButton14.Checked Then
                hmscolor = Constants.TorrelioTextBoxConstants.HIGHLIGHT_COLOR_CYAN
            End If

            Try
                SelectionBackColor = hmscolor
            Catch ex As Exception
            End Try

            colorSelectorFocused = False
        End Sub


        Sub menuhide()
            Try
                ' Removing m fails when there is no Parent, and that failure is ignored.
                Parent.Controls.Remove(m)
            Catch ex As Exception
            End Try

        End Sub

        Private Sub hmstextbox_LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs) Handles Me.LinkClicked
            Dim link As String = e.LinkText

            ' A ">>id<<" reference is resolved through the document list by a case-insensitive
            ' DocId match. ">>D7<<" gives Substring(2, 2) = "D7", which is compared as "d7".
            ' Without a match the reference text itself is started and fails.
            If link.StartsWith(">>") And link.EndsWith("<<") Then
                Dim uniqueID As String = link.Substring(">>".Length, _
                                                        link.Length - ">>".Length - "<<".Length).ToLower

                For Each listEntry As Assessment.DocumentList.DocumentListEntry In AssessmentTool.Assessment.UserData.DocumentList.DocumentListEntries
                    If listEntry.DocId.ToLower = uniqueID Then
                        link = listEntry.Link
                        Exit For
                    End If
                Next
            End If


            ' Encoded spaces are turned back into real spaces before the link is started.
            If link.IndexOf("%20") > -1 Then
                link = link.Replace("%20", " ")
            End If

            Try
                ' The wait cursor is set before starting the link, and Finally restores it on
                ' success and failure alike.
                MainWindowModule.SetMouseWaiting()
                Process.Start(link)
            Catch ex As Exception
                Logger.log(Me).Debug("Could not start link in hmstextbox")
                MessageBoxes.showErrorMessageBox(My.Resources.errorNoLink)
            Finally
                MainWindowModule.SetMouseNormal()
            End Try
        End Sub

        Private Sub hmstextbox_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        End Sub

#End Region

    End Class
#End Region

End Namespace
