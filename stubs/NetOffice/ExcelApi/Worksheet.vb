' Plain stand-in for a Microsoft Excel worksheet as driven through NetOffice.ExcelApi: Excel is a
' host program that can't be had here. A worksheet keeps the text and background colour of its
' cells; SaveAs writes them as UTF-8 XML:
'   <worksheet name="Sheet1">
'     <cell row="1" column="2" color="#FF0000">text</cell>
'   </worksheet>
Imports System.Globalization
Imports System.Text
Imports System.Xml

Namespace NetOffice.ExcelApi

    Public Class Worksheet
        Private ReadOnly pName As String
        Friend ReadOnly CellTable As New SortedDictionary(Of Long, Range)()

        Public Sub New(Optional name As String = "Sheet1")
            pName = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return pName
            End Get
        End Property

        ''' <summary>All cells; index it with (row, column), both from 1.</summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 0, 0)
            End Get
        End Property

        ''' <summary>The cells that hold text or a colour.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Return Cells
            End Get
        End Property

        ''' <summary>Writes the cells that hold text or a colour, row by row.</summary>
        Public Sub SaveAs(Filename As String)
            Dim settings As New XmlWriterSettings() With {.Encoding = New UTF8Encoding(False), .Indent = True}
            Using writer As XmlWriter = XmlWriter.Create(Filename, settings)
                WriteTo(writer)
            End Using
        End Sub

        Friend Sub WriteTo(writer As XmlWriter)
            writer.WriteStartElement("worksheet")
            writer.WriteAttributeString("name", pName)
            For Each cell As Range In CellTable.Values
                writer.WriteStartElement("cell")
                writer.WriteAttributeString("row", cell.RowIndex.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("column", cell.ColumnIndex.ToString(CultureInfo.InvariantCulture))
                If TypeOf cell.Interior.Color Is Color Then
                    Dim color As Color = DirectCast(cell.Interior.Color, Color)
                    writer.WriteAttributeString("color", "#" & color.R.ToString("X2") & color.G.ToString("X2") & color.B.ToString("X2"))
                ElseIf cell.Interior.Color IsNot Nothing Then
                    writer.WriteAttributeString("color", Convert.ToString(cell.Interior.Color, CultureInfo.InvariantCulture))
                End If
                writer.WriteString(cell.ID)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End Sub
    End Class

    ''' <summary>A cell, or with row and column 0 all cells of the sheet.</summary>
    Public Class Range
        Implements IEnumerable
        Private ReadOnly pSheet As Worksheet
        Friend ReadOnly RowIndex As Integer
        Friend ReadOnly ColumnIndex As Integer
        Private ReadOnly pInterior As New Interior()

        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer)
            pSheet = sheet
            RowIndex = row
            ColumnIndex = column
        End Sub

        ''' <summary>The cell at (row, column), counted from 1 within this range.</summary>
        Default Public ReadOnly Property Item(RowIndex As Object, ColumnIndex As Object) As Range
            Get
                Dim row As Integer = Me.RowIndex + CInt(RowIndex) - If(Me.RowIndex > 0, 1, 0)
                Dim column As Integer = Me.ColumnIndex + CInt(ColumnIndex) - If(Me.ColumnIndex > 0, 1, 0)
                If row < 1 OrElse column < 1 Then Throw New ArgumentOutOfRangeException(NameOf(RowIndex), "Rows and columns count from 1.")
                Dim key As Long = CLng(row) << 32 Or column
                Dim cell As Range = Nothing
                If Not pSheet.CellTable.TryGetValue(key, cell) Then
                    cell = New Range(pSheet, row, column)
                    pSheet.CellTable.Add(key, cell)
                End If
                Return cell
            End Get
        End Property

        ''' <summary>The text the cell holds.</summary>
        Public Property ID As String = ""

        ''' <summary>The cell's value: its text.</summary>
        Public Property Value As Object
            Get
                Return ID
            End Get
            Set(value As Object)
                ID = If(value Is Nothing, "", Convert.ToString(value, CultureInfo.InvariantCulture))
            End Set
        End Property

        ''' <summary>The cells of this range.</summary>
        Public ReadOnly Property Cells As Range
            Get
                Return Me
            End Get
        End Property

        ''' <summary>For the range of all cells, each cell that holds something; else the cell itself.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            If RowIndex = 0 Then Return New List(Of Range)(pSheet.CellTable.Values).GetEnumerator()
            Return New Range() {Me}.GetEnumerator()
        End Function

        Public ReadOnly Property Interior As Interior
            Get
                Return pInterior
            End Get
        End Property
    End Class

    Public Class Interior
        ''' <summary>The background colour: a Color or an OLE colour number; Nothing for none.</summary>
        Public Property Color As Object
    End Class

End Namespace
