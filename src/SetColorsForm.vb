''' <summary>
''' Dialog for picking one color. The parameterless constructor is private, so callers must use the
''' public one, which chains to it to build the designer controls and bind BackColor and Font to the
''' shared ColorManager instance. It then sets the info text and preloads the picker with the given
''' color and a 16 by 12 image. OK and Cancel only set DialogResult, which closes a form shown with
''' ShowDialog.
''' </summary>
Public Class SetColorsForm

    Public controlObjectiveBackgroundColor As String = ""
    Public waveProcessBackgroundColor As String = ""

    Private Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        setColors()
    End Sub

    Public Sub New(selectedColor As Color, infoText As String, selectionImage As Image)
        Me.New()

        Me.lblInfoText.Text = infoText

        Me.MbColorPickerButton1.PickedColor = selectedColor
        Me.MbColorPickerButton1.Image = selectionImage
        Me.MbColorPickerButton1.ImageSize = New Size(16, 12)
    End Sub

    Private Sub setColors()
        Me.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance(), "ControlBackColor"))
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance().FontTool, "Font"))
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
