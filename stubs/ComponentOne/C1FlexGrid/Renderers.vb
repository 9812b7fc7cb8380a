' Stand-in for the ComponentOne grid (C1.Win.C1FlexGrid), written from this program's own calls:
' the renderers that paint a grid's cells in the colours of a window theme.
Namespace C1.Win.C1FlexGrid

    ''' <summary>
    ''' Paints cells for a grid whose Renderer is set. The grid calls OnDrawCell once with the
    ''' cell's kind (Normal, Fixed, Highlight, Cursor) for background and content, then once with
    ''' GridLine for its grid lines.
    ''' </summary>
    Public Class C1FlexGridRenderer
        Public Enum CellType
            Normal
            Fixed
            Highlight
            Cursor
            GridLine
        End Enum

        Public Overridable Sub OnDrawCell(flex As C1FlexGridBase, e As OwnerDrawCellEventArgs, cellType As C1FlexGridRenderer.CellType)
            If cellType = C1FlexGridRenderer.CellType.GridLine Then
                e.DrawCell(DrawCellFlags.Border)
            Else
                e.DrawCell(DrawCellFlags.Background Or DrawCellFlags.Content)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Fixed cells get a header gradient and text colour, fixed grid lines the theme's border
    ''' colour, and selected cells (not the cursor cell, which keeps the Focus style) the
    ''' Highlight colour. The plain class uses the blue theme.
    ''' </summary>
    Public Class GridRendererOffice2007
        Inherits C1FlexGridRenderer

        Private ReadOnly _headerTop As Color
        Private ReadOnly _headerBottom As Color
        Private ReadOnly _headerLine As Color
        Private ReadOnly _headerText As Color

        Public Sub New()
            Me.New(Color.FromArgb(227, 239, 255), Color.FromArgb(175, 210, 255), Color.FromArgb(101, 147, 207), Color.FromArgb(21, 66, 139), Color.FromArgb(255, 226, 148))
        End Sub

        Protected Sub New(headerTop As Color, headerBottom As Color, headerLine As Color, headerText As Color, highlight As Color)
            _headerTop = headerTop
            _headerBottom = headerBottom
            _headerLine = headerLine
            _headerText = headerText
            Me.Highlight = highlight
        End Sub

        ''' <summary>Back colour of selected cells; Color.Empty leaves them to the Highlight style.</summary>
        Public Property Highlight As Color

        Public Overrides Sub OnDrawCell(flex As C1FlexGridBase, e As OwnerDrawCellEventArgs, cellType As C1FlexGridRenderer.CellType)
            Select Case cellType
                Case C1FlexGridRenderer.CellType.Fixed
                    If e.Bounds.Width > 0 AndAlso e.Bounds.Height > 0 Then
                        Using b As New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, _headerTop, _headerBottom, 90.0F)
                            e.Graphics.FillRectangle(b, e.Bounds)
                        End Using
                    End If
                    e.Style.ForeColor = _headerText
                    e.DrawCell(DrawCellFlags.Content)
                Case C1FlexGridRenderer.CellType.Highlight
                    e.DrawCell(DrawCellFlags.Background)
                    If Not Highlight.IsEmpty Then
                        Using b As New SolidBrush(Highlight)
                            e.Graphics.FillRectangle(b, e.Bounds)
                        End Using
                    End If
                    e.DrawCell(DrawCellFlags.Content)
                Case C1FlexGridRenderer.CellType.GridLine
                    If e.Row < flex.Rows.Fixed OrElse e.Col < flex.Cols.Fixed Then e.Style.Border.Color = _headerLine
                    MyBase.OnDrawCell(flex, e, cellType)
                Case Else
                    MyBase.OnDrawCell(flex, e, cellType)
            End Select
        End Sub
    End Class

    Public Class GridRendererOffice2007Blue
        Inherits GridRendererOffice2007

        Public Sub New()
            MyBase.New(Color.FromArgb(227, 239, 255), Color.FromArgb(175, 210, 255), Color.FromArgb(101, 147, 207), Color.FromArgb(21, 66, 139), Color.FromArgb(255, 226, 148))
        End Sub
    End Class

    Public Class GridRendererOffice2007Silver
        Inherits GridRendererOffice2007

        Public Sub New()
            MyBase.New(Color.FromArgb(248, 248, 250), Color.FromArgb(208, 212, 221), Color.FromArgb(145, 153, 164), Color.FromArgb(76, 83, 92), Color.FromArgb(255, 226, 148))
        End Sub
    End Class

    Public Class GridRendererOffice2007Black
        Inherits GridRendererOffice2007

        Public Sub New()
            MyBase.New(Color.FromArgb(96, 96, 96), Color.FromArgb(48, 48, 48), Color.FromArgb(30, 30, 30), Color.White, Color.FromArgb(255, 226, 148))
        End Sub
    End Class

    Public Class GridRendererOffice2010Blue
        Inherits GridRendererOffice2007

        Public Sub New()
            MyBase.New(Color.FromArgb(236, 243, 252), Color.FromArgb(207, 221, 238), Color.FromArgb(160, 182, 212), Color.FromArgb(30, 57, 91), Color.FromArgb(252, 222, 134))
        End Sub
    End Class

    Public Class GridRendererOffice2010Silver
        Inherits GridRendererOffice2007

        Public Sub New()
            MyBase.New(Color.FromArgb(250, 251, 252), Color.FromArgb(225, 228, 233), Color.FromArgb(182, 186, 192), Color.FromArgb(59, 59, 59), Color.FromArgb(252, 222, 134))
        End Sub
    End Class

    Public Class GridRendererOffice2010Black
        Inherits GridRendererOffice2007

        Public Sub New()
            MyBase.New(Color.FromArgb(113, 113, 113), Color.FromArgb(70, 70, 70), Color.FromArgb(45, 45, 45), Color.White, Color.FromArgb(252, 222, 134))
        End Sub
    End Class

End Namespace
