Imports System.Drawing
Imports System.ComponentModel
Imports Torrelio.QuestTool.ToolSettings


Public NotInheritable Class hmssplash

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Must follow InitializeComponent, because the labels it styles exist only after the
        ' designer code creates them.
        setColors()
    End Sub

    Private Sub setColors()
        Me.BackColor = ColorManager.Instance().ControlBackColor
        Me.Font = ColorManager.Instance().FontTool.Font
        Me.ApplicationTitle.Font = ColorManager.Instance().FontMenuCaption.Font
        Me.Version.Font = ColorManager.Instance().FontTool.Font
        Me.Copyright.Font = ColorManager.Instance().FontTool.Font
    End Sub

    Private Sub hmssplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the title of the dialog.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        ' Any failure to load the image is swallowed, so the panel keeps its plain back color.
        Try
            MainLayoutPanel.BackgroundImage = System.Drawing.Image.FromFile(Application.StartupPath + "\" + "SplashScreen.jpg")
        Catch ex As Exception

        End Try
        Dim versionString As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build
        Me.Version.Text = versionString

        Me.Copyright.Text = My.Application.Info.Copyright

    End Sub

    Private Sub MainLayoutPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MainLayoutPanel.Paint

    End Sub
End Class
