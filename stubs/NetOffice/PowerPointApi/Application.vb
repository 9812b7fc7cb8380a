' Plain stand-in for Microsoft PowerPoint as driven through NetOffice.PowerPointApi: a host program
' that can't be had here. Presentations are kept in memory; the file form the stand-in opens
' (templates given to Presentations.Open) and writes (Presentation.SaveAs) is a UTF-8 XML file:
'
'   <presentation>
'     <slide name="ProjectName" layout="ppLayoutText">     layout: ppLayoutText (title and text),
'                                                          ppLayoutObjectOverText (title, object,
'                                                          text) or none; AddSlide copies it
'       <shape name="Title 1" left="36" top="21.6" width="648" height="90" font="Arial" size="36">
'         <p indent="1">Project {&lt;ProjectName&gt;}</p>  one element per paragraph; a span
'                                                          (font, size, bold="true", italic="true")
'                                                          formats part of it
'       </shape>                                           hidden="true" for an invisible shape;
'                                                          horizontalAnchor / verticalAnchor by name
'       <picture name="Picture 3" left=".." top=".." width=".." height=".." source="chart.png">base64</picture>
'       <table name="Table 4" left=".." top=".." width=".." height=".." style="{table style id}">
'         <column width="100"/>
'         <tr height="20" bottomWeight="3"><td><p>cell text</p></td></tr>
'       </table>
'     </slide>
'   </presentation>
'
' Text needs its "<" written as &lt; (or a CDATA section). A picture without data names a picture
' file relative to the XML file. Shape names are unique on their slide, slide names in the
' presentation.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml
Imports NetOffice.OfficeApi.Enums
Imports NetOffice.PowerPointApi.Enums

