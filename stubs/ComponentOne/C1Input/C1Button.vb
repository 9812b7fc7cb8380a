' Stand-in for the ComponentOne input button (C1.Win.C1Input), written from this program's own calls:
' a Button whose visual style sets its colour.
Namespace C1.Win.C1Input

    ''' <summary>Colour scheme of the button; Custom keeps the system look.</summary>
    Public Enum VisualStyle
        Custom = 0
        Office2010Blue = 1
        Office2010Silver = 2
        Office2010Black = 3
    End Enum

    Public Class C1Button
        Inherits Button

        Private _visualStyle As Global.C1.Win.C1Input.VisualStyle

        Public Property VisualStyle As Global.C1.Win.C1Input.VisualStyle
            Get
                Return _visualStyle
            End Get
            Set(value As Global.C1.Win.C1Input.VisualStyle)
                _visualStyle = value
                If value = Global.C1.Win.C1Input.VisualStyle.Custom Then
                    ResetBackColor()
                    UseVisualStyleBackColor = True
                Else
                    BackColor = Global.C1.Win.C1Ribbon.RibbonPalette.ForStyle(value.ToString(), BackColor).Back
                End If
            End Set
        End Property
    End Class

End Namespace
