' Plain stand-in for Microsoft Word as driven through NetOffice.WordApi: a host program that can't
' be had here. A document keeps the text, styles, tables, pictures and bookmarks the program puts
' into it.
'
' The file form the stand-in reads (templates given to Documents.Add, files given to
' Selection.InsertFile) and writes (Document.SaveAs) is a UTF-8 XML file:
'
'   <document>
'     <style name="ReportStandard" font="Verdana" size="10" color="#000000" bold="false"/>
'     <macro name="updateTableOfContents"/>          a macro the template holds (Application.Run)
'     <!-- Application.Run ... -->                   SaveAs records the macro calls as comments
'     <body> ... </body>                             the main text
'     <primaryHeader> ... </primaryHeader>           also firstPageHeader, evenPagesHeader,
'                                                    primaryFooter, firstPageFooter,
'                                                    evenPagesFooter, footnotes, endnotes
'   </document>
'
' Inside a story: <p style="ReportHeading 1" align="center">text</p> is one paragraph (the style
' defaults to Normal; a line break inside it starts a new paragraph of the same style; mark="no"
' on the last paragraph of a story means it has no paragraph mark). Inside a paragraph:
' <span color="#0000FF" bold="true" size="12">text</span> for directly formatted text,
' <bookmark name="Intro">{&lt;GeneralInfo&gt;}</bookmark> for a bookmark around its content (it may
' also wrap whole paragraphs; SaveAs writes <bookmarkStart name=".."/> ... <bookmarkEnd name=".."/>
' instead), <picture source="rating3.jpg" scaleWidth="100" scaleHeight="100">base64 data</picture>
' (without data, source is a picture file read relative to the XML file), <line/> for a
' horizontal line, and <table border="1"><tr heading="true"><td><p>cell</p></td></tr></table>.
' A file that is not this XML is read as RTF when it starts with {\rtf (its plain text), else as
' plain UTF-8 text, one paragraph per line.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports NetOffice.WordApi.Enums

