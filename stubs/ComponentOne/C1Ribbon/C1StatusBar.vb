' Stand-in for the ComponentOne ribbon status bar (C1.Win.C1Ribbon), written from this program's own
' calls: a bar docked at the bottom showing its left pane's items from the left and its right
' pane's items from the right. A click anywhere on it raises its Click.
Imports System.ComponentModel

Namespace C1.Win.C1Ribbon

    Public Class C1StatusBar
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _left As RibbonItemCollection
        Private ReadOnly _right As RibbonItemCollection
        Private ReadOnly _area As RibbonItemArea
        Private _initializing As Boolean

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            _left = New RibbonItemCollection(Me)
            _right = New RibbonItemCollection(Me)
            _area = New RibbonItemArea(Me)
            Dock = DockStyle.Bottom
        End Sub

        Public ReadOnly Property LeftPaneItems As RibbonItemCollection
            Get
                Return _left
            End Get
        End Property

        Public ReadOnly Property RightPaneItems As RibbonItemCollection
            Get
                Return _right
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            ItemsChanged()
        End Sub

        Friend Function AllItems() As IEnumerable(Of RibbonItem)
            Return _left.Concat(_right)
        End Function

        Friend Sub ItemsChanged()
            If _initializing Then Return
            Dim rowH As Integer = RibbonLayout.RowHeight(Font)
            _area.Clear()
            _area.AddRow(_left, 4, 1, rowH, False)
            _area.AddRow(_right, Width - 4, 1, rowH, True)
            _area.PlaceHosted()
            If Height <> rowH + 2 Then Height = rowH + 2
            Invalidate()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            ItemsChanged()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            ItemsChanged()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim pal As RibbonPalette = RibbonPalette.ForControl(Me)
            e.Graphics.Clear(pal.Header)
            Using border As New Pen(pal.Border)
                e.Graphics.DrawLine(border, 0, 0, Width, 0)
            End Using
            _area.Paint(e.Graphics, pal, Integer.MaxValue)
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            _area.MouseMove(e.Location)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left Then _area.MouseDown(e.Location)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _area.MouseUp(e.Location)
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            _area.MouseLeave()
            If Not RectangleToScreen(ClientRectangle).Contains(Control.MousePosition) Then MyBase.OnMouseLeave(e)
        End Sub

        Friend Sub HostedMouseLeave()
            OnMouseLeave(EventArgs.Empty)
        End Sub
    End Class

End Namespace
