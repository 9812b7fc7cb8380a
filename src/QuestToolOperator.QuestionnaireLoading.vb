' Expands LayoutArea placeholder field tags in questionnaire HTML into repeated per-object markup,
' for both the process dimension (PD) and the capability dimension (CD). It also loads the
' questionnaire XML files into QTOAssessment in a fixed order, and offers helpers for fill-in
' state, process display names and language lists. The two expansion functions call themselves for
' nested layout areas and pass the parent object's id as startingId, so that only objects whose
' ids begin with it are emitted inside. loadNewQuestionnaires runs every loader, and each loader
' reads its file through deserializeFromXML with encryption on. The expansion and name lookups
' read the QTOAssessment state those loaders fill, so they depend on loading having finished.
Imports System.IO
Imports Torrelio.QuestTool.GuiParsing
Imports CoreAssessmentData
Imports System.Text.RegularExpressions

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator

    ''' <summary>
    ''' Replaces the layoutarea fields with the layout text to display
    ''' </summary>
    ''' <param name="layoutstring"></param>
    ''' <param name="currprocess"></param>
    ''' <param name="currentProcessObject"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function replaceFieldTagLayoutAreaPD(ByVal layoutstring As String, ByVal currprocess As ICurrentProcess, ByVal currentProcessObject As Assessment.StandardTextsProcessDimension.Process, ByVal startingId As String) As String


        ' The pattern needs the attributes in exactly this order, separated by single spaces, with
        ' only whitespace between the opening and closing tag. A field tag written any other way
        ' is left unexpanded.
        Dim fieldTagRegExpString As String = "<field displayLevel=""\S*"" fieldType=""LayoutArea"" fieldId=""\S*"" objectNumber=""\S*"" processAttributeNumber=""\S*"">\s*</field>"

        Dim layoutareamatch As New System.Text.RegularExpressions.Regex(fieldTagRegExpString)

        ' Layout areas are walked only when the string holds at least one LayoutArea tag.
        ' Otherwise only the objectNumber fallback at the end of the function runs.
        If (layoutareamatch.IsMatch(layoutstring)) Then
            Dim wholelayout As String = ""
            Dim wholelayoutreplace As String = ""

            For a As Integer = 0 To currprocess.LayoutAreas.Count - 1
                Dim currentLayout As Torrelio.QuestTool.GuiParsing.CurrentProcessLayout = currprocess.LayoutAreas(a)

                ' Builds a pattern that matches only the tags of this layout area. The
                ' AreaLayoutId is inserted into the pattern text as it stands.
                wholelayout = "<field displayLevel=""\S*"" fieldType=""LayoutArea"" fieldId=""" & currentLayout.AreaLayoutId & """ objectNumber=""\S*"" processAttributeNumber=""\S*"">\s*</field>"
                Dim fieldregepx As New System.Text.RegularExpressions.Regex(wholelayout)

                If (fieldregepx.IsMatch(layoutstring)) Then
                    Dim fieldbuilder As New System.Text.StringBuilder

                    wholelayoutreplace = ""
                    Dim countElements As Integer = 0
                    ' Keys are the integer ProcessObjectNumber, so blocks come out in number order
                    ' whatever order the dictionary yields. For example, objects numbered 3, 1 and
                    ' 2 are appended as 1, 2, 3. Adding the same number twice makes SortedList.Add
                    ' throw.
                    Dim hash As New SortedList()
                    fieldbuilder.Append(currentLayout.HeaderHtmlString)

                    For Each entry As DictionaryEntry In currentProcessObject.ProcessObjects
                        Dim fieldItem As Assessment.StandardTextsProcessDimension.ProcessObject
                        fieldItem = entry.Value

                        ' At top level, with an empty startingId, every object of this layout area
                        ' qualifies. In a nested call, only objects whose id starts with the
                        ' parent object's id qualify.
                        If (fieldItem.AreaLayoutId.Equals(currentLayout.AreaLayoutId) _
                            And (String.IsNullOrEmpty(startingId) Or fieldItem.ProcessObjectId.StartsWith(startingId))) Then

                            countElements += 1
                            Dim tagstring2replace As String = "objectNumber=""\S*"""
                            Dim tagwithObjNumber As String = ""

                            ' Every objectNumber attribute in the area's template, including those
                            ' of nested field tags, gets this object's id. Each repetition of the
                            ' template therefore refers to its own object.
                            tagwithObjNumber = Regex.Replace(currentLayout.MainHtmlString, tagstring2replace, "objectNumber=""" & fieldItem.ProcessObjectId & """")

                            ' When the template contains a nested layout area, it is expanded
                            ' recursively using this object's id as startingId. The nested tag
                            ' still matches, because its pattern accepts any objectNumber.
                            If tagwithObjNumber.IndexOf("LayoutArea") > -1 Then
                                Dim tagwithsubTag As String = ""
                                tagwithsubTag = replaceFieldTagLayoutAreaPD(tagwithObjNumber, currprocess, currentProcessObject, fieldItem.ProcessObjectId)
                                tagwithObjNumber = tagwithsubTag

                            End If

                            ' Only in nested calls, processAttributeNumber="1" in the incoming
                            ' string is rewritten. The new value is the matching attribute's id
                            ' when that attribute's number is not "1". Once rewritten, no "1" is
                            ' left for later objects to replace. The first qualifying object whose
                            ' attribute resolves to something other than "1" therefore decides the
                            ' value for the whole string.
                            If Not String.IsNullOrEmpty(startingId) Then
                                Dim tagWithProcessAttributeNumber As String = "processAttributeNumber=""1"""
                                Dim tagWithCorrectProcessAttributeNumber As String = "1"


                                'hier neu: überschreiben mit realen processAttributeNumbers aus PA-file
                                For Each Pa As Assessment.StandardTextsCapabilityDimension.ProcessAttrib In QTOAssessment.StandardTextsCD.ProcessAttributes.Values
                                    If Pa.ProcessAttribId.Equals(fieldItem.ProcessAttribId) Then
                                        If Pa.ProcessAttribNumber = "1" Then
                                            Exit For
                                        Else
                                            tagWithCorrectProcessAttributeNumber = Pa.ProcessAttribId
                                            Exit For
                                        End If
                                    End If
                                Next

                                layoutstring = Regex.Replace(layoutstring, tagWithProcessAttributeNumber, "processAttributeNumber=""" & tagWithCorrectProcessAttributeNumber & """")
                            End If

                            Dim canBeAnsweredSetting As Boolean = True

                            ' A Has2beanswered value of "2" drops the object from the output,
                            ' except in a preview process, which shows every qualifying object.
                            ' countElements has already been incremented, so if all objects are
                            ' dropped, the area still gets its header and footer with an empty
                            ' body.
                            Dim canBeAnsweredSettingValue As String = GetSettingsFieldsValue(currentProcessObject, "Has2beanswered", fieldItem.ProcessObjectId, fieldItem.ProcessAttribId)

                            If canBeAnsweredSettingValue.Equals("2") And (Not TypeOf currprocess Is GuiParsing.CurrentPreviewProcess) Then
                                canBeAnsweredSetting = False
                            End If

                            If canBeAnsweredSetting Then
                                hash.Add(CInt(fieldItem.ProcessObjectNumber), tagwithObjNumber)
                            End If

                        End If
                    Next


                    ' With no qualifying objects, the tag is replaced by an empty string, so the
                    ' header is not emitted either.
                    If countElements > 0 Then
                        For i As Integer = 0 To hash.Count - 1
                            Dim hashstring As String = ""
                            hashstring = hash.GetByIndex(i)
                            fieldbuilder.Append((hashstring))
                        Next

                        fieldbuilder.Append(currentLayout.FooterHtmlString)
                        wholelayoutreplace = fieldbuilder.ToString

                    Else
                        wholelayoutreplace = ""

                    End If

                    ' Every occurrence of this area's tag in the string is replaced with the same
                    ' block.
                    layoutstring = fieldregepx.Replace(layoutstring, wholelayoutreplace)

                End If
            Next
        End If

        'add processobject number if there is no layoutarea attached
        Dim objectNumberReplacePattern As String = "objectNumber=""1"""

        ' This runs in every call, including nested ones, so leftover placeholders that still read
        ' "1" receive the process id. Attributes already set to object ids no longer read "1" and
        ' are left untouched.
        layoutstring = Regex.Replace(layoutstring, objectNumberReplacePattern, "objectNumber=""" & currentProcessObject.ProcessId & """")

        Return layoutstring
    End Function

    ''' <summary>
    ''' Replaces the layoutarea fields with the layout text to display
    ''' </summary>
    ''' <param name="layoutstring"></param>
    ''' <param name="currprocess"></param>
    ''' <param name="CurrentProcessAttrib"></param>
    ''' <param name="currentProcessObject"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function replaceFieldTagLayoutAreaCD(ByVal layoutstring As String, ByVal currprocess As ICurrentProcess, _
                                                 ByVal CurrentProcessAttrib As Assessment.StandardTextsCapabilityDimension.ProcessAttrib, ByVal currentProcessObject As Assessment.StandardTextsProcessDimension.Process, ByVal startingId As String) As String
        ' This is the same tag pattern as in the PD version, so the same attribute order and
        ' spacing are required.
        Dim fieldTagRegExpString As String = "<field displayLevel=""\S*"" fieldType=""LayoutArea"" fieldId=""\S*"" objectNumber=""\S*"" processAttributeNumber=""\S*"">\s*</field>"
        Dim layoutareamatch As New System.Text.RegularExpressions.Regex(fieldTagRegExpString)
        If (layoutareamatch.IsMatch(layoutstring)) Then
            Dim wholelayout As String = ""
            Dim wholelayoutreplace As String = ""
            For a As Integer = 0 To currprocess.LayoutAreas.Count - 1
                Dim currentLayout As Torrelio.QuestTool.GuiParsing.CurrentProcessLayout = currprocess.LayoutAreas(a)
                wholelayout = "<field displayLevel=""\S*"" fieldType=""LayoutArea"" fieldId=""" & currentLayout.AreaLayoutId & """ objectNumber=""\S*"" processAttributeNumber=""\S*"">\s*</field>"

                Dim fieldregepx As New System.Text.RegularExpressions.Regex(wholelayout)
                If (fieldregepx.IsMatch(layoutstring)) Then
                    Dim fieldbuilder As New System.Text.StringBuilder
                    wholelayoutreplace = ""
                    Dim countElements As Integer = 0
                    Dim hash As New SortedList()
                    fieldbuilder.Append(currentLayout.HeaderHtmlString)
                    For Each entry As DictionaryEntry In CurrentProcessAttrib.ProcessAttribObjects
                        Dim fieldItem As Assessment.StandardTextsCapabilityDimension.ProcessAttribObject
                        fieldItem = entry.Value
                        If (fieldItem.AreaLayoutId.Equals(currentLayout.AreaLayoutId) _
                            And (String.IsNullOrEmpty(startingId) Or fieldItem.ProcessAttribObjectId.StartsWith(startingId))) Then
                            countElements += 1
                            ' objectNumber and processAttributeNumber are rewritten together, and
                            ' only where they are adjacent with one space between them. Tags that
                            ' separate the two attributes keep their values.
                            Dim tagstring2replace As String = "objectNumber=""\S*"" processAttributeNumber=""\S*"""
                            Dim tagwithObjNumber As String = ""


                            ' For object id X under attribute id Y, the template yields
                            ' objectNumber="X" processAttributeNumber="Y". The attribute id is
                            ' written, not the attribute number.
                            tagwithObjNumber = Regex.Replace(currentLayout.MainHtmlString, tagstring2replace, "objectNumber=""" & fieldItem.ProcessAttribObjectId & """ processAttributeNumber=""" & CurrentProcessAttrib.ProcessAttribId & """")

                            If tagwithObjNumber.IndexOf("LayoutArea") > -1 Then
                                Dim tagwithsubTag As String = ""
                                ' Nested areas are expanded with the attribute object's id as
                                ' startingId, so only its child attribute objects appear inside.
                                tagwithsubTag = replaceFieldTagLayoutAreaCD(tagwithObjNumber, currprocess, CurrentProcessAttrib, currentProcessObject, fieldItem.ProcessAttribObjectId)
                                tagwithObjNumber = tagwithsubTag
                            End If

                            ' Unlike the PD version, there is no Has2beanswered filtering here;
                            ' every qualifying attribute object is emitted.
                            hash.Add(CInt(fieldItem.ProcessAttribObjectNumber), tagwithObjNumber)
                        End If
                    Next
                    ' Fallback used when no attribute object belongs to this area. It takes the
                    ' process's PD objects in this area that are linked to the current attribute.
                    ' Only objectNumber is rewritten, and there is no startingId filter and no
                    ' recursion. The sorted list is still empty at this point.
                    If countElements <= 0 Then

                        For Each entry As DictionaryEntry In currentProcessObject.ProcessObjects
                            Dim fieldItem As Assessment.StandardTextsProcessDimension.ProcessObject
                            fieldItem = entry.Value
                            If (fieldItem.AreaLayoutId.Equals(currentLayout.AreaLayoutId) AndAlso (fieldItem.ProcessAttribId.Equals(CurrentProcessAttrib.ProcessAttribId))) Then
                                countElements += 1
                                Dim tagstring2replace As String = "objectNumber=""\S*"""
                                Dim tagwithObjNumber As String = ""
                                tagwithObjNumber = Regex.Replace(currentLayout.MainHtmlString, tagstring2replace, "objectNumber=""" & fieldItem.ProcessObjectId & """")

                                hash.Add(CInt(fieldItem.ProcessObjectNumber), tagwithObjNumber)
                            End If
                        Next

                    End If

                    If countElements > 0 Then
                        For i As Integer = 0 To hash.Count - 1
                            Dim hashstring As String = ""
                            hashstring = hash.GetByIndex(i)
                            fieldbuilder.Append((hashstring))
                        Next
                        fieldbuilder.Append(currentLayout.FooterHtmlString)
                        wholelayoutreplace = fieldbuilder.ToString
                    Else
                        wholelayoutreplace = ""
                    End If
                    layoutstring = fieldregepx.Replace(layoutstring, wholelayoutreplace)
                End If
            Next
        End If
        'add attribute number if there is no layoutarea attached
        Dim objectNumberReplacePattern As String = "objectNumber=""1"" processAttributeNumber=""1"""
        ' Leftover objectNumber="1" processAttributeNumber="1" pairs outside any layout area get
        ' the attribute id in both attributes.
        layoutstring = Regex.Replace(layoutstring, objectNumberReplacePattern, "objectNumber=""" & CurrentProcessAttrib.ProcessAttribId & """ processAttributeNumber=""" & CurrentProcessAttrib.ProcessAttribId & """")

        Return layoutstring
    End Function
    Private Sub loadNewQuestionnaires()



        UseStatusBar(0, 150, 10)

        SetStatusBarText(My.Resources.statusDeserializingQuestionnaires)

        ' The loaders run in this order, and each one replaces its property on QTOAssessment.
        ' There is no error handling here, so a failing deserialization propagates out and the
        ' status bar is not reset.
        loadGlobalSettings()
        IncreaseStatusBar(1)
        loadLayoutAreas()
        IncreaseStatusBar(3)

        loadFixTexts()
        IncreaseStatusBar(1)
        loadSpecificTextFields()
        IncreaseStatusBar(2)
        loadUserFields()
        IncreaseStatusBar(1)

        loadLayout()
        IncreaseStatusBar(3)
        loadStdTexts()
        IncreaseStatusBar(2)
        loadUserData()
        IncreaseStatusBar(1)


        loadAssessmentCharts()


        loadAdvancedPracticesIfFilesExist()

        ' Outside debug mode, the loaded user data must name this application's assembly. An empty
        ' name throws Exception and a different name throws InvalidOperationException, both with
        ' the same message. Everything loaded before this check is already set on QTOAssessment
        ' when it throws.
        If IsDebugMode = False Then

            If Not String.IsNullOrEmpty(QTOAssessment.UserData.ToolAssemblyName) Then
                If Not QTOAssessment.UserData.ToolAssemblyName.Equals(My.Application.Info.AssemblyName) Then
                    Throw New InvalidOperationException(My.Resources.exceptionStandardCorrupted)
                End If
            Else
                Throw New Exception(My.Resources.exceptionStandardCorrupted)
            End If

        End If


        IncreaseStatusBar(1)


        ResetStatusBar()
        SetStatusBarText("")
    End Sub

    ''' <summary>
    ''' Load the GlobalSettings from file and save them in the assessment storage
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub loadGlobalSettings()
        ' Every loader passes a fresh empty instance, which tells the deserializer the target
        ' type, and sets encryption to True.
        QTOAssessment.GlobalAssessmentSettings = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileGlobalSettings, New Torrelio.QuestTool.Assessment.GlobalSettings.GlobalAssessmentSettings, True)

    End Sub

    Private Sub loadAssessmentCharts()
        QTOAssessment.AssessmentCharts = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileCharts, New Torrelio.QuestTool.Assessment.Charting.AssessmentCharts, True)

    End Sub

    ''' <summary>
    ''' Reads/loads the layoutareas.xml file to tool
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub loadLayoutAreas()
        ' Three separate layout-area sets are held, one each for CD, PD and GQ.
        QTOAssessment.LayoutAreasCD = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutAreasCD, New Torrelio.QuestTool.Assessment.LayoutAreaDefinitions.LayoutAreas, True)
        QTOAssessment.LayoutAreasPD = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutAreasPD, New Torrelio.QuestTool.Assessment.LayoutAreaDefinitions.LayoutAreas, True)
        QTOAssessment.LayoutAreasGQ = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutAreasGQ, New Torrelio.QuestTool.Assessment.LayoutAreaDefinitions.LayoutAreas, True)
    End Sub
    Private Sub loadFixTexts()
        QTOAssessment.FixTexts = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileFixTexts, New Torrelio.QuestTool.Assessment.FixTexts02.FixTexts, True)
    End Sub

    ''' <summary>
    ''' Reads/loads the speciifctextfields.xml file to tool
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub loadSpecificTextFields()
        QTOAssessment.SpecificTextFieldsCD = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileSpecificTextFieldsCD, New Torrelio.QuestTool.Assessment.SpecificTextFieldDefinitions.SpecificTextFields, True)
        QTOAssessment.SpecificTextFieldsPD = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileSpecificTextFieldsPD, New Torrelio.QuestTool.Assessment.SpecificTextFieldDefinitions.SpecificTextFields, True)
    End Sub
    Private Sub loadUserFields()
        QTOAssessment.UserFields = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileUserFields, New Torrelio.QuestTool.Assessment.UserFieldDefinitions.UserFields, True)
    End Sub
    Private Sub loadLayout()
        QTOAssessment.LayoutDefinitionCD = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutCD, New Torrelio.QuestTool.Assessment.Layout.LayoutDefinition, True)
        QTOAssessment.LayoutDefinitionPD = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutPD, New Torrelio.QuestTool.Assessment.Layout.LayoutDefinition, True)
        QTOAssessment.LayoutDefinitionGQ = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileLayoutGQ, New Torrelio.QuestTool.Assessment.Layout.LayoutDefinition, True)
    End Sub
    Private Sub loadStdTexts()
        QTOAssessment.StandardTextsCD = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileStdTextsCD, New Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.StandardTextsCD, True)
        QTOAssessment.StandardTextsPD = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileStdTextsPD, New Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.StandardTextsPD, True)
    End Sub
    Private Sub loadUserData()
        QTOAssessment.UserData = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileUserData, New Torrelio.QuestTool.Assessment.UserInput.UserData, True)
    End Sub
    ''' <summary>
    ''' Rereads the standard texts of both dimensions from the same files as loadStdTexts. It does
    ''' not set AdvancedPractices.
    ''' </summary>
    Private Sub loadAdvancedPractices()
        QTOAssessment.StandardTextsCD = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileStdTextsCD, New Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.StandardTextsCD, True)
        QTOAssessment.StandardTextsPD = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileStdTextsPD, New Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.StandardTextsPD, True)


    End Sub
    ''' <summary>
    ''' A missing file is not an error: the flag and AdvancedPractices are then left as they were.
    ''' LoadAdvancedPracticesIntoArray runs only after AdvancedPractices has been assigned.
    ''' </summary>
    Private Sub loadAdvancedPracticesIfFilesExist()
        If File.Exists(AssessmentConfiguration.QuestionnaireFileAdvancedPractices) Then
            QTOAssessmentContainsAdvancedPractices = True
            QTOAssessment.AdvancedPractices = deserializeFromXML(AssessmentConfiguration.QuestionnaireFileAdvancedPractices, New Torrelio.QuestTool.Assessment.AdvancedPractices02.AdvancedPractices, True)
            LoadAdvancedPracticesIntoArray()
        End If
    End Sub
    ''' <summary>
    ''' Returns whatever XMLFileHandling produces for the given type. Reassigning the ByVal
    ''' parameter does not change the caller's variable.
    ''' </summary>
    Private Shared Function deserializeFromXML(ByVal readingPath As String, ByVal deserializedObject As Object, ByVal encrypted As Boolean) As Object

        deserializedObject = Torrelio.QuestTool.Assessment.XMLFileHandling.deserializeObject(deserializedObject, readingPath, encrypted)
        Return deserializedObject
    End Function

    ''' <summary>
    ''' Both failure branches only show the message and do not rethrow. Callers continue normally
    ''' after a failed write.
    ''' </summary>
    Private Shared Sub serializeObject(ByVal writingPath As String, ByVal objectToSerialize As Object, ByVal encrypted As Boolean)
        Try
            Torrelio.QuestTool.Assessment.XMLFileHandling.serializeObject(objectToSerialize, writingPath, encrypted)
        Catch e As Assessment.AssessmentSerializationException
            Dim ex As Assessment.AssessmentSerializationException = CType(e, Assessment.AssessmentSerializationException)
            MessageBoxes.showErrorMessageBox(ex.Message)
        Catch ex As Exception
            MessageBoxes.showErrorMessageBox(ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Keys containing ".GQ" anywhere are skipped. AllFilledOut is True only when every other
    ''' process reports AllAnswered, and also True when there are no processes. The loop does not
    ''' stop early, so every process is checked.
    ''' </summary>
    Public Sub CheckAllFilledOut() Implements IQuestToolOperator.CheckAllFilledOut
        Dim filledout As Boolean = True
        For Each pspelement As String In Me.AllProcessesToAssess.Values
            If Not pspelement.Contains(".GQ") Then
                If (Me.CheckFillInProgress(pspelement)).Item1 <> IQuestToolOperator.FillInProgress.AllAnswered Then
                    filledout = False
                End If
            End If
        Next
        Me.AllFilledOut = filledout
    End Sub


    Public Function getProcessNameForProcessId(processId As String, withoutSpecialCharacters As Boolean) As String Implements IQuestToolOperator.getProcessNameForProcessId
        Dim name As String = ""

        ' Ids that do not end in ".GQ" are looked up in the PD standard texts. Each text keeps
        ' only the part before its first '|'; for example, "ABC|x" gives "ABC".
        If Not processId.EndsWith(".GQ") Then
            'process is in PD
            Dim acr As String = ""
            Dim nam As String = ""
            Dim currentProcess As Assessment.StandardTextsProcessDimension.Process = Nothing
            currentProcess = CType(QTOAssessment.StandardTextsPD.Processes.Item(processId), Assessment.StandardTextsProcessDimension.Process)
            acr = ""

            acr = (GetProcessSpecificText(currentProcess, "ProcessAcr", processId, processId)).ProcSpecText
            acr = acr.Split("|"c)(0)
            nam = (GetProcessSpecificText(currentProcess, "ProcessName", processId, processId)).ProcSpecText
            nam = nam.Split("|"c)(0)
            name = acr & " " & nam
        Else
            'process is in GQ
            Dim acr As String = ""
            Dim nam As String = ""

            ' The 3-character ".GQ" suffix is stripped to build the fix-text keys. For example,
            ' "X.GQ" reads "XAcronym" and "XCaption".
            acr = GetFixText(processId.Substring(0, processId.Length - 3) & "Acronym")
            nam = GetFixText(processId.Substring(0, processId.Length - 3) & "Caption")
            name = acr & " " & nam
        End If

        If withoutSpecialCharacters Then
            Dim cleanName As String = ""
            For Each c As Char In name.ToCharArray
                Dim charCode As Integer = Asc(c)

                ' Only ASCII digits and letters are kept, and every other character, including the
                ' space between acronym and name, becomes '_'. For example, "AB 1.2" becomes
                ' "AB_1_2".
                If (charCode >= 97 AndAlso charCode <= 122) OrElse (charCode >= 48 AndAlso charCode <= 57) OrElse (charCode >= 65 AndAlso charCode <= 90) Then
                    cleanName &= c
                Else
                    cleanName &= "_"

                End If

            Next
            name = cleanName
        End If

        Return name
    End Function

    Public Function getAssessmentLanguageList(toolLangId As String) As System.Collections.Generic.SortedList(Of String, String) Implements IQuestToolOperator.getAssessmentLanguageList
        Dim retList As New SortedList(Of String, String)
        Dim list As New ArrayList
        ' Reads the language list from AssessmentTool.Assessment's global settings, not from
        ' QTOAssessment.
        list = AssessmentTool.Assessment.GlobalAssessmentSettings.ContainedLanguages.Language
        For m = 0 To list.Count - 1
            Dim lang As Assessment.Languages.Language = CType(list(m), Assessment.Languages.Language)
            Dim langname As String = lang.Name
            ' The display name defaults to the language's Name. It is replaced by the optional
            ' name whose LangId equals toolLangId, taking the first such name when more than one
            ' exists.
            If Not IsNothing(lang.OptionalNames) Then
                For Each langx As Assessment.Languages.Lang In lang.OptionalNames.Values
                    If langx.LangId.Equals(toolLangId) Then
                        langname = langx.ContentList.LangText
                        Exit For
                    End If
                Next
            End If
            ' The result is sorted by LanguageId. A repeated LanguageId makes Add throw.
            retList.Add(lang.LanguageId, langname)
        Next
        Return retList
    End Function
End Class
