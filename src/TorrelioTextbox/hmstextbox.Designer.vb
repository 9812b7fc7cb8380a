Namespace TorrelioTextbox

    Partial Public Class hmstextbox

        Private hmstoolstrip As ToolStrip
        Private m As ToolStrip
        Private icons As ImageList
        Private hmspoints As Label
        Private copyOldTextDropDown As ToolStripDropDown
        Private copyOldTextDropDownButton As ToolStripDropDownButton

        ''' <summary>
        ''' Builds the box with its formatting toolbar; the box shows the toolbar while it has the
        ''' focus and sizes itself again when it loses it.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
            setColors()
            makemenu()
            AddHandler GotFocus, AddressOf getfocus
            AddHandler LostFocus, AddressOf hmshidemenu
        End Sub

        ''' <summary>
        ''' Initialize Component of hmstextbox
        ''' </summary>
        Private Sub InitializeComponent()
            'Init all variables
            SuspendLayout()
            m = New ToolStrip()
            icons = New ImageList()
            hmspoints = New Label()
            copyOldTextDropDown = New ToolStripDropDown()
            copyOldTextDropDownButton = New ToolStripDropDownButton()
            oldTextDropDownButtonWithTextDictionary = New Dictionary(Of ToolStripButton, Tuple(Of String, String))

            'Activate Selection Mask
            Me.ShowSelectionMargin = True

            ResumeLayout(False)
        End Sub

    End Class

End Namespace
