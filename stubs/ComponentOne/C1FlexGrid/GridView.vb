' Stand-in for the ComponentOne grid control (C1.Win.C1FlexGrid.C1FlexGridBase), written from this
' program's own calls: the part a user sees and uses. It lays out rows and columns, paints cells,
' tree symbols, check boxes and images (through OwnerDrawCell and the Renderer when set), scrolls
' with its own scroll bars, selects with mouse and keys, resizes and drags rows, and edits a cell in
' place with a text box or, for a ComboList, a drop-down list.
Namespace C1.Win.C1FlexGrid

    Partial Public MustInherit Class C1FlexGridBase

        ''' <summary>
        ''' Lays out the grid's shown rows and columns into pixel-offset arrays while holding the
        ''' shared lock, and places the scroll bars from the resulting totals. Hidden rows, and rows
        ''' inside collapsed nodes, get -1 in these arrays. Painting, hit testing, ShowCell,
        ''' resizing and cursor moves all read the arrays, so each starts with EnsureLayout; it
        ''' rebuilds them only after Changed or a size change has cleared the valid flag. Mouse and
        ''' key handlers move the selection through SetSelection and open an in-place text box or
        ''' drop-down list through BeginEdit. EndEdit closes the editor, writes its text back and
        ''' raises AfterEdit, and a scroll or a new click ends any open edit first.
        ''' </summary>
        Private Const GlyphSize As Integer = 9
        Private Const CheckSize As Integer = 13
        Private Const ResizeZone As Integer = 3

        Private ReadOnly _vScroll As New VScrollBar()
        Private ReadOnly _hScroll As New HScrollBar()
        Private _borderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.Fixed3D
        Private _scrollBars As ScrollBars = ScrollBars.Both
        Private _extendLastCol As Boolean
        Private _focusRect As FocusRectEnum = FocusRectEnum.Light
        Private _highLight As HighLightEnum = HighLightEnum.Always
        Private _updateDepth As Integer

        ' Layout in content coordinates: fixed rows (columns) first, then the others; -1 marks hidden ones.
        Private _layoutValid As Boolean
        Private _rowY As Integer() = {}
        Private _rowH As Integer() = {}
        Private _rowLevel As Integer() = {}
        Private _colX As Integer() = {}
        Private _colW As Integer() = {}
        Private ReadOnly _shownRows As New List(Of Integer)
        Private ReadOnly _shownCols As New List(Of Integer)
        Private _fixedRows, _fixedCols, _fixedH, _fixedW, _totalH, _totalW As Integer
        Private _hasNodes As Boolean
        Private _area As Rectangle
        Private _scrollX, _scrollY As Integer

        ' Mouse
        Private _enterRow As Integer = -1
        Private _enterCol As Integer = -1
        Private _selecting As Boolean
        Private _resizeCol As Integer = -1
        Private _resizeRow As Integer = -1
        Private _resizeFrom, _resizeSize As Integer
        Private _resizeCursor As Boolean
        Private _dragRow As Integer = -1
        Private _doubleClickRow As Integer = -1
        Private _doubleClickCol As Integer = -1

        ' Editor
        Private _editor As Control
        Private _editRow, _editCol As Integer

        Private Sub InitializeView()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            TabStop = True
            For Each bar As ScrollBar In New ScrollBar() {_vScroll, _hScroll}
                bar.Visible = False
                bar.TabStop = False
                AddHandler bar.Scroll, AddressOf OnScrollBar
                Controls.Add(bar)
            Next
        End Sub

