' Paints PicVerticalText as vertical text on the picBoxText picture box and makes that box act as
' a clickable, hover-aware button. Mouse enter and leave flip _picBoxToolBoxMouseOver, repaint at
' once, and raise picEntered or picLeaved. A click is forwarded as picClicked with this control as
' sender. The paint handler reads the hover flag to draw the text in blue instead of black.
Imports System.Drawing.Text

Namespace SupportingControls
Public Class PicBoxButton

    Public Sub New()
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub


    Private _PicVerticalText As String
    ''' <summary>
    ''' stores the text which will be paint from bottom to top in Verticalmode
    ''' </summary>
    Public Property PicVerticalText() As String
        Get
            Return _PicVerticalText
        End Get
        Set(ByVal Value As String)
            _PicVerticalText = Value
        End Set
    End Property

    Public Event picClicked(ByVal sender As PicBoxButton, ByVal e As EventArgs)
    Public Event picEntered(ByVal sender As PicBoxButton)
    Public Event picLeaved(ByVal sender As PicBoxButton)

    Private Sub picBoxText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBoxText.Click
        RaiseEvent picClicked(Me, e)
    End Sub

    Dim _picBoxToolBoxMouseOver As Boolean = False
    Private Sub picBoxToolBox_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBoxText.MouseEnter

        _picBoxToolBoxMouseOver = True
        ' Refresh and Update repaint synchronously, so the hover colour is already drawn before
        ' picEntered is raised.
        picBoxText.Refresh()
        picBoxText.Update()
        RaiseEvent picEntered(Me)
    End Sub

    Private Sub picBoxToolBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBoxText.MouseLeave
        _picBoxToolBoxMouseOver = False

        picBoxText.Refresh()
        picBoxText.Update()
        RaiseEvent picLeaved(Me)
    End Sub

    Private Sub picBoxToolBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picBoxText.Paint

        If DesignMode Then
            Exit Sub
        End If

        Dim PicBox As PictureBox = CType(sender, PictureBox)
        Dim textPos As Point


        Dim _Text As String = PicVerticalText
        ' Both codes show the same combined caption, built from two resource strings joined by " /
        ' ".
        Select Case _Text
            Case "DLBP", "BPDL"
                _Text = Global.Torrelio.QuestTool.My.Resources.Resources.boilerPlates & " / " & Global.Torrelio.QuestTool.My.Resources.Resources.documentList
        End Select

        Dim _font As Font = ToolSettings.ColorManager.Instance().FontTool.Font

        Dim textBrush As SolidBrush = New SolidBrush(Color.Black)
        If _picBoxToolBoxMouseOver Then
            textBrush.Color = Color.Blue
        End If

        ' DirectionVertical turns each line sideways, so the text's measured height spans the
        ' box's width.
        Dim Sf As StringFormat = New StringFormat(StringFormatFlags.DirectionVertical)

        textPos = New Point(5, 5)
        Dim textSize As System.Drawing.SizeF = MainWindowModule.measureStringSize(_Text, _font, PicBox.Image, e.Graphics)
        ' Centres the text across the box. The division yields a Double that is rounded into the
        ' Integer; for example, width 30 and text height 15 give 7.5, stored as 8.
        Dim x As Integer = (PicBox.Width - CInt(textSize.Height)) / 2
        textPos = New Point(x, 5)

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias
        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.High

        e.Graphics.DrawString(_Text, _font, textBrush, textPos, Sf)
        ' Brush and format are created on every paint and disposed here; the font comes from
        ' shared settings and is left undisposed.
        textBrush.Dispose()
        Sf.Dispose()

        Logging.Logger.log(Me).Debug("test picBox.Height: " & PicBox.Height.ToString)

    End Sub
End Class
End Namespace
