' A ToolStripRenderer that fills tool strips with the system control colour. It draws buttons,
' drop-down buttons and menu items with a light fill and a black border, but only while they are
' selected or pressed. Item text always uses the system control-text colour.
Imports System.Drawing.Drawing2D

Namespace SupportingControls
Public Class CustomButtonRenderer
    Inherits ToolStripRenderer

    Public Sub New()

    End Sub

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
        ' Both gradient colours are the same, so the brush gives a solid fill.
        Dim backBrush As New LinearGradientBrush(e.AffectedBounds, _
        SystemColors.Control, SystemColors.Control, _
          LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(backBrush, e.AffectedBounds)
        backBrush.Dispose()
    End Sub

    Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
        buttonHighlight(e)
    End Sub

    Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
        buttonHighlight(e)
    End Sub

    Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
        buttonHighlight(e)
    End Sub

    Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
        'I just hardcoded the menu color
        e.TextColor = SystemColors.ControlText
        ' The base call draws the text using the colour set just above.
        Call MyBase.OnRenderItemText(e)
    End Sub


    ''' <summary>
    ''' Drawing starts at 0,0 because the item's Graphics is in the item's own coordinates.
    ''' DrawRectangle covers one pixel beyond its size, so the border uses width minus 1 and height
    ''' minus 1. A 24 by 22 item therefore gets a 23 by 21 outline ending on its last pixel column
    ''' and row.
    ''' </summary>
    Private Sub buttonHighlight(ByVal e As ToolStripItemRenderEventArgs)
        If e.Item.Selected Or e.Item.Pressed Then
            Dim backBrush As New LinearGradientBrush(e.Item.Bounds, _
            SystemColors.ControlLightLight, SystemColors.ControlLightLight, _
              LinearGradientMode.Vertical)

            e.Graphics.FillRectangle(backBrush, 0, 0, e.Item.Width, e.Item.Height)
            e.Graphics.DrawRectangle(Pens.Black, 0, 0, e.Item.Width - 1, e.Item.Height - 1)
            backBrush.Dispose()
        End If
    End Sub

End Class
End Namespace
