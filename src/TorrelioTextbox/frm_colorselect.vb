Namespace TorrelioTextbox

    ''' <summary>
    ''' Small dialog to choose a text colour (grp_fore) or a highlight colour (grp_high) of a notes
    ''' box; the caller shows the group it needs and reads the checked radio button.
    ''' </summary>
    Public Class frm_colorselect
        Inherits Form

        Friend WithEvents grp_fore As GroupBox
        Friend WithEvents grp_high As GroupBox
        ''' <summary>
        ''' The five highlight swatches run left to right as white, red, yellow, green and cyan.
        ''' Because they share grp_high, checking one unchecks the others. White starts checked.
        ''' </summary>
        Friend WithEvents RadioButton8 As RadioButton
        Friend WithEvents RadioButton11 As RadioButton
        Friend WithEvents RadioButton12 As RadioButton
        Friend WithEvents RadioButton13 As RadioButton
        Friend WithEvents RadioButton14 As RadioButton
        Friend WithEvents btnOk As Button
        Friend WithEvents btnCancel As Button

        Public Sub New()
            InitializeComponent()
        End Sub

        Private Sub InitializeComponent()
            Me.grp_fore = New GroupBox()
            Me.grp_high = New GroupBox()
            Me.RadioButton8 = newColorButton(Constants.TorrelioTextBoxConstants.HIGHLIGHT_COLOR_WHITE, 0)
            Me.RadioButton11 = newColorButton(Constants.TorrelioTextBoxConstants.HIGHLIGHT_COLOR_RED, 1)
            Me.RadioButton12 = newColorButton(Constants.TorrelioTextBoxConstants.HIGHLIGHT_COLOR_YELLOW, 2)
            Me.RadioButton13 = newColorButton(Constants.TorrelioTextBoxConstants.HIGHLIGHT_COLOR_GREEN, 3)
            Me.RadioButton14 = newColorButton(Constants.TorrelioTextBoxConstants.HIGHLIGHT_COLOR_CYAN, 4)
            Me.btnOk = New Button()
            Me.btnCancel = New Button()
            Me.SuspendLayout()

            Me.grp_high.Location = New Point(8, 8)
            Me.grp_high.Size = New Size(176, 52)
            Me.grp_high.Controls.AddRange(New Control() {RadioButton8, RadioButton11, RadioButton12, RadioButton13, RadioButton14})
            Me.RadioButton8.Checked = True
            Me.grp_fore.Location = Me.grp_high.Location
            Me.grp_fore.Size = Me.grp_high.Size

            Me.btnOk.Text = My.Resources.Resources.btnOK
            Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.btnOk.Location = New Point(28, 68)
            Me.btnCancel.Text = My.Resources.Resources.btnCancel
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.Location = New Point(108, 68)

            Me.AcceptButton = Me.btnOk
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New Size(192, 100)
            Me.Controls.AddRange(New Control() {grp_fore, grp_high, btnOk, btnCancel})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Each swatch is 28 px wide at x = 8 + 32 × position, so positions 0 to 4 start at 8, 40,
        ''' 72, 104 and 136. That leaves 4 px gaps and ends at 164, inside the 176 px group.
        ''' </summary>
        Private Shared Function newColorButton(ByVal color As Color, ByVal position As Integer) As RadioButton
            Dim button As New RadioButton()
            button.Appearance = System.Windows.Forms.Appearance.Button
            button.BackColor = color
            button.FlatStyle = FlatStyle.Flat
            button.Location = New Point(8 + position * 32, 18)
            button.Size = New Size(28, 24)
            Return button
        End Function

    End Class

End Namespace
