' Runs product activation for one tool in a Windows Forms dialog and keeps the result per user or
' per machine. checkActivation reads the tool's registry key through checkRegistry, which falls
' back to a serialized file in the application-data folder (checkRegfile). When no valid record
' exists, OK calls activateTool, which sends encrypted client data to the activation web service;
' on a valid answer it writes the registry key and the file, and doConfirm then asks the service
' to confirm. confirmRegistry and unconfirmRegistry flip a confirmation value stored in both
' places, so an unconfirmed record goes through doConfirm again on the next check. Proxy settings
' entered after an HTTP 407 or 401 failure are saved to user settings and the registry, and the
' _checked/_activated flags and a retry countdown decide what OK does next.
Imports Torrelio.QuestTool
Imports System.IO
Imports Microsoft.Win32
Imports System.Net
Imports System.Windows.Forms
Imports System.Drawing
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Logging

Namespace Global.Torrelio.Activation

Public Class Activation
    Private _Flag As String = ""
    ''' <summary>
    ''' Tool name set through Toolname. It builds the registry key name (with "v03" appended), names
    ''' the settings folder under application data and is sent encrypted to the service, so it must
    ''' be set before any check or activation.
    ''' </summary>
    Private _Tool As String
    ''' <summary>
    ''' Version string set from outside. It is only sent, encrypted, with activation and
    ''' confirmation requests.
    ''' </summary>
    Private _Version As String
    ''' <summary>
    ''' Feature list split on ';'. It is filled by checkRegistry, checkRegfile or a successful
    ''' doConfirm, and is handed to listeners inside ActivationEventArgs.
    ''' </summary>
    Private _Rights() As String

    ''' <summary>
    ''' True only after a check or confirmation succeeds. Together with _checked it decides whether
    ''' OK raises activationSucceeded or starts a new activation.
    ''' </summary>
    Private _activated As Boolean
    ''' <summary>
    ''' Set by onError and by a successful doConfirm, and cleared at the start of each
    ''' checkActivation(scope). cmdOK_Click reads it to tell a finished attempt from a fresh form.
    ''' </summary>
    Private _checked As Boolean
    ''' <summary>
    ''' Last ActivationData accepted from the registry or the file. When only the file exists,
    ''' checkRegistry rewrites the registry from this object.
    ''' </summary>
    Private _oAD As ActivationData
    ''' <summary>
    ''' Timestamp taken just before each service call. QCrypt.generateClientID derives that
    ''' request's client ID from it.
    ''' </summary>
    Private _clientDate As DateTime

    'proxy:
    Private _newProxy As WebProxy
    ''' <summary>
    ''' The proxy fields cache what the proxy setters also write to user settings and the registry.
    ''' _newProxy stays Nothing until the user enters a proxy, and while it is Nothing every service
    ''' call uses the system default proxy.
    ''' </summary>
    Private _ProxyAddress As String = ""
    Private _ProxyPort As String
    Private _ProxyUserName As String
    Private _ProxyPassword As String
    Private _ProxyDomain As String

    ''' <summary>
    ''' User name.
    ''' </summary>
    Private _userName As String = ""
    ''' <summary>
    ''' Company name.
    ''' </summary>
    Private _companyName As String = ""
    ''' <summary>
    ''' File name of the serialized ActivationData, kept in the per-tool folder returned by
    ''' getSettingsPath plus the product folder and _Tool.
    ''' </summary>
    Private Const activationFile As String = "Activation_v3.bin"
    ''' <summary>
    ''' Log file in the same per-tool folder. addLog appends to it and marks it read-only after each
    ''' entry.
    ''' </summary>
    Private Const logFile As String = "Activation_v3.log"
    Private _Source As String

    ''' <summary>
    ''' If the logo image cannot be loaded, the exception is swallowed and the picture box keeps its
    ''' designer image.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Try
            LogoPictureBox.Image = Torrelio.QuestTool.Constants.ImageNameConstants.getImage("About.jpg")
        Catch ex As Exception

        End Try

        ' Runs after InitializeComponent because the bindings need the controls to exist.
        setColors()
    End Sub

    Private Sub setColors()
        ' Data bindings keep these colors and the form font in step with later changes on
        ' ColorManager.Instance.
        pnlWhiteBg.DataBindings.Add("BackColor", ColorManager.Instance, "ControlHeaderBackColor")
        lnkOptions.DataBindings.Add("LinkColor", ColorManager.Instance, "SettingLinkColor")
        Me.DataBindings.Add("Font", ColorManager.Instance.FontTool, "Font")
        lblActivationInfo.Font = ColorManager.Instance.FontMenuCaption.Font
        ' Bold label fonts are built from the tool font's name and size. If that fails, the labels
        ' keep their current font.
        Try
            lblCompanyName.Font = New System.Drawing.Font(ColorManager.Instance.FontTool.FontName, ColorManager.Instance.FontTool.FontSize, System.Drawing.FontStyle.Bold)
            lblActivationKey.Font = New System.Drawing.Font(ColorManager.Instance.FontTool.FontName, ColorManager.Instance.FontTool.FontSize, System.Drawing.FontStyle.Bold)
        Catch ex As Exception
        End Try
    End Sub

#Region "proxy"
    ''' <summary>
    ''' Getter returns only the cached field. The setter writes in three places: the field, the
    ''' in-memory user settings (only when the tool and its settings exist) and the registry through
    ''' saveProxySetting. Assigning the property therefore persists the value, while
    ''' loadProxySettings fills the fields directly to avoid writing back.
    ''' </summary>
    Private Property ProxyAddress() As String
        Get
            Return _ProxyAddress
        End Get
        Set(value As String)
            _ProxyAddress = value
            If Not IsNothing(MainWindowModule.AssessmentTool) AndAlso Not IsNothing(MainWindowModule.AssessmentTool.UserSettings) Then
                MainWindowModule.AssessmentTool.UserSettings.ProxyFormUserSettings.Address = value
            End If
            saveProxySetting(ProxyFormUserSettings.KEY_ADDRESS, value)
        End Set
    End Property

    ''' <summary>
    ''' Port is kept as text. It is joined to the address only when a WebProxy is built.
    ''' </summary>
    Private Property ProxyPort() As String
        Get
            Return _ProxyPort
        End Get
        Set(value As String)
            _ProxyPort = value
            If Not IsNothing(MainWindowModule.AssessmentTool) AndAlso Not IsNothing(MainWindowModule.AssessmentTool.UserSettings) Then
                MainWindowModule.AssessmentTool.UserSettings.ProxyFormUserSettings.Port = value
            End If
            saveProxySetting(ProxyFormUserSettings.KEY_PORT, value)
        End Set
    End Property
    ''' <summary>
    ''' Same three-place write as the other proxy setters, under
    ''' ProxyFormUserSettings.KEY_USER_NAME.
    ''' </summary>
    Private Property ProxyUserName() As String
        Get
            Return _ProxyUserName
        End Get
        Set(value As String)
            _ProxyUserName = value
            If Not IsNothing(MainWindowModule.AssessmentTool) AndAlso Not IsNothing(MainWindowModule.AssessmentTool.UserSettings) Then
                MainWindowModule.AssessmentTool.UserSettings.ProxyFormUserSettings.UserName = value
            End If
            saveProxySetting(ProxyFormUserSettings.KEY_USER_NAME, value)
        End Set
    End Property
    ''' <summary>
    ''' The registry copy is encrypted with QCrypt.EncryptTripleDES unless the value is empty or
    ''' Nothing, in which case it is stored unchanged. loadProxySettings decrypts the stored text
    ''' when reading it back.
    ''' </summary>
    Public Property ProxyPassword() As String
        Get
            Return _ProxyPassword
        End Get
        Set(value As String)
            _ProxyPassword = value
            If Not IsNothing(MainWindowModule.AssessmentTool) AndAlso Not IsNothing(MainWindowModule.AssessmentTool.UserSettings) Then
                MainWindowModule.AssessmentTool.UserSettings.ProxyFormUserSettings.Password = value
            End If
            If String.IsNullOrEmpty(value) Then
                saveProxySetting(ProxyFormUserSettings.KEY_PASSWORD, value)
            Else
                saveProxySetting(ProxyFormUserSettings.KEY_PASSWORD, QCrypt.EncryptTripleDES(value))
            End If
        End Set
    End Property
    ''' <summary>
    ''' The domain is optional. When it is empty after trimming, the proxy credential is built
    ''' without one.
    ''' </summary>
    Public Property ProxyDomain() As String
        Get
            Return _ProxyDomain
        End Get
        Set(value As String)
            _ProxyDomain = value
            If Not IsNothing(MainWindowModule.AssessmentTool) AndAlso Not IsNothing(MainWindowModule.AssessmentTool.UserSettings) Then
                MainWindowModule.AssessmentTool.UserSettings.ProxyFormUserSettings.Domain = value
            End If
            saveProxySetting(ProxyFormUserSettings.KEY_DOMAIN, value)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Raised when account activation succeeded or was previously verified.
    ''' Previously verified activation will raise an event during checkActivation
    ''' immediately after user opens a tool. Otherwise the current usersettings
    ''' won't be loaded and proper permissions won't appear in tool.
    ''' </summary>
    Public Event activationSucceeded(ByVal e As ActivationEventArgs)
    ''' <summary>
    ''' Raised by the cancel button only. This form does not close itself.
    ''' </summary>
    Public Event activationFailed()
    ''' <summary>
    ''' Declared for listeners, but not raised by this form itself.
    ''' </summary>
    Public Event activationError()

    ''' <summary>
    ''' When True, a valid check only updates the dialog and does not raise activationSucceeded, so
    ''' the form can be shown just for information. It also picks the cancel button text on load.
    ''' </summary>
    Private pShowIfValid As Boolean = False

    Public Property ShowIfValid() As Boolean
        Get
            Return pShowIfValid
        End Get
        Set(value As Boolean)
            pShowIfValid = value
        End Set
    End Property

    ''' <summary>
    ''' Runs the admin test once, which sets _scope and leaves counter at 1, so loading the form
    ''' never triggers elevation.
    ''' </summary>
    Private Sub Activation_Load(sender As Object, e As EventArgs) Handles Me.Load
        loadProxySettings()
        btnTestAdmin_Click(btnTestAdmin, EventArgs.Empty)
        If ShowIfValid Then
            cmdCancel.Text = My.Resources.Resources.btnCancel
        Else
            cmdCancel.Text = My.Resources.Resources.activationBtnCancelText
        End If
    End Sub
    ''' <summary>
    ''' Load the stored proxy settings.
    ''' </summary>
    Private Sub loadProxySettings()
        ' Fills the backing fields, not the properties, so loading does not write the values back.
        ' A stored password that fails to decrypt becomes empty, and an empty stored password
        ' leaves _ProxyPassword untouched.
        If Not IsNothing(MainWindowModule.AssessmentTool) AndAlso Not IsNothing(MainWindowModule.AssessmentTool.UserSettings) Then
            Dim proxySettings As ProxyFormUserSettings = MainWindowModule.AssessmentTool.UserSettings.ProxyFormUserSettings
            _ProxyAddress = proxySettings.Address
            _ProxyPort = proxySettings.Port
            _ProxyUserName = proxySettings.UserName
            If Not String.IsNullOrEmpty(proxySettings.Password) Then
                Try
                    _ProxyPassword = QCrypt.DecryptTripleDES(proxySettings.Password)
                Catch ex As Exception
                    _ProxyPassword = ""
                End Try
            End If
            _ProxyDomain = proxySettings.Domain
        End If
    End Sub

    ''' <summary>
    ''' Opens the proxy key writable under HKEY_CURRENT_USER, creating it when absent. Any failure
    ''' is only logged at debug level, so the in-memory values still change even when the registry
    ''' write fails.
    ''' </summary>
    Private Sub saveProxySetting(ByVal key As String, ByVal value As String)
        Try
            Dim rkey As Microsoft.Win32.RegistryKey
            Dim regKeyPath As String
            regKeyPath = RegistryName.PathProxyForm
            rkey = Registry.CurrentUser.OpenSubKey(regKeyPath, True)
            If rkey Is Nothing Then
                rkey = Registry.CurrentUser.CreateSubKey(regKeyPath)
            End If
            rkey.SetValue(key, value)
            rkey.Close()
        Catch ex As Exception
            Logger.log(Me).Debug("Could not save proxysetting")
        End Try
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Lower-cases the value on the way in, so callers may pass any casing.
    ''' </summary>
    Public WriteOnly Property ActivationLevel() As String
        Set(ByVal value As String)
            _Flag = value.ToLower
        End Set
    End Property
    ''' <summary>
    ''' Returns the array itself. It is Nothing until a check or confirmation fills it.
    ''' </summary>
    Public ReadOnly Property Rights() As String()
        Get
            Return _Rights
        End Get
    End Property
    Public WriteOnly Property Toolname() As String
        Set(ByVal Value As String)
            _Tool = Value
        End Set
    End Property
    Public WriteOnly Property Version() As String
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property
#End Region

#Region "UserSettings-Name-Property"
    ''' <summary>
    ''' Get Company name to display:
    ''' </summary>
    Public ReadOnly Property CompanyNameToDisplay() As String
        Get
            Return _companyName
        End Get
    End Property

    ''' <summary>
    ''' Get user name to display:
    ''' </summary>
    Public ReadOnly Property UserNameToDisplay() As String
        Get
            Return _userName
        End Get
    End Property

    ''' <summary>
    ''' Get Activation scope to display:
    ''' </summary>
    Private _ActivationScope As ActivationScope = ActivationScope.None
    ''' <summary>
    ''' Set by activateTool to the scope being activated and by checkActivation(scope) when that
    ''' scope is valid.
    ''' </summary>
    Public ReadOnly Property ActivationScopeToDisplay() As ActivationScope
        Get
            Return _ActivationScope
        End Get
    End Property

    ''' <summary>
    ''' Get the Activation Time to Display:
    ''' </summary>
    Private _ActivationTime As String = ""
    Public ReadOnly Property ActivationTimeToDisplay() As String
        Get
            Return _ActivationTime
        End Get
    End Property
#End Region

    ''' <summary>
    ''' After a successful check or confirmation both flags are True and OK only re-raises success
    ''' with the current rights. After onError _checked is True and _activated is False, so OK
    ''' retries activation; on a fresh form _checked is False and OK also activates.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Perform activation
        If _checked Then
            If _activated Then
                Dim ae As ActivationEventArgs
                ae = New ActivationEventArgs(_Rights)
                RaiseEvent activationSucceeded(ae)
            Else
                activateTool()
            End If
        Else
            activateTool()
        End If
    End Sub

    ''' <summary>
    ''' Any scope other than CurrentUser, including None, maps to HKEY_LOCAL_MACHINE.
    ''' </summary>
    Private Function getRegistryBase(ByVal scope As ActivationScope) As RegistryKey
        If scope = ActivationScope.CurrentUser Then
            Return Registry.CurrentUser
        Else
            Return Registry.LocalMachine
        End If
    End Function
    ''' <summary>
    ''' CurrentUser uses the per-user local application-data folder; every other scope uses the
    ''' all-users folder. The registry and the file therefore always share the same scope.
    ''' </summary>
    Private Function getSettingsPath(ByVal scope As ActivationScope) As String
        If scope = ActivationScope.CurrentUser Then
            Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Else
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        End If
    End Function

    ''' <summary>
    ''' Activation uses _scope, which the admin test sets. It sends encrypted client data to
    ''' ActivateV3 and, if the proxy asks for credentials, retries through ProxyForm. It checks the
    ''' returned client ID and status. On "Valid activation." it writes the registry (required) and
    ''' the file (optional), then calls doConfirm. Every failure path ends in onError, which starts
    ''' the retry countdown.
    ''' </summary>
    Private Sub activateTool()
        Dim lStatus As ServerActivationInfo
        Dim lAuth As AuthHeader
        Dim lClientData As ClientActivationInfo

        Dim act_scope As ActivationScope = _scope
        _ActivationScope = act_scope

        ' The label is repainted before the blocking web call, so the user sees the validating
        ' text while the UI thread waits.
        lblStatus.ForeColor = Color.Black
        lblStatus.Text = My.Resources.Resources.activationFormValidatingData
        lblStatus.Refresh()
        addLog("Starting activation at server.", act_scope)
        _clientDate = Now()

        ' Uses a proxy entered earlier in this form instance, otherwise the system default proxy.
        Dim lActivationService As QuestActivationService = New QuestActivationService
        If Not IsNothing(_newProxy) Then
            lActivationService.Proxy = _newProxy
        Else
            lActivationService.Proxy = System.Net.WebRequest.DefaultWebProxy()
        End If

        lAuth = New AuthHeader
        ' The generated ID, encrypted with the single-argument overload, goes in the header. The
        ' same plain ID is the key for each payload field below.
        Dim generatedClientID As String = QCrypt.generateClientID(_clientDate)
        lAuth.ClientID = QCrypt.EncryptTripleDES(generatedClientID)
        lActivationService.AuthHeaderValue = lAuth
        lStatus = New ServerActivationInfo
        lClientData = New ClientActivationInfo

        ' The machine name is trimmed and upper-cased, the same form checkRegistry later compares
        ' with the stored RepairValue.
        lClientData.ComputerName = QCrypt.EncryptTripleDES(Environment.MachineName.Trim.ToUpper, generatedClientID)
        lClientData.ToolName = QCrypt.EncryptTripleDES(_Tool, generatedClientID)
        lClientData.Version = QCrypt.EncryptTripleDES(_Version, generatedClientID)
        lClientData.CompanyName = QCrypt.EncryptTripleDES(txtCompany.Text.Trim, generatedClientID)
        lClientData.ActivationKey = QCrypt.EncryptTripleDES(txtKey.Text.Trim, generatedClientID)
        ' An empty error message is still sent, encrypted, so the field is never plain text.
        lClientData.ErrorMessage = QCrypt.EncryptTripleDES("", generatedClientID)

        Try
            lStatus = lActivationService.ActivateV3(lClientData)
        Catch ex As Exception
            Dim msg As String = ex.Message
            ' Proxy or authentication failures are recognised only by these status codes appearing
            ' in the exception message. The loop shows ProxyForm until a retry succeeds or the
            ' dialog ends with anything but OK; any other exception is logged and reported at
            ' once.
            If msg.IndexOf("HTTP status 407") > -1 Or msg.IndexOf("HTTP status 401") > -1 Then
                Do
                    ' The dialog is pre-filled only once a proxy has been built in this form
                    ' instance; otherwise it shows whatever the default ProxyForm instance holds.
                    If Not IsNothing(_newProxy) Then
                        ProxyForm.txtProxyAddress.Text = ProxyAddress
                        ProxyForm.txtPort.Text = ProxyPort
                        ProxyForm.txtUserName.Text = ProxyUserName
                        ProxyForm.txtDomain.Text = ProxyDomain
                        ProxyForm.txtPassword.Text = ProxyPassword
                    End If
                    Select Case ProxyForm.ShowDialog()
                        Case Windows.Forms.DialogResult.Abort, DialogResult.Cancel
                            addLog(msg, act_scope)
                            onError(msg)
                            Exit Sub
                        ' OK stores each trimmed value through the property setters, so the
                        ' settings persist even if the retry then fails. For example, address
                        ' "host" and port "8080" become "host:8080" for the WebProxy.
                        Case Windows.Forms.DialogResult.OK
                            'continue with the activation
                            Try
                                Dim strProxyAddress, strPort, strUserName, strPassword, strDomain As String
                                strProxyAddress = ProxyForm.txtProxyAddress.Text
                                strProxyAddress = strProxyAddress.Trim()
                                ProxyAddress = strProxyAddress
                                strPort = ProxyForm.txtPort.Text
                                strPort.Trim()
                                ProxyPort = strPort
                                strProxyAddress = strProxyAddress & ":" & strPort

                                ' The second argument makes the proxy bypass local addresses.
                                _newProxy = New WebProxy(strProxyAddress, True)

                                strUserName = ProxyForm.txtUserName.Text
                                strUserName = strUserName.Trim
                                ProxyUserName = strUserName
                                strPassword = ProxyForm.txtPassword.Text
                                strPassword = strPassword.Trim
                                ProxyPassword = strPassword
                                strDomain = ProxyForm.txtDomain.Text
                                strDomain = strDomain.Trim()
                                ProxyDomain = strDomain
                                Dim netCred As Net.NetworkCredential
                                ' With a domain the three-argument NetworkCredential is used;
                                ' without one, only user name and password.
                                If String.IsNullOrEmpty(strDomain) Then
                                    netCred = New Net.NetworkCredential(strUserName, strPassword)
                                Else
                                    netCred = New Net.NetworkCredential(strUserName, strPassword, strDomain)
                                End If

                                _newProxy.Credentials = netCred

                                ProxyForm.Close()
                                Refresh()
                                lActivationService.Proxy = _newProxy

                                ' Only a successful retry leaves the loop. A failing one goes to
                                ' the inner Catch and repeats the dialog.
                                lStatus = lActivationService.ActivateV3(lClientData)
                                Exit Do
                            Catch ex1 As Exception

                            End Try
                        ' Any dialog result other than OK, Cancel or Abort ends the activation the
                        ' same way as cancelling.
                        Case Else
                            addLog(msg, act_scope)
                            onError(msg)
                            Exit Sub
                    End Select
                Loop
            Else
                addLog(msg, act_scope)
                onError(msg)
                Exit Sub
            End If
        End Try


        ' A Nothing reply is treated as invalid server data. The log gets the label text, which at
        ' this point is still the validating message.
        If lStatus Is Nothing Then
            addLog(lblStatus.Text, act_scope)
            onError(My.Resources.Resources.activationFormInvalidDataFromServer)

        Else
            ' The reply's client ID is decrypted with the generated ID and, if
            ' QCrypt.validateClientID accepts it, becomes the key for every further field and is
            ' re-encrypted into the header for the following calls.
            Dim strClientID As String = QCrypt.DecryptTripleDES(lStatus.ClientID, generatedClientID)

            If QCrypt.validateClientID(strClientID) Then

                lActivationService.AuthHeaderValue.ClientID = QCrypt.EncryptTripleDES(strClientID)

                ' Success requires an exact match with this status text. Any other status falls to
                ' the error mapping below.
                If QCrypt.DecryptTripleDES(lStatus.Status, strClientID) = "Valid activation." Then
                    ' Built from the tool name, the typed company and key, and the user name and
                    ' features the server returned; the confirmation date starts empty.
                    Dim objAD As New ActivationData(_Tool, txtCompany.Text.Trim, QCrypt.DecryptTripleDES(lStatus.UserName, strClientID), txtKey.Text.Trim, QCrypt.DecryptTripleDES(lStatus.Features, strClientID), "", False)

                    Dim sg As String
                    ' The registry write must succeed. A file write failure is only logged,
                    ' because checkRegistry reads the registry first and needs the file only when
                    ' the key is missing.
                    sg = writeRegistry(objAD, act_scope)
                    If sg = "OK" Then
                        Dim srf As String
                        srf = writeRegfile(objAD, act_scope)
                        If srf <> "OK" Then ' still process activation without regfile (since used with registry only)
                            addLog(srf, act_scope)
                        End If
                        doConfirm(act_scope)
                    Else
                        addLog(sg, act_scope)
                        onError(sg)
                        ' When the registry cannot be written, the service is still told through
                        ' ConfirmV3 with the error text. Any exception from that call is ignored,
                        ' since the error is already shown.
                        Try 'call the confirm with error message after no registry written
                            lClientData.ErrorMessage = QCrypt.EncryptTripleDES(sg)
                            lActivationService.ConfirmV3(lClientData)
                        Catch ex As Exception

                        End Try

                    End If
                Else
                    Dim sReturn As String
                    ' Only the first seven characters of the decrypted status choose the message.
                    ' For example, a status starting "Expired" gives "expired" after lower-casing.
                    sReturn = QCrypt.DecryptTripleDES(lStatus.Status, strClientID).Substring(0, 7)

                    ' Unknown prefixes show an empty red message. The full server status is logged
                    ' just below in every case.
                    Select Case sReturn.ToLower
                        Case "not aut"
                            onError(My.Resources.Resources.activationFormNotAuthorized)
                        Case "invalid"
                            onError(My.Resources.Resources.activationFormInvalid)
                        Case "expired"
                            onError(My.Resources.Resources.activationFormExpired)
                        Case "exhaust"
                            onError(My.Resources.Resources.activationFormExhaust)
                        Case "to late"
                            onError(My.Resources.Resources.activationFormToLate)
                        Case "version"
                            onError(String.Format(My.Resources.Resources.activationFormVersion, Environment.NewLine))
                        Case "sql-ser"
                            onError(String.Format(My.Resources.Resources.activationFormSQLError, Environment.NewLine))
                        Case Else
                            onError("")
                    End Select

                    addLog("Server: " & QCrypt.DecryptTripleDES(lStatus.Status, strClientID), act_scope)
                End If
            Else
                addLog("Activation failed - invalid data received from server.", act_scope)
                onError(My.Resources.Resources.activationFormInvalidDataFromServer)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Confirmation first marks the stored record as confirmed through confirmRegistry, then asks
    ''' ConfirmV3. On any failure, including a cancelled proxy dialog, unconfirmRegistry undoes the
    ''' mark, so the next checkActivation sees an unconfirmed record and calls doConfirm again. On
    ''' success it loads rights, user and company from the registry and sets both flags.
    ''' </summary>
    Private Sub doConfirm(ByVal scope As ActivationScope)
        Dim lAuth As AuthHeader
        Dim lClientData As ClientActivationInfo

        Dim rkey As RegistryKey
        ' Opened read-only, and used after confirmation to read the stored company, key, features
        ' and user name.
        rkey = getRegistryBase(scope).OpenSubKey("Software\HM&S\" + _Tool + "v03", False)
        If rkey Is Nothing Then
            addLog("No registration info while confirming.", scope)
            onError(My.Resources.Resources.activationFormMissingRegistryInformation)
            Exit Sub
        End If

        'check registry-entries
        If Not confirmRegistry(scope) Then
            ' confirmRegistry returns False when the key is missing or cannot be rewritten. In
            ' either case the server is not contacted.
            onError(My.Resources.Resources.activationFormMissingRegistryInformation)
            Exit Sub
        End If
        ' A fresh timestamp and client ID are made for this call, independent of the ones used by
        ' activateTool.
        _clientDate = Now()

        Dim lActivationService As QuestActivationService = New QuestActivationService
        If Not IsNothing(_newProxy) Then
            lActivationService.Proxy = _newProxy
        Else
            lActivationService.Proxy = System.Net.WebRequest.DefaultWebProxy()
        End If

        lAuth = New AuthHeader
        Dim generatedClientID As String = QCrypt.generateClientID(_clientDate)
        lAuth.ClientID = QCrypt.EncryptTripleDES(generatedClientID)
        lActivationService.AuthHeaderValue = lAuth
        lClientData = New ClientActivationInfo

        lClientData.ComputerName = QCrypt.EncryptTripleDES(Environment.MachineName.Trim.ToUpper, generatedClientID)
        lClientData.ToolName = QCrypt.EncryptTripleDES(_Tool, generatedClientID)
        lClientData.Version = QCrypt.EncryptTripleDES(_Version, generatedClientID)

        ' Company and key come from the registry, not the text boxes. They are decrypted with the
        ' default key and re-encrypted with this request's client ID, so confirmation also works
        ' when checkActivation starts it with empty inputs.
        lClientData.CompanyName = QCrypt.EncryptTripleDES(QCrypt.DecryptTripleDES(CStr(rkey.GetValue("Companyname"))), generatedClientID)
        lClientData.ActivationKey = QCrypt.EncryptTripleDES(QCrypt.DecryptTripleDES(CStr(rkey.GetValue("ActivationKey"))), generatedClientID)

        lClientData.ErrorMessage = QCrypt.EncryptTripleDES("", generatedClientID)

        Dim Result As String = ""
        Try
            ' ConfirmV3 returns plain text, compared below without decryption.
            Result = lActivationService.ConfirmV3(lClientData)
        Catch ex As Exception
            Dim msg As String = ex.Message
            ' Same proxy retry loop as in activateTool. Here every way out without a successful
            ' call also resets the confirmation mark.
            If msg.IndexOf("HTTP status 407") > -1 Or msg.IndexOf("HTTP status 401") > -1 Then
                Do
                    If Not IsNothing(_newProxy) Then
                        ProxyForm.txtProxyAddress.Text = ProxyAddress
                        ProxyForm.txtPort.Text = ProxyPort
                        ProxyForm.txtUserName.Text = ProxyUserName
                        ProxyForm.txtDomain.Text = ProxyDomain
                        ProxyForm.txtPassword.Text = ProxyPassword
                    End If
                    Select Case ProxyForm.ShowDialog()
                        Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
                            addLog(msg, scope)
                            onError(msg)
                            unconfirmRegistry(scope)

                            Exit Sub
                        Case Windows.Forms.DialogResult.OK
                            'continue with the confirmation
                            Try
                                Dim strProxyAddress, strPort, strUserName, strPassword, strDomain As String
                                strProxyAddress = ProxyForm.txtProxyAddress.Text
                                strProxyAddress = strProxyAddress.Trim()
                                ProxyAddress = strProxyAddress
                                strPort = ProxyForm.txtPort.Text
                                strPort.Trim()
                                ProxyPort = strPort
                                strProxyAddress = strProxyAddress & ":" & strPort

                                _newProxy = New WebProxy(strProxyAddress, True)

                                strUserName = ProxyForm.txtUserName.Text
                                strUserName = strUserName.Trim
                                ProxyUserName = strUserName
                                strPassword = ProxyForm.txtPassword.Text
                                strPassword = strPassword.Trim
                                ProxyPassword = strPassword
                                strDomain = ProxyForm.txtDomain.Text
                                strDomain = strDomain.Trim()
                                ProxyDomain = strDomain
                                Dim netCred As Net.NetworkCredential
                                If String.IsNullOrEmpty(strDomain) Then
                                    netCred = New Net.NetworkCredential(strUserName, strPassword)
                                Else
                                    netCred = New Net.NetworkCredential(strUserName, strPassword, strDomain)
                                End If

                                _newProxy.Credentials = netCred

                                ProxyForm.Close()
                                Refresh()
                                lActivationService.Proxy = _newProxy

                                Result = lActivationService.ConfirmV3(lClientData)
                                Exit Do

                            Catch ex1 As Exception

                            End Try
                        Case Else
                            addLog(msg, scope)
                            onError(msg)
                            unconfirmRegistry(scope)
                            Exit Sub
                    End Select
                Loop
            Else
                addLog(msg, scope)
                onError(msg)
                unconfirmRegistry(scope)
                Exit Sub
            End If
        End Try

        ' Anything but this exact text resets the confirmation and maps the first seven
        ' lower-cased characters to a message. Unknown replies get the generic unable-to-confirm
        ' text.
        If Result <> "Activation succeeded." Then
            unconfirmRegistry(scope)
            Select Case Result.Substring(0, 7).ToLower
                Case "not aut"
                    onError(My.Resources.Resources.activationFormNotAuthorized)
                Case "invalid"
                    onError(My.Resources.Resources.activationFormInvalid)
                Case "expired"
                    onError(My.Resources.Resources.activationFormExpired)
                Case "exhaust"
                    onError(My.Resources.Resources.activationFormExhaust)
                Case "to late"
                    onError(My.Resources.Resources.activationFormToLate)
                Case "version"
                    onError(My.Resources.Resources.activationFormVersion)
                Case "sql-ser"
                    onError(My.Resources.Resources.activationFormSQLError)
                Case Else
                    onError(My.Resources.Resources.activationFormUnableToConfirm)
            End Select
            addLog("Server: " & Result, scope)
        Else
            lblStatus.ForeColor = Color.Green
            lblStatus.Text = My.Resources.Resources.activationFormActivationSuccess

            addLog(lblStatus.Text, scope)
            ' Features are split on ';' by getFArray. These values are decrypted with the
            ' single-argument default key, the same way they were written by writeRegistry.
            _Rights = getFArray(QCrypt.DecryptTripleDES(CStr(rkey.GetValue("Features"))))
            _userName = QCrypt.DecryptTripleDES(CStr(rkey.GetValue("UserName")))
            _companyName = QCrypt.DecryptTripleDES(CStr(rkey.GetValue("CompanyName")))

            lblStatus.Text = My.Resources.Resources.activationFormActivationSuccess & Environment.NewLine & My.Resources.Resources.activationRegisteredUser & " " & _userName
            ' Both flags True make the next OK click raise activationSucceeded. The inputs stay
            ' visible but disabled, and cancel is hidden.
            _checked = True
            _activated = True
            cmdCancel.Visible = False
            updateInput(True, False)
            cmdOK.Visible = True
            cmdOK.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The two flags are separate, so fields can stay visible but locked, as onError and successful
    ''' confirmation leave them.
    ''' </summary>
    Private Sub updateInput(ByVal visible As Boolean, ByVal enabled As Boolean)
        lblCompanyName.Visible = visible
        lblActivationKey.Visible = visible
        txtCompany.Visible = visible
        txtKey.Visible = visible

        lblCompanyName.Enabled = enabled
        lblActivationKey.Enabled = enabled
        txtCompany.Enabled = enabled
        txtKey.Enabled = enabled
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        RaiseEvent activationFailed()
    End Sub

    ''' <summary>
    ''' Tries the current user's record first and the machine record only if that fails. Each
    ''' attempt resets the flags and the label, so after a failed user check the dialog shows the
    ''' machine-scope result.
    ''' </summary>
    Public Function checkActivation() As Boolean
        ' user scope
        Dim result As Boolean = checkActivation(ActivationScope.CurrentUser)
        ' if failed try machine scope
        If Not result Then
            result = checkActivation(ActivationScope.LocalMachine)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Maps the text from checkRegistry to label colour, log entry and flags, and returns True only
    ''' for "valid". The "not confirmed" branch hands over to doConfirm and returns False whatever
    ''' the confirmation's outcome; doConfirm shows its own result. All other branches end with the
    ''' inputs visible and enabled.
    ''' </summary>
    Private Function checkActivation(ByVal scope As ActivationScope) As Boolean
        Dim ae As ActivationEventArgs
        Dim valid As Boolean = False

        _activated = False
        _checked = False

        lblStatus.ForeColor = Color.Black
        lblStatus.Text = My.Resources.Resources.activationFormCheckActivation
        Dim result As String = checkRegistry(scope)

        If result = "valid" Then
            lblStatus.ForeColor = Color.Green
            lblStatus.Text = My.Resources.Resources.activationFormLicenseValid & Environment.NewLine
            If scope = ActivationScope.CurrentUser Then
                lblStatus.Text &= My.Resources.Resources.activationFormLicensedForCurrentUser & " (UserName: " & _userName & ")"
            Else
                lblStatus.Text &= My.Resources.Resources.activationFormLicensedForAllUsers & ". (UserName: " & _userName & ")"
            End If
            _ActivationScope = scope
            _activated = True
            ae = New ActivationEventArgs(_Rights)
            valid = True
            ' With ShowIfValid set, the caller reads the result from the return value instead of
            ' the event.
            If Not ShowIfValid Then
                RaiseEvent activationSucceeded(ae)
            End If
        ElseIf result = "expired" Then
            lblStatus.ForeColor = Color.Red
            lblStatus.Text = My.Resources.Resources.activationFormLicenseExpired
            addLog(lblStatus.Text, scope)
        ElseIf result = "none" Then
            lblStatus.ForeColor = Color.Black
            lblStatus.Text = ""
        ElseIf result Like "invalid:*" Then
            lblStatus.ForeColor = Color.Red
            lblStatus.Text = My.Resources.Resources.activationFormLicenseInvalid
            ' Strips the eight-character "invalid:" prefix before logging. For example,
            ' "invalid:Missing registration parameters." logs "Missing registration parameters.".
            addLog(result.Substring(8, result.Length - 8), scope)
        ElseIf result = "not confirmed" Then
            doConfirm(scope)
            Return valid
        Else
            lblStatus.ForeColor = Color.Black
            lblStatus.Text = ""
            addLog(result, scope)
        End If
        ' Reached for every result except "not confirmed", so after any check the user can edit
        ' company and key.
        updateInput(True, True)
        cmdCancel.Visible = True
        cmdOK.Visible = True
        Return valid
    End Function

    ''' <summary>
    ''' Check activation existence in registry, falling back to the registration file.
    ''' </summary>
    ''' <param name="scope">scope</param>
    ''' <returns>valid => "valid"
    ''' expired => "expired"
    ''' none => "none"
    ''' invalid => "invalid:&lt;message&gt;"
    ''' noconfirm => "not confirmed"</returns>
    Private Function checkRegistry(ByVal scope As ActivationScope) As String
        Dim rkey As RegistryKey
        ' The key name is _Tool followed by "v03" under the scope's registry root. When it is
        ' absent, the file is tried instead.
        rkey = getRegistryBase(scope).OpenSubKey("Software\HM&S\" + _Tool + "v03", False)

        If rkey Is Nothing Then
            'check registration file
            Dim rfstatus As String
            ' A good file restores the registry from _oAD, after the expiry check, so an expired
            ' file never recreates the key.
            rfstatus = checkRegfile(scope)
            If rfstatus = "OK" Then
                _userName = _oAD.Username
                _companyName = _oAD.Companyname
                If _oAD.checkDate() = False Then
                    Return "expired"
                End If
                Dim wrstatus As String
                wrstatus = writeRegistry(_oAD, scope)
                If wrstatus <> "OK" Then
                    Return "invalid:" & wrstatus
                End If
                Return "valid"
            ElseIf rfstatus = "Not confirmed" Then
                Dim wrstatus As String
                wrstatus = writeRegistry(_oAD, scope)
                If wrstatus <> "OK" Then
                    Return "invalid:" & wrstatus
                End If
                Return "not confirmed"
            ElseIf rfstatus = "Missing regfile" Then
                Return "none"
            Else
                ' Any other text becomes an invalid result. This includes "Missing directory."
                ' when the per-tool folder does not exist and exception messages from
                ' deserialization.
                Return "invalid:" & rfstatus
            End If
        Else
            Dim lLocalData As ActivationData
            Dim cVersionCheck As Integer
            Dim sFeatures() As String
            Dim cAVC, cRFC As String

            Try

                Dim local_name As String
                local_name = Environment.MachineName.Trim.ToUpper

                Dim pc_name As String
                ' RepairValue holds the encrypted machine name. A key copied from another computer
                ' fails this first comparison.
                pc_name = QCrypt.DecryptTripleDES(CType(rkey.GetValue("RepairValue"), String))

                If local_name <> pc_name Then
                    Return "invalid:Manipulated registry at passpoint 1."
                End If

                ' The object is built from the raw encrypted registry values, with True as the
                ' last argument. It derives AVC and RFC from them, and a stored ActivationValue or
                ' ActivationDate that differs from the derived value is reported as manipulation.
                lLocalData = New ActivationData(QCrypt.EncryptTripleDES(_Tool), CStr(rkey.GetValue("CompanyName")), CStr(rkey.GetValue("UserName")), CStr(rkey.GetValue("ActivationKey")), CStr(rkey.GetValue("Features")), CStr(rkey.GetValue("ConfirmationDate")), True)
                cAVC = CStr(rkey.GetValue("ActivationValue"))
                cRFC = CStr(rkey.GetValue("ActivationDate"))
                rkey.Close()

                ' CStr of a missing registry value yields Nothing, so a partly written key fails
                ' here before the comparisons.
                If cAVC Is Nothing OrElse cRFC Is Nothing Then
                    Return "invalid:Missing registration parameters."
                End If

                If cAVC <> lLocalData.AVC Then
                    Return "invalid:Manipulated registry at passpoint 3."
                End If
                If cRFC <> lLocalData.RFC Then
                    Return "invalid:Manipulated registry at passpoint 4."
                End If

                ' User, company and rights are taken before the date and confirmation checks, so
                ' an expired or unconfirmed record still reports them.
                _oAD = lLocalData

                _userName = _oAD.Username
                _companyName = _oAD.Companyname
                sFeatures = lLocalData.Features.Split(New Char() {";"c})
                _Rights = sFeatures

                ' Expiry is checked before the confirmation value, so an expired, unconfirmed
                ' record reports "expired".
                If lLocalData.checkDate = False Then
                    Return "expired"
                End If

                ' A negative value means tampering, zero means not yet confirmed, and any positive
                ' value falls through to "valid".
                cVersionCheck = lLocalData.checkConfirmationValue()
                Select Case cVersionCheck
                    Case Is < 0
                        Return "invalid:Manipulated registry at passpoint 2."
                    Case 0
                        Return "not confirmed"
                    Case Is > 0
                End Select
            Catch ex As Exception
                ' Any exception, such as a value that cannot be decrypted, becomes "invalid:" plus
                ' the exception message.
                Return "invalid:" & ex.Message
            End Try
            Return "valid"
        End If
    End Function
    ''' <summary>
    ''' Return values are "OK", "not confirmed", "Missing regfile", "Missing directory.", a
    ''' passpoint message or an exception message. _oAD and _Rights change only when every check
    ''' passes.
    ''' </summary>
    Private Function checkRegfile(ByVal scope As ActivationScope) As String
        ' For example, _Tool "X" in CurrentUser scope gives "<LocalAppData>\TORRELIO\X". The
        ' registry key for it is "Software\HM&S\Xv03".
        Dim basepath As String = getSettingsPath(scope) & "\TORRELIO\" & _Tool
        Dim regfile As String = ""
        Dim currentPC As String
        currentPC = Environment.MachineName

        If Not Directory.Exists(basepath) Then
            Return "Missing directory."
        End If
        regfile = basepath & "\" & activationFile
        Try
            If File.Exists(regfile) Then ' there's an activation file (.bin)
                Dim oAD As ActivationData
                Dim cVersionCheck As Integer
                Dim sFeatures() As String

                ' The confirmation value is checked first. Then values, computer name, activation
                ' value and features are checked in order, and the first failure returns its
                ' message; checkRegistry adds the "invalid:" prefix.
                oAD = ActivationData.Deserialize(regfile)
                cVersionCheck = oAD.checkConfirmationValue()
                Select Case cVersionCheck
                    Case Is < 0
                        Return "invalid:Invalid regfile at passpoint 1."
                    Case 0
                        Return "not confirmed"
                    Case Is > 0
                End Select
                If oAD.checkValues = False Then
                    Return "Invalid regfile at passpoint 2."
                End If
                If oAD.checkComputerName = False Then
                    Return "Invalid regfile at passpoint 3."
                End If
                If oAD.checkActivationValue = False Then
                    Return "Invalid regfile at passpoint 4."
                End If
                If oAD.checkFeatures = False Then
                    Return "Invalid regfile at passpoint 5."
                End If
                _oAD = oAD
                sFeatures = oAD.Features.Split(New Char() {";"c})
                _Rights = sFeatures
            Else
                Return "Missing regfile"
            End If
        Catch ex As Exception
            ' can also happen during deserialization because type is not recognized
            Return ex.Message
        End Try
        Return "OK"
    End Function
    ''' <summary>
    ''' Writes activation data to registry.
    ''' </summary>
    ''' <param name="objAD"></param>
    ''' <returns>OK or error message.</returns>
    Private Function writeRegistry(ByVal objAD As ActivationData, ByVal scope As ActivationScope) As String
        ' CreateSubKey opens an existing key or creates it, and all eight values are overwritten
        ' from the encrypted properties of objAD. The exception text is returned instead of "OK",
        ' and callers log it or prefix it with "invalid:".
        Dim oRkey As RegistryKey = Nothing
        Dim localName As String = Environment.MachineName

        Try
            oRkey = getRegistryBase(scope).CreateSubKey("Software\HM&S\" + _Tool + "v03")
            oRkey.SetValue("RepairValue", objAD.PcNC)
            oRkey.SetValue("CompanyName", objAD.CNC)
            oRkey.SetValue("UserName", objAD.UNC)
            oRkey.SetValue("ActivationKey", objAD.AKC)
            oRkey.SetValue("ActivationValue", objAD.AVC)
            oRkey.SetValue("Features", objAD.FC)
            oRkey.SetValue("ActivationDate", objAD.RFC)
            oRkey.SetValue("ConfirmationDate", objAD.CVC)
        Catch ex As Exception
            If Not oRkey Is Nothing Then oRkey.Close()
            Return ex.Message
        End Try
        Return "OK"
    End Function

    ''' <summary>
    ''' Writes activation data to registration installation file.
    ''' </summary>
    ''' <param name="objAD"></param>
    ''' <returns>OK or error message.</returns>
    Private Function writeRegfile(ByVal objAD As ActivationData, ByVal scope As ActivationScope) As String
        ' The folder is created outside the Try, so a failure there propagates to the caller
        ' instead of being returned as a message.
        Dim basepath As String = getSettingsPath(scope) & "\TORRELIO\" & _Tool
        Dim regfile As String = ""
        Dim localName As String
        localName = Environment.MachineName
        If Not Directory.Exists(basepath) Then
            Directory.CreateDirectory(basepath)
        End If
        regfile = basepath & "\" & activationFile
        Try
            ' Attributes are reset before writing so a hidden or read-only file from an earlier
            ' write can be overwritten. The last call leaves the file with only the Hidden
            ' attribute.
            If File.Exists(regfile) Then
                File.SetAttributes(regfile, FileAttributes.Normal)
            End If
            objAD.Serialize(regfile)
            File.SetAttributes(regfile, FileAttributes.Normal)
            File.SetAttributes(regfile, FileAttributes.Hidden)
        Catch ex As Exception
            Return ex.Message
        End Try
        Return "OK"
    End Function

    ''' <summary>
    ''' Rebuilds the record from the registry, sets its confirmation value and rewrites both stores.
    ''' Success depends only on the registry write; a failed file write just changes the log text.
    ''' </summary>
    Private Function confirmRegistry(ByVal scope As ActivationScope) As Boolean
        Dim rkey As RegistryKey
        Dim aData As ActivationData
        rkey = getRegistryBase(scope).OpenSubKey("Software\HM&S\" + _Tool + "v03", False)

        If rkey Is Nothing Then
            Return False
        End If
        aData = New ActivationData(QCrypt.EncryptTripleDES(_Tool), CStr(rkey.GetValue("CompanyName")), CStr(rkey.GetValue("UserName")), CStr(rkey.GetValue("ActivationKey")), CStr(rkey.GetValue("Features")), CStr(rkey.GetValue("ConfirmationDate")), True)
        aData.setConfirmationValue()
        If writeRegistry(aData, scope) = "OK" Then
            If writeRegfile(aData, scope) = "OK" Then
                addLog("Registry and regfile confirmed.", scope)
            Else
                addLog("Registry confirmed.", scope)
            End If
            Return True
        Else
            addLog("Nothing confirmed.", scope)
            Return False
        End If
    End Function
    ''' <summary>
    ''' The mirror of confirmRegistry: it resets the confirmation value and rewrites both stores.
    ''' Only the registry write decides the result.
    ''' </summary>
    Private Function unconfirmRegistry(ByVal scope As ActivationScope) As Boolean
        Dim rkey As RegistryKey
        Dim aData As ActivationData

        rkey = getRegistryBase(scope).OpenSubKey("Software\HM&S\" + _Tool + "v03", False)

        If rkey Is Nothing Then
            Return False
        End If
        aData = New ActivationData(QCrypt.EncryptTripleDES(_Tool), CStr(rkey.GetValue("CompanyName")), CStr(rkey.GetValue("UserName")), CStr(rkey.GetValue("ActivationKey")), CStr(rkey.GetValue("Features")), CStr(rkey.GetValue("ConfirmationDate")), True)
        aData.resetConfirmationValue()
        If writeRegistry(aData, scope) = "OK" Then
            If writeRegfile(aData, scope) = "OK" Then
                addLog("Registry and regfile set to default.", scope)
            Else
                addLog("Registry set to default.", scope)
            End If
            Return True
        Else
            addLog("Nothing set to default.", scope)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shows the message in red, marks the attempt as checked but not activated, and locks the
    ''' inputs and OK. A countdown timer starts only if none is running, so errors in quick
    ''' succession do not restart it.
    ''' </summary>
    Private Sub onError(ByVal strMsg As String)
        lblStatus.ForeColor = Color.Red
        lblStatus.Text = strMsg
        _checked = True
        _activated = False
        updateInput(True, False)
        cmdCancel.Visible = True
        cmdOK.Enabled = False

        If IsNothing(_timerRetry) Then
            ' At 1000 ms per tick the button counts down from 10. The tick that reaches 0 shows
            ' the plain retry text, and the next tick, about 11 seconds after the error, stops the
            ' timer and unlocks the inputs.
            _timerVal = 10
            setOkText()
            _timerRetry = New Timer
            _timerRetry.Interval = 1000
            AddHandler _timerRetry.Tick, AddressOf tickTimerRetry
            _timerRetry.Enabled = True
        End If
    End Sub

    Private _timerRetry As Timer = Nothing
    Private _timerVal As Integer = 10
    ''' <summary>
    ''' The timer is disposed and set to Nothing once the countdown ends, which lets onError start a
    ''' new one after the next failure.
    ''' </summary>
    Private Sub tickTimerRetry(ByVal sender As Object, ByVal e As EventArgs)
        If _timerVal > 0 Then
            _timerVal -= 1
            setOkText()
        Else
            _timerRetry.Enabled = False
            _timerRetry.Dispose()
            _timerRetry = Nothing

            updateInput(True, True)
            cmdOK.Enabled = True
            txtCompany.Focus()
            txtCompany.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Stops a running countdown without unlocking the inputs or OK.
    ''' </summary>
    Public Sub checkTimer()
        If Not IsNothing(_timerRetry) Then
            _timerRetry.Enabled = False
            _timerRetry.Dispose()
            _timerRetry = Nothing
        End If
    End Sub
    Private Sub setOkText()
        If _timerVal > 0 Then
            cmdOK.Text = My.Resources.Resources.activationRetry & " (" & _timerVal.ToString & ")"
        Else
            cmdOK.Text = My.Resources.Resources.activationRetry
        End If
    End Sub

    ''' <summary>
    ''' Splits on ';' only and keeps empty entries. For example, "a;b;;c" gives four elements, one
    ''' of them empty, and an empty string gives a single empty element.
    ''' </summary>
    Private Function getFArray(ByVal strFeatures As String) As String()
        Dim cSplitTokens() As Char
        ReDim cSplitTokens(0)
        cSplitTokens(0) = ";"c

        Dim strToken() As String
        strToken = strFeatures.Split(cSplitTokens)

        Return strToken
    End Function

    Private Sub txtCompany_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCompany.TextChanged
        ' OK is enabled only when both company and key hold non-blank text after trimming.
        If txtCompany.Text.Trim <> "" And txtKey.Text.Trim <> "" Then
            cmdOK.Enabled = True
        Else
            cmdOK.Enabled = False
        End If
    End Sub

    Private Sub txtKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKey.TextChanged
        ' Same rule as the company handler, so typing in either box updates OK.
        If txtCompany.Text.Trim <> "" And txtKey.Text.Trim <> "" Then
            cmdOK.Enabled = True
        Else
            cmdOK.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Writes into the same per-tool folder as the data file. The file is made writable before
    ''' appending and read-only again after each entry. Any failure, such as a missing folder, drops
    ''' the entry silently, so logging never interrupts activation.
    ''' </summary>
    Private Sub addLog(ByVal strText As String, ByVal scope As ActivationScope)
        Dim settings_path As String = getSettingsPath(scope) & "\TORRELIO\" & _Tool
        Dim log As String = settings_path & "\" & logFile

        Dim writer As System.IO.StreamWriter

        Try

            If File.Exists(log) Then
                File.SetAttributes(log, FileAttributes.Normal)
                writer = File.AppendText(log)
            Else
                writer = File.CreateText(log)
            End If

            ' Each entry is prefixed with the current time in "yyyyMMdd (HH:mm:ss)" format and a
            ' colon.
            writer.WriteLine(Format(Now(), "yyyyMMdd (HH:mm:ss)") & ": " & strText)
            writer.Flush()
            writer.Close()
            File.SetAttributes(log, FileAttributes.ReadOnly)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opened from the options link. It uses a new ProxyForm owned by the main window, while the
    ''' retry loops use the default ProxyForm instance. Cancel or Abort keeps the previous proxy. A
    ''' failure while building it sets _newProxy back to Nothing, so later calls use the system
    ''' default proxy; values already assigned through the setters stay persisted.
    ''' </summary>
    Private Sub setNewProxySettings()
        Dim frmProxy As ProxyForm = New ProxyForm
        frmProxy.Owner = My.Forms.MainWindow
        frmProxy.txtProxyAddress.Text = ProxyAddress
        frmProxy.txtPort.Text = ProxyPort
        frmProxy.txtUserName.Text = ProxyUserName
        frmProxy.txtDomain.Text = ProxyDomain
        frmProxy.txtPassword.Text = ProxyPassword
        Select Case frmProxy.ShowDialog()
            Case Windows.Forms.DialogResult.Abort, Windows.Forms.DialogResult.Cancel
                ' keep the old proxy settings
            Case Windows.Forms.DialogResult.OK
                Try
                    Dim strProxyAddress, strPort, strUserName, strPassword, strDomain As String
                    strProxyAddress = frmProxy.txtProxyAddress.Text
                    strProxyAddress = strProxyAddress.Trim()
                    ProxyAddress = strProxyAddress
                    strPort = frmProxy.txtPort.Text
                    strPort.Trim()
                    ProxyPort = strPort
                    strProxyAddress = strProxyAddress & ":" & strPort

                    strUserName = frmProxy.txtUserName.Text
                    strUserName = strUserName.Trim
                    ProxyUserName = strUserName
                    strPassword = frmProxy.txtPassword.Text
                    strPassword = strPassword.Trim
                    ProxyPassword = strPassword
                    strDomain = frmProxy.txtDomain.Text
                    strDomain = strDomain.Trim()
                    ProxyDomain = strDomain

                    _newProxy = New WebProxy(strProxyAddress, True)

                    Dim netCred As Net.NetworkCredential
                    If String.IsNullOrEmpty(strDomain) Then
                        netCred = New Net.NetworkCredential(strUserName, strPassword)
                    Else
                        netCred = New Net.NetworkCredential(strUserName, strPassword, strDomain)
                    End If

                    _newProxy.Credentials = netCred

                Catch ex As Exception
                    _newProxy = Nothing
                End Try
                frmProxy.Close()
                Refresh()

        End Select
    End Sub
    Private Sub lnkOptions_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkOptions.LinkClicked
        setNewProxySettings()
    End Sub

    ''' <summary>
    ''' Each call increments counter. Form load makes the first call, so only a later click by a
    ''' non-admin user reaches doSomethingElevated. The admin result also sets _scope, so
    ''' administrators activate for the machine and others for the current user.
    ''' </summary>
    Private Sub btnTestAdmin_Click(sender As Object, e As EventArgs) Handles btnTestAdmin.Click
        counter += 1
        Dim user As String
        Dim isLocalAdmin As Boolean = False
        Dim windowsPrincipal As System.Security.Principal.WindowsPrincipal
        Try
            ' If the Windows identity cannot be read, the exception is logged and the user is
            ' treated as a non-administrator.
            windowsPrincipal = New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent)
            isLocalAdmin = windowsPrincipal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
        Catch ex As Exception
            Logger.log(Me).Debug("Exception at call to windowsprincipal: " & ex.Message)
        End Try
        user = My.User.Name

        If isLocalAdmin Then
            lblIsAdmin.Text = String.Format(My.Resources.Resources.activationIsAdmin, user)
            btnTestAdmin.Visible = False
            _scope = ActivationScope.LocalMachine
        Else
            lblIsAdmin.Text = String.Format(My.Resources.Resources.activationIsNotAdmin, user)
            _scope = ActivationScope.CurrentUser
            Dim someAdmin, elevation As UInteger
            someAdmin = 0
            elevation = 1
            If counter > 1 Then
                doSomethingElevated()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restarts the same executable with the "runas" verb so Windows asks for elevation, then exits
    ''' this instance. If starting fails, for example because the user declines the prompt, the
    ''' exception is ignored and this instance keeps running.
    ''' </summary>
    Private Sub doSomethingElevated()
        Dim info As New ProcessStartInfo
        info.Verb = "runas"
        info.FileName = Application.ExecutablePath
        Try
            Process.Start(info)
            Application.Exit()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Defaults to the machine scope until the admin test runs. activateTool reads it to choose
    ''' where the activation is written.
    ''' </summary>
    Dim _scope As ActivationScope = ActivationScope.LocalMachine

    ''' <summary>
    ''' Counts admin-test calls, including the automatic one made during form load.
    ''' </summary>
    Dim counter As Integer = 0

End Class
End Namespace
