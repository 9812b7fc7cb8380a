' Plain stand-in for Microsoft Word as driven through NetOffice.WordApi: a host program that can't
' be had here. Tables: a grid of cells, each cell a story of its own, with the borders and heading
' rows the program sets. The stand-in lays nothing out, so fitting columns changes nothing.
Imports System.Runtime.InteropServices
Imports NetOffice.WordApi.Enums

Namespace NetOffice.WordApi

    Public Class Tables
        ''' <summary>Puts a new empty table in place of the range.</summary>
        Public Function Add(Range As Range, NumRows As Integer, NumColumns As Integer, Optional DefaultTableBehavior As Object = Nothing, Optional AutoFitBehavior As Object = Nothing) As Table
            ' DefaultTableBehavior and AutoFitBehavior are ignored in this stub, whereas Word uses
            ' them to choose the new table's default formatting and how its columns are fitted.
            Dim story As Story = Range.Story
            Dim table As New Table(story.Document, NumRows, NumColumns)
            Dim format As CharFormat = story.FormatFor(Range.Start, Range.End)
            story.Delete(Range.Start, Range.End)
            story.InsertObject(Range.Start, table, format)
            Return table
        End Function
    End Class

    Public Class Table
        Friend Parent As Story
        Friend ReadOnly Cells As New List(Of List(Of Story))()
        Friend ReadOnly HeadingRows As New HashSet(Of Integer)()
        Private ReadOnly pBorders As New Borders()
        Private ReadOnly pRowBorders As New Dictionary(Of Integer, Borders)()

        Friend Sub New(document As Document, rows As Integer, columns As Integer)
            ' Only counts below 1 are rejected here; Word also rejects a table of more than 63
            ' columns, which this stub accepts.
            If rows < 1 OrElse columns < 1 Then Throw New COMException("The number must be between 1 and 63.")
            For r As Integer = 1 To rows
                Cells.Add(NewRow(document, columns))
            Next
        End Sub

        Friend Shared Function NewRow(document As Document, columns As Integer) As List(Of Story)
            Dim row As New List(Of Story)()
            For c As Integer = 1 To columns
                row.Add(New Story(document, WdStoryType.wdMainTextStory))
            Next
            Return row
        End Function

        Friend Function CellStory(row As Integer, column As Integer) As Story
            If row < 1 OrElse row > Cells.Count OrElse column < 1 OrElse column > Cells(row - 1).Count Then
                Throw New COMException("The requested member of the collection does not exist.")
            End If
            Return Cells(row - 1)(column - 1)
        End Function

        Friend Function RowBorders(row As Integer) As Borders
            Dim found As Borders = Nothing
            If Not pRowBorders.TryGetValue(row, found) Then
                found = New Borders()
                pRowBorders.Add(row, found)
            End If
            Return found
        End Function

        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return New Cell(CellStory(Row, Column))
        End Function

        Public ReadOnly Property Borders As Borders
            Get
                Return pBorders
            End Get
        End Property

        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows(Me)
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns(Me)
            End Get
        End Property

        ''' <summary>The table in its story; its fonts and paragraph formats reach every cell.</summary>
        Public ReadOnly Property Range As Range
            Get
                Dim pos As Integer = Parent.PositionOf(Me)
                Return New Range(Parent, pos, pos + 1) With {.Scope = Cells.SelectMany(Function(r) r).ToList()}
            End Get
        End Property
    End Class

    Public Class Cell
        Private ReadOnly pStory As Story

        Friend Sub New(story As Story)
            pStory = story
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(pStory, 0, pStory.Length)
            End Get
        End Property
    End Class

    Public Class Rows
        Private ReadOnly pTable As Table

        Friend Sub New(table As Table)
            pTable = table
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pTable.Cells.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Row
            Get
                pTable.CellStory(Index, 1)
                Return New Row(pTable, Index)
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

        Public ReadOnly Property Borders As Borders
            Get
                Return pTable.RowBorders(pIndex)
            End Get
        End Property

        ''' <summary>True repeats the row at the top of each page the table spans.</summary>
        Public Property HeadingFormat As Boolean
            Get
                Return pTable.HeadingRows.Contains(pIndex)
            End Get
            Set(value As Boolean)
                If value Then pTable.HeadingRows.Add(pIndex) Else pTable.HeadingRows.Remove(pIndex)
            End Set
        End Property

        Public ReadOnly Property Range As Range
            Get
                Dim pos As Integer = pTable.Parent.PositionOf(pTable)
                Return New Range(pTable.Parent, pos, pos + 1) With {.Scope = pTable.Cells(pIndex - 1).ToList()}
            End Get
        End Property
    End Class

    Public Class Columns
        Private ReadOnly pTable As Table

        Friend Sub New(table As Table)
            pTable = table
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As Column
            Get
                pTable.CellStory(1, Index)
                Return New Column()
            End Get
        End Property
    End Class

    Public Class Column
        ''' <summary>Widths come from a layout the stand-in does not make, so there is nothing to fit.</summary>
        Public Sub AutoFit()
        End Sub
    End Class

    ''' <summary>The borders of a table or a row: on or off, colours and widths, and single borders by side.</summary>
    Public Class Borders
        Private ReadOnly pSides As New Dictionary(Of WdBorderType, Border)()

        ''' <summary>
        ''' Setting Enable here only stores the number; in Word it switches the borders of the table
        ''' or row on or off for every side at once, and the single borders read back accordingly.
        ''' </summary>
        Public Property Enable As Integer
        Public Property InsideColor As WdColor
        Public Property OutsideColor As WdColor
        Public Property InsideLineWidth As WdLineWidth
        Public Property OutsideLineWidth As WdLineWidth

        Default Public ReadOnly Property Item(Index As WdBorderType) As Border
            Get
                Dim side As Border = Nothing
                If Not pSides.TryGetValue(Index, side) Then
                    side = New Border()
                    pSides.Add(Index, side)
                End If
                Return side
            End Get
        End Property

        Friend Function Side(index As WdBorderType) As Border
            Dim found As Border = Nothing
            pSides.TryGetValue(index, found)
            Return found
        End Function
    End Class

    Public Class Border
        Public Property LineWidth As WdLineWidth
    End Class

End Namespace
