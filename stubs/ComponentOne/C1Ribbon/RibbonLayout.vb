' Stand-in for the ComponentOne ribbon (C1.Win.C1Ribbon), written from this program's own calls:
' the plain measuring, drawing, clicking and menu building that the ribbon and status bar share.
Imports System.Drawing.Imaging

Namespace C1.Win.C1Ribbon

    ''' <summary>The colours a visual style paints with.</summary>
    Friend Class RibbonPalette
        Friend Back As Color
        Friend Header As Color
        Friend Border As Color
        Friend Text As Color = Color.Black
        Friend HeaderText As Color = Color.Black
        Friend Hot As Color = Color.FromArgb(255, 232, 166)
        Friend Pressed As Color = Color.FromArgb(255, 200, 110)

        ''' <summary>Colours for a style name; Custom and any other name follow the given colour.</summary>
        Friend Shared Function ForStyle(styleName As String, customBack As Color) As RibbonPalette
            Dim p As New RibbonPalette()
            ' Each visual style here is reduced to three flat colours (back, header, border) plus
            ' fixed hot and pressed colours, used in plain fills and one-pixel outlines; the real
            ' C1Ribbon paints its Office and Windows 7 styles with its own gradient and theme
            ' rendering, so only the rough colour of each style carries over.
            Select Case styleName
                Case "Office2007Blue"
                    p.SetColors(Color.FromArgb(219, 231, 245), Color.FromArgb(191, 219, 255), Color.FromArgb(141, 178, 227))
                Case "Office2007Silver"
                    p.SetColors(Color.FromArgb(235, 238, 242), Color.FromArgb(208, 212, 221), Color.FromArgb(165, 172, 181))
                Case "Office2007Black"
                    p.SetColors(Color.FromArgb(228, 228, 228), Color.FromArgb(83, 83, 83), Color.FromArgb(120, 120, 120))
                    p.HeaderText = Color.White
                Case "Office2010Blue"
                    p.SetColors(Color.FromArgb(223, 233, 245), Color.FromArgb(207, 221, 238), Color.FromArgb(160, 185, 215))
                Case "Office2010Silver"
                    p.SetColors(Color.FromArgb(246, 247, 248), Color.FromArgb(233, 236, 238), Color.FromArgb(190, 195, 203))
                Case "Office2010Black"
                    p.SetColors(Color.FromArgb(213, 213, 213), Color.FromArgb(68, 68, 68), Color.FromArgb(110, 110, 110))
                    p.HeaderText = Color.White
                Case "Windows7"
                    p.SetColors(Color.FromArgb(245, 246, 247), Color.FromArgb(220, 231, 245), Color.FromArgb(182, 186, 191))
                Case Else
                    Dim back As Color = If(customBack.A < 255, SystemColors.Control, customBack)
                    p.SetColors(back, ControlPaint.Light(back), ControlPaint.Dark(back))
                    p.Text = SystemColors.ControlText
                    p.HeaderText = SystemColors.ControlText
            End Select
            Return p
        End Function

        ''' <summary>The palette of the ribbon form a control sits on (Custom off a ribbon form).</summary>
        Friend Shared Function ForControl(ctl As Control) As RibbonPalette
            Dim form As C1RibbonForm = TryCast(ctl.FindForm(), C1RibbonForm)
            Return ForStyle(If(form Is Nothing, "Custom", form.VisualStyle.ToString()), ctl.BackColor)
        End Function

        Private Sub SetColors(back As Color, header As Color, border As Color)
            Me.Back = back
            Me.Header = header
            Me.Border = border
        End Sub
    End Class

    ''' <summary>Where one item was laid out.</summary>
    Friend Class ItemSlot
        Friend Item As RibbonItem
        Friend Bounds As Rectangle
        Friend Large As Boolean
    End Class

    ''' <summary>
    ''' The laid-out items of one control (ribbon or status bar): paints them, tracks the mouse
    ''' over them, clicks them and places the real controls (combo boxes, hosted controls).
    ''' </summary>
    Friend Class RibbonItemArea
        Private ReadOnly _host As Control
        Private ReadOnly _hosted As New List(Of Control)
        Private ReadOnly _tip As New ToolTip()
        Private _hot As RibbonItem
        Private _down As RibbonItem
        Friend ReadOnly Slots As New List(Of ItemSlot)

        Friend Sub New(host As Control)
            _host = host
            AddHandler host.Disposed, Sub(s, e) _tip.Dispose()
        End Sub

        Friend Sub Clear()
            Slots.Clear()
        End Sub

        ''' <summary>Adds an item; a tool bar's own items follow it in a row inside its bounds.</summary>
        Friend Sub Add(item As RibbonItem, bounds As Rectangle, large As Boolean)
            Slots.Add(New ItemSlot With {.Item = item, .Bounds = bounds, .Large = large})
            If TypeOf item Is RibbonToolBar Then
                AddRow(DirectCast(item, RibbonToolBar).Items, bounds.X + 1, bounds.Y, bounds.Height, False)
            End If
        End Sub

        ''' <summary>Lays the visible items in a row starting at x, or ending at x when rightAligned.</summary>
        Friend Sub AddRow(items As IEnumerable(Of RibbonItem), x As Integer, y As Integer, rowH As Integer, rightAligned As Boolean)
            Dim shown As List(Of RibbonItem) = items.Where(Function(i) i.Visible).ToList()
            Dim sizes As List(Of Size) = shown.Select(Function(i) RibbonLayout.Measure(i, _host.Font, rowH, rowH)).ToList()
            If rightAligned Then x -= sizes.Sum(Function(s) s.Width + 2)
            For k As Integer = 0 To shown.Count - 1
                Add(shown(k), New Rectangle(x, y, sizes(k).Width, rowH), False)
                x += sizes(k).Width + 2
            Next
        End Sub

        Friend Function HitTest(pt As Point) As ItemSlot
            For i As Integer = Slots.Count - 1 To 0 Step -1
                If Slots(i).Bounds.Contains(pt) AndAlso Not TypeOf Slots(i).Item Is RibbonToolBar Then Return Slots(i)
            Next
            Return Nothing
        End Function

        Friend Sub Paint(g As Graphics, pal As RibbonPalette, headerBottom As Integer)
            For Each s As ItemSlot In Slots
                Dim fore As Color = If(s.Bounds.Bottom <= headerBottom, pal.HeaderText, pal.Text)
                RibbonLayout.DrawItem(g, s, _host.Font, pal, fore, s.Item Is _hot, s.Item Is _down)
            Next
        End Sub

        Friend Sub MouseMove(pt As Point)
            Dim s As ItemSlot = HitTest(pt)
            SetHot(If(s Is Nothing, Nothing, s.Item))
        End Sub

        Friend Sub MouseLeave()
            SetHot(Nothing)
        End Sub

        Private Sub SetHot(item As RibbonItem)
            If item Is _hot Then Return
            Dim old As RibbonItem = _hot
            _hot = item
            If old IsNot Nothing Then old.OnMouseLeaveItem()
            If item IsNot Nothing Then item.OnMouseEnterItem()
            Dim tip As String = Nothing
            If item IsNot Nothing Then
                tip = item.ToolTip
                If tip = "" AndAlso TypeOf item Is RibbonButton Then tip = DirectCast(item, RibbonButton).Description
            End If
            _tip.SetToolTip(_host, If(String.IsNullOrEmpty(tip), Nothing, tip))
            _host.Invalidate()
        End Sub

        Friend Sub MouseDown(pt As Point)
            Dim s As ItemSlot = HitTest(pt)
            If s IsNot Nothing AndAlso RibbonLayout.IsClickable(s.Item) AndAlso s.Item.IsEnabledInTree() Then
                _down = s.Item
                _host.Invalidate()
            End If
        End Sub

        Friend Sub MouseUp(pt As Point)
            Dim down As RibbonItem = _down
            _down = Nothing
            If down Is Nothing Then Return
            _host.Invalidate()
            Dim s As ItemSlot = HitTest(pt)
            If s Is Nothing OrElse s.Item IsNot down Then Return
            If TypeOf down Is RibbonMenu Then
                RibbonLayout.ShowMenu(DirectCast(down, RibbonMenu), _host, New Point(s.Bounds.Left, s.Bounds.Bottom))
            ElseIf TypeOf down Is RibbonButton Then
                DirectCast(down, RibbonButton).PerformUserClick()
            ElseIf TypeOf down Is RibbonListItem Then
                DirectCast(down, RibbonListItem).OnClick()
            End If
        End Sub

        ''' <summary>Puts the real controls of the laid-out items in place and hides the others.</summary>
        Friend Sub PlaceHosted()
            Dim shown As New HashSet(Of Control)
            For Each s As ItemSlot In Slots
                Dim ctl As Control = Nothing
                Dim r As Rectangle = s.Bounds
                If TypeOf s.Item Is RibbonControlHost Then
                    ctl = DirectCast(s.Item, RibbonControlHost).HostedControl
                ElseIf TypeOf s.Item Is RibbonComboBox Then
                    Dim combo As RibbonComboBox = DirectCast(s.Item, RibbonComboBox)
                    ctl = combo.Box
                    Dim lw As Integer = RibbonLayout.LabelWidth(combo.Label, _host.Font)
                    r = New Rectangle(r.X + lw, r.Y + Math.Max(0, (r.Height - ctl.Height) \ 2), r.Width - lw, ctl.Height)
                End If
                If ctl Is Nothing Then Continue For
                If ctl.Parent IsNot _host Then _host.Controls.Add(ctl)
                If Not _hosted.Contains(ctl) Then
                    _hosted.Add(ctl)
                    AddHandler ctl.MouseLeave, AddressOf Hosted_MouseLeave
                End If
                ctl.Bounds = r
                ctl.Enabled = s.Item.IsEnabledInTree()
                ctl.Visible = True
                shown.Add(ctl)
            Next
            For Each ctl As Control In _hosted
                If Not shown.Contains(ctl) AndAlso ctl.Parent Is _host Then ctl.Visible = False
            Next
        End Sub

        ''' <summary>Leaving a hosted control for a place outside the host is leaving the host.</summary>
        Private Sub Hosted_MouseLeave(sender As Object, e As EventArgs)
            If Not _host.RectangleToScreen(_host.ClientRectangle).Contains(Control.MousePosition) Then
                RibbonLayout.RaiseMouseLeave(_host)
            End If
        End Sub
    End Class

    ''' <summary>Measuring, drawing and menus shared by C1Ribbon and C1StatusBar.</summary>
    Friend NotInheritable Class RibbonLayout

        Private Const SmallSize As Integer = 16
        Private Const LargeSize As Integer = 32
        Private Const TextFlags As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.SingleLine

        ''' <summary>Tells the control or item that holds a changed collection or item.</summary>
        Friend Shared Sub OwnerChanged(owner As Object)
            If TypeOf owner Is RibbonItem Then
                DirectCast(owner, RibbonItem).OnChildChanged()
            ElseIf TypeOf owner Is C1Ribbon Then
                DirectCast(owner, C1Ribbon).ItemsChanged()
            ElseIf TypeOf owner Is C1StatusBar Then
                DirectCast(owner, C1StatusBar).ItemsChanged()
            End If
        End Sub

        ''' <summary>Drops the link from a removed item to its former owner.</summary>
        Friend Shared Sub Release(item As RibbonItem, owner As Object)
            If item IsNot Nothing AndAlso item.Parent Is owner Then item.Parent = Nothing
        End Sub

        Friend Shared Sub RaiseMouseLeave(host As Control)
            If TypeOf host Is C1Ribbon Then DirectCast(host, C1Ribbon).HostedMouseLeave()
            If TypeOf host Is C1StatusBar Then DirectCast(host, C1StatusBar).HostedMouseLeave()
        End Sub

        Friend Shared Iterator Function Descendants(items As IEnumerable(Of RibbonItem)) As IEnumerable(Of RibbonItem)
            For Each item As RibbonItem In items
                Yield item
                For Each inner As RibbonItem In Descendants(item.ChildItems())
                    Yield inner
                Next
            Next
        End Function

        ''' <summary>The toggle buttons sharing the button's group name on the same ribbon or status bar.</summary>
        Friend Shared Function ToggleGroup(button As RibbonToggleButton) As List(Of RibbonToggleButton)
            Dim top As Object = button
            While TypeOf top Is RibbonItem AndAlso DirectCast(top, RibbonItem).Parent IsNot Nothing
                top = DirectCast(top, RibbonItem).Parent
            End While
            Dim roots As IEnumerable(Of RibbonItem)
            If TypeOf top Is C1Ribbon Then
                roots = DirectCast(top, C1Ribbon).AllItems()
            ElseIf TypeOf top Is C1StatusBar Then
                roots = DirectCast(top, C1StatusBar).AllItems()
            Else
                roots = {DirectCast(top, RibbonItem)}
            End If
            Return Descendants(roots).OfType(Of RibbonToggleButton)().Where(Function(b) b.ToggleGroupName = button.ToggleGroupName).ToList()
        End Function

        Friend Shared Function RowHeight(font As Font) As Integer
            Return Math.Max(SmallSize, font.Height) + 6
        End Function

        Friend Shared Function TextWidth(text As String, font As Font) As Integer
            If String.IsNullOrEmpty(text) Then Return 0
            Return TextRenderer.MeasureText(text, font, New Size(Integer.MaxValue, Integer.MaxValue), TextFlags).Width
        End Function

        Friend Shared Function LabelWidth(label As String, font As Font) As Integer
            Return If(String.IsNullOrEmpty(label), 0, TextWidth(label, font) + 4)
        End Function

        Friend Shared Function IsClickable(item As RibbonItem) As Boolean
            Return TypeOf item Is RibbonButton OrElse TypeOf item Is RibbonMenu OrElse TypeOf item Is RibbonListItem
        End Function

        ''' <summary>Buttons with a large image or set to show the image above the text are large.</summary>
        Private Shared Function IsLargeButton(item As RibbonItem) As Boolean
            If Not (TypeOf item Is RibbonButton OrElse TypeOf item Is RibbonMenu) Then Return False
            If item.LargeImage IsNot Nothing Then Return True
            Dim b As RibbonButton = TryCast(item, RibbonButton)
            Return b IsNot Nothing AndAlso (b.TextImageRelation = TextImageRelation.ImageAboveText OrElse b.SupportedGroupSizing = SupportedGroupSizing.LargeImageOnly)
        End Function

        ''' <summary>True when the item takes the full height of a group (tallH) instead of one row.</summary>
        Friend Shared Function IsTall(item As RibbonItem, rowH As Integer) As Boolean
            If TypeOf item Is RibbonSeparator Then Return True
            If TypeOf item Is RibbonControlHost Then Return DirectCast(item, RibbonControlHost).HostedControl.Height > rowH
            Return IsLargeButton(item)
        End Function

        ''' <summary>The text an item shows; a list item shows the texts of its items.</summary>
        Friend Shared Function DisplayText(item As RibbonItem) As String
            Dim list As RibbonListItem = TryCast(item, RibbonListItem)
            If list Is Nothing OrElse item.Text <> "" Then Return item.Text
            Return String.Join("  ", list.Items.Where(Function(i) i.Visible AndAlso i.Text <> "").Select(Function(i) i.Text))
        End Function

        ''' <summary>Size of an item in a row of height rowH; tall items get tallH (= rowH where none are tall).</summary>
        Friend Shared Function Measure(item As RibbonItem, font As Font, rowH As Integer, tallH As Integer) As Size
            Dim large As Boolean = tallH > rowH AndAlso IsTall(item, rowH)
            If TypeOf item Is RibbonSeparator Then Return New Size(7, If(large, tallH, rowH))
            If TypeOf item Is RibbonControlHost Then Return DirectCast(item, RibbonControlHost).HostedControl.Size
            If TypeOf item Is RibbonProgressBar Then Return New Size(100, rowH)
            If TypeOf item Is RibbonComboBox Then
                Dim combo As RibbonComboBox = DirectCast(item, RibbonComboBox)
                Dim w As Integer = 60
                For Each entry As RibbonItem In combo.Items
                    w = Math.Max(w, TextWidth(entry.Text, font) + 30)
                Next
                Return New Size(LabelWidth(combo.Label, font) + w, rowH)
            End If
            If TypeOf item Is RibbonToolBar Then
                Dim w As Integer = 2
                For Each child As RibbonItem In DirectCast(item, RibbonToolBar).Items
                    If child.Visible Then w += Measure(child, font, rowH, rowH).Width + 2
                Next
                Return New Size(w, rowH)
            End If
            Dim text As String = DisplayText(item)
            Dim textW As Integer = TextWidth(text, font)
            If large Then
                ' Long captions wrap onto a second line under the image.
                If textW > 64 Then
                    Dim longest As Integer = text.Split(" "c).Max(Function(word) TextWidth(word, font))
                    textW = Math.Max(longest, (textW + 1) \ 2 + 8)
                End If
                Return New Size(Math.Max(textW, LargeSize) + 10, tallH)
            End If
            Dim hasImage As Boolean = item.SmallImage IsNot Nothing OrElse item.LargeImage IsNot Nothing
            Dim width As Integer = 6 + If(hasImage, SmallSize + 3, 0) + textW + If(TypeOf item Is RibbonMenu, 10, 0)
            If TypeOf item Is RibbonLabel Then width = textW + 6
            Return New Size(width, rowH)
        End Function

        Friend Shared Sub DrawItem(g As Graphics, s As ItemSlot, font As Font, pal As RibbonPalette, fore As Color, hot As Boolean, down As Boolean)
            Dim item As RibbonItem = s.Item
            Dim r As Rectangle = s.Bounds
            Dim enabled As Boolean = item.IsEnabledInTree()
            Dim textColor As Color = If(enabled, fore, SystemColors.GrayText)
            If TypeOf item Is RibbonSeparator Then
                If Not DirectCast(item, RibbonSeparator).HiddenMode Then
                    Using pen As New Pen(pal.Border)
                        g.DrawLine(pen, r.X + r.Width \ 2, r.Y + 2, r.X + r.Width \ 2, r.Bottom - 3)
                    End Using
                End If
            ElseIf TypeOf item Is RibbonProgressBar Then
                Dim bar As RibbonProgressBar = DirectCast(item, RibbonProgressBar)
                Dim box As New Rectangle(r.X + 2, r.Y + 4, r.Width - 4, r.Height - 8)
                Dim span As Integer = bar.Maximum - bar.Minimum
                Dim part As Double = If(span <= 0, 0.0, Math.Max(0.0, Math.Min(1.0, (bar.Value - bar.Minimum) / CDbl(span))))
                g.FillRectangle(Brushes.White, box)
                ' The filled part of a progress bar is one fixed green, whatever the visual style;
                ' the real ribbon progress bar is drawn by the ribbon's own style renderer.
                Using fill As New SolidBrush(Color.FromArgb(6, 176, 37))
                    g.FillRectangle(fill, box.X, box.Y, CInt(box.Width * part), box.Height)
                End Using
                Using pen As New Pen(pal.Border)
                    g.DrawRectangle(pen, box)
                End Using
            ElseIf TypeOf item Is RibbonComboBox Then
                Dim label As String = DirectCast(item, RibbonComboBox).Label
                TextRenderer.DrawText(g, label, font, New Rectangle(r.X, r.Y, LabelWidth(label, font), r.Height), textColor, TextFlags Or TextFormatFlags.VerticalCenter)
            ElseIf TypeOf item Is RibbonLabel Then
                TextRenderer.DrawText(g, item.Text, font, r, textColor, TextFlags Or TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter)
            ElseIf IsClickable(item) Then
                DrawButton(g, s, font, pal, textColor, enabled, hot, down)
            End If
        End Sub

        Private Shared Sub DrawButton(g As Graphics, s As ItemSlot, font As Font, pal As RibbonPalette, textColor As Color, enabled As Boolean, hot As Boolean, down As Boolean)
            Dim item As RibbonItem = s.Item
            Dim r As Rectangle = s.Bounds
            Dim toggle As RibbonToggleButton = TryCast(item, RibbonToggleButton)
            Dim pressed As Boolean = toggle IsNot Nothing AndAlso toggle.Pressed
            If enabled AndAlso (hot OrElse down OrElse pressed) Then
                Using fill As New SolidBrush(If(down OrElse pressed, pal.Pressed, pal.Hot))
                    g.FillRectangle(fill, r)
                End Using
                Using pen As New Pen(pal.Border)
                    g.DrawRectangle(pen, r.X, r.Y, r.Width - 1, r.Height - 1)
                End Using
            End If
            Dim text As String = DisplayText(item)
            Dim arrow As Integer = If(TypeOf item Is RibbonMenu, 10, 0)
            If s.Large Then
                Dim img As Image = If(item.LargeImage, item.SmallImage)
                Dim textTop As Integer = r.Y + 2
                If img IsNot Nothing Then
                    DrawImage(g, img, New Rectangle(r.X + (r.Width - LargeSize) \ 2, r.Y + 3, LargeSize, LargeSize), enabled)
                    textTop = r.Y + LargeSize + 5
                End If
                TextRenderer.DrawText(g, text, font, New Rectangle(r.X + 1, textTop, r.Width - 2, r.Bottom - textTop - arrow),
                                      textColor, TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.HorizontalCenter)
                If arrow > 0 Then DrawArrow(g, New Point(r.X + r.Width \ 2, r.Bottom - 7), textColor)
            Else
                Dim img As Image = If(item.SmallImage, item.LargeImage)
                Dim x As Integer = r.X + 3
                If img IsNot Nothing Then
                    DrawImage(g, img, New Rectangle(x, r.Y + (r.Height - SmallSize) \ 2, SmallSize, SmallSize), enabled)
                    x += SmallSize + 3
                End If
                TextRenderer.DrawText(g, text, font, New Rectangle(x, r.Y, r.Right - x - arrow, r.Height), textColor, TextFlags Or TextFormatFlags.VerticalCenter)
                If arrow > 0 Then DrawArrow(g, New Point(r.Right - 7, r.Y + r.Height \ 2), textColor)
            End If
        End Sub

        Private Shared Sub DrawArrow(g As Graphics, center As Point, color As Color)
            Using b As New SolidBrush(color)
                g.FillPolygon(b, {New Point(center.X - 3, center.Y - 1), New Point(center.X + 4, center.Y - 1), New Point(center.X, center.Y + 3)})
            End Using
        End Sub

        ''' <summary>Draws an image scaled into the box; a disabled one is drawn grey and faint.</summary>
        Friend Shared Sub DrawImage(g As Graphics, img As Image, box As Rectangle, enabled As Boolean)
            If enabled Then
                g.DrawImage(img, box)
                Return
            End If
            Dim grey As New ColorMatrix(New Single()() {
                New Single() {0.3F, 0.3F, 0.3F, 0, 0},
                New Single() {0.59F, 0.59F, 0.59F, 0, 0},
                New Single() {0.11F, 0.11F, 0.11F, 0, 0},
                New Single() {0, 0, 0, 0.5F, 0},
                New Single() {0, 0, 0, 0, 1}})
            Using attributes As New ImageAttributes()
                attributes.SetColorMatrix(grey)
                g.DrawImage(img, box, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attributes)
            End Using
        End Sub

        ''' <summary>Opens a menu's drop-down at a point of the control, raising its DropDown first.</summary>
        Friend Shared Sub ShowMenu(menu As RibbonMenu, host As Control, location As Point)
            menu.OnDropDown()
            If menu.MenuDropDown Is Nothing Then menu.MenuDropDown = New ToolStripDropDownMenu()
            FillMenu(menu.MenuDropDown, menu.Items)
            menu.MenuDropDown.Show(host, location)
        End Sub

        ''' <summary>Fills a drop-down with the visible items of the panes, a separator between panes.</summary>
        Friend Shared Sub FillMenu(menu As ToolStripDropDownMenu, ParamArray panes As IEnumerable(Of RibbonItem)())
            menu.Items.Clear()
            For Each pane As IEnumerable(Of RibbonItem) In panes
                Dim first As Boolean = True
                For Each item As RibbonItem In pane
                    If Not item.Visible Then Continue For
                    If first AndAlso menu.Items.Count > 0 Then menu.Items.Add(New ToolStripSeparator())
                    first = False
                    For Each entry As ToolStripItem In MenuEntries(item)
                        menu.Items.Add(entry)
                    Next
                Next
            Next
        End Sub

        ''' <summary>The menu entries that show an item.</summary>
        Private Shared Iterator Function MenuEntries(item As RibbonItem) As IEnumerable(Of ToolStripItem)
            Dim enabled As Boolean = item.IsEnabledInTree()
            If TypeOf item Is RibbonSeparator Then
                Yield New ToolStripSeparator()
            ElseIf TypeOf item Is RibbonToolBar Then
                For Each child As RibbonItem In DirectCast(item, RibbonToolBar).Items
                    If Not child.Visible Then Continue For
                    For Each entry As ToolStripItem In MenuEntries(child)
                        Yield entry
                    Next
                Next
            ElseIf TypeOf item Is RibbonControlHost Then
                Yield DirectCast(item, RibbonControlHost).MenuHost()
            ElseIf TypeOf item Is RibbonMenu Then
                Dim menu As RibbonMenu = DirectCast(item, RibbonMenu)
                Dim entry As ToolStripMenuItem = MenuEntry(item, enabled)
                ' A placeholder makes the entry open a sub-menu; it is filled as it opens.
                entry.DropDownItems.Add(New ToolStripSeparator())
                AddHandler entry.DropDownOpening,
                    Sub(s, e)
                        ' While a page is open, its entry does not open it again and another entry
                        ' waits until the mouse rests on it (Mono opens a sub-menu at once on hover).
                        If _page IsNot Nothing Then Return
                        menu.OnDropDown()
                        If IsPage(menu) Then
                            OpenPage(menu, entry)
                            Return
                        End If
                        entry.DropDownItems.Clear()
                        For Each child As RibbonItem In menu.Items
                            If Not child.Visible Then Continue For
                            For Each inner As ToolStripItem In MenuEntries(child)
                                entry.DropDownItems.Add(inner)
                            Next
                        Next
                    End Sub
                AddHandler entry.DropDown.Opening, Sub(s, e) e.Cancel = IsPage(menu) OrElse _page IsNot Nothing
                Yield entry
            ElseIf TypeOf item Is RibbonListItem Then
                Dim list As RibbonListItem = DirectCast(item, RibbonListItem)
                If DisplayText(item) = "" Then
                    Yield New ToolStripSeparator()
                Else
                    Dim entry As ToolStripMenuItem = MenuEntry(item, enabled)
                    AddHandler entry.Click, Sub(s, e) list.OnClick()
                    Yield entry
                End If
            ElseIf TypeOf item Is RibbonButton Then
                Dim button As RibbonButton = DirectCast(item, RibbonButton)
                Dim entry As ToolStripMenuItem = MenuEntry(item, enabled)
                If TypeOf item Is RibbonToggleButton Then entry.Checked = DirectCast(item, RibbonToggleButton).Pressed
                AddHandler entry.Click, Sub(s, e) button.PerformUserClick()
                Yield entry
            Else
                Yield New ToolStripLabel(DisplayText(item)) With {.Enabled = enabled}
            End If
        End Function

        Private Shared Function MenuEntry(item As RibbonItem, enabled As Boolean) As ToolStripMenuItem
            Dim entry As New ToolStripMenuItem(DisplayText(item))
            AddHandler entry.MouseEnter, Sub(s, e) RestOn(entry, False)
            AddHandler entry.MouseDown, Sub(s, e) RestOn(entry, True)
            entry.Enabled = enabled
            If item.LargeImage IsNot Nothing Then
                entry.Image = item.LargeImage
                entry.ImageScaling = ToolStripItemImageScaling.None
            Else
                entry.Image = item.SmallImage
            End If
            entry.ToolTipText = item.ToolTip
            Dim button As RibbonButton = TryCast(item, RibbonButton)
            If entry.ToolTipText = "" AndAlso button IsNot Nothing Then entry.ToolTipText = button.Description
            Return entry
        End Function

        ''' <summary>The window of the open page, the menu entry that opened it and the menu showing that entry.</summary>
        Private Shared _page As Form
        Private Shared _pageEntry As ToolStripMenuItem
        Private Shared _pageMenu As ToolStripDropDown
        Private Shared ReadOnly _pageClicks As New PageClicks()

        ''' <summary>
        ''' A page is a menu made only of hosted controls (e.g. an options page). It opens in a window
        ''' of its own where its sub-menu would: Mono's menus take a form for the top-level control
        ''' of a control that gets a key, and a drop-down is none.
        ''' </summary>
        Private Shared Function IsPage(menu As RibbonMenu) As Boolean
            Dim shown As List(Of RibbonItem) = menu.Items.Where(Function(i) i.Visible).ToList()
            Return shown.Count > 0 AndAlso shown.All(Function(i) TypeOf i Is RibbonControlHost)
        End Function

        ''' <summary>Shows the menu's page beside its entry, in front of the main window, until the menu closes.</summary>
        Private Shared Sub OpenPage(menu As RibbonMenu, entry As ToolStripMenuItem)
            ClosePage(Nothing, Nothing)
            If menu.PageWindow Is Nothing Then
                menu.PageWindow = New MenuPageWindow() With {.Font = entry.Font}
                Dim height As Integer = 0
                For Each host As RibbonControlHost In menu.Items.Where(Function(i) i.Visible)
                    Dim holder As Panel = host.Holder()
                    holder.Location = New Point(0, height)
                    height += holder.Height
                    menu.PageWindow.Width = Math.Max(menu.PageWindow.Width, holder.Width)
                    menu.PageWindow.Controls.Add(holder)
                Next
                menu.PageWindow.Height = height
            End If
            _pageMenu = DirectCast(entry.Owner, ToolStripDropDown)
            RemoveHandler _pageMenu.Closing, AddressOf KeepPage
            AddHandler _pageMenu.Closing, AddressOf KeepPage
            RemoveHandler _pageMenu.Closed, AddressOf ClosePage
            AddHandler _pageMenu.Closed, AddressOf ClosePage
            Dim place As Point = _pageMenu.PointToScreen(New Point(entry.Bounds.Right, entry.Bounds.Top))
            Dim area As Rectangle = Screen.FromPoint(place).WorkingArea
            menu.PageWindow.Location = New Point(Math.Max(area.Left, Math.Min(place.X, area.Right - menu.PageWindow.Width)),
                                                 Math.Max(area.Top, Math.Min(place.Y, area.Bottom - menu.PageWindow.Height)))
            Dim top As Object = menu
            While TypeOf top Is RibbonItem
                top = DirectCast(top, RibbonItem).Parent
            End While
            _page = menu.PageWindow
            _pageEntry = entry
            _page.Show(TryCast(top, Control)?.FindForm())
            _page.BringToFront()
            Application.AddMessageFilter(_pageClicks)
        End Sub

        ''' <summary>
        ''' The entry the mouse is on while a page is open. It closes the page, and opens its own
        ''' sub-menu or page, when it is pressed or the mouse has stayed on it for the menu delay, so the
        ''' way from an entry to its page may cross other entries. Mono's delay is 0; Windows' is 400 ms.
        ''' </summary>
        Private Shared _restEntry As ToolStripMenuItem
        Private Shared WithEvents _rest As New Timer() With {.Interval = If(SystemInformation.MenuShowDelay > 0, SystemInformation.MenuShowDelay, 400)}

        Private Shared Sub RestOn(entry As ToolStripMenuItem, pressed As Boolean)
            _rest.Stop()
            _restEntry = entry
            If _page Is Nothing OrElse entry Is _pageEntry Then Return
            If pressed Then Rested(Nothing, Nothing) Else _rest.Start()
        End Sub

        Private Shared Sub Rested(sender As Object, e As EventArgs) Handles _rest.Tick
            _rest.Stop()
            Dim owner As ToolStrip = _restEntry.Owner
            If _page Is Nothing OrElse owner Is Nothing OrElse Not _restEntry.Bounds.Contains(owner.PointToClient(Control.MousePosition)) Then Return
            ClosePage(Nothing, Nothing)
            If _restEntry.HasDropDownItems Then _restEntry.ShowDropDown()
        End Sub

        ''' <summary>A click or a change of focus into the open page keeps its menu open.</summary>
        Private Shared Sub KeepPage(sender As Object, e As ToolStripDropDownClosingEventArgs)
            If (e.CloseReason = ToolStripDropDownCloseReason.AppClicked OrElse e.CloseReason = ToolStripDropDownCloseReason.AppFocusChange) AndAlso
                _page IsNot Nothing AndAlso _page.Bounds.Contains(Control.MousePosition) Then e.Cancel = True
        End Sub

        Private Shared Sub ClosePage(sender As Object, e As ToolStripDropDownClosedEventArgs)
            If _page IsNot Nothing Then _page.Hide()
            Application.RemoveMessageFilter(_pageClicks)
            _page = Nothing
            _pageEntry = Nothing
        End Sub

        ''' <summary>
        ''' Mono's open menu holds the keys and drops those for a control outside any menu. A click
        ''' into the open page takes them back from the menu with Mono's own call, as a click outside
        ''' a menu does; a click outside both the page and its menu closes the menu and the page.
        ''' </summary>
        Private NotInheritable Class PageClicks
            Implements IMessageFilter

            Private Shared ReadOnly ReleaseKeys As Reflection.MethodInfo =
                GetType(ToolStripManager).GetMethod("SetActiveToolStrip", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)

            Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                ' WM_LBUTTONDOWN and WM_RBUTTONDOWN.
                If _page Is Nothing OrElse (m.Msg <> &H201 AndAlso m.Msg <> &H204) Then Return False
                If _page.Bounds.Contains(Control.MousePosition) Then
                    ReleaseKeys?.Invoke(Nothing, {Nothing, False})
                ElseIf Not _pageMenu.Bounds.Contains(Control.MousePosition) Then
                    _pageMenu.Close(ToolStripDropDownCloseReason.AppClicked)
                End If
                Return False
            End Function
        End Class
    End Class

    ''' <summary>The borderless window a page of a menu shows in; it opens without taking the focus.</summary>
    Friend Class MenuPageWindow
        Inherits Form

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            Size = Size.Empty
        End Sub

        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

End Namespace
