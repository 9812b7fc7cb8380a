' Stand-in for ComponentOne C1Chart (C1.Win.C1Chart.C1Chart): a chart control written from the
' calls of this program only. It keeps the chart groups, series, axes and labels the program sets
' (ChartModel.vb) and paints a plain bar, line or pie chart from them, on screen and into the
' pictures of SaveImage and GetImage.

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.IO

Namespace C1.Win.C1Chart

    Public Class C1Chart
        Inherits UserControl
        Implements ISupportInitialize

        Private Const Gap As Single = 4

        Private ReadOnly _area As New Area
        Private ReadOnly _groups As New ChartGroupCollection
        Private ReadOnly _header As New Title
        Private ReadOnly _labels As ChartLabels
        Private _initializing As Boolean

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            _labels = New ChartLabels(Me)
        End Sub

        ' The program changes the chart through these four parts, so each access repaints it.
        Public ReadOnly Property ChartArea As Area
            Get
                Changed()
                Return _area
            End Get
        End Property

        Public ReadOnly Property ChartGroups As ChartGroupCollection
            Get
                Changed()
                Return _groups
            End Get
        End Property

        Public ReadOnly Property Header As Title
            Get
                Changed()
                Return _header
            End Get
        End Property

        Public ReadOnly Property ChartLabels As ChartLabels
            Get
                Changed()
                Return _labels
            End Get
        End Property

        ''' <summary>The designer's settings string from the form resources; kept as given.</summary>
        Public Property PropBag As String

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Changed()
        End Sub

        ''' <summary>Writes the chart at the control's size to fileName. A format without an encoder
        ''' (the metafile formats) is written as PNG, as Image.Save does.</summary>
        Public Sub SaveImage(fileName As String, imgFormat As ImageFormat)
            Using picture = DrawPicture(Size)
                picture.Save(fileName, imgFormat)
            End Using
        End Sub

        ''' <summary>Returns a picture of the chart at imageSize, encoded in imgFormat.</summary>
        Public Function GetImage(imgFormat As ImageFormat, imageSize As Size) As Image
            Using picture = DrawPicture(imageSize)
                Dim stream As New MemoryStream
                picture.Save(stream, imgFormat)
                Return Image.FromStream(stream)
            End Using
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not _initializing Then Render(e.Graphics, ClientRectangle)
        End Sub

        Private Sub Changed()
            If IsHandleCreated AndAlso Not InvokeRequired Then Invalidate()
        End Sub

        Private Function DrawPicture(pictureSize As Size) As Bitmap
            Dim picture As New Bitmap(Math.Max(1, pictureSize.Width), Math.Max(1, pictureSize.Height))
            Using g = Graphics.FromImage(picture)
                g.Clear(BackColor)
                Render(g, New Rectangle(Point.Empty, picture.Size))
            End Using
            Return picture
        End Function

        Private Sub Render(g As Graphics, bounds As Rectangle)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = TextRenderingHint.AntiAlias
            Dim area As RectangleF = bounds
            Using textBrush As New SolidBrush(ForeColor)
                If _header.Visible AndAlso Not String.IsNullOrEmpty(_header.Text) Then
                    Dim titleSize = g.MeasureString(_header.Text, _header.Style.Font)
                    Dim pos As New PointF(bounds.X + (bounds.Width - titleSize.Width) / 2, bounds.Y + Gap)
                    If _header.HasLocation Then pos = New PointF(bounds.X + _header.Location.X, bounds.Y + _header.Location.Y)
                    g.DrawString(_header.Text, _header.Style.Font, textBrush, pos)
                    area = RectangleF.FromLTRB(area.Left, Math.Max(area.Top, pos.Y + titleSize.Height), area.Right, area.Bottom)
                End If
                If Not _area.Visible Then Return
                FillColoured(g, _area.Style.BackColor, area)
                area.Inflate(-2 * Gap, -2 * Gap)
                Dim anchors As New Dictionary(Of String, PointF)
                If _groups.Group0.ChartType = Chart2DTypeEnum.Pie Then
                    DrawPies(g, _groups.Group0, area, textBrush, anchors)
                Else
                    DrawPlot(g, area, textBrush, anchors)
                End If
                DrawLabels(g, anchors)
            End Using
        End Sub

