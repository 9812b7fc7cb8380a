' Offers a fixed three-entry choice as an owner-drawn drop-down list, where each entry is an icon
' followed by a resource string. The constructor fills two parallel lists, icons and strings, so
' that index i of each describes entry i. It then sizes the rows and the control through
' applyFontSize. The MeasureItem and DrawItem handlers read those lists and the computed row
' height whenever the list is painted, and Text exchanges the selection as an index rather than as
' the entry's wording.
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolSettings
Imports System.Windows.Forms

Namespace UserControls
Public Class ApplicableComboBoxControl
    Private ComboText As String
    ''' <summary>
    ''' Row height in pixels. It starts at the icon height of 15 and applyFontSize only ever raises
    ''' it, so a smaller font never shrinks the rows.
    ''' </summary>
    Private _ItemsHeight As Integer = 15

    Private strings As ArrayList
    Private icons As ImageList

    Public Overrides Property Text() As String
        Get
            ' Returns the selected index converted to a string, for example "1" for the second
            ' entry, or "-1" when nothing is selected.
            ComboText = CmbMyComboBox.SelectedIndex
            Return ComboText
        End Get

        Set(ByVal Value As String)
            ' The string is converted to an integer index, so "2" selects the third entry; the
            ' result must lie between -1 and 2.
            CmbMyComboBox.SelectedIndex = Value
        End Set

    End Property

    Public Sub New()
        InitializeComponent()
        Me.SetStyle(ControlStyles.UserPaint Or _
                ControlStyles.AllPaintingInWmPaint Or _
                ControlStyles.OptimizedDoubleBuffer, True)

        icons = New ImageList

        Dim imageOK As Image = ImageNameConstants.getImage("inspected.bmp")
        Dim imageNOK As Image = ImageNameConstants.getImage("missing.bmp")
        Dim imageNA As Image = ImageNameConstants.getImage("noStatement.bmp")

        icons.ImageSize = New Size(20, 15)
        icons.Images.Add(imageOK)
        icons.Images.Add(imageNOK)
        icons.Images.Add(imageNA)
        strings = New ArrayList
        strings.Add(My.Resources.cmbItemOK)
        strings.Add(My.Resources.cmbItemNotOK)
        strings.Add(My.Resources.cmbItemNotApplicable)

        ' The array is sized by the icon count, so strings needs at least as many entries as
        ' icons.
        Dim items(icons.Images.Count - 1) As String
        For i As Integer = 0 To icons.Images.Count - 1
            items(i) = strings.Item(i)
        Next

        CmbMyComboBox.Items.AddRange(items)

        CmbMyComboBox.DropDownStyle = ComboBoxStyle.DropDownList 'DropDown 'is editabe, it is a must to prevent changes
        ' Variable owner drawing makes the combo box ask MeasureItem for each row's height and
        ' DrawItem for its painting.
        CmbMyComboBox.DrawMode = DrawMode.OwnerDrawVariable
        CmbMyComboBox.MaxDropDownItems = icons.Images.Count

        ' applyFontSize runs last because it needs both icons and strings filled.
        CmbMyComboBox.SelectedIndex = 0
        applyFontSize()

    End Sub
    ''' <summary>
    ''' Row height becomes the larger of the current height and the tool font height plus one, so a
    ''' font height of 18 gives 19. Width is the widest measured text plus the 20-pixel icon plus
    ''' 35, so a widest text of 80 gives 135.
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

        CmbMyComboBox.ItemHeight = _ItemsHeight

        Me.Width = maxWidth + icons.ImageSize.Width + 35

    End Sub

    Private Sub CmbMyComboBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles CmbMyComboBox.DrawItem
        e.DrawBackground()
        e.DrawFocusRectangle()

        If e.Index <> -1 Then
            Dim rectangle As Rectangle = e.Bounds
            ' Centres the icon vertically: a 19-pixel row with a 15-pixel icon gives (19 - 15) / 2
            ' = 2. A row shorter than the icon clamps to 0, so the icon starts at the row's top.
            Dim top As Integer = rectangle.Height - icons.Images(e.Index).Height
            top = top / 2
            If top < 0 Then
                top = 0
            End If
            e.Graphics.DrawImage(icons.Images(e.Index), e.Bounds.Left, rectangle.Top + top)


            Dim b As Brush = Nothing
            ' Selected rows use the system highlight text colour so the text stays readable on the
            ' highlight background. Other rows parse the configured HTML colour string.
            Select Case e.BackColor
                Case SystemColors.Highlight
                    b = New SolidBrush(SystemColors.HighlightText)
                Case Else
                    Dim textColor As Color = ColorTranslator.FromHtml(AssessmentTool.ToolSettings.DesignSettings.StandardUserFieldsTextColor)
                    b = New SolidBrush(textColor)
            End Select
            ' The text starts at the icon's width, and the leading space adds a gap after the
            ' icon.
            e.Graphics.DrawString(" " & CStr(strings.Item(e.Index)), CmbMyComboBox.Font, b, icons.Images(e.Index).Width, e.Bounds.Top)
            b.Dispose()

        End If
    End Sub

    Private Sub CmbMyComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CmbMyComboBox.SelectedIndexChanged

        Me.Focus()
    End Sub

    Private Sub CmbMyComboBox_MeasureItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles CmbMyComboBox.MeasureItem

        ' Every row gets the single height from applyFontSize.
        e.ItemHeight = _ItemsHeight
        e.ItemWidth = icons.ImageSize.Width
    End Sub

End Class
End Namespace
