Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property aboutBoxBuildDateText() As String
            Get
                Return ResourceManager.GetString("aboutBoxBuildDateText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aboutBoxDescriptionText() As String
            Get
                Return ResourceManager.GetString("aboutBoxDescriptionText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aboutBoxRegInfoCompanyText() As String
            Get
                Return ResourceManager.GetString("aboutBoxRegInfoCompanyText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aboutBoxRegInfoNotRegisteredText() As String
            Get
                Return ResourceManager.GetString("aboutBoxRegInfoNotRegisteredText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aboutBoxRegInfoUserText() As String
            Get
                Return ResourceManager.GetString("aboutBoxRegInfoUserText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aboutBoxRegistrationInfoText() As String
            Get
                Return ResourceManager.GetString("aboutBoxRegistrationInfoText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aboutBoxText() As String
            Get
                Return ResourceManager.GetString("aboutBoxText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aboutBoxVersionText() As String
            Get
                Return ResourceManager.GetString("aboutBoxVersionText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationBtnCancelText() As String
            Get
                Return ResourceManager.GetString("activationBtnCancelText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormActivationSuccess() As String
            Get
                Return ResourceManager.GetString("activationFormActivationSuccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormCheckActivation() As String
            Get
                Return ResourceManager.GetString("activationFormCheckActivation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormExhaust() As String
            Get
                Return ResourceManager.GetString("activationFormExhaust", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormExpired() As String
            Get
                Return ResourceManager.GetString("activationFormExpired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormInvalid() As String
            Get
                Return ResourceManager.GetString("activationFormInvalid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormInvalidDataFromServer() As String
            Get
                Return ResourceManager.GetString("activationFormInvalidDataFromServer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormLicensedForAllUsers() As String
            Get
                Return ResourceManager.GetString("activationFormLicensedForAllUsers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormLicensedForCurrentUser() As String
            Get
                Return ResourceManager.GetString("activationFormLicensedForCurrentUser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormLicenseExpired() As String
            Get
                Return ResourceManager.GetString("activationFormLicenseExpired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormLicenseInvalid() As String
            Get
                Return ResourceManager.GetString("activationFormLicenseInvalid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormLicenseValid() As String
            Get
                Return ResourceManager.GetString("activationFormLicenseValid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormMissingRegistryInformation() As String
            Get
                Return ResourceManager.GetString("activationFormMissingRegistryInformation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormNotAuthorized() As String
            Get
                Return ResourceManager.GetString("activationFormNotAuthorized", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormSQLError() As String
            Get
                Return ResourceManager.GetString("activationFormSQLError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormToLate() As String
            Get
                Return ResourceManager.GetString("activationFormToLate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormUnableToConfirm() As String
            Get
                Return ResourceManager.GetString("activationFormUnableToConfirm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormValidatingData() As String
            Get
                Return ResourceManager.GetString("activationFormValidatingData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationFormVersion() As String
            Get
                Return ResourceManager.GetString("activationFormVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationIsAdmin() As String
            Get
                Return ResourceManager.GetString("activationIsAdmin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationIsNotAdmin() As String
            Get
                Return ResourceManager.GetString("activationIsNotAdmin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationRegisteredUser() As String
            Get
                Return ResourceManager.GetString("activationRegisteredUser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property activationRetry() As String
            Get
                Return ResourceManager.GetString("activationRetry", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property all() As String
            Get
                Return ResourceManager.GetString("all", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property allAnsw() As String
            Get
                Return ResourceManager.GetString("allAnsw", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property allRulesAndRecs() As String
            Get
                Return ResourceManager.GetString("allRulesAndRecs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property at() As String
            Get
                Return ResourceManager.GetString("at", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property back() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("back", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property backupFileNotificationPartOne() As String
            Get
                Return ResourceManager.GetString("backupFileNotificationPartOne", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property backupFileNotificationPartThree() As String
            Get
                Return ResourceManager.GetString("backupFileNotificationPartThree", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property backupFileNotificationPartTwo() As String
            Get
                Return ResourceManager.GetString("backupFileNotificationPartTwo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property boilerPlates() As String
            Get
                Return ResourceManager.GetString("boilerPlates", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnAbort() As String
            Get
                Return ResourceManager.GetString("btnAbort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnAddtionalInformation() As String
            Get
                Return ResourceManager.GetString("btnAddtionalInformation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnCancel() As String
            Get
                Return ResourceManager.GetString("btnCancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnCombine() As String
            Get
                Return ResourceManager.GetString("btnCombine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnNo() As String
            Get
                Return ResourceManager.GetString("btnNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnOK() As String
            Get
                Return ResourceManager.GetString("btnOK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnYes() As String
            Get
                Return ResourceManager.GetString("btnYes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property captionSpellChecker() As String
            Get
                Return ResourceManager.GetString("captionSpellChecker", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttree_CLCALLprefix() As String
            Get
                Return ResourceManager.GetString("charttree_CLCALLprefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttree_CLCFQDentryprefix() As String
            Get
                Return ResourceManager.GetString("charttree_CLCFQDentryprefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttree_CLCHIERprefix() As String
            Get
                Return ResourceManager.GetString("charttree_CLCHIERprefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttree_PACALLprefix() As String
            Get
                Return ResourceManager.GetString("charttree_PACALLprefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttree_PACFQDentryprefix() As String
            Get
                Return ResourceManager.GetString("charttree_PACFQDentryprefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttree_PACHIERprefix() As String
            Get
                Return ResourceManager.GetString("charttree_PACHIERprefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttree_PRCprefix() As String
            Get
                Return ResourceManager.GetString("charttree_PRCprefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttreeCLC() As String
            Get
                Return ResourceManager.GetString("charttreeCLC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttreeML() As String
            Get
                Return ResourceManager.GetString("charttreeML", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property chartTreeMLName() As String
            Get
                Return ResourceManager.GetString("chartTreeMLName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttreePAC() As String
            Get
                Return ResourceManager.GetString("charttreePAC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property charttreePROC() As String
            Get
                Return ResourceManager.GetString("charttreePROC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChartWindow() As String
            Get
                Return ResourceManager.GetString("ChartWindow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChartWindow_de() As String
            Get
                Return ResourceManager.GetString("ChartWindow_de", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cmbItemGenerateAnsweredProcesses() As String
            Get
                Return ResourceManager.GetString("cmbItemGenerateAnsweredProcesses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cmbItemGenerateSelectedProcesses() As String
            Get
                Return ResourceManager.GetString("cmbItemGenerateSelectedProcesses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cmbItemInspected() As String
            Get
                Return ResourceManager.GetString("cmbItemInspected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cmbItemMissing() As String
            Get
                Return ResourceManager.GetString("cmbItemMissing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cmbItemNoStatement() As String
            Get
                Return ResourceManager.GetString("cmbItemNoStatement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cmbItemNotApplicable() As String
            Get
                Return ResourceManager.GetString("cmbItemNotApplicable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cmbItemNotInspected() As String
            Get
                Return ResourceManager.GetString("cmbItemNotInspected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cmbItemNotOK() As String
            Get
                Return ResourceManager.GetString("cmbItemNotOK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cmbItemOK() As String
            Get
                Return ResourceManager.GetString("cmbItemOK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property contextMenuAddEntry() As String
            Get
                Return ResourceManager.GetString("contextMenuAddEntry", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property contextMenuCustomTemplatesCopy() As String
            Get
                Return ResourceManager.GetString("contextMenuCustomTemplatesCopy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property contextMenuCustomTemplatesEdit() As String
            Get
                Return ResourceManager.GetString("contextMenuCustomTemplatesEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property contextMenuCustomTemplatesOpenExplorer() As String
            Get
                Return ResourceManager.GetString("contextMenuCustomTemplatesOpenExplorer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property contextMenuDeleteEntry() As String
            Get
                Return ResourceManager.GetString("contextMenuDeleteEntry", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property contextMenuMoveDown() As String
            Get
                Return ResourceManager.GetString("contextMenuMoveDown", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property contextMenuMoveFirst() As String
            Get
                Return ResourceManager.GetString("contextMenuMoveFirst", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property contextMenuMoveLast() As String
            Get
                Return ResourceManager.GetString("contextMenuMoveLast", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property contextMenuMoveUp() As String
            Get
                Return ResourceManager.GetString("contextMenuMoveUp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property contextMenuSelectFile() As String
            Get
                Return ResourceManager.GetString("contextMenuSelectFile", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CopyImg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CopyImg", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property copyOldTextNoEntries() As String
            Get
                Return ResourceManager.GetString("copyOldTextNoEntries", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property copyOldTextTooltip() As String
            Get
                Return ResourceManager.GetString("copyOldTextTooltip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property currentMissingRating() As String
            Get
                Return ResourceManager.GetString("currentMissingRating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property customTemplatesInfoText() As String
            Get
                Return ResourceManager.GetString("customTemplatesInfoText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property demoFileAssessmentNoteText() As String
            Get
                Return ResourceManager.GetString("demoFileAssessmentNoteText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property demoNotificationCaption() As String
            Get
                Return ResourceManager.GetString("demoNotificationCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property demoNotificationText() As String
            Get
                Return ResourceManager.GetString("demoNotificationText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property demoVersionNotWithThisLicence() As String
            Get
                Return ResourceManager.GetString("demoVersionNotWithThisLicence", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property demoVersionString() As String
            Get
                Return ResourceManager.GetString("demoVersionString", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property docListCheckDocLink() As String
            Get
                Return ResourceManager.GetString("docListCheckDocLink", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property docListCheckingLinks() As String
            Get
                Return ResourceManager.GetString("docListCheckingLinks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property docListHeaderDocId() As String
            Get
                Return ResourceManager.GetString("docListHeaderDocId", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property docListHeaderDocLink() As String
            Get
                Return ResourceManager.GetString("docListHeaderDocLink", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property docListHeaderID() As String
            Get
                Return ResourceManager.GetString("docListHeaderID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property documentList() As String
            Get
                Return ResourceManager.GetString("documentList", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property down() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("down", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property errordescr() As String
            Get
                Return ResourceManager.GetString("errordescr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorNoLink() As String
            Get
                Return ResourceManager.GetString("errorNoLink", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property exceptionInvalidFile() As String
            Get
                Return ResourceManager.GetString("exceptionInvalidFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property exceptionInvalidQuestionnaire() As String
            Get
                Return ResourceManager.GetString("exceptionInvalidQuestionnaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property exceptionInvalidVersion() As String
            Get
                Return ResourceManager.GetString("exceptionInvalidVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property exceptionStandardCorrupted() As String
            Get
                Return ResourceManager.GetString("exceptionStandardCorrupted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fillinProgressSlider() As String
            Get
                Return ResourceManager.GetString("fillinProgressSlider", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FullScreen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FullScreen", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property guiEnterNotesHere() As String
            Get
                Return ResourceManager.GetString("guiEnterNotesHere", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property guiTextAnalyze() As String
            Get
                Return ResourceManager.GetString("guiTextAnalyze", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property guiTextFillIn() As String
            Get
                Return ResourceManager.GetString("guiTextFillIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property guiTextPercentCharacter() As String
            Get
                Return ResourceManager.GetString("guiTextPercentCharacter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property guiTextPrepare() As String
            Get
                Return ResourceManager.GetString("guiTextPrepare", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property guiTextReports() As String
            Get
                Return ResourceManager.GetString("guiTextReports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfChart() As String
            Get
                Return ResourceManager.GetString("idfChart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfChartIdentifiersFor() As String
            Get
                Return ResourceManager.GetString("idfChartIdentifiersFor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfGQ() As String
            Get
                Return ResourceManager.GetString("idfGQ", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfIdentifiersForCharts() As String
            Get
                Return ResourceManager.GetString("idfIdentifiersForCharts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfIdentifiersForChartsHint() As String
            Get
                Return ResourceManager.GetString("idfIdentifiersForChartsHint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfIdentifiersForGQs() As String
            Get
                Return ResourceManager.GetString("idfIdentifiersForGQs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfIdentifiersForGQsHint() As String
            Get
                Return ResourceManager.GetString("idfIdentifiersForGQsHint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfIdentifiersForProcesses() As String
            Get
                Return ResourceManager.GetString("idfIdentifiersForProcesses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfIdentifiersForRuleChecking() As String
            Get
                Return ResourceManager.GetString("idfIdentifiersForRuleChecking", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfLayoutDefinitions() As String
            Get
                Return ResourceManager.GetString("idfLayoutDefinitions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfProcess() As String
            Get
                Return ResourceManager.GetString("idfProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfSpecificIdentifiers() As String
            Get
                Return ResourceManager.GetString("idfSpecificIdentifiers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfStatusMsgGenerateIdenfiersForProcess() As String
            Get
                Return ResourceManager.GetString("idfStatusMsgGenerateIdenfiersForProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfStatusMsgGenerateIdfForChart() As String
            Get
                Return ResourceManager.GetString("idfStatusMsgGenerateIdfForChart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property idfStatusMsgGenerateIdfsForGQ() As String
            Get
                Return ResourceManager.GetString("idfStatusMsgGenerateIdfsForGQ", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ignored() As String
            Get
                Return ResourceManager.GetString("ignored", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ignoreddescr() As String
            Get
                Return ResourceManager.GetString("ignoreddescr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property indetermineddescr() As String
            Get
                Return ResourceManager.GetString("indetermineddescr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property insertFormattedText() As String
            Get
                Return ResourceManager.GetString("insertFormattedText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property insertUnformattedText() As String
            Get
                Return ResourceManager.GetString("insertUnformattedText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstallScopeAllUsers() As String
            Get
                Return ResourceManager.GetString("InstallScopeAllUsers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstallScopeBoth() As String
            Get
                Return ResourceManager.GetString("InstallScopeBoth", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstallScopeCU() As String
            Get
                Return ResourceManager.GetString("InstallScopeCU", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstallScopeNotFound() As String
            Get
                Return ResourceManager.GetString("InstallScopeNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Larger() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Larger", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mainWindowCmbWhatToShowItem0() As String
            Get
                Return ResourceManager.GetString("mainWindowCmbWhatToShowItem0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowCmbWhatToShowItem1() As String
            Get
                Return ResourceManager.GetString("mainWindowCmbWhatToShowItem1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowCmbWhatToShowItem2() As String
            Get
                Return ResourceManager.GetString("mainWindowCmbWhatToShowItem2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowLblAssessmentSettingsText() As String
            Get
                Return ResourceManager.GetString("mainWindowLblAssessmentSettingsText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowLblNoteForAssessmentText() As String
            Get
                Return ResourceManager.GetString("mainWindowLblNoteForAssessmentText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowLblProcessesToAssessText() As String
            Get
                Return ResourceManager.GetString("mainWindowLblProcessesToAssessText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowMenuItemAssessmentText() As String
            Get
                Return ResourceManager.GetString("mainWindowMenuItemAssessmentText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowMenuItemCloseText() As String
            Get
                Return ResourceManager.GetString("mainWindowMenuItemCloseText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowMenuItemFirstText() As String
            Get
                Return ResourceManager.GetString("mainWindowMenuItemFirstText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowMenuItemLastText() As String
            Get
                Return ResourceManager.GetString("mainWindowMenuItemLastText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowMenuItemNextText() As String
            Get
                Return ResourceManager.GetString("mainWindowMenuItemNextText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowMenuItemPreviousText() As String
            Get
                Return ResourceManager.GetString("mainWindowMenuItemPreviousText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowMenuItemSaveAsText() As String
            Get
                Return ResourceManager.GetString("mainWindowMenuItemSaveAsText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowMenuItemSaveText() As String
            Get
                Return ResourceManager.GetString("mainWindowMenuItemSaveText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowToolStripBtnLanguageText() As String
            Get
                Return ResourceManager.GetString("mainWindowToolStripBtnLanguageText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowToolStripBtnNewText() As String
            Get
                Return ResourceManager.GetString("mainWindowToolStripBtnNewText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowToolStripBtnOpenText() As String
            Get
                Return ResourceManager.GetString("mainWindowToolStripBtnOpenText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowToolStripBtnSaveText() As String
            Get
                Return ResourceManager.GetString("mainWindowToolStripBtnSaveText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mainWindowToolStripButtonPrepareResetToolTipText() As String
            Get
                Return ResourceManager.GetString("mainWindowToolStripButtonPrepareResetToolTipText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property matchesfoundPl() As String
            Get
                Return ResourceManager.GetString("matchesfoundPl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property matchesfoundSng() As String
            Get
                Return ResourceManager.GetString("matchesfoundSng", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property menuInfoCopyToClipboard() As String
            Get
                Return ResourceManager.GetString("menuInfoCopyToClipboard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property menuInfoExplore() As String
            Get
                Return ResourceManager.GetString("menuInfoExplore", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property menuInfoInstalledAt() As String
            Get
                Return ResourceManager.GetString("menuInfoInstalledAt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property menuInfoInstallScope() As String
            Get
                Return ResourceManager.GetString("menuInfoInstallScope", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property menuInfoQuestionnaireAt() As String
            Get
                Return ResourceManager.GetString("menuInfoQuestionnaireAt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property menuInfoTemplatesAt() As String
            Get
                Return ResourceManager.GetString("menuInfoTemplatesAt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property menuItemSaveAdvancedText() As String
            Get
                Return ResourceManager.GetString("menuItemSaveAdvancedText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeCmbAllProcesses() As String
            Get
                Return ResourceManager.GetString("mergeCmbAllProcesses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeCmbCurrentProcess() As String
            Get
                Return ResourceManager.GetString("mergeCmbCurrentProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeCmbOnlyGQs() As String
            Get
                Return ResourceManager.GetString("mergeCmbOnlyGQs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeCmbWholeQuest() As String
            Get
                Return ResourceManager.GetString("mergeCmbWholeQuest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeCurrentQuestionnaire() As String
            Get
                Return ResourceManager.GetString("mergeCurrentQuestionnaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeCurrentValue() As String
            Get
                Return ResourceManager.GetString("mergeCurrentValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeHeader() As String
            Get
                Return ResourceManager.GetString("mergeHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeMergeFile() As String
            Get
                Return ResourceManager.GetString("mergeMergeFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeMerging() As String
            Get
                Return ResourceManager.GetString("mergeMerging", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeMsgCannotMergeAttributeRatings() As String
            Get
                Return ResourceManager.GetString("mergeMsgCannotMergeAttributeRatings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeMsgCompleted() As String
            Get
                Return ResourceManager.GetString("mergeMsgCompleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeMsgCurrentProcessNotClearEtc() As String
            Get
                Return ResourceManager.GetString("mergeMsgCurrentProcessNotClearEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeMsgErrorInvalidPath() As String
            Get
                Return ResourceManager.GetString("mergeMsgErrorInvalidPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeMsgErrorSecondQuest() As String
            Get
                Return ResourceManager.GetString("mergeMsgErrorSecondQuest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeMsgMergeProcessNotClearEtc() As String
            Get
                Return ResourceManager.GetString("mergeMsgMergeProcessNotClearEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeMsgNoSplitScreen() As String
            Get
                Return ResourceManager.GetString("mergeMsgNoSplitScreen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeMsgStatusInfoCannotMerge() As String
            Get
                Return ResourceManager.GetString("mergeMsgStatusInfoCannotMerge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeOptionsAppendUserValuesText() As String
            Get
                Return ResourceManager.GetString("mergeOptionsAppendUserValuesText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeOptionsGrpBoxHeader() As String
            Get
                Return ResourceManager.GetString("mergeOptionsGrpBoxHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeOptionsNameCurrent() As String
            Get
                Return ResourceManager.GetString("mergeOptionsNameCurrent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeOptionsOnlyWhenFirstEmpty() As String
            Get
                Return ResourceManager.GetString("mergeOptionsOnlyWhenFirstEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeOptionsStepByStepInfo() As String
            Get
                Return ResourceManager.GetString("mergeOptionsStepByStepInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeOvertakeValue() As String
            Get
                Return ResourceManager.GetString("mergeOvertakeValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeOvertakeValueFrom() As String
            Get
                Return ResourceManager.GetString("mergeOvertakeValueFrom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeResultsMergedAttributeRatings() As String
            Get
                Return ResourceManager.GetString("mergeResultsMergedAttributeRatings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeResultsMergedNotes() As String
            Get
                Return ResourceManager.GetString("mergeResultsMergedNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeResultsMergedRatings() As String
            Get
                Return ResourceManager.GetString("mergeResultsMergedRatings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeResultsNumberOfProcesses() As String
            Get
                Return ResourceManager.GetString("mergeResultsNumberOfProcesses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeResultsNumOfProcsCurrent() As String
            Get
                Return ResourceManager.GetString("mergeResultsNumOfProcsCurrent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeResultsNumOfProcsMerge() As String
            Get
                Return ResourceManager.GetString("mergeResultsNumOfProcsMerge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeResultsProcessName() As String
            Get
                Return ResourceManager.GetString("mergeResultsProcessName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeResultsStatus() As String
            Get
                Return ResourceManager.GetString("mergeResultsStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeSameAssessmentInfo() As String
            Get
                Return ResourceManager.GetString("mergeSameAssessmentInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mergeValueMergeFile() As String
            Get
                Return ResourceManager.GetString("mergeValueMergeFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgBPQuestionDelete() As String
            Get
                Return ResourceManager.GetString("msgBPQuestionDelete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgCaptionExit() As String
            Get
                Return ResourceManager.GetString("msgCaptionExit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgCaptionSaveAssessment() As String
            Get
                Return ResourceManager.GetString("msgCaptionSaveAssessment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgChangesAfterRestart() As String
            Get
                Return ResourceManager.GetString("msgChangesAfterRestart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgContinue() As String
            Get
                Return ResourceManager.GetString("msgContinue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgDeleteInstancesCaption() As String
            Get
                Return ResourceManager.GetString("msgDeleteInstancesCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgDeleteInstancesText() As String
            Get
                Return ResourceManager.GetString("msgDeleteInstancesText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgDLQuestionDelete() As String
            Get
                Return ResourceManager.GetString("msgDLQuestionDelete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorAnyErrorOnLoadingAssessment() As String
            Get
                Return ResourceManager.GetString("msgErrorAnyErrorOnLoadingAssessment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorAnyErrorOnLoadingQuestionnaire() As String
            Get
                Return ResourceManager.GetString("msgErrorAnyErrorOnLoadingQuestionnaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorAtRepairBrokenLinks() As String
            Get
                Return ResourceManager.GetString("msgErrorAtRepairBrokenLinks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorCannotCopyFile() As String
            Get
                Return ResourceManager.GetString("msgErrorCannotCopyFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorCreateImage() As String
            Get
                Return ResourceManager.GetString("msgErrorCreateImage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorDocIdKeyAlreadyGiven() As String
            Get
                Return ResourceManager.GetString("msgErrorDocIdKeyAlreadyGiven", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorDocIdNoSpecialCharsAllowed() As String
            Get
                Return ResourceManager.GetString("msgErrorDocIdNoSpecialCharsAllowed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorGenericTemplateFileNotFound() As String
            Get
                Return ResourceManager.GetString("msgErrorGenericTemplateFileNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorNoDesignOrLanguageSettings01() As String
            Get
                Return ResourceManager.GetString("msgErrorNoDesignOrLanguageSettings01", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorNoDesignOrLanguageSettings02() As String
            Get
                Return ResourceManager.GetString("msgErrorNoDesignOrLanguageSettings02", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorNoValidTemplateSelected() As String
            Get
                Return ResourceManager.GetString("msgErrorNoValidTemplateSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorPasswordNotValid() As String
            Get
                Return ResourceManager.GetString("msgErrorPasswordNotValid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorRulesFileNotFoundHeader() As String
            Get
                Return ResourceManager.GetString("msgErrorRulesFileNotFoundHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorRulesFileNotFoundText() As String
            Get
                Return ResourceManager.GetString("msgErrorRulesFileNotFoundText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorRulesNotValidHeader() As String
            Get
                Return ResourceManager.GetString("msgErrorRulesNotValidHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorRulesNotValidText() As String
            Get
                Return ResourceManager.GetString("msgErrorRulesNotValidText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorSpellCheckDisabled() As String
            Get
                Return ResourceManager.GetString("msgErrorSpellCheckDisabled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorTitle() As String
            Get
                Return ResourceManager.GetString("msgErrorTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorUnauthorizedMasterFile() As String
            Get
                Return ResourceManager.GetString("msgErrorUnauthorizedMasterFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorUnauthorizedMasterQuest() As String
            Get
                Return ResourceManager.GetString("msgErrorUnauthorizedMasterQuest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgErrorWordnotFound() As String
            Get
                Return ResourceManager.GetString("msgErrorWordnotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgFeatureNotActivated() As String
            Get
                Return ResourceManager.GetString("msgFeatureNotActivated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgHeaderDeleteList() As String
            Get
                Return ResourceManager.GetString("msgHeaderDeleteList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgIdentifiersCreated() As String
            Get
                Return ResourceManager.GetString("msgIdentifiersCreated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgInfoQuestNameNotFound() As String
            Get
                Return ResourceManager.GetString("msgInfoQuestNameNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgInfoQuestNameNotFoundHeader() As String
            Get
                Return ResourceManager.GetString("msgInfoQuestNameNotFoundHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgInformationTitle() As String
            Get
                Return ResourceManager.GetString("msgInformationTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgIniFileNotFound01() As String
            Get
                Return ResourceManager.GetString("msgIniFileNotFound01", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgIniFileNotFound02() As String
            Get
                Return ResourceManager.GetString("msgIniFileNotFound02", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgNoCustomDict() As String
            Get
                Return ResourceManager.GetString("msgNoCustomDict", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgNoIdentifierMapFound() As String
            Get
                Return ResourceManager.GetString("msgNoIdentifierMapFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgNoProcessToAssessSelected() As String
            Get
                Return ResourceManager.GetString("msgNoProcessToAssessSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgNoQuestionnaire() As String
            Get
                Return ResourceManager.GetString("msgNoQuestionnaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgNotApplicable() As String
            Get
                Return ResourceManager.GetString("msgNotApplicable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgNotClearDeletingRating() As String
            Get
                Return ResourceManager.GetString("msgNotClearDeletingRating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgNotifyAboutOldQuestionnaire() As String
            Get
                Return ResourceManager.GetString("msgNotifyAboutOldQuestionnaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgNotRateableDeletingRating() As String
            Get
                Return ResourceManager.GetString("msgNotRateableDeletingRating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgOldFileNotification() As String
            Get
                Return ResourceManager.GetString("msgOldFileNotification", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgProcessRated() As String
            Get
                Return ResourceManager.GetString("msgProcessRated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgQuestionContinue() As String
            Get
                Return ResourceManager.GetString("msgQuestionContinue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgQuestionSaveAssessment() As String
            Get
                Return ResourceManager.GetString("msgQuestionSaveAssessment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgReallyQuit() As String
            Get
                Return ResourceManager.GetString("msgReallyQuit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgReportingErrorPowerPoint() As String
            Get
                Return ResourceManager.GetString("msgReportingErrorPowerPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgReportingErrorWord() As String
            Get
                Return ResourceManager.GetString("msgReportingErrorWord", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgReportingWordCaption() As String
            Get
                Return ResourceManager.GetString("msgReportingWordCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgResetColorSchemes() As String
            Get
                Return ResourceManager.GetString("msgResetColorSchemes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgResetColorSchemesHeader() As String
            Get
                Return ResourceManager.GetString("msgResetColorSchemesHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgResetQuestionnaireHeader() As String
            Get
                Return ResourceManager.GetString("msgResetQuestionnaireHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgResetQuestionnaireText() As String
            Get
                Return ResourceManager.GetString("msgResetQuestionnaireText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgSpellCheckCompleted() As String
            Get
                Return ResourceManager.GetString("msgSpellCheckCompleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgTestText() As String
            Get
                Return ResourceManager.GetString("msgTestText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property navTreeAllProcesses() As String
            Get
                Return ResourceManager.GetString("navTreeAllProcesses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property navTreeGeneralQs() As String
            Get
                Return ResourceManager.GetString("navTreeGeneralQs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property newAssessment() As String
            Get
                Return ResourceManager.GetString("newAssessment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property notAnsw() As String
            Get
                Return ResourceManager.GetString("notAnsw", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property notApplicable() As String
            Get
                Return ResourceManager.GetString("notApplicable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property notapplicabledescr() As String
            Get
                Return ResourceManager.GetString("notapplicabledescr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property notClear() As String
            Get
                Return ResourceManager.GetString("notClear", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property notdetermined() As String
            Get
                Return ResourceManager.GetString("notdetermined", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noteAt() As String
            Get
                Return ResourceManager.GetString("noteAt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property notes() As String
            Get
                Return ResourceManager.GetString("notes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property notRateable() As String
            Get
                Return ResourceManager.GetString("notRateable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property optionsFormAssessmentLanguage() As String
            Get
                Return ResourceManager.GetString("optionsFormAssessmentLanguage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxApplicationInfoText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxApplicationInfoText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxBuildDateText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxBuildDateText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxCompanyNameText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxCompanyNameText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxCopyrightText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxCopyrightText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxCPUInfoNAText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxCPUInfoNAText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxCPUInfoText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxCPUInfoText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxFrameworkVersionText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxFrameworkVersionText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxMemInfoAvailableText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxMemInfoAvailableText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxMemInfoPhysicalText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxMemInfoPhysicalText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxMemInfoText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxMemInfoText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxMemInfoTotalText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxMemInfoTotalText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxMemInfoVirtualText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxMemInfoVirtualText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxOsInfoLanguageText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxOsInfoLanguageText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxOsInfoNameText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxOsInfoNameText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxOsInfoText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxOsInfoText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxOsInfoVersionText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxOsInfoVersionText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxProductNameText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxProductNameText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxSystemInfoText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxSystemInfoText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property osInfoBoxVersionText() As String
            Get
                Return ResourceManager.GetString("osInfoBoxVersionText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property otherProcesses() As String
            Get
                Return ResourceManager.GetString("otherProcesses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property passwdEditedMsgText() As String
            Get
                Return ResourceManager.GetString("passwdEditedMsgText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property passwdFormActionChanged() As String
            Get
                Return ResourceManager.GetString("passwdFormActionChanged", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property passwdFormActionRemoved() As String
            Get
                Return ResourceManager.GetString("passwdFormActionRemoved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property passwdFormActionSaved() As String
            Get
                Return ResourceManager.GetString("passwdFormActionSaved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property passwdFormEmptyPwdNotValid() As String
            Get
                Return ResourceManager.GetString("passwdFormEmptyPwdNotValid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property passwdFormOldPwdNotValid() As String
            Get
                Return ResourceManager.GetString("passwdFormOldPwdNotValid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property passwdFormPwdDoesNotMatch() As String
            Get
                Return ResourceManager.GetString("passwdFormPwdDoesNotMatch", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property passwdFormPwdInvalid() As String
            Get
                Return ResourceManager.GetString("passwdFormPwdInvalid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property passwdFormText() As String
            Get
                Return ResourceManager.GetString("passwdFormText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property powerPointDocs() As String
            Get
                Return ResourceManager.GetString("powerPointDocs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property questPathHeaderDefault() As String
            Get
                Return ResourceManager.GetString("questPathHeaderDefault", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property questPathHeaderName() As String
            Get
                Return ResourceManager.GetString("questPathHeaderName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property questPathHeaderPath() As String
            Get
                Return ResourceManager.GetString("questPathHeaderPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RatingCompleteAnsw() As String
            Get
                Return ResourceManager.GetString("RatingCompleteAnsw", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RatingInProgressAnsw() As String
            Get
                Return ResourceManager.GetString("RatingInProgressAnsw", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportCustomTemplates() As String
            Get
                Return ResourceManager.GetString("reportCustomTemplates", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingExcelCouldNotOpen() As String
            Get
                Return ResourceManager.GetString("reportingExcelCouldNotOpen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingExcelCouldNotSave() As String
            Get
                Return ResourceManager.GetString("reportingExcelCouldNotSave", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingExcelNotInstalled() As String
            Get
                Return ResourceManager.GetString("reportingExcelNotInstalled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingExcelWriteToWorksheet() As String
            Get
                Return ResourceManager.GetString("reportingExcelWriteToWorksheet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingHTMLChartsHeader() As String
            Get
                Return ResourceManager.GetString("reportingHTMLChartsHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingHTMLGQHeader() As String
            Get
                Return ResourceManager.GetString("reportingHTMLGQHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingHTMLIndexTitle() As String
            Get
                Return ResourceManager.GetString("reportingHTMLIndexTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingHTMLLinkGoToTop() As String
            Get
                Return ResourceManager.GetString("reportingHTMLLinkGoToTop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingHTMLLinkPrefixNext() As String
            Get
                Return ResourceManager.GetString("reportingHTMLLinkPrefixNext", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingHTMLLinkPrefixPrev() As String
            Get
                Return ResourceManager.GetString("reportingHTMLLinkPrefixPrev", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingHTMLLinkSuffixGQ() As String
            Get
                Return ResourceManager.GetString("reportingHTMLLinkSuffixGQ", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingHTMLLinkSuffixProcess() As String
            Get
                Return ResourceManager.GetString("reportingHTMLLinkSuffixProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingHTMLProcessesHeader() As String
            Get
                Return ResourceManager.GetString("reportingHTMLProcessesHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorChartLegend() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorChartLegend", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorFormatHeading() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorFormatHeading", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorHeading() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorHeading", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorInsertCharts() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorInsertCharts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorInsertLines() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorInsertLines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorInsertNotes() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorInsertNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorRatingField() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorRatingField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorRemoveEmptyHeadings() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorRemoveEmptyHeadings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorRemoveIdentifier() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorRemoveIdentifier", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorRemoveTooMuchLines() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorRemoveTooMuchLines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorUpdateToC() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorUpdateToC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingMacroErrorUserTexts() As String
            Get
                Return ResourceManager.GetString("reportingMacroErrorUserTexts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingSaveGeneratedReportTo() As String
            Get
                Return ResourceManager.GetString("reportingSaveGeneratedReportTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingSaveIdentifiersTo() As String
            Get
                Return ResourceManager.GetString("reportingSaveIdentifiersTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgAddApplicableText() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgAddApplicableText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgAddChart() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgAddChart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgAddEvidenceText() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgAddEvidenceText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgAddFixText() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgAddFixText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgAddHR() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgAddHR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgAddRatingField() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgAddRatingField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgAddRTFText() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgAddRTFText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgAddText() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgAddText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgAddUserText() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgAddUserText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgGenerateChart() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgGenerateChart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgGenerateCharts() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgGenerateCharts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgGenerateGQ() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgGenerateGQ", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgGenerateGQs() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgGenerateGQs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgGeneratePartFor() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgGeneratePartFor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgGenerateProcess() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgGenerateProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgGenerateProcesses() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgGenerateProcesses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgGenerateSpecificInfo() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgGenerateSpecificInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgGenericPart() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgGenericPart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgInitializeCharting() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgInitializeCharting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgMacroChartLegend() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgMacroChartLegend", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgMacroFormatHeading() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgMacroFormatHeading", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgMacroInsertCharts() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgMacroInsertCharts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgMacroInsertLines() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgMacroInsertLines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgMacroInsertNotes() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgMacroInsertNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgMacroRatingField() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgMacroRatingField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgMacroRemoveEmptyHeadings() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgMacroRemoveEmptyHeadings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgMacroRemoveEmptyIdentifier() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgMacroRemoveEmptyIdentifier", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgMacroRemoveTooMuchLines() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgMacroRemoveTooMuchLines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgMacroUserTexts() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgMacroUserTexts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgSaveFile() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgSaveFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusMsgUpdateToC() As String
            Get
                Return ResourceManager.GetString("reportingStatusMsgUpdateToC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingStatusRuleCheckResult() As String
            Get
                Return ResourceManager.GetString("reportingStatusRuleCheckResult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingWordNotExecuteMacrosPartOne() As String
            Get
                Return ResourceManager.GetString("reportingWordNotExecuteMacrosPartOne", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportingWordNotExecuteMacrosPartTwo() As String
            Get
                Return ResourceManager.GetString("reportingWordNotExecuteMacrosPartTwo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportLangSpecificTemplateSuffix() As String
            Get
                Return ResourceManager.GetString("reportLangSpecificTemplateSuffix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reportStandardTemplates() As String
            Get
                Return ResourceManager.GetString("reportStandardTemplates", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ribbonButtonNewLoadSelProcess() As String
            Get
                Return ResourceManager.GetString("ribbonButtonNewLoadSelProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChk0WarningsDetected() As String
            Get
                Return ResourceManager.GetString("rulChk0WarningsDetected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChk1Rule() As String
            Get
                Return ResourceManager.GetString("rulChk1Rule", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChk1Warningdetected() As String
            Get
                Return ResourceManager.GetString("rulChk1Warningdetected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkActions() As String
            Get
                Return ResourceManager.GetString("rulChkActions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkAGE() As String
            Get
                Return ResourceManager.GetString("rulChkAGE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkAPA() As String
            Get
                Return ResourceManager.GetString("rulChkAPA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkAtProcess() As String
            Get
                Return ResourceManager.GetString("rulChkAtProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkAtProcesses() As String
            Get
                Return ResourceManager.GetString("rulChkAtProcesses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkBasePractice() As String
            Get
                Return ResourceManager.GetString("rulChkBasePractice", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkCheckedAndPassed() As String
            Get
                Return ResourceManager.GetString("rulChkCheckedAndPassed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkCheckedAndPassedUCASE() As String
            Get
                Return ResourceManager.GetString("rulChkCheckedAndPassedUCASE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkCheckedRules() As String
            Get
                Return ResourceManager.GetString("rulChkCheckedRules", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkCheckingOf() As String
            Get
                Return ResourceManager.GetString("rulChkCheckingOf", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkClickToIgnoreRec() As String
            Get
                Return ResourceManager.GetString("rulChkClickToIgnoreRec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkClickToIgnoreRule() As String
            Get
                Return ResourceManager.GetString("rulChkClickToIgnoreRule", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkClickToRaiseError() As String
            Get
                Return ResourceManager.GetString("rulChkClickToRaiseError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkClickToRaiseIndetermined() As String
            Get
                Return ResourceManager.GetString("rulChkClickToRaiseIndetermined", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkClickToRaiseSatisfied() As String
            Get
                Return ResourceManager.GetString("rulChkClickToRaiseSatisfied", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkClickToRaiseWarning() As String
            Get
                Return ResourceManager.GetString("rulChkClickToRaiseWarning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkClickToUnIgnoreRec() As String
            Get
                Return ResourceManager.GetString("rulChkClickToUnIgnoreRec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkClickToUnIgnoreRule() As String
            Get
                Return ResourceManager.GetString("rulChkClickToUnIgnoreRule", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkComplete() As String
            Get
                Return ResourceManager.GetString("rulChkComplete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkCompleted() As String
            Get
                Return ResourceManager.GetString("rulChkCompleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkCompleteNoViolation() As String
            Get
                Return ResourceManager.GetString("rulChkCompleteNoViolation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkCompleteOneNoViolation() As String
            Get
                Return ResourceManager.GetString("rulChkCompleteOneNoViolation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkCompleteOneViolation() As String
            Get
                Return ResourceManager.GetString("rulChkCompleteOneViolation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkCompleteSeveralNoViolation() As String
            Get
                Return ResourceManager.GetString("rulChkCompleteSeveralNoViolation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkCompleteViolationsFound() As String
            Get
                Return ResourceManager.GetString("rulChkCompleteViolationsFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkDetailsFor() As String
            Get
                Return ResourceManager.GetString("rulChkDetailsFor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkDEX() As String
            Get
                Return ResourceManager.GetString("rulChkDEX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkDID() As String
            Get
                Return ResourceManager.GetString("rulChkDID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkError() As String
            Get
                Return ResourceManager.GetString("rulChkError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkErrorAnd() As String
            Get
                Return ResourceManager.GetString("rulChkErrorAnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkErrorsAnd() As String
            Get
                Return ResourceManager.GetString("rulChkErrorsAnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkErrorsAndUCASE() As String
            Get
                Return ResourceManager.GetString("rulChkErrorsAndUCASE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkExplanation() As String
            Get
                Return ResourceManager.GetString("rulChkExplanation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkFilename() As String
            Get
                Return ResourceManager.GetString("rulChkFilename", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkGenericPractice() As String
            Get
                Return ResourceManager.GetString("rulChkGenericPractice", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkMBD() As String
            Get
                Return ResourceManager.GetString("rulChkMBD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkNone() As String
            Get
                Return ResourceManager.GetString("rulChkNone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkNotApplicableRules() As String
            Get
                Return ResourceManager.GetString("rulChkNotApplicableRules", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkNotApplicableRulesAndRecommendations() As String
            Get
                Return ResourceManager.GetString("rulChkNotApplicableRulesAndRecommendations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkNotApplicableRulesAndRecommendationsUCASE() As String
            Get
                Return ResourceManager.GetString("rulChkNotApplicableRulesAndRecommendationsUCASE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkNotApplicableRulesUCASE() As String
            Get
                Return ResourceManager.GetString("rulChkNotApplicableRulesUCASE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkNotSavedLastSavedAt() As String
            Get
                Return ResourceManager.GetString("rulChkNotSavedLastSavedAt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkNotSavedYet() As String
            Get
                Return ResourceManager.GetString("rulChkNotSavedYet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkPLS() As String
            Get
                Return ResourceManager.GetString("rulChkPLS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkProcess() As String
            Get
                Return ResourceManager.GetString("rulChkProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkProcessAttribute() As String
            Get
                Return ResourceManager.GetString("rulChkProcessAttribute", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkProcesses() As String
            Get
                Return ResourceManager.GetString("rulChkProcesses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRecommendation() As String
            Get
                Return ResourceManager.GetString("rulChkRecommendation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRecToInd() As String
            Get
                Return ResourceManager.GetString("rulChkRecToInd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRecToRai() As String
            Get
                Return ResourceManager.GetString("rulChkRecToRai", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRecToSat() As String
            Get
                Return ResourceManager.GetString("rulChkRecToSat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRule() As String
            Get
                Return ResourceManager.GetString("rulChkRule", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRules() As String
            Get
                Return ResourceManager.GetString("rulChkRules", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRulesAt() As String
            Get
                Return ResourceManager.GetString("rulChkRulesAt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRulesAtProcess() As String
            Get
                Return ResourceManager.GetString("rulChkRulesAtProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRulToInd() As String
            Get
                Return ResourceManager.GetString("rulChkRulToInd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRulToRai() As String
            Get
                Return ResourceManager.GetString("rulChkRulToRai", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkRulToSat() As String
            Get
                Return ResourceManager.GetString("rulChkRulToSat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkSavedLastSavedAt() As String
            Get
                Return ResourceManager.GetString("rulChkSavedLastSavedAt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkSpecificEnvironments() As String
            Get
                Return ResourceManager.GetString("rulChkSpecificEnvironments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkStatus() As String
            Get
                Return ResourceManager.GetString("rulChkStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkThere() As String
            Get
                Return ResourceManager.GetString("rulChkThere", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkTPS() As String
            Get
                Return ResourceManager.GetString("rulChkTPS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkViolationsOfRulesDetected() As String
            Get
                Return ResourceManager.GetString("rulChkViolationsOfRulesDetected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkWarning() As String
            Get
                Return ResourceManager.GetString("rulChkWarning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkWarnings() As String
            Get
                Return ResourceManager.GetString("rulChkWarnings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkWarningsDetected() As String
            Get
                Return ResourceManager.GetString("rulChkWarningsDetected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkWere() As String
            Get
                Return ResourceManager.GetString("rulChkWere", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkWere0ErrorsAnd() As String
            Get
                Return ResourceManager.GetString("rulChkWere0ErrorsAnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkWere1ErrorAnd() As String
            Get
                Return ResourceManager.GetString("rulChkWere1ErrorAnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkWereNoViolationOfRulesDetected() As String
            Get
                Return ResourceManager.GetString("rulChkWereNoViolationOfRulesDetected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkWithErrorAtRules() As String
            Get
                Return ResourceManager.GetString("rulChkWithErrorAtRules", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rulChkWithWarningAtRecommendations() As String
            Get
                Return ResourceManager.GetString("rulChkWithWarningAtRecommendations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property satisfied() As String
            Get
                Return ResourceManager.GetString("satisfied", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property satisfieddescr() As String
            Get
                Return ResourceManager.GetString("satisfieddescr", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property search() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("search", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property setColorInfoTextControlObjective() As String
            Get
                Return ResourceManager.GetString("setColorInfoTextControlObjective", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property setColorInfoTextStdTextBoxColor() As String
            Get
                Return ResourceManager.GetString("setColorInfoTextStdTextBoxColor", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Smaller() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Smaller", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property spellCheckLangEnglish() As String
            Get
                Return ResourceManager.GetString("spellCheckLangEnglish", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spellCheckLangGerman() As String
            Get
                Return ResourceManager.GetString("spellCheckLangGerman", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property statusAdjustingAssessmentGUI() As String
            Get
                Return ResourceManager.GetString("statusAdjustingAssessmentGUI", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property statusDeserializingQuestionnaires() As String
            Get
                Return ResourceManager.GetString("statusDeserializingQuestionnaires", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property statusSetAssessmentSettings() As String
            Get
                Return ResourceManager.GetString("statusSetAssessmentSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property stdColorToolTipBlue() As String
            Get
                Return ResourceManager.GetString("stdColorToolTipBlue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property stdColorToolTipDarkRed() As String
            Get
                Return ResourceManager.GetString("stdColorToolTipDarkRed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property stdColorToolTipGreen() As String
            Get
                Return ResourceManager.GetString("stdColorToolTipGreen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property stdColorToolTipOrange() As String
            Get
                Return ResourceManager.GetString("stdColorToolTipOrange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property suggestedRatingEmpty() As String
            Get
                Return ResourceManager.GetString("suggestedRatingEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property suggestedRatingHeader() As String
            Get
                Return ResourceManager.GetString("suggestedRatingHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property suggestedRatingText() As String
            Get
                Return ResourceManager.GetString("suggestedRatingText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property suggestedRatingToolTip() As String
            Get
                Return ResourceManager.GetString("suggestedRatingToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property summary() As String
            Get
                Return ResourceManager.GetString("summary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property toolStripBtnCheckDocLinks() As String
            Get
                Return ResourceManager.GetString("toolStripBtnCheckDocLinks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property toolStripBtnDeleteList() As String
            Get
                Return ResourceManager.GetString("toolStripBtnDeleteList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property toolStripBtnDocListCopy() As String
            Get
                Return ResourceManager.GetString("toolStripBtnDocListCopy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property toolStripBtnExportList() As String
            Get
                Return ResourceManager.GetString("toolStripBtnExportList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property toolStripBtnImportList() As String
            Get
                Return ResourceManager.GetString("toolStripBtnImportList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property toolStripBtnLoadFromClipboard() As String
            Get
                Return ResourceManager.GetString("toolStripBtnLoadFromClipboard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property toolStripBtnLocOfFile() As String
            Get
                Return ResourceManager.GetString("toolStripBtnLocOfFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property toolStripBtnRepairBrokenLinks() As String
            Get
                Return ResourceManager.GetString("toolStripBtnRepairBrokenLinks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property toolStripBtnSaveToClipboard() As String
            Get
                Return ResourceManager.GetString("toolStripBtnSaveToClipboard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property toolTipRefreshTemplates() As String
            Get
                Return ResourceManager.GetString("toolTipRefreshTemplates", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property warningdescr() As String
            Get
                Return ResourceManager.GetString("warningdescr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property wordDocs() As String
            Get
                Return ResourceManager.GetString("wordDocs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property wordRptWeakness() As String
            Get
                Return ResourceManager.GetString("wordRptWeakness", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
