Imports System.Drawing.Drawing2D

''' <summary>
''' A split button that shows its image over a bar in the picked colour. A click on the main part
''' raises Click, so the owner can apply PickedColor again; a click on the arrow part (the last
''' SplitDistance pixels) opens an MBColorPickerHelper below the button, which sets PickedColor.
''' Every change of PickedColor raises PickedColorChange.
''' </summary>
Public Class MBColorPickerButton
    Inherits Button

    Public Enum MB_Arrow
        ToDown
        ToRight
    End Enum
    Public Enum MB_ShowBase
        Yes
        No
    End Enum
    Public Enum MB_SplitButton
        Yes
        No
    End Enum

    ''' <summary>
    ''' _mouseOver and _mousePressed only choose the painting colours; _clickOnArrow is set at mouse
    ''' down and consumed in OnClick.
    ''' </summary>
    Private _PickedColor As Color = Color.Black
    Private _mouseOver As Boolean
    Private _mousePressed As Boolean
    Private _clickOnArrow As Boolean
    ''' <summary>
    ''' The one pop-up this button owns; showPicker replaces it and Dispose releases it.
    ''' </summary>
    Private _helper As MBColorPickerHelper

    ''' <summary>
    ''' Raised by every assignment to PickedColor, even when the value is the same as before.
    ''' </summary>
    Public Event PickedColorChange(ByVal pickedColor As Color)

    Public Sub New()
        Me.Size = New Size(36, 22)
        Me.FlatStyle = FlatStyle.Flat
        Me.FlatAppearance.BorderSize = 0
        Me.DoubleBuffered = True
    End Sub

    Public Sub New(ByVal image As Image)
        Me.New()
        Me.Image = image
    End Sub

#Region "Properties"
    Public Property Arrow As MB_Arrow = MB_Arrow.ToDown
    Public Property ShowBase As MB_ShowBase = MB_ShowBase.Yes
    Public Property SplitButton As MB_SplitButton = MB_SplitButton.Yes
    Public Property SplitDistance As Integer = 12
    Public Property Radius As Integer = 2
    Public Property ImageSize As Size = New Size(16, 16)
    ''' <summary>
    ''' Offset of the colour pop-up from the bottom left corner of the button.
    ''' </summary>
    Public Property MenuListPosition As Point = Point.Empty
    ''' <summary>
    ''' Kept for the designer; the states change without a fading animation.
    ''' </summary>
    Public Property GlowingingSpeed As Integer
    Public Property BaseColor As Color = SystemColors.Control
    Public Property BaseStrokeColor As Color = SystemColors.ControlDark
    Public Property OnColor As Color = SystemColors.ControlLight
    Public Property OnStrokeColor As Color = SystemColors.ControlDarkDark
    Public Property PressColor As Color = SystemColors.ControlDark
    Public Property PressStrokeColor As Color = SystemColors.ControlDarkDark

    Public Property PickedColor() As Color
        Get
            Return _PickedColor
        End Get
        Set(ByVal value As Color)
            ' There is no equality check, so assigning the current colour still repaints and
            ' raises PickedColorChange.
            _PickedColor = value
            Invalidate()
            RaiseEvent PickedColorChange(value)
        End Set
    End Property
#End Region

