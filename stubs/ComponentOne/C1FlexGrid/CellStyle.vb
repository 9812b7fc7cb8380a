' Stand-in for the ComponentOne grid (C1.Win.C1FlexGrid), written from this program's own calls:
' cell styles, their borders, the grid's style collection and the StyleInfo text it is built from.
Namespace C1.Win.C1FlexGrid

    ''' <summary>
    ''' A set of display properties. A style only holds the properties set on it; the others come
    ''' from the grid's Normal style. What a cell shows is Normal with the column's, the row's and
    ''' the cell's own styles laid over it (see C1FlexGridBase.GetCellStyleDisplay).
    ''' </summary>
    Public Class CellStyle
        Friend Shared ReadOnly AllKeys As String() = {"BackColor", "ForeColor", "Font", "WordWrap", "TextAlign", "ImageAlign", "Display", "ComboList", "Margins", "BorderStyle", "BorderWidth", "BorderColor", "BorderDirection"}

        Friend ReadOnly _props As New Dictionary(Of String, Object)
        Friend ReadOnly _owner As CellStyleCollection
        Private ReadOnly _name As String
        Private ReadOnly _border As CellBorder

        Friend Sub New(owner As CellStyleCollection, name As String)
            _owner = owner
            _name = name
            _border = New CellBorder(Me)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public Property BackColor As Color
            Get
                Return CType(GetValue("BackColor"), Color)
            End Get
            Set(value As Color)
                SetValue("BackColor", value)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return CType(GetValue("ForeColor"), Color)
            End Get
            Set(value As Color)
                SetValue("ForeColor", value)
            End Set
        End Property

        Public Property Font As Font
            Get
                Return CType(GetValue("Font"), Font)
            End Get
            Set(value As Font)
                SetValue("Font", value)
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                Return CBool(GetValue("WordWrap"))
            End Get
            Set(value As Boolean)
                SetValue("WordWrap", value)
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return CType(GetValue("TextAlign"), TextAlignEnum)
            End Get
            Set(value As TextAlignEnum)
                SetValue("TextAlign", value)
            End Set
        End Property

        Public Property ImageAlign As ImageAlignEnum
            Get
                Return CType(GetValue("ImageAlign"), ImageAlignEnum)
            End Get
            Set(value As ImageAlignEnum)
                SetValue("ImageAlign", value)
            End Set
        End Property

        Public Property Display As DisplayEnum
            Get
                Return CType(GetValue("Display"), DisplayEnum)
            End Get
            Set(value As DisplayEnum)
                SetValue("Display", value)
            End Set
        End Property

        ''' <summary>Items of the drop-down editor, separated by "|"; empty means a text editor.</summary>
        Public Property ComboList As String
            Get
                Return CStr(GetValue("ComboList"))
            End Get
            Set(value As String)
                SetValue("ComboList", value)
            End Set
        End Property

        ''' <summary>Space between the cell's edges and its content (a copy; assign to change).</summary>
        Public Property Margins As System.Drawing.Printing.Margins
            Get
                Return CType(CType(GetValue("Margins"), System.Drawing.Printing.Margins).Clone(), System.Drawing.Printing.Margins)
            End Get
            Set(value As System.Drawing.Printing.Margins)
                SetValue("Margins", value.Clone())
            End Set
        End Property

        Public ReadOnly Property Border As CellBorder
            Get
                Return _border
            End Get
        End Property

        Friend Function GetValue(key As String) As Object
            Dim v As Object = Nothing
            If _props.TryGetValue(key, v) Then Return v
            If _owner IsNot Nothing AndAlso _owner.Normal IsNot Nothing AndAlso _owner.Normal IsNot Me Then Return _owner.Normal.GetValue(key)
            Select Case key
                Case "BackColor" : Return If(_owner IsNot Nothing AndAlso _owner._grid IsNot Nothing, _owner._grid.BackColor, SystemColors.Window)
                Case "ForeColor" : Return If(_owner IsNot Nothing AndAlso _owner._grid IsNot Nothing, _owner._grid.ForeColor, SystemColors.WindowText)
                Case "Font" : Return If(_owner IsNot Nothing AndAlso _owner._grid IsNot Nothing, _owner._grid.Font, Control.DefaultFont)
                Case "WordWrap" : Return False
                Case "TextAlign" : Return TextAlignEnum.LeftCenter
                Case "ImageAlign" : Return ImageAlignEnum.LeftCenter
                Case "Display" : Return DisplayEnum.Overlay
                Case "ComboList" : Return ""
                Case "Margins" : Return New System.Drawing.Printing.Margins(2, 2, 1, 1)
                Case "BorderStyle" : Return BorderStyleEnum.Flat
                Case "BorderWidth" : Return 1
                Case "BorderColor" : Return Color.LightGray
                Case "BorderDirection" : Return "Both"
            End Select
            Return Nothing
        End Function

        Friend Sub SetValue(key As String, value As Object)
            Dim grid As C1FlexGridBase = If(_owner Is Nothing, Nothing, _owner._grid)
            If grid Is Nothing Then
                _props(key) = value
            Else
                SyncLock grid._sync
                    _props(key) = value
                End SyncLock
                grid.Changed()
            End If
        End Sub

        ''' <summary>Takes every property as this style shows it, so the copy stands on its own.</summary>
        Friend Sub CopyResolved(source As CellStyle)
            For Each key As String In AllKeys
                _props(key) = source.GetValue(key)
            Next
        End Sub

        ''' <summary>Lays the properties set on other over this one. Blend mixes translucent back colours.</summary>
        Friend Sub Overlay(other As CellStyle, blend As Boolean)
            If other Is Nothing Then Return
            For Each kv As KeyValuePair(Of String, Object) In other._props
                If blend AndAlso kv.Key = "BackColor" Then
                    Dim top As Color = CType(kv.Value, Color)
                    Dim under As Color = BackColor
                    Dim a As Double = top.A / 255.0
                    _props(kv.Key) = Color.FromArgb(Math.Max(CInt(top.A), CInt(under.A)),
                                                    CInt(top.R * a + under.R * (1 - a)),
                                                    CInt(top.G * a + under.G * (1 - a)),
                                                    CInt(top.B * a + under.B * (1 - a)))
                ElseIf TypeOf kv.Value Is System.Drawing.Printing.Margins Then
                    _props(kv.Key) = CType(kv.Value, System.Drawing.Printing.Margins).Clone()
                Else
                    _props(kv.Key) = kv.Value
                End If
            Next
        End Sub

        ''' <summary>Applies style text such as "BackColor:Beige;Font:Arial, 9pt, style=Bold;". Bad entries are skipped.</summary>
        Friend Sub ParseText(text As String)
            For Each kv As KeyValuePair(Of String, String) In InfoText.SplitPairs(text)
                Try
                    Dim v As String = kv.Value
                    Select Case kv.Key.ToLowerInvariant()
                        Case "backcolor" : BackColor = InfoText.ParseColor(v)
                        Case "forecolor" : ForeColor = InfoText.ParseColor(v)
                        Case "font" : Font = InfoText.ParseFont(v)
                        Case "wordwrap" : WordWrap = Boolean.Parse(v)
                        Case "textalign" : TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), v, True), TextAlignEnum)
                        Case "imagealign" : ImageAlign = CType([Enum].Parse(GetType(ImageAlignEnum), v, True), ImageAlignEnum)
                        Case "display" : Display = CType([Enum].Parse(GetType(DisplayEnum), v, True), DisplayEnum)
                        Case "combolist" : ComboList = v
                        Case "margins"
                            Dim p As String() = v.Split(","c)
                            Margins = New System.Drawing.Printing.Margins(CInt(p(0).Trim()), CInt(p(2).Trim()), CInt(p(1).Trim()), CInt(p(3).Trim()))
                        Case "border"
                            Dim p As New List(Of String)(v.Split(","c))
                            Border.Style = CType([Enum].Parse(GetType(BorderStyleEnum), p(0).Trim(), True), BorderStyleEnum)
                            If p.Count > 1 Then Border.Width = CInt(p(1).Trim())
                            If p.Count > 2 Then
                                Dim last As String = p(p.Count - 1).Trim()
                                Dim colorEnd As Integer = p.Count - 1
                                If last = "Both" OrElse last = "Horizontal" OrElse last = "Vertical" Then
                                    SetValue("BorderDirection", last)
                                    colorEnd = p.Count - 2
                                End If
                                If colorEnd >= 2 Then Border.Color = InfoText.ParseColor(String.Join(",", p.GetRange(2, colorEnd - 1).ToArray()))
                            End If
                    End Select
                Catch ex As Exception
                    ' A value this style cannot read is left out.
                End Try
            Next
        End Sub
    End Class

    ''' <summary>The grid lines of a style: Style None draws none.</summary>
    Public Class CellBorder
        Private ReadOnly _style As CellStyle

        Friend Sub New(style As CellStyle)
            _style = style
        End Sub

        Public Property Style As BorderStyleEnum
            Get
                Return CType(_style.GetValue("BorderStyle"), BorderStyleEnum)
            End Get
            Set(value As BorderStyleEnum)
                _style.SetValue("BorderStyle", value)
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return If(Style = BorderStyleEnum.None, 0, CInt(_style.GetValue("BorderWidth")))
            End Get
            Set(value As Integer)
                _style.SetValue("BorderWidth", value)
            End Set
        End Property

        ''' <summary>
        ''' The border colour is Friend in this stub, so code outside this assembly cannot read or
        ''' set it, while C1FlexGrid's CellBorder exposes Color publicly; here it is set only
        ''' through ParseText's "Border" entry or by internal code.
        ''' </summary>
        Friend Property Color As Color
            Get
                Return CType(_style.GetValue("BorderColor"), Color)
            End Get
            Set(value As Color)
                _style.SetValue("BorderColor", value)
            End Set
        End Property

        ''' <summary>"Both", "Horizontal" (bottom line only) or "Vertical" (right line only).</summary>
        Friend ReadOnly Property Direction As String
            Get
                ' Direction is a read-only string in this stub, changed only by ParseText, whereas
                ' C1FlexGrid's CellBorder has a settable Direction of an enum type; callers cannot
                ' assign a direction here.
                Return CStr(_style.GetValue("BorderDirection"))
            End Get
        End Property
    End Class

    ''' <summary>The grid's styles by name: the built-in ones (Normal, Fixed, Highlight, ...) and those added.</summary>
    Public Class CellStyleCollection
        Private Shared ReadOnly BuiltIn As String() = {"Normal", "Alternate", "Fixed", "Highlight", "Focus", "Editor", "Search", "Frozen", "NewRow", "EmptyArea", "SelectedColumnHeader", "SelectedRowHeader", "GrandTotal", "Subtotal0", "Subtotal1", "Subtotal2", "Subtotal3", "Subtotal4", "Subtotal5"}

        Friend ReadOnly _grid As C1FlexGridBase
        Private ReadOnly _styles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)
        Private _normal As CellStyle

        Friend Sub New(grid As C1FlexGridBase)
            _grid = grid
            For Each name As String In BuiltIn
                _styles(name) = New CellStyle(Me, name)
            Next
            _normal = _styles("Normal")
            Fixed._props("BackColor") = SystemColors.Control
            Fixed._props("ForeColor") = SystemColors.ControlText
            Fixed._props("BorderStyle") = BorderStyleEnum.Flat
            Fixed._props("BorderColor") = SystemColors.ControlDark
            Highlight._props("BackColor") = SystemColors.Highlight
            Highlight._props("ForeColor") = SystemColors.HighlightText
            EmptyArea._props("BackColor") = SystemColors.AppWorkspace
        End Sub

        ''' <summary>The style of that name, or Nothing when there is none.</summary>
        Default Public ReadOnly Property Item(name As String) As CellStyle
            Get
                Dim s As CellStyle = Nothing
                If name IsNot Nothing Then _styles.TryGetValue(name, s)
                Return s
            End Get
        End Property

        Public ReadOnly Property Normal As CellStyle
            Get
                Return _normal
            End Get
        End Property

        Public ReadOnly Property Alternate As CellStyle
            Get
                Return _styles("Alternate")
            End Get
        End Property

        ''' <summary>
        ''' Fixed is Friend in this stub, unlike C1FlexGrid, where Styles.Fixed is public; outside
        ''' code can still reach the style by name through Item("Fixed").
        ''' </summary>
        Friend ReadOnly Property Fixed As CellStyle
            Get
                Return _styles("Fixed")
            End Get
        End Property

        Public ReadOnly Property Highlight As CellStyle
            Get
                Return _styles("Highlight")
            End Get
        End Property

        Public ReadOnly Property Focus As CellStyle
            Get
                Return _styles("Focus")
            End Get
        End Property

        Public ReadOnly Property EmptyArea As CellStyle
            Get
                Return _styles("EmptyArea")
            End Get
        End Property

        ''' <summary>Adds an empty style (it shows as Normal); an existing style of that name is returned as it is.</summary>
        Public Function Add(name As String) As CellStyle
            Return Add(name, Nothing)
        End Function

        ''' <summary>Adds a style holding a copy of basedOn's properties; an existing style of that name is returned as it is.</summary>
        Public Function Add(name As String, basedOn As CellStyle) As CellStyle
            SyncLock _grid._sync
                Dim s As CellStyle = Item(name)
                If s Is Nothing Then
                    s = New CellStyle(Me, name)
                    s.Overlay(basedOn, False)
                    _styles(name) = s
                End If
                Return s
            End SyncLock
        End Function

        Public Function Contains(name As String) As Boolean
            Return name IsNot Nothing AndAlso _styles.ContainsKey(name)
        End Function

        ''' <summary>Removes an added style; cells that use it keep it. Built-in styles stay.</summary>
        Public Sub Remove(name As String)
            If name Is Nothing OrElse Array.IndexOf(BuiltIn, name) >= 0 Then Return
            SyncLock _grid._sync
                _styles.Remove(name)
            End SyncLock
        End Sub

        ''' <summary>Reads StyleInfo: "Name{Key:Value;...}" entries separated by tabs. Bad entries are skipped.</summary>
        Friend Sub ParseInfo(info As String)
            If String.IsNullOrEmpty(info) Then Return
            For Each entry As String In info.Split(ChrW(9), ChrW(10), ChrW(13))
                Try
                    Dim open As Integer = entry.IndexOf("{"c)
                    If open <= 0 Then Continue For
                    Dim close As Integer = entry.LastIndexOf("}"c)
                    If close < open Then close = entry.Length
                    Dim name As String = entry.Substring(0, open).Trim()
                    If name.Length = 0 Then Continue For
                    Add(name).ParseText(entry.Substring(open + 1, close - open - 1))
                Catch ex As Exception
                    ' A malformed entry is left out.
                End Try
            Next
        End Sub
    End Class

    ''' <summary>Reading of the layout texts (StyleInfo, ColumnInfo) the designers assign.</summary>
    Friend NotInheritable Class InfoText
        Private Sub New()
        End Sub

        ''' <summary>Splits "Key:Value;Key:""quoted; value"";" into pairs, honouring quotes; quotes are removed.</summary>
        Friend Shared Function SplitPairs(text As String) As List(Of KeyValuePair(Of String, String))
            Dim result As New List(Of KeyValuePair(Of String, String))
            If String.IsNullOrEmpty(text) Then Return result
            Dim parts As New List(Of String)
            Dim current As New System.Text.StringBuilder()
            Dim quoted As Boolean = False
            For Each ch As Char In text
                If ch = """"c Then
                    quoted = Not quoted
                    current.Append(ch)
                ElseIf ch = ";"c AndAlso Not quoted Then
                    parts.Add(current.ToString())
                    current.Clear()
                Else
                    current.Append(ch)
                End If
            Next
            parts.Add(current.ToString())
            For Each part As String In parts
                Dim colon As Integer = part.IndexOf(":"c)
                If colon <= 0 Then Continue For
                Dim value As String = part.Substring(colon + 1).Trim()
                If value.Length >= 2 AndAlso value.StartsWith("""") AndAlso value.EndsWith("""") Then value = value.Substring(1, value.Length - 2)
                result.Add(New KeyValuePair(Of String, String)(part.Substring(0, colon).Trim(), value))
            Next
            Return result
        End Function

        ''' <summary>A colour name ("Beige", "Window"), "R,G,B", "A,R,G,B" or "#RRGGBB".</summary>
        Friend Shared Function ParseColor(text As String) As Color
            text = text.Trim()
            If text.StartsWith("#") Then Return ColorTranslator.FromHtml(text)
            If text.Contains(",") Then
                Dim p As String() = text.Split(","c)
                If p.Length = 3 Then Return Color.FromArgb(CInt(p(0).Trim()), CInt(p(1).Trim()), CInt(p(2).Trim()))
                Return Color.FromArgb(CInt(p(0).Trim()), CInt(p(1).Trim()), CInt(p(2).Trim()), CInt(p(3).Trim()))
            End If
            Dim c As Color = Color.FromName(text)
            If Not c.IsKnownColor Then Throw New FormatException("Unknown colour " & text)
            Return c
        End Function

        ''' <summary>"Microsoft Sans Serif, 8.25pt, style=Bold, Italic".</summary>
        Friend Shared Function ParseFont(text As String) As Font
            Dim p As String() = text.Split(","c)
            Dim size As Single = 8.25F
            Dim style As FontStyle = FontStyle.Regular
            Dim inStyle As Boolean = False
            For i As Integer = 1 To p.Length - 1
                Dim part As String = p(i).Trim()
                If part.StartsWith("style=", StringComparison.OrdinalIgnoreCase) Then
                    inStyle = True
                    part = part.Substring(6).Trim()
                End If
                If inStyle Then
                    If part.Length > 0 Then style = style Or CType([Enum].Parse(GetType(FontStyle), part, True), FontStyle)
                ElseIf part.EndsWith("pt", StringComparison.OrdinalIgnoreCase) Then
                    size = Single.Parse(part.Substring(0, part.Length - 2), Globalization.CultureInfo.InvariantCulture)
                End If
            Next
            Return New Font(p(0).Trim(), size, style)
        End Function
    End Class

End Namespace
