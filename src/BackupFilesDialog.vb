Public Class BackupFilesDialog
    Private folderPath As String = ""

    Public Sub New(ByVal textToDisplay As String, ByVal folderPath As String)

        ' This call is required by the designer.
        InitializeComponent()
        Call setColors()
        lblTextToDisplay.Text = textToDisplay
        Me.folderPath = folderPath
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    '''<summary>
    ''' Sets the colors and fonts to the colors and fonts saved in the
    ''' settings file or the defualt colors and fonts.
    '''</summary>
    '''
    Private Sub setColors()
        Me.DataBindings.Add(New Binding("BackColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance(), "ControlBackColor"))
        Me.DataBindings.Add(New Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance().FontTool, "Font"))
    End Sub

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnNo_Click(sender As Object, e As EventArgs) Handles btnNo.Click
        ' The designer gives this button DialogResult Cancel; setting No here replaces it, so the
        ' caller can tell No from Cancel.
        Me.DialogResult = DialogResult.No
        Me.Close()
    End Sub

    Private Sub btnOpenFolder_Click(sender As Object, e As EventArgs) Handles btnOpenFolder.Click
        ' With no folder path given, the button does nothing.
        If String.IsNullOrEmpty(folderPath) = False Then
            Try
                Dim PathToExplorer As String = Environment.SystemDirectory
                ' Drops the last folder from the system directory, for example
                ' "C:\Windows\System32" becomes "C:\Windows", where explorer.exe is started.
                PathToExplorer = PathToExplorer.Substring(0, PathToExplorer.LastIndexOf("\"c))
                System.Diagnostics.Process.Start(PathToExplorer & "\explorer.exe", folderPath)
            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
