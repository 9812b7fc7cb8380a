Namespace TorrelioTextbox

    Partial Public Class hmstextbox

        Private hmstoolstrip As ToolStrip
        Private m As ToolStrip
        Private icons As ImageList
        Private hmspoints As New Label
        Private copyOldTextDropDown As ToolStripDropDown
        Private copyOldTextDropDownButton As ToolStripDropDownButton

        ''' <summary>
        ''' Initialize Component of hmstextbox
        ''' </summary>
        Private Sub InitializeComponent()
            'Init all variables
            SuspendLayout()

            'Activate Selection Mask
            Me.ShowSelectionMargin = True

            ResumeLayout(False)
        End Sub

    End Class

End Namespace
