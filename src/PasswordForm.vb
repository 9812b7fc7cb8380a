Imports System.ComponentModel

''' <summary>
''' Asks the user for a password and checks it against PassPhrase, which the caller sets before
''' showing the form, together with HashOnly. OK_Click accepts the input in either of two cases: it
''' equals PassPhrase as plain text (this test is skipped when HashOnly is True), or its getHashOf
''' value equals PassPhrase. On a match it sets DialogResult to OK; otherwise it shows an error,
''' clears the box and keeps the dialog open. Colors and font are bound to the shared ColorManager
''' settings.
''' </summary>
Public Class PasswordForm
    Private _PassPhrase As String = ""

    Property PassPhrase() As String
        Get
            Return _PassPhrase
        End Get
        Set(ByVal value As String)
            _PassPhrase = value
        End Set
    End Property

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        setColors()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        initialize()

    End Sub

    Private Sub setColors()
        ' Data bindings keep the back color and font tied to the shared settings objects instead
        ' of copying their values once.
        Me.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance(), "ControlBackColor"))
        Me.DataBindings.Add(New Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance.FontTool, "Font"))
    End Sub

    Private Sub initialize()
        Me.lblEnterPassword.Text = My.Resources.Resources.passwdFormText
        Me.txtPassword.Text = ""
    End Sub

    Private Sub PasswordForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.txtPassword.Select()
    End Sub

    ''' <summary>True where PassPhrase holds only a hash, so the plain text must not match it.</summary>
    Property HashOnly As Boolean = False

    Private Sub OK_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Either test is enough: if PassPhrase holds a Base64 SHA-256 value, typing the original
        ' text matches through getHashOf even when HashOnly is True.
        If (Not HashOnly AndAlso txtPassword.Text.Equals(PassPhrase)) OrElse getHashOf(txtPassword.Text).Equals(PassPhrase) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show(My.Resources.Resources.passwdFormOldPwdNotValid)
            Me.txtPassword.Text = ""
            ' None keeps the modal form open so the user can try again.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Me.txtPassword.Focus()
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Turns the text into UTF-8 bytes, hashes them with SHA-256 into 32 bytes and Base64-encodes
    ''' the result into a 44-character string.
    ''' </summary>
    Public Function getHashOf(plain As String) As String
        Dim byteArr As Byte() = System.Security.Cryptography.SHA256.Create().ComputeHash(New System.Text.UTF8Encoding().GetBytes(plain))
        Dim result As String = Convert.ToBase64String(byteArr)
        Return result
    End Function

End Class
