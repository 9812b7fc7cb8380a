' Plain stand-in for Microsoft Word as driven through NetOffice.WordApi (a host program that can't
' be had here): reads and writes documents in the stand-in's plain XML form, described at the top
' of Document.vb.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports NetOffice.WordApi.Enums

Namespace NetOffice.WordApi

    Friend NotInheritable Class DocumentFile
        Private Shared ReadOnly StoryNames As New List(Of KeyValuePair(Of String, WdStoryType)) From {
            New KeyValuePair(Of String, WdStoryType)("body", WdStoryType.wdMainTextStory),
            New KeyValuePair(Of String, WdStoryType)("primaryHeader", WdStoryType.wdPrimaryHeaderStory),
            New KeyValuePair(Of String, WdStoryType)("firstPageHeader", WdStoryType.wdFirstPageHeaderStory),
            New KeyValuePair(Of String, WdStoryType)("evenPagesHeader", WdStoryType.wdEvenPagesHeaderStory),
            New KeyValuePair(Of String, WdStoryType)("primaryFooter", WdStoryType.wdPrimaryFooterStory),
            New KeyValuePair(Of String, WdStoryType)("firstPageFooter", WdStoryType.wdFirstPageFooterStory),
            New KeyValuePair(Of String, WdStoryType)("evenPagesFooter", WdStoryType.wdEvenPagesFooterStory),
            New KeyValuePair(Of String, WdStoryType)("footnotes", WdStoryType.wdFootnotesStory),
            New KeyValuePair(Of String, WdStoryType)("endnotes", WdStoryType.wdEndnotesStory)}

        ''' <summary>Where reading stands: the file's folder and the bookmarks begun but not yet ended.</summary>
        Private Class ReadContext
            Friend Folder As String
            Friend ReadOnly OpenMarks As New Dictionary(Of String, KeyValuePair(Of Story, Integer))()
        End Class

#Region "Reading"
        ''' <summary>A document (not yet among the open ones) with the content of a file; its template holds the file's macros.</summary>
        Friend Shared Function Read(application As Application, path As String) As Document
            If Not File.Exists(path) Then Throw New FileNotFoundException("The document file was not found.", path)
            Dim fullPath As String = IO.Path.GetFullPath(path)
            Dim document As New Document(application)
            ' The attached template is the document file itself and holds the file's macro names.
            ' In Word, the attached template is a separate template file (Normal by default), and
            ' its FullName is that file's path.
            Dim template As New Template() With {.FullName = fullPath}
            Dim content As String = File.ReadAllText(fullPath)
            Dim xml As XmlDocument = ParseXml(content)
            If xml IsNot Nothing Then
                ReadDocument(document, template, xml.DocumentElement, New ReadContext() With {.Folder = IO.Path.GetDirectoryName(fullPath)})
            Else
                Dim text As String = content
                ' An RTF file gives only its plain text here, so its fonts, colours and paragraph
                ' formatting are lost. Word opens RTF with its formatting. Any other file that is
                ' not this XML form is inserted as text as it stands, where Word would read its
                ' own document formats.
                If content.TrimStart().StartsWith("{\rtf", StringComparison.Ordinal) Then text = RtfText(content)
                document.MainStory.InsertRun(0, Story.Normalize(text), document.MainStory.BaseFormat)
            End If
            document.AttachedTemplate = template
            document.Selection.SetTo(document.MainStory, 0, 0)
            Return document
        End Function

        Private Shared Function ParseXml(content As String) As XmlDocument
            If Not content.TrimStart().StartsWith("<", StringComparison.Ordinal) Then Return Nothing
            Dim xml As New XmlDocument() With {.PreserveWhitespace = True}
            Try
                xml.LoadXml(content)
            Catch ex As XmlException
                Return Nothing
            End Try
            Return If(xml.DocumentElement.Name = "document", xml, Nothing)
        End Function

        ''' <summary>The plain text of RTF, as a rich text box reads it.</summary>
        Private Shared Function RtfText(rtf As String) As String
            Using box As New RichTextBox()
                box.Rtf = rtf
                Return box.Text
            End Using
        End Function

        Private Shared Sub ReadDocument(document As Document, template As Template, root As XmlElement, context As ReadContext)
            For Each element As XmlElement In root.ChildNodes.OfType(Of XmlElement)()
                Select Case element.Name
                    Case "style"
                        Dim style As New Style(element.GetAttribute("name"))
                        If element.HasAttribute("font") Then style.FontName = element.GetAttribute("font")
                        If element.HasAttribute("size") Then style.Size = Single.Parse(element.GetAttribute("size"), CultureInfo.InvariantCulture)
                        If element.HasAttribute("color") Then style.Color = ParseColor(element.GetAttribute("color"))
                        style.Bold = element.GetAttribute("bold") = "true"
                        document.StyleTable(style.Name) = style
                    Case "macro"
                        ' Only the macro's name is kept, so a macro here carries no code. In Word,
                        ' a template's macros are a VBA project with code.
                        template.Macros.Add(element.GetAttribute("name"))
                    Case Else
                        For Each pair As KeyValuePair(Of String, WdStoryType) In StoryNames
                            If pair.Key = element.Name Then ReadContent(document.GetStory(pair.Value), element, New CharFormat(), False, context)
                        Next
                End Select
            Next
        End Sub

        ''' <summary>Appends the content of a node to a story. Outside paragraphs, text of white space only is layout and skipped.</summary>
        Private Shared Sub ReadContent(story As Story, parent As XmlNode, format As CharFormat, inline As Boolean, context As ReadContext)
            For Each node As XmlNode In parent.ChildNodes
                Select Case node.NodeType
                    Case XmlNodeType.Text, XmlNodeType.CDATA, XmlNodeType.Whitespace, XmlNodeType.SignificantWhitespace
                        If inline OrElse node.Value.Trim().Length > 0 Then story.InsertRun(story.Length, Story.Normalize(node.Value), format)
                    Case XmlNodeType.Element
                        ReadElement(story, DirectCast(node, XmlElement), format, inline, context)
                End Select
            Next
        End Sub

        Private Shared Sub ReadElement(story As Story, element As XmlElement, format As CharFormat, inline As Boolean, context As ReadContext)
            Dim name As String = element.GetAttribute("name")
            Select Case element.Name
                Case "p"
                    Dim paragraph As CharFormat = format.Changed(
                        Sub(c)
                            c.StyleName = If(element.HasAttribute("style"), element.GetAttribute("style"), "Normal")
                            If element.HasAttribute("align") Then c.Alignment = CInt([Enum].Parse(GetType(WdParagraphAlignment), "wdAlignParagraph" & element.GetAttribute("align"), True))
                        End Sub)
                    ReadContent(story, element, paragraph, True, context)
                    If element.GetAttribute("mark") <> "no" Then story.InsertRun(story.Length, vbCr, paragraph)
                Case "span"
                    Dim span As CharFormat = format.Changed(
                        Sub(c)
                            If element.HasAttribute("color") Then c.Color = ParseColor(element.GetAttribute("color"))
                            If element.HasAttribute("size") Then c.Size = Single.Parse(element.GetAttribute("size"), CultureInfo.InvariantCulture)
                            If element.HasAttribute("bold") Then c.Bold = element.GetAttribute("bold") = "true"
                        End Sub)
                    ReadContent(story, element, span, inline, context)
                Case "bookmark"
                    Dim start As Integer = story.Length
                    ReadContent(story, element, format, inline, context)
                    AddMark(story, name, start)
                Case "bookmarkStart"
                    context.OpenMarks(name) = New KeyValuePair(Of Story, Integer)(story, story.Length)
                Case "bookmarkEnd"
                    Dim open As KeyValuePair(Of Story, Integer) = Nothing
                    If context.OpenMarks.TryGetValue(name, open) AndAlso open.Key Is story Then AddMark(story, name, open.Value)
                    context.OpenMarks.Remove(name)
                Case "picture"
                    Dim picture As New InlineShape() With {.Source = element.GetAttribute("source")}
                    If element.HasAttribute("scaleWidth") Then picture.ScaleWidth = Single.Parse(element.GetAttribute("scaleWidth"), CultureInfo.InvariantCulture)
                    If element.HasAttribute("scaleHeight") Then picture.ScaleHeight = Single.Parse(element.GetAttribute("scaleHeight"), CultureInfo.InvariantCulture)
                    Dim data As String = element.InnerText.Trim()
                    If data.Length > 0 Then
                        picture.Data = Convert.FromBase64String(data)
                    ElseIf element.GetAttribute("linked") <> "true" Then
                        Dim file As String = Path.Combine(context.Folder, picture.Source)
                        picture.Data = IO.File.ReadAllBytes(file)
                        picture.Source = Path.GetFileName(file)
                    End If
                    story.InsertObject(story.Length, picture, format)
                Case "line"
                    story.InsertObject(story.Length, New InlineShape() With {.IsLine = True}, format)
                Case "table"
                    ReadTable(story, element, format, context)
                Case Else
                    ReadContent(story, element, format, inline, context)
            End Select
        End Sub

        Private Shared Sub AddMark(story As Story, name As String, start As Integer)
            If story.Document.FindBookmark(name) Is Nothing Then story.Marks.Add(New Bookmark(story, name, start, story.Length))
        End Sub

        Private Shared Sub ReadTable(story As Story, element As XmlElement, format As CharFormat, context As ReadContext)
            Dim rows As List(Of XmlElement) = element.ChildNodes.OfType(Of XmlElement)().Where(Function(e) e.Name = "tr").ToList()
            If rows.Count = 0 Then Return
            Dim columns As Integer = Math.Max(1, rows.Max(Function(r) r.ChildNodes.OfType(Of XmlElement)().Count(Function(e) e.Name = "td")))
            Dim table As New Table(story.Document, rows.Count, columns)
            If element.HasAttribute("border") Then table.Borders.Enable = Integer.Parse(element.GetAttribute("border"), CultureInfo.InvariantCulture)
            If element.HasAttribute("insideColor") Then table.Borders.InsideColor = CType(ParseColor(element.GetAttribute("insideColor")), WdColor)
            If element.HasAttribute("outsideColor") Then table.Borders.OutsideColor = CType(ParseColor(element.GetAttribute("outsideColor")), WdColor)
            If element.HasAttribute("insideWidth") Then table.Borders.InsideLineWidth = ParseWidth(element.GetAttribute("insideWidth"))
            If element.HasAttribute("outsideWidth") Then table.Borders.OutsideLineWidth = ParseWidth(element.GetAttribute("outsideWidth"))
            For r As Integer = 0 To rows.Count - 1
                If rows(r).GetAttribute("heading") = "true" Then table.HeadingRows.Add(r + 1)
                If rows(r).HasAttribute("bottomWidth") Then table.RowBorders(r + 1)(WdBorderType.wdBorderBottom).LineWidth = ParseWidth(rows(r).GetAttribute("bottomWidth"))
                Dim cells As List(Of XmlElement) = rows(r).ChildNodes.OfType(Of XmlElement)().Where(Function(e) e.Name = "td").ToList()
                For c As Integer = 0 To cells.Count - 1
                    ReadContent(table.Cells(r)(c), cells(c), New CharFormat(), False, context)
                Next
            Next
            story.InsertObject(story.Length, table, format)
        End Sub

        ''' <summary>"#RRGGBB" as an OLE colour (red in the low byte).</summary>
        Private Shared Function ParseColor(value As String) As Integer
            Dim rgb As Integer = Integer.Parse(value.TrimStart("#"c), NumberStyles.HexNumber, CultureInfo.InvariantCulture)
            Return ((rgb >> 16) And &HFF) Or (rgb And &HFF00) Or ((rgb And &HFF) << 16)
        End Function

        ''' <summary>A width in points as a line width in eighths of a point.</summary>
        Private Shared Function ParseWidth(value As String) As WdLineWidth
            Return CType(CInt(Math.Round(Double.Parse(value, CultureInfo.InvariantCulture) * 8)), WdLineWidth)
        End Function
