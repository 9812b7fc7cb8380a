' Stand-in for the ComponentOne ribbon (C1.Win.C1Ribbon), written from this program's own calls:
' the ribbon control, a strip docked at the top with a row of tab headers (after the application
' menu button, the config tool bar at the right) over the selected tab's groups laid out left to right.
Imports System.ComponentModel

Namespace C1.Win.C1Ribbon

    Public Class C1Ribbon
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _tabs As RibbonTabCollection
        Private ReadOnly _area As RibbonItemArea
        Private ReadOnly _tabRects As New List(Of KeyValuePair(Of RibbonTab, Rectangle))
        Private ReadOnly _groupRects As New List(Of KeyValuePair(Of RibbonGroup, Rectangle))
        Private _selected As RibbonTab
        Private _appMenu As RibbonApplicationMenu
        Private _configToolBar As RibbonConfigToolBar
        Private _qat As RibbonQat
        Private _initializing As Boolean
        Private _appRect As Rectangle
        Private _bodyTop As Integer
        Private _hotTab As RibbonTab

        Public Event SelectedTabChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            _tabs = New RibbonTabCollection(Me)
            _area = New RibbonItemArea(Me)
            Dock = DockStyle.Top
        End Sub

        Public ReadOnly Property Tabs As RibbonTabCollection
            Get
                Return _tabs
            End Get
        End Property

        ''' <summary>
        ''' The tab whose groups are shown. While the chosen tab is not among the tabs, the first
        ''' visible tab is shown. Setting a tab that is not among the tabs does nothing.
        ''' </summary>
        Public Property SelectedTab As RibbonTab
            Get
                If _selected IsNot Nothing AndAlso _tabs.Contains(_selected) Then Return _selected
                Return _tabs.FirstOrDefault(Function(t) t.Visible)
            End Get
            Set(value As RibbonTab)
                If value Is Nothing OrElse Not _tabs.Contains(value) Then Return
                Dim changed As Boolean = value IsNot SelectedTab
                _selected = value
                If Not changed Then Return
                ItemsChanged()
                RaiseEvent SelectedTabChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return _tabs.IndexOf(SelectedTab)
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < _tabs.Count Then SelectedTab = _tabs(value)
            End Set
        End Property

        Public Property ApplicationMenuHolder As RibbonApplicationMenu
            Get
                Return _appMenu
            End Get
            Set(value As RibbonApplicationMenu)
                _appMenu = Adopt(_appMenu, value)
            End Set
        End Property

        Public Property ConfigToolBarHolder As RibbonConfigToolBar
            Get
                Return _configToolBar
            End Get
            Set(value As RibbonConfigToolBar)
                _configToolBar = Adopt(_configToolBar, value)
            End Set
        End Property

        ''' <summary>
        ''' The quick access tool bar is only stored and given this ribbon as its parent; Relayout
        ''' and OnPaint never lay it out or draw it, unlike the real C1Ribbon, which shows its quick
        ''' access tool bar.
        ''' </summary>
        Public Property QatHolder As RibbonQat
            Get
                Return _qat
            End Get
            Set(value As RibbonQat)
                _qat = Adopt(_qat, value)
            End Set
        End Property

        ''' <summary>Kept as set; this ribbon has no context menu.</summary>
        Public Property AllowContextMenu As Boolean = True

        ''' <summary>Kept as set; this ribbon is never minimized.</summary>
        Public Property AllowMinimize As Boolean = True

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            ItemsChanged()
        End Sub

        Private Function Adopt(Of T As RibbonItem)(old As T, value As T) As T
            RibbonLayout.Release(old, Me)
            If value IsNot Nothing Then value.Parent = Me
            ItemsChanged()
            Return value
        End Function

        ''' <summary>Everything the ribbon holds, for finding toggle groups.</summary>
        Friend Function AllItems() As IEnumerable(Of RibbonItem)
            Dim holders As New List(Of RibbonItem)(_tabs)
            If _appMenu IsNot Nothing Then holders.Add(_appMenu)
            If _configToolBar IsNot Nothing Then holders.Add(_configToolBar)
            If _qat IsNot Nothing Then holders.Add(_qat)
            Return holders
        End Function

        ''' <summary>Where the application menu opens: under its button.</summary>
        Friend Function ApplicationMenuLocation() As Point
            Return New Point(_appRect.Left, _appRect.Bottom)
        End Function

        Friend Sub ItemsChanged()
            If _initializing Then Return
            Relayout()
        End Sub

        ''' <summary>
        ''' Every visible group is laid out at its full size whatever the ribbon's width, so groups
        ''' that do not fit run past the right edge. The real C1Ribbon instead shrinks or collapses
        ''' groups as the width runs out.
        ''' </summary>
        Private Sub Relayout()
            Dim f As Font = Font
            Dim rowH As Integer = RibbonLayout.RowHeight(f)
            Dim tabH As Integer = f.Height + 10
            Dim capH As Integer = f.Height + 4
            ' The group area is three rows high, or as high as the tallest hosted control.
            Dim areaH As Integer = 3 * rowH
            For Each host As RibbonControlHost In RibbonLayout.Descendants(_tabs).OfType(Of RibbonControlHost)()
                If TypeOf host.Parent Is RibbonGroup Then areaH = Math.Max(areaH, host.HostedControl.Height)
            Next
            _area.Clear()
            _tabRects.Clear()
            _groupRects.Clear()

            Dim x As Integer = 3
            _appRect = Rectangle.Empty
            If _appMenu IsNot Nothing AndAlso _appMenu.Visible Then
                Dim w As Integer = If(_appMenu.Text <> "", RibbonLayout.TextWidth(_appMenu.Text, f) + 20, 36)
                _appRect = New Rectangle(x, 2, w, tabH - 3)
                x += w + 6
            End If
            For Each t As RibbonTab In _tabs
                If Not t.Visible Then Continue For
                Dim w As Integer = RibbonLayout.TextWidth(t.Text, f) + 20
                _tabRects.Add(New KeyValuePair(Of RibbonTab, Rectangle)(t, New Rectangle(x, 3, w, tabH - 3)))
                x += w + 2
            Next
            If _configToolBar IsNot Nothing AndAlso _configToolBar.Visible Then
                _area.AddRow(_configToolBar.Items, Width - 4, Math.Max(0, (tabH - rowH) \ 2), rowH, True)
            End If

            _bodyTop = tabH
            Dim top As Integer = tabH + 3
            x = 4
            Dim tab As RibbonTab = SelectedTab
            If tab IsNot Nothing Then
                For Each g As RibbonGroup In tab.Groups
                    If Not g.Visible Then Continue For
                    Dim gx As Integer = x
                    Dim cx As Integer = x + 4
                    Dim cy As Integer = top
                    Dim colW As Integer = 0
                    ' Rows fill top-down into columns; a tall item takes a column of its own.
                    For Each item As RibbonItem In g.Items
                        If Not item.Visible Then Continue For
                        Dim size As Size = RibbonLayout.Measure(item, f, rowH, areaH)
                        If RibbonLayout.IsTall(item, rowH) Then
                            If cy > top Then cx += colW + 2
                            _area.Add(item, New Rectangle(New Point(cx, top), size), True)
                            cx += size.Width + 2
                            cy = top
                            colW = 0
                        Else
                            If cy > top AndAlso cy + size.Height > top + areaH Then
                                cx += colW + 2
                                cy = top
                                colW = 0
                            End If
                            _area.Add(item, New Rectangle(New Point(cx, cy), size), False)
                            cy += size.Height
                            colW = Math.Max(colW, size.Width)
                        End If
                    Next
                    Dim right As Integer = If(colW > 0, cx + colW, cx - 2)
                    Dim gw As Integer = Math.Max(right - gx + 4, RibbonLayout.TextWidth(g.Text, f) + 12)
                    _groupRects.Add(New KeyValuePair(Of RibbonGroup, Rectangle)(g, New Rectangle(gx, top - 2, gw, areaH + capH + 3)))
                    x += gw + 3
                Next
            End If
            _area.PlaceHosted()
            Dim h As Integer = top + areaH + capH + 5
            If Height <> h Then Height = h
            Invalidate()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            ItemsChanged()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            If _configToolBar IsNot Nothing Then ItemsChanged()
        End Sub

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            ItemsChanged()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim pal As RibbonPalette = RibbonPalette.ForControl(Me)
            g.Clear(pal.Header)
            Using back As New SolidBrush(pal.Back), border As New Pen(pal.Border)
                g.FillRectangle(back, 0, _bodyTop, Width, Height - _bodyTop)
                g.DrawLine(border, 0, _bodyTop, Width, _bodyTop)
                g.DrawLine(border, 0, Height - 1, Width, Height - 1)
                If Not _appRect.IsEmpty Then DrawApplicationButton(g, pal)
                For Each kv As KeyValuePair(Of RibbonTab, Rectangle) In _tabRects
                    Dim t As RibbonTab = kv.Key
                    Dim r As Rectangle = kv.Value
                    Dim fore As Color = pal.HeaderText
                    If t Is SelectedTab Then
                        g.FillRectangle(back, r.X, r.Y, r.Width, r.Height + 1)
                        g.DrawLines(border, {New Point(r.X, r.Bottom), New Point(r.X, r.Y), New Point(r.Right, r.Y), New Point(r.Right, r.Bottom)})
                        fore = pal.Text
                    ElseIf t Is _hotTab AndAlso t.Enabled Then
                        Using hot As New SolidBrush(Color.FromArgb(90, pal.Hot))
                            g.FillRectangle(hot, r)
                        End Using
                    End If
                    TextRenderer.DrawText(g, t.Text, Font, r, If(t.Enabled AndAlso Enabled, fore, SystemColors.GrayText),
                                          TextFormatFlags.NoPrefix Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                Next
                For Each kv As KeyValuePair(Of RibbonGroup, Rectangle) In _groupRects
                    Dim r As Rectangle = kv.Value
                    g.DrawRectangle(border, r.X, r.Y, r.Width - 1, r.Height - 1)
                    Dim capH As Integer = Font.Height + 4
                    TextRenderer.DrawText(g, kv.Key.Text, Font, New Rectangle(r.X, r.Bottom - capH, r.Width, capH),
                                          If(kv.Key.IsEnabledInTree(), pal.Text, SystemColors.GrayText),
                                          TextFormatFlags.NoPrefix Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                Next
            End Using
            _area.Paint(g, pal, _bodyTop)
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>The application menu button: its text, else its image, else three lines.</summary>
        Private Sub DrawApplicationButton(g As Graphics, pal As RibbonPalette)
            Dim r As Rectangle = _appRect
            Dim fill As Color = If(_appMenu.DroppedDown, pal.Pressed, If(_appMenu.Win7Look, pal.Border, ControlPaint.Dark(pal.Border)))
            Using b As New SolidBrush(fill)
                If _appMenu.Win7Look Then g.FillRectangle(b, r) Else g.FillEllipse(b, r)
            End Using
            Dim fore As Color = If(_appMenu.IsEnabledInTree(), Color.White, SystemColors.GrayText)
            Dim img As Image = If(_appMenu.SmallImage, _appMenu.LargeImage)
            If _appMenu.Text <> "" Then
                TextRenderer.DrawText(g, _appMenu.Text, Font, r, fore, TextFormatFlags.NoPrefix Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            ElseIf img IsNot Nothing Then
                RibbonLayout.DrawImage(g, img, New Rectangle(r.X + (r.Width - 16) \ 2, r.Y + (r.Height - 16) \ 2, 16, 16), _appMenu.IsEnabledInTree())
            Else
                Using pen As New Pen(fore, 2)
                    For i As Integer = -1 To 1
                        Dim y As Integer = r.Y + r.Height \ 2 + i * 4
                        g.DrawLine(pen, r.X + r.Width \ 2 - 6, y, r.X + r.Width \ 2 + 6, y)
                    Next
                End Using
            End If
        End Sub

        Private Function TabAt(pt As Point) As RibbonTab
            For Each kv As KeyValuePair(Of RibbonTab, Rectangle) In _tabRects
                If kv.Value.Contains(pt) Then Return kv.Key
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim t As RibbonTab = TabAt(e.Location)
            If t IsNot _hotTab Then
                _hotTab = t
                Invalidate()
            End If
            _area.MouseMove(e.Location)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            If _appRect.Contains(e.Location) Then
                If _appMenu.IsEnabledInTree() Then _appMenu.DroppedDown = True
                Return
            End If
            Dim t As RibbonTab = TabAt(e.Location)
            If t IsNot Nothing Then
                If t.Enabled Then SelectedTab = t
                Return
            End If
            _area.MouseDown(e.Location)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _area.MouseUp(e.Location)
            MyBase.OnMouseUp(e)
        End Sub

        ''' <summary>MouseLeave is raised only when the mouse leaves the whole ribbon, not for a hosted control.</summary>
        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            _area.MouseLeave()
            If _hotTab IsNot Nothing Then
                _hotTab = Nothing
                Invalidate()
            End If
            If Not RectangleToScreen(ClientRectangle).Contains(Control.MousePosition) Then MyBase.OnMouseLeave(e)
        End Sub

        Friend Sub HostedMouseLeave()
            OnMouseLeave(EventArgs.Empty)
        End Sub
    End Class

End Namespace
