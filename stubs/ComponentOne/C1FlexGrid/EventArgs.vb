' Stand-in for the ComponentOne grid (C1.Win.C1FlexGrid), written from this program's own calls:
' the argument types of the grid's events. All derive from System.EventArgs.
Namespace C1.Win.C1FlexGrid

    ''' <summary>A cell of the grid, for AfterEdit, MouseEnterCell and MouseLeaveCell.</summary>
    Public Class RowColEventArgs
        Inherits EventArgs

        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer

        Public Sub New(row As Integer, col As Integer)
            _row = row
            _col = col
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public Property Cancel As Boolean
    End Class

    ''' <summary>The arguments of AfterSelChange.</summary>
    Public Class RangeEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>A row dragged by its fixed header cell: Row is where it was, Position where it went.</summary>
    Public Class DragRowColEventArgs
        Inherits EventArgs

        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer
        Private ReadOnly _position As Integer

        Public Sub New(row As Integer, col As Integer, position As Integer)
            _row = row
            _col = col
            _position = position
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public ReadOnly Property Position As Integer
            Get
                Return _position
            End Get
        End Property
    End Class

    ''' <summary>The mouse press that is about to act on the grid, for BeforeDoubleClick.</summary>
    Public Class BeforeMouseDownEventArgs
        Inherits MouseEventArgs

        Public Sub New(button As MouseButtons, clicks As Integer, x As Integer, y As Integer, delta As Integer)
            MyBase.New(button, clicks, x, y, delta)
        End Sub

        ''' <summary>Set to keep the grid from starting the editor.</summary>
        Public Property Cancel As Boolean
    End Class

    ''' <summary>A key pressed or released in the cell editor, for KeyDownEdit and KeyUpEdit.</summary>
    Public Class KeyEditEventArgs
        Inherits KeyEventArgs

        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer

        Public Sub New(row As Integer, col As Integer, keyData As Keys)
            MyBase.New(keyData)
            _row = row
            _col = col
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One cell about to be painted. Style, Text and Image are this drawing's own copies; DrawCell
    ''' paints the requested parts with them. Handled keeps the grid from painting the cell itself.
    ''' </summary>
    Public Class OwnerDrawCellEventArgs
        Inherits EventArgs

        Private ReadOnly _grid As C1FlexGridBase
        Private ReadOnly _graphics As Graphics
        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer
        Private ReadOnly _bounds As Rectangle

        Friend Sub New(grid As C1FlexGridBase, graphics As Graphics, row As Integer, col As Integer, bounds As Rectangle, style As CellStyle, text As String, image As Image)
            _grid = grid
            _graphics = graphics
            _row = row
            _col = col
            _bounds = bounds
            Me.Style = style
            Me.Text = text
            Me.Image = image
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public ReadOnly Property Bounds As Rectangle
            Get
                Return _bounds
            End Get
        End Property

        Public ReadOnly Property Graphics As Graphics
            Get
                Return _graphics
            End Get
        End Property

        Public Property Style As CellStyle
        Public Property Text As String
        Public Property Image As Image
        Public Property Handled As Boolean

        Public Sub DrawCell()
            DrawCell(DrawCellFlags.All)
        End Sub

        Public Sub DrawCell(flags As DrawCellFlags)
            _grid.DrawCellParts(Me, flags)
        End Sub
    End Class

End Namespace
