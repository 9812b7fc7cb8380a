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

    ''' <summary>
    ''' An equal font changes nothing, as on .NET; Mono would repaint the label, and with it the
    ''' picture box below, whose painting sets the font again.
    ''' </summary>
    Public Overrides Property Font As Font
        Get
            Return MyBase.Font
        End Get
        Set(value As Font)
            If value Is Nothing OrElse Not value.Equals(MyBase.Font) Then MyBase.Font = value
        End Set
    End Property

End Class
End Namespace
