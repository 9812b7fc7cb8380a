' A 16 by 16 control that shows its state by swapping its background image from
' imgListCloseButton: image 0 after loading and when the mouse leaves, image 1 when the mouse
' enters, and image 2 when a button is pressed.
Imports System.Windows.Forms

Namespace SupportingControls
Public Class CloseButton


    ''' <summary>
    ''' InitializeComponent runs first, so the font and 16 by 16 size set below replace any values
    ''' from the designer. Double-buffered user painting lets each image swap redraw without
    ''' flicker.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        SetStyle(ControlStyles.UserPaint Or _
                            ControlStyles.AllPaintingInWmPaint Or _
                            ControlStyles.OptimizedDoubleBuffer, True)

        Me.Font = New Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Size = New Drawing.Size(16, 16)

    End Sub


    Private Sub CloseButton_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' If the image list has no entry at index 0, the exception is swallowed and the background
        ' stays as it was.
        Try
            Me.BackgroundImage = imgListCloseButton.Images(0)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnClose_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Me.BackgroundImage = imgListCloseButton.Images(2)
    End Sub

    Private Sub btnClose_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.BackgroundImage = imgListCloseButton.Images(1)
    End Sub

    Private Sub btnClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        Try
            Me.BackgroundImage = imgListCloseButton.Images(0)
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