#Region "Appearance settings"
        ''' <summary>The frame around the grid.</summary>
        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum
            Get
                Return _borderStyle
            End Get
            Set(value As Util.BaseControls.BorderStyleEnum)
                _borderStyle = value
                Changed()
            End Set
        End Property

        ''' <summary>Which scroll bars may appear; each shows only when the cells do not fit.</summary>
        Public Property ScrollBars As System.Windows.Forms.ScrollBars
            Get
                Return _scrollBars
            End Get
            Set(value As System.Windows.Forms.ScrollBars)
                _scrollBars = value
                Changed()
            End Set
        End Property

        ''' <summary>Widens the last visible column to the grid's right edge.</summary>
        Public Property ExtendLastCol As Boolean
            Get
                Return _extendLastCol
            End Get
            Set(value As Boolean)
                _extendLastCol = value
                Changed()
            End Set
        End Property

        Public Property FocusRect As FocusRectEnum
            Get
                Return _focusRect
            End Get
            Set(value As FocusRectEnum)
                _focusRect = value
                Changed()
            End Set
        End Property

        ''' <summary>When selected cells show the Highlight style.</summary>
        Public Property HighLight As HighLightEnum
            Get
                Return _highLight
            End Get
            Set(value As HighLightEnum)
                _highLight = value
                Changed()
            End Set
        End Property

        ''' <summary>False holds repainting until it is set True again (as BeginUpdate and EndUpdate do).</summary>
        Public Property Redraw As Boolean
            Get
                Return _updateDepth = 0
            End Get
            Set(value As Boolean)
                _updateDepth = If(value, 0, Math.Max(1, _updateDepth))
                Changed()
            End Set
        End Property

        Public Sub BeginUpdate()
            _updateDepth += 1
        End Sub

        Public Sub EndUpdate()
            If _updateDepth > 0 Then _updateDepth -= 1
            Changed()
        End Sub

        Friend Function ShowsHighlight() As Boolean
            Return _highLight = HighLightEnum.Always OrElse (_highLight = HighLightEnum.WithFocus AndAlso ContainsFocus)
        End Function

        ''' <summary>Something shown changed: the layout is redone and the grid repainted (from any thread).</summary>
        Friend Sub Changed()
            _layoutValid = False
            If _updateDepth > 0 OrElse Not IsHandleCreated OrElse IsDisposed Then Return
            If InvokeRequired Then
                BeginInvoke(New MethodInvoker(AddressOf Invalidate))
            Else
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            _layoutValid = False
            MyBase.OnSizeChanged(e)
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            Changed()
            MyBase.OnFontChanged(e)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            Invalidate()
            MyBase.OnGotFocus(e)
        End Sub

        ''' <summary>Focus moving into the grid's own editor is not a lost focus; EditorLeave raises it when the editor loses focus to another control.</summary>
        Protected Overrides Sub OnLostFocus(e As EventArgs)
            Invalidate()
            If _editor Is Nothing Then MyBase.OnLostFocus(e)
        End Sub

        Private Sub RaiseLostFocusIfGone()
            If Not ContainsFocus Then MyBase.OnLostFocus(EventArgs.Empty)
        End Sub
#End Region

#Region "Layout"
        Private Function BorderWidth() As Integer
            Select Case _borderStyle
                Case Util.BaseControls.BorderStyleEnum.None : Return 0
                Case Util.BaseControls.BorderStyleEnum.Fixed3D : Return 2
                Case Else : Return 1
            End Select
        End Function

        ''' <summary>Places the shown rows and columns (rows inside collapsed nodes are hidden) and the scroll bars.</summary>
        Private Sub EnsureLayout()
            If _layoutValid Then Return
            _layoutValid = True
            Dim needV, needH As Boolean
            Dim inner As Rectangle = Rectangle.Inflate(ClientRectangle, -BorderWidth(), -BorderWidth())
            SyncLock _sync
                Dim rows As List(Of Row) = _rows._items
                Dim n As Integer = rows.Count
                ReDim _rowY(n - 1)
                ReDim _rowH(n - 1)
                ReDim _rowLevel(n - 1)
                _shownRows.Clear()
                _fixedRows = Math.Min(_rows.Fixed, n)
                Dim y As Integer = 0
                Dim hideBelow As Integer = Integer.MaxValue
                Dim nodeLevel As Integer = -1
                _fixedH = 0
                _hasNodes = False
                For i As Integer = 0 To n - 1
                    Dim r As Row = rows(i)
                    Dim shown As Boolean = r.Visible
                    If i >= _fixedRows Then
                        If r._isNode Then
                            If r._level <= hideBelow Then hideBelow = Integer.MaxValue
                            shown = shown AndAlso hideBelow = Integer.MaxValue
                            If shown AndAlso r._collapsed Then hideBelow = r._level
                            nodeLevel = r._level
                            _rowLevel(i) = r._level
                            _hasNodes = True
                        Else
                            shown = shown AndAlso hideBelow = Integer.MaxValue
                            _rowLevel(i) = nodeLevel + 1
                        End If
                    End If
                    _rowY(i) = If(shown, y, -1)
                    _rowH(i) = If(shown, r.Height, 0)
                    If shown Then _shownRows.Add(i)
                    y += _rowH(i)
                    If i < _fixedRows Then _fixedH = y
                Next
                _totalH = y

                Dim cols As List(Of Column) = _cols._items
                ReDim _colX(cols.Count - 1)
                ReDim _colW(cols.Count - 1)
                _shownCols.Clear()
                _fixedCols = Math.Min(_cols.Fixed, cols.Count)
                Dim x As Integer = 0
                _fixedW = 0
                For i As Integer = 0 To cols.Count - 1
                    Dim shown As Boolean = cols(i).Visible
                    _colX(i) = If(shown, x, -1)
                    _colW(i) = If(shown, cols(i).Width, 0)
                    If shown Then _shownCols.Add(i)
                    x += _colW(i)
                    If i < _fixedCols Then _fixedW = x
                Next
                _totalW = x

                Dim barW As Integer = SystemInformation.VerticalScrollBarWidth
                Dim barH As Integer = SystemInformation.HorizontalScrollBarHeight
                For pass As Integer = 1 To 2
                    needV = (_scrollBars And ScrollBars.Vertical) <> 0 AndAlso _totalH > inner.Height - If(needH, barH, 0)
                    needH = (_scrollBars And ScrollBars.Horizontal) <> 0 AndAlso _totalW > inner.Width - If(needV, barW, 0)
                Next
                _area = New Rectangle(inner.X, inner.Y, Math.Max(0, inner.Width - If(needV, barW, 0)), Math.Max(0, inner.Height - If(needH, barH, 0)))
                If _extendLastCol AndAlso _shownCols.Count > 0 AndAlso _totalW < _area.Width Then
                    Dim last As Integer = _shownCols(_shownCols.Count - 1)
                    _colW(last) += _area.Width - _totalW
                    _totalW = _area.Width
                    If last < _fixedCols Then _fixedW = _totalW
                End If
                _scrollY = Math.Max(0, Math.Min(_scrollY, _totalH - _area.Height))
                _scrollX = Math.Max(0, Math.Min(_scrollX, _totalW - _area.Width))
            End SyncLock
            UpdateBar(_vScroll, needV, New Rectangle(_area.Right, inner.Top, SystemInformation.VerticalScrollBarWidth, _area.Height), _totalH - _fixedH, _area.Height - _fixedH, _scrollY)
            UpdateBar(_hScroll, needH, New Rectangle(inner.Left, _area.Bottom, _area.Width, SystemInformation.HorizontalScrollBarHeight), _totalW - _fixedW, _area.Width - _fixedW, _scrollX)
        End Sub

        Private Sub UpdateBar(bar As ScrollBar, shown As Boolean, bounds As Rectangle, content As Integer, view As Integer, value As Integer)
            If shown Then
                If bar.Bounds <> bounds Then bar.Bounds = bounds
                bar.Minimum = 0
                bar.Maximum = Math.Max(0, content - 1)
                bar.LargeChange = Math.Max(1, view)
                bar.SmallChange = Math.Max(1, _rows.DefaultSize)
                bar.Value = Math.Max(0, Math.Min(value, bar.Maximum))
            End If
            If bar.Visible <> shown Then bar.Visible = shown
        End Sub

        Private Sub OnScrollBar(sender As Object, e As ScrollEventArgs)
            If sender Is _vScroll Then ScrollTo(_scrollX, e.NewValue) Else ScrollTo(e.NewValue, _scrollY)
        End Sub

        Private Sub ScrollTo(x As Integer, y As Integer)
            EndEdit(True, True)
            EnsureLayout()
            _scrollX = Math.Max(0, Math.Min(x, _totalW - _area.Width))
            _scrollY = Math.Max(0, Math.Min(y, _totalH - _area.Height))
            If _vScroll.Visible Then _vScroll.Value = Math.Min(_scrollY, _vScroll.Maximum)
            If _hScroll.Visible Then _hScroll.Value = Math.Min(_scrollX, _hScroll.Maximum)
            Invalidate()
        End Sub

        ''' <summary>The cell's rectangle in client coordinates; empty for hidden rows and columns.</summary>
        Private Function CellRect(row As Integer, col As Integer) As Rectangle
            If row < 0 OrElse col < 0 OrElse row >= _rowY.Length OrElse col >= _colX.Length OrElse _rowY(row) < 0 OrElse _colX(col) < 0 Then Return Rectangle.Empty
            Return New Rectangle(_area.X + _colX(col) - If(col < _fixedCols, 0, _scrollX),
                                 _area.Y + _rowY(row) - If(row < _fixedRows, 0, _scrollY), _colW(col), _rowH(row))
        End Function

        ''' <summary>The row and column under a client point, or -1.</summary>
        Private Sub HitTestCell(p As Point, ByRef row As Integer, ByRef col As Integer)
            EnsureLayout()
            row = -1
            col = -1
            If Not _area.Contains(p) Then Return
            For Each i As Integer In _shownRows
                Dim top As Integer = _area.Y + _rowY(i) - If(i < _fixedRows, 0, _scrollY)
                If i >= _fixedRows AndAlso p.Y < _area.Y + _fixedH Then Exit For
                If p.Y >= top AndAlso p.Y < top + _rowH(i) Then
                    row = i
                    Exit For
                End If
            Next
            For Each i As Integer In _shownCols
                Dim left As Integer = _area.X + _colX(i) - If(i < _fixedCols, 0, _scrollX)
                If i >= _fixedCols AndAlso p.X < _area.X + _fixedW Then Exit For
                If p.X >= left AndAlso p.X < left + _colW(i) Then
                    col = i
                    Exit For
                End If
            Next
            If row < 0 OrElse col < 0 Then
                row = -1
                col = -1
            End If
        End Sub

        ''' <summary>The row is visible and not inside a collapsed node.</summary>
        Friend Function RowShown(row As Integer) As Boolean
            EnsureLayout()
            Return row >= 0 AndAlso row < _rowY.Length AndAlso _rowY(row) >= 0
        End Function

        ''' <summary>The row under the mouse pointer, or -1.</summary>
        Public ReadOnly Property MouseRow As Integer
            Get
                Dim row, col As Integer
                MouseCell(row, col)
                Return row
            End Get
        End Property

        ''' <summary>The column under the mouse pointer, or -1.</summary>
        Public ReadOnly Property MouseCol As Integer
            Get
                Dim row, col As Integer
                MouseCell(row, col)
                Return col
            End Get
        End Property

        Private Sub MouseCell(ByRef row As Integer, ByRef col As Integer)
            row = -1
            col = -1
            If IsHandleCreated Then HitTestCell(PointToClient(Control.MousePosition), row, col)
        End Sub

        ''' <summary>The cell's rectangle in client coordinates; show scrolls it into view first.</summary>
        Public Function GetCellRect(row As Integer, col As Integer, show As Boolean) As Rectangle
            If show Then ShowCell(row, col)
            EnsureLayout()
            Return CellRect(row, col)
        End Function

        ''' <summary>Scrolls so that the cell can be seen.</summary>
        Public Sub ShowCell(row As Integer, col As Integer)
            EnsureLayout()
            Dim x As Integer = _scrollX
            Dim y As Integer = _scrollY
            If row >= _fixedRows AndAlso row < _rowY.Length AndAlso _rowY(row) >= 0 Then
                Dim top As Integer = _rowY(row) - _fixedH
                Dim view As Integer = _area.Height - _fixedH
                If top < y Then
                    y = top
                ElseIf top + _rowH(row) > y + view Then
                    y = Math.Min(top, top + _rowH(row) - view)
                End If
            End If
            If col >= _fixedCols AndAlso col < _colX.Length AndAlso _colX(col) >= 0 Then
                Dim left As Integer = _colX(col) - _fixedW
                Dim view As Integer = _area.Width - _fixedW
                If left < x Then
                    x = left
                ElseIf left + _colW(col) > x + view Then
                    x = Math.Min(left, left + _colW(col) - view)
                End If
            End If
            If x <> _scrollX OrElse y <> _scrollY Then ScrollTo(x, y)
        End Sub

        ''' <summary>Sizes the rows to their content: the tallest text (wrapped to the column width when WordWrap is on) or image.</summary>
        Public Sub AutoSizeRows()
            AutoSizeRows(0, 0, _rows.Count - 1, _cols.Count - 1, 0, AutoSizeFlags.None)
        End Sub

        Public Sub AutoSizeRow(row As Integer)
            AutoSizeRows(row, 0, row, _cols.Count - 1, 0, AutoSizeFlags.None)
        End Sub

        ''' <summary>Sizes rows row1 to row2 to the content of columns col1 to col2, plus extraSpace; IgnoreMerged leaves merged cells out.</summary>
        Public Sub AutoSizeRows(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, extraSpace As Integer, flags As AutoSizeFlags)
            EnsureLayout()
            For r As Integer = Math.Max(0, row1) To Math.Min(row2, _rows.Count - 1)
                Dim height As Integer = 0
                For c As Integer = Math.Max(0, col1) To Math.Min(col2, _cols.Count - 1)
                    If _colX(c) < 0 Then Continue For
                    If (flags And AutoSizeFlags.IgnoreMerged) <> 0 AndAlso IsMerged(r, c) Then Continue For
                    ' A merged cell is measured once, across the width of all the columns it spans.
                    Dim width As Integer = _colW(c)
                    If IsMerged(r, c) Then
                        Dim group As List(Of Integer) = _shownCols.FindAll(Function(i) (i < _fixedCols) = (c < _fixedCols))
                        Dim at As Integer = group.IndexOf(c)
                        If at > 0 AndAlso MergeEnd(r, group, at - 1) >= at Then Continue For
                        width = 0
                        For k As Integer = at To MergeEnd(r, group, at)
                            width += _colW(group(k))
                        Next
                    End If
                    Dim s As CellStyle = BuildStyle(r, c, False)
                    Dim glyph, check, content As Rectangle
                    CellParts(r, c, New Rectangle(0, 0, width, 100), s, glyph, check, content)
                    Dim img As Image = GetCellImage(r, c)
                    Dim text As String = If(IsBoolColumn(c), "", GetDataDisplay(r, c))
                    If img IsNot Nothing AndAlso s.Display = DisplayEnum.Stack Then content.Width -= img.Width + 2
                    Dim textHeight As Integer = TextRenderer.MeasureText(If(text.Length = 0, " ", text), s.Font, New Size(Math.Max(1, content.Width), 100000), TextFlags(s, text)).Height
                    Dim m As Printing.Margins = s.Margins
                    height = Math.Max(height, Math.Max(textHeight, If(img Is Nothing, 0, img.Height)) + m.Top + m.Bottom)
                Next
                If height > 0 Then _rows(r)._size = height + extraSpace
            Next
            Changed()
        End Sub
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            EnsureLayout()
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            SyncLock _sync
                Using b As New SolidBrush(_styles.EmptyArea.BackColor)
                    g.FillRectangle(b, _area)
                End Using
                Dim fixedRows As List(Of Integer) = _shownRows.FindAll(Function(i) i < _fixedRows)
                Dim otherRows As List(Of Integer) = _shownRows.FindAll(Function(i) i >= _fixedRows)
                Dim fixedCols As List(Of Integer) = _shownCols.FindAll(Function(i) i < _fixedCols)
                Dim otherCols As List(Of Integer) = _shownCols.FindAll(Function(i) i >= _fixedCols)
                Dim top As Integer = _area.Y + _fixedH
                Dim left As Integer = _area.X + _fixedW
                PaintBlock(g, otherRows, otherCols, Rectangle.FromLTRB(left, top, _area.Right, _area.Bottom))
                PaintBlock(g, fixedRows, otherCols, Rectangle.FromLTRB(left, _area.Y, _area.Right, top))
                PaintBlock(g, otherRows, fixedCols, Rectangle.FromLTRB(_area.X, top, left, _area.Bottom))
                PaintBlock(g, fixedRows, fixedCols, Rectangle.FromLTRB(_area.X, _area.Y, left, top))
                If _focusRect <> FocusRectEnum.None AndAlso Focused AndAlso _editor Is Nothing AndAlso _row >= 0 AndAlso _col >= 0 Then
                    Dim rc As Rectangle = Rectangle.Intersect(CellRect(_row, _col), _area)
                    If rc.Width > 2 AndAlso rc.Height > 2 Then
                        If _focusRect = FocusRectEnum.Heavy Then
                            Using p As New Pen(SystemColors.WindowText, 2)
                                g.DrawRectangle(p, rc.X + 1, rc.Y + 1, rc.Width - 2, rc.Height - 2)
                            End Using
                        Else
                            ControlPaint.DrawFocusRectangle(g, rc)
                        End If
                    End If
                End If
            End SyncLock
            If _vScroll.Visible AndAlso _hScroll.Visible Then g.FillRectangle(SystemBrushes.Control, _area.Right, _area.Bottom, _vScroll.Width, _hScroll.Height)
            Select Case _borderStyle
                Case Util.BaseControls.BorderStyleEnum.FixedSingle
                    ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.WindowFrame, ButtonBorderStyle.Solid)
                Case Util.BaseControls.BorderStyleEnum.Light3D
                    ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
                Case Util.BaseControls.BorderStyleEnum.Fixed3D
                    ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Sunken)
            End Select
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintBlock(g As Graphics, rows As List(Of Integer), cols As List(Of Integer), clip As Rectangle)
            If clip.Width <= 0 OrElse clip.Height <= 0 OrElse cols.Count = 0 Then Return
            Dim saved As Drawing2D.GraphicsState = g.Save()
            g.SetClip(clip)
            For Each r As Integer In rows
                Dim rowRect As Rectangle = CellRect(r, cols(0))
                If rowRect.Bottom <= clip.Top Then Continue For
                If rowRect.Top >= clip.Bottom Then Exit For
                Dim i As Integer = 0
                While i < cols.Count
                    Dim j As Integer = MergeEnd(r, cols, i)
                    Dim bounds As Rectangle = Rectangle.Union(CellRect(r, cols(i)), CellRect(r, cols(j)))
                    If bounds.Right > clip.Left AndAlso bounds.Left < clip.Right Then DrawCellAt(g, r, cols(i), bounds)
                    i = j + 1
                End While
            Next
            g.Restore(saved)
        End Sub

        ''' <summary>With AllowMerging and the row's AllowMerging set, the last of the neighbouring shown cells holding the same non-empty text.</summary>
        Private Function MergeEnd(row As Integer, cols As List(Of Integer), i As Integer) As Integer
            ' Cells merge here only across the columns of one row, and only when their display
            ' text is equal. C1FlexGrid's Free mode also merges vertically, down columns whose
            ' AllowMerging is set, which this stub never does.
            If _allowMerging = AllowMergingEnum.None OrElse Not _rows(row).AllowMerging Then Return i
            Dim text As String = GetDataDisplay(row, cols(i))
            If text.Length = 0 Then Return i
            While i + 1 < cols.Count AndAlso GetDataDisplay(row, cols(i + 1)) = text
                i += 1
            End While
            Return i
        End Function

        Private Function IsMerged(row As Integer, col As Integer) As Boolean
            Dim group As List(Of Integer) = _shownCols.FindAll(Function(i) (i < _fixedCols) = (col < _fixedCols))
            Dim at As Integer = group.IndexOf(col)
            If at < 0 Then Return False
            If MergeEnd(row, group, at) > at Then Return True
            Return at > 0 AndAlso MergeEnd(row, group, at - 1) >= at
        End Function

        ''' <summary>Paints one cell: the OwnerDrawCell handlers first, then the renderer or the plain drawing.</summary>
        Private Sub DrawCellAt(g As Graphics, row As Integer, col As Integer, bounds As Rectangle)
            Dim style As CellStyle = BuildStyle(row, col, True)
            Dim e As New OwnerDrawCellEventArgs(Me, g, row, col, bounds, style, GetDataDisplay(row, col), GetCellImage(row, col))
            ' This stub raises OwnerDrawCell for every painted cell. C1FlexGrid raises it only
            ' when the grid's DrawMode is set to OwnerDraw, so handlers here run in cases where
            ' they would not in the library.
            RaiseEvent OwnerDrawCell(Me, e)
            If e.Handled Then Return
            If _renderer Is Nothing Then
                e.DrawCell(DrawCellFlags.All)
                Return
            End If
            Dim kind As C1FlexGridRenderer.CellType = C1FlexGridRenderer.CellType.Normal
            If row < _fixedRows OrElse col < _fixedCols Then
                kind = C1FlexGridRenderer.CellType.Fixed
            ElseIf ShowsHighlight() AndAlso IsCellSelected(row, col) Then
                kind = If(row = _row AndAlso col = _col, C1FlexGridRenderer.CellType.Cursor, C1FlexGridRenderer.CellType.Highlight)
            End If
            _renderer.OnDrawCell(Me, e, kind)
            _renderer.OnDrawCell(Me, e, C1FlexGridRenderer.CellType.GridLine)
        End Sub

        ''' <summary>Paints the requested parts of a cell with the event's style, text and image.</summary>
        Friend Sub DrawCellParts(e As OwnerDrawCellEventArgs, flags As DrawCellFlags)
            Dim g As Graphics = e.Graphics
            Dim s As CellStyle = e.Style
            Dim b As Rectangle = e.Bounds
            If (flags And DrawCellFlags.Background) <> 0 AndAlso s.BackColor.A > 0 Then
                Using br As New SolidBrush(s.BackColor)
                    g.FillRectangle(br, b)
                End Using
            End If
            If (flags And DrawCellFlags.Content) <> 0 Then
                Dim glyph, check, content As Rectangle
                CellParts(e.Row, e.Col, b, s, glyph, check, content)
                If Not glyph.IsEmpty Then
                    g.FillRectangle(SystemBrushes.Window, glyph)
                    g.DrawRectangle(SystemPens.ControlDark, glyph.X, glyph.Y, glyph.Width - 1, glyph.Height - 1)
                    Dim mid As Integer = glyph.Y + glyph.Height \ 2
                    g.DrawLine(SystemPens.WindowText, glyph.X + 2, mid, glyph.Right - 3, mid)
                    If _rows(e.Row)._collapsed Then g.DrawLine(SystemPens.WindowText, glyph.X + glyph.Width \ 2, glyph.Y + 2, glyph.X + glyph.Width \ 2, glyph.Bottom - 3)
                End If
                If Not check.IsEmpty Then
                    Dim state As ButtonState = ButtonState.Flat
                    Select Case GetCellCheck(e.Row, e.Col)
                        Case CheckEnum.Checked, CheckEnum.TSChecked : state = state Or ButtonState.Checked
                        Case CheckEnum.Grayed, CheckEnum.TSGrayed : state = state Or ButtonState.Checked Or ButtonState.Inactive
                    End Select
                    ControlPaint.DrawCheckBox(g, check, state)
                End If
                DrawImageAndText(g, content, s, e.Image, If(IsBoolColumn(e.Col), "", If(e.Text, "")))
            End If
            If (flags And DrawCellFlags.Border) <> 0 AndAlso s.Border.Style <> BorderStyleEnum.None AndAlso s.Border.Width > 0 Then
                Using p As New Pen(s.Border.Color, s.Border.Width)
                    ' Only Dotted changes the pen here. Double, Raised, Inset and Groove are all
                    ' drawn as plain single lines on the right and bottom edges, whereas
                    ' C1FlexGrid draws double and three-dimensional grid lines for those styles.
                    If s.Border.Style = BorderStyleEnum.Dotted Then p.DashStyle = Drawing2D.DashStyle.Dot
                    If s.Border.Direction <> "Vertical" Then g.DrawLine(p, b.Left, b.Bottom - 1, b.Right - 1, b.Bottom - 1)
                    If s.Border.Direction <> "Horizontal" Then g.DrawLine(p, b.Right - 1, b.Top, b.Right - 1, b.Bottom - 1)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Splits a cell into the tree symbol (node rows of the tree column, indented by level, when the grid has nodes), the
        ''' check box and what is left for image and text, inside the style's margins.
        ''' </summary>
        Private Sub CellParts(row As Integer, col As Integer, bounds As Rectangle, s As CellStyle, ByRef glyph As Rectangle, ByRef check As Rectangle, ByRef content As Rectangle)
            Dim m As Printing.Margins = s.Margins
            content = Rectangle.FromLTRB(bounds.Left + m.Left, bounds.Top + m.Top, bounds.Right - m.Right, bounds.Bottom - m.Bottom)
            glyph = Rectangle.Empty
            check = Rectangle.Empty
            If col = _tree.Column AndAlso _hasNodes AndAlso row >= _fixedRows AndAlso row < _rowLevel.Length Then
                Dim indent As Integer = _rowLevel(row) * GridTree.Indent
                ' Only the expand/collapse symbol is drawn in this stub. The Lines and ButtonBar
                ' flags have no effect here, while C1FlexGrid draws the connecting tree lines for
                ' Lines and a button bar for ButtonBar.
                If _rows(row)._isNode AndAlso (_tree.Style And TreeStyleFlags.Symbols) <> 0 Then
                    glyph = New Rectangle(content.Left + indent + 1, content.Top + (content.Height - GlyphSize) \ 2, GlyphSize, GlyphSize)
                End If
                content = Rectangle.FromLTRB(content.Left + indent + GridTree.Indent, content.Top, Math.Max(content.Left + indent + GridTree.Indent, content.Right), content.Bottom)
            End If
            If GetCellCheck(row, col) <> CheckEnum.None Then
                Dim boolOnly As Boolean = IsBoolColumn(col) AndAlso col <> _tree.Column
                Dim x As Integer = If(boolOnly, content.Left + (content.Width - CheckSize) \ 2, content.Left)
                check = New Rectangle(x, content.Top + (content.Height - CheckSize) \ 2, CheckSize, CheckSize)
                If Not boolOnly Then content = Rectangle.FromLTRB(check.Right + 3, content.Top, Math.Max(check.Right + 3, content.Right), content.Bottom)
            End If
        End Sub

        Private Sub DrawImageAndText(g As Graphics, rect As Rectangle, s As CellStyle, img As Image, text As String)
            Dim display As DisplayEnum = s.Display
            If img IsNot Nothing AndAlso display <> DisplayEnum.TextOnly AndAlso display <> DisplayEnum.None AndAlso rect.Width > 0 AndAlso rect.Height > 0 Then
                Dim size As Size = img.Size
                Dim align As String = s.ImageAlign.ToString()
                If display = DisplayEnum.Stack Then align = "Left" & align.Substring(If(align.StartsWith("Center"), 6, If(align.StartsWith("Right"), 5, 4)))
                Dim ir As Rectangle
                If s.ImageAlign = ImageAlignEnum.Stretch AndAlso display <> DisplayEnum.Stack Then
                    ir = rect
                Else
                    If s.ImageAlign = ImageAlignEnum.Scale OrElse size.Width > rect.Width OrElse size.Height > rect.Height Then
                        Dim f As Double = Math.Min(rect.Width / Math.Max(1, size.Width), rect.Height / Math.Max(1, size.Height))
                        size = New Size(Math.Max(1, CInt(size.Width * f)), Math.Max(1, CInt(size.Height * f)))
                        If align = "Scale" OrElse align = "Stretch" Then align = "CenterCenter"
                    End If
                    Dim x As Integer = rect.Left
                    If align.StartsWith("Center") Then x = rect.Left + (rect.Width - size.Width) \ 2
                    If align.StartsWith("Right") Then x = rect.Right - size.Width
                    Dim y As Integer = rect.Top + (rect.Height - size.Height) \ 2
                    If align.EndsWith("Top") Then y = rect.Top
                    If align.EndsWith("Bottom") Then y = rect.Bottom - size.Height
                    ir = New Rectangle(x, y, size.Width, size.Height)
                End If
                g.DrawImage(img, ir)
                If display = DisplayEnum.Stack Then rect = Rectangle.FromLTRB(ir.Right + 2, rect.Top, Math.Max(ir.Right + 2, rect.Right), rect.Bottom)
            End If
            If text.Length > 0 AndAlso display <> DisplayEnum.ImageOnly AndAlso display <> DisplayEnum.None Then
                TextRenderer.DrawText(g, text, s.Font, rect, If(Enabled, s.ForeColor, SystemColors.GrayText), TextFlags(s, text))
            End If
        End Sub

        ''' <summary>Text layout of a style; the General alignments put numbers right and other text left.</summary>
        Private Shared Function TextFlags(s As CellStyle, text As String) As TextFormatFlags
            Dim f As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding
            f = f Or If(s.WordWrap, TextFormatFlags.WordBreak, TextFormatFlags.SingleLine)
            Dim align As String = s.TextAlign.ToString()
            If align.StartsWith("General") Then align = If(IsNumeric(text), "Right", "Left") & align.Substring(7)
            If align.StartsWith("Center") Then f = f Or TextFormatFlags.HorizontalCenter
            If align.StartsWith("Right") Then f = f Or TextFormatFlags.Right
            If align.EndsWith("Center") Then f = f Or TextFormatFlags.VerticalCenter
            If align.EndsWith("Bottom") Then f = f Or TextFormatFlags.Bottom
            Return f
        End Function
#End Region

#Region "Mouse"
        ''' <summary>
        ''' Left button: a tree symbol opens or closes its node; a cell is selected (Shift extends the
        ''' selection), its check box toggled, or, when it was already the cursor cell (in Row mode:
        ''' the cursor row) and has a ComboList, edited; a double click raises BeforeDoubleClick (the cell is edited in
        ''' OnDoubleClick). The cursor moves before the MouseDown handlers run.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            EndEdit(True, False)
            If CanFocus AndAlso Not Focused Then Focus()
            Dim row, col As Integer
            HitTestCell(e.Location, row, col)
            Dim edit As Boolean = False
            If e.Button = MouseButtons.Left Then
                If e.Clicks >= 2 Then
                    Dim args As New BeforeMouseDownEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta)
                    RaiseEvent BeforeDoubleClick(Me, args)
                    _doubleClickRow = If(args.Cancel, -1, row)
                    _doubleClickCol = col
                ElseIf Not StartResize(e.Location) AndAlso row >= _fixedRows Then
                    Dim glyph, check, content As Rectangle
                    CellParts(row, col, CellRect(row, col), BuildStyle(row, col, False), glyph, check, content)
                    If glyph.Contains(e.Location) Then
                        _rows(row)._collapsed = Not _rows(row)._collapsed
                        Changed()
                    Else
                        Dim wasCursor As Boolean = row = _row AndAlso (col = _col OrElse _selectionMode = SelectionModeEnum.Row)
                        If col < _fixedCols Then
                            If _allowDragging = AllowDraggingEnum.Rows OrElse _allowDragging = AllowDraggingEnum.Both Then _dragRow = row
                            col = Math.Min(_fixedCols, _cols.Count - 1)
                        End If
                        If (Control.ModifierKeys And Keys.Shift) <> 0 AndAlso _selectionMode <> SelectionModeEnum.Cell AndAlso _row >= 0 Then
                            SetSelection(_row, _col, row, col, True)
                        Else
                            SetSelection(row, col, row, col, True)
                        End If
                        _selecting = True
                        If check.Contains(e.Location) AndAlso CanEditCell(row, col) Then
                            ToggleCheck(row, col)
                        ElseIf wasCursor AndAlso ComboItems(row, col) IsNot Nothing Then
                            edit = True
                        End If
                    End If
                End If
            End If
            MyBase.OnMouseDown(e)
            If edit AndAlso row >= 0 AndAlso row < _rows.Count AndAlso col < _cols.Count Then BeginEdit(row, col, Nothing)
        End Sub

        ''' <summary>The DoubleClick handlers run first; the double-clicked cell is edited when they opened no editor.</summary>
        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            Dim row As Integer = _doubleClickRow
            _doubleClickRow = -1
            If row >= 0 AndAlso _editor Is Nothing AndAlso row < _rows.Count AndAlso _doubleClickCol < _cols.Count Then BeginEdit(row, _doubleClickCol, Nothing)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            Dim row, col As Integer
            HitTestCell(e.Location, row, col)
            If _resizeCol >= 0 Then
                _cols(_resizeCol).Width = Math.Max(1, _resizeSize + e.X - _resizeFrom)
            ElseIf _resizeRow >= 0 Then
                _rows(_resizeRow).Height = Math.Max(1, _resizeSize + e.Y - _resizeFrom)
            ElseIf _selecting AndAlso (Control.MouseButtons And MouseButtons.Left) <> 0 Then
                If row >= _fixedRows AndAlso col >= _fixedCols AndAlso _selectionMode <> SelectionModeEnum.Cell AndAlso _dragRow < 0 Then SetSelection(_row, _col, row, col, True)
            Else
                _selecting = False
                If Control.MouseButtons = MouseButtons.None AndAlso AllowResizing <> AllowResizingEnum.None Then
                    Dim c, r As Integer
                    Dim onEdge As Boolean = ResizeTarget(e.Location, c, r)
                    If onEdge OrElse _resizeCursor Then Cursor = If(Not onEdge, Cursors.Default, If(c >= 0, Cursors.VSplit, Cursors.HSplit))
                    _resizeCursor = onEdge
                End If
            End If
            If row <> _enterRow OrElse col <> _enterCol Then MoveMouseCell(row, col)
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _resizeCol = -1
            _resizeRow = -1
            _selecting = False
            If _dragRow >= 0 Then
                Dim row, col As Integer
                HitTestCell(e.Location, row, col)
                Dim from As Integer = _dragRow
                _dragRow = -1
                If row >= _fixedRows AndAlso row <> from AndAlso from < _rows.Count Then
                    _rows.Move(from, row)
                    SetSelection(row, _col, row, _col, True)
                    RaiseEvent AfterDragRow(Me, New DragRowColEventArgs(from, col, row))
                End If
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MoveMouseCell(-1, -1)
            If _resizeCursor Then
                Cursor = Cursors.Default
                _resizeCursor = False
            End If
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            ScrollTo(_scrollX, _scrollY - Math.Sign(e.Delta) * 3 * Math.Max(1, _rows.DefaultSize))
            MyBase.OnMouseWheel(e)
        End Sub

        Private Sub MoveMouseCell(row As Integer, col As Integer)
            Dim oldRow As Integer = _enterRow
            Dim oldCol As Integer = _enterCol
            _enterRow = row
            _enterCol = col
            If oldRow >= 0 AndAlso oldCol >= 0 AndAlso (oldRow <> row OrElse oldCol <> col) Then RaiseEvent MouseLeaveCell(Me, New RowColEventArgs(oldRow, oldCol))
            If row >= 0 AndAlso col >= 0 AndAlso (oldRow <> row OrElse oldCol <> col) Then RaiseEvent MouseEnterCell(Me, New RowColEventArgs(row, col))
        End Sub

        ''' <summary>A column's right edge in the fixed rows, or a row's bottom edge in the fixed columns, that AllowResizing lets the user drag.</summary>
        Private Function ResizeTarget(p As Point, ByRef col As Integer, ByRef row As Integer) As Boolean
            col = -1
            row = -1
            If AllowResizing = AllowResizingEnum.None Then Return False
            EnsureLayout()
            If p.Y >= _area.Top AndAlso p.Y < _area.Top + _fixedH AndAlso (AllowResizing = AllowResizingEnum.Columns OrElse AllowResizing = AllowResizingEnum.Both) Then
                For Each c As Integer In _shownCols
                    Dim rc As Rectangle = CellRect(_shownRows(0), c)
                    If Math.Abs(p.X - rc.Right) <= ResizeZone AndAlso rc.Right <= _area.Right Then col = c
                Next
            End If
            If col < 0 AndAlso p.X >= _area.Left AndAlso p.X < _area.Left + _fixedW AndAlso (AllowResizing = AllowResizingEnum.Rows OrElse AllowResizing = AllowResizingEnum.Both) Then
                For Each r As Integer In _shownRows
                    Dim rc As Rectangle = CellRect(r, _shownCols(0))
                    If Math.Abs(p.Y - rc.Bottom) <= ResizeZone AndAlso rc.Bottom <= _area.Bottom Then row = r
                Next
            End If
            Return col >= 0 OrElse row >= 0
        End Function

        Private Function StartResize(p As Point) As Boolean
            Dim c, r As Integer
            If Not ResizeTarget(p, c, r) Then Return False
            _resizeCol = c
            _resizeRow = r
            _resizeFrom = If(c >= 0, p.X, p.Y)
            _resizeSize = If(c >= 0, _colW(c), _rowH(r))
            Return True
        End Function

        Private Function CanEditCell(row As Integer, col As Integer) As Boolean
            Return AllowEditing AndAlso row >= _rows.Fixed AndAlso row < _rows.Count AndAlso col >= 0 AndAlso col < _cols.Count AndAlso
                   _rows(row).AllowEditing AndAlso _cols(col).AllowEditing
        End Function

        ''' <summary>Cycles the check box: Checked and Unchecked, or TSChecked, TSUnchecked and TSGrayed; then raises AfterEdit.</summary>
        Private Sub ToggleCheck(row As Integer, col As Integer)
            Dim nextState As CheckEnum
            Select Case GetCellCheck(row, col)
                Case CheckEnum.Checked : nextState = CheckEnum.Unchecked
                Case CheckEnum.Unchecked, CheckEnum.Grayed : nextState = CheckEnum.Checked
                Case CheckEnum.TSChecked : nextState = CheckEnum.TSUnchecked
                Case CheckEnum.TSUnchecked : nextState = CheckEnum.TSGrayed
                Case CheckEnum.TSGrayed : nextState = CheckEnum.TSChecked
                Case Else : Return
            End Select
            SetCellCheck(row, col, nextState)
            AddedByUser(row)
            RaiseEvent AfterEdit(Me, New RowColEventArgs(row, col))
        End Sub

        ''' <summary>A user change to the add-new row makes it a row of its own; a new empty one follows.</summary>
        Private Sub AddedByUser(row As Integer)
            If row < _rows.Count AndAlso _rows(row)._isNew Then
                _rows(row)._isNew = False
                RowsChanged()
            End If
        End Sub
