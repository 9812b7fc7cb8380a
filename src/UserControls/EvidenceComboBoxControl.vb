' Offers a fixed four-entry evidence choice as an owner-drawn drop-down list, where each entry is
' an icon followed by a resource string. The constructor fills the parallel lists icons and
' strings, whose index i describes entry i, and preselects the third entry. Unlike the three-entry
' variant, it sets only AllPaintingInWmPaint and not double buffering. applyFontSize then derives
' the shared row height and the control width, which MeasureItem and DrawItem use on every paint.
' Text reads and writes the selection as an index string rather than as the entry's wording.
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolSettings
Imports System.Windows.Forms

Namespace UserControls
Public Class EvidenceComboBoxControl
    Private EvidenceText As String
    ''' <summary>
    ''' Row height in pixels. It begins at the 15-pixel icon height and only grows.
    ''' </summary>
    Private _ItemsHeight As Integer = 15

    Private strings As ArrayList
    Private icons As ImageList

    Public Overrides Property Text() As String
        Get
            ' Gives the selected index as text, for example "3" for the last entry or "-1" with no
            ' selection.
            EvidenceText = CmbEvidenceCombo.SelectedIndex
            Return EvidenceText
        End Get

        Set(ByVal Value As String)
            ' The value must convert to an integer from -1 to 3; "0" selects the first entry.
            CmbEvidenceCombo.SelectedIndex = Value
        End Set

    End Property

    Public Sub New()
        InitializeComponent()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        icons = New ImageList

        Dim imageOK As Image = ImageNameConstants.getImage("inspected.bmp")
        Dim imageNOK As Image = ImageNameConstants.getImage("missing.bmp")
        Dim imageNA As Image = ImageNameConstants.getImage("notInspected.bmp")
        Dim imageNO As Image = ImageNameConstants.getImage("noStatement.bmp")

        icons.ImageSize = New Size(20, 15)
        icons.Images.Add(imageOK)
        icons.Images.Add(imageNOK)
        icons.Images.Add(imageNA)
        icons.Images.Add(imageNO)
        strings = New ArrayList
        strings.Add(My.Resources.cmbItemInspected)
        strings.Add(My.Resources.cmbItemMissing)
        strings.Add(My.Resources.cmbItemNotInspected)
        strings.Add(My.Resources.cmbItemNoStatement)

        ' The array is sized by the icon count, so each icon needs a matching string at the same
        ' position.
        Dim items(icons.Images.Count - 1) As String
        For i As Integer = 0 To icons.Images.Count - 1
            items(i) = strings.Item(i)
        Next

        CmbEvidenceCombo.Items.AddRange(items)

        CmbEvidenceCombo.DropDownStyle = ComboBoxStyle.DropDownList 'DropDown 'is editabe, it is a must to prevent changes
        ' With variable owner drawing, the row height comes from MeasureItem and the painting from
        ' DrawItem.
        CmbEvidenceCombo.DrawMode = DrawMode.OwnerDrawVariable
        CmbEvidenceCombo.MaxDropDownItems = icons.Images.Count

        ' Index 2 is the third entry, pairing the notInspected icon with its string, and it is set
        ' after the items exist.
        CmbEvidenceCombo.SelectedIndex = 2
        applyFontSize()

    End Sub
    ''' <summary>
    ''' Measures each string in the tool font. With a font height of 20 the rows become 21 pixels.
    ''' With a widest text of 100 the control becomes 100 + 20 + 35 = 155 pixels wide.
    ''' </summary>
    Sub applyFontSize()
        Dim maxWidth As Integer = 0
        Dim items(icons.Images.Count - 1) As String
        For i As Integer = 0 To icons.Images.Count - 1
            items(i) = strings.Item(i)
            Dim g As Graphics = CreateGraphics()
            Dim width As Integer = g.MeasureString(items(i), ColorManager.Instance.FontTool.Font).Width
            g.Dispose()
            Dim height = ColorManager.Instance.FontTool.Font.Height + 1
            If _ItemsHeight < height Then
                _ItemsHeight = height
            End If
            If maxWidth < width Then
                maxWidth = width
            End If
        Next

        CmbEvidenceCombo.ItemHeight = _ItemsHeight

        Me.Width = maxWidth + icons.ImageSize.Width + 35

    End Sub

    Private Sub CmbEvidenceCombo_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles CmbEvidenceCombo.DrawItem
        e.DrawBackground()
        e.DrawFocusRectangle()

        If e.Index <> -1 Then
            Dim rectangle As Rectangle = e.Bounds
            ' The icon's vertical offset is half the spare row height, so a 21-pixel row gives 3.
            ' A negative offset clamps to 0, so a tall icon is never drawn above the row.
            Dim top As Integer = rectangle.Height - icons.Images(e.Index).Height
            top = top / 2
            If top < 0 Then
                top = 0
            End If
            e.Graphics.DrawImage(icons.Images(e.Index), e.Bounds.Left, rectangle.Top + top)


            Dim b As Brush = Nothing
            ' A highlighted (selected) row draws its text in the system highlight text colour. Any
            ' other row uses the design setting's HTML colour.
            Select Case e.BackColor
                Case SystemColors.Highlight
                    b = New SolidBrush(SystemColors.HighlightText)
                Case Else
                    Dim textColor As Color = ColorTranslator.FromHtml(AssessmentTool.ToolSettings.DesignSettings.StandardUserFieldsTextColor)
                    b = New SolidBrush(textColor)
            End Select
            ' The text is placed one icon width from the left and preceded by a space, so it never
            ' overlaps the icon.
            e.Graphics.DrawString(" " & CStr(strings.Item(e.Index)), CmbEvidenceCombo.Font, b, icons.Images(e.Index).Width, e.Bounds.Top)
            b.Dispose()

        End If
    End Sub

    Private Sub CmbEvidenceCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CmbEvidenceCombo.SelectedIndexChanged

        Me.Focus()
    End Sub

    Private Sub CmbEvidenceCombo_MeasureItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles CmbEvidenceCombo.MeasureItem

        ' Every row receives the same height computed by applyFontSize.
        e.ItemHeight = _ItemsHeight
        e.ItemWidth = icons.ImageSize.Width
    End Sub

End Class
End Namespace
