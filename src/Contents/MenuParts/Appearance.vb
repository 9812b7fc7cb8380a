' Provides the appearance settings panel shown in the ribbon application menu. Its link colors and
' header fonts are bound to the shared color manager instance, and its combo box lists the loaded
' color scheme names. initSettings copies the current user settings into the checkboxes, color
' buttons and combo box. setMainWindowRef supplies the main window so that handlers can close the
' ribbon menu. Picked colors are stored as "R,G,B" strings and persisted through
' ChangedUserSetting, while the reset and reload links rebuild the colors through the color
' manager and reapply the window visual style.
Namespace Contents.MenuParts
Public Class Appearance

    ''' <summary>
    ''' Stays Nothing until setMainWindowRef is called. The color dialogs still open without it, but
    ''' the reset and reload links then do nothing at all.
    ''' </summary>
    Private _mainWindowRef As MainWindow = Nothing
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' These helpers run after InitializeComponent because they touch controls that the
        ' designer code creates.
        setColors()
        setResources()
        initWindowStyles()

    End Sub
    Private Sub setColors()
        ' All three link labels bind LinkColor to the same SettingLinkColor property of the shared
        ' manager instance, so they take their color from one source.
        Me.linkLabelSetBgColorProcessControls.DataBindings.Add(New Windows.Forms.Binding("LinkColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance, "SettingLinkColor"))
        Me.linkLabelResetDefaultColors.DataBindings.Add(New Windows.Forms.Binding("LinkColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance, "SettingLinkColor"))
        Me.linkLabelReloadFromFile.DataBindings.Add(New Windows.Forms.Binding("LinkColor", Torrelio.QuestTool.ToolSettings.ColorManager.Instance, "SettingLinkColor"))

        ' The binding source is the FontMenuCaption object, not the manager itself, so the header
        ' font comes from that object's own Font property.
        Me.lblHeader.DataBindings.Add(New Windows.Forms.Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance().FontMenuCaption, "Font"))
        Me.lblHeaderAnalyze.DataBindings.Add(New Windows.Forms.Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance().FontMenuCaption, "Font"))
        Me.lblHeaderThird.DataBindings.Add(New Windows.Forms.Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance().FontMenuCaption, "Font"))
    End Sub
    Public Sub setMainWindowRef(mainWindowRef As MainWindow)
        Me._mainWindowRef = mainWindowRef
    End Sub
    Private Sub setResources()
        ' The first header joins two resource strings with " / ", and lblHeaderThird keeps
        ' whatever text it already has.
        Me.lblHeader.Text = My.Resources.guiTextPrepare & " / " & My.Resources.guiTextFillIn
        Me.lblHeaderAnalyze.Text = My.Resources.guiTextAnalyze
    End Sub
    Private Sub initWindowStyles()
        ' Clearing first keeps repeated calls, such as the one from initSettings, from adding
        ' every scheme name twice.
        Me.cmbWindowStyles.Items.Clear()
        Dim tmp As String

        For Each tmp In Torrelio.QuestTool.ToolSettings.ColorManager.getLoadedColorSchemeNames()
            Me.cmbWindowStyles.Items.Add(tmp)
        Next
    End Sub
    ''' <summary>
    ''' Reads the stored user settings into the controls, and rebuilds the scheme list before
    ''' selecting the current scheme in it.
    ''' </summary>
    Public Sub initSettings()
        switchOptionsForDifferentTools()

        Me.chkBoxToolBarRightAligned.Checked = AssessmentTool.UserSettings.NotesToolBarMenuAlignment
        Me.chkBoxUseSplitScreen.Checked = AssessmentTool.UserSettings.ShowSplitScreen

        Me.chkBoxFixColorForNotes.Checked = AssessmentTool.UserSettings.FixedColorForNotes

        Me.chkShowAcronymInFQDCharts.Checked = AssessmentTool.UserSettings.ShowAcronymForFQDCharts

        Me.chkShowOnlyToMaxCL.Checked() = AssessmentTool.UserSettings.ChartingOnlyToMaxCL

        ' The setting is an "R,G,B" string such as "200,230,255"; the three parts are converted
        ' implicitly to integers for a fully opaque color, so the string needs at least three
        ' parts.
        Dim cotmp As String() = AssessmentTool.UserSettings.ControlObjectiveBackgroundColor.Split(",")
        Me.btnProcessControlsBackColor.BackColor = Color.FromArgb(255, cotmp(0), cotmp(1), cotmp(2))

        Dim stdtmp As String() = AssessmentTool.UserSettings.StandardTextBoxColor.Split(",")
        Me.btnStdTextBoxColor.BackColor = Color.FromArgb(255, stdtmp(0), stdtmp(1), stdtmp(2))

        initWindowStyles()
        Me.cmbWindowStyles.SelectedItem = Torrelio.QuestTool.ToolSettings.ColorManager.Instance().ColorSchemaName

    End Sub

    Private Sub switchOptionsForDifferentTools()
        ' Only an assembly whose name starts with this prefix shows the control-objective
        ' background option; every other build hides both controls.
        If My.Application.Info.AssemblyName.StartsWith("SPiCE121_ITGovernance") Then
            Me.linkLabelSetBgColorProcessControls.Visible = True
            Me.btnProcessControlsBackColor.Visible = True
        Else
            Me.linkLabelSetBgColorProcessControls.Visible = False
            Me.btnProcessControlsBackColor.Visible = False
        End If
    End Sub


    Private Sub btnStdTextBoxColor_Click(sender As Object, e As EventArgs) Handles btnStdTextBoxColor.Click
        setStdTextBoxColor()
    End Sub

    Private Sub btnProcessControlsBackColor_Click(sender As Object, e As EventArgs) Handles btnProcessControlsBackColor.Click
        setControlObjectiveColor()
    End Sub
    Private Sub linkLabelSetBgColorProcessControls_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLabelSetBgColorProcessControls.LinkClicked
        setControlObjectiveColor()
    End Sub
    ''' <summary>
    ''' Shared by the button and the link label, so both open the same picker, seeded with the
    ''' button's current color.
    ''' </summary>
    Private Sub setControlObjectiveColor()
        ' Closes the dropped-down ribbon menu before the modal dialog opens, and only when a main
        ' window has been supplied.
        If IsNothing(Me._mainWindowRef) = False Then
            Me._mainWindowRef.ribbonApplicationMenu.DroppedDown = False
        End If
        Dim tmpForm As SetColorsForm = New SetColorsForm(Me.btnProcessControlsBackColor.BackColor, My.Resources.setColorInfoTextControlObjective, Torrelio.QuestTool.Constants.ImageNameConstants.getImage("highlight.png"))
        ' Any result other than OK or Yes leaves both the button and the settings unchanged, and
        ' the dialog is disposed either way.
        Select Case tmpForm.ShowDialog
            Case DialogResult.OK, DialogResult.Yes
                Me.btnProcessControlsBackColor.BackColor = tmpForm.MbColorPickerButton1.PickedColor

                ' A pick of (200,230,255) becomes "200,230,255". Comparing it with the stored
                ' string means that re-picking the same color neither persists nor rebuilds
                ' anything.
                Dim tmpNewColor = String.Concat(New String() {Me.btnProcessControlsBackColor.BackColor.R.ToString(), ",", Me.btnProcessControlsBackColor.BackColor.G.ToString(), ",", Me.btnProcessControlsBackColor.BackColor.B.ToString()})
                If tmpNewColor.Equals(AssessmentTool.UserSettings.ControlObjectiveBackgroundColor) = False Then
                    AssessmentTool.UserSettings.ControlObjectiveBackgroundColor = tmpNewColor
                    ChangedUserSetting(RegistryName.KeyControlObjectiveBackgroundColor, AssessmentTool.UserSettings.ControlObjectiveBackgroundColor)
                    ' The prepare and fill-in trees are rebuilt only while an assessment is
                    ' loaded, so that they pick up the new background.
                    If IsNothing(AssessmentTool.Assessment) = False Then
                        FlexGridGui.resetPrepareTrees()
                        FlexGridGui.resetFillInTrees()
                    End If
                End If

        End Select
        tmpForm.Dispose()
    End Sub
    Private Sub setStdTextBoxColor()
        If IsNothing(Me._mainWindowRef) = False Then
            Me._mainWindowRef.ribbonApplicationMenu.DroppedDown = False
        End If
        Dim tmpForm As SetColorsForm = New SetColorsForm(Me.btnStdTextBoxColor.BackColor, My.Resources.setColorInfoTextStdTextBoxColor, Torrelio.QuestTool.Constants.ImageNameConstants.getImage("forecolor.png"))
        Select Case tmpForm.ShowDialog
            Case DialogResult.OK, DialogResult.Yes
                Dim tmpColor As Color = tmpForm.MbColorPickerButton1.PickedColor
                Me.btnStdTextBoxColor.BackColor = tmpColor

                ' Follows the same pattern as the control-objective color: the "R,G,B" string is
                ' saved and persisted only when it differs from the stored value.
                If String.Concat({Me.btnStdTextBoxColor.BackColor.R.ToString(), _
                              ",", Me.btnStdTextBoxColor.BackColor.G.ToString(), _
                              ",", Me.btnStdTextBoxColor.BackColor.B.ToString()}).Equals _
                   (AssessmentTool.UserSettings.StandardTextBoxColor) = False Then

                    AssessmentTool.UserSettings.StandardTextBoxColor = String.Concat({Me.btnStdTextBoxColor.BackColor.R.ToString(), _
                                                                             ",", Me.btnStdTextBoxColor.BackColor.G.ToString(), _
                                                                             ",", Me.btnStdTextBoxColor.BackColor.B.ToString()})
                    ChangedUserSetting(RegistryName.KeyStandardTextBoxColor, AssessmentTool.UserSettings.StandardTextBoxColor)
                End If

                ' Confirming this dialog also saves the fixed-color-for-notes checkbox. It is
                ' stored as Boolean.ToString, "True" or "False", and compared as a string.
                Dim tmpBool As Boolean = Me.chkBoxFixColorForNotes.Checked

                If AssessmentTool.UserSettings.FixedColorForNotes <> tmpBool.ToString Then
                    AssessmentTool.UserSettings.FixedColorForNotes = tmpBool.ToString
                    ChangedUserSetting(RegistryName.KeyFixedColorForNotes, tmpBool.ToString)
                End If

        End Select
        tmpForm.Dispose()
    End Sub

    Private Sub linkLabelResetDefaultColors_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLabelResetDefaultColors.LinkClicked

        If IsNothing(Me._mainWindowRef) = False Then
            Me._mainWindowRef.ribbonApplicationMenu.DroppedDown = False
            ' The reset runs only if the question box returns OK or Yes.
            Dim confirmMsg As System.Windows.Forms.DialogResult = MessageBoxes.showQuestionMessageBox(My.Resources.msgResetColorSchemes, My.Resources.msgResetColorSchemesHeader)
            If confirmMsg = Windows.Forms.DialogResult.OK OrElse confirmMsg = Windows.Forms.DialogResult.Yes Then
                ' Writes the initial color schemes first. They are reloaded, and the window visual
                ' style is reapplied, only when the assessment tool and its user settings exist.
                Torrelio.QuestTool.ToolSettings.ColorManager.saveInitialAll()
                If IsNothing(AssessmentTool) = False AndAlso IsNothing(AssessmentTool.UserSettings) = False Then
                    Torrelio.QuestTool.ToolSettings.ColorManager.loadAll()
                    MainWindowGui.changeVisualStyle(AssessmentTool.UserSettings.WindowVisualStyle)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the reset, this link saves nothing: it only reloads the schemes and reapplies the
    ''' stored visual style.
    ''' </summary>
    Private Sub linkLabelReloadFromFile_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLabelReloadFromFile.LinkClicked

        If IsNothing(Me._mainWindowRef) = False Then
            Me._mainWindowRef.ribbonApplicationMenu.DroppedDown = False
            If IsNothing(AssessmentTool) = False AndAlso IsNothing(AssessmentTool.UserSettings) = False Then
                Torrelio.QuestTool.ToolSettings.ColorManager.loadAll()
                MainWindowGui.changeVisualStyle(AssessmentTool.UserSettings.WindowVisualStyle)
            End If
        End If
    End Sub
End Class
End Namespace
