Imports Torrelio.QuestTool.Constants

Namespace MainWindowDependent
''' <summary>
''' The tool strip of the fill-in view: the font size menus for descriptions and notes, and the
''' suggested rating button (set up by MainWindowGui).
''' </summary>
Public Class ToolStripGui

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Draws the strip flat like the notes box tool bar and gives the font size menu its icon.
    ''' </summary>
    Public Sub setToolStripButtons()
        MainWindow.ToolStripQuestTool.Renderer = New SupportingControls.CustomButtonRenderer()
        MainWindow.ToolStripDropDownButton5.Image = ImageNameConstants.getImage(ImageNameConstants.FONT_SIZE_ICON)
    End Sub

End Class
End Namespace
