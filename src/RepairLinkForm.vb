' A dialog that collects a folder path and an include-subfolders flag, which the caller reads
' through the two public properties after it closes. On load, the path is prefilled with the
' directory of the current assessment's file. The link label opens a folder browser whose OK
' result replaces the path. Back color, link color and font are data-bound to the shared
' ColorManager instance. The OK and Cancel handlers set DialogResult, which closes a modally shown
' form.
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.ToolSettings

Public Class RepairLinkForm

#Region "Construction"
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        setColors()
    End Sub

    Private Sub setColors()
        DataBindings.Add(New Binding("BackColor", ColorManager.Instance(), "ControlBackColor"))
        linkLabelSelect.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance(), "SettingLinkColor"))
        ' The font binds to the FontTool object's Font rather than to ColorManager itself.
        DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "Font"))
    End Sub
#End Region


#Region "properties"

    ''' <summary>
    ''' Follows the checkbox through its CheckedChanged handler; setting the property does not
    ''' update the checkbox.
    ''' </summary>
    Dim pIncludeSubFolders As Boolean = False

    Public Property IncludeSubFolders() As Boolean
        Get
            Return pIncludeSubFolders
        End Get
        Set(value As Boolean)
            pIncludeSubFolders = value
        End Set
    End Property

    ''' <summary>
    ''' No separate field: the text box is the storage, so typed text and this property are the same
    ''' value.
    ''' </summary>
    Public Property FolderPath() As String
        Get
            Return txtPathToDir.Text
        End Get
        Set(value As String)
            txtPathToDir.Text = value
        End Set
    End Property

#End Region

#Region "Events"
    Private Sub RepairLinkForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dir As String

        ' Without an assessment, only a debug message is logged and the path stays empty.
        If  AssessmentTool Is Nothing OrElse AssessmentTool.Assessment Is Nothing Then
            Logger.log(Me).Debug("Cannot open RepairLinkForm. Close it")
            Return
        End If

        If Not (String.IsNullOrEmpty(AssessmentTool.Assessment.AssessmentPath)) Then
            dir = AssessmentTool.Assessment.AssessmentPath
            ' Keeps the folder part, e.g. "C:\Work\a.xml" becomes "C:\Work".
            dir = IO.Path.GetDirectoryName(dir)
            FolderPath = dir
        End If

    End Sub



    Private Sub linkLabelSelect_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLabelSelect.LinkClicked
        Dim res As DialogResult

        Dim fso As FolderBrowserDialog = New FolderBrowserDialog

        'set selected path in directory dialog, if it is a valid directory
        If Not String.IsNullOrEmpty(FolderPath) AndAlso IO.Directory.Exists(FolderPath) Then
            fso.SelectedPath = FolderPath
        End If

        Dim newFolder As String = ""
        'show choosing the directory dialog
        res = fso.ShowDialog()
        ' Any other result leaves newFolder empty, so the path is unchanged.
        Select Case res
            Case Windows.Forms.DialogResult.OK
                newFolder = fso.SelectedPath
            Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
                Return
        End Select

        If Not String.IsNullOrEmpty( newFolder) Then
            FolderPath = newFolder
        End If
    End Sub

    Private Sub chkIncludeSubFolders_CheckedChanged(sender As Object, e As EventArgs) Handles chkIncludeSubFolders.CheckedChanged
        Dim chk As CheckBox = CType(sender, CheckBox)
        IncludeSubFolders = chk.Checked
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs)
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        DialogResult = DialogResult.OK
    End Sub


#End Region

End Class
