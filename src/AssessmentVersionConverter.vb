' Upgrades a loaded assessment to the layout the tool now uses and records in a shared flag
' whether that happened. convertAssessment first finds the highest MinToolVersion declared by any
' of the assessment's settings files, and runs the in-place conversion only when none declares
' one. The conversion moves values stored as en-GB specific texts into dedicated process and
' attribute properties. It also re-keys weighting and answer-required texts from en-GB to
' SettingsField.
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.Languages

Public NotInheritable Class AssessmentVersionConverter

    Private Sub New()

    End Sub

    ''' <summary>
    ''' Within this class it is set to True after a conversion and to False when the first process
    ''' already has an order number. A run skipped because a version was found leaves it unchanged.
    ''' </summary>
    Private Shared AVCShowConvertedMsg As Boolean = False
    Public Shared Property ShowConvertedMsg() As Boolean
        Get
            Return AVCShowConvertedMsg
        End Get
        Set(ByVal value As Boolean)
            AVCShowConvertedMsg = value
        End Set
    End Property

    Public Shared Sub convertAssessment(ByRef assTool As IQuestToolOperator)

        Dim highestVersion As System.Version = getHighestVersionNumber(assTool.Assessment)

        ' A missing version means no settings file named a minimum tool version, which is the only
        ' case converted; any version found, however low, skips conversion.
        If IsNothing(highestVersion) Then
            makeAssessment131compatible(assTool)
        End If

    End Sub

    Private Shared Sub makeAssessment131compatible(ByRef assTool As IQuestToolOperator)

        'check whether the assessment has to be converted
        For Each entry As System.Collections.DictionaryEntry In assTool.Assessment.StandardTextsPD.Processes

            ' Only the first process is examined, because both branches leave the loop. An empty
            ' OriginalOrderNr goes on to convert, otherwise the method stops without changes. With
            ' no processes at all, conversion proceeds and ShowConvertedMsg ends up True.
            Dim prozSTE As StandardTextsProcessDimension.Process = entry.Value
            If (String.IsNullOrEmpty(prozSTE.OriginalOrderNr)) Then
                Exit For
            End If

            'all assessments, that have been created after 3.1.31 have orderNr assigned
            ShowConvertedMsg = False
            Exit Sub
        Next

        Dim vStr As String
        Dim prozStdTextsSpecTextsOriginalOrderNr As StandardTextsCapabilityDimension.SpecificText

        For Each proz As StandardTextsProcessDimension.Process In assTool.Assessment.StandardTextsPD.Processes.Values
            ' The order number is read from the en-GB entry of the OriginalOrderNr specific text
            ' and copied into the property; the specific text is then removed so the value lives
            ' in one place.
            prozStdTextsSpecTextsOriginalOrderNr = proz.SpecificTextsAnyPD("OriginalOrderNr")
            vStr = CType(prozStdTextsSpecTextsOriginalOrderNr.SpecificTextValue("en-GB"), Lang).ContentList.LangText
            proz.OriginalOrderNr = vStr
            proz.SpecificTextsAnyPD.Remove("OriginalOrderNr")
            ' Each converted process is marked as part of the assessment, and its InAssessment
            ' specific text is dropped.
            proz.InAssessment = "1"
            proz.SpecificTextsAnyPD.Remove("InAssessment")

            'set correct LangIDs for PracticeWeighting and Has2beanswered
            Dim langEntry As Lang
            For Each procObject As StandardTextsProcessDimension.ProcessObject In proz.ProcessObjects.Values

                For Each stSpecTextsWeightingHas2beanswered As StandardTextsCapabilityDimension.SpecificText In procObject.SpecificTexts.Values
                    If (stSpecTextsWeightingHas2beanswered.SpecificTextId.Equals("PracticeWeighting") _
                    Or stSpecTextsWeightingHas2beanswered.SpecificTextId.Equals("Has2beanswered")) Then
                        ' The same Lang object is re-keyed: both its LangId and its dictionary key
                        ' change from en-GB to SettingsField, marking the value as a setting
                        ' rather than translatable text.
                        langEntry = stSpecTextsWeightingHas2beanswered.SpecificTextValue("en-GB")
                        langEntry.LangId = "SettingsField"
                        stSpecTextsWeightingHas2beanswered.SpecificTextValue.Remove("en-GB")
                        stSpecTextsWeightingHas2beanswered.SpecificTextValue.Add("SettingsField", langEntry)
                    End If
                Next

            Next

        Next

        'Capability Dimension
        Dim sCD As StandardTextsCapabilityDimension.ProcessAttrib
        Dim sCDSpecText As StandardTextsCapabilityDimension.SpecificText
        For Each entryCD As StandardTextsCapabilityDimension.ProcessAttrib In assTool.Assessment.StandardTextsCD.ProcessAttributes.Values

            sCD = CType(entryCD, StandardTextsCapabilityDimension.ProcessAttrib)
            ' Capability attributes get the same treatment: Belongs2slider moves into its property
            ' and is removed, and GenericPracticeWeighting and Has2beanswered entries are re-keyed
            ' to SettingsField.
            sCDSpecText = sCD.SpecificTextsAnyCD("Belongs2slider")
            vStr = CType(sCDSpecText.SpecificTextValue("en-GB"), Lang).ContentList.LangText
            sCD.Belongs2slider = vStr

            sCD.SpecificTextsAnyCD.Remove("Belongs2slider")
            Dim prozAttribObject As StandardTextsCapabilityDimension.ProcessAttribObject

            For Each prozAttribObject In sCD.ProcessAttribObjects.Values

                Dim langEntry As Lang
                For Each stSpecTextsWeightingHas2beanswered As StandardTextsCapabilityDimension.SpecificText In prozAttribObject.SpecificTexts.Values
                    If (stSpecTextsWeightingHas2beanswered.SpecificTextId.Equals("GenericPracticeWeighting") _
                        Or stSpecTextsWeightingHas2beanswered.SpecificTextId.Equals("Has2beanswered")) Then
                        langEntry = stSpecTextsWeightingHas2beanswered.SpecificTextValue("en-GB")
                        langEntry.LangId = "SettingsField"
                        stSpecTextsWeightingHas2beanswered.SpecificTextValue.Remove("en-GB")
                        stSpecTextsWeightingHas2beanswered.SpecificTextValue.Add("SettingsField", langEntry)
                    End If
                Next

            Next

        Next

        'remember that this assessment was converted
        ShowConvertedMsg = True

    End Sub

    ''' <summary>
    ''' Returns the highest version number from all settings files
    ''' </summary>
    Private Shared Function getHighestVersionNumber(ByRef assessment As CurrentQuestAssessment) As System.Version

        'go thru the tool settings files
        Dim highestVersion As System.Version = Nothing
        ' Each call folds one settings file's MinToolVersion into highestVersion, which stays
        ' Nothing until a non-empty string is seen.
        rememberHigherToolVersion(highestVersion, assessment.GlobalAssessmentSettings.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.LayoutAreasPD.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.LayoutAreasCD.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.LayoutAreasGQ.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.FixTexts.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.SpecificTextFieldsPD.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.SpecificTextFieldsCD.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.UserFields.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.LayoutDefinitionPD.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.LayoutDefinitionCD.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.LayoutDefinitionGQ.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.StandardTextsPD.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.StandardTextsCD.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.UserData.MinToolVersion)
        rememberHigherToolVersion(highestVersion, assessment.AssessmentCharts.MinToolVersion)

        Return highestVersion

    End Function

    Private Shared Sub rememberHigherToolVersion(ByRef highestVersion As System.Version, _
                                           ByVal versionStringToCheck As String)

        ' Empty or missing strings are ignored. A non-empty string that System.Version cannot
        ' parse throws, for example one with a single component.
        If String.IsNullOrEmpty(versionStringToCheck) Then
            Exit Sub
        End If

        Dim sToCheck As New Version(versionStringToCheck)
        If IsNothing(highestVersion) Then
            highestVersion = sToCheck
        Else
            ' Versions compare component by component, so "3.2" beats "3.1.31": the minor part 2
            ' exceeds 1 before the build part is looked at.
            If sToCheck.CompareTo(highestVersion) > 0 Then
                highestVersion = sToCheck
            End If
        End If

    End Sub

End Class
