Imports C1.Win.C1FlexGrid

Namespace SupportingResources.FlexGridRenderer
Public Class Office2007BlueRenderer
    Inherits GridRendererOffice2007Blue

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub


    Public Overrides Sub OnDrawCell(ByVal flex As C1.Win.C1FlexGrid.C1FlexGridBase, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs, ByVal cellType As C1.Win.C1FlexGrid.C1FlexGridRenderer.CellType)

        ' Only highlight cells get the ColorManager highlight colours, set before the base call so
        ' the base drawing uses them. All other cell types draw unchanged.
        If cellType = C1.Win.C1FlexGrid.C1FlexGridRenderer.CellType.Highlight Then
            e.Style.BackColor = ToolSettings.ColorManager.Instance().FlexGridHighlightBackColor
            e.Style.ForeColor = ToolSettings.ColorManager.Instance().FlexGridHighlightForeColor
            MyBase.OnDrawCell(flex, e, cellType)
        Else
            MyBase.OnDrawCell(flex, e, cellType)
        End If

    End Sub

End Class
End Namespace
