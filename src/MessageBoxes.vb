Imports Torrelio.QuestTool.ToolSettings

''' <summary>
''' The program's standard message boxes. Each shows the tool name as its caption unless a caption
''' is given.
''' </summary>
Public Module MessageBoxes

    Public Sub showErrorMessageBox(ByVal message As String)
        MessageBox.Show(message, ToolConfiguration.ToolName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Sub showInfoMessageBox(ByVal message As String)
        MessageBox.Show(message, ToolConfiguration.ToolName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Sub showInfoMessageBox(ByVal message As String, ByVal caption As String)
        MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Asks with Yes, No and Cancel unless other buttons are given, and returns the answer.
    ''' </summary>
    Public Function showQuestionMessageBox(ByVal message As String, ByVal caption As String) As DialogResult
        Return showQuestionMessageBox(message, caption, MessageBoxButtons.YesNoCancel)
    End Function

    Public Function showQuestionMessageBox(ByVal message As String, ByVal caption As String, ByVal buttons As MessageBoxButtons) As DialogResult
        Return MessageBox.Show(message, caption, buttons, MessageBoxIcon.Question)
    End Function

    ''' <summary>
    ''' Tells that the demo version does not offer this.
    ''' </summary>
    Public Sub showDemoVersionMessageBox()
        MessageBox.Show(My.Resources.Resources.demoNotificationText, My.Resources.Resources.demoNotificationCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

End Module
