Namespace Contents.MenuParts
''' <summary>
''' Lets the user set, change or remove the pass phrase stored in the current assessment's UserData.
''' It keeps a copy in passPhrase, and after each successful edit it flags the assessment as changed
''' and rebuilds the form.
''' </summary>
Public Class PasswordSettings
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        setColors()
    End Sub

    ''' <summary>
    ''' Uses data binding, not one-off assignments: the three link labels take LinkColor from the
    ''' ColorManager instance's SettingLinkColor, and the header takes its font from
    ''' FontMenuCaption's Font.
    ''' </summary>
    Private Sub setColors()
        linkLabelChangePassword.DataBindings.Add(New Binding("LinkColor", ToolSettings.ColorManager.Instance(), "SettingLinkColor"))
        linkLabelRemovePassword.DataBindings.Add(New Binding("LinkColor", ToolSettings.ColorManager.Instance(), "SettingLinkColor"))
        linkLabelSetPassword.DataBindings.Add(New Binding("LinkColor", ToolSettings.ColorManager.Instance(), "SettingLinkColor"))
        lblHeader.DataBindings.Add(New Binding("Font", ToolSettings.ColorManager.Instance().FontMenuCaption, "Font"))
    End Sub

    ''' <summary>
    ''' Clears any status message left from an earlier use and resets its colour to the success
    ''' colour before rebuilding the password fields.
    ''' </summary>
    Public Sub initSettings()
        lblPasswordInfo.Text = ""
        lblPasswordInfo.ForeColor = Me._ColorOK
        initPassword()
    End Sub

    'password handling
    Dim passAction As String = ""
    ''' <summary>
    ''' passAction holds the resource text that names the action in the success message: the "saved"
    ''' text when no phrase exists, the "changed" text when one does. An empty passPhrase means no
    ''' password is set, and that decides which mode the form shows.
    ''' </summary>
    Dim passPhrase As String = ""

    ''' <summary>
    ''' Status message colours: dark green for success, red for rejected input.
    ''' </summary>
    Private _ColorOK As Color = Drawing.Color.DarkGreen
    Private _ColorNOK As Color = Drawing.Color.Red

    ''' <summary>
    ''' Falls back to the "set" mode when AssessmentTool or its Assessment is Nothing, or when the
    ''' stored phrase is empty. In every case it clears all three text boxes. With a phrase, it
    ''' enables the old-password field, shows the change link, enables remove and focuses the
    ''' old-password box. Without one, it shows the set link and disables remove.
    ''' </summary>
    Private Sub initPassword()
        passAction = My.Resources.passwdFormActionSaved
        passPhrase = ""
        'check if password already exists
        If Not IsNothing(AssessmentTool) Then
            If Not IsNothing(AssessmentTool.Assessment) Then
                If Not String.IsNullOrEmpty(AssessmentTool.Assessment.UserData.PassPhrase) Then
                    passAction = My.Resources.passwdFormActionChanged
                    passPhrase = AssessmentTool.Assessment.UserData.PassPhrase
                End If
            End If
        End If

        txtPassword.Text = ""
        txtPasswordConfirm.Text = ""
        txtOldPassword.Text = ""
        lblEnterPassword.Text = My.Resources.passwdFormText
        txtPasswordConfirm.Visible = True
        lblPasswordConfirm.Visible = True

        'set form visibility based on passPhrase
        If Not String.IsNullOrEmpty(passPhrase) Then
            lblOldPassword.Enabled = True
            txtOldPassword.Enabled = True
            lblPassword.Visible = False
            lblNewPassword.Visible = True
            linkLabelSetPassword.Visible = False
            linkLabelChangePassword.Visible = True
            linkLabelRemovePassword.Enabled = True
            txtOldPassword.Focus()
        Else
            lblOldPassword.Enabled = False
            txtOldPassword.Enabled = False
            lblNewPassword.Visible = False
            lblPassword.Visible = True
            linkLabelSetPassword.Visible = True
            linkLabelChangePassword.Visible = False
            linkLabelRemovePassword.Enabled = False
            txtPassword.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Rejects an empty password, then a confirmation that doesn't match, and clears all three
    ''' boxes on either rejection. On a match, it stores the phrase on UserData and reports success
    ''' using passAction.
    ''' </summary>
    Private Sub linkLabelSetPassword_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkLabelSetPassword.LinkClicked
        If txtPassword.Text.Equals("") Then
            lblPasswordInfo.Text = My.Resources.passwdFormEmptyPwdNotValid
            lblPasswordInfo.ForeColor = Me._ColorNOK
            txtOldPassword.Text = ""
            txtPassword.Text = ""
            txtPasswordConfirm.Text = ""
        ElseIf txtPassword.Text.Equals(txtPasswordConfirm.Text) Then
            passPhrase = txtPassword.Text
            AssessmentTool.Assessment.UserData.PassPhrase = passPhrase
            lblPasswordInfo.Text = String.Format(My.Resources.passwdEditedMsgText, passAction, Environment.NewLine)
            lblPasswordInfo.ForeColor = Me._ColorOK
            ' Any exception raised while setting the changed flag is swallowed, and by then the
            ' phrase has already been stored.
            Try
                AssessmentTool.CurrentAssessmentUserValueChanged = True
            Catch ex As Exception
            End Try
            ' passAction was read before this call, so the message keeps the old action. For
            ' example, a first set reports the "saved" text, and only then does the form switch to
            ' change mode.
            initPassword()
            Me.Refresh()
        Else
            lblPasswordInfo.Text = My.Resources.passwdFormPwdDoesNotMatch
            lblPasswordInfo.ForeColor = Me._ColorNOK
            txtOldPassword.Text = ""
            txtPassword.Text = ""
            txtPasswordConfirm.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: the old phrase must equal the cached passPhrase (this check is skipped
    ''' when none is cached), the new phrase must not be empty, and the confirmation must match. For
    ''' example, with "abc" cached and "abd" typed as the old phrase, the change is rejected as an
    ''' invalid old password whatever the new fields hold.
    ''' </summary>
    Private Sub linkLabelChangePassword_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkLabelChangePassword.LinkClicked
        If Not String.IsNullOrEmpty(passPhrase) AndAlso Not txtOldPassword.Text.Equals(passPhrase) Then
            lblPasswordInfo.Text = My.Resources.passwdFormOldPwdNotValid
            lblPasswordInfo.ForeColor = Me._ColorNOK
            txtOldPassword.Text = ""
            txtPassword.Text = ""
            txtPasswordConfirm.Text = ""
        ElseIf txtPassword.Text.Equals("") Then
            lblPasswordInfo.Text = My.Resources.passwdFormEmptyPwdNotValid
            lblPasswordInfo.ForeColor = Me._ColorNOK
            txtOldPassword.Text = ""
            txtPassword.Text = ""
            txtPasswordConfirm.Text = ""
        ElseIf txtPassword.Text.Equals(txtPasswordConfirm.Text) Then
            passPhrase = txtPassword.Text
            AssessmentTool.Assessment.UserData.PassPhrase = passPhrase
            lblPasswordInfo.Text = String.Format(My.Resources.passwdEditedMsgText, passAction, Environment.NewLine)
            lblPasswordInfo.ForeColor = Me._ColorOK
            Try
                AssessmentTool.CurrentAssessmentUserValueChanged = True
            Catch ex As Exception
            End Try
            initPassword()
            Me.Refresh()
        Else
            lblPasswordInfo.Text = My.Resources.passwdFormPwdDoesNotMatch
            lblPasswordInfo.ForeColor = Me._ColorNOK
            txtOldPassword.Text = ""
            txtPassword.Text = ""
            txtPasswordConfirm.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Compares the old-password box with the phrase on UserData itself, not with the cached copy.
    ''' On a match, it stores an empty string, which initPassword then reads as no password and
    ''' switches to set mode.
    ''' </summary>
    Private Sub linkLabelRemovePassword_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkLabelRemovePassword.LinkClicked
        If txtOldPassword.Text.Equals(AssessmentTool.Assessment.UserData.PassPhrase) Then
            AssessmentTool.Assessment.UserData.PassPhrase = ""
            lblPasswordInfo.Text = String.Format(My.Resources.passwdEditedMsgText, My.Resources.passwdFormActionRemoved, Environment.NewLine)
            lblPasswordInfo.ForeColor = Me._ColorOK
            Try
                AssessmentTool.CurrentAssessmentUserValueChanged = True
            Catch ex As Exception
            End Try
            initPassword()
            Me.Refresh()
        Else
            lblPasswordInfo.Text = My.Resources.passwdFormOldPwdNotValid
            lblPasswordInfo.ForeColor = Me._ColorNOK
            txtPassword.Text = ""
        End If

    End Sub

End Class
End Namespace
