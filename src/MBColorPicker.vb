''' <summary>
''' A palette of colour swatches and a button for more colours. Clicking a swatch selects its
''' colour and raises SelectedColorChanged; the button raises ColorPaletteSelected, so the host can
''' open a full colour dialog.
''' </summary>
Public Class MBColorPicker
    Inherits UserControl

    ''' <summary>
    ''' Forty colours laid out in rows of Columns, filled left to right, so the array order is the
    ''' on-screen order; 40 / 8 gives five full rows.
    ''' </summary>
    Private Shared ReadOnly Palette As Color() = {
        Color.Black, Color.DimGray, Color.Gray, Color.DarkGray, Color.Silver, Color.LightGray, Color.WhiteSmoke, Color.White,
        Color.DarkRed, Color.Red, Color.OrangeRed, Color.Orange, Color.Gold, Color.Yellow, Color.YellowGreen, Color.Lime,
        Color.DarkGreen, Color.Green, Color.SeaGreen, Color.Teal, Color.DarkCyan, Color.Cyan, Color.LightBlue, Color.SkyBlue,
        Color.Navy, Color.FromArgb(0, 0, 165), Color.Blue, Color.RoyalBlue, Color.SteelBlue, Color.SlateBlue, Color.Purple, Color.Magenta,
        Color.Maroon, Color.Brown, Color.Chocolate, Color.Peru, Color.Tan, Color.Pink, Color.LightYellow, Color.Beige}
    ''' <summary>
    ''' Columns, SwatchSize and Gap drive both swatchBounds and the position of the button, so a
    ''' change here moves swatches and button together.
    ''' </summary>
    Private Const Columns As Integer = 8
    Private Const SwatchSize As Integer = 17
    Private Const Gap As Integer = 2

    Private _SelectedColor As Color = Color.Black
    Private WithEvents btnMoreColors As Button

    Public Event SelectedColorChanged As EventHandler
    Public Event ColorPaletteSelected As EventHandler

    Public Sub New()
        btnMoreColors = New Button()
        btnMoreColors.Text = "..."
        btnMoreColors.FlatStyle = FlatStyle.Flat
        ' The button sits under the last swatch row: rows = Ceiling(40 / 8) = 5, top = 2 + 5 * 19
        ' = 97, width = 8 * 19 - 2 = 150, so it spans from the first swatch's left edge to the
        ' last column's right edge; Ceiling keeps room for a partly filled last row.
        btnMoreColors.SetBounds(Gap, Gap + CInt(Math.Ceiling(Palette.Length / Columns)) * (SwatchSize + Gap), Columns * (SwatchSize + Gap) - Gap, 24)
        Controls.Add(btnMoreColors)
        DoubleBuffered = True
        BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Setting the colour only marks it; SelectedColorChanged is raised by a click on a swatch.
    ''' </summary>
    Public Property SelectedColor() As Color
        Get
            Return _SelectedColor
        End Get
        Set(ByVal value As Color)
            _SelectedColor = value
            Invalidate()
        End Set
    End Property

    Private Function swatchBounds(ByVal index As Integer) As Rectangle
        ' Column is index Mod Columns and row is index \ Columns, e.g. index 9 gives column 1, row
        ' 1, so the top left corner is (2 + 19, 2 + 19) = (21, 21).
        Return New Rectangle(Gap + (index Mod Columns) * (SwatchSize + Gap), Gap + (index \ Columns) * (SwatchSize + Gap), SwatchSize, SwatchSize)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        For i As Integer = 0 To Palette.Length - 1
            Dim bounds As Rectangle = swatchBounds(i)
            Using brush As New SolidBrush(Palette(i))
                e.Graphics.FillRectangle(brush, bounds)
            End Using
            ' Colours are compared by ToArgb because Color equality also compares names, so
            ' Color.Black and an equal FromArgb value would otherwise not match.
            e.Graphics.DrawRectangle(If(Palette(i).ToArgb = _SelectedColor.ToArgb, Pens.Black, SystemPens.ControlDark), bounds)
        Next
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        For i As Integer = 0 To Palette.Length - 1
            ' Clicks in the gaps or outside every swatch do nothing; clicks on the button reach
            ' the button, not this handler.
            If swatchBounds(i).Contains(e.Location) Then
                ' The value goes through the property so the new mark is repainted before
                ' listeners hear of it.
                SelectedColor = Palette(i)
                RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
                Return
            End If
        Next
    End Sub

    Private Sub btnMoreColors_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMoreColors.Click
        RaiseEvent ColorPaletteSelected(Me, EventArgs.Empty)
    End Sub

End Class
