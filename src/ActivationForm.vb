' Runs an activation check inside a dialog and reports its outcome as the form's DialogResult:
' success gives OK, failure No, and an error Ignore. Loading the form starts the check at the
' "valid" level, and closing the form calls checkTimer on the activation control.
Imports Torrelio.Activation
Imports Torrelio.QuestTool.ToolSettings

Public Class ActivationForm

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        setColors()
        ' set the keypreview to capture the keydown	
        Me.KeyPreview = True
    End Sub

    Private Sub setColors()
        ' The form's BackColor follows ColorManager's ControlBackColor through data binding.
        Me.DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))

    End Sub

    Private Sub ActivationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cActivation.ActivationLevel = "valid"
        Dim ret = cActivation.checkActivation()
    End Sub

    Private Sub cActivation_activationError() Handles cActivation.activationError
        ' When the form is shown modally, setting DialogResult closes it and returns this value to
        ' the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
    End Sub

    Private Sub cActivation_activationFailed() Handles cActivation.activationFailed
        Me.DialogResult = System.Windows.Forms.DialogResult.No

    End Sub

    Private Sub cActivation_activationSucceeded(ByVal e As Torrelio.Activation.ActivationEventArgs) Handles cActivation.activationSucceeded
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ActivationForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        cActivation.checkTimer()
    End Sub

    Private Sub ActivationForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Close raises FormClosing, which calls checkTimer again, so Escape runs it twice.
            cActivation.checkTimer()
            Me.Close()
        End If
    End Sub
End Class