Namespace NetOffice.PowerPointApi

    Public Class Application
        Implements IDisposable

        Private ReadOnly pPresentations As New Presentations()

        Public Property WindowState As PpWindowState
        ''' <summary>
        ''' Both properties are only stored here, and no window is shown, resized or hidden. In
        ''' PowerPoint, setting Visible to msoTrue shows the application window.
        ''' </summary>
        Public Property Visible As MsoTriState

        Public ReadOnly Property Presentations As Presentations
            Get
                Return pPresentations
            End Get
        End Property

        ''' <summary>Closes every presentation without saving it.</summary>
        Public Sub Quit()
            pPresentations.OpenList.Clear()
        End Sub

        ''' <summary>
        ''' This does nothing in the stub, whereas NetOffice's Dispose releases the COM proxy of the
        ''' application and the proxies made from it.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Presentations
        Friend ReadOnly OpenList As New List(Of Presentation)()

        Public ReadOnly Property Count As Integer
            Get
                Return OpenList.Count
            End Get
        End Property

        Public Function Open(FileName As String) As Presentation
            Dim presentation As Presentation = PresentationFile.Read(Me, FileName)
            OpenList.Add(presentation)
            Return presentation
        End Function
    End Class

    Public Class Presentation
        Implements IDisposable

        Private ReadOnly pOwner As Presentations
        Friend ReadOnly SlideList As New List(Of Slide)()
        Private pNextSlideId As Integer = 1

        Friend Sub New(owner As Presentations)
            pOwner = owner
        End Sub

        Public ReadOnly Property Slides As Slides
            Get
                Return New Slides(Me)
            End Get
        End Property

        ''' <summary>Writes the slides in the stand-in's XML form (see the top of this file) whatever the format asked for.</summary>
        Public Sub SaveAs(FileName As String, Optional FileFormat As Object = Nothing, Optional EmbedTrueTypeFonts As Object = Nothing)
            PresentationFile.Write(Me, FileName)
        End Sub

        Public Sub Close()
            pOwner.OpenList.Remove(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>A slide name not yet in the presentation, e.g. "Slide7".</summary>
        Friend Function NewSlideName() As String
            Dim name As String
            Do
                name = "Slide" & pNextSlideId
                pNextSlideId += 1
            Loop While SlideList.Any(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
            Return name
        End Function

        ''' <summary>A new slide at a position from 1 (up to one past the last) with copies of the layout's placeholders.</summary>
        Friend Function InsertSlide(index As Integer, layout As CustomLayout) As Slide
            If index < 1 OrElse index > SlideList.Count + 1 Then Throw New COMException("The index " & index & " is out of range.")
            Dim slide As New Slide(Me, layout, NewSlideName())
            For Each placeholder As Shape In layout.Placeholders
                slide.ShapeList.Add(placeholder.Clone(slide.NewShapeName(placeholder.Name)))
            Next
            SlideList.Insert(index - 1, slide)
            Return slide
        End Function
    End Class

    ''' <summary>Reads and writes presentations in the XML form described at the top of this file.</summary>
    Friend NotInheritable Class PresentationFile

#Region "Reading"
        Friend Shared Function Read(owner As Presentations, path As String) As Presentation
            If Not File.Exists(path) Then Throw New FileNotFoundException("The presentation file was not found.", path)
            Dim fullPath As String = IO.Path.GetFullPath(path)
            Dim xml As New XmlDocument() With {.PreserveWhitespace = True}
            Try
                xml.Load(fullPath)
            Catch ex As XmlException
                Throw New COMException("The file is not a presentation the PowerPoint stand-in can read: " & ex.Message)
            End Try
            If xml.DocumentElement.Name <> "presentation" Then Throw New COMException("The file is not a presentation the PowerPoint stand-in can read.")
            Dim folder As String = IO.Path.GetDirectoryName(fullPath)
            Dim presentation As New Presentation(owner)
            For Each slideElement As XmlElement In Children(xml.DocumentElement, "slide")
                Dim name As String = If(slideElement.HasAttribute("name"), slideElement.GetAttribute("name"), presentation.NewSlideName())
                Dim slide As New Slide(presentation, CustomLayout.Standard(slideElement.GetAttribute("layout")), name)
                For Each element As XmlElement In slideElement.ChildNodes.OfType(Of XmlElement)()
                    Dim shape As Shape = ReadShape(slide, element, folder)
                    If shape IsNot Nothing Then slide.ShapeList.Add(shape)
                Next
                presentation.SlideList.Add(slide)
            Next
            Return presentation
        End Function

        Private Shared Function Children(parent As XmlElement, name As String) As List(Of XmlElement)
            Return parent.ChildNodes.OfType(Of XmlElement)().Where(Function(e) e.Name = name).ToList()
        End Function

        Private Shared Function Number(element As XmlElement, name As String, fallback As Single) As Single
            If Not element.HasAttribute(name) Then Return fallback
            Return Single.Parse(element.GetAttribute(name), CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ReadShape(slide As Slide, element As XmlElement, folder As String) As Shape
            If element.Name <> "shape" AndAlso element.Name <> "picture" AndAlso element.Name <> "table" Then Return Nothing
            Dim name As String = If(element.HasAttribute("name"), element.GetAttribute("name"), slide.NewShapeName(Char.ToUpperInvariant(element.Name(0)) & element.Name.Substring(1)))
            Dim shape As New Shape(name) With {
                .Left = Number(element, "left", 0), .Top = Number(element, "top", 0),
                .Width = Number(element, "width", 0), .Height = Number(element, "height", 0),
                .Visible = If(element.GetAttribute("hidden") = "true", MsoTriState.msoFalse, MsoTriState.msoTrue)}
            Select Case element.Name
                Case "shape"
                    shape.Frame = ReadFrame(element)
                Case "picture"
                    shape.PictureSource = element.GetAttribute("source")
                    Dim data As String = element.InnerText.Trim()
                    If data.Length > 0 Then
                        shape.PictureData = Convert.FromBase64String(data)
                    ElseIf element.GetAttribute("linked") <> "true" Then
                        Dim file As String = Path.Combine(folder, shape.PictureSource)
                        shape.PictureData = IO.File.ReadAllBytes(file)
                        shape.PictureSource = Path.GetFileName(file)
                    End If
                Case "table"
                    Dim table As New Table() With {.StyleID = element.GetAttribute("style")}
                    For Each column As XmlElement In Children(element, "column")
                        table.ColumnWidths.Add(Number(column, "width", 0))
                    Next
                    Dim rows As List(Of XmlElement) = Children(element, "tr")
                    Dim columns As Integer = Math.Max(1, rows.Select(Function(r) Children(r, "td").Count).DefaultIfEmpty(1).Max())
                    While table.ColumnWidths.Count < columns
                        table.ColumnWidths.Add(shape.Width / columns)
                    End While
                    For Each rowElement As XmlElement In rows
                        table.AddRow(Number(rowElement, "height", 0))
                        table.BottomBorders(table.BottomBorders.Count - 1).Weight = Number(rowElement, "bottomWeight", 0)
                        Dim cells As List(Of XmlElement) = Children(rowElement, "td")
                        Dim row As List(Of Cell) = table.CellRows(table.CellRows.Count - 1)
                        For c As Integer = 0 To Math.Min(cells.Count, row.Count) - 1
                            row(c) = New Cell(ReadFrame(cells(c)))
                        Next
                    Next
                    If table.CellRows.Count = 0 Then table.AddRow(shape.Height)
                    shape.Grid = table
            End Select
            Return shape
        End Function

        ''' <summary>A text frame from the attributes and paragraphs of a shape or cell element.</summary>
        Private Shared Function ReadFrame(element As XmlElement) As TextFrame
            Dim frame As New TextFrame(ReadFormat(element, New TextFormat()))
            If element.HasAttribute("horizontalAnchor") Then frame.HorizontalAnchor = CType([Enum].Parse(GetType(MsoHorizontalAnchor), element.GetAttribute("horizontalAnchor")), MsoHorizontalAnchor)
            If element.HasAttribute("verticalAnchor") Then frame.VerticalAnchor = CType([Enum].Parse(GetType(MsoVerticalAnchor), element.GetAttribute("verticalAnchor")), MsoVerticalAnchor)
            Dim content As FormattedText(Of TextFormat) = frame.Content
            Dim first As Boolean = True
            For Each node As XmlNode In element.ChildNodes
                If TypeOf node Is XmlElement AndAlso node.Name = "p" Then
                    Dim paragraph As XmlElement = DirectCast(node, XmlElement)
                    Dim format As TextFormat = content.BaseFormat
                    If paragraph.HasAttribute("indent") Then
                        Dim indent As Integer = Integer.Parse(paragraph.GetAttribute("indent"), CultureInfo.InvariantCulture)
                        format = format.Changed(Sub(c) c.Indent = indent)
                    End If
                    If Not first Then content.InsertRun(content.Length, vbCr, format)
                    ReadRuns(content, paragraph, format)
                    first = False
                ElseIf (node.NodeType = XmlNodeType.Text OrElse node.NodeType = XmlNodeType.CDATA) AndAlso node.Value.Trim().Length > 0 Then
                    content.InsertRun(content.Length, FormattedText(Of TextFormat).Normalize(node.Value), content.BaseFormat)
                    first = False
                End If
            Next
            Return frame
        End Function

        Private Shared Sub ReadRuns(content As FormattedText(Of TextFormat), parent As XmlNode, format As TextFormat)
            For Each node As XmlNode In parent.ChildNodes
                If TypeOf node Is XmlElement Then
                    ReadRuns(content, node, ReadFormat(DirectCast(node, XmlElement), format))
                ElseIf node.NodeType <> XmlNodeType.Comment Then
                    content.InsertRun(content.Length, FormattedText(Of TextFormat).Normalize(node.Value), format)
                End If
            Next
        End Sub

        Private Shared Function ReadFormat(element As XmlElement, format As TextFormat) As TextFormat
            Return format.Changed(
                Sub(c)
                    If element.HasAttribute("font") Then c.FontName = element.GetAttribute("font")
                    If element.HasAttribute("size") Then c.Size = Single.Parse(element.GetAttribute("size"), CultureInfo.InvariantCulture)
                    If element.HasAttribute("bold") Then c.Bold = element.GetAttribute("bold") = "true"
                    If element.HasAttribute("italic") Then c.Italic = element.GetAttribute("italic") = "true"
                End Sub)
        End Function
