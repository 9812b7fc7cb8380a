' Stand-in for the ComponentOne ribbon form (C1.Win.C1Ribbon), written from this program's own calls:
' a Form whose visual style colours the ribbons and status bars on it.
Namespace C1.Win.C1Ribbon

    Public Class C1RibbonForm
        Inherits Form

        Private _visualStyle As Global.C1.Win.C1Ribbon.VisualStyle = Global.C1.Win.C1Ribbon.VisualStyle.Custom

        ''' <summary>The colour scheme of the ribbon and status bar; Custom follows the form's BackColor.</summary>
        Public Property VisualStyle As Global.C1.Win.C1Ribbon.VisualStyle
            Get
                Return _visualStyle
            End Get
            Set(value As Global.C1.Win.C1Ribbon.VisualStyle)
                _visualStyle = value
                Invalidate(True)
            End Set
        End Property

        ''' <summary>The designer's name for VisualStyle.</summary>
        Public Property VisualStyleHolder As Global.C1.Win.C1Ribbon.VisualStyle
            Get
                Return VisualStyle
            End Get
            Set(value As Global.C1.Win.C1Ribbon.VisualStyle)
                VisualStyle = value
            End Set
        End Property

        ''' <summary>The colour behind the form's controls.</summary>
        Public Property BackgroundColor As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property
    End Class

End Namespace
