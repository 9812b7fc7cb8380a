''' <summary>
''' A dialog whose OK and Cancel buttons set DialogResult, which closes it when shown modally and
''' tells the caller which button was pressed; its back color and font are bound to the shared
''' ColorManager instance.
''' </summary>
Public Class ProxyForm
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        setColors()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub setColors()
        ' The form's BackColor is read from ControlBackColor and its Font from FontTool's Font.
        Me.DataBindings.Add(New Binding("BackColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance, "ControlBackColor"))
        Me.DataBindings.Add(New Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance.FontTool, "Font"))
    End Sub

    Private Sub ProxyForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub OK_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
