' Plain stand-in for Microsoft PowerPoint as driven through NetOffice.PowerPointApi: a host program
' that can't be had here. Tables on slides: cells with text frames, column widths, row heights,
' bottom borders of rows and the table style.
Imports System.Runtime.InteropServices
Imports NetOffice.PowerPointApi.Enums

Namespace NetOffice.PowerPointApi

    Public Class Table
        Friend ReadOnly CellRows As New List(Of List(Of Cell))()
        Friend ReadOnly ColumnWidths As New List(Of Single)()
        Friend ReadOnly RowHeights As New List(Of Single)()
        Friend ReadOnly BottomBorders As New List(Of LineFormat)()
        ''' <summary>The style applied, by its id; empty for none.</summary>
        Friend StyleID As String = ""

        Friend Sub New()
        End Sub

        ''' <summary>Rows and columns of even size filling the given width and height.</summary>
        Friend Sub New(rows As Integer, columns As Integer, width As Single, height As Single)
            If rows < 1 OrElse columns < 1 Then Throw New COMException("A table needs at least one row and one column.")
            For c As Integer = 1 To columns
                ColumnWidths.Add(width / columns)
            Next
            For r As Integer = 1 To rows
                AddRow(height / rows)
            Next
        End Sub

        Friend Sub AddRow(height As Single)
            Dim row As New List(Of Cell)()
            For c As Integer = 1 To ColumnWidths.Count
                row.Add(New Cell(New TextFrame(New TextFormat())))
            Next
            CellRows.Add(row)
            RowHeights.Add(height)
            BottomBorders.Add(New LineFormat())
        End Sub

        Public Function Cell(Row As Integer, Column As Integer) As Cell
            If Row < 1 OrElse Row > CellRows.Count OrElse Column < 1 OrElse Column > ColumnWidths.Count Then
                Throw New COMException("The cell (" & Row & ", " & Column & ") is not in the table.")
            End If
            Return CellRows(Row - 1)(Column - 1)
        End Function

        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns(Me)
            End Get
        End Property

        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows(Me)
            End Get
        End Property

        ''' <summary>Records the table style; the stand-in draws nothing, so it changes no text.</summary>
        Public Sub ApplyStyle(Optional StyleID As String = "", Optional SaveFormatting As Boolean = False)
            Me.StyleID = StyleID
        End Sub

        Friend Function Clone() As Table
            Dim copy As New Table() With {.StyleID = StyleID}
            copy.ColumnWidths.AddRange(ColumnWidths)
            copy.RowHeights.AddRange(RowHeights)
            For r As Integer = 0 To CellRows.Count - 1
                copy.CellRows.Add(CellRows(r).Select(Function(c) New Cell(c.Shape.Frame.Clone())).ToList())
                copy.BottomBorders.Add(New LineFormat() With {.Weight = BottomBorders(r).Weight})
            Next
            Return copy
        End Function
    End Class

    Public Class Cell
        Private ReadOnly pShape As Shape

        Friend Sub New(frame As TextFrame)
            pShape = New Shape("Cell") With {.Frame = frame}
        End Sub

        ''' <summary>The cell as a shape with a text frame.</summary>
        Public ReadOnly Property Shape As Shape
            Get
                Return pShape
            End Get
        End Property
    End Class

    Public Class Columns
        Private ReadOnly pTable As Table

        Friend Sub New(table As Table)
            pTable = table
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pTable.ColumnWidths.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Column
            Get
                pTable.Cell(1, Index)
                Return New Column(pTable, Index - 1)
            End Get
        End Property
    End Class

    Public Class Column
        Private ReadOnly pTable As Table
        Private ReadOnly pIndex As Integer

        Friend Sub New(table As Table, index As Integer)
            pTable = table
            pIndex = index
        End Sub

        ''' <summary>Width in points.</summary>
        Public Property Width As Single
            Get
                Return pTable.ColumnWidths(pIndex)
            End Get
            Set(value As Single)
                pTable.ColumnWidths(pIndex) = value
            End Set
        End Property
    End Class

    Public Class Rows
        Private ReadOnly pTable As Table

        Friend Sub New(table As Table)
            pTable = table
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pTable.CellRows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Row
            Get
                pTable.Cell(Index, 1)
                Return New Row(pTable, Index - 1)
            End Get
        End Property
    End Class

    Public Class Row
        Private ReadOnly pTable As Table
        Private ReadOnly pIndex As Integer

        Friend Sub New(table As Table, index As Integer)
            pTable = table
            pIndex = index
        End Sub

        ''' <summary>Height in points; 0 asks for the least height the text needs.</summary>
        Public Property Height As Single
            Get
                Return pTable.RowHeights(pIndex)
            End Get
            Set(value As Single)
                ' The height is stored exactly as given, 0 included, and read back unchanged.
                ' PowerPoint instead grows a row to fit its text, so reading the height there
                ' gives the height the row really has.
                pTable.RowHeights(pIndex) = value
            End Set
        End Property

        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(pTable.BottomBorders(pIndex))
            End Get
        End Property
    End Class

    ''' <summary>The cells of a row, for their borders.</summary>
    Public Class CellRange
        Private ReadOnly pBottom As LineFormat

        Friend Sub New(bottom As LineFormat)
            pBottom = bottom
        End Sub

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(pBottom)
            End Get
        End Property
    End Class

    Public Class Borders
        Private ReadOnly pBottom As LineFormat

        Friend Sub New(bottom As LineFormat)
            pBottom = bottom
        End Sub

        Default Public ReadOnly Property Item(BorderType As PpBorderType) As LineFormat
            Get
                ' The border type is ignored: every type gives the row's one bottom line, which
                ' all its cells share. PowerPoint gives the border of the type asked for.
                Return pBottom
            End Get
        End Property
    End Class

    Public Class LineFormat
        ''' <summary>Line width in points; 0 for no line.</summary>
        Public Property Weight As Single
    End Class

End Namespace
