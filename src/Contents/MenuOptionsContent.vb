' Provides the options page of the ribbon application menu, which hosts five settings panels and
' shows one of them at a time in a container, chosen by a column of radio buttons. The public
' constructor builds each panel once and checks the appearance button, so that panel appears
' first. initSettings reloads every panel from the current settings and decides which optional
' buttons are visible. Applying compares each control with the stored user settings and calls the
' matching GUI module only for values that differ; it then rebuilds the questionnaire path list
' and closes the menu. Reset only reloads the panels.
Imports System.ComponentModel
Imports Torrelio.Activation
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Contents.MenuParts
Imports Torrelio.QuestTool.SupportingControls
Imports Torrelio.QuestTool.ToolSettings


Namespace Contents
Public Class MenuOptionsContent

    ''' <summary>
    ''' Set by the public constructor and passed to the appearance and questionnaire-path panels;
    ''' apply uses it at the end to close the ribbon application menu.
    ''' </summary>
    Private _mainWindowRef As MainWindow = Nothing
    ''' <summary>
    ''' Each panel is created once and reused; setContent moves the same instance in and out of the
    ''' container, so edits survive switching between panels until reset reloads them.
    ''' </summary>
    Private _LangSettings As MenuParts.LanguageSettings = Nothing
    Private _Appearance As MenuParts.Appearance = Nothing
    Private _QuestionnairePaths As MenuParts.QuestionnairePaths = Nothing
    Private _PasswordSettings As MenuParts.PasswordSettings = Nothing
    Private _NoteDescSettings As MenuParts.NoteDescSettings = Nothing
    ''' <summary>
    ''' Set to True by apply when the GUI language selection differs from the current one; nothing
    ''' in this class clears it.
    ''' </summary>
    Public Property ShowToolLanguagesMsgBox As Boolean


#Region "Initialization"

    ''' <summary>
    ''' Reachable only through Me.New from the public constructor. It replaces the default control
    ''' background with Transparent so the parent shows through, then binds the link colors.
    ''' </summary>
    Private Sub New()

        InitializeComponent()

        If (BackColor = SystemColors.Control) Then
            BackColor = Color.Transparent
        End If

        setColors()

    End Sub

    Private Sub setColors()

        ' Binds LinkColor to ColorManager's SettingLinkColor, so both links follow colour changes.
        ' Each call adds another binding, so this runs once per instance.
        Me.linkLabelApplyChanges.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance(), "SettingLinkColor"))
        Me.linkLabelReset.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance(), "SettingLinkColor"))

    End Sub

    Public Sub New(ByRef mainWindowRef As MainWindow)
        Me.New()

        _mainWindowRef = mainWindowRef

        _LangSettings = New MenuParts.LanguageSettings()
        _Appearance = New MenuParts.Appearance()
        _Appearance.setMainWindowRef(_mainWindowRef)


        _QuestionnairePaths = New MenuParts.QuestionnairePaths()
        _QuestionnairePaths.setMainWindowRef(_mainWindowRef)

        _PasswordSettings = New MenuParts.PasswordSettings()

        _NoteDescSettings = New MenuParts.NoteDescSettings()

        ' Checking this raises its CheckedChanged handler, which calls setContent, so the
        ' appearance panel is visible before initSettings runs.
        radioButtonAppearance.Checked = True

    End Sub

    Public Sub initSettings()
        _LangSettings.initSettings()
        _Appearance.initSettings()
        _PasswordSettings.initSettings()
        _NoteDescSettings.initSettings()

        ' Both optional buttons are hidden first. Questionnaires is then always shown again.
        ' Password becomes visible only when an assessment is loaded and activation allows saving
        ' with a password.
        radioButtonQuestionnaires.Visible = False
        radioButtonPassword.Visible = False

        radioButtonQuestionnaires.Visible = True
        _QuestionnairePaths.initSettings()

        If (Not IsNothing(AssessmentTool.Assessment) AndAlso ActivationFeatures.FeatureCanSaveFilesWithPassword) Then
            radioButtonPassword.Visible = True
            _PasswordSettings.initSettings()
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Selecting the panel gives it focus, which WinForms uses to send mouse-wheel scrolling to the
    ''' focused control.
    ''' </summary>
    Private Sub pnlAutoScroll_MouseEnter(sender As Object, e As EventArgs) Handles pnlAutoScroll.MouseEnter
        Me.pnlAutoScroll.Select()
    End Sub

