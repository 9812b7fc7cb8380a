' Works out how far an assessment has been filled in and handles a few text box events.
' CheckFillInProgress looks at one process's user values and counts the ones it needs and the ones
' it has. It collects a message for the first relevant missing field, or for the last missing
' slider, and turns the counts into a FillInProgress status. CheckFillInProgressGQ does a simpler
' count over the first general questionnaire list. The event handlers turn on spell checking,
' clear a field that still shows its predefined value, and move Tab focus past hidden controls and
' labels.
Imports Torrelio.QuestTool.CommandButtonConstants
Imports Torrelio.QuestTool.Helpers
Imports Torrelio.QuestTool.Logging


Imports C1.Win.C1SpellChecker

Imports Torrelio

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator


#Region "generic properties"

#End Region

#Region "useful functions"

    ''' <summary>
    ''' Returns a tuple of (status, needed count, assessed count, message). Values on capability
    ''' levels above the process's CLmax are skipped. So are values whose field id matches one of
    ''' the excluded field names. Every other value counts as needed, and as assessed when its text
    ''' is neither empty nor STR_ResetValue.
    ''' </summary>
    Public Function CheckFillInProgress(ProcessID As String) As Tuple(Of IQuestToolOperator.FillInProgress, Integer, Integer, String) Implements IQuestToolOperator.CheckFillInProgress

        ' ProcessID must be a key in UserDataListProcesses; the entry's value dictionary is keyed
        ' as "FieldId;DataObjectId", which the BP/GP lookups below rely on.
        Dim AssessProId As Assessment.UserInput.UserValueDictionary = CType(QTOAssessment.UserData.UserDataListProcesses(ProcessID), Assessment.UserInput.AssessedProcessEntry).ProcessUserValues
        Dim NumberOfNeededUvs As Integer = 0
        Dim NumberOfAssessedUvs As Integer = 0
        Dim NumberOfNeededRatCompl As Integer = 0
        Dim NumberOfAssessedRatCompl As Integer = 0
        Dim msgString As String
        Dim SliderRatingMissing As Boolean = False
        Dim FirstgroupMessageRemaining As Boolean
        Dim FieldsNeeded As New List(Of String)

        ' Reflection gathers the names that exclude a value from counting; adding a constant to
        ' UserFieldNameConst therefore silently removes matching fields from the progress count.
        Dim fields As System.Reflection.FieldInfo() = GetType(Torrelio.QuestTool.Assessment.[const].UserFieldNameConst).GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
        For Each field As System.Reflection.FieldInfo In fields
            ' IsLiteral without IsInitOnly selects Const fields only; Shared ReadOnly fields are
            ' left out, and the type check keeps only string constants.
            If field.IsLiteral AndAlso field.IsInitOnly = False Then
                Dim fieldvalue As Object = field.GetValue(Nothing)
                If fieldvalue.GetType Is GetType(String) Then
                    FieldsNeeded.Add(DirectCast(fieldvalue, String))
                End If
            End If
        Next
        ' The two extra names are excluded as well, while the two rating names are taken back out
        ' so that those fields still count; Remove is a no-op when the constant is absent.
        FieldsNeeded.Add("OutputWP")
        FieldsNeeded.Add("InputWP")
        FieldsNeeded.Remove("ratingPercentPractice")
        FieldsNeeded.Remove("RatingPercentP")


        ' A process-specific CLmax overrides the user setting; either value must parse as an
        ' integer for CInt below.
        Dim CLmaxProcess As String = GetProcessUserValue("CLmax", ProcessID)
        If CLmaxProcess = "" Then
            CLmaxProcess = UserSettings.MaxAssessedCapabilityLevel
        End If

        Dim ProFirstSlider As Integer = 0
        ' ProFirstSlider counts the sliders at or below CLmax, so it is the index of the first
        ' slider above the assessed range.
        For Each curSlider As Assessment.GlobalSettings.Slider In AssessmentTool.Assessment.GlobalAssessmentSettings.Sliders.Slider
            If curSlider.CapLevel <= CInt(CLmaxProcess) Then
                ProFirstSlider = ProFirstSlider + 1
            End If
        Next

        ' Holds one "PA0"+j name per slider above CLmax. Example: with 9 sliders and
        ' ProFirstSlider 3, j runs 4..9 and the array is PA04..PA09, six entries.
        Dim PALevels(AssessmentTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count - ProFirstSlider - 1) As String
        For j As Integer = ProFirstSlider + 1 To AssessmentTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count
            PALevels(j - ProFirstSlider - 1) = "PA0" + j.ToString
        Next

        msgString = ""
        FirstgroupMessageRemaining = True
        ' Only the BP/GP and first-group branches fill msgString if it is still empty. The slider
        ' branch always overwrites it, so a missing slider's message beats any other.
        For Each myProcUF As DictionaryEntry In CType(AssessProId, Hashtable)

            Dim myCurProcUV As Assessment.UserInput.UserValue = CType(myProcUF.Value, Assessment.UserInput.UserValue)
            Dim NeedOnlyGiven As Boolean

            NeedOnlyGiven = True
            '# we check, if the Datafield is an assessment field (PA document field)
            'or a ba document field or in a special case, the directly needed PA 

            Dim NeedOfUfCheck As Boolean = True
            ' Substring match: any value whose DataObjectId contains a level above CLmax is
            ' ignored entirely, neither needed nor assessed.
            For Each ProcAttLev As String In PALevels
                If myCurProcUV.DataObjectId.Contains(ProcAttLev) Then
                    NeedOfUfCheck = False
                End If
            Next

            If NeedOfUfCheck Then
                For Each neededField As String In FieldsNeeded

                    ' Substring match again, so a constant like "Note" also excludes "BPNote" or
                    ' "NotePA" unless those are themselves handled by Remove above.
                    If myCurProcUV.UserFieldId.Contains(neededField) Then
                        NeedOnlyGiven = False
                    End If
                Next

                ' Highest practice rating as a string, e.g. StepAmount 4 gives "3"; a weakness or
                ' note may stay empty when its practice carries this rating.
                Dim maxPracticeRating As Integer = QTOAssessment.GlobalAssessmentSettings.RatingScales.RatingScalePractice.StepAmount - 1

                ' The note of PA01 is never required, even when its field id passes the filter.
                If NeedOnlyGiven And Not (myCurProcUV.DataObjectId.Contains("PA01") And myCurProcUV.UserFieldId.Equals("NotePA")) Then
                    NumberOfNeededUvs = NumberOfNeededUvs + 1
                    ' Rating fields are counted separately by their dictionary key so that a fully
                    ' rated process can be reported as ratingComplete even when texts are still
                    ' missing.
                    If myProcUF.Key.ToString.Contains("RatingBP") Or myProcUF.Key.ToString.Contains("RatingGP") Or myProcUF.Key.ToString.Contains("ratingPercentPractice") Then
                        NumberOfNeededRatCompl = NumberOfNeededRatCompl + 1
                    End If

                    ' STR_ResetValue counts as empty, so a field reset by the user is missing
                    ' again.
                    If Not (myCurProcUV.TextValue = "" Or myCurProcUV.TextValue = STR_ResetValue) Then

                        NumberOfAssessedUvs = NumberOfAssessedUvs + 1
                        If myProcUF.Key.ToString.Contains("RatingBP") Or myProcUF.Key.ToString.Contains("RatingGP") Or myProcUF.Key.ToString.Contains("ratingPercentPractice") Then
                            NumberOfAssessedRatCompl = NumberOfAssessedRatCompl + 1
                        End If

                    Else
                        ' A missing slider rating sets SliderRatingMissing, which later blocks
                        ' both the AllAnswered and ratingComplete results.
                        If myCurProcUV.UserFieldId.Contains("ratingPercentPractice") Then
                            SliderRatingMissing = True
                            msgString = String.Format(My.Resources.Resources.currentMissingRating, My.Resources.Resources.fillinProgressSlider) & " " & GetProcessAttributeText(myCurProcUV.DataObjectId, "processattributeAcr")
                        ElseIf myCurProcUV.UserFieldId.Contains("BPNote") Then
                            ' An empty BP note is accepted, and counted as assessed, when a
                            ' BPWeakness entry exists and the matching RatingBPs value is the
                            ' maximum rating.
                            If AssessProId.ContainsKey("BPWeakness;" + myCurProcUV.DataObjectId) And CType(AssessProId("RatingBPs;" + myCurProcUV.DataObjectId), Assessment.UserInput.UserValue).TextValue = maxPracticeRating.ToString Then
                                NumberOfAssessedUvs = NumberOfAssessedUvs + 1
                            ElseIf msgString Is "" Then
                                Dim fieldName As String = ""
                                Try
                                    ' Looks up the BP acronym in the current assessment language;
                                    ' any missing link in the chain throws and leaves fieldName
                                    ' empty.
                                    fieldName = CType(CType(CType(CType(QTOAssessment.StandardTextsPD.Processes(ProcessID), Assessment.StandardTextsProcessDimension.Process).ProcessObjects(myCurProcUV.DataObjectId), Assessment.StandardTextsProcessDimension.ProcessObject).SpecificTexts("BPAcr"), Assessment.StandardTextsCapabilityDimension.SpecificText).SpecificTextValue(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                                    ' With ".BP." the text after the second dot is kept, e.g.
                                    ' "X.1.BP.3" gives "BP.3"; otherwise only the part after the
                                    ' last dot is kept.
                                    If fieldName.Contains(".BP.") Then
                                        fieldName = fieldName.Substring(fieldName.IndexOf(".", fieldName.IndexOf("."c) + 1) + 1)
                                    Else
                                        fieldName = fieldName.Substring(fieldName.LastIndexOf("."c) + 1)
                                    End If
                                Catch ex As Exception
                                    Logger.log(Me).Debug("couldn't get Acronym for bpnote")
                                End Try
                                msgString = String.Format(My.Resources.Resources.currentMissingRating, fieldName)
                            End If
                        ElseIf myCurProcUV.UserFieldId.Contains("GPNote") Then
                            ' Same rule as for BP notes, using the GP weakness and GP rating
                            ' entries.
                            If AssessProId.ContainsKey("GPWeakness;" + myCurProcUV.DataObjectId) And CType(AssessProId("RatingGPs;" + myCurProcUV.DataObjectId), Assessment.UserInput.UserValue).TextValue = maxPracticeRating.ToString Then
                                NumberOfAssessedUvs = NumberOfAssessedUvs + 1
                            ElseIf msgString Is "" Then
                                Dim fieldName As String = ""
                                Try
                                    ' The process attribute key is the DataObjectId up to its last
                                    ' dot, e.g. "A.B.C" is looked up under "A.B"; an id without a
                                    ' dot makes Substring throw, which the Catch absorbs.
                                    fieldName = CType(CType(CType(CType(QTOAssessment.StandardTextsCD.ProcessAttributes(myCurProcUV.DataObjectId.Substring(0, myCurProcUV.DataObjectId.LastIndexOf("."c))), Assessment.StandardTextsCapabilityDimension.ProcessAttrib).ProcessAttribObjects(myCurProcUV.DataObjectId), Assessment.StandardTextsCapabilityDimension.ProcessAttribObject).SpecificTexts("GPAcr"), Assessment.StandardTextsCapabilityDimension.SpecificText).SpecificTextValue(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                                Catch ex As Exception
                                    Logger.log(Me).Debug("couldn't get Acronym for gpnote")
                                End Try
                                msgString = String.Format(My.Resources.Resources.currentMissingRating, fieldName)
                            End If
                        ElseIf myCurProcUV.UserFieldId.Contains("BPWeakness") Then
                            ' Unlike the note branches, no ContainsKey check is made here, so a
                            ' RatingBPs entry for the same object is assumed to exist.
                            If CType(AssessProId("RatingBPs;" + myCurProcUV.DataObjectId), Assessment.UserInput.UserValue).TextValue = maxPracticeRating.ToString Then
                                NumberOfAssessedUvs = NumberOfAssessedUvs + 1
                            ElseIf msgString Is "" Then
                                Dim fieldName As String = ""
                                Try
                                    fieldName = CType(CType(CType(CType(QTOAssessment.StandardTextsPD.Processes(ProcessID), Assessment.StandardTextsProcessDimension.Process).ProcessObjects(myCurProcUV.DataObjectId), Assessment.StandardTextsProcessDimension.ProcessObject).SpecificTexts("BPAcr"), Assessment.StandardTextsCapabilityDimension.SpecificText).SpecificTextValue(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                                    If fieldName.Contains(".BP.") Then
                                        fieldName = fieldName.Substring(fieldName.IndexOf(".", fieldName.IndexOf("."c) + 1) + 1)
                                    Else
                                        fieldName = fieldName.Substring(fieldName.LastIndexOf("."c) + 1)
                                    End If
                                Catch ex As Exception
                                    Logger.log(Me).Debug("couldn't get Acronym for bpweakness")
                                End Try
                                msgString = String.Format(My.Resources.Resources.currentMissingRating, fieldName)
                            End If
                        ElseIf myCurProcUV.UserFieldId.Contains("GPWeakness") Then
                            ' Assumes a RatingGPs entry exists for the same object, as the BP
                            ' weakness branch does for RatingBPs.
                            If CType(AssessProId("RatingGPs;" + myCurProcUV.DataObjectId), Assessment.UserInput.UserValue).TextValue = maxPracticeRating.ToString Then
                                NumberOfAssessedUvs = NumberOfAssessedUvs + 1
                            ElseIf msgString Is "" Then
                                Dim fieldName As String = ""
                                Try
                                    fieldName = CType(CType(CType(CType(QTOAssessment.StandardTextsCD.ProcessAttributes(myCurProcUV.DataObjectId.Substring(0, myCurProcUV.DataObjectId.LastIndexOf("."c))), Assessment.StandardTextsCapabilityDimension.ProcessAttrib).ProcessAttribObjects(myCurProcUV.DataObjectId), Assessment.StandardTextsCapabilityDimension.ProcessAttribObject).SpecificTexts("GPAcr"), Assessment.StandardTextsCapabilityDimension.SpecificText).SpecificTextValue(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                                Catch ex As Exception
                                    Logger.log(Me).Debug("couldn't get Acronym for gpweakness")
                                End Try
                                msgString = String.Format(My.Resources.Resources.currentMissingRating, fieldName)
                            End If
                        ElseIf FirstgroupMessageRemaining Then
                            Dim fieldName As String = ""
                            Try
                                ' Prefers the BP acronym when the process knows this object, then
                                ' the GP acronym, then a name derived from the field id.
                                If CType(CType(QTOAssessment.StandardTextsPD.Processes(ProcessID), Assessment.StandardTextsProcessDimension.Process).ProcessObjects, Hashtable).Contains(myCurProcUV.DataObjectId) AndAlso CType(CType(CType(QTOAssessment.StandardTextsPD.Processes(ProcessID), Assessment.StandardTextsProcessDimension.Process).ProcessObjects(myCurProcUV.DataObjectId), Assessment.StandardTextsProcessDimension.ProcessObject).SpecificTexts, Hashtable).ContainsKey("BPAcr") Then
                                    fieldName = CType(CType(CType(CType(QTOAssessment.StandardTextsPD.Processes(ProcessID), Assessment.StandardTextsProcessDimension.Process).ProcessObjects(myCurProcUV.DataObjectId), Assessment.StandardTextsProcessDimension.ProcessObject).SpecificTexts("BPAcr"), Assessment.StandardTextsCapabilityDimension.SpecificText).SpecificTextValue(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                                    If fieldName.Contains(".BP.") Then
                                        fieldName = fieldName.Substring(fieldName.IndexOf(".", fieldName.IndexOf("."c) + 1) + 1)
                                    Else
                                        fieldName = fieldName.Substring(fieldName.LastIndexOf("."c) + 1)
                                    End If
                                ElseIf CType(QTOAssessment.StandardTextsCD.ProcessAttributes, Hashtable).Contains(If(myCurProcUV.DataObjectId.Contains(".PA"), myCurProcUV.DataObjectId.Substring(0, myCurProcUV.DataObjectId.LastIndexOf("."c)), "")) AndAlso CType(CType(QTOAssessment.StandardTextsCD.ProcessAttributes(myCurProcUV.DataObjectId.Substring(0, myCurProcUV.DataObjectId.LastIndexOf("."c))), Assessment.StandardTextsCapabilityDimension.ProcessAttrib).ProcessAttribObjects, Hashtable).Contains(myCurProcUV.DataObjectId) AndAlso CType(CType(CType(QTOAssessment.StandardTextsCD.ProcessAttributes(myCurProcUV.DataObjectId.Substring(0, myCurProcUV.DataObjectId.LastIndexOf("."c))), Assessment.StandardTextsCapabilityDimension.ProcessAttrib).ProcessAttribObjects(myCurProcUV.DataObjectId), Assessment.StandardTextsCapabilityDimension.ProcessAttribObject).SpecificTexts, Hashtable).ContainsKey("GPAcr") Then
                                    fieldName = CType(CType(CType(CType(QTOAssessment.StandardTextsCD.ProcessAttributes(myCurProcUV.DataObjectId.Substring(0, myCurProcUV.DataObjectId.LastIndexOf("."c))), Assessment.StandardTextsCapabilityDimension.ProcessAttrib).ProcessAttribObjects(myCurProcUV.DataObjectId), Assessment.StandardTextsCapabilityDimension.ProcessAttribObject).SpecificTexts("GPAcr"), Assessment.StandardTextsCapabilityDimension.SpecificText).SpecificTextValue(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                                Else
                                    ' Drops the first four characters of the field id and
                                    ' translates the remainder for de-DE and en-GB; other
                                    ' languages keep the raw remainder.
                                    fieldName = myCurProcUV.UserFieldId.Substring(4)
                                    If AssessmentConfiguration.CurrentAssessmentLanguageId = "de-DE" Then
                                        Select Case fieldName
                                            Case "Note"
                                                fieldName = "Anmerkungen"
                                            Case "Strengths"
                                                fieldName = "Stärken"
                                            Case "Improve"
                                                fieldName = "Verbesserungen"
                                            Case "Weakness"
                                                fieldName = "Schwächen"
                                            Case "Evidence"
                                                fieldName = "Nachweis"
                                            Case "Tools"
                                                fieldName = "Werkzeuge"
                                        End Select
                                    End If
                                    If AssessmentConfiguration.CurrentAssessmentLanguageId = "en-GB" Then
                                        Select Case fieldName
                                            Case "Note"
                                                fieldName = "Notes"
                                            Case "Strengths"
                                                fieldName = "Strengths"
                                            Case "Improve"
                                                fieldName = "Improvements"
                                            Case "Weakness"
                                                fieldName = "Weaknesses"
                                            Case "Evidence"
                                                fieldName = "Evidence"
                                            Case "Tools"
                                                fieldName = "Tools"
                                        End Select
                                    End If

                                    ' When the DataObjectId is itself a process attribute with an
                                    ' acronym, the label becomes "Summary " plus that acronym
                                    ' ("Zusammenfassung " in German).
                                    If CType(QTOAssessment.StandardTextsCD.ProcessAttributes, Hashtable).Contains(If(myCurProcUV.DataObjectId.Contains(".PA"), myCurProcUV.DataObjectId, "")) AndAlso CType(CType(QTOAssessment.StandardTextsCD.ProcessAttributes(myCurProcUV.DataObjectId), Assessment.StandardTextsCapabilityDimension.ProcessAttrib).SpecificTextsAnyCD, Hashtable).Contains("processattributeAcr") Then
                                        fieldName = If(AssessmentConfiguration.CurrentAssessmentLanguageId = "de-DE", "Zusammenfassung ", "Summary ") & CType(CType(CType(QTOAssessment.StandardTextsCD.ProcessAttributes(myCurProcUV.DataObjectId), Assessment.StandardTextsCapabilityDimension.ProcessAttrib).SpecificTextsAnyCD("processattributeAcr"), Assessment.StandardTextsCapabilityDimension.SpecificText).SpecificTextValue(AssessmentConfiguration.CurrentAssessmentLanguageId), Assessment.Languages.Lang).ContentList.LangText
                                    End If
                                End If
                            Catch ex As Exception
                                Logger.log(Me).Debug("Couldn't get Acronym or Name for the current field!")
                            End Try

                            msgString = String.Format(My.Resources.Resources.currentMissingRating, fieldName)
                            If Not myCurProcUV.UserFieldId.Contains("Note") Then
                                FirstgroupMessageRemaining = False
                            End If
                        End If
                    End If

                End If
            End If

        Next

        Dim message As IQuestToolOperator.FillInProgress

        ' Order matters: zero assessed is notAnswered even when nothing is needed. Example: 10
        ' needed, 10 assessed, no missing slider gives AllAnswered. With 7 assessed and 4 of 4
        ' ratings done it gives ratingComplete; with 3 of 4 ratings it gives ratingInProgress.
        If NumberOfAssessedUvs = 0 Then
            message = IQuestToolOperator.FillInProgress.notAnswered
        ElseIf NumberOfAssessedUvs >= NumberOfNeededUvs And SliderRatingMissing = False Then
            message = IQuestToolOperator.FillInProgress.AllAnswered
        ElseIf NumberOfAssessedRatCompl = NumberOfNeededRatCompl And SliderRatingMissing = False Then
            message = IQuestToolOperator.FillInProgress.ratingComplete
        Else
            message = IQuestToolOperator.FillInProgress.ratingInProgress
        End If

        Return New Tuple(Of IQuestToolOperator.FillInProgress, Integer, Integer, String)(message, NumberOfNeededUvs, NumberOfAssessedUvs, msgString)
    End Function

    ''' <summary>
    ''' Same result shape as CheckFillInProgress, but only for the first entry of GQuserValues and
    ''' with just two possible statuses.
    ''' </summary>
    Public Function CheckFillInProgressGQ(ProcessID As String) As Tuple(Of IQuestToolOperator.FillInProgress, Integer, Integer, String) Implements IQuestToolOperator.CheckFillInProgressGQ

        Dim AssessProId As ArrayList = CType(QTOAssessment.UserData.UserDataListGQ.GQuserValues(0), Assessment.UserInput.GQuserValues).UserValueListEntry
        Dim NumberOfNeededUvs As Integer = 0
        Dim NumberOfAssessedUvs As Integer = 0
        Dim msgString As String
        Dim stringsNeeded As String() = New String(1) {"answered", "assessed"}


        msgString = ""
        For j As Integer = 0 To AssessProId.Count - 1
            Dim myCurGQUF As Assessment.UserInput.UserValueListEntry = CType(AssessProId(j), Assessment.UserInput.UserValueListEntry)
            Dim NeedOnlyGiven As Boolean

            '# we check, if the Datafield is an assessment field (PA document field)
            'or a ba document field or in a special case, the directly needed PA 
            NeedOnlyGiven = True
            ' An entry is needed only if its key contains ProcessID and contains neither
            ' "answered" nor "assessed".
            For Each stringNeeded As String In stringsNeeded
                If myCurGQUF.Key.Contains(stringNeeded) Or Not myCurGQUF.Key.Contains(ProcessID) Then
                    NeedOnlyGiven = False
                End If
            Next
            If NeedOnlyGiven Then
                NumberOfNeededUvs = NumberOfNeededUvs + 1
            End If

            ' Entries that are not needed also reach the Else branch, so the first entry in list
            ' order that is not counted as assessed supplies the message, whichever process it
            ' belongs to.
            If Not (myCurGQUF.Value.TextValue = "" Or myCurGQUF.Value.TextValue = STR_ResetValue) And NeedOnlyGiven Then
                NumberOfAssessedUvs = NumberOfAssessedUvs + 1
            Else
                If msgString Is "" Then
                    ' Passes the last dot segment of the DataObjectId and the field id; only the
                    ' placeholders used in the resource string appear.
                    msgString = String.Format(My.Resources.Resources.currentMissingRating, myCurGQUF.Value.DataObjectId.Substring(myCurGQUF.Value.DataObjectId.LastIndexOf("."c) + 1), myCurGQUF.Value.UserFieldId)
                End If
            End If
        Next

        Dim message As IQuestToolOperator.FillInProgress
        ' Any assessed entry yields AllAnswered whatever the needed count, e.g. 1 of 5 assessed is
        ' AllAnswered.
        If NumberOfAssessedUvs = 0 Then
            message = IQuestToolOperator.FillInProgress.notAnswered
        ElseIf NumberOfAssessedUvs > 0 Then
            message = IQuestToolOperator.FillInProgress.AllAnswered
        End If

        Return New Tuple(Of IQuestToolOperator.FillInProgress, Integer, Integer, String)(message, NumberOfNeededUvs, NumberOfAssessedUvs, msgString)
    End Function

    Public Function RuleCheckTestFunction(processId As String) As Assessment.StandardTextsProcessDimension.Process Implements IQuestToolOperator.RuleCheckTestFunction
        Return QTOAssessment.StandardTextsPD.Processes(processId)
    End Function

    ''' <summary>
    ''' Turns on as-you-type checking by the c1spellv4 spell checker for the text box that raised
    ''' the event; the sender must be a TextBoxBase.
    ''' </summary>
    Public Sub c1checkspelling(sender As System.Object, e As System.EventArgs) Implements IQuestToolOperator.c1checkspelling
        Dim tmptxtbox As TextBoxBase = CType(sender, TextBoxBase)
        c1spellv4.SetActiveSpellChecking(tmptxtbox, True)
    End Sub

    Public Sub removePredefinedValue(sender As System.Object, e As System.EventArgs) Implements IQuestToolOperator.removePredefinedValue

        ' Leaves the text alone while the box's colour selector has focus, so picking a colour
        ' does not wipe the content.
        If GetType(TorrelioTextbox.hmstextbox).Equals(CType(sender, Control).GetType) AndAlso CType(sender, TorrelioTextbox.hmstextbox).colorSelectorFocused Then
            Return
        End If

        Dim tmpname As String = CType(sender, Control).Name
        ' The control name must hold the user field id after the first ";", otherwise parts(1)
        ' fails.
        Dim parts() = tmpname.Split(";"c)

        Dim tmpid As String = parts.GetValue(1)
        Dim tmpuf As Assessment.UserFieldDefinitions.UserField = CType(CType(QTOAssessment.UserFields.UserFieldsList(tmpid), Assessment.UserFieldDefinitions.UserField), Assessment.UserFieldDefinitions.UserField)
        ' The first predefined value of the field is treated as the placeholder, so the list must
        ' not be empty.
        Dim predefValueList As ArrayList = GetPredefinedValues(tmpuf)
        Dim predefString As String = ""
        predefString = predefValueList(0).ToString
        Dim thistext As String = ""
        thistext = CType(sender, Windows.Forms.Control).Text

        ' Rich text boxes are compared by RTF rather than plain text. Newlines are removed and the
        ' RTF escapes for German umlauts and ß are replaced by the literal characters before
        ' comparing.
        If GetType(TorrelioTextbox.hmstextbox).Equals(sender.GetType()) Then
            Dim test As TorrelioTextbox.hmstextbox = CType(sender, TorrelioTextbox.hmstextbox)
            thistext = test.Rtf
            thistext = thistext.Replace(Environment.NewLine, "")
            thistext = thistext.Replace("\'fc", "ü")
            thistext = thistext.Replace("\'dc", "Ü")
            thistext = thistext.Replace("\'e4", "ä")
            thistext = thistext.Replace("\'c4", "Ä")
            thistext = thistext.Replace("\'f6", "ö")
            thistext = thistext.Replace("\'d6", "Ö")
            thistext = thistext.Replace("\'df", "ß")
            If predefString.Equals(thistext) Then
                CType(sender, Windows.Forms.Control).Text = ""
            End If
            ' When the visible text is empty, a space is inserted before the last \par and the
            ' comparison is tried again.
            If test.Text = "" Then
                Dim paraStart As Integer = thistext.LastIndexOf("\par")
                If paraStart > -1 Then
                    thistext = thistext.Insert(paraStart, " ")
                End If
                If predefString.Equals(thistext) Then
                    CType(sender, Windows.Forms.Control).Text = ""
                End If
            End If
        Else
            ' Other controls are cleared only when their plain Text exactly equals the predefined
            ' value.
            If thistext.Equals(predefString) Then
                Logger.log(Me).Debug("prefedined VAlue detected")
                CType(sender, Windows.Forms.Control).Text = ""
            End If
        End If


    End Sub


#End Region ' useful functions

    ''' <summary>
    ''' Moves focus forward on Tab and backward on Shift+Tab, skipping invisible controls and
    ''' BufferedLabel instances.
    ''' </summary>
    Private Sub rtfTabPressed(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Dim tmphmstextbox As TorrelioTextbox.hmstextbox = CType(sender, TorrelioTextbox.hmstextbox)
        Dim shiftpressed As Boolean = True
        If e.Shift = True Then
            shiftpressed = False
        End If

        Dim nextControl As Windows.Forms.Control = tmphmstextbox.Parent.GetNextControl(tmphmstextbox, shiftpressed)
        ' Each further step asks the current candidate's own parent for the next control, and the
        ' loop stops when no control is left.
        While Not IsNothing(nextControl) AndAlso (Not nextControl.Visible OrElse GetType(UserControls.BufferedLabel).Equals(nextControl.GetType))
            nextControl = nextControl.Parent.GetNextControl(nextControl, shiftpressed)
            If IsNothing(nextControl) Then
                Exit While
            End If
        End While
        ' If no suitable control is found, focus stays where it is.
        If Not IsNothing(nextControl) Then
            nextControl.Focus()
        End If
    End Sub

End Class
