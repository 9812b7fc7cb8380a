' Holds one shared record of the product's registration details and raises PropertyChanged for
' each property it sets, so a bound form can refresh. Instance creates the object on first call
' and fills InstallScopeText once by searching the Windows Installer product data in the registry.
' Later calls return the same object without searching again. Setting ActivationScope also sets
' ActivationScopeText from resources, so two change notifications follow, scope first.
Imports Torrelio.QuestTool
Imports System

Namespace Global.Torrelio.Activation

    Public NotInheritable Class RegistrationInformation
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _CompanyName As String = ""
        Private _UserName As String = ""
        Private _ActivationTime As String
        ''' <summary>
        ''' Starts at None, which matches the empty ActivationScopeText below.
        ''' </summary>
        Private _ActivationScope As ActivationScope = ActivationScope.None
        Private _ActivationScopeText As String = ""
        ''' <summary>
        ''' Has no initializer, so it stays Nothing if updateInstallScope fails before assigning it.
        ''' </summary>
        Private _InstallScopeText As String
        Private _FeatureString As String

        ''' <summary>
        ''' Any scope other than None or CurrentUser gets the all-users text, so a new
        ''' ActivationScope value would show as all users unless it is handled here.
        ''' </summary>
        Private Sub setActivationScopeText()
            If Me.ActivationScope = ActivationScope.None Then
                ActivationScopeText = ""
            ElseIf Me.ActivationScope = ActivationScope.CurrentUser Then
                ActivationScopeText = My.Resources.Resources.activationFormLicensedForCurrentUser
            Else
                ActivationScopeText = My.Resources.Resources.activationFormLicensedForAllUsers
            End If
        End Sub

        ''' <summary>
        ''' Looks for this product among installer product entries in two places under
        ''' HKEY_LOCAL_MACHINE: the per-machine list, keyed by the well-known LocalSystem SID
        ''' S-1-5-18, and the list for the current Windows user's SID. An entry matches when its
        ''' InstallProperties DisplayName equals the application title exactly, case included. The
        ''' two found/not-found results then pick one of four resource texts.
        ''' </summary>
        Private Sub updateInstallScope()
            ' Any exception, such as being denied access to a registry key, is swallowed by the
            ' Catch below and leaves InstallScopeText unchanged.
            Try
                Dim allUsersSettingValid As Boolean = False
                Dim currentUserSettingValid As Boolean = False

                Dim subKeyName As String
                Dim productName As String = My.Application.Info.Title
                Dim upgradeCode As String

                Dim basePath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\{0}\Products"

                upgradeCode = "S-1-5-18"
                Dim keyPath As String = String.Format(basePath, upgradeCode)
                Dim localMachineSubKey As Microsoft.Win32.RegistryKey
                Dim localMachineInstallPropertiesSubKey As Microsoft.Win32.RegistryKey

                localMachineSubKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyPath, False)

                If Not IsNothing(localMachineSubKey) Then

                    Dim subKeyNames() As String = localMachineSubKey.GetSubKeyNames()

                    ' Stops at the first match; product subkeys without InstallProperties or
                    ' without a DisplayName are skipped.
                    For Each subKeyName In subKeyNames
                        localMachineInstallPropertiesSubKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyPath + "\" + subKeyName + "\InstallProperties", False)
                        If Not IsNothing(localMachineInstallPropertiesSubKey) Then
                            Dim displayName As Object = localMachineInstallPropertiesSubKey.GetValue("DisplayName")

                            If Not IsNothing(displayName) Then
                                If displayName.ToString.Equals(productName) Then
                                    Torrelio.QuestTool.Logging.Logger.log(Me).Debug("LOCAL MACHINE: " & displayName.ToString & " " & localMachineInstallPropertiesSubKey.Name)
                                    allUsersSettingValid = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next

                End If

                ' The user's SID replaces the placeholder, so a per-user install is found only
                ' when the user who installed it is the one running the program.
                Dim currentWindowsUserSid As String = System.Security.Principal.WindowsIdentity.GetCurrent().User.ToString()
                keyPath = String.Format(basePath, currentWindowsUserSid)
                Dim currentUserSubKey As Microsoft.Win32.RegistryKey

                currentUserSubKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyPath, False)

                If Not IsNothing(currentUserSubKey) Then

                    Dim subKeyNames() As String = currentUserSubKey.GetSubKeyNames()
                    Dim currentUserInstallPropertiesSubKey As Microsoft.Win32.RegistryKey
                    For Each subKeyName In subKeyNames
                        currentUserInstallPropertiesSubKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyPath + "\" + subKeyName + "\InstallProperties", False)
                        If Not IsNothing(currentUserInstallPropertiesSubKey) Then
                            Dim displayName As Object = currentUserInstallPropertiesSubKey.GetValue("DisplayName")
                            If Not IsNothing(displayName) Then
                                If displayName.ToString.Equals(productName) Then
                                    Torrelio.QuestTool.Logging.Logger.log(Me).Debug("CURRENT USER: " & displayName.ToString & " " & currentUserInstallPropertiesSubKey.Name)
                                    currentUserSettingValid = True

                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If

                ' Found only under the user's SID gives the current-user text; found only under
                ' S-1-5-18 gives the all-users text.
                If (currentUserSettingValid And Not allUsersSettingValid) Then
                    InstallScopeText = My.Resources.Resources.InstallScopeCU
                ElseIf (allUsersSettingValid And Not currentUserSettingValid) Then
                    InstallScopeText = My.Resources.Resources.InstallScopeAllUsers
                ElseIf (allUsersSettingValid And currentUserSettingValid) Then
                    ' Settings in SID & S-1-5-18 > inconsistent
                    InstallScopeText = My.Resources.Resources.InstallScopeBoth
                Else
                    ' Settings for SID & S-1-5-18 not found > InstallScope unknown
                    InstallScopeText = My.Resources.Resources.InstallScopeNotFound

                End If


            Catch ex As System.Exception
            End Try
        End Sub

        ''' <summary>
        ''' Private so the only instance is the one Instance creates.
        ''' </summary>
        Private Sub New()

        End Sub

        Private Shared _Instance As RegistrationInformation = Nothing

        ''' <summary>
        ''' The first call builds the object and runs the registry search; every later call returns
        ''' that object, so InstallScopeText reflects the installation as it was at first use.
        ''' </summary>
        Public Shared Function Instance() As RegistrationInformation
            If IsNothing(_Instance) Then
                _Instance = New RegistrationInformation
                _Instance.updateInstallScope()
            End If

            Return _Instance
        End Function

        Public Property CompanyName() As String
            Get
                Return _CompanyName
            End Get
            Set(ByVal value As String)
                _CompanyName = value
                NotifyPropertyChanged("CompanyName")
            End Set
        End Property

        Public Property UserName() As String
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
                NotifyPropertyChanged("UserName")
            End Set
        End Property

        Public Property ActivationTime() As String
            Get
                Return _ActivationTime
            End Get
            Set(ByVal value As String)
                _ActivationTime = value
                NotifyPropertyChanged("ActivationTime")
            End Set
        End Property

        Public Property ActivationScope() As ActivationScope
            Get
                Return _ActivationScope
            End Get
            Set(ByVal value As ActivationScope)
                _ActivationScope = value

                ' The ActivationScope notification is raised before setActivationScopeText runs,
                ' so a handler reacting to it still sees the previous ActivationScopeText.
                NotifyPropertyChanged("ActivationScope")
                setActivationScopeText()
            End Set
        End Property

        Public Property ActivationScopeText() As String
            Get
                Return _ActivationScopeText
            End Get
            Set(ByVal value As String)
                _ActivationScopeText = value
                NotifyPropertyChanged("ActivationScopeText")
            End Set
        End Property


        Public Property InstallScopeText() As String
            Get
                Return _InstallScopeText
            End Get
            Set(ByVal value As String)
                _InstallScopeText = value
                NotifyPropertyChanged("InstallScopeText")
            End Set
        End Property

        Public Property FeatureString() As String
            Get
                Return _FeatureString
            End Get
            Set(ByVal value As String)
                _FeatureString = value
                NotifyPropertyChanged("FeatureString")
            End Set
        End Property


        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub NotifyPropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so the setters behave the same
            ' before any binding exists.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
