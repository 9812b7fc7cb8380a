''' <summary>
''' Hosts a color picker in a form that opens at a point relative to a control and hides itself when
''' it loses activation or focus. A pick comes either from MbColorPicker1 or from the full
''' ColorDialog opened through the palette event. Either way it is stored in SelectedColor, written
''' to the owning MBColorPickerButton's PickedColor, and the button is repainted. _IsFreez is raised
''' while the modal dialog is open, so the deactivation that dialog causes does not hide the form.
''' OnDeactivate is then called directly to hide it.
''' </summary>
Public Class MBColorPickerHelper
    Inherits Form

    Private _Parent As Control
    Private _MBButton As MBColorPickerButton
    Private _IsFreez As Boolean
    Private _SelectedColor As Color = Color.Black

    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal MBButton As MBColorPickerButton)
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        Me._MBButton = MBButton
    End Sub

    Public Property SelectedColor() As Color
        Get

            Return Me._SelectedColor
        End Get
        Set(ByVal value As Color)
            Me._SelectedColor = value
        End Set
    End Property

    Public Overloads Sub Show(ByVal ParentControl As Control, ByVal _Location As Point)
        Me._Parent = ParentControl
        ' _Location is in ParentControl's client coordinates. For example, (0, control height)
        ' puts the form's top-left corner just under the control's bottom-left corner.
        Me.Location = ParentControl.PointToScreen(_Location)
        Me.Show()
    End Sub

    Protected Overrides Sub OnDeactivate(ByVal e As System.EventArgs)
        If Not _IsFreez Then
            Me.Hide()
        End If
    End Sub


    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        MyBase.OnLeave(e)
        Me.Hide()
    End Sub

    Private Sub MBColorPicker_SelectedColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MbColorPicker1.SelectedColorChanged
        Me.SelectedColor = MbColorPicker1.SelectedColor
        Me._MBButton.PickedColor = Me.SelectedColor
        Me._MBButton.Refresh()
        Me.OnDeactivate(e)

    End Sub

    Private Sub MBColorPicker_ColorPalleteSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MbColorPicker1.ColorPaletteSelected
        _IsFreez = True
        Dim initialColor As Color = Color.White
        Dim dlg As ColorDialog = New ColorDialog()

        dlg.FullOpen = True
        dlg.Color = Me.SelectedColor
        If dlg.ShowDialog = DialogResult.OK Then
            Me.SelectedColor = dlg.Color
            Me._MBButton.PickedColor = Me.SelectedColor
            Me._MBButton.Refresh()
        End If
        _IsFreez = False
        dlg.Dispose()
        Me.OnDeactivate(e)
    End Sub

End Class