#End Region

#Region "Writing"
        Friend Shared Sub Write(presentation As Presentation, path As String)
            Dim settings As New XmlWriterSettings() With {.Encoding = New UTF8Encoding(False)}
            Using writer As XmlWriter = XmlWriter.Create(path, settings)
                writer.WriteStartDocument()
                writer.WriteStartElement("presentation")
                For Each slide As Slide In presentation.SlideList
                    NewLine(writer, 1)
                    writer.WriteStartElement("slide")
                    writer.WriteAttributeString("name", slide.Name)
                    If slide.Layout.Name <> "" Then writer.WriteAttributeString("layout", slide.Layout.Name)
                    For Each shape As Shape In slide.ShapeList
                        NewLine(writer, 2)
                        WriteShape(writer, shape)
                    Next
                    NewLine(writer, 1)
                    writer.WriteEndElement()
                Next
                NewLine(writer, 0)
                writer.WriteEndElement()
                writer.WriteEndDocument()
            End Using
        End Sub

        Private Shared Sub NewLine(writer As XmlWriter, depth As Integer)
            writer.WriteWhitespace(vbLf & New String(" "c, depth * 2))
        End Sub

        Private Shared Sub WriteNumber(writer As XmlWriter, name As String, value As Single)
            writer.WriteAttributeString(name, value.ToString(CultureInfo.InvariantCulture))
        End Sub

        Private Shared Sub WriteShape(writer As XmlWriter, shape As Shape)
            writer.WriteStartElement(If(shape.Grid IsNot Nothing, "table", If(shape.Frame IsNot Nothing, "shape", "picture")))
            writer.WriteAttributeString("name", shape.Name)
            WriteNumber(writer, "left", shape.Left)
            WriteNumber(writer, "top", shape.Top)
            WriteNumber(writer, "width", shape.Width)
            WriteNumber(writer, "height", shape.Height)
            If shape.Visible = MsoTriState.msoFalse Then writer.WriteAttributeString("hidden", "true")
            If shape.Grid IsNot Nothing Then
                WriteTable(writer, shape.Grid)
            ElseIf shape.Frame IsNot Nothing Then
                WriteFrame(writer, shape.Frame, 3)
                NewLine(writer, 2)
            Else
                writer.WriteAttributeString("source", shape.PictureSource)
                If shape.PictureData Is Nothing Then
                    writer.WriteAttributeString("linked", "true")
                Else
                    writer.WriteString(Convert.ToBase64String(shape.PictureData))
                End If
            End If
            writer.WriteEndElement()
        End Sub

        Private Shared Sub WriteTable(writer As XmlWriter, table As Table)
            If table.StyleID <> "" Then writer.WriteAttributeString("style", table.StyleID)
            For Each width As Single In table.ColumnWidths
                NewLine(writer, 3)
                writer.WriteStartElement("column")
                WriteNumber(writer, "width", width)
                writer.WriteEndElement()
            Next
            For r As Integer = 0 To table.CellRows.Count - 1
                NewLine(writer, 3)
                writer.WriteStartElement("tr")
                WriteNumber(writer, "height", table.RowHeights(r))
                If table.BottomBorders(r).Weight <> 0 Then WriteNumber(writer, "bottomWeight", table.BottomBorders(r).Weight)
                For Each cell As Cell In table.CellRows(r)
                    NewLine(writer, 4)
                    writer.WriteStartElement("td")
                    WriteFrame(writer, cell.Shape.Frame, 5)
                    NewLine(writer, 4)
                    writer.WriteEndElement()
                Next
                NewLine(writer, 3)
                writer.WriteEndElement()
            Next
            NewLine(writer, 2)
        End Sub

        ''' <summary>Attributes of the base format, then one p element per paragraph with spans where the format differs.</summary>
        Private Shared Sub WriteFrame(writer As XmlWriter, frame As TextFrame, depth As Integer)
            Dim content As FormattedText(Of TextFormat) = frame.Content
            Dim base As TextFormat = content.BaseFormat
            writer.WriteAttributeString("font", base.FontName)
            WriteNumber(writer, "size", base.Size)
            If base.Bold Then writer.WriteAttributeString("bold", "true")
            If base.Italic Then writer.WriteAttributeString("italic", "true")
            If [Enum].IsDefined(GetType(MsoHorizontalAnchor), frame.HorizontalAnchor) Then writer.WriteAttributeString("horizontalAnchor", frame.HorizontalAnchor.ToString())
            If [Enum].IsDefined(GetType(MsoVerticalAnchor), frame.VerticalAnchor) Then writer.WriteAttributeString("verticalAnchor", frame.VerticalAnchor.ToString())
            Dim all As String = content.Text
            If all.Length = 0 Then Return
            Dim pos As Integer = 0
            Do
                Dim paragraphEnd As Integer = all.IndexOf(vbCr(0), pos)
                If paragraphEnd < 0 Then paragraphEnd = all.Length
                NewLine(writer, depth)
                writer.WriteStartElement("p")
                writer.WriteAttributeString("indent", content.FormatAt(pos).Indent.ToString(CultureInfo.InvariantCulture))
                Dim runStart As Integer = pos
                For i As Integer = pos To paragraphEnd
                    If i = paragraphEnd OrElse Not content.Formats(i).SameRun(content.Formats(runStart)) Then
                        If i > runStart Then WriteRun(writer, content, base, runStart, i)
                        runStart = i
                    End If
                Next
                writer.WriteEndElement()
                If paragraphEnd >= all.Length Then Exit Do
                pos = paragraphEnd + 1
            Loop
        End Sub

        Private Shared Sub WriteRun(writer As XmlWriter, content As FormattedText(Of TextFormat), base As TextFormat, start As Integer, [end] As Integer)
            Dim format As TextFormat = content.Formats(start)
            Dim direct As Boolean = Not format.SameRun(base)
            If direct Then
                writer.WriteStartElement("span")
                If format.FontName <> base.FontName Then writer.WriteAttributeString("font", format.FontName)
                If format.Size <> base.Size Then WriteNumber(writer, "size", format.Size)
                If format.Bold <> base.Bold Then writer.WriteAttributeString("bold", If(format.Bold, "true", "false"))
                If format.Italic <> base.Italic Then writer.WriteAttributeString("italic", If(format.Italic, "true", "false"))
            End If
            Dim chars As Char() = content.GetText(start, [end]).ToCharArray()
            For i As Integer = 0 To chars.Length - 1
                ' Every control character except tab becomes a space on save. A line break inside
                ' a paragraph (Chr(11)) therefore comes back as a space when the file is read
                ' again, while PowerPoint keeps it as a line break.
                If chars(i) < " "c AndAlso chars(i) <> vbTab Then chars(i) = " "c
            Next
            writer.WriteString(New String(chars))
            If direct Then writer.WriteEndElement()
        End Sub
#End Region
    End Class

End Namespace
