' A ToolStripMenuItem with a sorted list of string parameters. Its only public constructor fills
' the list with the grid's name and the grid column and row under the mouse at the moment the item
' is built. Code handling the item can then read which grid and cell it belongs to.
Imports C1.Win.C1FlexGrid

Namespace SupportingControls
Public Class ExtendedToolStripMenuItem
    Inherits ToolStripMenuItem

    Private pCustomParams As SortedList(Of String, String)

    ''' <summary>
    ''' Private, so every item is built through the grid constructor and always starts with the
    ''' three grid keys.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        pCustomParams = New SortedList(Of String, String)

    End Sub

    Public Sub New(ByVal flexGrid As C1FlexGrid)
        Me.New()

        ' The list is new and the three keys differ, so Add cannot fail on a duplicate key here.
        Me.CustomParams.Add(Constants.ParameterConst.PARAM_FLEX_GRID_NAME, flexGrid.Name)
        Me.CustomParams.Add(Constants.ParameterConst.PARAM_FLEX_GRID_MOUSE_COL, flexGrid.MouseCol.ToString)
        Me.CustomParams.Add(Constants.ParameterConst.PARAM_FLEX_GRID_MOUSE_ROW, flexGrid.MouseRow.ToString)

    End Sub

    Public ReadOnly Property CustomParams As SortedList(Of String, String)
        Get
            Return pCustomParams
        End Get
    End Property
End Class
End Namespace
