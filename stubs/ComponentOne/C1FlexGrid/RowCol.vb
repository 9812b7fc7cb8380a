' Stand-in for the ComponentOne grid (C1.Win.C1FlexGrid), written from this program's own calls:
' rows, columns, their collections, and the outline tree (nodes) built from node rows.
Namespace C1.Win.C1FlexGrid

    ''' <summary>What rows and columns share: user data, style, visibility, editing and merging flags.</summary>
    Public MustInherit Class RowCol
        Friend _grid As C1FlexGridBase
        ''' <summary>Height or width in pixels; -1 means the collection's DefaultSize.</summary>
        Friend _size As Integer = -1
        Private _style As CellStyle
        Private _visible As Boolean = True
        Private _allowEditing As Boolean = True
        Private _allowMerging As Boolean

        Public Property UserData As Object

        ''' <summary>The style given to this row or column, or Nothing.</summary>
        Public Property Style As CellStyle
            Get
                Return _style
            End Get
            Set(value As CellStyle)
                _style = value
                Changed()
            End Set
        End Property

        ''' <summary>This row's or column's own style, made on first use, so a property set on it changes only this row or column.</summary>
        Public ReadOnly Property StyleDisplay As CellStyle
            Get
                If _style Is Nothing Then
                    _style = New CellStyle(If(_grid Is Nothing, Nothing, _grid.Styles), "")
                End If
                Return _style
            End Get
        End Property

        ''' <summary>Drop-down items ("a|b|c") for editing the cells of this row or column.</summary>
        Public Property ComboList As String
            Get
                Return StyleDisplay.ComboList
            End Get
            Set(value As String)
                StyleDisplay.ComboList = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property

        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(value As Boolean)
                _allowEditing = value
            End Set
        End Property

        Public Property AllowMerging As Boolean
            Get
                Return _allowMerging
            End Get
            Set(value As Boolean)
                _allowMerging = value
                Changed()
            End Set
        End Property

        Public MustOverride ReadOnly Property Index As Integer

        Friend Sub Changed()
            If _grid IsNot Nothing Then _grid.Changed()
        End Sub
    End Class

    ''' <summary>A grid row. Its cells are kept with it, so they move with the row when rows are sorted or moved.</summary>
    Public Class Row
        Inherits RowCol

        Friend ReadOnly _cells As New Dictionary(Of Column, CellData)
        Friend _isNode As Boolean
        Friend _level As Integer
        Friend _collapsed As Boolean
        Friend _nodeKey As Object
        ''' <summary>The empty row kept at the end while AllowAddNew is on.</summary>
        Friend _isNew As Boolean
        Friend _selected As Boolean

        Public Property Height As Integer
            Get
                If _size >= 0 Then Return _size
                Return If(_grid Is Nothing, 0, _grid.Rows.DefaultSize)
            End Get
            Set(value As Integer)
                _size = Math.Max(0, value)
                Changed()
            End Set
        End Property

        Default Public Property Item(col As Integer) As Object
            Get
                Dim cd As CellData = _grid.FindCell(Me, col, False)
                Return If(cd Is Nothing, Nothing, cd.Data)
            End Get
            Set(value As Object)
                _grid.SetRowData(Me, col, value)
            End Set
        End Property

        Default Public Property Item(colName As String) As Object
            Get
                Return Item(_grid.Cols(colName).Index)
            End Get
            Set(value As Object)
                Item(_grid.Cols(colName).Index) = value
            End Set
        End Property

        ''' <summary>A node row opens a group: the rows below it, up to the next node of the same or a lower level.</summary>
        Public Property IsNode As Boolean
            Get
                Return _isNode
            End Get
            Set(value As Boolean)
                _isNode = value
                Changed()
            End Set
        End Property

        ''' <summary>The node of a node row; for any other row the node of the group it belongs to, or Nothing.</summary>
        Public ReadOnly Property Node As Node
            Get
                If _grid Is Nothing Then Return Nothing
                If _isNode Then Return New Node(Me)
                Dim items As List(Of Row) = _grid.Rows._items
                For i As Integer = items.IndexOf(Me) - 1 To 0 Step -1
                    If items(i)._isNode Then Return New Node(items(i))
                Next
                Return Nothing
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return _selected OrElse (_grid IsNot Nothing AndAlso _grid.IsRowSelected(Index))
            End Get
            Set(value As Boolean)
                _selected = value
                Changed()
            End Set
        End Property

        ''' <summary>Visible and not inside a collapsed node.</summary>
        Public ReadOnly Property IsVisible As Boolean
            Get
                Return _grid IsNot Nothing AndAlso _grid.RowShown(Index)
            End Get
        End Property

        Public Overrides ReadOnly Property Index As Integer
            Get
                Return If(_grid Is Nothing, -1, _grid.Rows._items.IndexOf(Me))
            End Get
        End Property
    End Class

    ''' <summary>A grid column, addressed by index or by Name.</summary>
    Public Class Column
        Inherits RowCol

        Private _name As String = ""
        Private _caption As String = ""
        Private _dataType As Type
        ''' <summary>Style laid over the column's fixed cells (ColumnInfo's StyleFixed).</summary>
        Friend _styleFixed As CellStyle

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = If(value, "")
            End Set
        End Property

        ''' <summary>The heading: the column's cell in the first fixed row when there is one.</summary>
        Public Property Caption As String
            Get
                If _grid IsNot Nothing AndAlso _grid.Rows.Fixed > 0 AndAlso _grid.Rows.Count > 0 Then
                    Dim v As Object = _grid.Rows(0)(Index)
                    If v IsNot Nothing Then Return v.ToString()
                End If
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                If _grid IsNot Nothing AndAlso _grid.Rows.Fixed > 0 AndAlso _grid.Rows.Count > 0 Then _grid.Rows(0)(Index) = value
                Changed()
            End Set
        End Property

        Public Property Width As Integer
            Get
                If _size >= 0 Then Return _size
                Return If(_grid Is Nothing, 0, _grid.Cols.DefaultSize)
            End Get
            Set(value As Integer)
                _size = Math.Max(0, value)
                Changed()
            End Set
        End Property

        ''' <summary>Type the cells are converted to; Boolean columns show check boxes.</summary>
        Friend Property DataType As Type
            Get
                Return _dataType
            End Get
            Set(value As Type)
                _dataType = value
                Changed()
            End Set
        End Property

        Public Property ImageAlign As ImageAlignEnum
            Get
                Return StyleDisplay.ImageAlign
            End Get
            Set(value As ImageAlignEnum)
                StyleDisplay.ImageAlign = value
            End Set
        End Property

        Public Overrides ReadOnly Property Index As Integer
            Get
                Return If(_grid Is Nothing, -1, _grid.Cols._items.IndexOf(Me))
            End Get
        End Property
    End Class

    ''' <summary>The node of a node row: its level, whether its group is shown, and its key.</summary>
    Public Class Node
        Private ReadOnly _row As Row

        Friend Sub New(row As Row)
            _row = row
        End Sub

        Public Property Level As Integer
            Get
                Return _row._level
            End Get
            Set(value As Integer)
                _row._level = Math.Max(0, value)
                _row.Changed()
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return Not _row._collapsed
            End Get
            Set(value As Boolean)
                _row._collapsed = Not value
                _row.Changed()
            End Set
        End Property

        Public Property Key As Object
            Get
                Return _row._nodeKey
            End Get
            Set(value As Object)
                _row._nodeKey = value
            End Set
        End Property

        ''' <summary>The node row's cell in the tree column.</summary>
        Public Property Data As Object
            Get
                Return _row(Math.Max(0, _row._grid.Tree.Column))
            End Get
            Set(value As Object)
                _row(Math.Max(0, _row._grid.Tree.Column)) = value
            End Set
        End Property

        ''' <summary>Expands the nodes above this one and scrolls its row into view.</summary>
        Public Sub EnsureVisible()
            Dim grid As C1FlexGridBase = _row._grid
            If grid Is Nothing Then Return
            Dim items As List(Of Row) = grid.Rows._items
            Dim index As Integer = items.IndexOf(_row)
            Dim level As Integer = _row._level
            For i As Integer = index - 1 To 0 Step -1
                If level = 0 Then Exit For
                If items(i)._isNode AndAlso items(i)._level < level Then
                    items(i)._collapsed = False
                    level = items(i)._level
                End If
            Next
            grid.Changed()
            grid.ShowCell(index, Math.Max(0, grid.Tree.Column))
        End Sub
    End Class

    ''' <summary>Outline settings: the column that shows the tree and how it is drawn.</summary>
    Public Class GridTree
        Friend Const Indent As Integer = 12
        Private ReadOnly _grid As C1FlexGridBase
        Private _column As Integer = -1
        Private _style As TreeStyleFlags = TreeStyleFlags.Complete

        Friend Sub New(grid As C1FlexGridBase)
            _grid = grid
        End Sub

        ''' <summary>Column that shows the outline; -1 shows none.</summary>
        Public Property Column As Integer
            Get
                Return _column
            End Get
            Set(value As Integer)
                _column = value
                _grid.Changed()
            End Set
        End Property

        Public Property Style As TreeStyleFlags
            Get
                Return _style
            End Get
            Set(value As TreeStyleFlags)
                _style = value
                _grid.Changed()
            End Set
        End Property

        ''' <summary>Expands the nodes above the given level and collapses those at it and below.</summary>
        Public Sub Show(level As Integer)
            For Each r As Row In _grid.Rows._items
                If r._isNode Then r._collapsed = r._level >= level
            Next
            _grid.Changed()
        End Sub
    End Class

    ''' <summary>What the row and column collections share: count, fixed count, default size, removing and moving.</summary>
    Public MustInherit Class RowColCollection(Of T As RowCol)
        Implements IEnumerable(Of T)

        Friend ReadOnly _grid As C1FlexGridBase
        Friend ReadOnly _items As New List(Of T)
        Private _fixed As Integer
        Private _defaultSize As Integer

        Friend Sub New(grid As C1FlexGridBase, fixedCount As Integer, defaultSize As Integer)
            _grid = grid
            _fixed = fixedCount
            _defaultSize = defaultSize
        End Sub

        Friend MustOverride Function NewItem() As T
        Friend MustOverride Sub OnChanged()

        Public Overridable Property Count As Integer
            Get
                Return _items.Count
            End Get
            Set(value As Integer)
                Resize(value)
                OnChanged()
            End Set
        End Property

        ''' <summary>Number of leading rows or columns that stay in place and show the Fixed style.</summary>
        Public Property Fixed As Integer
            Get
                Return _fixed
            End Get
            Set(value As Integer)
                _fixed = Math.Max(0, value)
                OnChanged()
            End Set
        End Property

        Public Property DefaultSize As Integer
            Get
                Return _defaultSize
            End Get
            Set(value As Integer)
                _defaultSize = Math.Max(0, value)
                _grid.Changed()
            End Set
        End Property

        Public Sub Remove(index As Integer)
            RemoveAt(index)
            OnChanged()
        End Sub

        ''' <summary>Removes count items from index on; a count of 0 or less removes nothing.</summary>
        Public Sub RemoveRange(index As Integer, count As Integer)
            For i As Integer = Math.Min(index + count, _items.Count) - 1 To Math.Max(0, index) Step -1
                RemoveAt(i)
            Next
            OnChanged()
        End Sub

        ''' <summary>Moves the item at indexOld so that it ends up at indexNew.</summary>
        Public Sub Move(indexOld As Integer, indexNew As Integer)
            Dim item As T = _items(indexOld)
            _items.RemoveAt(indexOld)
            _items.Insert(Math.Max(0, Math.Min(indexNew, _items.Count)), item)
            OnChanged()
        End Sub

        Friend Sub Resize(count As Integer)
            While _items.Count < count
                Insert(_items.Count, NewItem())
            End While
            While _items.Count > Math.Max(0, count)
                RemoveAt(_items.Count - 1)
            End While
        End Sub

        Friend Sub Insert(index As Integer, item As T)
            item._grid = _grid
            _items.Insert(index, item)
        End Sub

        Friend Sub RemoveAt(index As Integer)
            _items(index)._grid = Nothing
            _items.RemoveAt(index)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return New List(Of T)(_items).GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class RowCollection
        Inherits RowColCollection(Of Row)

        Friend Sub New(grid As C1FlexGridBase)
            MyBase.New(grid, 1, 17)
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return _items(index)
            End Get
        End Property

        ''' <summary>Counts the add-new row too, which stays last while AllowAddNew is on.</summary>
        Public Overrides Property Count As Integer
            Get
                Return _items.Count
            End Get
            Set(value As Integer)
                Dim template As Row = _items.Find(Function(r) r._isNew)
                If template IsNot Nothing Then RemoveAt(_items.IndexOf(template))
                Resize(If(_grid.AllowAddNew, value - 1, value))
                OnChanged()
            End Set
        End Property

        Friend Overrides Function NewItem() As Row
            Return New Row()
        End Function

        Friend Overrides Sub OnChanged()
            _grid.RowsChanged()
        End Sub
    End Class

    Public Class ColumnCollection
        Inherits RowColCollection(Of Column)

        Friend Sub New(grid As C1FlexGridBase)
            MyBase.New(grid, 1, 75)
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return _items(index)
            End Get
        End Property

        ''' <summary>The column of that Name (case is ignored when no exact match exists).</summary>
        Default Public ReadOnly Property Item(name As String) As Column
            Get
                Dim i As Integer = IndexOf(name)
                If i < 0 Then Throw New ArgumentException("The grid has no column named '" & name & "'.", "name")
                Return _items(i)
            End Get
        End Property

        Public Function IndexOf(name As String) As Integer
            Dim i As Integer = _items.FindIndex(Function(c) String.Equals(c.Name, name, StringComparison.Ordinal))
            If i < 0 Then i = _items.FindIndex(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
            Return i
        End Function

        Friend Overrides Function NewItem() As Column
            Return New Column()
        End Function

        Friend Overrides Sub OnChanged()
            _grid.ColsChanged()
        End Sub

        ''' <summary>
        ''' Reads ColumnInfo: "count,fixed,0,0,0,defaultWidth,Columns:" then "index{Key:Value;...}"
        ''' entries separated by tabs. Keys: Width, Name, Caption, Visible, AllowEditing, DataType,
        ''' TextAlign, ImageAlign, Style, StyleFixed; others are ignored, as are bad entries.
        ''' </summary>
        Friend Sub ParseInfo(info As String)
            If String.IsNullOrEmpty(info) Then Return
            Dim at As Integer = info.IndexOf("Columns:", StringComparison.Ordinal)
            Try
                Dim head As String() = If(at >= 0, info.Substring(0, at), info).Split(","c)
                Dim n As Integer
                If head.Length > 0 AndAlso Integer.TryParse(head(0).Trim(), n) Then Count = n
                If head.Length > 1 AndAlso Integer.TryParse(head(1).Trim(), n) Then Fixed = n
                If head.Length > 5 AndAlso Integer.TryParse(head(5).Trim(), n) AndAlso n > 0 Then DefaultSize = n
            Catch ex As Exception
                ' An unreadable head keeps the columns as they are.
            End Try
            If at < 0 Then Return
            For Each entry As String In info.Substring(at + 8).Split(ChrW(9))
                Try
                    Dim open As Integer = entry.IndexOf("{"c)
                    Dim index As Integer
                    If open <= 0 OrElse Not Integer.TryParse(entry.Substring(0, open).Trim(), index) Then Continue For
                    If index < 0 OrElse index >= _items.Count Then Continue For
                    Dim col As Column = _items(index)
                    Dim close As Integer = entry.LastIndexOf("}"c)
                    If close < open Then close = entry.Length
                    For Each kv As KeyValuePair(Of String, String) In InfoText.SplitPairs(entry.Substring(open + 1, close - open - 1))
                        Try
                            Select Case kv.Key.ToLowerInvariant()
                                Case "width" : col.Width = CInt(kv.Value)
                                Case "name" : col.Name = kv.Value
                                Case "caption" : col.Caption = kv.Value
                                Case "visible" : col.Visible = Boolean.Parse(kv.Value)
                                Case "allowediting" : col.AllowEditing = Boolean.Parse(kv.Value)
                                Case "datatype" : col.DataType = Type.GetType(kv.Value, False)
                                Case "textalign" : col.StyleDisplay.TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), kv.Value, True), TextAlignEnum)
                                Case "imagealign" : col.ImageAlign = CType([Enum].Parse(GetType(ImageAlignEnum), kv.Value, True), ImageAlignEnum)
                                Case "style" : col.StyleDisplay.ParseText(kv.Value)
                                Case "stylefixed"
                                    If col._styleFixed Is Nothing Then col._styleFixed = New CellStyle(_grid.Styles, "")
                                    col._styleFixed.ParseText(kv.Value)
                            End Select
                        Catch ex As Exception
                            ' A value the column cannot take is left out.
                        End Try
                    Next
                Catch ex As Exception
                    ' A malformed entry is left out.
                End Try
            Next
            _grid.Changed()
        End Sub
    End Class

End Namespace
