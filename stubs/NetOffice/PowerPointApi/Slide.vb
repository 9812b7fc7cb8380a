' Plain stand-in for Microsoft PowerPoint as driven through NetOffice.PowerPointApi: a host program
' that can't be had here. Slides by name and position, their layouts, and the shapes on them (text
' boxes, tables, pictures). Slides are 720 by 540 points.
Imports System.IO
Imports System.Runtime.InteropServices
Imports NetOffice.OfficeApi.Enums
Imports NetOffice.PowerPointApi.Enums

Namespace NetOffice.PowerPointApi

    Public Class Slides
        Implements IEnumerable

        Private ReadOnly pPresentation As Presentation

        Friend Sub New(presentation As Presentation)
            pPresentation = presentation
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pPresentation.SlideList.Count
            End Get
        End Property

        ''' <summary>A slide by name, or by position from 1.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Slide
            Get
                Dim list As List(Of Slide) = pPresentation.SlideList
                If TypeOf Index Is String Then
                    Dim found As Slide = list.FirstOrDefault(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found IsNot Nothing Then Return found
                ElseIf CInt(Index) >= 1 AndAlso CInt(Index) <= list.Count Then
                    Return list(CInt(Index) - 1)
                End If
                Throw New COMException("Item " & Convert.ToString(Index) & " not found in the Slides collection.")
            End Get
        End Property

        ''' <summary>A new slide at the position with the placeholders of a standard layout.</summary>
        Public Function Add(Index As Integer, Layout As PpSlideLayout) As Slide
            Return pPresentation.InsertSlide(Index, CustomLayout.Standard(Layout.ToString()))
        End Function

        ''' <summary>A new slide at the position with the placeholders of another slide's layout.</summary>
        Public Function AddSlide(Index As Integer, pCustomLayout As CustomLayout) As Slide
            Return pPresentation.InsertSlide(Index, pCustomLayout)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pPresentation.SlideList.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Slide
        Friend ReadOnly Presentation As Presentation
        Friend ReadOnly Layout As CustomLayout
        Friend ReadOnly SlideName As String
        Friend ReadOnly ShapeList As New List(Of Shape)()
        Private pNextShapeId As Integer = 1

        Friend Sub New(presentation As Presentation, layout As CustomLayout, name As String)
            Me.Presentation = presentation
            Me.Layout = layout
            SlideName = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return SlideName
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        Public ReadOnly Property CustomLayout As CustomLayout
            Get
                Return Layout
            End Get
        End Property

        Public ReadOnly Property SlideIndex As Integer
            Get
                Return Presentation.SlideList.IndexOf(Me) + 1
            End Get
        End Property

        Public Sub Delete()
            Presentation.SlideList.Remove(Me)
        End Sub

        ''' <summary>A copy under a new name right after this slide, in a range of one.</summary>
        Public Function Duplicate() As SlideRange
            Dim copy As New Slide(Presentation, Layout, Presentation.NewSlideName())
            For Each shape As Shape In ShapeList
                copy.ShapeList.Add(shape.Clone())
            Next
            copy.pNextShapeId = pNextShapeId
            Presentation.SlideList.Insert(SlideIndex, copy)
            Return New SlideRange(copy)
        End Function

        Public Sub MoveTo(toPos As Integer)
            If toPos < 1 OrElse toPos > Presentation.SlideList.Count Then Throw New COMException("The position is out of range.")
            Presentation.SlideList.Remove(Me)
            Presentation.SlideList.Insert(toPos - 1, Me)
        End Sub

        ''' <summary>A shape name not yet on the slide, e.g. "Table 4".</summary>
        Friend Function NewShapeName(kind As String) As String
            Dim name As String
            Do
                name = kind & " " & pNextShapeId
                pNextShapeId += 1
            Loop While ShapeList.Any(Function(s) s.Name = name)
            Return name
        End Function
    End Class

    Public Class SlideRange
        Private ReadOnly pSlide As Slide

        Friend Sub New(slide As Slide)
            pSlide = slide
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As Slide
            Get
                If Index <> 1 Then Throw New COMException("The index is out of range.")
                Return pSlide
            End Get
        End Property
    End Class

    ''' <summary>A slide layout: the placeholders a new slide of it gets.</summary>
    Public Class CustomLayout
        Friend ReadOnly Name As String
        Friend ReadOnly Placeholders As New List(Of Shape)()

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        ''' <summary>The standard layouts: title and text, and title with an object over text. Any other name has no placeholders.</summary>
        Friend Shared Function Standard(name As String) As CustomLayout
            Dim layout As New CustomLayout(name)
            Select Case name
                Case PpSlideLayout.ppLayoutText.ToString()
                    layout.Add("Title", 36, 21.6F, 648, 90, 36)
                    layout.Add("Text Placeholder", 36, 126, 648, 356.4F, 20)
                Case PpSlideLayout.ppLayoutObjectOverText.ToString()
                    layout.Add("Title", 36, 21.6F, 648, 90, 36)
                    layout.Add("Content Placeholder", 36, 126, 648, 171, 20)
                    layout.Add("Text Placeholder", 36, 309.6F, 648, 171, 20)
            End Select
            Return layout
        End Function

        Private Sub Add(kind As String, left As Single, top As Single, width As Single, height As Single, size As Single)
            Dim placeholder As New Shape(kind) With {.Left = left, .Top = top, .Width = width, .Height = height}
            placeholder.Frame = New TextFrame(New TextFormat() With {.Size = size})
            Placeholders.Add(placeholder)
        End Sub
    End Class

    Public Class Shapes
        Implements IEnumerable

        Private ReadOnly pSlide As Slide

        Friend Sub New(slide As Slide)
            pSlide = slide
        End Sub

        ''' <summary>A shape by name, or by position from 1.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Shape
            Get
                Dim list As List(Of Shape) = pSlide.ShapeList
                If TypeOf Index Is String Then
                    Dim found As Shape = list.FirstOrDefault(Function(s) s.Name = CStr(Index))
                    If found IsNot Nothing Then Return found
                ElseIf CInt(Index) >= 1 AndAlso CInt(Index) <= list.Count Then
                    Return list(CInt(Index) - 1)
                End If
                Throw New COMException("Item " & Convert.ToString(Index) & " not found in the Shapes collection.")
            End Get
        End Property

        Public Function AddTable(NumRows As Integer, NumColumns As Integer, Optional Left As Single = 0, Optional Top As Single = 0, Optional Width As Single = 600, Optional Height As Single = 300) As Shape
            Dim shape As New Shape(pSlide.NewShapeName("Table")) With {.Left = Left, .Top = Top, .Width = Width, .Height = Height}
            shape.Grid = New Table(NumRows, NumColumns, Width, Height)
            pSlide.ShapeList.Add(shape)
            Return shape
        End Function

        ''' <summary>A picture; embedded (its bytes read at once) unless only linked.</summary>
        Public Function AddPicture(FileName As String, LinkToFile As MsoTriState, SaveWithDocument As MsoTriState, Left As Single, Top As Single, Optional Width As Single = -1, Optional Height As Single = -1) As Shape
            Dim shape As New Shape(pSlide.NewShapeName("Picture")) With {.Left = Left, .Top = Top, .Width = Width, .Height = Height}
            ' Any picture that is not saved only as a link is embedded here, even when LinkToFile
            ' and SaveWithDocument are both msoFalse, a pair that PowerPoint rejects because an
            ' unlinked picture must be saved with the document.
            If SaveWithDocument <> MsoTriState.msoFalse OrElse LinkToFile = MsoTriState.msoFalse Then
                shape.PictureData = File.ReadAllBytes(FileName)
                shape.PictureSource = Path.GetFileName(FileName)
            Else
                If Not File.Exists(FileName) Then Throw New FileNotFoundException("The picture file was not found.", FileName)
                shape.PictureSource = Path.GetFullPath(FileName)
            End If
            If Width < 0 OrElse Height < 0 Then
                Using image As Image = Image.FromFile(FileName)
                    If Width < 0 Then shape.Width = image.Width * 72.0F / image.HorizontalResolution
                    If Height < 0 Then shape.Height = image.Height * 72.0F / image.VerticalResolution
                End Using
            End If
            pSlide.ShapeList.Add(shape)
            Return shape
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pSlide.ShapeList.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>A text box or placeholder (Frame), a table (Grid) or a picture (PictureSource and PictureData).</summary>
    Public Class Shape
        Friend ReadOnly ShapeName As String
        Friend Frame As TextFrame
        Friend Grid As Table
        Friend PictureSource As String
        Friend PictureData As Byte()

        Friend Sub New(name As String)
            ShapeName = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return ShapeName
            End Get
        End Property

        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Visible As MsoTriState = MsoTriState.msoTrue

        Public ReadOnly Property HasTextFrame As MsoTriState
            Get
                Return If(Frame IsNot Nothing, MsoTriState.msoTrue, MsoTriState.msoFalse)
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextFrame
            Get
                If Frame Is Nothing Then Throw New COMException("This shape has no text frame.")
                Return Frame
            End Get
        End Property

        Public ReadOnly Property Table As Table
            Get
                If Grid Is Nothing Then Throw New COMException("This shape is not a table.")
                Return Grid
            End Get
        End Property

        Friend Function Clone() As Shape
            Return Clone(ShapeName)
        End Function

        Friend Function Clone(name As String) As Shape
            Dim copy As New Shape(name) With {.Left = Left, .Top = Top, .Width = Width, .Height = Height, .Visible = Visible,
                                               .PictureSource = PictureSource, .PictureData = PictureData}
            If Frame IsNot Nothing Then copy.Frame = Frame.Clone()
            If Grid IsNot Nothing Then copy.Grid = Grid.Clone()
            Return copy
        End Function
    End Class

End Namespace