#Region "Radio Buttons Changed"

    ''' <summary>
    ''' Controls.Clear removes the previous panel without disposing it, so it can be shown again
    ''' later. Passing Nothing leaves the container empty and the highlighter transparent. Otherwise
    ''' the highlighter takes the language button's CheckedBackColor, whichever panel is shown.
    ''' </summary>
    Private Sub setContent(ByVal content As Control)
        Me.pnlMenuHighlighter.BackColor = Color.Transparent
        Me.pnlOptionsContainer.Controls.Clear()
        If (Not IsNothing(content)) Then
            pnlOptionsContainer.Controls.Clear()
            pnlOptionsContainer.Controls.Add(content)
            content.Dock = DockStyle.Fill
            Me.pnlMenuHighlighter.BackColor = radioButtonLanguage.FlatAppearance.CheckedBackColor

            content.Focus()
        End If
    End Sub

    Private Sub radioButtonLanguage_CheckedChanged(sender As Object, e As EventArgs) Handles radioButtonLanguage.CheckedChanged
        ' CheckedChanged fires both on the button losing its check and on the one gaining it; only
        ' the newly checked button swaps content, which avoids a second swap.
        If DirectCast(sender, RadioButton).Checked Then

            setContent(_LangSettings)
        End If
    End Sub

    Private Sub radioButtonAppearance_CheckedChanged(sender As Object, e As EventArgs) Handles radioButtonAppearance.CheckedChanged
        If DirectCast(sender, RadioButton).Checked Then

            setContent(_Appearance)
        End If
    End Sub


    Private Sub radioButtonPassword_CheckedChanged(sender As Object, e As EventArgs) Handles radioButtonPassword.CheckedChanged
        If DirectCast(sender, RadioButton).Checked Then

            setContent(_PasswordSettings)
        End If
    End Sub

    Private Sub radioButtonQuestionnaires_CheckedChanged(sender As Object, e As EventArgs) Handles radioButtonQuestionnaires.CheckedChanged
        If DirectCast(sender, RadioButton).Checked Then

            setContent(_QuestionnairePaths)
        End If
    End Sub

    Private Sub radioButtonNoteDesc_CheckedChanged(sender As Object, e As EventArgs) Handles radioButtonNoteDesc.CheckedChanged
        If DirectCast(sender, RadioButton).Checked Then
            setContent(_NoteDescSettings)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Each setting group is compared with its stored value and applied only when it differs. The
    ''' exceptions are the questionnaire paths and the visual style, which are rewritten every time.
    ''' The language and note combos are cast without a null check, so each needs a selected item.
    ''' </summary>
    Private Sub linkLabelApplyChanges_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLabelApplyChanges.LinkClicked
        Dim comboBoxItem As ComboBoxItem

#Region "Language Settings"
        comboBoxItem = DirectCast(_LangSettings.cmbToolLanguage.SelectedItem, ComboBoxItem)

        If (Not ToolSettings.ToolConfiguration.CurrentToolLanguage.GuiLanguageId.Equals(comboBoxItem.Id)) Then

            ' The current culture tag is kept when it shares the first two letters of the chosen
            ' id. For example, culture "de-AT" with selection "de-DE" stores "de-AT", while
            ' culture "en-US" with "de-DE" stores "de-DE". Substring(0, 2) needs an id of at least
            ' two characters.
            Dim langToSetInRegeditUserScope As String = My.Application.Culture.IetfLanguageTag
            If (langToSetInRegeditUserScope.StartsWith(comboBoxItem.Id.Substring(0, 2))) Then
            Else
                langToSetInRegeditUserScope = comboBoxItem.Id
            End If

            ' The choice is stored in memory and persisted under the GUI language key. The running
            ' GUI is not switched here; only the message-box flag is raised.
            AssessmentTool.UserSettings.GuiLanguage = langToSetInRegeditUserScope
            AssessmentTool.SaveUserSetting(RegistryName.KeyGuiLanguage, langToSetInRegeditUserScope)

            Me.ShowToolLanguagesMsgBox = True


        End If

#Region "Spelling language"
        ' A disabled spelling or assessment combo is skipped entirely, even if its selection
        ' differs.
        If (_LangSettings.cmbSpellCheckerLanguage.Enabled) Then
            comboBoxItem = DirectCast(_LangSettings.cmbSpellCheckerLanguage.SelectedItem, ComboBoxItem)
            If (Not AssessmentTool.UserSettings.SpellingLanguage.Equals(comboBoxItem.Id)) Then
                FillInGui.switchSpellingLanguage(comboBoxItem.Id)
            End If
        End If
#End Region

