Namespace UserControls
Public Class BufferedLabel

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' These three styles together paint the label off-screen in one pass, which avoids
        ' flicker.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.UpdateStyles()
    End Sub

End Class
End Namespace
