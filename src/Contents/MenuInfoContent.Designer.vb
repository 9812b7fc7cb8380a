Namespace Contents
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuInfoContent
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlAutoScroll = New System.Windows.Forms.Panel()
        Me.lbltest = New System.Windows.Forms.Label()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.lblRegInfoFeatures = New System.Windows.Forms.Label()
        Me.lblSystemInfoCopyToClipboard = New System.Windows.Forms.LinkLabel()
        Me.lblSystemInfoMemoryInfoHeader = New System.Windows.Forms.Label()
        Me.tableLayoutMemInfo = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSystemInfoMemAvailable = New System.Windows.Forms.Label()
        Me.lblSystemInfoMemAll = New System.Windows.Forms.Label()
        Me.lblSystemInfoOsInfo = New System.Windows.Forms.Label()
        Me.lblRegInfoActivationScope = New System.Windows.Forms.Label()
        Me.lblSystemInfoProcessorInfo = New System.Windows.Forms.Label()
        Me.lblRegInfoUserNameReg = New System.Windows.Forms.Label()
        Me.lblSystemInfoFrameworkInfo = New System.Windows.Forms.Label()
        Me.lblSystemInformation = New System.Windows.Forms.Label()
        Me.picBoxSysteminfo = New System.Windows.Forms.PictureBox()
        Me.lblToolInfoDescription = New System.Windows.Forms.Label()
        Me.lblRegistrationInformation = New System.Windows.Forms.Label()
        Me.lblRegInfoUserName = New System.Windows.Forms.Label()
        Me.lblToolInfoBuildDate = New System.Windows.Forms.Label()
        Me.lblRegInfoCompanyName = New System.Windows.Forms.Label()
        Me.lblToolInfoCompanyName = New System.Windows.Forms.Label()
        Me.lblToolInfoCopyright = New System.Windows.Forms.Label()
        Me.lblToolInfoVersion = New System.Windows.Forms.Label()
        Me.lblToolInfoProductName = New System.Windows.Forms.Label()
        Me.lblToolInfo = New System.Windows.Forms.Label()
        Me.picBoxLogoTool = New System.Windows.Forms.PictureBox()
        Me.picBoxRegInfo = New System.Windows.Forms.PictureBox()
        Me.lblRegInfoCompanyNameReg = New System.Windows.Forms.Label()
        Me.tableLayoutPaths = New System.Windows.Forms.TableLayoutPanel()
        Me.lblPathsInstallScopeText = New System.Windows.Forms.Label()
        Me.lblPathsInstallScopeHeader = New System.Windows.Forms.Label()
        Me.lblPathsExploreTemplates = New System.Windows.Forms.LinkLabel()
        Me.lblPathsTemplatesPath = New System.Windows.Forms.Label()
        Me.lblPathsTemlates = New System.Windows.Forms.Label()
        Me.lblPathsExploreQuestionnaire = New System.Windows.Forms.LinkLabel()
        Me.lblPathsQuestionnairePath = New System.Windows.Forms.Label()
        Me.lblPathsQuestionnare = New System.Windows.Forms.Label()
        Me.lblPathsInstall = New System.Windows.Forms.Label()
        Me.lblPathsInstallPath = New System.Windows.Forms.Label()
        Me.lblPathsExploreInstall = New System.Windows.Forms.LinkLabel()
        Me.pnlMainContainer = New System.Windows.Forms.Panel()
        Me.lblForSize = New System.Windows.Forms.Label()
        Me.pnlAutoScroll.SuspendLayout()
        Me.tableLayoutMain.SuspendLayout()
        Me.tableLayoutMemInfo.SuspendLayout()
        CType(Me.picBoxSysteminfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBoxLogoTool, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBoxRegInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tableLayoutPaths.SuspendLayout()
        Me.pnlMainContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAutoScroll
        '
        Me.pnlAutoScroll.AutoScroll = True
        Me.pnlAutoScroll.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlAutoScroll.Controls.Add(Me.lbltest)
        Me.pnlAutoScroll.Controls.Add(Me.tableLayoutMain)
        Me.pnlAutoScroll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAutoScroll.Location = New System.Drawing.Point(0, 0)
        Me.pnlAutoScroll.Margin = New System.Windows.Forms.Padding(3, 13, 3, 3)
        Me.pnlAutoScroll.Name = "pnlAutoScroll"
        Me.pnlAutoScroll.Size = New System.Drawing.Size(640, 488)
        Me.pnlAutoScroll.TabIndex = 3
        '
        'lbltest
        '
        Me.lbltest.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbltest.Location = New System.Drawing.Point(0, 474)
        Me.lbltest.Name = "lbltest"
        Me.lbltest.Size = New System.Drawing.Size(640, 10)
        Me.lbltest.TabIndex = 13
        Me.lbltest.Text = "."
        Me.lbltest.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbltest.Visible = False
        '
        'tableLayoutMain
        '
        Me.tableLayoutMain.AutoSize = True
        Me.tableLayoutMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tableLayoutMain.ColumnCount = 3
        Me.tableLayoutMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.tableLayoutMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 101.0!))
        Me.tableLayoutMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutMain.Controls.Add(Me.lblRegInfoFeatures, 2, 18)
        Me.tableLayoutMain.Controls.Add(Me.lblSystemInfoCopyToClipboard, 1, 31)
        Me.tableLayoutMain.Controls.Add(Me.lblSystemInfoMemoryInfoHeader, 1, 28)
        Me.tableLayoutMain.Controls.Add(Me.tableLayoutMemInfo, 1, 29)
        Me.tableLayoutMain.Controls.Add(Me.lblSystemInfoOsInfo, 1, 25)
        Me.tableLayoutMain.Controls.Add(Me.lblRegInfoActivationScope, 2, 17)
        Me.tableLayoutMain.Controls.Add(Me.lblSystemInfoProcessorInfo, 1, 27)
        Me.tableLayoutMain.Controls.Add(Me.lblRegInfoUserNameReg, 2, 16)
        Me.tableLayoutMain.Controls.Add(Me.lblSystemInfoFrameworkInfo, 1, 26)
        Me.tableLayoutMain.Controls.Add(Me.lblSystemInformation, 1, 24)
        Me.tableLayoutMain.Controls.Add(Me.picBoxSysteminfo, 0, 25)
        Me.tableLayoutMain.Controls.Add(Me.lblToolInfoDescription, 1, 6)
        Me.tableLayoutMain.Controls.Add(Me.lblRegistrationInformation, 1, 14)
        Me.tableLayoutMain.Controls.Add(Me.lblRegInfoUserName, 1, 16)
        Me.tableLayoutMain.Controls.Add(Me.lblToolInfoBuildDate, 1, 5)
        Me.tableLayoutMain.Controls.Add(Me.lblRegInfoCompanyName, 1, 15)
        Me.tableLayoutMain.Controls.Add(Me.lblToolInfoCompanyName, 1, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblToolInfoCopyright, 1, 3)
        Me.tableLayoutMain.Controls.Add(Me.lblToolInfoVersion, 1, 2)
        Me.tableLayoutMain.Controls.Add(Me.lblToolInfoProductName, 1, 1)
        Me.tableLayoutMain.Controls.Add(Me.lblToolInfo, 1, 0)
        Me.tableLayoutMain.Controls.Add(Me.picBoxLogoTool, 0, 1)
        Me.tableLayoutMain.Controls.Add(Me.picBoxRegInfo, 0, 15)
        Me.tableLayoutMain.Controls.Add(Me.lblRegInfoCompanyNameReg, 2, 15)
        Me.tableLayoutMain.Controls.Add(Me.tableLayoutPaths, 1, 8)
        Me.tableLayoutMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.tableLayoutMain.Location = New System.Drawing.Point(0, 0)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        Me.tableLayoutMain.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.tableLayoutMain.RowCount = 40
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 2.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 2.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 2.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 2.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 2.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 2.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutMain.Size = New System.Drawing.Size(640, 474)
        Me.tableLayoutMain.TabIndex = 11
        '
        'lblRegInfoFeatures
        '
        Me.lblRegInfoFeatures.AutoSize = True
        Me.lblRegInfoFeatures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRegInfoFeatures.Location = New System.Drawing.Point(164, 297)
        Me.lblRegInfoFeatures.Name = "lblRegInfoFeatures"
        Me.lblRegInfoFeatures.Size = New System.Drawing.Size(473, 13)
        Me.lblRegInfoFeatures.TabIndex = 12
        Me.lblRegInfoFeatures.Text = "Features (sic)"
        '
        'lblSystemInfoCopyToClipboard
        '
        Me.lblSystemInfoCopyToClipboard.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblSystemInfoCopyToClipboard, 2)
        Me.lblSystemInfoCopyToClipboard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSystemInfoCopyToClipboard.Location = New System.Drawing.Point(63, 449)
        Me.lblSystemInfoCopyToClipboard.Name = "lblSystemInfoCopyToClipboard"
        Me.lblSystemInfoCopyToClipboard.Size = New System.Drawing.Size(574, 13)
        Me.lblSystemInfoCopyToClipboard.TabIndex = 8
        Me.lblSystemInfoCopyToClipboard.TabStop = True
        Me.lblSystemInfoCopyToClipboard.Text = "Copy information to clipboard (sic)"
        '
        'lblSystemInfoMemoryInfoHeader
        '
        Me.lblSystemInfoMemoryInfoHeader.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblSystemInfoMemoryInfoHeader, 2)
        Me.lblSystemInfoMemoryInfoHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSystemInfoMemoryInfoHeader.Location = New System.Drawing.Point(63, 403)
        Me.lblSystemInfoMemoryInfoHeader.Name = "lblSystemInfoMemoryInfoHeader"
        Me.lblSystemInfoMemoryInfoHeader.Size = New System.Drawing.Size(574, 13)
        Me.lblSystemInfoMemoryInfoHeader.TabIndex = 3
        Me.lblSystemInfoMemoryInfoHeader.Text = "memory info (sic)"
        '
        'tableLayoutMemInfo
        '
        Me.tableLayoutMemInfo.AutoSize = True
        Me.tableLayoutMemInfo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tableLayoutMemInfo.ColumnCount = 2
        Me.tableLayoutMain.SetColumnSpan(Me.tableLayoutMemInfo, 2)
        Me.tableLayoutMemInfo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutMemInfo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutMemInfo.Controls.Add(Me.lblSystemInfoMemAvailable, 0, 0)
        Me.tableLayoutMemInfo.Controls.Add(Me.lblSystemInfoMemAll, 0, 0)
        Me.tableLayoutMemInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.tableLayoutMemInfo.Location = New System.Drawing.Point(60, 416)
        Me.tableLayoutMemInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.tableLayoutMemInfo.Name = "tableLayoutMemInfo"
        Me.tableLayoutMemInfo.RowCount = 1
        Me.tableLayoutMemInfo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutMemInfo.Size = New System.Drawing.Size(580, 13)
        Me.tableLayoutMemInfo.TabIndex = 7
        '
        'lblSystemInfoMemAvailable
        '
        Me.lblSystemInfoMemAvailable.AutoSize = True
        Me.lblSystemInfoMemAvailable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSystemInfoMemAvailable.Location = New System.Drawing.Point(293, 0)
        Me.lblSystemInfoMemAvailable.Name = "lblSystemInfoMemAvailable"
        Me.lblSystemInfoMemAvailable.Size = New System.Drawing.Size(284, 13)
        Me.lblSystemInfoMemAvailable.TabIndex = 7
        Me.lblSystemInfoMemAvailable.Text = "memory avail (sic)"
        '
        'lblSystemInfoMemAll
        '
        Me.lblSystemInfoMemAll.AutoSize = True
        Me.lblSystemInfoMemAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSystemInfoMemAll.Location = New System.Drawing.Point(3, 0)
        Me.lblSystemInfoMemAll.Name = "lblSystemInfoMemAll"
        Me.lblSystemInfoMemAll.Size = New System.Drawing.Size(284, 13)
        Me.lblSystemInfoMemAll.TabIndex = 6
        Me.lblSystemInfoMemAll.Text = "memory all (sic)"
        '
        'lblSystemInfoOsInfo
        '
        Me.lblSystemInfoOsInfo.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblSystemInfoOsInfo, 2)
        Me.lblSystemInfoOsInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSystemInfoOsInfo.Location = New System.Drawing.Point(63, 364)
        Me.lblSystemInfoOsInfo.Name = "lblSystemInfoOsInfo"
        Me.lblSystemInfoOsInfo.Size = New System.Drawing.Size(574, 13)
        Me.lblSystemInfoOsInfo.TabIndex = 9
        Me.lblSystemInfoOsInfo.Text = "osinfo (sic)"
        '
        'lblRegInfoActivationScope
        '
        Me.lblRegInfoActivationScope.AutoSize = True
        Me.lblRegInfoActivationScope.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRegInfoActivationScope.Location = New System.Drawing.Point(164, 284)
        Me.lblRegInfoActivationScope.Name = "lblRegInfoActivationScope"
        Me.lblRegInfoActivationScope.Size = New System.Drawing.Size(473, 13)
        Me.lblRegInfoActivationScope.TabIndex = 9
        Me.lblRegInfoActivationScope.Text = "Activation Scope (sic)"
        '
        'lblSystemInfoProcessorInfo
        '
        Me.lblSystemInfoProcessorInfo.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblSystemInfoProcessorInfo, 2)
        Me.lblSystemInfoProcessorInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSystemInfoProcessorInfo.Location = New System.Drawing.Point(63, 390)
        Me.lblSystemInfoProcessorInfo.Name = "lblSystemInfoProcessorInfo"
        Me.lblSystemInfoProcessorInfo.Size = New System.Drawing.Size(574, 13)
        Me.lblSystemInfoProcessorInfo.TabIndex = 2
        Me.lblSystemInfoProcessorInfo.Text = "processorinfo (sic)"
        '
        'lblRegInfoUserNameReg
        '
        Me.lblRegInfoUserNameReg.AutoSize = True
        Me.lblRegInfoUserNameReg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRegInfoUserNameReg.Location = New System.Drawing.Point(164, 271)
        Me.lblRegInfoUserNameReg.Name = "lblRegInfoUserNameReg"
        Me.lblRegInfoUserNameReg.Size = New System.Drawing.Size(473, 13)
        Me.lblRegInfoUserNameReg.TabIndex = 10
        Me.lblRegInfoUserNameReg.Text = "UserName (sic)"
        '
        'lblSystemInfoFrameworkInfo
        '
        Me.lblSystemInfoFrameworkInfo.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblSystemInfoFrameworkInfo, 2)
        Me.lblSystemInfoFrameworkInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSystemInfoFrameworkInfo.Location = New System.Drawing.Point(63, 377)
        Me.lblSystemInfoFrameworkInfo.Name = "lblSystemInfoFrameworkInfo"
        Me.lblSystemInfoFrameworkInfo.Size = New System.Drawing.Size(574, 13)
        Me.lblSystemInfoFrameworkInfo.TabIndex = 0
        Me.lblSystemInfoFrameworkInfo.Text = "frameworkinfo (sic)"
        '
        'lblSystemInformation
        '
        Me.lblSystemInformation.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblSystemInformation, 2)
        Me.lblSystemInformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSystemInformation.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSystemInformation.Location = New System.Drawing.Point(60, 330)
        Me.lblSystemInformation.Margin = New System.Windows.Forms.Padding(0, 0, 3, 10)
        Me.lblSystemInformation.Name = "lblSystemInformation"
        Me.lblSystemInformation.Size = New System.Drawing.Size(577, 24)
        Me.lblSystemInformation.TabIndex = 3
        Me.lblSystemInformation.Text = "System information (sic)"
        '
        'picBoxSysteminfo
        '
        Me.picBoxSysteminfo.Location = New System.Drawing.Point(13, 367)
        Me.picBoxSysteminfo.Margin = New System.Windows.Forms.Padding(13, 3, 3, 3)
        Me.picBoxSysteminfo.Name = "picBoxSysteminfo"
        Me.tableLayoutMain.SetRowSpan(Me.picBoxSysteminfo, 4)
        Me.picBoxSysteminfo.Size = New System.Drawing.Size(34, 32)
        Me.picBoxSysteminfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picBoxSysteminfo.TabIndex = 1
        Me.picBoxSysteminfo.TabStop = False
        '
        'lblToolInfoDescription
        '
        Me.lblToolInfoDescription.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblToolInfoDescription, 2)
        Me.lblToolInfoDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblToolInfoDescription.Location = New System.Drawing.Point(63, 109)
        Me.lblToolInfoDescription.Name = "lblToolInfoDescription"
        Me.lblToolInfoDescription.Size = New System.Drawing.Size(574, 13)
        Me.lblToolInfoDescription.TabIndex = 6
        Me.lblToolInfoDescription.Text = "description (sic)"
        '
        'lblRegistrationInformation
        '
        Me.lblRegistrationInformation.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblRegistrationInformation, 2)
        Me.lblRegistrationInformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRegistrationInformation.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegistrationInformation.Location = New System.Drawing.Point(60, 224)
        Me.lblRegistrationInformation.Margin = New System.Windows.Forms.Padding(0, 0, 3, 10)
        Me.lblRegistrationInformation.Name = "lblRegistrationInformation"
        Me.lblRegistrationInformation.Size = New System.Drawing.Size(577, 24)
        Me.lblRegistrationInformation.TabIndex = 10
        Me.lblRegistrationInformation.Text = "Registration Information (sic)"
        '
        'lblRegInfoUserName
        '
        Me.lblRegInfoUserName.AutoSize = True
        Me.lblRegInfoUserName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRegInfoUserName.Location = New System.Drawing.Point(63, 271)
        Me.lblRegInfoUserName.Name = "lblRegInfoUserName"
        Me.lblRegInfoUserName.Size = New System.Drawing.Size(95, 13)
        Me.lblRegInfoUserName.TabIndex = 2
        Me.lblRegInfoUserName.Text = "User Name (sic)"
        '
        'lblToolInfoBuildDate
        '
        Me.lblToolInfoBuildDate.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblToolInfoBuildDate, 2)
        Me.lblToolInfoBuildDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblToolInfoBuildDate.Location = New System.Drawing.Point(63, 96)
        Me.lblToolInfoBuildDate.Name = "lblToolInfoBuildDate"
        Me.lblToolInfoBuildDate.Size = New System.Drawing.Size(574, 13)
        Me.lblToolInfoBuildDate.TabIndex = 5
        Me.lblToolInfoBuildDate.Text = "builddate (sic)"
        '
        'lblRegInfoCompanyName
        '
        Me.lblRegInfoCompanyName.AutoSize = True
        Me.lblRegInfoCompanyName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRegInfoCompanyName.Location = New System.Drawing.Point(63, 258)
        Me.lblRegInfoCompanyName.Name = "lblRegInfoCompanyName"
        Me.lblRegInfoCompanyName.Size = New System.Drawing.Size(95, 13)
        Me.lblRegInfoCompanyName.TabIndex = 0
        Me.lblRegInfoCompanyName.Text = "CompName (sic)"
        '
        'lblToolInfoCompanyName
        '
        Me.lblToolInfoCompanyName.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblToolInfoCompanyName, 2)
        Me.lblToolInfoCompanyName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblToolInfoCompanyName.Location = New System.Drawing.Point(63, 83)
        Me.lblToolInfoCompanyName.Name = "lblToolInfoCompanyName"
        Me.lblToolInfoCompanyName.Size = New System.Drawing.Size(574, 13)
        Me.lblToolInfoCompanyName.TabIndex = 4
        Me.lblToolInfoCompanyName.Text = "companyname (sic)"
        '
        'lblToolInfoCopyright
        '
        Me.lblToolInfoCopyright.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblToolInfoCopyright, 2)
        Me.lblToolInfoCopyright.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblToolInfoCopyright.Location = New System.Drawing.Point(63, 70)
        Me.lblToolInfoCopyright.Name = "lblToolInfoCopyright"
        Me.lblToolInfoCopyright.Size = New System.Drawing.Size(574, 13)
        Me.lblToolInfoCopyright.TabIndex = 3
        Me.lblToolInfoCopyright.Text = "copyright (sic)"
        '
        'lblToolInfoVersion
        '
        Me.lblToolInfoVersion.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblToolInfoVersion, 2)
        Me.lblToolInfoVersion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblToolInfoVersion.Location = New System.Drawing.Point(63, 57)
        Me.lblToolInfoVersion.Name = "lblToolInfoVersion"
        Me.lblToolInfoVersion.Size = New System.Drawing.Size(574, 13)
        Me.lblToolInfoVersion.TabIndex = 2
        Me.lblToolInfoVersion.Text = "version (sic)"
        '
        'lblToolInfoProductName
        '
        Me.lblToolInfoProductName.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblToolInfoProductName, 2)
        Me.lblToolInfoProductName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblToolInfoProductName.Location = New System.Drawing.Point(63, 44)
        Me.lblToolInfoProductName.Name = "lblToolInfoProductName"
        Me.lblToolInfoProductName.Size = New System.Drawing.Size(574, 13)
        Me.lblToolInfoProductName.TabIndex = 0
        Me.lblToolInfoProductName.Text = "productname (sic)"
        '
        'lblToolInfo
        '
        Me.lblToolInfo.AutoSize = True
        Me.tableLayoutMain.SetColumnSpan(Me.lblToolInfo, 2)
        Me.lblToolInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblToolInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolInfo.Location = New System.Drawing.Point(60, 10)
        Me.lblToolInfo.Margin = New System.Windows.Forms.Padding(0, 0, 3, 10)
        Me.lblToolInfo.Name = "lblToolInfo"
        Me.lblToolInfo.Size = New System.Drawing.Size(577, 24)
        Me.lblToolInfo.TabIndex = 1
        Me.lblToolInfo.Text = "About the tool (sic)"
        '
        'picBoxLogoTool
        '
        Me.picBoxLogoTool.Location = New System.Drawing.Point(13, 47)
        Me.picBoxLogoTool.Margin = New System.Windows.Forms.Padding(13, 3, 3, 3)
        Me.picBoxLogoTool.Name = "picBoxLogoTool"
        Me.tableLayoutMain.SetRowSpan(Me.picBoxLogoTool, 4)
        Me.picBoxLogoTool.Size = New System.Drawing.Size(32, 32)
        Me.picBoxLogoTool.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picBoxLogoTool.TabIndex = 1
        Me.picBoxLogoTool.TabStop = False
        '
        'picBoxRegInfo
        '
        Me.picBoxRegInfo.Location = New System.Drawing.Point(13, 261)
        Me.picBoxRegInfo.Margin = New System.Windows.Forms.Padding(13, 3, 3, 3)
        Me.picBoxRegInfo.Name = "picBoxRegInfo"
        Me.tableLayoutMain.SetRowSpan(Me.picBoxRegInfo, 4)
        Me.picBoxRegInfo.Size = New System.Drawing.Size(32, 32)
        Me.picBoxRegInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picBoxRegInfo.TabIndex = 1
        Me.picBoxRegInfo.TabStop = False
        '
        'lblRegInfoCompanyNameReg
        '
        Me.lblRegInfoCompanyNameReg.AutoSize = True
        Me.lblRegInfoCompanyNameReg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRegInfoCompanyNameReg.Location = New System.Drawing.Point(164, 258)
        Me.lblRegInfoCompanyNameReg.Name = "lblRegInfoCompanyNameReg"
        Me.lblRegInfoCompanyNameReg.Size = New System.Drawing.Size(473, 13)
        Me.lblRegInfoCompanyNameReg.TabIndex = 7
        Me.lblRegInfoCompanyNameReg.Text = "Company Name (sic)"
        '
        'tableLayoutPaths
        '
        Me.tableLayoutPaths.AutoSize = True
        Me.tableLayoutPaths.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tableLayoutPaths.ColumnCount = 3
        Me.tableLayoutMain.SetColumnSpan(Me.tableLayoutPaths, 2)
        Me.tableLayoutPaths.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tableLayoutPaths.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPaths.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsInstallScopeText, 1, 0)
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsInstallScopeHeader, 0, 0)
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsExploreTemplates, 2, 4)
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsTemplatesPath, 1, 4)
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsTemlates, 0, 4)
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsExploreQuestionnaire, 2, 3)
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsQuestionnairePath, 1, 3)
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsQuestionnare, 0, 3)
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsInstall, 0, 2)
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsInstallPath, 1, 2)
        Me.tableLayoutPaths.Controls.Add(Me.lblPathsExploreInstall, 2, 2)
        Me.tableLayoutPaths.Dock = System.Windows.Forms.DockStyle.Top
        Me.tableLayoutPaths.Location = New System.Drawing.Point(60, 132)
        Me.tableLayoutPaths.Margin = New System.Windows.Forms.Padding(0)
        Me.tableLayoutPaths.Name = "tableLayoutPaths"
        Me.tableLayoutPaths.RowCount = 6
        Me.tableLayoutPaths.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPaths.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.tableLayoutPaths.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPaths.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPaths.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPaths.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.tableLayoutPaths.Size = New System.Drawing.Size(580, 62)
        Me.tableLayoutPaths.TabIndex = 11
        '
        'lblPathsInstallScopeText
        '
        Me.lblPathsInstallScopeText.AutoSize = True
        Me.lblPathsInstallScopeText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsInstallScopeText.Location = New System.Drawing.Point(103, 0)
        Me.lblPathsInstallScopeText.Name = "lblPathsInstallScopeText"
        Me.lblPathsInstallScopeText.Size = New System.Drawing.Size(356, 13)
        Me.lblPathsInstallScopeText.TabIndex = 17
        Me.lblPathsInstallScopeText.Text = "Install scope text (sic)"
        '
        'lblPathsInstallScopeHeader
        '
        Me.lblPathsInstallScopeHeader.AutoSize = True
        Me.lblPathsInstallScopeHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsInstallScopeHeader.Location = New System.Drawing.Point(3, 0)
        Me.lblPathsInstallScopeHeader.Name = "lblPathsInstallScopeHeader"
        Me.lblPathsInstallScopeHeader.Size = New System.Drawing.Size(94, 13)
        Me.lblPathsInstallScopeHeader.TabIndex = 16
        Me.lblPathsInstallScopeHeader.Text = "Install scope (sic)"
        '
        'lblPathsExploreTemplates
        '
        Me.lblPathsExploreTemplates.AutoSize = True
        Me.lblPathsExploreTemplates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsExploreTemplates.Location = New System.Drawing.Point(465, 49)
        Me.lblPathsExploreTemplates.Name = "lblPathsExploreTemplates"
        Me.lblPathsExploreTemplates.Size = New System.Drawing.Size(112, 13)
        Me.lblPathsExploreTemplates.TabIndex = 15
        Me.lblPathsExploreTemplates.TabStop = True
        Me.lblPathsExploreTemplates.Text = "Explore templates (sic)"
        '
        'lblPathsTemplatesPath
        '
        Me.lblPathsTemplatesPath.AutoSize = True
        Me.lblPathsTemplatesPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsTemplatesPath.Location = New System.Drawing.Point(103, 49)
        Me.lblPathsTemplatesPath.Name = "lblPathsTemplatesPath"
        Me.lblPathsTemplatesPath.Size = New System.Drawing.Size(356, 13)
        Me.lblPathsTemplatesPath.TabIndex = 14
        Me.lblPathsTemplatesPath.Text = "templates path (sic)"
        '
        'lblPathsTemlates
        '
        Me.lblPathsTemlates.AutoSize = True
        Me.lblPathsTemlates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsTemlates.Location = New System.Drawing.Point(3, 49)
        Me.lblPathsTemlates.Name = "lblPathsTemlates"
        Me.lblPathsTemlates.Size = New System.Drawing.Size(94, 13)
        Me.lblPathsTemlates.TabIndex = 13
        Me.lblPathsTemlates.Text = "Templates (sic)"
        '
        'lblPathsExploreQuestionnaire
        '
        Me.lblPathsExploreQuestionnaire.AutoSize = True
        Me.lblPathsExploreQuestionnaire.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsExploreQuestionnaire.Location = New System.Drawing.Point(465, 36)
        Me.lblPathsExploreQuestionnaire.Name = "lblPathsExploreQuestionnaire"
        Me.lblPathsExploreQuestionnaire.Size = New System.Drawing.Size(112, 13)
        Me.lblPathsExploreQuestionnaire.TabIndex = 12
        Me.lblPathsExploreQuestionnaire.TabStop = True
        Me.lblPathsExploreQuestionnaire.Text = "Explore quest (sic)"
        '
        'lblPathsQuestionnairePath
        '
        Me.lblPathsQuestionnairePath.AutoSize = True
        Me.lblPathsQuestionnairePath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsQuestionnairePath.Location = New System.Drawing.Point(103, 36)
        Me.lblPathsQuestionnairePath.Name = "lblPathsQuestionnairePath"
        Me.lblPathsQuestionnairePath.Size = New System.Drawing.Size(356, 13)
        Me.lblPathsQuestionnairePath.TabIndex = 11
        Me.lblPathsQuestionnairePath.Text = "Questionnaire path (sic)"
        '
        'lblPathsQuestionnare
        '
        Me.lblPathsQuestionnare.AutoSize = True
        Me.lblPathsQuestionnare.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsQuestionnare.Location = New System.Drawing.Point(3, 36)
        Me.lblPathsQuestionnare.Name = "lblPathsQuestionnare"
        Me.lblPathsQuestionnare.Size = New System.Drawing.Size(94, 13)
        Me.lblPathsQuestionnare.TabIndex = 10
        Me.lblPathsQuestionnare.Text = "Questionaire (sic)"
        '
        'lblPathsInstall
        '
        Me.lblPathsInstall.AutoSize = True
        Me.lblPathsInstall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsInstall.Location = New System.Drawing.Point(3, 23)
        Me.lblPathsInstall.Name = "lblPathsInstall"
        Me.lblPathsInstall.Size = New System.Drawing.Size(94, 13)
        Me.lblPathsInstall.TabIndex = 1
        Me.lblPathsInstall.Text = "Install (sic)"
        '
        'lblPathsInstallPath
        '
        Me.lblPathsInstallPath.AutoSize = True
        Me.lblPathsInstallPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsInstallPath.Location = New System.Drawing.Point(103, 23)
        Me.lblPathsInstallPath.Name = "lblPathsInstallPath"
        Me.lblPathsInstallPath.Size = New System.Drawing.Size(356, 13)
        Me.lblPathsInstallPath.TabIndex = 2
        Me.lblPathsInstallPath.Text = "Install path (sic)"
        '
        'lblPathsExploreInstall
        '
        Me.lblPathsExploreInstall.AutoSize = True
        Me.lblPathsExploreInstall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPathsExploreInstall.Location = New System.Drawing.Point(465, 23)
        Me.lblPathsExploreInstall.Name = "lblPathsExploreInstall"
        Me.lblPathsExploreInstall.Size = New System.Drawing.Size(112, 13)
        Me.lblPathsExploreInstall.TabIndex = 9
        Me.lblPathsExploreInstall.TabStop = True
        Me.lblPathsExploreInstall.Text = "Explore install (sic)"
        '
        'pnlMainContainer
        '
        Me.pnlMainContainer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlMainContainer.Controls.Add(Me.pnlAutoScroll)
        Me.pnlMainContainer.Controls.Add(Me.lblForSize)
        Me.pnlMainContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMainContainer.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainContainer.Name = "pnlMainContainer"
        Me.pnlMainContainer.Size = New System.Drawing.Size(640, 633)
        Me.pnlMainContainer.TabIndex = 4
        '
        'lblForSize
        '
        Me.lblForSize.BackColor = System.Drawing.Color.Transparent
        Me.lblForSize.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblForSize.Enabled = False
        Me.lblForSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblForSize.Location = New System.Drawing.Point(0, 488)
        Me.lblForSize.Name = "lblForSize"
        Me.lblForSize.Size = New System.Drawing.Size(640, 145)
        Me.lblForSize.TabIndex = 4
        Me.lblForSize.Text = "."
        Me.lblForSize.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'MenuInfoContent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnlMainContainer)
        Me.Name = "MenuInfoContent"
        Me.Size = New System.Drawing.Size(640, 633)
        Me.pnlAutoScroll.ResumeLayout(False)
        Me.pnlAutoScroll.PerformLayout()
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.tableLayoutMemInfo.ResumeLayout(False)
        Me.tableLayoutMemInfo.PerformLayout()
        CType(Me.picBoxSysteminfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBoxLogoTool, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBoxRegInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tableLayoutPaths.ResumeLayout(False)
        Me.tableLayoutPaths.PerformLayout()
        Me.pnlMainContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlAutoScroll As System.Windows.Forms.Panel
    Friend WithEvents pnlMainContainer As System.Windows.Forms.Panel

#Region "Language Dependend Controls"
    Friend WithEvents lblToolInfoProductName As System.Windows.Forms.Label
    Friend WithEvents picBoxLogoTool As System.Windows.Forms.PictureBox
    Friend WithEvents lblToolInfoVersion As System.Windows.Forms.Label
    Friend WithEvents lblToolInfoCompanyName As System.Windows.Forms.Label
    Friend WithEvents lblToolInfoCopyright As System.Windows.Forms.Label
    Friend WithEvents lblToolInfo As System.Windows.Forms.Label
    Friend WithEvents lblToolInfoBuildDate As System.Windows.Forms.Label
    Friend WithEvents lblToolInfoDescription As System.Windows.Forms.Label
    Friend WithEvents lblSystemInformation As System.Windows.Forms.Label
    Friend WithEvents lblSystemInfoMemoryInfoHeader As System.Windows.Forms.Label
    Friend WithEvents lblSystemInfoProcessorInfo As System.Windows.Forms.Label
    Friend WithEvents lblSystemInfoFrameworkInfo As System.Windows.Forms.Label
    Friend WithEvents picBoxSysteminfo As System.Windows.Forms.PictureBox
    Friend WithEvents tableLayoutMemInfo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSystemInfoMemAvailable As System.Windows.Forms.Label
    Friend WithEvents lblSystemInfoMemAll As System.Windows.Forms.Label
    Friend WithEvents lblSystemInfoCopyToClipboard As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSystemInfoOsInfo As System.Windows.Forms.Label
    Friend WithEvents lblRegistrationInformation As System.Windows.Forms.Label
    Friend WithEvents lblRegInfoUserName As System.Windows.Forms.Label
    Friend WithEvents lblRegInfoCompanyName As System.Windows.Forms.Label
    Friend WithEvents picBoxRegInfo As System.Windows.Forms.PictureBox
    Friend WithEvents lblRegInfoCompanyNameReg As Label
    Friend WithEvents lblRegInfoActivationScope As Label
    Friend WithEvents lblRegInfoUserNameReg As Label
    Friend WithEvents tableLayoutMain As TableLayoutPanel
    Friend WithEvents tableLayoutPaths As TableLayoutPanel
    Friend WithEvents lblPathsInstallPath As Label
    Friend WithEvents lblPathsInstall As Label
    Friend WithEvents lblPathsExploreTemplates As LinkLabel
    Friend WithEvents lblPathsTemplatesPath As Label
    Friend WithEvents lblPathsTemlates As Label
    Friend WithEvents lblPathsExploreQuestionnaire As LinkLabel
    Friend WithEvents lblPathsQuestionnairePath As Label
    Friend WithEvents lblPathsQuestionnare As Label
    Friend WithEvents lblPathsExploreInstall As LinkLabel
    Friend WithEvents lblPathsInstallScopeText As Label
    Friend WithEvents lblPathsInstallScopeHeader As Label
    Friend WithEvents lblRegInfoFeatures As Label
    Friend WithEvents lbltest As Label
#End Region
    Friend WithEvents lblForSize As Label
End Class
End Namespace
