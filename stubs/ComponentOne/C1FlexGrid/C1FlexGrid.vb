' Stand-in for the ComponentOne grid control (C1.Win.C1FlexGrid.C1FlexGrid and its base
' C1FlexGridBase), written from this program's own calls: the cell storage, the selection, the
' layout texts, sorting and finding, and the events. Painting, scrolling, mouse, keys and the cell
' editor are in GridView.vb.
Imports System.ComponentModel

Namespace C1.Win.C1FlexGrid

    ''' <summary>What one cell holds besides its row and column.</summary>
    Friend Class CellData
        Public Data As Object
        Public Style As CellStyle
        Public Image As Image
        Public Check As CheckEnum
        Public UserData As Object
    End Class

    Public Class C1FlexGrid
        Inherits C1FlexGridBase
    End Class

    ''' <summary>
    ''' A grid of rows and columns. Row and Col are the cursor cell, RowSel and ColSel the other corner
    ''' of the selection (RowSel -1 selects nothing). Rows.Fixed and Cols.Fixed leading rows and
    ''' columns are headers. With AllowAddNew an empty row is kept last; editing it adds a new one.
    ''' </summary>
    Partial Public MustInherit Class C1FlexGridBase
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>Guards cells and styles: a worker thread of the program restyles cells while the grid paints.</summary>
        Friend ReadOnly _sync As New Object
        Private ReadOnly _rows As RowCollection
        Private ReadOnly _cols As ColumnCollection
        Private ReadOnly _styles As CellStyleCollection
        Private ReadOnly _tree As GridTree
        Private _row As Integer = -1
        Private _col As Integer = -1
        Private _rowSel As Integer = -1
        Private _colSel As Integer = -1
        Private _selectionMode As SelectionModeEnum = SelectionModeEnum.Default
        Private _allowAddNew As Boolean
        Private _allowDragging As AllowDraggingEnum = AllowDraggingEnum.Columns
        Private _allowMerging As AllowMergingEnum = AllowMergingEnum.None
        Private _dropMode As DropModeEnum = DropModeEnum.None
        Private _clipSeparators As String = ChrW(9) & ChrW(13)
        Private _styleInfo As String = ""
        Private _columnInfo As String = ""
        Private _renderer As C1FlexGridRenderer

        Public Sub New()
            _styles = New CellStyleCollection(Me)
            _tree = New GridTree(Me)
            _rows = New RowCollection(Me)
            _cols = New ColumnCollection(Me)
            _cols.Resize(10)
            _rows.Resize(1)
            InitializeView()
        End Sub