Namespace NetOffice.WordApi

    Public Class Documents
        Private ReadOnly pApplication As Application
        ''' <summary>The open documents, the active one last.</summary>
        Friend ReadOnly Open As New List(Of Document)()

        Friend Sub New(application As Application)
            pApplication = application
        End Sub

        ''' <summary>A new document: empty, or with the content, styles and macros of the template file.</summary>
        Public Function Add(Optional Template As Object = Nothing) As Document
            Dim path As String = TryCast(Template, String)
            Dim document As Document
            If String.IsNullOrEmpty(path) Then
                document = New Document(pApplication)
            Else
                document = DocumentFile.Read(pApplication, path)
            End If
            Open.Add(document)
            Return document
        End Function
    End Class

    Public Class Document
        Implements IDisposable

        Private ReadOnly pApplication As Application
        Private ReadOnly pStories As New Dictionary(Of WdStoryType, Story)()
        Friend ReadOnly StyleTable As New Dictionary(Of String, Style)(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly Selection As Selection
        Friend ReadOnly Window As Window
        ''' <summary>Language of the text, for the spelling check.</summary>
        Friend LanguageID As WdLanguageID = WdLanguageID.wdEnglishUK
        ''' <summary>The Application.Run calls made while the document was active, as "name(arg, ...)".</summary>
        Friend ReadOnly MacroCalls As New List(Of String)()
        Private pAttachedTemplate As Object = New Template()

        Friend Sub New(application As Application)
            pApplication = application
            StyleTable.Add("Normal", New Style("Normal"))
            Selection = New Selection(Me)
            Window = New Window(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return pApplication
            End Get
        End Property

        ''' <summary>The story of the given type; a header, footer or note story is made when first asked for.</summary>
        Friend Function GetStory(type As WdStoryType) As Story
            Dim story As Story = Nothing
            If Not pStories.TryGetValue(type, story) Then
                story = New Story(Me, type)
                pStories.Add(type, story)
            End If
            Return story
        End Function

        Friend Function ExistingStory(type As WdStoryType) As Story
            Dim story As Story = Nothing
            pStories.TryGetValue(type, story)
            Return story
        End Function

        Friend ReadOnly Property MainStory As Story
            Get
                Return GetStory(WdStoryType.wdMainTextStory)
            End Get
        End Property

        ''' <summary>All stories, the main text first, with their table cells.</summary>
        Friend Iterator Function AllStories() As IEnumerable(Of Story)
            For Each story As Story In MainStory.WithCells()
                Yield story
            Next
            For Each pair As KeyValuePair(Of WdStoryType, Story) In pStories.ToList()
                If pair.Key <> WdStoryType.wdMainTextStory Then
                    For Each story As Story In pair.Value.WithCells()
                        Yield story
                    Next
                End If
            Next
        End Function

        Friend Function FindBookmark(name As String) As Bookmark
            For Each story As Story In AllStories()
                For Each mark As Bookmark In story.Marks
                    If String.Equals(mark.Name, name, StringComparison.OrdinalIgnoreCase) Then Return mark
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>The style of a character, Normal when its style is gone.</summary>
        Friend Function StyleOf(format As CharFormat) As Style
            Dim style As Style = Nothing
            If StyleTable.TryGetValue(format.StyleName, style) Then Return style
            Return StyleTable("Normal")
        End Function

        Public ReadOnly Property Bookmarks As Bookmarks
            Get
                Return New Bookmarks(Me)
            End Get
        End Property

        Public ReadOnly Property Styles As Styles
            Get
                Return New Styles(Me)
            End Get
        End Property

        Public ReadOnly Property Tables As Tables
            Get
                Return New Tables()
            End Get
        End Property

        Public ReadOnly Property Content As Range
            Get
                Return New Range(MainStory, 0, MainStory.Length)
            End Get
        End Property

        Public Function Range(Optional Start As Object = Nothing, Optional [End] As Object = Nothing) As Range
            Dim story As Story = MainStory
            Return New Range(story, If(Start Is Nothing, 0, CInt(Start)), If([End] Is Nothing, story.Length, CInt([End])))
        End Function

        Public ReadOnly Property Words As Words
            Get
                Return New Words(Regex.Matches(MainStory.Text, "[\p{L}\p{N}]+(?:['’.,-][\p{L}\p{N}]+)*").Count)
            End Get
        End Property

        ''' <summary>
        ''' The stand-in lays out no pages; it counts them as printed lines of about 90 characters
        ''' per paragraph, one line per table row and ten per picture, 46 lines to a page.
        ''' </summary>
        Public Function ComputeStatistics(Statistic As WdStatistic, Optional IncludeFootnotesAndEndnotes As Object = Nothing) As Integer
            Dim lines As Integer = 0
            For Each paragraph As String In MainStory.Text.Split(Story.ParagraphMark)
                lines += Math.Max(1, CInt(Math.Ceiling(paragraph.Length / 90.0)))
            Next
            For Each item As Object In MainStory.Objects
                If TypeOf item Is Table Then
                    lines += DirectCast(item, Table).Cells.Count
                ElseIf Not DirectCast(item, InlineShape).IsLine Then
                    lines += 10
                End If
            Next
            Return Math.Max(1, CInt(Math.Ceiling(lines / 46.0)))
        End Function

        Public Property AttachedTemplate As Object
            Get
                Return pAttachedTemplate
            End Get
            Set(value As Object)
                pAttachedTemplate = value
            End Set
        End Property

        ''' <summary>Writes the document in the stand-in's XML form (see the top of this file) whatever the format asked for.</summary>
        Public Sub SaveAs(FileName As String, Optional FileFormat As Object = Nothing)
            DocumentFile.Write(Me, FileName)
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing)
            pApplication.Documents.Open.Remove(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Style
        Friend ReadOnly Name As String
        Friend FontName As String = "Times New Roman"
        Friend Size As Single = 12
        Friend Color As Integer = 0
        Friend Bold As Boolean

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property
    End Class

    Public Class Styles
        Private ReadOnly pDocument As Document

        Friend Sub New(document As Document)
            pDocument = document
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Style
            Get
                Dim style As Style = Nothing
                If Not pDocument.StyleTable.TryGetValue(Convert.ToString(Index), style) Then
                    Throw New COMException("The requested member of the collection does not exist.")
                End If
                Return style
            End Get
        End Property
    End Class

    Public Class Bookmarks
        Implements IEnumerable

        Private ReadOnly pDocument As Document

        Friend Sub New(document As Document)
            pDocument = document
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Bookmark
            Get
                Dim mark As Bookmark = pDocument.FindBookmark(Convert.ToString(Index))
                If mark Is Nothing Then Throw New COMException("The requested member of the collection does not exist.")
                Return mark
            End Get
        End Property

        ''' <summary>Marks the range (the selection when none is given); an older bookmark of that name goes.</summary>
        Public Function Add(Name As String, Optional Range As Object = Nothing) As Bookmark
            Dim target As Range = If(TryCast(Range, Range), pDocument.Selection.Range)
            Dim old As Bookmark = pDocument.FindBookmark(Name)
            If old IsNot Nothing Then old.Story.Marks.Remove(old)
            Dim mark As New Bookmark(target.Story, Name, target.Start, target.End)
            target.Story.Marks.Add(mark)
            Return mark
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pDocument.AllStories().SelectMany(Function(s) s.Marks).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Bookmark
        Friend Story As Story
        Friend ReadOnly BookmarkName As String
        Friend Start As Integer
        Friend [End] As Integer

        Friend Sub New(story As Story, name As String, start As Integer, [end] As Integer)
            Me.Story = story
            BookmarkName = name
            Me.Start = start
            Me.End = [end]
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return BookmarkName
            End Get
        End Property

        Public ReadOnly Property Range As Range
            Get
                Return New Range(Story, Start, [End])
            End Get
        End Property
    End Class

    ''' <summary>The stand-in's documents have one section.</summary>
    Public Class Sections
        Public ReadOnly Property First As Section
            Get
                Return New Section()
            End Get
        End Property
    End Class

    Public Class Section
        Public ReadOnly Property Index As Integer
            Get
                Return 1
            End Get
        End Property
    End Class

    Public Class Words
        Private ReadOnly pCount As Integer

        Friend Sub New(count As Integer)
            pCount = count
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pCount
            End Get
        End Property
    End Class

End Namespace