#Region "Assessment language"
        If (_LangSettings.cmbAssessmentLanguage.Enabled) Then
            comboBoxItem = DirectCast(_LangSettings.cmbAssessmentLanguage.SelectedItem, ComboBoxItem)
            If (Not AssessmentConfiguration.CurrentAssessmentLanguageId.Equals(comboBoxItem.Id)) Then
                MainWindowGui.languageChanged(comboBoxItem, Nothing)
            End If
        End If
#End Region

#End Region


#Region "Appearance"

        Dim boolToCheckForToolBarAligment As Boolean = _Appearance.chkBoxToolBarRightAligned.Checked
        ' Boolean settings are stored as strings and compared with Boolean.ToString
        ' ("True"/"False") using case-sensitive Equals. A stored value with different casing
        ' therefore always counts as changed.
        If (Not AssessmentTool.UserSettings.NotesToolBarMenuAlignment.Equals(boolToCheckForToolBarAligment.ToString)) Then
            MainWindowGui.changeToolBarAlignment(boolToCheckForToolBarAligment)
        End If

        Dim boolToCheckForSplitScreen As Boolean = _Appearance.chkBoxUseSplitScreen.Checked
        If (Not AssessmentTool.UserSettings.ShowSplitScreen.Equals(boolToCheckForSplitScreen.ToString)) Then
            FillInGui.switchShowSplitScreen(boolToCheckForSplitScreen)
        End If

        Dim boolToCheckForUsingFixColor As Boolean = _Appearance.chkBoxFixColorForNotes.Checked
        ' Unlike the other appearance options, the fixed-colour setting is written here directly:
        ' in memory and via ChangedUserSetting.
        If (Not AssessmentTool.UserSettings.FixedColorForNotes = boolToCheckForUsingFixColor.ToString) Then
            AssessmentTool.UserSettings.FixedColorForNotes = boolToCheckForUsingFixColor.ToString
            ChangedUserSetting(RegistryName.KeyFixedColorForNotes, boolToCheckForUsingFixColor.ToString)
        End If

        Dim boolToCheckForFQDAcronyms As Boolean = _Appearance.chkShowAcronymInFQDCharts.Checked
        If (Not AssessmentTool.UserSettings.ShowAcronymForFQDCharts.Equals(boolToCheckForFQDAcronyms.ToString)) Then
            AnalyzeGui.switchShowAcronymForFQDCharts(boolToCheckForFQDAcronyms)
        End If

        Dim boolToCheckForChartingOnlyMaxCL As Boolean = _Appearance.chkShowOnlyToMaxCL.Checked
        If (Not AssessmentTool.UserSettings.ChartingOnlyToMaxCL.Equals(boolToCheckForChartingOnlyMaxCL.ToString)) Then
            AnalyzeGui.onlyShowToMaxCL(boolToCheckForChartingOnlyMaxCL)
        End If

#End Region