#End Region

#Region "Keys"
        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown, Keys.Enter
                    Return True
                Case Keys.Tab
                    Return KeyActionTab <> KeyActionEnum.None AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>Arrows, page and Home/End keys move the cursor (Shift extends), Enter and Tab act as KeyActionEnter and KeyActionTab say, F2 edits, Space toggles a check box.</summary>
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim extend As Boolean = e.Shift AndAlso _selectionMode <> SelectionModeEnum.Cell
            Dim page As Integer = Math.Max(1, (_area.Height - _fixedH) \ Math.Max(1, _rows.DefaultSize))
            Select Case e.KeyCode
                Case Keys.Up : MoveCursor(-1, 0, extend)
                Case Keys.Down : MoveCursor(1, 0, extend)
                Case Keys.Left : MoveCursor(0, -1, extend)
                Case Keys.Right : MoveCursor(0, 1, extend)
                Case Keys.PageUp : MoveCursor(-page, 0, extend)
                Case Keys.PageDown : MoveCursor(page, 0, extend)
                Case Keys.Home : MoveCursor(If(e.Control, -_rows.Count, 0), -_cols.Count, extend)
                Case Keys.End : MoveCursor(If(e.Control, _rows.Count, 0), _cols.Count, extend)
                Case Keys.Enter : DoKeyAction(KeyActionEnter, e.Shift)
                Case Keys.Tab : DoKeyAction(KeyActionTab, e.Shift)
                Case Keys.F2 : BeginEdit(_row, _col, Nothing)
                Case Keys.Space
                    If _row >= 0 AndAlso _col >= 0 AndAlso GetCellCheck(_row, _col) <> CheckEnum.None AndAlso CanEditCell(_row, _col) Then ToggleCheck(_row, _col)
                Case Else : Return
            End Select
            e.Handled = True
        End Sub

        ''' <summary>Typing a character in an editable cell starts the editor with it.</summary>
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse _row < 0 OrElse _col < 0 Then Return
            If GetCellCheck(_row, _col) <> CheckEnum.None Then Return
            e.Handled = BeginEdit(_row, _col, e.KeyChar.ToString())
        End Sub

        ''' <summary>Moves the cursor (or with extend the selection's far corner) over shown rows and columns below and right of the fixed ones.</summary>
        Private Sub MoveCursor(dRow As Integer, dCol As Integer, extend As Boolean)
            EnsureLayout()
            Dim rows As List(Of Integer) = _shownRows.FindAll(Function(i) i >= _fixedRows)
            Dim cols As List(Of Integer) = _shownCols.FindAll(Function(i) i >= _fixedCols)
            If rows.Count = 0 OrElse cols.Count = 0 Then Return
            Dim fromRow As Integer = If(extend AndAlso _rowSel >= 0, _rowSel, _row)
            Dim fromCol As Integer = If(extend AndAlso _colSel >= 0, _colSel, _col)
            Dim ri As Integer = rows.IndexOf(fromRow)
            Dim ci As Integer = cols.IndexOf(fromCol)
            If ri < 0 Then ri = If(dRow >= 0, -1, rows.Count)
            If ci < 0 Then ci = If(dCol > 0, -1, 0)
            Dim row As Integer = rows(Math.Max(0, Math.Min(rows.Count - 1, ri + dRow)))
            Dim col As Integer = cols(Math.Max(0, Math.Min(cols.Count - 1, ci + dCol)))
            If extend Then SetSelection(_row, _col, row, col, True) Else SetSelection(row, col, row, col, True)
            ShowCell(row, col)
        End Sub

        ''' <summary>MoveDown goes one row down; MoveAcross goes right and on to the next row; MoveAcrossOut leaves the grid after its last cell.</summary>
        Private Sub DoKeyAction(action As KeyActionEnum, back As Boolean)
            Dim step1 As Integer = If(back, -1, 1)
            Select Case action
                Case KeyActionEnum.MoveDown
                    MoveCursor(step1, 0, False)
                Case KeyActionEnum.MoveAcross, KeyActionEnum.MoveAcrossOut
                    EnsureLayout()
                    Dim cols As List(Of Integer) = _shownCols.FindAll(Function(i) i >= _fixedCols)
                    Dim rows As List(Of Integer) = _shownRows.FindAll(Function(i) i >= _fixedRows)
                    Dim ci As Integer = cols.IndexOf(_col) + step1
                    If ci >= 0 AndAlso ci < cols.Count Then
                        MoveCursor(0, step1, False)
                    ElseIf rows.IndexOf(_row) + step1 >= 0 AndAlso rows.IndexOf(_row) + step1 < rows.Count Then
                        MoveCursor(step1, If(back, _cols.Count, -_cols.Count), False)
                    ElseIf action = KeyActionEnum.MoveAcrossOut AndAlso Parent IsNot Nothing Then
                        Parent.SelectNextControl(Me, Not back, True, True, True)
                    End If
                Case Else
                    If Parent IsNot Nothing Then Parent.SelectNextControl(Me, Not back, True, True, True)
            End Select
        End Sub
#End Region

#Region "Editor"
        ''' <summary>Opens the editor on the cell when the grid, its row and its column allow editing.</summary>
        Public Function StartEditing(row As Integer, col As Integer) As Boolean
            Return BeginEdit(row, col, Nothing)
        End Function

        ''' <summary>As StartEditing(row, col); a printable key replaces the cell's text, a space or control key keeps it.</summary>
        Public Function StartEditing(row As Integer, col As Integer, key As Char) As Boolean
            Return BeginEdit(row, col, If(Char.IsControl(key) OrElse Char.IsWhiteSpace(key), Nothing, key.ToString()))
        End Function

        ''' <summary>The cell's drop-down items; Nothing when it has no ComboList, none when the list is blank (nothing to choose).</summary>
        Private Function ComboItems(row As Integer, col As Integer) As String()
            Dim list As String = BuildStyle(row, col, False).ComboList
            If String.IsNullOrEmpty(list) Then Return Nothing
            If list.Trim().Length = 0 Then Return New String() {}
            ' The list is split on every bar, and the editor opened from it is always a fixed
            ' drop-down list. A leading bar therefore yields an empty first item, and "..."
            ' becomes a single item. In C1FlexGrid a leading bar makes the combo editable, and
            ' "..." shows an ellipsis button instead of a list.
            Return list.Split("|"c)
        End Function

        Private Function BeginEdit(row As Integer, col As Integer, typed As String) As Boolean
            EndEdit(True, False)
            If Not CanEditCell(row, col) OrElse GetCellCheck(row, col) <> CheckEnum.None Then Return False
            Dim items As String() = ComboItems(row, col)
            If items IsNot Nothing AndAlso items.Length = 0 Then Return False
            SetSelection(row, col, row, col, True)
            Dim rect As Rectangle = Rectangle.Intersect(GetCellRect(row, col, True), _area)
            If rect.Width <= 2 OrElse rect.Height <= 2 Then Return False
            Dim s As CellStyle = BuildStyle(row, col, False)
            s.Overlay(_styles("Editor"), False)
            Dim text As String = GetDataDisplay(row, col)
            Dim editor As Control
            ' Only a borderless text box or a drop-down list is ever opened here. C1FlexGrid also
            ' chooses its editor by the column's data type (for example, a date picker for date
            ' columns) and applies EditMask, neither of which this stub does.
            If items IsNot Nothing Then
                Dim combo As New ComboBox()
                combo.DropDownStyle = ComboBoxStyle.DropDownList
                combo.Items.AddRange(items)
                combo.SelectedIndex = Array.IndexOf(items, text)
                AddHandler combo.SelectionChangeCommitted, Sub(sender, e) EndEdit(True, True)
                AddHandler combo.DropDownClosed, Sub(sender, e) If sender Is _editor Then EndEdit(True, True)
                editor = combo
            Else
                Dim box As New TextBox()
                box.BorderStyle = System.Windows.Forms.BorderStyle.None
                box.Multiline = s.WordWrap
                box.Text = If(typed, text)
                AddHandler box.PreviewKeyDown, Sub(sender, e) If e.KeyCode = Keys.Tab Then e.IsInputKey = True
                editor = box
            End If
            editor.Font = s.Font
            editor.ForeColor = s.ForeColor
            editor.BackColor = If(s.BackColor.A = 255, s.BackColor, SystemColors.Window)
            editor.Bounds = Rectangle.Inflate(rect, -1, -1)
            AddHandler editor.KeyDown, AddressOf EditorKeyDown
            AddHandler editor.KeyUp, AddressOf EditorKeyUp
            AddHandler editor.Leave, AddressOf EditorLeave
            _editor = editor
            _editRow = row
            _editCol = col
            Controls.Add(editor)
            editor.BringToFront()
            editor.Focus()
            If TypeOf editor Is TextBox Then
                Dim box As TextBox = CType(editor, TextBox)
                If typed Is Nothing Then box.SelectAll() Else box.Select(box.TextLength, 0)
            Else
                CType(editor, ComboBox).DroppedDown = True
            End If
            Invalidate()
            Return True
        End Function

        ''' <summary>Closes the editor; commit stores its text in the cell and raises AfterEdit with the cursor on that cell.</summary>
        Private Sub EndEdit(commit As Boolean, refocus As Boolean)
            Dim editor As Control = _editor
            If editor Is Nothing Then Return
            _editor = Nothing
            Dim text As String = editor.Text
            Dim row As Integer = _editRow
            Dim col As Integer = _editCol
            Dim hadFocus As Boolean = editor.ContainsFocus
            editor.Visible = False
            Controls.Remove(editor)
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf editor.Dispose)) Else editor.Dispose()
            If refocus AndAlso hadFocus AndAlso CanFocus Then Focus()
            Invalidate()
            If Not commit OrElse row >= _rows.Count OrElse col >= _cols.Count Then Return
            SetRowData(_rows(row), col, text)
            If text.Length > 0 Then AddedByUser(row)
            SetSelection(row, col, row, col, False)
            RaiseEvent AfterEdit(Me, New RowColEventArgs(row, col))
        End Sub

        ''' <summary>KeyDownEdit first; then Escape cancels, Enter and Tab commit and move on, Up and Down leave a one-line editor.</summary>
        Private Sub EditorKeyDown(sender As Object, e As KeyEventArgs)
            If sender IsNot _editor Then Return
            Dim args As New KeyEditEventArgs(_editRow, _editCol, e.KeyData)
            RaiseEvent KeyDownEdit(Me, args)
            If args.Handled OrElse sender IsNot _editor Then
                e.Handled = True
                Return
            End If
            Dim oneLine As Boolean = TypeOf sender Is TextBox AndAlso Not CType(sender, TextBox).Multiline
            Select Case e.KeyCode
                Case Keys.Escape
                    EndEdit(False, True)
                Case Keys.Enter
                    EndEdit(True, True)
                    DoKeyAction(KeyActionEnter, e.Shift)
                Case Keys.Tab
                    EndEdit(True, True)
                    DoKeyAction(If(KeyActionTab = KeyActionEnum.None, KeyActionEnum.MoveAcross, KeyActionTab), e.Shift)
                Case Keys.Up, Keys.Down
                    If Not oneLine Then Return
                    EndEdit(True, True)
                    MoveCursor(If(e.KeyCode = Keys.Up, -1, 1), 0, False)
                Case Else
                    Return
            End Select
            e.Handled = True
            e.SuppressKeyPress = True
        End Sub

        Private Sub EditorKeyUp(sender As Object, e As KeyEventArgs)
            If sender Is _editor Then RaiseEvent KeyUpEdit(Me, New KeyEditEventArgs(_editRow, _editCol, e.KeyData))
        End Sub

        ''' <summary>Focus leaving the editor commits it; when it left the grid too, the grid's LostFocus follows.</summary>
        Private Sub EditorLeave(sender As Object, e As EventArgs)
            If sender IsNot _editor Then Return
            EndEdit(True, False)
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf RaiseLostFocusIfGone))
        End Sub
#End Region

    End Class

End Namespace