#Region "Axes and plot"

        Private Sub DrawPlot(g As Graphics, area As RectangleF, textBrush As Brush, anchors As Dictionary(Of String, PointF))
            Dim catAxis = _area.AxisX
            Dim valAxis = _area.AxisY
            Dim inverted = _area.Inverted

            ' Ranges: the X values with half a point distance on each side, and the (stacked) Y values with 0.
            Dim xMin = Double.MaxValue, xMax = Double.MinValue, yMin = 0.0, yMax = 0.0
            Dim spacing = Math.Min(XSpacing(_groups.Group0), XSpacing(_groups.Group1))
            Extend(_groups.Group0, xMin, xMax, yMin, yMax)
            Extend(_groups.Group1, xMin, xMax, yMin, yMax)
            If xMin > xMax Then
                xMin = 0
                xMax = 0
            End If
            Dim xLo = If(catAxis.AutoMin, xMin - spacing / 2, catAxis.Min)
            Dim xHi = If(catAxis.AutoMax, xMax + spacing / 2, catAxis.Max)
            Dim yLo = If(valAxis.AutoMin, yMin, valAxis.Min)
            Dim yHi = If(valAxis.AutoMax, yMax, valAxis.Max)
            If xHi <= xLo Then xHi = xLo + 1
            If yHi <= yLo Then yHi = yLo + 1

            Dim leftAxis = If(inverted, catAxis, valAxis)
            Dim bottomAxis = If(inverted, valAxis, catAxis)
            Dim leftRange = If(inverted, {xLo, xHi}, {yLo, yHi})
            Dim bottomRange = If(inverted, {yLo, yHi}, {xLo, xHi})
            Dim leftTexts = Annotations(leftAxis, leftRange(0), leftRange(1))
            Dim bottomTexts = Annotations(bottomAxis, bottomRange(0), bottomRange(1))

            Dim depth = Math.Max(Depth3D(_groups.Group0), Depth3D(_groups.Group1))
            Dim plot = RectangleF.FromLTRB(area.Left + AxisMargin(g, leftAxis, leftTexts, True),
                                           area.Top + Gap + depth,
                                           area.Right - 2 * Gap - depth,
                                           area.Bottom - AxisMargin(g, bottomAxis, bottomTexts, False))
            If plot.Width < 10 OrElse plot.Height < 10 Then Return
            FillColoured(g, _area.PlotArea.BackColor, plot)

            Dim toScreen = Function(x As Double, y As Double) As PointF
                               Dim fx = (x - xLo) / (xHi - xLo)
                               Dim fy = (y - yLo) / (yHi - yLo)
                               If inverted Then Return New PointF(CSng(plot.Left + fy * plot.Width), CSng(plot.Bottom - fx * plot.Height))
                               Return New PointF(CSng(plot.Left + fx * plot.Width), CSng(plot.Bottom - fy * plot.Height))
                           End Function
            Dim axisPoint = Function(axis As Axis, v As Double) As PointF
                                Return If(axis Is catAxis, toScreen(v, yLo), toScreen(xLo, v))
                            End Function

            ' Grid lines across the plot at the major steps of each axis.
            Using gridPen As New Pen(Color.LightGray)
                ' Grid lines are always light gray here, whatever colour the axis's GridMajor
                ' carries, whereas C1Chart draws them in the GridMajor colour.
                If catAxis.GridMajor.Visible Then
                    For Each v In MajorSteps(catAxis, xLo, xHi)
                        g.DrawLine(gridPen, toScreen(v, yLo), toScreen(v, yHi))
                    Next
                End If
                If valAxis.GridMajor.Visible Then
                    For Each v In MajorSteps(valAxis, yLo, yHi)
                        g.DrawLine(gridPen, toScreen(xLo, v), toScreen(xHi, v))
                    Next
                End If
            End Using

            Dim state = g.Save()
            g.SetClip(RectangleF.FromLTRB(plot.Left, plot.Top - depth, plot.Right + depth, plot.Bottom))
            ' Group1 is scaled by the same toScreen as Group0, so it shares the left Y range. In
            ' C1Chart, Group1 is plotted against AxisY2 with its own scale.
            DrawGroup(g, _groups.Group1, 1, toScreen, anchors)
            DrawGroup(g, _groups.Group0, 0, toScreen, anchors)
            g.Restore(state)

            Using axisPen As New Pen(ForeColor)
                ' A visible AxisY2 only adds a plain line at the plot's right edge, with no ticks,
                ' annotations or title. C1Chart draws it as a full second axis.
                If _area.AxisY2.Visible Then g.DrawLine(axisPen, plot.Right, plot.Top, plot.Right, plot.Bottom)
                DrawAxis(g, leftAxis, True, leftRange, leftTexts, plot, area, axisPen, textBrush, axisPoint)
                DrawAxis(g, bottomAxis, False, bottomRange, bottomTexts, plot, area, axisPen, textBrush, axisPoint)
            End Using
        End Sub

        ''' <summary>Width (left axis) or height (bottom axis) taken by an axis: annotation, ticks and title.</summary>
        Private Shared Function AxisMargin(g As Graphics, axis As Axis, texts As List(Of KeyValuePair(Of Double, String)), isLeft As Boolean) As Single
            If Not axis.Visible Then Return Gap
            Dim margin = 2 * Gap
            For Each t In texts
                Dim extent = RotatedSize(g.MeasureString(t.Value, axis.Font), axis.AnnotationRotation)
                margin = Math.Max(margin, If(isLeft, extent.Width, extent.Height) + 2 * Gap)
            Next
            If Not String.IsNullOrEmpty(axis.Text) Then margin += g.MeasureString(axis.Text, axis.Font).Height
            Return margin
        End Function

        Private Sub DrawAxis(g As Graphics, axis As Axis, isLeft As Boolean, range As Double(), texts As List(Of KeyValuePair(Of Double, String)),
                             plot As RectangleF, area As RectangleF, axisPen As Pen, textBrush As Brush, axisPoint As Func(Of Axis, Double, PointF))
            If Not axis.Visible Then Return
            If isLeft Then
                g.DrawLine(axisPen, plot.Left, plot.Top, plot.Left, plot.Bottom)
            Else
                g.DrawLine(axisPen, plot.Left, plot.Bottom, plot.Right, plot.Bottom)
            End If
            Dim steps = MajorSteps(axis, range(0), range(1))
            For i = 0 To steps.Count - 1
                If axis.TickMajor <> TickMarksEnum.None Then DrawTick(g, axisPen, axisPoint(axis, steps(i)), isLeft, Gap)
                If axis.TickMinor <> TickMarksEnum.None AndAlso i > 0 Then DrawTick(g, axisPen, axisPoint(axis, (steps(i - 1) + steps(i)) / 2), isLeft, Gap / 2)
            Next
            For Each t In texts
                Dim p = axisPoint(axis, t.Key)
                Dim extent = RotatedSize(g.MeasureString(t.Value, axis.Font), axis.AnnotationRotation)
                Dim centre = If(isLeft, New PointF(plot.Left - Gap - extent.Width / 2, p.Y), New PointF(p.X, plot.Bottom + Gap + extent.Height / 2))
                DrawRotated(g, t.Value, axis.Font, textBrush, centre, axis.AnnotationRotation)
            Next
            If Not String.IsNullOrEmpty(axis.Text) Then
                Dim height = g.MeasureString(axis.Text, axis.Font).Height
                If isLeft Then
                    DrawRotated(g, axis.Text, axis.Font, textBrush, New PointF(area.Left + height / 2, (plot.Top + plot.Bottom) / 2), 90)
                Else
                    DrawRotated(g, axis.Text, axis.Font, textBrush, New PointF((plot.Left + plot.Right) / 2, area.Bottom - height / 2), 0)
                End If
            End If
        End Sub

        Private Shared Sub DrawTick(g As Graphics, pen As Pen, p As PointF, isLeft As Boolean, length As Single)
            If isLeft Then
                g.DrawLine(pen, p.X - length, p.Y, p.X, p.Y)
            Else
                g.DrawLine(pen, p.X, p.Y, p.X, p.Y + length)
            End If
        End Sub

        ''' <summary>The texts along an axis: its value labels within lo..hi.</summary>
        Private Shared Function Annotations(axis As Axis, lo As Double, hi As Double) As List(Of KeyValuePair(Of Double, String))
            Dim texts As New List(Of KeyValuePair(Of Double, String))
            ' Only the axis's ValueLabels become annotations, so an axis without value labels
            ' shows no numbers at all, although ticks and grid steps are still drawn. C1Chart can
            ' instead annotate an axis with its numeric values.
            For i = 0 To axis.ValueLabels.Count - 1
                Dim label = axis.ValueLabels(i)
                If label.NumericValue >= lo AndAlso label.NumericValue <= hi Then texts.Add(New KeyValuePair(Of Double, String)(label.NumericValue, label.Text))
            Next
            Return texts
        End Function

        ''' <summary>Multiples of the grid spacing (or of a round step when AutoSpace is set) within lo..hi.</summary>
        Private Shared Function MajorSteps(axis As Axis, lo As Double, hi As Double) As List(Of Double)
            Dim stepSize = axis.GridMajor.Spacing
            If axis.GridMajor.AutoSpace OrElse stepSize <= 0 OrElse (hi - lo) / stepSize > 200 Then
                Dim raw = (hi - lo) / 5
                Dim magnitude = Math.Pow(10, Math.Floor(Math.Log10(raw)))
                Dim f = raw / magnitude
                stepSize = magnitude * If(f <= 1, 1, If(f <= 2, 2, If(f <= 5, 5, 10)))
            End If
            Dim steps As New List(Of Double)
            Dim v = Math.Ceiling(lo / stepSize - 0.000000001) * stepSize
            While v <= hi + stepSize * 0.000000001
                steps.Add(v)
                v += stepSize
            End While
            Return steps
        End Function

#End Region

#Region "Series"

        Private Sub DrawGroup(g As Graphics, group As ChartGroup, groupIndex As Integer, toScreen As Func(Of Double, Double, PointF), anchors As Dictionary(Of String, PointF))
            Dim list = group.ChartData.SeriesList
            Dim width = XSpacing(group) * group.Bar.ClusterWidth / 100
            Dim depth = Depth3D(group)
            Dim positive As New Dictionary(Of Integer, Double)
            Dim negative As New Dictionary(Of Integer, Double)
            For i = 0 To list.Count - 1
                Dim series = list(i)
                Dim seriesColor = series.FillStyle.Color1
                Dim points As New List(Of PointF)
                For j = 0 To series.Length - 1
                    Dim y = series.Y(j)
                    If Missing(group, y) Then Continue For
                    ' Stacked series start where the series before them ended at the same point.
                    Dim y0 = 0.0
                    If group.Stacked Then
                        Dim sums = If(y >= 0, positive, negative)
                        sums.TryGetValue(j, y0)
                        sums(j) = y0 + y
                    End If
                    Dim y1 = y0 + y
                    Dim x = series.X(j)
                    ' Any group type other than Line is drawn as bars here (Pie is handled before
                    ' DrawPlot). C1Chart draws its other types, such as area, bubble or radar
                    ' charts, each in its own form.
                    If group.ChartType = Chart2DTypeEnum.Line Then
                        points.Add(toScreen(x, y1))
                    Else
                        Dim x0 = x - width / 2
                        Dim x1 = x + width / 2
                        If Not group.Stacked Then
                            x0 = x - width / 2 + i * width / list.Count
                            x1 = x0 + width / list.Count
                        End If
                        DrawBar(g, toScreen(x0, y0), toScreen(x1, y1), seriesColor, group.ShowOutline, depth)
                        x = (x0 + x1) / 2
                    End If
                    anchors(AnchorKey(groupIndex, i, j)) = toScreen(x, y1)
                Next
                If points.Count > 0 AndAlso seriesColor.A > 0 Then
                    Using pen As New Pen(seriesColor, 2), brush As New SolidBrush(seriesColor)
                        If points.Count > 1 Then g.DrawLines(pen, points.ToArray())
                        For Each p In points
                            g.FillRectangle(brush, p.X - 3, p.Y - 3, 6, 6)
                        Next
                    End Using
                End If
            Next
        End Sub

        Private Shared Sub DrawBar(g As Graphics, a As PointF, b As PointF, barColor As Color, outline As Boolean, depth As Single)
            If barColor.A = 0 Then Return
            Dim r = RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y))
            If depth > 0 Then
                Using top As New SolidBrush(Color.FromArgb(barColor.A, ControlPaint.Light(barColor))),
                      side As New SolidBrush(Color.FromArgb(barColor.A, ControlPaint.Dark(barColor)))
                    g.FillPolygon(top, {New PointF(r.Left, r.Top), New PointF(r.Left + depth, r.Top - depth), New PointF(r.Right + depth, r.Top - depth), New PointF(r.Right, r.Top)})
                    g.FillPolygon(side, {New PointF(r.Right, r.Top), New PointF(r.Right + depth, r.Top - depth), New PointF(r.Right + depth, r.Bottom - depth), New PointF(r.Right, r.Bottom)})
                End Using
            End If
            Using fill As New SolidBrush(barColor)
                g.FillRectangle(fill, r)
            End Using
            If outline Then
                Using pen As New Pen(Color.FromArgb(barColor.A, ControlPaint.Dark(barColor)))
                    g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)
                End Using
            End If
        End Sub

        ''' <summary>One pie per point, one slice per series; the X value label of the point below it.</summary>
        Private Sub DrawPies(g As Graphics, group As ChartGroup, area As RectangleF, textBrush As Brush, anchors As Dictionary(Of String, PointF))
            Dim list = group.ChartData.SeriesList
            Dim count = 0
            For i = 0 To list.Count - 1
                count = Math.Max(count, list(i).Length)
            Next
            If count = 0 Then Return
            Dim font = _area.AxisX.Font
            Dim captionHeight = g.MeasureString("X", font).Height
            Dim cell = area.Width / count
            Dim diameter = Math.Max(1, Math.Min(cell, area.Height - captionHeight) * 0.9F)
            For j = 0 To count - 1
                Dim total = 0.0
                For i = 0 To list.Count - 1
                    If j < list(i).Length AndAlso Not Missing(group, list(i).Y(j)) Then total += Math.Abs(list(i).Y(j))
                Next
                Dim outer As New RectangleF(area.Left + cell * j + (cell - diameter) / 2, area.Top + (area.Height - captionHeight - diameter) / 2, diameter, diameter)
                Dim centre As New PointF(outer.X + diameter / 2, outer.Y + diameter / 2)
                Dim innerSize = diameter * group.Pie.InnerRadius / 100
                Dim inner As New RectangleF(centre.X - innerSize / 2, centre.Y - innerSize / 2, innerSize, innerSize)
                Dim start = -90.0F
                For i = 0 To list.Count - 1
                    Dim series = list(i)
                    If total <= 0 OrElse j >= series.Length OrElse Missing(group, series.Y(j)) Then Continue For
                    Dim sweep = CSng(360 * Math.Abs(series.Y(j)) / total)
                    If sweep <= 0 Then Continue For
                    Using path As New GraphicsPath, fill As New SolidBrush(series.FillStyle.Color1), pen As New Pen(Color.FromArgb(series.FillStyle.Color1.A, ControlPaint.Dark(series.FillStyle.Color1)))
                        If innerSize > 0 Then
                            path.AddArc(outer, start, sweep)
                            path.AddArc(inner, start + sweep, -sweep)
                            path.CloseFigure()
                        Else
                            path.AddPie(outer.X, outer.Y, outer.Width, outer.Height, start, sweep)
                        End If
                        g.FillPath(fill, path)
                        If group.ShowOutline AndAlso series.FillStyle.Color1.A > 0 Then g.DrawPath(pen, path)
                    End Using
                    Dim middle = (start + sweep / 2) * Math.PI / 180
                    anchors(AnchorKey(0, i, j)) = New PointF(CSng(centre.X + Math.Cos(middle) * diameter / 2), CSng(centre.Y + Math.Sin(middle) * diameter / 2))
                    start += sweep
                Next
                For k = 0 To _area.AxisX.ValueLabels.Count - 1
                    Dim label = _area.AxisX.ValueLabels(k)
                    If list(0).Length > j AndAlso label.NumericValue = list(0).X(j) Then
                        DrawRotated(g, label.Text, font, textBrush, New PointF(centre.X, outer.Bottom + captionHeight / 2), 0)
                    End If
                Next
            Next
        End Sub

        ''' <summary>Smallest distance between the X values of a group (1 when there is none).</summary>
        Private Shared Function XSpacing(group As ChartGroup) As Double
            Dim xs As New SortedSet(Of Double)
            Dim list = group.ChartData.SeriesList
            For i = 0 To list.Count - 1
                For j = 0 To list(i).Length - 1
                    xs.Add(list(i).X(j))
                Next
            Next
            Dim spacing = Double.MaxValue
            Dim previous = Double.NaN
            For Each x In xs
                If Not Double.IsNaN(previous) Then spacing = Math.Min(spacing, x - previous)
                previous = x
            Next
            Return If(spacing = Double.MaxValue, 1.0, spacing)
        End Function

        ''' <summary>Widens the ranges to the X values and the (stacked) Y values of a group.</summary>
        Private Shared Sub Extend(group As ChartGroup, ByRef xMin As Double, ByRef xMax As Double, ByRef yMin As Double, ByRef yMax As Double)
            Dim list = group.ChartData.SeriesList
            Dim positive As New Dictionary(Of Integer, Double)
            Dim negative As New Dictionary(Of Integer, Double)
            For i = 0 To list.Count - 1
                For j = 0 To list(i).Length - 1
                    Dim y = list(i).Y(j)
                    If Missing(group, y) Then Continue For
                    xMin = Math.Min(xMin, list(i).X(j))
                    xMax = Math.Max(xMax, list(i).X(j))
                    If group.Stacked Then
                        Dim sums = If(y >= 0, positive, negative)
                        Dim sum = 0.0
                        sums.TryGetValue(j, sum)
                        y += sum
                        sums(j) = y
                    End If
                    yMin = Math.Min(yMin, y)
                    yMax = Math.Max(yMax, y)
                Next
            Next
        End Sub

        ''' <summary>A point that is not drawn: its Y is the group's Hole value or not a number.</summary>
        Private Shared Function Missing(group As ChartGroup, y As Double) As Boolean
            Return y = group.ChartData.Hole OrElse Double.IsNaN(y) OrElse Double.IsInfinity(y)
        End Function

        Private Function Depth3D(group As ChartGroup) As Single
            Return If(group.Use3D AndAlso group.ChartData.SeriesList.Count > 0, _area.PlotArea.View3D.Depth / 2.0F, 0)
        End Function

#End Region

#Region "Labels and drawing helpers"

        Private Shared Function AnchorKey(group As Integer, series As Integer, point As Integer) As String
            Return group & "/" & series & "/" & point
        End Function

        ''' <summary>Draws the visible data-point labels beside the points they are attached to.</summary>
        Private Sub DrawLabels(g As Graphics, anchors As Dictionary(Of String, PointF))
            Dim style = _labels.DefaultLabelStyle
            Using fore As New SolidBrush(style.ForeColor), back As New SolidBrush(style.BackColor), pen As New Pen(style.ForeColor)
                For i = 0 To _labels.LabelsCollection.Count - 1
                    Dim label = _labels.LabelsCollection(i)
                    Dim anchor As PointF
                    Dim data = label.AttachMethodData
                    If Not label.Visible OrElse String.IsNullOrEmpty(label.Text) OrElse
                       Not anchors.TryGetValue(AnchorKey(data.GroupIndex, data.SeriesIndex, data.PointIndex), anchor) Then Continue For
                    Dim size = g.MeasureString(label.Text, style.Font) + New SizeF(4, 2)
                    Dim box As New RectangleF(anchor.X - size.Width / 2, anchor.Y - label.Offset - size.Height, size.Width, size.Height)
                    Dim joint As New PointF(anchor.X, box.Bottom)
                    ' Only East moves the box beside the point; every other compass value leaves
                    ' it centred above the point. C1Chart places the label in the direction each
                    ' compass value names.
                    If label.Compass = LabelCompassEnum.East Then
                        box = New RectangleF(anchor.X + label.Offset, anchor.Y - size.Height / 2, size.Width, size.Height)
                        joint = New PointF(box.Left, anchor.Y)
                    End If
                    If label.Connected Then g.DrawLine(pen, anchor, joint)
                    If style.Opaque Then g.FillRectangle(back, box)
                    ' Only Solid and Raised borders are drawn, and any other border style gives no
                    ' border here, unlike C1Chart, which draws its other styles too.
                    Select Case style.Border.BorderStyle
                        Case BorderStyleEnum.Solid
                            g.DrawRectangle(pen, box.X, box.Y, box.Width, box.Height)
                        Case BorderStyleEnum.Raised
                            ControlPaint.DrawBorder3D(g, Rectangle.Round(box), Border3DStyle.Raised)
                    End Select
                    g.DrawString(label.Text, style.Font, fore, box.X + 2, box.Y + 1)
                Next
            End Using
        End Sub

        ''' <summary>Draws text turned by angle degrees (counter-clockwise) around its centre.</summary>
        Private Shared Sub DrawRotated(g As Graphics, text As String, font As Font, brush As Brush, centre As PointF, angle As Single)
            Dim state = g.Save()
            g.TranslateTransform(centre.X, centre.Y)
            g.RotateTransform(-angle)
            Using format As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(text, font, brush, 0, 0, format)
            End Using
            g.Restore(state)
        End Sub

        ''' <summary>Size of the box around a text of the given size turned by angle degrees.</summary>
        Private Shared Function RotatedSize(size As SizeF, angle As Single) As SizeF
            Dim a = angle * Math.PI / 180
            Return New SizeF(CSng(Math.Abs(size.Width * Math.Cos(a)) + Math.Abs(size.Height * Math.Sin(a))),
                             CSng(Math.Abs(size.Width * Math.Sin(a)) + Math.Abs(size.Height * Math.Cos(a))))
        End Function

        Private Shared Sub FillColoured(g As Graphics, fillColor As Color, area As RectangleF)
            If fillColor.A = 0 Then Return
            Using brush As New SolidBrush(fillColor)
                g.FillRectangle(brush, area)
            End Using
        End Sub

#End Region

    End Class

End Namespace
