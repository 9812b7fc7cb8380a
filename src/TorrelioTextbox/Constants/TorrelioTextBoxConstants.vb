Namespace TorrelioTextbox.Constants

    ''' <summary>
    ''' Colours of the notes text boxes: the user field text colour, the four text colours of the
    ''' Shift+Alt shortcuts and the highlight colours of the colour selection.
    ''' </summary>
    Public NotInheritable Class TorrelioTextBoxConstants

        Private Sub New()
        End Sub

        Public Shared ReadOnly STD_USERFIELD_COLOR As Color = Color.FromArgb(0, 0, 165)
        Public Shared ReadOnly FORE_COLOR_SEAGREEN As Color = Color.SeaGreen
        Public Shared ReadOnly FORE_COLOR_ORANGE As Color = Color.Orange
        Public Shared ReadOnly FORE_COLOR_DARKRED As Color = Color.DarkRed

        Public Shared ReadOnly HIGHLIGHT_COLOR_RED As Color = Color.Red
        Public Shared ReadOnly HIGHLIGHT_COLOR_WHITE As Color = Color.White
        Public Shared ReadOnly HIGHLIGHT_COLOR_YELLOW As Color = Color.Yellow
        Public Shared ReadOnly HIGHLIGHT_COLOR_GREEN As Color = Color.Lime
        Public Shared ReadOnly HIGHLIGHT_COLOR_CYAN As Color = Color.Cyan

        ''' <summary>
        ''' The text colour last picked in a notes box; text typed afterwards takes it.
        ''' </summary>
        Public Shared COLOR_AFTER_CHANGE As Color = STD_USERFIELD_COLOR

    End Class

End Namespace
