' Collects the settings for merging another assessment file into the current one, in either an
' automatic or a step-by-step mode. On load it fills the two scope combo boxes and restores every
' control from AssessmentTool.UserSettings.Merging. Each merge or cancel button, and closing the
' form, runs saveUserSettings, which writes the control state back into that object and passes
' each value to ChangedUserSetting. The CheckedChanged and SelectedIndexChanged handlers enable or
' disable dependent options. TextChanged on the path box enables the merge buttons only for an
' existing file whose path differs from the current assessment's.
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Merging.MergeOptions
Imports System.IO

Public Class MergeOptionsForm
    ''' <summary>
    ''' Holds the mode of the last merge button pressed; it stays AutomaticMerge if neither was
    ''' pressed. The caller reads it through MergeType once the dialog returns OK.
    ''' </summary>
    Private pMergeType As MergeTypes = MergeTypes.AutomaticMerge
    Public ReadOnly Property MergeType As MergeTypes
        Get
            Return pMergeType
        End Get
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Bindings need the designer-created controls, so this must run after InitializeComponent.
        setColors()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub setColors()
        ' The form and both tabs take ControlBackColor from ColorManager.Instance through data
        ' bindings instead of designer values.
        Me.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "ControlBackColor"))

        tabAutomaticMerge.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "ControlBackColor"))
        tabStepByStepMerge.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "ControlBackColor"))

        ' The three info labels take the header colour instead of the control colour.
        lblInfoGeneralQuestions.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "ControlHeaderBackColor"))
        lblInfoPriority.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "ControlHeaderBackColor"))
        lblInfoStepByStep.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "ControlHeaderBackColor"))

        ' The font comes from the FontTool object, not from ColorManager.Instance itself.
        Me.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "Font"))
    End Sub

    ''' <summary>
    ''' Settings are also saved when the form is closed from the title bar. After a button click
    ''' they are written twice with the same values.
    ''' </summary>
    Private Sub MergeOptionsForm_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        saveUserSettings()
    End Sub

    ''' <summary>
    ''' Only these captions come from resources; all other control texts keep their designer values.
    ''' </summary>
    Private Sub setTextFromResources()
        grpBoxOptionsForProcess.Text = My.Resources.mergeOptionsGrpBoxHeader
        chkOnlyWhenFirstIsEmpty.Text = My.Resources.mergeOptionsOnlyWhenFirstEmpty
        chkAppenUserValuesToFirstProcess.Text = My.Resources.mergeOptionsAppendUserValuesText

        lblInfoStepByStep.Text = My.Resources.mergeOptionsStepByStepInfo

        lblNameCurrent.Text = My.Resources.mergeOptionsNameCurrent
    End Sub

    Private Sub MergeOptionsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Everything below reads UserSettings, so without it the method returns and leaves the
        ' controls in their designer state.
        If AssessmentTool Is Nothing OrElse
            AssessmentTool.UserSettings Is Nothing Then

            Logger.log(Me).Debug("Cannot open MergeOptionsForm. Close it")
            Return
        End If

        ' Any failure while loading the icon is swallowed, so a missing icon file leaves the
        ' default icon in place.
        Try
            'Set Icon
            Me.Icon = New System.Drawing.Icon(Torrelio.QuestTool.Constants.ImageNameConstants.getImagePath("merge.ico"))
        Catch ex As Exception

        End Try

        setTextFromResources()

        ' Clearing first keeps a repeated Load from adding duplicate entries.
        cmbWhatToMerge.Items.Clear()
        cmbWhatToMergeSecond.Items.Clear()
        'Add Items in combobox
        Dim compItem As SupportingControls.ComboBoxItem = New SupportingControls.ComboBoxItem(CInt(MergeScope.CurrentProcess), My.Resources.mergeCmbCurrentProcess, Nothing)
        cmbWhatToMerge.Items.Add(compItem)
        cmbWhatToMergeSecond.Items.Add(compItem)
        compItem = New SupportingControls.ComboBoxItem(CInt(MergeScope.AllSelectedProcesses), My.Resources.mergeCmbAllProcesses, Nothing)
        cmbWhatToMerge.Items.Add(compItem)
        cmbWhatToMergeSecond.Items.Add(compItem)
        compItem = New SupportingControls.ComboBoxItem(CInt(MergeScope.WholeQuestionnaire), My.Resources.mergeCmbWholeQuest, Nothing)

        compItem = New SupportingControls.ComboBoxItem(CInt(MergeScope.OnlyGeneralQuestions), My.Resources.mergeCmbOnlyGQs, Nothing)
        cmbWhatToMerge.Items.Add(compItem)
        cmbWhatToMergeSecond.Items.Add(compItem)

        'Load UserSettings for merge
        Dim userSettings As ToolSettings.UserSettings = AssessmentTool.UserSettings
        ' A stored path is shown only if the file still exists, so a stale path is dropped.
        ' Assigning a different text raises TextChanged, which decides whether the merge buttons
        ' are enabled.
        txtPathToFile.Text = ""
        If Not String.IsNullOrEmpty(userSettings.Merging.PathToFile) Then
            If File.Exists(userSettings.Merging.PathToFile) Then
                txtPathToFile.Text = userSettings.Merging.PathToFile
            End If
        End If
        ' Prefixes are shown trimmed, but saveUserSettings stores the box text exactly as typed.
        txtPrefixCurrentQuest.Text = userSettings.Merging.PrefixCurrent.Trim
        txtPrefixMergeFile.Text = userSettings.Merging.PrefixMergeFile.Trim

        chkRatings.Checked = userSettings.Merging.IncludeRatings
        chkNotes.Checked = userSettings.Merging.IncludeNotes
        chkCombineNotes.Checked = userSettings.Merging.CombineNotes
        chkAppendPrefixToNotes.Checked = userSettings.Merging.AppendPrefixToNotes
        ' CheckedChanged fires only when the value actually changes, so both handlers are called
        ' directly to sync enabled states. The order matters: with Notes False and Combine True,
        ' the first call enables chkAppendPrefixToNotes, and the second disables both dependent
        ' boxes.
        chkCombineNotes_CheckedChanged(chkCombineNotes, Nothing)
        chkNotes_CheckedChanged(chkNotes, Nothing)

        chkInspections.Checked = userSettings.Merging.IncludeInspections
        chkIncludeAttributeRating.Checked = userSettings.Merging.IncludeAttributeRating

        chkOnlyWhenFirstIsEmpty.Checked = userSettings.Merging.OnlyWhenFirstIsEmpty
        ' Priority is stored as an enum name. An empty value or CurrentQuestionnaire selects the
        ' own-questionnaire option, and any other string selects the imported one.
        If String.IsNullOrEmpty(userSettings.Merging.PriorityAutoMerge) OrElse
            userSettings.Merging.PriorityAutoMerge.Equals(Priorities.CurrentQuestionnaire.ToString) Then

            optPriorityMyQuest.Checked = True
        Else
            optPriorityImportedQuest.Checked = True
        End If
        chkAppenUserValuesToFirstProcess.Checked = userSettings.Merging.AppendValuesToFirstProcess

        ' The settings store the list index, not the MergeScope id. The lists hold CurrentProcess,
        ' AllSelectedProcesses and OnlyGeneralQuestions at indexes 0 to 2, so a stored 3 falls
        ' back to 0. Only the upper bound is checked, and a stored -1 leaves nothing selected.
        ' Setting the index raises SelectedIndexChanged, which enables or disables the include
        ' checkboxes.
        If userSettings.Merging.WhatToMergeAutomatic >= cmbWhatToMerge.Items.Count Then
            cmbWhatToMerge.SelectedIndex = 0
        Else
            cmbWhatToMerge.SelectedIndex = userSettings.Merging.WhatToMergeAutomatic
        End If
        chkIncludeGeneralQuestions.Checked = userSettings.Merging.IncludeGeneralQuestionsAutomatic
        chkIncludeChartingValues.Checked = userSettings.Merging.IncludeChartingValuesAutomatic

        ' As with priority, an empty value or AllUserFields selects all values, and any other name
        ' selects only differing values.
        If String.IsNullOrEmpty(userSettings.Merging.StepByStepScope) OrElse
           userSettings.Merging.StepByStepScope.Equals(MergeStepByStepScopes.AllUserFields.ToString) Then
            optStepByStepAllValues.Checked = True
        Else
            optStepByStepOnlyDifferent.Checked = True
        End If

        ' Same upper-bound fallback as the automatic list, applied to the step-by-step list.
        If userSettings.Merging.WhatToMergeStepByStep >= cmbWhatToMergeSecond.Items.Count Then
            cmbWhatToMergeSecond.SelectedIndex = 0
        Else
            cmbWhatToMergeSecond.SelectedIndex = userSettings.Merging.WhatToMergeStepByStep
        End If
        chkIncludeGeneralQuestionsSecond.Checked = userSettings.Merging.IncludeGeneralQuestionsStepByStep


        ' The comparison is case-sensitive, so any value other than exactly "automatic" opens the
        ' step-by-step tab.
        If userSettings.Merging.SelectedTab.Equals("automatic") Then
            TabCtrlMergeType.SelectedTab = tabAutomaticMerge
        Else
            TabCtrlMergeType.SelectedTab = tabStepByStepMerge
        End If
    End Sub


    ''' <summary>
    ''' The mode is set and the settings saved before the path check. When the chosen file is the
    ''' open assessment, the form stays open, because DialogResult is left unset.
    ''' </summary>
    Private Sub btnStepByStep_Click(sender As System.Object, e As System.EventArgs) Handles btnStepByStep.Click
        pMergeType = MergeTypes.StepByStepMerge
        saveUserSettings()

        Dim currPath As String = AssessmentTool.Assessment.AssessmentPath
        If currPath.Equals(txtPathToFile.Text) Then
            showSameAssessmentInfo()
            Return
        End If

        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Mirrors the step-by-step button but records AutomaticMerge as the mode.
    ''' </summary>
    Private Sub btnSimpleMerge_Click(sender As Object, e As EventArgs) Handles btnSimpleMerge.Click
        pMergeType = MergeTypes.AutomaticMerge
        saveUserSettings()

        Dim currPath As String = AssessmentTool.Assessment.AssessmentPath
        If currPath.Equals(txtPathToFile.Text) Then
            showSameAssessmentInfo()
            Return
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Cancel saves too, so the user's choices persist even when no merge runs.
    ''' </summary>
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        'Save UserSettings
        saveUserSettings()

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Cancel button on the step-by-step tab, with the same behaviour as the first one.
    ''' </summary>
    Private Sub btnCancelSecond_Click(sender As Object, e As EventArgs) Handles btnCancelSecond.Click
        'Save UserSettings
        saveUserSettings()

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub chkOnlyWhenFirstIsEmpty_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOnlyWhenFirstIsEmpty.CheckedChanged
        checkAutoMergeSettings()
    End Sub

    Private Sub chkAppenUserValuesToFirstProcess_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAppenUserValuesToFirstProcess.CheckedChanged
        checkAutoMergeSettings()
    End Sub

    ''' <summary>
    ''' With OnlyWhenFirstIsEmpty checked, the append option and the priority choice are all
    ''' disabled. Otherwise priority is enabled only while append is checked: for example, Only
    ''' False and Append True enables everything, while Only False and Append False disables the
    ''' priority options. Checked values are never changed here, so disabled options are still saved
    ''' as they stand.
    ''' </summary>
    Private Sub checkAutoMergeSettings()
        If chkOnlyWhenFirstIsEmpty.Checked Then
            chkAppenUserValuesToFirstProcess.Enabled = False
            optPriorityMyQuest.Enabled = False
            optPriorityImportedQuest.Enabled = False
            lblInfoPriority.Enabled = False
        Else
            chkAppenUserValuesToFirstProcess.Enabled = True
            If chkAppenUserValuesToFirstProcess.Checked Then
                optPriorityMyQuest.Enabled = True
                optPriorityImportedQuest.Enabled = True
                lblInfoPriority.Enabled = True
            Else
                optPriorityMyQuest.Enabled = False
                optPriorityImportedQuest.Enabled = False
                lblInfoPriority.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unchecking Notes disables both dependent boxes. Checking it re-enables Combine, and
    ''' re-enables Append only if Combine is checked; when Combine is unchecked, Append keeps
    ''' whatever state the Combine handler last gave it.
    ''' </summary>
    Private Sub chkNotes_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotes.CheckedChanged
        Dim chk As CheckBox = DirectCast(sender, CheckBox)
        If chk.Checked Then
            chkCombineNotes.Enabled = True
            If chkCombineNotes.Checked Then
                chkAppendPrefixToNotes.Enabled = True
            End If
        Else
            chkCombineNotes.Enabled = False
            chkAppendPrefixToNotes.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Append prefix is usable only while notes are combined.
    ''' </summary>
    Private Sub chkCombineNotes_CheckedChanged(sender As Object, e As EventArgs) Handles chkCombineNotes.CheckedChanged
        Dim chk As CheckBox = DirectCast(sender, CheckBox)
        If chk.Checked Then
            chkAppendPrefixToNotes.Enabled = True
        Else
            chkAppendPrefixToNotes.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on both user changes and the SelectedIndex assignment in Load. A cleared selection
    ''' gives Nothing and changes nothing.
    ''' </summary>
    Private Sub cmbWhatToMerge_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbWhatToMerge.SelectedIndexChanged
        Dim cmb As ComboBox = DirectCast(sender, ComboBox)
        Dim item As SupportingControls.ComboBoxItem = DirectCast(cmb.SelectedItem, SupportingControls.ComboBoxItem)

        If IsNothing(item) Then
            Exit Sub
        End If

        ' Current process and only general questions disable both include options; all other
        ' scopes enable them. Or evaluates both comparisons, which is harmless here.
        If CInt(item.Id).Equals(CInt(MergeScope.OnlyGeneralQuestions)) Or CInt(item.Id).Equals(CInt(MergeScope.CurrentProcess)) Then
            chkIncludeGeneralQuestions.Enabled = False
            chkIncludeChartingValues.Enabled = False
        Else
            chkIncludeGeneralQuestions.Enabled = True
            chkIncludeChartingValues.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Step-by-step counterpart of the scope handler; it has only the general questions option to
    ''' toggle.
    ''' </summary>
    Private Sub cmbWhatToMergeSecond_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbWhatToMergeSecond.SelectedIndexChanged
        Dim cmb As ComboBox = DirectCast(sender, ComboBox)
        Dim item As SupportingControls.ComboBoxItem = DirectCast(cmb.SelectedItem, SupportingControls.ComboBoxItem)

        If IsNothing(item) Then
            Exit Sub
        End If

        If CInt(item.Id).Equals(CInt(MergeScope.OnlyGeneralQuestions)) Or CInt(item.Id).Equals(CInt(MergeScope.CurrentProcess)) Then
            chkIncludeGeneralQuestionsSecond.Enabled = False
        Else
            chkIncludeGeneralQuestionsSecond.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The filter is built from the configured extension; for example, "qst" gives "Assessment
    ''' files (*.qst)|*.qst".
    ''' </summary>
    Private Sub btnSearch_Click(sender As System.Object, e As System.EventArgs) Handles btnSearch.Click
        Using openDiag As OpenFileDialog = New OpenFileDialog()
        Dim extString As String = ""
        extString = AssessmentTool.ToolSettings.AssessmentFileExtension
        openDiag.Filter = "Assessment files (*." & extString & ")|*." & extString

        Dim path As String = ""
        'Open dialog for file selection
        Select Case openDiag.ShowDialog
            ' Writing the chosen path raises TextChanged, which updates the merge buttons.
            Case Windows.Forms.DialogResult.OK
                path = openDiag.FileName

                'Set path in textbox
                txtPathToFile.Text = path
            ' Cancel and Abort leave the current path unchanged and skip the check below. Any
            ' other dialog result falls through to it.
            Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
                Return
        End Select
        End Using
        ' Picking the open assessment keeps the path in the box but shows a notice; TextChanged
        ' has already disabled the merge buttons.
        Dim currPath As String = AssessmentTool.Assessment.AssessmentPath
        If currPath.Equals(txtPathToFile.Text) Then
            showSameAssessmentInfo()
        End If
    End Sub

    Private Sub showSameAssessmentInfo()
        MessageBoxes.showInfoMessageBox(My.Resources.mergeSameAssessmentInfo)
    End Sub

    ''' <summary>
    ''' Copies each control into UserSettings.Merging, then hands ChangedUserSetting the merge sub
    ''' path, a key and the value. Booleans are passed as "True" or "False" via ToString; combo
    ''' indexes and strings are passed as they are. Values from disabled controls are saved as well.
    ''' </summary>
    Private Sub saveUserSettings()
        Dim userSetting As ToolSettings.UserSettings = AssessmentTool.UserSettings
        userSetting.Merging.PathToFile = txtPathToFile.Text
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyPathToFile, userSetting.Merging.PathToFile)

        userSetting.Merging.PrefixCurrent = txtPrefixCurrentQuest.Text
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyPrefixCurrent, userSetting.Merging.PrefixCurrent)
        userSetting.Merging.PrefixMergeFile = txtPrefixMergeFile.Text
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyPrefixMergeFile, userSetting.Merging.PrefixMergeFile)

        userSetting.Merging.IncludeRatings = chkRatings.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeRatings, userSetting.Merging.IncludeRatings.ToString)

        userSetting.Merging.IncludeNotes = chkNotes.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeNotes, userSetting.Merging.IncludeNotes.ToString)

        userSetting.Merging.CombineNotes = chkCombineNotes.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyCombineNotes, userSetting.Merging.CombineNotes.ToString)

        userSetting.Merging.AppendPrefixToNotes = chkAppendPrefixToNotes.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyAppendPrefixToNotes, userSetting.Merging.AppendPrefixToNotes.ToString)

        userSetting.Merging.IncludeInspections = chkInspections.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeInspections, userSetting.Merging.IncludeInspections.ToString)


        userSetting.Merging.IncludeAttributeRating = chkIncludeAttributeRating.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeAttributeRating, userSetting.Merging.IncludeAttributeRating.ToString)

        userSetting.Merging.OnlyWhenFirstIsEmpty = chkOnlyWhenFirstIsEmpty.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyOnlyWhenFirstIsEmpty, userSetting.Merging.OnlyWhenFirstIsEmpty.ToString)

        ' Converts the radio pair into the enum name that Load compares against.
        Dim priority As String = ""
        If optPriorityMyQuest.Checked Then
            priority = Priorities.CurrentQuestionnaire.ToString
        Else
            priority = Priorities.ImportedQuestionnaire.ToString
        End If
        userSetting.Merging.PriorityAutoMerge = priority
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyPriortyAutomaticMerge, userSetting.Merging.PriorityAutoMerge)

        userSetting.Merging.AppendValuesToFirstProcess = chkAppenUserValuesToFirstProcess.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyAppendValuesToFirstProcess, userSetting.Merging.AppendValuesToFirstProcess.ToString)

        ' SelectedIndex is -1 when nothing is selected, and that value is stored as it is.
        userSetting.Merging.WhatToMergeAutomatic = cmbWhatToMerge.SelectedIndex
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyWhatToMergeAutomatic, userSetting.Merging.WhatToMergeAutomatic)

        userSetting.Merging.IncludeGeneralQuestionsAutomatic = chkIncludeGeneralQuestions.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeGeneralQuestionsAutomatic, userSetting.Merging.IncludeGeneralQuestionsAutomatic.ToString)
        userSetting.Merging.IncludeChartingValuesAutomatic = chkIncludeChartingValues.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeChartingValuesAutomatic, userSetting.Merging.IncludeChartingValuesAutomatic.ToString)

        ' Same radio-to-enum-name conversion for the step-by-step scope, matching the check in
        ' Load.
        Dim stepByStepScope As String = ""
        If optStepByStepAllValues.Checked Then
            stepByStepScope = MergeStepByStepScopes.AllUserFields.ToString
        Else
            stepByStepScope = MergeStepByStepScopes.DifferentValues.ToString
        End If
        userSetting.Merging.StepByStepScope = stepByStepScope
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyStepByStepScope, userSetting.Merging.StepByStepScope)

        userSetting.Merging.WhatToMergeStepByStep = cmbWhatToMergeSecond.SelectedIndex
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyWhatToMergeStepByStep, userSetting.Merging.WhatToMergeStepByStep)
        userSetting.Merging.IncludeGeneralQuestionsStepByStep = chkIncludeGeneralQuestionsSecond.Checked
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeyIncludeGeneralQuestionsStepByStep, userSetting.Merging.IncludeGeneralQuestionsStepByStep.ToString)


        ' These strings must match the "automatic" check in Load; any other value reopens the
        ' step-by-step tab.
        Dim selectedTab As String = "automatic"
        If TabCtrlMergeType.SelectedTab.Equals(tabStepByStepMerge) Then
            selectedTab = "stepByStep"
        End If
        userSetting.Merging.SelectedTab = selectedTab
        ChangedUserSetting(RegistryMergeName.MergeSubPath, RegistryMergeName.KeySelectedTab, userSetting.Merging.SelectedTab)
    End Sub

    ''' <summary>
    ''' Both merge buttons are enabled only when the file exists and its text differs exactly from
    ''' the current assessment path. And evaluates both sides of the test.
    ''' </summary>
    Private Sub txtPathToFile_TextChanged(sender As Object, e As EventArgs) Handles txtPathToFile.TextChanged
        Dim path As String = DirectCast(sender, TextBox).Text
        Dim currAssPath As String = AssessmentTool.Assessment.AssessmentPath

        If File.Exists(path) And Not path.Equals(currAssPath) Then
            btnSimpleMerge.Enabled = True
            btnStepByStep.Enabled = True
        Else
            btnSimpleMerge.Enabled = False
            btnStepByStep.Enabled = False
        End If
    End Sub
End Class
