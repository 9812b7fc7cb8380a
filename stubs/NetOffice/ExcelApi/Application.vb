' Plain stand-in for the Microsoft Excel application and its workbooks as driven through
' NetOffice.ExcelApi: Excel is a host program that can't be had here. A workbook holds worksheets;
' Open reads and SaveAs writes them as UTF-8 XML, the form every template of this stand-in takes:
'   <workbook>
'     <worksheet name="Sheet1"><cell row="1" column="2" color="#FF0000">text</cell></worksheet>
'   </workbook>
Imports System.Globalization
Imports System.Text
Imports System.Xml

Namespace NetOffice.ExcelApi

    Public Class Application
        Implements IDisposable

        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public ReadOnly Property Workbooks As New Workbooks()

        Public Sub Quit()
            Workbooks.Items.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly Items As New List(Of Workbook)

        ''' <summary>A new workbook with one empty worksheet.</summary>
        Public Function Add() As Workbook
            Dim book As New Workbook()
            book.Worksheets.Items.Add(New Worksheet())
            Items.Add(book)
            Return book
        End Function

        ''' <summary>Reads a workbook file written by Workbook.SaveAs.</summary>
        Public Function Open(Filename As String) As Workbook
            Dim book As New Workbook()
            Dim doc As New XmlDocument()
            doc.Load(Filename)
            For Each sheetNode As XmlElement In doc.DocumentElement.SelectNodes("worksheet")
                Dim sheet As New Worksheet(sheetNode.GetAttribute("name"))
                For Each cellNode As XmlElement In sheetNode.SelectNodes("cell")
                    Dim cell As Range = sheet.Cells(Integer.Parse(cellNode.GetAttribute("row"), CultureInfo.InvariantCulture),
                                                    Integer.Parse(cellNode.GetAttribute("column"), CultureInfo.InvariantCulture))
                    cell.ID = cellNode.InnerText
                    If cellNode.HasAttribute("color") Then cell.Interior.Color = ColorTranslator.FromHtml(cellNode.GetAttribute("color"))
                Next
                book.Worksheets.Items.Add(sheet)
            Next
            Items.Add(book)
            Return book
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New Sheets()

        Public Sub SaveAs(Filename As String)
            Dim settings As New XmlWriterSettings() With {.Encoding = New UTF8Encoding(False), .Indent = True}
            Using writer As XmlWriter = XmlWriter.Create(Filename, settings)
                writer.WriteStartElement("workbook")
                For Each sheet As Worksheet In Worksheets
                    sheet.WriteTo(writer)
                Next
                writer.WriteEndElement()
            End Using
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Worksheet)

        ''' <summary>The worksheet at a position counted from 1.</summary>
        Default Public ReadOnly Property Item(Index As Integer) As Worksheet
            Get
                Return Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

End Namespace
