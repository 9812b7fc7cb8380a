Imports Torrelio.QuestTool.Logging
Imports System.Windows.Forms

''' <summary>
''' Shows a bold caption above plain text in a rich text box, sized to the measured text and placed
''' at the mouse position. The constructor stores its inputs and captures the cursor position and
''' that screen's working area. It then fills the text and works out the size and start location,
''' which the Load handler applies. The header panel works as a drag handle, and a double click on
''' it stretches the popup into a tall strip toward the right of the screen. The form closes on
''' Escape or when it loses focus, and links in the text are opened through Process.Start.
''' </summary>
Public Class PopupForm

    'members
    Private captionText As String
    Private contentText As String
    Private myFont As Font

    Private xStart As Single
    Private yStart As Single
    Private myStartLoc As Point
    Private myWorkingArea As Rectangle

    ''' <summary>
    ''' A popup with a bold caption over its content, opened at the mouse position and kept inside
    ''' that screen's working area. It closes on Escape or when it loses the focus.
    ''' </summary>
    Public Sub New(ByVal caption As String, ByVal content As String, ByVal font As Font)
        InitializeComponent()
        captionText = caption
        contentText = content
        myFont = font
        ' Captured once here, so the popup opens where the mouse was when the form was
        ' constructed, not where it is when the form is shown.
        myStartLoc = Cursor.Position
        myWorkingArea = Screen.GetWorkingArea(myStartLoc)
        setColors()
        setTextInPopup()
        setMySize()
        AddHandler Me.Load, AddressOf PopupForm_Load
        AddHandler Me.Deactivate, AddressOf PopupForm_Deactivate
        AddHandler Me.KeyUp, AddressOf PopupForm_KeyUp
    End Sub

#Region "Public Subs"
    Private Sub setColors()
        Me.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance(), "ControlBackColor"))
        Me.Panel1.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance(), "ControlHeaderBackColor"))
        Me.rtfContent.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance(), "PicBoxBackColor"))
        Me.rtfContent.DataBindings.Add(New System.Windows.Forms.Binding("ForeColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance(), "PicBoxForeColor"))
    End Sub

    Private Sub setMySize()
        Dim myBox As New System.Windows.Forms.PictureBox
        Dim myMeasureString As System.Drawing.SizeF
        Dim myGraphics As System.Drawing.Graphics

        ' A throwaway PictureBox only supplies a Graphics object for measuring, and both are
        ' disposed right after.
        myGraphics = myBox.CreateGraphics()
        Dim mySize = New SizeF(600, 400) 'given max size
        ' The text wraps within 600 by 400 pixels, so long content makes the measured height grow.
        myMeasureString = myGraphics.MeasureString(contentText, myFont, mySize)
        myGraphics.Dispose()
        myBox.Dispose()
        ' Held to MinimumSize here, as .NET does by itself and Mono does not.
        Me.Width = Math.Max(CInt(myMeasureString.Width), Me.MinimumSize.Width)
        ' The 30 extra pixels go on top of the text height, so a measured height of 200 gives 230
        ' unless MinimumSize.Height is larger.
        Me.Height = Math.Max(CInt(myMeasureString.Height + 30), Me.MinimumSize.Height)
        'check size of workingArea

        Try
            ' Pulls the start point back toward the working area's right or bottom edge when the
            ' sum runs past it.
            If (myStartLoc.X + Me.Right > myWorkingArea.Right) Then
                myStartLoc.X = myWorkingArea.Right - Me.Right
            End If
            If (myStartLoc.Y + Me.Bottom > myWorkingArea.Bottom) Then
                myStartLoc.Y = myWorkingArea.Bottom - Me.Bottom
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub setTextInPopup()
        Dim myLen As Integer
        rtfContent.Font = myFont
        myLen = rtfContent.Text.Length
        ' The caption is appended first and then selected so it can be made bold, with myLen
        ' marking where it starts.
        rtfContent.Text &= captionText & Environment.NewLine
        rtfContent.Select(myLen, rtfContent.Text.Length)
        rtfContent.SelectionFont = New Font(myFont, FontStyle.Bold)
        rtfContent.AppendText(Environment.NewLine)
        myLen = rtfContent.Text.Length
        ' The content follows a blank line and gets the regular font, and the final Select(0, 0)
        ' drops the selection so nothing stays highlighted.
        rtfContent.AppendText(contentText)
        rtfContent.Select(myLen, rtfContent.Text.Length)
        rtfContent.SelectionFont = myFont
        rtfContent.Select(0, 0)
    End Sub
#End Region

#Region "Event Handlers"

    Private Sub PopupForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub PopupForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The location is applied here, after setMySize has adjusted myStartLoc.
        Me.Location = myStartLoc
    End Sub

    Private Sub PopupForm_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Private Sub Panel1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDoubleClick
        Dim start As Integer
        Try


            start = 0

            '2 screens so rightmost has left>1024 for posX = 0 setting location of panel to 0 does not work
            If (Me.Left > Screen.GetBounds(myStartLoc).Width) Then
                start = Screen.GetBounds(myStartLoc).Width
            End If

            'on smaller resolutions than 1024 setting location of panel to 0 does not work also
            If Me.Left > CInt(myWorkingArea.Width * 0.75 + start) Then
                Me.Left = CInt(myWorkingArea.Width * 0.75 + start)
            End If

            ' The form then moves to 15 pixels from the top and stretches to the working area's
            ' right edge and down to 15 pixels above its bottom.
            Me.Location = New System.Drawing.Point(Me.Left, 15)
            Me.Width = myWorkingArea.Width + start - Me.Left
            Me.Height = myWorkingArea.Height - Me.Top - 15

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown

        ' Stores the grab offset within the panel, and MouseMove then shifts the form by how far
        ' the pointer has moved from that point.
        xStart = e.X
        yStart = e.Y
        Panel1.Cursor = Cursors.SizeAll
    End Sub

    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseMove

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' For example, grabbing at X 10 and moving the pointer to X 25 moves the form 15
            ' pixels right, and this happens only while the left button is held.
            Me.Location = New System.Drawing.Point(CInt(Me.Left + e.X - xStart), CInt(Me.Top + e.Y - yStart))
        End If

    End Sub

    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp
        Panel1.Cursor = Cursors.Default
    End Sub

    Private Sub Panel1_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Move

    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub PopupForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If (CType(e.KeyCode, System.Windows.Forms.Keys)).Equals(Keys.Escape) Then Me.Close()
    End Sub

    Private Sub closeWindow(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub rtfContent_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles rtfContent.LinkClicked
        Dim url As String = e.LinkText

        ' Encoded spaces are turned back into plain spaces before the link text is passed to
        ' Process.Start.
        If url.IndexOf("%20") > -1 Then url = url.Replace("%20", " ")

        Try
            ' The wait cursor shows during the launch and is restored in Finally whether or not
            ' the start succeeds, and a failure is logged and reported to the user.
            Torrelio.QuestTool.MainWindowModule.SetMouseWaiting()
            Process.Start(url)

        Catch ex As Exception
            Logger.log(Me).Debug("Could not start link in popup form")
            Torrelio.QuestTool.MessageBoxes.showErrorMessageBox(My.Resources.Resources.errorNoLink)
        Finally
            Torrelio.QuestTool.MainWindowModule.SetMouseNormal()
        End Try

    End Sub

#End Region

End Class
