Namespace TorrelioTextbox

    ''' <summary>
    ''' Renderer of the notes box tool bar: the flat buttons of CustomButtonRenderer on a background
    ''' that is drawn faded while the mouse is not over the bar.
    ''' </summary>
    Public Class CustomToolStripRenderer
        Inherits SupportingControls.CustomButtonRenderer

        Private _faded As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal faded As Boolean)
            _faded = faded
        End Sub

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
            If _faded Then
                Using backBrush As New SolidBrush(SystemColors.ControlLightLight)
                    e.Graphics.FillRectangle(backBrush, e.AffectedBounds)
                End Using
            Else
                MyBase.OnRenderToolStripBackground(e)
            End If
        End Sub

        Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, e.ToolStrip.Width - 1, e.ToolStrip.Height - 1)
        End Sub

    End Class

End Namespace
