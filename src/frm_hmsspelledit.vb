''' <summary>
''' Modal dialog shown for each misspelt word. Each action button records its name in buttonpressed
''' and closes with OK, which the caller then acts on, while the two close buttons return Cancel to
''' skip the word or Abort to stop the whole check. The position comes in through the constructor,
''' is applied on Load and, on closing, is written back to MainWindowModule so the next dialog opens
''' where the user left it.
''' </summary>
Public Class frm_hmsspelledit

    Public buttonpressed As String

    Public locXStart As Integer = 0
    Public locYStart As Integer = 0

    Public Sub New(ByVal top As Integer, ByVal left As Integer)
        MyBase.New()
        Me.InitializeComponent()
        ' locXStart receives top and locYStart left, and Load applies them in that same pairing.
        Me.locXStart = top
        Me.locYStart = left
    End Sub

    ''' <summary>
    ''' The next check reads these saved values when placing a new dialog.
    ''' </summary>
    Private Sub frm_hmsspelledit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.locXStart = Me.Top
        Me.locYStart = Me.Left
        Torrelio.QuestTool.MainWindowModule.torrelioSpellEditTop = Me.Top
        Torrelio.QuestTool.MainWindowModule.torrelioSpellEditLeft = Me.Left
    End Sub

    Private Sub frm_hmsspelledit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = Me.locXStart
        Me.Left = Me.locYStart
    End Sub

    Private Sub BtnCloseThis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCloseThis.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub BtnCloseWhole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCloseWhole.Click
        Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

    ''' <summary>
    ''' The chosen suggestion becomes the replacement text the caller uses; the placeholder line is
    ''' copied the same way.
    ''' </summary>
    Private Sub list_suggestion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles list_suggestion.SelectedIndexChanged
        If Me.list_suggestion.SelectedIndex >= 0 Then
            Me.edit_replace.Text = CStr(Me.list_suggestion.Items(Me.list_suggestion.SelectedIndex))
        End If
    End Sub

    Private Sub btnreplaceall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnreplaceall.Click
        Me.buttonpressed = "replaceall"
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnreplaceword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnreplaceword.Click
        Me.buttonpressed = "replaceword"
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnignoreall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnignoreall.Click
        Me.buttonpressed = "ignoreall"
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnignoreword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnignoreword.Click
        Me.buttonpressed = "ignoreword"
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