#Region "Note/Description"

        ' The stored choices are radio-button names. If no button in a panel is checked, the
        ' gathered name stays "" and counts as a change.
        Dim selectedDescNameOfSettingsInRegedit As String = _NoteDescSettings.currentSelectedDescName
        Dim selectedNotesNameOfSettingsInRegedit As String = _NoteDescSettings.currentSelectedNotesName

        Dim selectedDescName As String = ""
        Dim selectedNotesName As String = ""

        Dim ctrl As Control

        For Each ctrl In _NoteDescSettings.pnlDescFonts.Controls
            If (TypeOf (ctrl) Is RadioButton) Then
                Dim radioButtonDescFontSize As RadioButton = DirectCast(ctrl, RadioButton)
                If (radioButtonDescFontSize.Checked) Then
                    selectedDescName = radioButtonDescFontSize.Name
                End If
            End If
        Next

        For Each ctrl In _NoteDescSettings.pnlNotesFonts.Controls
            If (TypeOf (ctrl) Is RadioButton) Then
                Dim radioButtonDescFontSize As RadioButton = DirectCast(ctrl, RadioButton)
                If (radioButtonDescFontSize.Checked) Then
                    selectedNotesName = radioButtonDescFontSize.Name
                End If
            End If
        Next

        If (Not selectedDescNameOfSettingsInRegedit.Equals(selectedDescName)) Then

            Dim fontSize As String = ""

            ' Description sizes map extra large to very small as +2 to -2. A name matching no case
            ' leaves fontSize as "".
            Select Case selectedDescName
                Case _NoteDescSettings.optDescExtraLarge.Name
                    fontSize = "+2"
                Case _NoteDescSettings.optDescLarge.Name
                    fontSize = "+1"
                Case _NoteDescSettings.optDescNormal.Name
                    fontSize = "0"
                Case _NoteDescSettings.optDescSmall.Name
                    fontSize = "-1"
                Case _NoteDescSettings.optDescVerySmall.Name
                    fontSize = "-2"
            End Select

            NotesDescFontSizes.changeDescriptionsFontSize(fontSize, False)
        End If


        If (Not selectedNotesNameOfSettingsInRegedit.Equals(selectedNotesName)) Then

            Dim fontSize As String = ""

            ' The notes scale is shifted one step up from the description scale: normal is +1 here
            ' versus 0 for descriptions, so extra large becomes +3.
            Select Case selectedNotesName
                Case _NoteDescSettings.optNotesExtraLarge.Name
                    fontSize = "+3"
                Case _NoteDescSettings.optNotesLarge.Name
                    fontSize = "+2"
                Case _NoteDescSettings.optNotesNormal.Name
                    fontSize = "+1"
                Case _NoteDescSettings.optNotesSmall.Name
                    fontSize = "0"
                Case _NoteDescSettings.optNotesVerySmall.Name
                    fontSize = "-1"
            End Select

            NotesDescFontSizes.changeUserFieldsFontSize(fontSize, False)

        End If

        ' The description and notes intensity combos are checked separately. Each one that changed
        ' hands its own selected item to checkIntensityChanged.
        comboBoxItem = CType(_NoteDescSettings.cmbDescShowInformation.SelectedItem, ComboBoxItem)
        If (Not AssessmentTool.UserSettings.DescriptionIntensity.Equals(comboBoxItem.Id)) Then
            checkIntensityChanged(comboBoxItem, Nothing)
        End If

        comboBoxItem = CType(_NoteDescSettings.cmbNotesShowInformation.SelectedItem, ComboBoxItem)
        If (Not AssessmentTool.UserSettings.NotesIntensity.Equals(comboBoxItem.Id)) Then
            checkIntensityChanged(comboBoxItem, Nothing)
        End If

#End Region

#Region "Questionnaire Paths"
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = _QuestionnairePaths.flexGridQuestionnaireList

        ' The list is cleared and fully rebuilt from the grid on every apply, even when nothing in
        ' the grid changed.
        AssessmentTool.UserSettings.QuestionnairePaths.Clear()

        ' Reading starts at row 1, or at row 2 when this is not the master tool, so those leading
        ' rows are never copied. For example, a non-master grid of 5 rows yields rows 2 to 4,
        ' three items.
        Dim rowIndex As Integer = 1
        If QuestToolConstants.IsMasterTool = False Then rowIndex += 1

        For rowIndex = rowIndex To grid.Rows.Count - 1
            Dim questPath As QuestPathItem = New QuestPathItem()
            Dim name As String = ""
            Dim path As String = ""
            Dim isDefault As Boolean = False

            ' Empty cells give an empty name or path and a non-default entry. CBool throws on a
            ' default cell value it cannot convert.
            If (Not IsNothing(grid.Item(rowIndex, 0))) Then
                name = grid.Item(rowIndex, 0).ToString
            End If

            If (Not IsNothing(grid.Item(rowIndex, 1))) Then
                path = grid.Item(rowIndex, 1).ToString
            End If

            If (Not IsNothing(grid.Item(rowIndex, 2))) Then
                Dim tmp As Object = grid.Item(rowIndex, 2)
                isDefault = CBool(tmp)
            End If

            questPath.Name = name
            questPath.Path = path
            questPath.IsDefault = isDefault

            AssessmentTool.UserSettings.QuestionnairePaths.Add(questPath)
        Next

        ' The rebuilt list is saved first, and only then is the default questionnaire path
        ' refreshed from it.
        MainWindowModule.saveQuestionnairePathList()
        updateDefaultQuestPath()

#End Region

#Region "Windows Style"
        ' The visual style is applied unconditionally, so the same style is reapplied even when
        ' unchanged.
        Dim visualStyle As String = CType(_Appearance.cmbWindowStyles.SelectedItem, String)
        MainWindowGui.changeVisualStyle(visualStyle)
#End Region

        _mainWindowRef.ribbonApplicationMenu.DroppedDown = False

    End Sub

    ''' <summary>
    ''' Discards unapplied edits by reloading every panel from the current settings; stored settings
    ''' are not touched.
    ''' </summary>
    Private Sub linkLabelReset_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLabelReset.LinkClicked
        initSettings()
    End Sub
End Class
End Namespace
