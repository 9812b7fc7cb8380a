' Stand-in for the ComponentOne docking tabs (C1.Win.C1Command), written from this program's own calls:
' a dock container and a tab control whose pages are chosen by clicking their headers. A pin button
' switches auto-hiding: an auto-hiding tab collapses to a strip of upright headers while no page is
' selected, and collapses again when the focus leaves it.
Imports System.Collections.ObjectModel

Namespace C1.Win.C1Command

    ''' <summary>Colour scheme of the docking tab headers.</summary>
    Public Enum VisualStyle
        Custom = 0
        Office2007Blue = 1
        Office2007Silver = 2
        Office2007Black = 3
        Office2010Blue = 4
        Office2010Silver = 5
        Office2010Black = 6
        System = 7
    End Enum

    ''' <summary>The container a docking tab is docked in.</summary>
    Public Class C1CommandDock
        Inherits Panel
    End Class

    ''' <summary>A page of a C1DockingTab. TabVisible shows or hides its header; Show selects it.</summary>
    Public Class C1DockingTabPage
        Inherits Panel

        Private _tabVisible As Boolean = True

        Public Property TabVisible As Boolean
            Get
                Return _tabVisible
            End Get
            Set(value As Boolean)
                _tabVisible = value
                If OwnerTab IsNot Nothing Then OwnerTab.ArrangePages()
            End Set
        End Property

        Public ReadOnly Property IsSelected As Boolean
            Get
                Return OwnerTab IsNot Nothing AndAlso OwnerTab.SelectedTab Is Me
            End Get
        End Property

        ''' <summary>Shows the page and brings it to the front of its docking tab.</summary>
        Public Shadows Sub Show()
            Visible = True
            If OwnerTab IsNot Nothing Then OwnerTab.SelectedTab = Me
        End Sub

        Private ReadOnly Property OwnerTab As C1DockingTab
            Get
                Return TryCast(Parent, C1DockingTab)
            End Get
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If OwnerTab IsNot Nothing Then OwnerTab.ArrangePages()
        End Sub
    End Class

    ''' <summary>
    ''' A tab control of C1DockingTabPages (added through TabPages or Controls). The selected page
    ''' fills the area under the headers in front of the others.
    ''' </summary>
    Public Class C1DockingTab
        Inherits Control

        ''' <summary>The pages in header order; adding or removing one adds or removes the control.</summary>
        Private Class PageList
            Inherits Collection(Of C1DockingTabPage)

            Private ReadOnly _tab As C1DockingTab

            Friend Sub New(tab As C1DockingTab)
                _tab = tab
            End Sub

            Protected Overrides Sub InsertItem(index As Integer, page As C1DockingTabPage)
                MyBase.InsertItem(index, page)
                If page.Parent IsNot _tab Then _tab.Controls.Add(page)
                _tab.PagesChanged()
            End Sub

            Protected Overrides Sub RemoveItem(index As Integer)
                Dim page As C1DockingTabPage = Me(index)
                MyBase.RemoveItem(index)
                If page.Parent Is _tab Then _tab.Controls.Remove(page)
                _tab.PagesChanged()
            End Sub

            Protected Overrides Sub ClearItems()
                Dim pages As New List(Of C1DockingTabPage)(Me)
                MyBase.ClearItems()
                For Each page As C1DockingTabPage In pages
                    If page.Parent Is _tab Then _tab.Controls.Remove(page)
                Next
                _tab.PagesChanged()
            End Sub
        End Class

        Private ReadOnly _pages As PageList
        Private ReadOnly _headers As New List(Of KeyValuePair(Of C1DockingTabPage, Rectangle))
        Private _selected As C1DockingTabPage
        Private _autoHiding As Boolean
        Private _visualStyle As Global.C1.Win.C1Command.VisualStyle
        Private _expandedWidth As Integer
        Private _pinRect As Rectangle
        Private _arranging As Boolean

        Public Event SelectedTabChanged As EventHandler
        Public Event AutoHidingChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            _pages = New PageList(Me)
        End Sub

        Public ReadOnly Property TabPages As Collection(Of C1DockingTabPage)
            Get
                Return _pages
            End Get
        End Property

        ''' <summary>The page in front, or Nothing (an auto-hiding tab then collapses).</summary>
        Public Property SelectedTab As C1DockingTabPage
            Get
                Return _selected
            End Get
            Set(value As C1DockingTabPage)
                If value IsNot Nothing AndAlso Not _pages.Contains(value) Then Return
                If value Is _selected Then Return
                _selected = value
                ArrangePages()
                RaiseEvent SelectedTabChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Index of the selected page among all pages, shown or not; -1 for none.</summary>
        Public Property SelectedIndex As Integer
            Get
                Return _pages.IndexOf(_selected)
            End Get
            Set(value As Integer)
                SelectedTab = If(value >= 0 AndAlso value < _pages.Count, _pages(value), Nothing)
            End Set
        End Property

        ''' <summary>
        ''' True makes the tab collapse to its headers until a header is clicked; False keeps the
        ''' selected page shown. Each change raises AutoHidingChanged.
        ''' </summary>
        Public Property AutoHiding As Boolean
            Get
                Return _autoHiding
            End Get
            Set(value As Boolean)
                If value = _autoHiding Then Return
                _autoHiding = value
                If value Then
                    SelectedTab = Nothing
                ElseIf _selected Is Nothing Then
                    SelectedTab = _pages.FirstOrDefault(Function(p) p.TabVisible)
                End If
                ArrangePages()
                RaiseEvent AutoHidingChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property VisualStyle As Global.C1.Win.C1Command.VisualStyle
            Get
                Return _visualStyle
            End Get
            Set(value As Global.C1.Win.C1Command.VisualStyle)
                _visualStyle = value
                Invalidate()
            End Set
        End Property

        Private ReadOnly Property Collapsed As Boolean
            Get
                Return _autoHiding AndAlso _selected Is Nothing
            End Get
        End Property

        Private ReadOnly Property StripSize As Integer
            Get
                Return Font.Height + 8
            End Get
        End Property

        Friend Sub PagesChanged()
            If _selected IsNot Nothing AndAlso Not _pages.Contains(_selected) Then _selected = Nothing
            If _selected Is Nothing AndAlso Not _autoHiding Then _selected = _pages.FirstOrDefault()
            ArrangePages()
        End Sub

        ''' <summary>Lays out the headers and pages; a collapsing tab narrows its dock to the header strip.</summary>
        Friend Sub ArrangePages()
            If _arranging Then Return
            _arranging = True
            Try
                Dim strip As Integer = StripSize
                Dim dock As C1CommandDock = TryCast(Parent, C1CommandDock)
                If dock IsNot Nothing Then
                    If Collapsed AndAlso dock.Width > strip + 4 Then
                        _expandedWidth = dock.Width
                        dock.Width = strip + 4
                    ElseIf Not Collapsed AndAlso _expandedWidth > 0 Then
                        dock.Width = _expandedWidth
                        _expandedWidth = 0
                    End If
                End If
                _headers.Clear()
                Dim area As Rectangle
                If Collapsed Then
                    Dim y As Integer = 2
                    For Each page As C1DockingTabPage In _pages.Where(Function(p) p.TabVisible)
                        Dim h As Integer = TextRenderer.MeasureText(page.Text, Font).Width + 16
                        _headers.Add(New KeyValuePair(Of C1DockingTabPage, Rectangle)(page, New Rectangle(1, y, strip, h)))
                        y += h + 2
                    Next
                    _pinRect = Rectangle.Empty
                    area = Rectangle.Empty
                Else
                    Dim shown As List(Of C1DockingTabPage) = _pages.Where(Function(p) p.TabVisible).ToList()
                    Dim widths As List(Of Integer) = shown.Select(Function(p) TextRenderer.MeasureText(p.Text, Font).Width + 16).ToList()
                    ' Headers that do not fit left of the pin share the room there.
                    Dim room As Integer = Width - strip - 4
                    Dim total As Integer = widths.Sum() + widths.Count
                    Dim x As Integer = 2
                    For k As Integer = 0 To shown.Count - 1
                        Dim w As Integer = If(total > room AndAlso room > 0, widths(k) * room \ total, widths(k))
                        _headers.Add(New KeyValuePair(Of C1DockingTabPage, Rectangle)(shown(k), New Rectangle(x, 2, w, strip - 2)))
                        x += w + 1
                    Next
                    _pinRect = New Rectangle(Width - strip + 2, 4, strip - 8, strip - 8)
                    area = New Rectangle(0, strip, Width, Math.Max(0, Height - strip))
                End If
                For Each page As C1DockingTabPage In _pages
                    page.Bounds = area
                Next
                If _selected IsNot Nothing Then _selected.BringToFront()
            Finally
                _arranging = False
            End Try
            Invalidate()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim page As C1DockingTabPage = TryCast(e.Control, C1DockingTabPage)
            If page IsNot Nothing AndAlso Not _pages.Contains(page) Then _pages.Add(page)
        End Sub

        Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            Dim page As C1DockingTabPage = TryCast(e.Control, C1DockingTabPage)
            If page IsNot Nothing AndAlso _pages.Contains(page) Then _pages.Remove(page)
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            ArrangePages()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            ArrangePages()
        End Sub

        ''' <summary>An auto-hiding tab collapses when the focus leaves it.</summary>
        Protected Overrides Sub OnLeave(e As EventArgs)
            MyBase.OnLeave(e)
            If _autoHiding Then SelectedTab = Nothing
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            If _pinRect.Contains(e.Location) Then
                AutoHiding = Not _autoHiding
                Return
            End If
            For Each kv As KeyValuePair(Of C1DockingTabPage, Rectangle) In _headers
                If kv.Value.Contains(e.Location) Then
                    SelectedTab = kv.Key
                    If _autoHiding Then Focus()
                    Return
                End If
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim pal As Global.C1.Win.C1Ribbon.RibbonPalette = Global.C1.Win.C1Ribbon.RibbonPalette.ForStyle(_visualStyle.ToString(), BackColor)
            g.Clear(If(BackColor.A < 255, SystemColors.Control, BackColor))
            Dim strip As Integer = StripSize
            Using header As New SolidBrush(pal.Header), back As New SolidBrush(pal.Back), border As New Pen(pal.Border)
                If Collapsed Then
                    g.FillRectangle(header, 0, 0, strip + 2, Height)
                Else
                    g.FillRectangle(header, 0, 0, Width, strip)
                    g.DrawLine(border, 0, strip - 1, Width, strip - 1)
                End If
                For Each kv As KeyValuePair(Of C1DockingTabPage, Rectangle) In _headers
                    Dim r As Rectangle = kv.Value
                    Dim selected As Boolean = kv.Key Is _selected
                    If selected Then g.FillRectangle(back, r)
                    g.DrawRectangle(border, r)
                    Dim fore As Color = If(selected, pal.Text, pal.HeaderText)
                    If Collapsed Then
                        ' Upright headers: the text is drawn turned by a quarter.
                        Dim state As Drawing2D.GraphicsState = g.Save()
                        g.TranslateTransform(r.Right, r.Top)
                        g.RotateTransform(90)
                        Using b As New SolidBrush(fore), format As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                            g.DrawString(kv.Key.Text, Font, b, New RectangleF(0, 0, r.Height, r.Width), format)
                        End Using
                        g.Restore(state)
                    Else
                        TextRenderer.DrawText(g, kv.Key.Text, Font, r, fore, TextFormatFlags.NoPrefix Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                    End If
                Next
                If Not _pinRect.IsEmpty Then
                    ' The pin: upright while docked, lying down while auto-hiding.
                    Using pen As New Pen(pal.HeaderText)
                        Dim r As Rectangle = _pinRect
                        If _autoHiding Then
                            g.DrawRectangle(pen, r.X + r.Width \ 3, r.Y + 2, r.Width \ 2, r.Height - 4)
                            g.DrawLine(pen, r.X, r.Y + r.Height \ 2, r.X + r.Width \ 3, r.Y + r.Height \ 2)
                        Else
                            g.DrawRectangle(pen, r.X + 2, r.Y, r.Width - 4, r.Height \ 2)
                            g.DrawLine(pen, r.X + r.Width \ 2, r.Y + r.Height \ 2, r.X + r.Width \ 2, r.Bottom)
                        End If
                    End Using
                End If
            End Using
            MyBase.OnPaint(e)
        End Sub
    End Class

End Namespace
