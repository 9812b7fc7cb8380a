' Key names for the string parameter lists of the extended tool strip items, such as the grid name
' and mouse cell added by ExtendedToolStripMenuItem, plus a Positions enum.
Namespace SupportingControls.Constants
Public Class ParameterConst

    ' Slider parameters
    Public Const PARAM_SLIDER_ID As String = "sliderId"
    Public Const PARAM_SLIDER_VALUE As String = "sliderValue"

    ' C1FlexGrid Parameters
    Public Const PARAM_FLEX_GRID_NAME As String = "FlexGridName"
    Public Const PARAM_FLEX_GRID_MOUSE_ROW As String = "mouseRow"
    Public Const PARAM_FLEX_GRID_MOUSE_COL As String = "mouseCol"

    ' General Parameters
    Public Const PARAM_MOVE_TO_POSITION As String = "moveToPos"

    ''' <summary>
    ''' With default numbering First is 0, Last 1, Up 2 and Down 3.
    ''' </summary>
    Public Enum Positions
        First
        Last
        Up
        Down
    End Enum

    Private Sub New()

    End Sub
End Class
End Namespace