#Region "Events"
        ''' <summary>A cell was changed by the editor or by a click on its check box.</summary>
        Public Event AfterEdit As EventHandler(Of RowColEventArgs)
        ''' <summary>A double click is about to start the editor; Cancel keeps it from starting.</summary>
        Public Event BeforeDoubleClick As EventHandler(Of BeforeMouseDownEventArgs)
        ''' <summary>Row, Col, RowSel or ColSel changed, by the user or by the program.</summary>
        Public Event SelChange As EventHandler
        Public Event AfterSelChange As EventHandler(Of RangeEventArgs)
        ''' <summary>A cell is about to be painted; set Handled after painting it yourself.</summary>
        Public Event OwnerDrawCell As EventHandler(Of OwnerDrawCellEventArgs)
        ''' <summary>A row was dragged to another place by its fixed header cell.</summary>
        Public Event AfterDragRow As EventHandler(Of DragRowColEventArgs)
        Public Event KeyDownEdit As EventHandler(Of KeyEditEventArgs)
        Public Event KeyUpEdit As EventHandler(Of KeyEditEventArgs)
        Public Event MouseEnterCell As EventHandler(Of RowColEventArgs)
        Public Event MouseLeaveCell As EventHandler(Of RowColEventArgs)
#End Region

#Region "Collections and settings"
        Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return _cols
            End Get
        End Property

        Public ReadOnly Property Styles As CellStyleCollection
            Get
                Return _styles
            End Get
        End Property

        Public ReadOnly Property Tree As GridTree
            Get
                Return _tree
            End Get
        End Property

        Public Property SelectionMode As SelectionModeEnum
            Get
                Return _selectionMode
            End Get
            Set(value As SelectionModeEnum)
                _selectionMode = value
                SetSelection(_row, _col, _rowSel, _colSel, False)
                Changed()
            End Set
        End Property

        ''' <summary>Keeps an empty row at the end of the grid; editing it turns it into a row and adds a new empty one.</summary>
        Public Property AllowAddNew As Boolean
            Get
                Return _allowAddNew
            End Get
            Set(value As Boolean)
                _allowAddNew = value
                RowsChanged()
            End Set
        End Property

        Public Property AllowEditing As Boolean = True
        Public Property AllowResizing As AllowResizingEnum = AllowResizingEnum.Columns
        Public Property AllowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
        Public Property ShowSortPosition As ShowSortPositionEnum = ShowSortPositionEnum.None
        Public Property EditOptions As EditFlags = EditFlags.None
        Public Property KeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
        Public Property KeyActionTab As KeyActionEnum = KeyActionEnum.None

        ''' <summary>Rows lets a row be dragged to another place by its fixed header cell.</summary>
        Public Property AllowDragging As AllowDraggingEnum
            Get
                Return _allowDragging
            End Get
            Set(value As AllowDraggingEnum)
                _allowDragging = value
            End Set
        End Property

        ''' <summary>Free joins neighbouring cells with equal text in rows whose AllowMerging is set.</summary>
        Public Property AllowMerging As AllowMergingEnum
            Get
                Return _allowMerging
            End Get
            Set(value As AllowMergingEnum)
                _allowMerging = value
                Changed()
            End Set
        End Property

        ''' <summary>Manual lets the program take drops through DragEnter and DragDrop.</summary>
        Public Property DropMode As DropModeEnum
            Get
                Return _dropMode
            End Get
            Set(value As DropModeEnum)
                _dropMode = value
                AllowDrop = value <> DropModeEnum.None
            End Set
        End Property

        ''' <summary>First character: cell separator of AddItem; second: row separator.</summary>
        Public Property ClipSeparators As String
            Get
                Return _clipSeparators
            End Get
            Set(value As String)
                _clipSeparators = If(String.IsNullOrEmpty(value), ChrW(9) & ChrW(13), value)
            End Set
        End Property

        ''' <summary>Draws the cells in a theme's colours; Nothing draws them plainly.</summary>
        Public Property Renderer As C1FlexGridRenderer
            Get
                Return _renderer
            End Get
            Set(value As C1FlexGridRenderer)
                _renderer = value
                Changed()
            End Set
        End Property

        ''' <summary>The styles as text: "Name{Key:Value;...}" entries separated by tabs (see CellStyleCollection.ParseInfo).</summary>
        Public Property StyleInfo As String
            Get
                Return _styleInfo
            End Get
            Set(value As String)
                _styleInfo = If(value, "")
                _styles.ParseInfo(_styleInfo)
                Changed()
            End Set
        End Property

        ''' <summary>The columns as text: "count,fixed,0,0,0,width,Columns:" and per column "index{Key:Value;...}" (see ColumnCollection.ParseInfo).</summary>
        Public Property ColumnInfo As String
            Get
                Return _columnInfo
            End Get
            Set(value As String)
                _columnInfo = If(value, "")
                _cols.ParseInfo(_columnInfo)
            End Set
        End Property
#End Region

#Region "Cells"
        Default Public Property Item(row As Integer, col As Integer) As Object
            Get
                Return GetData(row, col)
            End Get
            Set(value As Object)
                SetData(row, col, value)
            End Set
        End Property

        Default Public Property Item(row As Integer, colName As String) As Object
            Get
                Return GetData(row, _cols(colName).Index)
            End Get
            Set(value As Object)
                SetData(row, _cols(colName).Index, value)
            End Set
        End Property

        Public Function GetData(row As Integer, col As Integer) As Object
            Dim cd As CellData = FindCell(_rows(row), col, False)
            Return If(cd Is Nothing, Nothing, cd.Data)
        End Function

        Public Sub SetData(row As Integer, col As Integer, value As Object)
            SetRowData(_rows(row), col, value)
        End Sub

        ''' <summary>The cell's value as text, as it is shown.</summary>
        Public Function GetDataDisplay(row As Integer, col As Integer) As String
            Dim v As Object = GetData(row, col)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Return v.ToString()
        End Function

        ''' <summary>The cell's record of a row; Nothing when the cell holds nothing yet and create is False.</summary>
        Friend Function FindCell(r As Row, col As Integer, create As Boolean) As CellData
            Dim column As Column = _cols(col)
            Dim cd As CellData = Nothing
            SyncLock _sync
                If Not r._cells.TryGetValue(column, cd) AndAlso create Then
                    cd = New CellData()
                    r._cells(column) = cd
                End If
            End SyncLock
            Return cd
        End Function

        ''' <summary>Stores a value, converted to the column's DataType when it has one and the value converts.</summary>
        Friend Sub SetRowData(r As Row, col As Integer, value As Object)
            Dim type As Type = _cols(col).DataType
            If type IsNot Nothing AndAlso value IsNot Nothing AndAlso Not type.IsInstanceOfType(value) Then
                Try
                    If type Is GetType(Boolean) AndAlso TypeOf value Is String Then
                        Dim text As String = CStr(value).Trim()
                        value = text.Length > 0 AndAlso (text = "1" OrElse String.Equals(text, "True", StringComparison.OrdinalIgnoreCase) OrElse text = "-1")
                    Else
                        value = Convert.ChangeType(value, type, Globalization.CultureInfo.CurrentCulture)
                    End If
                Catch ex As Exception
                    ' A value the column type cannot take is kept as it is.
                End Try
            End If
            FindCell(r, col, True).Data = value
            Changed()
        End Sub

        ''' <summary>Adds a row at the end (above the add-new row) with the cells split at ClipSeparators' first character.</summary>
        Public Function AddItem(item As String) As Row
            Dim index As Integer = _rows.Count
            If _allowAddNew AndAlso index > 0 AndAlso _rows(index - 1)._isNew Then index -= 1
            Return AddItem(item, index)
        End Function

        ''' <summary>Inserts a row at index with the cells split at ClipSeparators' first character; extra parts are dropped.</summary>
        Public Function AddItem(item As String, index As Integer) As Row
            Dim r As New Row()
            _rows.Insert(Math.Max(0, Math.Min(index, _rows.Count)), r)
            If item IsNot Nothing Then
                Dim parts As String() = item.Split(_clipSeparators(0))
                For c As Integer = 0 To Math.Min(parts.Length, _cols.Count) - 1
                    SetRowData(r, c, parts(c))
                Next
            End If
            RowsChanged()
            Return r
        End Function

        Public Sub RemoveItem(index As Integer)
            _rows.Remove(index)
        End Sub

        Public Sub SetCellImage(row As Integer, col As Integer, newImage As Image)
            FindCell(_rows(row), col, True).Image = newImage
            Changed()
        End Sub

        Public Function GetCellImage(row As Integer, col As Integer) As Image
            Dim cd As CellData = FindCell(_rows(row), col, False)
            Return If(cd Is Nothing, Nothing, cd.Image)
        End Function

        ''' <summary>Gives the cell a check box; in a Boolean column the cell's value is set instead.</summary>
        Public Sub SetCellCheck(row As Integer, col As Integer, check As CheckEnum)
            If IsBoolColumn(col) Then
                SetData(row, col, check = CheckEnum.Checked OrElse check = CheckEnum.TSChecked)
            Else
                FindCell(_rows(row), col, True).Check = check
                Changed()
            End If
        End Sub

        ''' <summary>The cell's check box; a Boolean column shows its value as one.</summary>
        Public Function GetCellCheck(row As Integer, col As Integer) As CheckEnum
            Dim cd As CellData = FindCell(_rows(row), col, False)
            If cd IsNot Nothing AndAlso cd.Check <> CheckEnum.None Then Return cd.Check
            If IsBoolColumn(col) Then
                Dim v As Object = If(cd Is Nothing, Nothing, cd.Data)
                Return If(TypeOf v Is Boolean AndAlso CBool(v), CheckEnum.Checked, CheckEnum.Unchecked)
            End If
            Return CheckEnum.None
        End Function

        Private Function IsBoolColumn(col As Integer) As Boolean
            Return _cols(col).DataType Is GetType(Boolean)
        End Function

        Public Sub SetUserData(row As Integer, col As Integer, userData As Object)
            FindCell(_rows(row), col, True).UserData = userData
        End Sub

        Public Function GetUserData(row As Integer, col As Integer) As Object
            Dim cd As CellData = FindCell(_rows(row), col, False)
            Return If(cd Is Nothing, Nothing, cd.UserData)
        End Function

        Public Sub SetCellStyle(row As Integer, col As Integer, newStyle As CellStyle)
            FindCell(_rows(row), col, True).Style = newStyle
            Changed()
        End Sub

        Public Sub SetCellStyle(row As Integer, col As Integer, styleName As String)
            SetCellStyle(row, col, _styles(styleName))
        End Sub

        Friend Function GetCellStyle(row As Integer, col As Integer) As CellStyle
            Dim cd As CellData = FindCell(_rows(row), col, False)
            Return If(cd Is Nothing, Nothing, cd.Style)
        End Function

        ''' <summary>
        ''' The style the cell is shown with, not counting the selection, as a copy. A row not yet
        ''' in the grid gets the style a row added there would have.
        ''' </summary>
        Public Function GetCellStyleDisplay(row As Integer, col As Integer) As CellStyle
            Return BuildStyle(row, col, False)
        End Function

        ''' <summary>
        ''' Normal, then Fixed (header cells) or Alternate (every second row), the column's style
        ''' (StyleFixed in header rows), the row's, NewRow for the add-new row, the cell's, and with
        ''' the selection Highlight and Focus, whose translucent back colours are blended.
        ''' </summary>
        Friend Function BuildStyle(row As Integer, col As Integer, withSelection As Boolean) As CellStyle
            Dim s As New CellStyle(Nothing, "")
            SyncLock _sync
                Dim r As Row = If(row < _rows.Count, _rows(row), Nothing)
                Dim column As Column = _cols(col)
                s.CopyResolved(_styles.Normal)
                Dim fixedRow As Boolean = row < _rows.Fixed
                If fixedRow OrElse col < _cols.Fixed Then
                    s.Overlay(_styles.Fixed, False)
                ElseIf (row - _rows.Fixed) Mod 2 = 1 Then
                    s.Overlay(_styles.Alternate, False)
                End If
                s.Overlay(If(fixedRow, column._styleFixed, column.Style), False)
                If r Is Nothing Then Return s
                s.Overlay(r.Style, False)
                If r._isNew Then s.Overlay(_styles("NewRow"), False)
                Dim cd As CellData = Nothing
                If r._cells.TryGetValue(column, cd) Then s.Overlay(cd.Style, False)
                If withSelection AndAlso ShowsHighlight() AndAlso IsCellSelected(row, col) Then
                    s.Overlay(_styles.Highlight, True)
                    If row = _row AndAlso col = _col Then s.Overlay(_styles.Focus, True)
                End If
            End SyncLock
            Return s
        End Function

        Public Function GetCellRange(row As Integer, col As Integer) As CellRange
            Return New CellRange(Me, row, col, row, col)
        End Function

        Public Function GetCellRange(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer) As CellRange
            Return New CellRange(Me, row1, col1, row2, col2)
        End Function
#End Region

#Region "Selection"
        Public Property Row As Integer
            Get
                Return _row
            End Get
            Set(value As Integer)
                SetSelection(value, _col, value, _col, True)
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return _col
            End Get
            Set(value As Integer)
                SetSelection(_row, value, _rowSel, value, True)
            End Set
        End Property

        Public Property RowSel As Integer
            Get
                Return _rowSel
            End Get
            Set(value As Integer)
                SetSelection(_row, _col, value, _colSel, True)
            End Set
        End Property

        Public Property ColSel As Integer
            Get
                Return _colSel
            End Get
            Set(value As Integer)
                SetSelection(_row, _col, _rowSel, value, True)
            End Set
        End Property

        ''' <summary>The selected block, from the cursor cell to RowSel and ColSel.</summary>
        Public ReadOnly Property Selection As CellRange
            Get
                Return New CellRange(Me, _row, _col, _rowSel, _colSel)
            End Get
        End Property

        ''' <summary>Moves the cursor to the cell, selects just it and scrolls it into view.</summary>
        Public Overloads Sub [Select](row As Integer, col As Integer)
            SetSelection(row, col, row, col, True)
            ShowCell(_row, _col)
        End Sub

        Public Overloads Sub [Select](range As CellRange, show As Boolean)
            SetSelection(range.r1, range.c1, range.r2, range.c2, True)
            If show Then ShowCell(_row, _col)
        End Sub

        ''' <summary>Sets cursor and selection, kept inside the grid; raises SelChange and AfterSelChange when they change.</summary>
        Private Sub SetSelection(row As Integer, col As Integer, rowSel As Integer, colSel As Integer, raise As Boolean)
            Dim lastRow As Integer = _rows.Count - 1
            Dim lastCol As Integer = _cols.Count - 1
            row = Math.Max(-1, Math.Min(row, lastRow))
            col = Math.Max(-1, Math.Min(col, lastCol))
            rowSel = Math.Max(-1, Math.Min(rowSel, lastRow))
            colSel = Math.Max(-1, Math.Min(colSel, lastCol))
            If _selectionMode = SelectionModeEnum.Cell AndAlso rowSel >= 0 Then
                rowSel = row
                colSel = col
            End If
            If row = _row AndAlso col = _col AndAlso rowSel = _rowSel AndAlso colSel = _colSel Then Return
            _row = row
            _col = col
            _rowSel = rowSel
            _colSel = colSel
            Changed()
            If raise Then
                RaiseEvent SelChange(Me, EventArgs.Empty)
                RaiseEvent AfterSelChange(Me, New RangeEventArgs())
            End If
        End Sub

        ''' <summary>Inside the selection (RowSel -1 selects nothing), or the row's Selected flag is set.</summary>
        Friend Function IsCellSelected(row As Integer, col As Integer) As Boolean
            If row < _rows.Fixed OrElse col < _cols.Fixed Then Return False
            If _rows(row)._selected Then Return True
            If _row < 0 OrElse _rowSel < 0 Then Return False
            If row < Math.Min(_row, _rowSel) OrElse row > Math.Max(_row, _rowSel) Then Return False
            If _selectionMode = SelectionModeEnum.Row Then Return True
            Return col >= Math.Min(_col, _colSel) AndAlso col <= Math.Max(_col, _colSel)
        End Function

        Friend Function IsRowSelected(row As Integer) As Boolean
            Return row >= 0 AndAlso row < _rows.Count AndAlso IsCellSelected(row, Math.Max(_cols.Fixed, Math.Max(0, _col)))
        End Function
#End Region

#Region "Rows, sorting, finding"
        ''' <summary>
        ''' After rows were added, removed or moved: keeps the add-new row last, keeps the cursor
        ''' inside the grid and puts it on the first row when it had none.
        ''' </summary>
        Friend Sub RowsChanged()
            Dim items As List(Of Row) = _rows._items
            For i As Integer = 0 To items.Count - 2
                items(i)._isNew = False
            Next
            If items.Count > 0 AndAlso Not _allowAddNew Then items(items.Count - 1)._isNew = False
            If _allowAddNew AndAlso (items.Count = 0 OrElse Not items(items.Count - 1)._isNew) Then
                Dim template As New Row()
                template._isNew = True
                _rows.Insert(items.Count, template)
            End If
            Dim last As Integer = items.Count - 1
            _row = Math.Min(_row, last)
            _rowSel = Math.Min(_rowSel, last)
            If _row < 0 AndAlso last >= _rows.Fixed Then
                _row = _rows.Fixed
                _rowSel = _row
                If _col < 0 Then _col = Math.Min(_cols.Fixed, _cols.Count - 1)
                _colSel = _col
            End If
            Changed()
        End Sub

        Friend Sub ColsChanged()
            _col = Math.Min(_col, _cols.Count - 1)
            _colSel = Math.Min(_colSel, _cols.Count - 1)
            Changed()
        End Sub

        ''' <summary>
        ''' Sorts the rows below the fixed ones (not the add-new row) by a column. Node rows stay
        ''' where they are; the rows between two nodes are sorted among themselves, so every group
        ''' keeps its rows. Empty cells come first; equal cells keep their order.
        ''' </summary>
        Public Sub Sort(flags As SortFlags, col As Integer)
            Dim column As Column = _cols(col)
            Dim items As List(Of Row) = _rows._items
            Dim last As Integer = items.Count - 1
            If last >= 0 AndAlso items(last)._isNew Then last -= 1
            Dim sign As Integer = If((flags And SortFlags.Descending) <> 0, -1, 1)
            Dim start As Integer = Math.Min(_rows.Fixed, items.Count)
            While start <= last
                If items(start)._isNode Then
                    start += 1
                    Continue While
                End If
                Dim finish As Integer = start
                While finish < last AndAlso Not items(finish + 1)._isNode
                    finish += 1
                End While
                Dim group As List(Of Row) = items.GetRange(start, finish - start + 1)
                Dim keys As Object() = group.Select(Function(r) CellValue(r, column)).ToArray()
                Dim order As Integer() = Enumerable.Range(0, group.Count).ToArray()
                Array.Sort(order, Function(a, b)
                                      Dim result As Integer = CompareValues(keys(a), keys(b)) * sign
                                      Return If(result <> 0, result, a.CompareTo(b))
                                  End Function)
                For i As Integer = 0 To group.Count - 1
                    items(start + i) = group(order(i))
                Next
                start = finish + 1
            End While
            Changed()
        End Sub

        Private Function CellValue(r As Row, column As Column) As Object
            Dim cd As CellData = Nothing
            SyncLock _sync
                r._cells.TryGetValue(column, cd)
            End SyncLock
            Return If(cd Is Nothing, Nothing, cd.Data)
        End Function

        Private Shared Function CompareValues(a As Object, b As Object) As Integer
            Dim aEmpty As Boolean = a Is Nothing OrElse TypeOf a Is DBNull OrElse a.ToString().Length = 0
            Dim bEmpty As Boolean = b Is Nothing OrElse TypeOf b Is DBNull OrElse b.ToString().Length = 0
            If aEmpty OrElse bEmpty Then Return If(aEmpty, 0, 1) - If(bEmpty, 0, 1)
            If Not TypeOf a Is String AndAlso a.GetType() Is b.GetType() AndAlso TypeOf a Is IComparable Then Return CType(a, IComparable).CompareTo(b)
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase)
        End Function

        ''' <summary>
        ''' The first row from rowStart on whose shown text in col equals (fullMatch) or contains the
        ''' text; with wrap the search goes on from the first row below the fixed ones. -1 when none.
        ''' </summary>
        Public Function FindRow(strFind As String, rowStart As Integer, col As Integer, caseSensitive As Boolean, fullMatch As Boolean, wrap As Boolean) As Integer
            Dim comparison As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim count As Integer = _rows.Count
            Dim tried As Integer = 0
            Dim r As Integer = Math.Max(0, rowStart)
            While tried < count
                If r >= count Then
                    If Not wrap Then Exit While
                    r = Math.Min(_rows.Fixed, count - 1)
                End If
                Dim text As String = GetDataDisplay(r, col)
                If If(fullMatch, String.Equals(text, strFind, comparison), text.IndexOf(If(strFind, ""), comparison) >= 0) Then Return r
                r += 1
                tried += 1
            End While
            Return -1
        End Function
#End Region

#Region "Designer"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub
#End Region

    End Class

End Namespace
