<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MergeOptionsForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnStepByStep As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MergeOptionsForm))
        Me.btnStepByStep = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.chkOnlyWhenFirstIsEmpty = New System.Windows.Forms.CheckBox()
        Me.optPriorityMyQuest = New System.Windows.Forms.RadioButton()
        Me.optPriorityImportedQuest = New System.Windows.Forms.RadioButton()
        Me.grpBoxPriority = New System.Windows.Forms.GroupBox()
        Me.lblInfoPriority = New System.Windows.Forms.Label()
        Me.chkAppenUserValuesToFirstProcess = New System.Windows.Forms.CheckBox()
        Me.lblInfoStepByStep = New System.Windows.Forms.Label()
        Me.txtPathToFile = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.chkRatings = New System.Windows.Forms.CheckBox()
        Me.chkNotes = New System.Windows.Forms.CheckBox()
        Me.chkIncludeGeneralQuestions = New System.Windows.Forms.CheckBox()
        Me.cmbWhatToMerge = New System.Windows.Forms.ComboBox()
        Me.grpBoxWhatToMerge = New System.Windows.Forms.GroupBox()
        Me.chkIncludeChartingValues = New System.Windows.Forms.CheckBox()
        Me.chkInspections = New System.Windows.Forms.CheckBox()
        Me.btnSimpleMerge = New System.Windows.Forms.Button()
        Me.grpBoxOptionsForProcess = New System.Windows.Forms.GroupBox()
        Me.chkCombineNotes = New System.Windows.Forms.CheckBox()
        Me.chkAppendPrefixToNotes = New System.Windows.Forms.CheckBox()
        Me.chkIncludeAttributeRating = New System.Windows.Forms.CheckBox()
        Me.lblInfoGeneralQuestions = New System.Windows.Forms.Label()
        Me.TabCtrlMergeType = New System.Windows.Forms.TabControl()
        Me.tabAutomaticMerge = New System.Windows.Forms.TabPage()
        Me.tabStepByStepMerge = New System.Windows.Forms.TabPage()
        Me.grpBoxWhatToMergeSecond = New System.Windows.Forms.GroupBox()
        Me.chkIncludeGeneralQuestionsSecond = New System.Windows.Forms.CheckBox()
        Me.cmbWhatToMergeSecond = New System.Windows.Forms.ComboBox()
        Me.grpBoxPriorityStepByStep = New System.Windows.Forms.GroupBox()
        Me.optStepByStepAllValues = New System.Windows.Forms.RadioButton()
        Me.optStepByStepOnlyDifferent = New System.Windows.Forms.RadioButton()
        Me.btnCancelSecond = New System.Windows.Forms.Button()
        Me.lblNameCurrent = New System.Windows.Forms.Label()
        Me.lblNameMerge = New System.Windows.Forms.Label()
        Me.txtPrefixCurrentQuest = New System.Windows.Forms.TextBox()
        Me.txtPrefixMergeFile = New System.Windows.Forms.TextBox()
        Me.grpBoxPriority.SuspendLayout()
        Me.grpBoxWhatToMerge.SuspendLayout()
        Me.grpBoxOptionsForProcess.SuspendLayout()
        Me.TabCtrlMergeType.SuspendLayout()
        Me.tabAutomaticMerge.SuspendLayout()
        Me.tabStepByStepMerge.SuspendLayout()
        Me.grpBoxWhatToMergeSecond.SuspendLayout()
        Me.grpBoxPriorityStepByStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnStepByStep
        '
        resources.ApplyResources(Me.btnStepByStep, "btnStepByStep")
        Me.btnStepByStep.BackColor = System.Drawing.Color.Transparent
        Me.btnStepByStep.Name = "btnStepByStep"
        Me.btnStepByStep.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        resources.ApplyResources(Me.lblHeader, "lblHeader")
        Me.lblHeader.Name = "lblHeader"
        '
        'chkOnlyWhenFirstIsEmpty
        '
        resources.ApplyResources(Me.chkOnlyWhenFirstIsEmpty, "chkOnlyWhenFirstIsEmpty")
        Me.chkOnlyWhenFirstIsEmpty.Name = "chkOnlyWhenFirstIsEmpty"
        Me.chkOnlyWhenFirstIsEmpty.UseVisualStyleBackColor = True
        '
        'optPriorityMyQuest
        '
        resources.ApplyResources(Me.optPriorityMyQuest, "optPriorityMyQuest")
        Me.optPriorityMyQuest.Checked = True
        Me.optPriorityMyQuest.Name = "optPriorityMyQuest"
        Me.optPriorityMyQuest.TabStop = True
        Me.optPriorityMyQuest.UseVisualStyleBackColor = True
        '
        'optPriorityImportedQuest
        '
        resources.ApplyResources(Me.optPriorityImportedQuest, "optPriorityImportedQuest")
        Me.optPriorityImportedQuest.Name = "optPriorityImportedQuest"
        Me.optPriorityImportedQuest.UseVisualStyleBackColor = True
        '
        'grpBoxPriority
        '
        Me.grpBoxPriority.Controls.Add(Me.lblInfoPriority)
        Me.grpBoxPriority.Controls.Add(Me.optPriorityMyQuest)
        Me.grpBoxPriority.Controls.Add(Me.optPriorityImportedQuest)
        Me.grpBoxPriority.Controls.Add(Me.chkOnlyWhenFirstIsEmpty)
        Me.grpBoxPriority.Controls.Add(Me.chkAppenUserValuesToFirstProcess)
        resources.ApplyResources(Me.grpBoxPriority, "grpBoxPriority")
        Me.grpBoxPriority.Name = "grpBoxPriority"
        Me.grpBoxPriority.TabStop = False
        '
        'lblInfoPriority
        '
        Me.lblInfoPriority.BackColor = System.Drawing.SystemColors.Info
        resources.ApplyResources(Me.lblInfoPriority, "lblInfoPriority")
        Me.lblInfoPriority.Name = "lblInfoPriority"
        '
        'chkAppenUserValuesToFirstProcess
        '
        resources.ApplyResources(Me.chkAppenUserValuesToFirstProcess, "chkAppenUserValuesToFirstProcess")
        Me.chkAppenUserValuesToFirstProcess.Checked = True
        Me.chkAppenUserValuesToFirstProcess.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAppenUserValuesToFirstProcess.Name = "chkAppenUserValuesToFirstProcess"
        Me.chkAppenUserValuesToFirstProcess.UseVisualStyleBackColor = True
        '
        'lblInfoStepByStep
        '
        Me.lblInfoStepByStep.BackColor = System.Drawing.SystemColors.Info
        resources.ApplyResources(Me.lblInfoStepByStep, "lblInfoStepByStep")
        Me.lblInfoStepByStep.Name = "lblInfoStepByStep"
        '
        'txtPathToFile
        '
        resources.ApplyResources(Me.txtPathToFile, "txtPathToFile")
        Me.txtPathToFile.Name = "txtPathToFile"
        '
        'btnSearch
        '
        resources.ApplyResources(Me.btnSearch, "btnSearch")
        Me.btnSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'chkRatings
        '
        resources.ApplyResources(Me.chkRatings, "chkRatings")
        Me.chkRatings.Name = "chkRatings"
        Me.chkRatings.UseVisualStyleBackColor = True
        '
        'chkNotes
        '
        resources.ApplyResources(Me.chkNotes, "chkNotes")
        Me.chkNotes.Name = "chkNotes"
        Me.chkNotes.UseVisualStyleBackColor = True
        '
        'chkIncludeGeneralQuestions
        '
        resources.ApplyResources(Me.chkIncludeGeneralQuestions, "chkIncludeGeneralQuestions")
        Me.chkIncludeGeneralQuestions.Name = "chkIncludeGeneralQuestions"
        Me.chkIncludeGeneralQuestions.UseVisualStyleBackColor = True
        '
        'cmbWhatToMerge
        '
        Me.cmbWhatToMerge.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWhatToMerge.FormattingEnabled = True
        resources.ApplyResources(Me.cmbWhatToMerge, "cmbWhatToMerge")
        Me.cmbWhatToMerge.Name = "cmbWhatToMerge"
        '
        'grpBoxWhatToMerge
        '
        Me.grpBoxWhatToMerge.Controls.Add(Me.chkIncludeChartingValues)
        Me.grpBoxWhatToMerge.Controls.Add(Me.chkIncludeGeneralQuestions)
        Me.grpBoxWhatToMerge.Controls.Add(Me.cmbWhatToMerge)
        resources.ApplyResources(Me.grpBoxWhatToMerge, "grpBoxWhatToMerge")
        Me.grpBoxWhatToMerge.Name = "grpBoxWhatToMerge"
        Me.grpBoxWhatToMerge.TabStop = False
        '
        'chkIncludeChartingValues
        '
        resources.ApplyResources(Me.chkIncludeChartingValues, "chkIncludeChartingValues")
        Me.chkIncludeChartingValues.Name = "chkIncludeChartingValues"
        Me.chkIncludeChartingValues.UseVisualStyleBackColor = True
        '
        'chkInspections
        '
        resources.ApplyResources(Me.chkInspections, "chkInspections")
        Me.chkInspections.Name = "chkInspections"
        Me.chkInspections.UseVisualStyleBackColor = True
        '
        'btnSimpleMerge
        '
        resources.ApplyResources(Me.btnSimpleMerge, "btnSimpleMerge")
        Me.btnSimpleMerge.BackColor = System.Drawing.Color.Transparent
        Me.btnSimpleMerge.Name = "btnSimpleMerge"
        Me.btnSimpleMerge.UseVisualStyleBackColor = False
        '
        'grpBoxOptionsForProcess
        '
        Me.grpBoxOptionsForProcess.Controls.Add(Me.chkCombineNotes)
        Me.grpBoxOptionsForProcess.Controls.Add(Me.chkAppendPrefixToNotes)
        Me.grpBoxOptionsForProcess.Controls.Add(Me.chkIncludeAttributeRating)
        Me.grpBoxOptionsForProcess.Controls.Add(Me.lblInfoGeneralQuestions)
        Me.grpBoxOptionsForProcess.Controls.Add(Me.chkRatings)
        Me.grpBoxOptionsForProcess.Controls.Add(Me.chkInspections)
        Me.grpBoxOptionsForProcess.Controls.Add(Me.chkNotes)
        resources.ApplyResources(Me.grpBoxOptionsForProcess, "grpBoxOptionsForProcess")
        Me.grpBoxOptionsForProcess.Name = "grpBoxOptionsForProcess"
        Me.grpBoxOptionsForProcess.TabStop = False
        '
        'chkCombineNotes
        '
        resources.ApplyResources(Me.chkCombineNotes, "chkCombineNotes")
        Me.chkCombineNotes.Name = "chkCombineNotes"
        Me.chkCombineNotes.UseVisualStyleBackColor = True
        '
        'chkAppendPrefixToNotes
        '
        resources.ApplyResources(Me.chkAppendPrefixToNotes, "chkAppendPrefixToNotes")
        Me.chkAppendPrefixToNotes.Name = "chkAppendPrefixToNotes"
        Me.chkAppendPrefixToNotes.UseVisualStyleBackColor = True
        '
        'chkIncludeAttributeRating
        '
        resources.ApplyResources(Me.chkIncludeAttributeRating, "chkIncludeAttributeRating")
        Me.chkIncludeAttributeRating.Name = "chkIncludeAttributeRating"
        Me.chkIncludeAttributeRating.UseVisualStyleBackColor = True
        '
        'lblInfoGeneralQuestions
        '
        Me.lblInfoGeneralQuestions.BackColor = System.Drawing.SystemColors.Info
        resources.ApplyResources(Me.lblInfoGeneralQuestions, "lblInfoGeneralQuestions")
        Me.lblInfoGeneralQuestions.Name = "lblInfoGeneralQuestions"
        '
        'TabCtrlMergeType
        '
        Me.TabCtrlMergeType.Controls.Add(Me.tabAutomaticMerge)
        Me.TabCtrlMergeType.Controls.Add(Me.tabStepByStepMerge)
        resources.ApplyResources(Me.TabCtrlMergeType, "TabCtrlMergeType")
        Me.TabCtrlMergeType.Name = "TabCtrlMergeType"
        Me.TabCtrlMergeType.SelectedIndex = 0
        '
        'tabAutomaticMerge
        '
        Me.tabAutomaticMerge.BackColor = System.Drawing.Color.Transparent
        Me.tabAutomaticMerge.Controls.Add(Me.grpBoxPriority)
        Me.tabAutomaticMerge.Controls.Add(Me.grpBoxWhatToMerge)
        Me.tabAutomaticMerge.Controls.Add(Me.btnSimpleMerge)
        Me.tabAutomaticMerge.Controls.Add(Me.btnCancel)
        resources.ApplyResources(Me.tabAutomaticMerge, "tabAutomaticMerge")
        Me.tabAutomaticMerge.Name = "tabAutomaticMerge"
        '
        'tabStepByStepMerge
        '
        Me.tabStepByStepMerge.BackColor = System.Drawing.Color.Transparent
        Me.tabStepByStepMerge.Controls.Add(Me.grpBoxWhatToMergeSecond)
        Me.tabStepByStepMerge.Controls.Add(Me.grpBoxPriorityStepByStep)
        Me.tabStepByStepMerge.Controls.Add(Me.btnCancelSecond)
        Me.tabStepByStepMerge.Controls.Add(Me.lblInfoStepByStep)
        Me.tabStepByStepMerge.Controls.Add(Me.btnStepByStep)
        resources.ApplyResources(Me.tabStepByStepMerge, "tabStepByStepMerge")
        Me.tabStepByStepMerge.Name = "tabStepByStepMerge"
        '
        'grpBoxWhatToMergeSecond
        '
        Me.grpBoxWhatToMergeSecond.Controls.Add(Me.chkIncludeGeneralQuestionsSecond)
        Me.grpBoxWhatToMergeSecond.Controls.Add(Me.cmbWhatToMergeSecond)
        resources.ApplyResources(Me.grpBoxWhatToMergeSecond, "grpBoxWhatToMergeSecond")
        Me.grpBoxWhatToMergeSecond.Name = "grpBoxWhatToMergeSecond"
        Me.grpBoxWhatToMergeSecond.TabStop = False
        '
        'chkIncludeGeneralQuestionsSecond
        '
        resources.ApplyResources(Me.chkIncludeGeneralQuestionsSecond, "chkIncludeGeneralQuestionsSecond")
        Me.chkIncludeGeneralQuestionsSecond.Name = "chkIncludeGeneralQuestionsSecond"
        Me.chkIncludeGeneralQuestionsSecond.UseVisualStyleBackColor = True
        '
        'cmbWhatToMergeSecond
        '
        Me.cmbWhatToMergeSecond.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWhatToMergeSecond.FormattingEnabled = True
        resources.ApplyResources(Me.cmbWhatToMergeSecond, "cmbWhatToMergeSecond")
        Me.cmbWhatToMergeSecond.Name = "cmbWhatToMergeSecond"
        '
        'grpBoxPriorityStepByStep
        '
        Me.grpBoxPriorityStepByStep.Controls.Add(Me.optStepByStepAllValues)
        Me.grpBoxPriorityStepByStep.Controls.Add(Me.optStepByStepOnlyDifferent)
        resources.ApplyResources(Me.grpBoxPriorityStepByStep, "grpBoxPriorityStepByStep")
        Me.grpBoxPriorityStepByStep.Name = "grpBoxPriorityStepByStep"
        Me.grpBoxPriorityStepByStep.TabStop = False
        '
        'optStepByStepAllValues
        '
        resources.ApplyResources(Me.optStepByStepAllValues, "optStepByStepAllValues")
        Me.optStepByStepAllValues.Checked = True
        Me.optStepByStepAllValues.Name = "optStepByStepAllValues"
        Me.optStepByStepAllValues.TabStop = True
        Me.optStepByStepAllValues.UseVisualStyleBackColor = True
        '
        'optStepByStepOnlyDifferent
        '
        resources.ApplyResources(Me.optStepByStepOnlyDifferent, "optStepByStepOnlyDifferent")
        Me.optStepByStepOnlyDifferent.Name = "optStepByStepOnlyDifferent"
        Me.optStepByStepOnlyDifferent.UseVisualStyleBackColor = True
        '
        'btnCancelSecond
        '
        resources.ApplyResources(Me.btnCancelSecond, "btnCancelSecond")
        Me.btnCancelSecond.BackColor = System.Drawing.Color.Transparent
        Me.btnCancelSecond.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelSecond.Name = "btnCancelSecond"
        Me.btnCancelSecond.UseVisualStyleBackColor = False
        '
        'lblNameCurrent
        '
        resources.ApplyResources(Me.lblNameCurrent, "lblNameCurrent")
        Me.lblNameCurrent.Name = "lblNameCurrent"
        '
        'lblNameMerge
        '
        resources.ApplyResources(Me.lblNameMerge, "lblNameMerge")
        Me.lblNameMerge.Name = "lblNameMerge"
        '
        'txtPrefixCurrentQuest
        '
        resources.ApplyResources(Me.txtPrefixCurrentQuest, "txtPrefixCurrentQuest")
        Me.txtPrefixCurrentQuest.Name = "txtPrefixCurrentQuest"
        '
        'txtPrefixMergeFile
        '
        resources.ApplyResources(Me.txtPrefixMergeFile, "txtPrefixMergeFile")
        Me.txtPrefixMergeFile.Name = "txtPrefixMergeFile"
        '
        'MergeOptionsForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabCtrlMergeType)
        Me.Controls.Add(Me.lblNameMerge)
        Me.Controls.Add(Me.lblNameCurrent)
        Me.Controls.Add(Me.txtPrefixMergeFile)
        Me.Controls.Add(Me.grpBoxOptionsForProcess)
        Me.Controls.Add(Me.txtPrefixCurrentQuest)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.txtPathToFile)
        Me.Controls.Add(Me.lblHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MergeOptionsForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.grpBoxPriority.ResumeLayout(False)
        Me.grpBoxPriority.PerformLayout()
        Me.grpBoxWhatToMerge.ResumeLayout(False)
        Me.grpBoxWhatToMerge.PerformLayout()
        Me.grpBoxOptionsForProcess.ResumeLayout(False)
        Me.grpBoxOptionsForProcess.PerformLayout()
        Me.TabCtrlMergeType.ResumeLayout(False)
        Me.tabAutomaticMerge.ResumeLayout(False)
        Me.tabStepByStepMerge.ResumeLayout(False)
        Me.grpBoxWhatToMergeSecond.ResumeLayout(False)
        Me.grpBoxWhatToMergeSecond.PerformLayout()
        Me.grpBoxPriorityStepByStep.ResumeLayout(False)
        Me.grpBoxPriorityStepByStep.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents chkOnlyWhenFirstIsEmpty As System.Windows.Forms.CheckBox
    Friend WithEvents optPriorityMyQuest As System.Windows.Forms.RadioButton
    Friend WithEvents optPriorityImportedQuest As System.Windows.Forms.RadioButton
    Friend WithEvents grpBoxPriority As System.Windows.Forms.GroupBox
    Friend WithEvents chkAppenUserValuesToFirstProcess As System.Windows.Forms.CheckBox
    Friend WithEvents txtPathToFile As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents chkRatings As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotes As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeGeneralQuestions As System.Windows.Forms.CheckBox
    Friend WithEvents cmbWhatToMerge As System.Windows.Forms.ComboBox
    Friend WithEvents grpBoxWhatToMerge As System.Windows.Forms.GroupBox
    Friend WithEvents chkIncludeChartingValues As System.Windows.Forms.CheckBox
    Friend WithEvents lblInfoStepByStep As System.Windows.Forms.Label
    Friend WithEvents chkInspections As System.Windows.Forms.CheckBox
    Friend WithEvents btnSimpleMerge As System.Windows.Forms.Button
    Friend WithEvents lblInfoPriority As System.Windows.Forms.Label
    Friend WithEvents grpBoxOptionsForProcess As System.Windows.Forms.GroupBox
    Friend WithEvents lblInfoGeneralQuestions As System.Windows.Forms.Label
    Friend WithEvents chkIncludeAttributeRating As System.Windows.Forms.CheckBox
    Friend WithEvents TabCtrlMergeType As System.Windows.Forms.TabControl
    Friend WithEvents tabAutomaticMerge As System.Windows.Forms.TabPage
    Friend WithEvents tabStepByStepMerge As System.Windows.Forms.TabPage
    Friend WithEvents btnCancelSecond As System.Windows.Forms.Button
    Friend WithEvents grpBoxPriorityStepByStep As System.Windows.Forms.GroupBox
    Friend WithEvents optStepByStepAllValues As System.Windows.Forms.RadioButton
    Friend WithEvents optStepByStepOnlyDifferent As System.Windows.Forms.RadioButton
    Friend WithEvents grpBoxWhatToMergeSecond As System.Windows.Forms.GroupBox
    Friend WithEvents chkIncludeGeneralQuestionsSecond As System.Windows.Forms.CheckBox
    Friend WithEvents cmbWhatToMergeSecond As System.Windows.Forms.ComboBox
    Friend WithEvents lblNameMerge As System.Windows.Forms.Label
    Friend WithEvents lblNameCurrent As System.Windows.Forms.Label
    Friend WithEvents chkAppendPrefixToNotes As System.Windows.Forms.CheckBox
    Friend WithEvents txtPrefixMergeFile As System.Windows.Forms.TextBox
    Friend WithEvents txtPrefixCurrentQuest As System.Windows.Forms.TextBox
    Friend WithEvents chkCombineNotes As System.Windows.Forms.CheckBox
End Class
