' A 16 by 16 pin button whose State, Unfixed or Fixed, picks its image from imgListFixMenuBtn.
' Images 0 and 1 show the two states at rest, and images 2 and 3 show them under the mouse.
' Setting State redraws at once through updatePicture, which also reapplies the hover image if the
' cursor is already over the button. Mouse events lighten BackColor, and leaving restores
' MyBackColor.
Imports Torrelio.QuestTool.Logging

Namespace SupportingControls
Public Class FixMenuButton

    Public Enum States
        Unfixed = 0
        Fixed
    End Enum

    ''' <summary>
    ''' The enum values 0 and 1 are used directly as image indexes.
    ''' </summary>
    Private pState As States = States.Unfixed
    Private pMyBackColor As System.Drawing.Color


    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        InitializeComponent()

        SetStyle(ControlStyles.UserPaint Or _
                            ControlStyles.AllPaintingInWmPaint Or _
                            ControlStyles.OptimizedDoubleBuffer, True)

        Me.Size = New Drawing.Size(16, 16)

        ' Remembers the colour from the designer so MouseLeave can restore it.
        MyBackColor = Me.BackColor

    End Sub


    ''' <summary>
    ''' Shows the image for the initial state once the control has loaded.
    ''' </summary>
    Private Sub CloseButton_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        updatePicture()

    End Sub

    Private Sub FixMenuButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        ' Only the colour changes on press; the hover image stays.
        Me.BackColor = SystemColors.ControlLight

    End Sub

    Private Sub FixMenuButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter

        ' The hover image is offset by 2: Unfixed gives index 2 and Fixed gives index 3.
        Me.BackgroundImage = imgListFixMenuBtn.Images(pState + 2)
        Me.BackColor = SystemColors.ControlLightLight

    End Sub

    Private Sub FixMenuButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave

        ' Back to the resting image, index 0 or 1.
        Me.BackgroundImage = imgListFixMenuBtn.Images(pState)
        Me.BackColor = MyBackColor

    End Sub


    ''' <summary>
    ''' Depending on the state the pin is shown fixed or unfixed
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updatePicture()

        ' Errors are only logged at debug level, so a missing image leaves the previous look in
        ' place.
        Try

            Me.BackgroundImage = imgListFixMenuBtn.Images(pState)

            ' remove the border
            Me.BorderStyle = Windows.Forms.BorderStyle.None
            Me.Refresh()

            ' Check if the mouse is within the control so we still can show the mouse-over image
            Dim myPoint As Drawing.Point = PointToClient(Control.MousePosition)
            Dim myCursorRect As New Drawing.Rectangle(myPoint, New Drawing.Size(1, 1))
            Dim myBtnRect As New Drawing.Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, Me.ClientRectangle.Height)

            ' The hover look is applied by hand because MouseEnter does not fire again while the
            ' cursor is already inside.
            If myBtnRect.IntersectsWith(myCursorRect) Then
                ' we are currently on the button
                FixMenuButton_MouseEnter(Me, System.EventArgs.Empty)
            End If

        Catch ex As Exception
            Logger.log(Me).Debug("Error at updatePicture for FixMenuButton")
        End Try

    End Sub

    Public Property State As States
        Get
            Return pState
        End Get
        Set(ByVal value As States)
            ' pState is assigned before updatePicture, which reads it to choose the image.
            pState = value
            updatePicture()
        End Set
    End Property

    Public Property MyBackColor As System.Drawing.Color
        Get
            Return pMyBackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The colour is applied immediately as well as remembered for MouseLeave.
            pMyBackColor = value
            Me.BackColor = value
        End Set
    End Property

End Class
End Namespace
