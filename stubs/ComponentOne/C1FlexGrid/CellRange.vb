' Stand-in for the ComponentOne grid (C1.Win.C1FlexGrid), written from this program's own calls:
' a rectangular block of cells of a grid.
Namespace C1.Win.C1FlexGrid

    ''' <summary>Cells r1..r2 by c1..c2 of a grid. Data and Style set every cell of the block.</summary>
    Public Class CellRange
        Private ReadOnly _grid As C1FlexGridBase
        Friend r1 As Integer = -1
        Friend c1 As Integer = -1
        Friend r2 As Integer = -1
        Friend c2 As Integer = -1

        Public Sub New()
        End Sub

        Friend Sub New(grid As C1FlexGridBase, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            _grid = grid
            r1 = Math.Min(row1, row2)
            r2 = Math.Max(row1, row2)
            c1 = Math.Min(col1, col2)
            c2 = Math.Max(col1, col2)
        End Sub

        ''' <summary>The top left cell's data; setting it fills the cells of the block that exist.</summary>
        Public Property Data As Object
            Get
                If _grid Is Nothing OrElse r1 < 0 OrElse c1 < 0 Then Return Nothing
                Return _grid.GetData(r1, c1)
            End Get
            Set(value As Object)
                If _grid Is Nothing OrElse r1 < 0 OrElse c1 < 0 Then Return
                For r As Integer = r1 To Math.Min(r2, _grid.Rows.Count - 1)
                    For c As Integer = c1 To Math.Min(c2, _grid.Cols.Count - 1)
                        _grid.SetData(r, c, value)
                    Next
                Next
            End Set
        End Property

        ''' <summary>The top left cell's own style; setting it gives every existing cell of the block that style.</summary>
        Public Property Style As CellStyle
            Get
                If _grid Is Nothing OrElse r1 < 0 OrElse c1 < 0 Then Return Nothing
                Return _grid.GetCellStyle(r1, c1)
            End Get
            Set(value As CellStyle)
                If _grid Is Nothing OrElse r1 < 0 OrElse c1 < 0 Then Return
                For r As Integer = r1 To Math.Min(r2, _grid.Rows.Count - 1)
                    For c As Integer = c1 To Math.Min(c2, _grid.Cols.Count - 1)
                        _grid.SetCellStyle(r, c, value)
                    Next
                Next
            End Set
        End Property

        ''' <summary>The style the top left cell is shown with (a copy).</summary>
        Public ReadOnly Property StyleDisplay As CellStyle
            Get
                If _grid Is Nothing Then Return Nothing
                Return _grid.GetCellStyleDisplay(r1, c1)
            End Get
        End Property
    End Class

End Namespace
