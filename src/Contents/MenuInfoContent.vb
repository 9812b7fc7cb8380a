' Fills an information panel with details about the tool, its folders, its registration and the
' host system, and lets the user copy them or open the folders. The public constructor runs the
' private one first, which builds the designer controls and binds link colors and caption fonts.
' It then calls initialize, which fills static labels from resources and assembly info, binds the
' path and registration labels to the PathConstants and RegistrationInformation singletons, and
' composes the OS, CPU and memory text once. The explore links open the folder held in their Tag,
' and the copy link rebuilds everything from the label texts through getTextToSave.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Text
Imports System.Reflection
Imports Torrelio.QuestTool.ToolKernel
Imports Torrelio.QuestTool.ToolSettings
Imports System.Management
Imports Torrelio.QuestTool.Constants
Imports Torrelio.Activation

Namespace Contents
Public Class MenuInfoContent

#Region "Members"
    Private _mainWindowRef As MainWindow = Nothing
#End Region

#Region "Ctor / Dtor / Initialize"
    ''' <summary>
    ''' Reachable only through the public constructor. A background still at the default Control
    ''' color is made transparent, so the panel shows its parent's background.
    ''' </summary>
    Private Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        If Me.BackColor = SystemColors.Control Then Me.BackColor = Color.Transparent
        ' Has to follow InitializeComponent, because the labels it binds do not exist until then.
        setColors()
    End Sub
    ''' <summary>
    ''' Chains to the private constructor for controls and colors, stores the window reference, then
    ''' fills the labels. initialize depends on the bindings and controls already being in place.
    ''' </summary>
    Public Sub New(ByRef mainWindowRef As MainWindow)
        Me.New()
        _mainWindowRef = mainWindowRef
        initialize()
    End Sub

    Private Sub setColors()
        ' The link labels take LinkColor from ColorManager's SettingLinkColor through data binding
        ' instead of a one-time copy, so all four share one setting.
        Me.lblSystemInfoCopyToClipboard.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance(), "SettingLinkColor"))
        Me.lblPathsExploreInstall.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance(), "SettingLinkColor"))
        Me.lblPathsExploreQuestionnaire.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance(), "SettingLinkColor"))
        Me.lblPathsExploreTemplates.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance(), "SettingLinkColor"))
        ' The binding source here is the FontMenuCaption object itself, and the label reads that
        ' object's Font property.
        Me.lblToolInfo.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenuCaption, "Font"))
        Me.lblRegistrationInformation.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenuCaption, "Font"))
        Me.lblSystemInformation.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenuCaption, "Font"))
    End Sub

    Private Sub initialize()
        'About the tool
        ''''''''''''''''
        Dim strDocument As String = My.Application.Info.Title
        ' If the assembly has no Title, the assembly name is used for the placeholder in
        ' aboutBoxText.
        If String.IsNullOrEmpty(strDocument) Then
            strDocument = My.Application.Info.AssemblyName
        End If

        Me.lblToolInfo.Text = String.Format(My.Resources.Resources.aboutBoxText, strDocument)

        ' The logo is loaded from Quest.ico in the startup folder. Any failure, such as a missing
        ' or unreadable file, is ignored and the picture box keeps whatever image it already had.
        Try
            Dim icon1 As Image = Image.FromFile(Application.StartupPath & "\Quest.ico")
            picBoxLogoTool.Image = icon1
        Catch e As Exception
        End Try

        Me.lblToolInfoProductName.Text = My.Application.Info.ProductName
        Me.lblToolInfoVersion.Text = String.Format(My.Resources.Resources.aboutBoxVersionText, (My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build))
        Me.lblToolInfoCopyright.Text = My.Application.Info.Copyright
        Me.lblToolInfoCompanyName.Text = My.Application.Info.CompanyName
        ' The "build date" is the assembly file's last write time, formatted by CStr in the
        ' current culture. If that time cannot be read, DateTime.MaxValue is shown.
        Me.lblToolInfoBuildDate.Text = My.Resources.Resources.aboutBoxBuildDateText & " " & CStr(AssemblyLastWriteTime(Assembly.GetExecutingAssembly()))
        Me.lblToolInfoDescription.Text = My.Resources.Resources.aboutBoxDescriptionText

        Me.lblPathsInstall.Text = My.Resources.Resources.menuInfoInstalledAt
        Me.lblPathsQuestionnare.Text = My.Resources.Resources.menuInfoQuestionnaireAt
        Me.lblPathsTemlates.Text = My.Resources.Resources.menuInfoTemplatesAt
        Me.lblPathsInstallScopeHeader.Text = My.Resources.Resources.menuInfoInstallScope
        Me.lblPathsExploreInstall.Text = My.Resources.Resources.menuInfoExplore
        Me.lblPathsExploreQuestionnaire.Text = My.Resources.Resources.menuInfoExplore
        Me.lblPathsExploreTemplates.Text = My.Resources.Resources.menuInfoExplore


        ' Each path is bound twice: to Text for display, and to the matching explore link's Tag,
        ' which is what explore() later reads.
        Me.lblPathsInstallPath.DataBindings.Add(New Binding("Text", PathConstants.Instance(), "StartupPath"))
        Me.lblPathsExploreInstall.DataBindings.Add(New Binding("Tag", PathConstants.Instance(), "StartupPath"))

        Me.lblPathsQuestionnairePath.DataBindings.Add(New Binding("Text", PathConstants.Instance(), "DefaultQuestionnairePath"))
        Me.lblPathsExploreQuestionnaire.DataBindings.Add(New Binding("Tag", PathConstants.Instance(), "DefaultQuestionnairePath"))

        Me.lblPathsTemplatesPath.DataBindings.Add(New Binding("Text", PathConstants.Instance(), "CustomTemplatesPath"))
        Me.lblPathsExploreTemplates.DataBindings.Add(New Binding("Tag", PathConstants.Instance(), "CustomTemplatesPath"))

        ' The install scope text is bound rather than copied, like the registration fields below.
        Me.lblPathsInstallScopeText.DataBindings.Add(New Binding("Text", RegistrationInformation.Instance(), "InstallScopeText"))

        'Registration Information
        '''''''''''''''''''''''''
        Me.picBoxRegInfo.Image = ImageNameConstants.getImage("registration.png")
        Me.lblRegistrationInformation.Text = My.Resources.Resources.aboutBoxRegistrationInfoText
        Me.lblRegInfoCompanyName.Text = My.Resources.Resources.aboutBoxRegInfoCompanyText
        Me.lblRegInfoUserName.Text = My.Resources.Resources.aboutBoxRegInfoUserText

        ' Registration values come from the RegistrationInformation singleton through bindings,
        ' and the caption labels beside them come from resources.
        Me.lblRegInfoCompanyNameReg.DataBindings.Add(New Binding("Text", RegistrationInformation.Instance(), "CompanyName"))
        Me.lblRegInfoUserNameReg.DataBindings.Add(New Binding("Text", RegistrationInformation.Instance(), "UserName"))
        Me.lblRegInfoActivationScope.DataBindings.Add(New Binding("Text", RegistrationInformation.Instance(), "ActivationScopeText"))
        Me.lblRegInfoFeatures.DataBindings.Add(New Binding("Text", RegistrationInformation.Instance(), "FeatureString"))

        'os info
        ''''''''
        Me.lblSystemInformation.Text = My.Resources.Resources.osInfoBoxOsInfoText
        Me.picBoxSysteminfo.Image = ImageNameConstants.getImage("information.png")

        Dim strText As String
        Dim strTemp As String

        ' Builds three lines (OS name, version string and UI culture) into a single label.
        strText = My.Resources.Resources.osInfoBoxOsInfoNameText & " " & My.Computer.Info.OSFullName & Environment.NewLine
        strText &= My.Resources.Resources.osInfoBoxOsInfoVersionText & " " & Environment.OSVersion.VersionString & Environment.NewLine
        strText &= My.Resources.Resources.osInfoBoxOsInfoLanguageText & " " & My.Computer.Info.InstalledUICulture.EnglishName
        lblSystemInfoOsInfo.Text = strText
        lblSystemInfoFrameworkInfo.Text = My.Resources.Resources.osInfoBoxFrameworkVersionText & " " & Environment.Version.ToString


        'CPU
        strText = My.Resources.Resources.osInfoBoxCPUInfoText & Environment.NewLine
        Try
            ' Runs a WMI query that yields one object per processor. Each object adds a "name -
            ' speed" line, and each object is disposed after use.
            Using searcher As ManagementObjectSearcher = New ManagementObjectSearcher("Select * from Win32_Processor")
            Using collection As ManagementObjectCollection = searcher.Get
            Dim obj As ManagementObject
            Dim speed As String
            For Each obj In collection
                Using obj
                strTemp = CStr(obj("Name"))
                speed = CStr(obj("CurrentClockSpeed"))
                Try
                    ' CurrentClockSpeed is in MHz, so it is divided by 1000 and rounded to two
                    ' decimals; 2394 becomes "2.39 GHz". If the value cannot be converted to a
                    ' number, the raw value is kept with " MHz" appended.
                    speed = CStr(Math.Round(CDbl(speed) / 1000, 2)) & " GHz"
                Catch ex As Exception
                    speed &= " MHz"
                End Try
                strText &= strTemp & " - " & speed & Environment.NewLine
                End Using
            Next obj
            End Using
            End Using
        Catch ex As Exception
            ' Any WMI failure appends the not-available text after whatever processor lines were
            ' already collected.
            strText &= "   " & My.Resources.Resources.osInfoBoxCPUInfoNAText
        End Try
        lblSystemInfoProcessorInfo.Text = strText


        ' Memory 
        lblSystemInfoMemoryInfoHeader.Text = My.Resources.Resources.osInfoBoxMemInfoText & " "

        Dim strPhysical As String
        Dim strVirtual As String

        'All...
        strText = My.Resources.Resources.osInfoBoxMemInfoTotalText & Environment.NewLine
        ' Byte counts are converted to megabytes and rounded by CInt. For example, 17179869184
        ' bytes becomes 16384 MB.
        strPhysical = CInt(My.Computer.Info.TotalPhysicalMemory / 1024 / 1024).ToString & " MB"
        strVirtual = CInt(My.Computer.Info.TotalVirtualMemory / 1024 / 1024).ToString & " MB"
        strText &= "  " & My.Resources.Resources.osInfoBoxMemInfoPhysicalText & " " & strPhysical & Environment.NewLine
        strText &= "  " & My.Resources.Resources.osInfoBoxMemInfoVirtualText & " " & strVirtual
        Me.lblSystemInfoMemAll.Text = strText

        'Available...
        strText = My.Resources.Resources.osInfoBoxMemInfoAvailableText & " " & Environment.NewLine
        ' Available memory is a snapshot taken when the control is constructed and is not
        ' refreshed later.
        strPhysical = CInt(My.Computer.Info.AvailablePhysicalMemory / 1024 / 1024).ToString & " MB"
        strVirtual = CInt(My.Computer.Info.AvailableVirtualMemory / 1024 / 1024).ToString & " MB"
        strText &= "  " & My.Resources.Resources.osInfoBoxMemInfoPhysicalText & " " & strPhysical & Environment.NewLine
        strText &= "  " & My.Resources.Resources.osInfoBoxMemInfoVirtualText & " " & strVirtual
        Me.lblSystemInfoMemAvailable.Text = strText

        'Copy and Clipboard-LinkButton
        '''''''''''''''''''
        lblSystemInfoCopyToClipboard.Text = My.Resources.Resources.menuInfoCopyToClipboard
    End Sub
#End Region

#Region "Utility Methods"
    ''' <summary>
    ''' Returns the last write time of the file the assembly was loaded from. If that lookup fails
    ''' (for example, when Location is empty), DateTime.MaxValue is returned instead.
    ''' </summary>
    Public Function AssemblyLastWriteTime(a As Assembly) As DateTime

        Dim retval As DateTime
        Try
            retval = System.IO.File.GetLastWriteTime(a.Location)
        Catch e As Exception
            retval = DateTime.MaxValue
        End Try
        Return retval
    End Function

#End Region

#Region "Event Handlers"
    Private Sub pnlAutoScroll_MouseWheel(sender As Object, e As MouseEventArgs) Handles pnlAutoScroll.MouseWheel
    End Sub

    ''' <summary>
    ''' The clipboard is cleared, then filled with the text that getTextToSave builds from the
    ''' labels currently on screen.
    ''' </summary>
    Private Sub lblSystemInfoCopyToClipboard_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblSystemInfoCopyToClipboard.LinkClicked
        Clipboard.Clear()
        Clipboard.SetText(getTextToSave())
    End Sub
    ''' <summary>
    ''' All three explore links share one routine, and sender identifies which link's Tag to open.
    ''' </summary>
    Private Sub lblPathsExploreInstall_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblPathsExploreInstall.LinkClicked
        explore(CType(sender, LinkLabel))
    End Sub
    Private Sub lblPathsExploreQuestionnaire_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblPathsExploreQuestionnaire.LinkClicked
        explore(CType(sender, LinkLabel))
    End Sub
    Private Sub lblPathsExploreTemplates_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblPathsExploreTemplates.LinkClicked
        explore(CType(sender, LinkLabel))
    End Sub
    ''' <summary>
    ''' Does nothing when the Tag is Nothing or the folder does not exist, so a missing or unbound
    ''' path never starts a process.
    ''' </summary>
    Private Sub explore(lbl As LinkLabel)
        If Not IsNothing(lbl.Tag) Then
            Dim strText As String = lbl.Tag.ToString
            If IO.Directory.Exists(strText) Then
                ' Mono reads the arguments as a shell does, where a closing backslash is an unfinished escape.
                Process.Start("explorer.exe", strText.TrimEnd("\"c))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads back the label texts instead of recomputing them, so the copied text matches what is
    ''' displayed, including the memory snapshot. Sections are separated by blank lines in the same
    ''' order as on screen.
    ''' </summary>
    Private Function getTextToSave() As String
        Dim strText As StringBuilder = New StringBuilder()

        strText.Append(My.Resources.Resources.osInfoBoxApplicationInfoText & Environment.NewLine)
        strText.Append(My.Resources.Resources.osInfoBoxProductNameText & " " & Me.lblToolInfoProductName.Text & Environment.NewLine)
        strText.Append(Me.lblToolInfoVersion.Text & Environment.NewLine)
        strText.Append(My.Resources.Resources.osInfoBoxCopyrightText & " " & Me.lblToolInfoCopyright.Text & Environment.NewLine)
        strText.Append(My.Resources.Resources.osInfoBoxCompanyNameText & " " & Me.lblToolInfoCompanyName.Text & Environment.NewLine)
        strText.Append(Me.lblToolInfoBuildDate.Text & Environment.NewLine)
        strText.Append(Environment.NewLine)
        strText.Append(Me.lblPathsInstallScopeHeader.Text & " " & lblPathsInstallScopeText.Text & Environment.NewLine)
        strText.Append(Me.lblPathsInstall.Text & " " & Me.lblPathsInstallPath.Text & Environment.NewLine)
        strText.Append(Me.lblPathsQuestionnare.Text & " " & Me.lblPathsQuestionnairePath.Text & Environment.NewLine)
        strText.Append(Me.lblPathsTemlates.Text & " " & Me.lblPathsTemplatesPath.Text & Environment.NewLine)
        strText.Append(Environment.NewLine)
        strText.Append(Me.lblRegistrationInformation.Text & Environment.NewLine)
        strText.Append(Me.lblRegInfoCompanyName.Text & " " & Me.lblRegInfoCompanyNameReg.Text & Environment.NewLine)
        strText.Append(Me.lblRegInfoUserName.Text & " " & Me.lblRegInfoUserNameReg.Text & Environment.NewLine)
        ' Activation scope and features are appended without a caption, because those labels carry
        ' only their bound value.
        strText.Append(Me.lblRegInfoActivationScope.Text & Environment.NewLine)
        strText.Append(Me.lblRegInfoFeatures.Text & Environment.NewLine)
        strText.Append(Environment.NewLine)
        strText.Append(My.Resources.Resources.osInfoBoxSystemInfoText & Environment.NewLine)
        strText.Append(Me.lblSystemInfoOsInfo.Text & Environment.NewLine)
        strText.Append(Environment.NewLine)
        strText.Append(Me.lblSystemInfoFrameworkInfo.Text & Environment.NewLine)
        strText.Append(Environment.NewLine)
        strText.Append(Me.lblSystemInfoProcessorInfo.Text & Environment.NewLine)
        strText.Append(Me.lblSystemInfoMemoryInfoHeader.Text & Environment.NewLine)
        strText.Append(Me.lblSystemInfoMemAll.Text & Environment.NewLine)
        strText.Append(Me.lblSystemInfoMemAvailable.Text & Environment.NewLine)
        Return strText.ToString
    End Function

    'Set focus...
    Private Sub pnlAutoScroll_MouseEnter(sender As Object, e As EventArgs) Handles pnlAutoScroll.MouseEnter
        ' Selecting the panel when the pointer enters gives it focus, so mouse-wheel input scrolls
        ' this panel.
        pnlAutoScroll.Select()
    End Sub
#End Region

End Class
End Namespace
