' Stand-in for the ComponentOne super label (C1.Win.C1SuperTooltip), written from this program's own
' calls: a label whose text may carry simple HTML (<b>, <strong>, <i>, <em>, <u>, <br>, <p>, and
' entities such as &amp;); the text is wrapped to the label's width, or to the bounds DrawToGraphics gets.
Namespace C1.Win.C1SuperTooltip

    Public Class C1SuperLabel
        Inherits Control

        ''' <summary>A piece of text in one style, or a line break.</summary>
        Private Class Run
            Friend Text As String
            Friend Style As FontStyle
            Friend Break As Boolean
        End Class

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            DrawToGraphics(e.Graphics, ClientRectangle)
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>Draws the label's background and wrapped text into the bounds.</summary>
        Public Sub DrawToGraphics(g As Graphics, bounds As Rectangle)
            If BackColor.A > 0 Then
                Using b As New SolidBrush(BackColor)
                    g.FillRectangle(b, bounds)
                End Using
            End If
            Dim clip As Region = g.Clip
            g.SetClip(bounds, Drawing2D.CombineMode.Intersect)
            Const flags As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding Or TextFormatFlags.SingleLine
            Dim left As Integer = bounds.Left + 2
            Dim x As Integer = left
            Dim y As Integer = bounds.Top + 2
            Dim lineH As Integer = Font.Height
            Dim pendingSpace As Boolean = False
            For Each r As Run In Parse(Text)
                If r.Break Then
                    x = left
                    y += lineH
                    lineH = Font.Height
                    pendingSpace = False
                    Continue For
                End If
                Using f As New Font(Font, r.Style)
                    Dim space As Integer = TextRenderer.MeasureText(g, "a a", f, Size.Empty, flags).Width - TextRenderer.MeasureText(g, "aa", f, Size.Empty, flags).Width
                    If r.Text.StartsWith(" ") Then pendingSpace = True
                    For Each word As String In r.Text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim w As Integer = TextRenderer.MeasureText(g, word, f, Size.Empty, flags).Width
                        If x > left AndAlso pendingSpace Then x += space
                        If x > left AndAlso x + w > bounds.Right - 2 Then
                            x = left
                            y += lineH
                            lineH = f.Height
                        End If
                        TextRenderer.DrawText(g, word, f, New Point(x, y), ForeColor, flags)
                        x += w
                        lineH = Math.Max(lineH, f.Height)
                        pendingSpace = True
                    Next
                    pendingSpace = r.Text.EndsWith(" ")
                End Using
            Next
            g.Clip = clip
        End Sub

        ''' <summary>Splits the markup into styled runs; unknown tags are left out, whitespace becomes single spaces.</summary>
        Private Shared Function Parse(markup As String) As List(Of Run)
            Dim runs As New List(Of Run)
            Dim style As FontStyle = FontStyle.Regular
            Dim s As String = If(markup, "")
            Dim i As Integer = 0
            While i < s.Length
                Dim lt As Integer = s.IndexOf("<"c, i)
                Dim gt As Integer = If(lt < 0, -1, s.IndexOf(">"c, lt))
                If lt < 0 OrElse gt < 0 Then
                    AddText(runs, s.Substring(i), style)
                    Exit While
                End If
                AddText(runs, s.Substring(i, lt - i), style)
                Dim tag As String = s.Substring(lt + 1, gt - lt - 1).Trim().ToLowerInvariant()
                Dim closing As Boolean = tag.StartsWith("/")
                Dim name As String = tag.TrimStart("/"c).Split(" "c, "/"c)(0)
                Dim part As FontStyle = FontStyle.Regular
                ' Only these tags change the output. Any other tag, such as font, span, img, a or
                ' table, is dropped, and its text is drawn plainly in ForeColor, unlike the
                ' ComponentOne label, which also renders colours, images, links and tables from
                ' its HTML.
                Select Case name
                    Case "b", "strong"
                        part = FontStyle.Bold
                    Case "i", "em"
                        part = FontStyle.Italic
                    Case "u"
                        part = FontStyle.Underline
                    Case "br"
                        runs.Add(New Run With {.Break = True})
                    Case "p", "div"
                        If runs.Count > 0 Then runs.Add(New Run With {.Break = True})
                End Select
                If part <> FontStyle.Regular Then style = If(closing, style And Not part, style Or part)
                i = gt + 1
            End While
            Return runs
        End Function

        Private Shared Sub AddText(runs As List(Of Run), text As String, style As FontStyle)
            Dim plain As String = Global.System.Net.WebUtility.HtmlDecode(text)
            plain = Global.System.Text.RegularExpressions.Regex.Replace(plain, "\s+", " ")
            If plain <> "" Then runs.Add(New Run With {.Text = plain, .Style = style})
        End Sub
    End Class

End Namespace