#Region "Mouse"
    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        _mouseOver = True
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        _mouseOver = False
        _mousePressed = False
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        _mousePressed = True
        ' With SplitButton No every press counts as an arrow press, so any click opens the picker;
        ' with the default width 36 and SplitDistance 12, presses at X 24 and beyond open it.
        _clickOnArrow = SplitButton = MB_SplitButton.No OrElse e.X >= Width - SplitDistance
        Invalidate()
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        _mousePressed = False
        Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        ' The choice rests on where the button went down, not where it came up; the flag is
        ' cleared so a later click is judged afresh.
        If _clickOnArrow Then
            _clickOnArrow = False
            showPicker()
        Else
            MyBase.OnClick(e)
        End If
    End Sub

    Private Sub showPicker()
        ' Disposing the old pop-up first keeps at most one alive per button.
        If Not IsNothing(_helper) Then
            _helper.Dispose()
        End If
        _helper = New MBColorPickerHelper(Me)
        ' Both the helper and its inner picker get PickedColor, so the current colour is marked
        ' when the pop-up opens.
        _helper.SelectedColor = PickedColor
        _helper.MbColorPicker1.SelectedColor = PickedColor
        _helper.Show(Me, New Point(MenuListPosition.X, Height + MenuListPosition.Y))
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The pop-up is released together with the button.
        If disposing AndAlso Not IsNothing(_helper) Then
            _helper.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region "Painting"
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim background As Color = Me.BackColor
        ' A translucent BackColor would leave old paint showing, so the parent's colour is used to
        ' clear instead.
        If background.A < 255 AndAlso Not IsNothing(Parent) Then
            background = Parent.BackColor
        End If
        g.Clear(background)
        g.SmoothingMode = SmoothingMode.AntiAlias

        Dim fill As Color = BaseColor
        Dim stroke As Color = BaseStrokeColor
        ' Pressed wins over hover, so holding the mouse down always shows PressColor.
        If _mousePressed Then
            fill = PressColor
            stroke = PressStrokeColor
        ElseIf _mouseOver Then
            fill = OnColor
            stroke = OnStrokeColor
        End If
        ' With ShowBase No the rounded base is drawn only while hovered or pressed.
        If ShowBase = MB_ShowBase.Yes OrElse _mouseOver OrElse _mousePressed Then
            ' Width - 1 and Height - 1 keep the one-pixel stroke inside the control.
            Using path As GraphicsPath = roundedRectangle(New Rectangle(0, 0, Width - 1, Height - 1), Radius)
                Using brush As New SolidBrush(fill)
                    g.FillPath(brush, path)
                End Using
                Using pen As New Pen(stroke)
                    g.DrawPath(pen, path)
                End Using
            End Using
        End If

        Dim contentWidth As Integer = Width
        If SplitButton = MB_SplitButton.Yes Then
            ' For the default 36 x 22 button, contentWidth = 24; the divider runs at x = 24 from y
            ' 3 to 18 and the arrow fills the strip from 24 to 36.
            contentWidth = Width - SplitDistance
            Using pen As New Pen(stroke)
                g.DrawLine(pen, contentWidth, 3, contentWidth, Height - 4)
            End Using
            drawArrow(g, New Rectangle(contentWidth, 0, SplitDistance, Height))
        End If

        ' The image sits above a bar in the picked colour.
        Dim barHeight As Integer = 4
        Dim imageLeft As Integer = (contentWidth - ImageSize.Width) \ 2
        ' With defaults, imageLeft = (24 - 16) \ 2 = 4 and imageTop = Max(1, (22 - 16 - 4) \ 2) =
        ' 1, so the 4-pixel bar spans y 17 to 20; Max keeps the image off the top edge on short
        ' buttons.
        Dim imageTop As Integer = Math.Max(1, (Height - ImageSize.Height - barHeight) \ 2)
        If Not IsNothing(Image) Then
            g.DrawImage(Image, New Rectangle(imageLeft, imageTop, ImageSize.Width, ImageSize.Height))
        End If
        ' The bar is drawn even without an image, so the picked colour always shows.
        Using brush As New SolidBrush(PickedColor)
            g.FillRectangle(brush, imageLeft, imageTop + ImageSize.Height, ImageSize.Width, barHeight)
        End Using
        If Not String.IsNullOrEmpty(Text) Then
            ' The text box starts right of the image and its width is clamped at zero when the
            ' content area is too narrow.
            TextRenderer.DrawText(g, Text, Font, New Rectangle(imageLeft + ImageSize.Width, 0, Math.Max(0, contentWidth - imageLeft - ImageSize.Width), Height), ForeColor, TextFormatFlags.VerticalCenter)
        End If
    End Sub

    Private Sub drawArrow(ByVal g As Graphics, ByVal area As Rectangle)
        Dim centerX As Integer = area.X + area.Width \ 2
        Dim centerY As Integer = area.Y + area.Height \ 2
        Dim points As Point()
        If Arrow = MB_Arrow.ToDown Then
            ' With the default arrow strip the centre is (30, 11), giving a down triangle 6 pixels
            ' wide and 3 high; the right-pointing shape uses the same sizes turned.
            points = {New Point(centerX - 3, centerY - 1), New Point(centerX + 3, centerY - 1), New Point(centerX, centerY + 2)}
        Else
            points = {New Point(centerX - 1, centerY - 3), New Point(centerX - 1, centerY + 3), New Point(centerX + 2, centerY)}
        End If
        ' The arrow is always black, whatever the state colours.
        g.FillPolygon(Brushes.Black, points)
    End Sub

    Private Shared Function roundedRectangle(ByVal bounds As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim path As New GraphicsPath()
        ' Radius 0 or less gives a plain rectangle; otherwise the four arcs run clockwise from the
        ' top left, and the default radius 2 gives 4-pixel corners.
        Dim diameter As Integer = Math.Max(1, radius * 2)
        If radius <= 0 Then
            path.AddRectangle(bounds)
            Return path
        End If
        path.AddArc(bounds.X, bounds.Y, diameter, diameter, 180, 90)
        path.AddArc(bounds.Right - diameter, bounds.Y, diameter, diameter, 270, 90)
        path.AddArc(bounds.Right - diameter, bounds.Bottom - diameter, diameter, diameter, 0, 90)
        path.AddArc(bounds.X, bounds.Bottom - diameter, diameter, diameter, 90, 90)
        path.CloseFigure()
        Return path
    End Function
#End Region

End Class