#End Region

#Region "Writing"
        Friend Shared Sub Write(document As Document, path As String)
            ' Whatever the path's extension, the document is written in this UTF-8 XML form.
            ' Word's save writes the format asked for, such as .docx or .doc.
            Dim settings As New XmlWriterSettings() With {.Encoding = New UTF8Encoding(False)}
            Using writer As XmlWriter = XmlWriter.Create(path, settings)
                writer.WriteStartDocument()
                writer.WriteStartElement("document")
                For Each style As Style In document.StyleTable.Values
                    NewLine(writer, 1)
                    writer.WriteStartElement("style")
                    writer.WriteAttributeString("name", style.Name)
                    writer.WriteAttributeString("font", style.FontName)
                    writer.WriteAttributeString("size", style.Size.ToString(CultureInfo.InvariantCulture))
                    writer.WriteAttributeString("color", FormatColor(style.Color))
                    If style.Bold Then writer.WriteAttributeString("bold", "true")
                    writer.WriteEndElement()
                Next
                Dim template As Template = TryCast(document.AttachedTemplate, Template)
                If template IsNot Nothing Then
                    For Each macro As String In template.Macros
                        NewLine(writer, 1)
                        writer.WriteStartElement("macro")
                        writer.WriteAttributeString("name", macro)
                        writer.WriteEndElement()
                    Next
                End If
                For Each macroCall As String In document.MacroCalls
                    NewLine(writer, 1)
                    writer.WriteComment(" Application.Run " & macroCall.Replace("--", "- -") & " ")
                Next
                For Each pair As KeyValuePair(Of String, WdStoryType) In StoryNames
                    Dim story As Story = document.ExistingStory(pair.Value)
                    If story Is Nothing OrElse (story.Length = 0 AndAlso story.Marks.Count = 0 AndAlso pair.Value <> WdStoryType.wdMainTextStory) Then Continue For
                    NewLine(writer, 1)
                    writer.WriteStartElement(pair.Key)
                    WriteStory(writer, story, 2)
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

        ''' <summary>
        ''' One p element per paragraph, with runs of like formatting, objects and bookmark marks.
        ''' No white space is written inside a paragraph, where it would be text.
        ''' </summary>
        Private Shared Sub WriteStory(writer As XmlWriter, story As Story, depth As Integer)
            Dim all As String = story.Text
            Dim objectIndex As Integer = 0
            Dim pos As Integer = 0
            While pos < all.Length
                Dim paragraphEnd As Integer = all.IndexOf(Story.ParagraphMark, pos)
                Dim hasMark As Boolean = paragraphEnd >= 0
                If Not hasMark Then paragraphEnd = all.Length
                Dim paragraph As CharFormat = story.Formats(If(hasMark, paragraphEnd, paragraphEnd - 1))
                NewLine(writer, depth)
                writer.WriteStartElement("p")
                writer.WriteAttributeString("style", paragraph.StyleName)
                If paragraph.Alignment >= 0 Then writer.WriteAttributeString("align", CType(paragraph.Alignment, WdParagraphAlignment).ToString().Replace("wdAlignParagraph", "").ToLowerInvariant())
                If Not hasMark Then writer.WriteAttributeString("mark", "no")
                Dim runStart As Integer = pos
                For i As Integer = pos To paragraphEnd
                    Dim at As Integer = i
                    If i > pos AndAlso story.Marks.Any(Function(m) m.Start = at OrElse m.End = at) Then
                        WriteRun(writer, story, all, runStart, i)
                        runStart = i
                    End If
                    WriteMarks(writer, story, i)
                    If i = paragraphEnd Then
                        WriteRun(writer, story, all, runStart, i)
                    ElseIf all(i) = Story.ObjectChar Then
                        WriteRun(writer, story, all, runStart, i)
                        WriteObject(writer, story.Objects(objectIndex), depth + 1)
                        objectIndex += 1
                        runStart = i + 1
                    ElseIf i > runStart AndAlso Not story.Formats(i).SameRun(story.Formats(runStart)) Then
                        WriteRun(writer, story, all, runStart, i)
                        runStart = i
                    End If
                Next
                writer.WriteEndElement()
                pos = paragraphEnd + 1
            End While
            If all.Length = 0 OrElse all(all.Length - 1) = Story.ParagraphMark Then WriteMarks(writer, story, all.Length)
        End Sub

        ''' <summary>The bookmark marks at a position: ends first, then starts; an empty bookmark as one element.</summary>
        Private Shared Sub WriteMarks(writer As XmlWriter, story As Story, pos As Integer)
            For Each mark As Bookmark In story.Marks.Where(Function(m) m.End = pos AndAlso m.Start < pos)
                writer.WriteStartElement("bookmarkEnd")
                writer.WriteAttributeString("name", mark.Name)
                writer.WriteEndElement()
            Next
            For Each mark As Bookmark In story.Marks.Where(Function(m) m.Start = pos)
                writer.WriteStartElement(If(mark.End = pos, "bookmark", "bookmarkStart"))
                writer.WriteAttributeString("name", mark.Name)
                writer.WriteEndElement()
            Next
        End Sub

        Private Shared Sub WriteRun(writer As XmlWriter, story As Story, all As String, start As Integer, [end] As Integer)
            If [end] <= start Then Return
            Dim format As CharFormat = story.Formats(start)
            Dim direct As Boolean = format.Color <> CharFormat.AutomaticColor OrElse format.Size > 0 OrElse format.Bold
            If direct Then
                writer.WriteStartElement("span")
                If format.Color <> CharFormat.AutomaticColor Then writer.WriteAttributeString("color", FormatColor(format.Color))
                If format.Size > 0 Then writer.WriteAttributeString("size", format.Size.ToString(CultureInfo.InvariantCulture))
                If format.Bold Then writer.WriteAttributeString("bold", "true")
            End If
            writer.WriteString(Sanitize(all.Substring(start, [end] - start)))
            If direct Then writer.WriteEndElement()
        End Sub

        Private Shared Sub WriteObject(writer As XmlWriter, item As Object, depth As Integer)
            Dim table As Table = TryCast(item, Table)
            If table IsNot Nothing Then
                WriteTable(writer, table, depth)
                Return
            End If
            Dim shape As InlineShape = DirectCast(item, InlineShape)
            If shape.IsLine Then
                writer.WriteStartElement("line")
                writer.WriteEndElement()
                Return
            End If
            writer.WriteStartElement("picture")
            writer.WriteAttributeString("source", shape.Source)
            writer.WriteAttributeString("scaleWidth", shape.ScaleWidth.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("scaleHeight", shape.ScaleHeight.ToString(CultureInfo.InvariantCulture))
            If shape.Data Is Nothing Then
                writer.WriteAttributeString("linked", "true")
            Else
                writer.WriteString(Convert.ToBase64String(shape.Data))
            End If
            writer.WriteEndElement()
        End Sub

        Private Shared Sub WriteTable(writer As XmlWriter, table As Table, depth As Integer)
            writer.WriteStartElement("table")
            writer.WriteAttributeString("border", table.Borders.Enable.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("insideColor", FormatColor(table.Borders.InsideColor))
            writer.WriteAttributeString("outsideColor", FormatColor(table.Borders.OutsideColor))
            writer.WriteAttributeString("insideWidth", FormatWidth(table.Borders.InsideLineWidth))
            writer.WriteAttributeString("outsideWidth", FormatWidth(table.Borders.OutsideLineWidth))
            For r As Integer = 0 To table.Cells.Count - 1
                NewLine(writer, depth + 1)
                writer.WriteStartElement("tr")
                If table.HeadingRows.Contains(r + 1) Then writer.WriteAttributeString("heading", "true")
                Dim bottom As Border = table.RowBorders(r + 1).Side(WdBorderType.wdBorderBottom)
                If bottom IsNot Nothing Then writer.WriteAttributeString("bottomWidth", FormatWidth(bottom.LineWidth))
                For Each cell As Story In table.Cells(r)
                    NewLine(writer, depth + 2)
                    writer.WriteStartElement("td")
                    WriteStory(writer, cell, depth + 3)
                    NewLine(writer, depth + 2)
                    writer.WriteEndElement()
                Next
                NewLine(writer, depth + 1)
                writer.WriteEndElement()
            Next
            NewLine(writer, depth)
            writer.WriteEndElement()
        End Sub

        Private Shared Function FormatColor(ole As Integer) As String
            Return "#" & (ole And &HFF).ToString("X2") & ((ole >> 8) And &HFF).ToString("X2") & ((ole >> 16) And &HFF).ToString("X2")
        End Function

        Private Shared Function FormatWidth(width As WdLineWidth) As String
            Return (CInt(width) / 8.0).ToString(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Control characters other than the tab cannot stand in XML; they are written as spaces.</summary>
        Private Shared Function Sanitize(value As String) As String
            Dim chars As Char() = value.ToCharArray()
            For i As Integer = 0 To chars.Length - 1
                ' A manual line break (Chr(11)) or page break (Chr(12)) in the text is written as
                ' a space, so it comes back as a space on reopening. Word keeps these breaks in
                ' the saved document.
                If chars(i) < " "c AndAlso chars(i) <> vbTab Then chars(i) = " "c
            Next
            Return New String(chars)
        End Function
#End Region
    End Class

End Namespace
