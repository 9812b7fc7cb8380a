Namespace TorrelioTextbox

    Partial Public Class hmstextbox

        Private hmstoolstrip As ToolStrip
        Private m As ToolStrip
        Private icons As ImageList
        Private hmspoints As Label
        Private copyOldTextDropDown As ToolStripDropDown
        Private copyOldTextDropDownButton As ToolStripDropDownButton

        ''' <summary>
        ''' Builds the box with its formatting toolbar, which it shows while it has the focus; the box
        ''' sizes itself again when it loses the focus.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
            setColors()
            makemenu()
            AddHandler GotFocus, AddressOf getfocus
            AddHandler LostFocus, AddressOf hmshidemenu
            ' A text drop takes the effect the drag offers, as .NET gives it by default; Mono refuses
            ' a drop whose effect no DragEnter handler has set. Other data, such as files, is
            ' refused, because the drop inserts text.
            AddHandler DragEnter, Sub(sender As Object, e As DragEventArgs) e.Effect = If(e.Data.GetDataPresent(DataFormats.Text), e.AllowedEffect, DragDropEffects.None)
        End Sub

        ''' <summary>
        ''' Initialize Component of hmstextbox
        ''' </summary>
        Private Sub InitializeComponent()
            'Init all variables
            m = New ToolStrip()
            icons = New ImageList()
            hmspoints = New Label()
            copyOldTextDropDown = New ToolStripDropDown()
            copyOldTextDropDownButton = New ToolStripDropDownButton()
            oldTextDropDownButtonWithTextDictionary = New Dictionary(Of ToolStripButton, Tuple(Of String, String))
            SuspendLayout()

            'Activate Selection Mask
            Me.ShowSelectionMargin = True
            ' Boiler plates and document ids are dragged into the box.
            Me.AllowDrop = True

            ResumeLayout(False)
        End Sub

    End Class

End Namespace
