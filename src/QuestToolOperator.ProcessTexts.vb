' Reads and writes the localized texts of an assessment's process and capability dimensions,
' finding each text through its field definition, its owner (a process, process attribute, process
' object or process attribute object) and a language key. GetProcessSpecificText and
' SetProcessSpecificText share the same lookup path. The field definition's area picks the owner,
' and the found text's entry for the language key is then read, or overwritten in place. Settings
' fields reuse this path with the fixed key "SettingsField" in place of a language id. When a
' generic practice name or description is read, an advanced practice from the list filled by
' LoadAdvancedPracticesIntoArray can replace or extend it. The other public members read
' hierarchy, hierarchy level, chart, attribute and predefined user field texts in the current
' assessment language, and a shared helper turns area layouts into HTML strings on a current
' process.
Option Explicit On
Option Strict On
Option Infer Off
Imports System.Drawing
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.AttributeUserFields
Imports Torrelio.QuestTool.Assessment.Languages
Imports Torrelio.QuestTool.Assessment.Processing
Imports Torrelio.QuestTool.Assessment.Cache
Imports Torrelio.QuestTool.Assessment.Layout
Imports Torrelio.QuestTool.Assessment.Scoring.ScorePageShifting
Imports Torrelio.QuestTool.Assessment.StandardTexts02
Imports Torrelio.Questtool.Assessment.UserFieldDefinitions
Imports Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.SpecificTextFieldDefinitions
Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.Assessment.AdvancedPractices02
Imports Torrelio.QuestTool.Assessment.GroupData03
Imports Torrelio.QuestTool.Assessment.JumpMarks
Imports Torrelio.QuestTool.Assessment.ProjectData
Imports System.Collections.Generic
Imports System.Linq
Imports Torrelio.QuestTool.GuiParsing

Partial Public Class QuestToolOperator
	Implements IQuestToolOperator

#Region "Parameters"

#End Region

#Region "Instance Method"

	''' <summary>
	''' Reads a settings field through the general text lookup with "SettingsField" as the language
	''' key, so settings values sit beside the per-language entries of the same text. That key has
	''' no hyphen, so CheckIfAdvancedPracticeContainsValue never matches and no advanced practice
	''' changes the value.
	''' </summary>
	Private Function GetSettingsFieldsValue(process As StandardTextsProcessDimension.Process, textId As String, currentObjectNumber As String, currentAttributeNumber As String) As String Implements IQuestToolOperator.GetSettingsFieldsValue
		Return GetProcessSpecificText(process, textId, currentObjectNumber, currentAttributeNumber, "SettingsField").ProcSpecText
	End Function

	''' <summary>
	''' Convenience overload that writes into the entry of the current assessment language.
	''' </summary>
	Private Sub SetProcessSpecificText(ByVal process As StandardTextsProcessDimension.Process, ByVal textId As String, ByVal currentObjectNumber As String, ByVal currentAttributeNumber As String, ByVal value As String)
		SetProcessSpecificText(process, textId, currentObjectNumber, currentAttributeNumber, value, AssessmentConfiguration.CurrentAssessmentLanguageId)
	End Sub

	''' <summary>
	''' Stores a settings field under the "SettingsField" key of the text's value table instead of a
	''' language id; GetSettingsFieldsValue reads it back.
	''' </summary>
	Private Sub SetSettingFieldsValue(process As StandardTextsProcessDimension.Process, textId As String, currentObjectNumber As String, currentAttributeNumber As String, value As String)
		SetProcessSpecificText(process, textId, currentObjectNumber, currentAttributeNumber, value, "SettingsField")
	End Sub

	''' <summary>
	''' This member is reponsible to load all Advanced Practices into an array
	''' </summary>
	''' <remarks></remarks>
	Private Sub LoadAdvancedPracticesIntoArray()
		' Each call replaces the list, so it reflects the assessment's practices at call time;
		' CheckIfAdvancedPracticeContainsValue searches only this snapshot, in the dictionary's
		' enumeration order.
		QTOAdvancedPracticesList1 = New List(Of Torrelio.QuestTool.Assessment.AdvancedPractices02.AdvancedPractice)
		Dim lEntry As DictionaryEntry
		For Each lEntry In QTOAssessment.AdvancedPractices.AdvancedPracticesList
			' DirectCast requires every dictionary value to be an AdvancedPractice; a value of any
			' other type throws InvalidCastException here.
			QTOAdvancedPracticesList1.Add(DirectCast(lEntry.Value, AdvancedPractices02.AdvancedPractice))
		Next
	End Sub

	''' <summary>
	''' In table advanced Practices are all Advanced Practices Stores.
	''' <para>This member function is responsible to get the actual entity, if there is.</para>
	''' </summary>
	''' <param name="processid">Process Id</param>
	''' <param name="gpid">Generic Practice Id</param>
	''' <param name="lang">Language (-nn-nn)</param>
	''' <returns>If exists current AdvancedPractice else nothing</returns>
	''' <remarks></remarks>
	Private Function CheckIfAdvancedPracticeContainsValue(processid As String, gpid As String, lang As String) As Torrelio.QuestTool.Assessment.AdvancedPractices02.AdvancedPractice
		' Every exception is swallowed and the method returns Nothing, including a
		' NullReferenceException when the list was never loaded or lang is Nothing, so callers
		' cannot tell a failure from no match.
		Try
			For Each item As Torrelio.QuestTool.Assessment.AdvancedPractices02.AdvancedPractice In QTOAdvancedPracticesList1
				If item IsNot Nothing Then
					' And, not AndAlso, so all three tests run for each item. The lang test only
					' asks for a hyphen anywhere in the key and does not compare languages, so for
					' any hyphenated key the first practice matching process id and generic
					' practice id is returned.
					If (item.AdvancedPracticeProcessId = processid) And
						 (item.AdvancedPracticeGpId = gpid) And
						 lang.Contains("-") Then
						Return item
					End If
				End If
			Next
		Catch exception As Exception
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Resolves one localized text plus its popup information. An empty ProcessSpecText is returned
	''' when process is Nothing or the field id is unknown in both definition lists.
	''' </summary>
	Private Function GetProcessSpecificText(process As StandardTextsProcessDimension.Process,
																					textId As String,
																					currentObjectNumber As String,
																					currentAttributeNumber As String,
																					lang As String) As ProcessSpecText
		Dim returnValue As New ProcessSpecText
		Dim thisSpecialText As New Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText
		Dim langText As String = ""
		Dim specificTextFieldType As New SpecificTextField
		Dim fieldAddress(1) As String
		If process IsNot Nothing Then
			' Process-dimension field definitions are consulted before capability-dimension ones,
			' so an id defined in both resolves by its process-dimension definition.
			specificTextFieldType = CType(QTOAssessment.SpecificTextFieldsPD.SpecificTextFieldsList.Item(textId), SpecificTextField)
			If specificTextFieldType Is Nothing Then
				specificTextFieldType = CType(QTOAssessment.SpecificTextFieldsCD.SpecificTextFieldsList.Item(textId), SpecificTextField)
			End If
			If specificTextFieldType IsNot Nothing Then
				' BelongsToArea chooses the owner of the text: "AnyPD" is the process itself,
				' "AnyCD" is the attribute named by currentAttributeNumber, and any other value is
				' an object under the process or, failing that, under the attribute.
				Select Case specificTextFieldType.BelongsToArea
					Case "AnyPD"
						thisSpecialText = CType(process.SpecificTextsAnyPD.Item(textId), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
					Case "AnyCD"
						Dim currentAttribute As New ProcessAttrib
						currentAttribute = CType(QTOAssessment.StandardTextsCD.ProcessAttributes.Item(currentAttributeNumber), ProcessAttrib)
						' When the attribute has no area texts, thisSpecialText keeps the
						' placeholder created at the top, and the checks after the Select inspect
						' that placeholder.
						If currentAttribute.SpecificTextsAnyCD IsNot Nothing Then
							thisSpecialText = CType(currentAttribute.SpecificTextsAnyCD.Item(textId), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
						End If
					Case Else
						Dim processObject As New ProcessObject
						' currentObjectNumber is first tried as a process object; only when that
						' yields Nothing is it taken as an object of the attribute
						' currentAttributeNumber.
						processObject = CType(process.ProcessObjects.Item(currentObjectNumber), ProcessObject)
						If processObject Is Nothing Then
							Dim processAttrObject As New ProcessAttribObject
							Dim processAttrib As New ProcessAttrib
							processAttrib = CType(QTOAssessment.StandardTextsCD.ProcessAttributes.Item(currentAttributeNumber), ProcessAttrib)
							processAttrObject = CType(processAttrib.ProcessAttribObjects.Item(currentObjectNumber), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.ProcessAttribObject)
							thisSpecialText = CType(processAttrObject.SpecificTexts.Item(textId), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
						Else
							' On process objects the field id "InputWPdesc" is stored under the
							' key "InWPDescription", so it is renamed here; the attribute-object
							' branch above uses the id unchanged.
							If textId.Equals("InputWPdesc", StringComparison.Ordinal) Then
								thisSpecialText = CType(processObject.SpecificTexts.Item("InWPDescription"), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
							Else
								thisSpecialText = CType(processObject.SpecificTexts.Item(textId), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
							End If
						End If
				End Select
				If (thisSpecialText IsNot Nothing) AndAlso (thisSpecialText.SpecificTextValue IsNot Nothing) Then
					Dim thisLang As Torrelio.QuestTool.Assessment.Languages.Lang = CType(thisSpecialText.SpecificTextValue.Item(lang), Torrelio.QuestTool.Assessment.Languages.Lang)
					langText = thisLang.ContentList.LangText

					' Popup id and type are copied only when set, so the ProcessSpecText defaults
					' stay otherwise; an advanced practice below may still overwrite them.
					If Not (String.IsNullOrEmpty(thisSpecialText.PopUpId)) Then
						returnValue.PopUpId = thisSpecialText.PopUpId
					End If

					If Not (String.IsNullOrEmpty(thisSpecialText.PopupType)) Then
						returnValue.PopupType = thisSpecialText.PopupType
					End If

					'Change process dependent text if concerned process is available in Advanced Practices and advenced practices are validated.
					'assessment contains advanced practices
					If (QTOAssessmentContainsAdvancedPractices = True) Then

						' Reading the acronym text records currentObjectNumber in the instance
						' field actualGPitemId, state that outlives this call.
						If thisSpecialText.SpecificTextId = "GPAcr" Then
							actualGPitemId = currentObjectNumber
						End If

						' currentObjectNumber doubles as the generic practice id when advanced
						' practices are matched against the process id.
						Dim advancedPractice As Torrelio.QuestTool.Assessment.AdvancedPractices02.AdvancedPractice = CheckIfAdvancedPracticeContainsValue(process.ProcessId, currentObjectNumber, lang)

						If advancedPractice IsNot Nothing Then
							If (thisSpecialText.SpecificTextId = "GPName") And (Not advancedPractice.Name Is Nothing) Then
								' The practice name is taken from the same lang key as the base
								' text.
								Dim name As String = (CType(advancedPractice.Name(lang), Torrelio.QuestTool.Assessment.Languages.Lang).ContentList.LangText)
								If Not String.IsNullOrEmpty(name) Then
									' "+" in advancedPractice name means add value to existing text
									If name.Substring(0, 1) = "+" Then
										langText = langText & " " & name.Substring(1, name.Length - 1)
									Else
										langText = name
									End If
									' The popup type field only gates the override: the id comes
									' from AdvancedPracticePopUpIdName and the type is set to
									' "PopupOnly" whatever the stored type says.
									If Not (String.IsNullOrEmpty(advancedPractice.AdvancedPracticePopUpTypeName)) Then
										returnValue.PopUpId = advancedPractice.AdvancedPracticePopUpIdName
										returnValue.PopupType = "PopupOnly"
									End If
								End If
							End If
							' Same replace-or-append rule and popup override as for the name,
							' applied to the description text and the description popup fields.
							If (thisSpecialText.SpecificTextId = "GPDesc") And (Not advancedPractice.Description Is Nothing) Then
								Dim desc As String = (CType(advancedPractice.Description(lang), Torrelio.QuestTool.Assessment.Languages.Lang).ContentList.LangText)
								If Not String.IsNullOrEmpty(desc) Then
									' "+" in advancedPractice description means add value to existing text
									If desc.Substring(0, 1) = "+" Then
										langText = langText & " " & desc.Substring(1, desc.Length - 1)
									Else
										langText = desc
									End If
									If Not (String.IsNullOrEmpty(advancedPractice.AdvancedPracticePopUpTypeDesc)) Then
										returnValue.PopUpId = advancedPractice.AdvancedPracticePopUpIdDesc
										returnValue.PopupType = "PopupOnly"
									End If
								End If
							End If
						End If
					End If
				End If
				' The final text, including any advanced practice change, passes through
				' replaceBreakTag. This runs whenever a field definition was found, so an
				' unresolved text sends the empty initial string through it.
				returnValue.ProcSpecText = replaceBreakTag(langText)
			End If
		End If
		Return returnValue
	End Function

	''' <summary>
	''' Write counterpart of GetProcessSpecificText, using the same area rules and the "InputWPdesc"
	''' renaming, and overwriting the entry for lang in place. No advanced practice logic applies.
	''' Nothing is written when process is Nothing, the field is unknown, or the text has no value
	''' table.
	''' </summary>
	Private Sub SetProcessSpecificText(ByVal process As StandardTextsProcessDimension.Process,
																		 ByVal textId As String,
																		 ByVal currentObjectNumber As String,
																		 ByVal currentAttributeNumber As String,
																		 ByVal value As String,
																		 ByVal lang As String)
		Dim thisSpecialText As New Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText
		Dim specificTextFieldType As New SpecificTextField
		If process IsNot Nothing Then
			' Same precedence as the read path, process-dimension definitions first, so reads and
			' writes reach the same text.
			specificTextFieldType = CType(QTOAssessment.SpecificTextFieldsPD.SpecificTextFieldsList.Item(textId), SpecificTextField)
			If specificTextFieldType Is Nothing Then
				specificTextFieldType = CType(QTOAssessment.SpecificTextFieldsCD.SpecificTextFieldsList.Item(textId), SpecificTextField)
			End If
			If specificTextFieldType IsNot Nothing Then
				Select Case specificTextFieldType.BelongsToArea
					Case "AnyPD"
						thisSpecialText = CType(process.SpecificTextsAnyPD.Item(textId), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
					Case "AnyCD"
						Dim currentAttribute As New ProcessAttrib
						currentAttribute = CType(QTOAssessment.StandardTextsCD.ProcessAttributes.Item(currentAttributeNumber), ProcessAttrib)
						If currentAttribute.SpecificTextsAnyCD IsNot Nothing Then
							thisSpecialText = CType(currentAttribute.SpecificTextsAnyCD.Item(textId), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
						End If
					Case Else
						Dim processObject As New ProcessObject
						processObject = CType(process.ProcessObjects.Item(currentObjectNumber), ProcessObject)
						If processObject Is Nothing Then
							Dim processAttrObject As New ProcessAttribObject
							Dim processAttrib As New ProcessAttrib
							processAttrib = CType(QTOAssessment.StandardTextsCD.ProcessAttributes.Item(currentAttributeNumber), ProcessAttrib)
							processAttrObject = CType(processAttrib.ProcessAttribObjects.Item(currentObjectNumber), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.ProcessAttribObject)
							thisSpecialText = CType(processAttrObject.SpecificTexts.Item(textId), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
						Else
							If textId.Equals("InputWPdesc", StringComparison.Ordinal) Then
								thisSpecialText = CType(processObject.SpecificTexts.Item("InWPDescription"), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
							Else
								thisSpecialText = CType(processObject.SpecificTexts.Item(textId), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
							End If
						End If
				End Select
				If (thisSpecialText IsNot Nothing) Then
					If thisSpecialText.SpecificTextValue IsNot Nothing Then
						Dim thisLang As Torrelio.QuestTool.Assessment.Languages.Lang = CType(thisSpecialText.SpecificTextValue.Item(lang), Torrelio.QuestTool.Assessment.Languages.Lang)
						Dim strSource As String = "{br/}"
						Dim strDest As String
						' Each Environment.NewLine is turned into the "{br/}" token before
						' storing, so "Line1" + NewLine + "Line2" becomes "Line1{br/}Line2". The
						' newline string has no regex metacharacters, so as a pattern it matches
						' literally.
						If System.Text.RegularExpressions.Regex.IsMatch(value, System.Environment.NewLine) Then
							strDest = System.Text.RegularExpressions.Regex.Replace(value, System.Environment.NewLine, strSource)
						Else
							strDest = value
						End If
						' Writes into the Lang object held by the assessment, so later reads of
						' this text through GetProcessSpecificText see the new value.
						thisLang.ContentList.LangText = strDest
						Dim langText As String = thisLang.ContentList.LangText
					End If
				Else
				End If
			End If
		End If
	End Sub

#End Region

#Region "Shared Member"

	''' <summary>
	''' This member is reponsible to get back the text of a ProcessAttribute
	''' </summary>
	''' <param name="attributeId">Id of the process attribute i.e. mat_a not mat_a1.1</param>
	''' <param name="textId">Id of the text i.e. AttributeName</param>
	''' <returns>the text, or an empty string if the text field is unknown</returns>
	''' <remarks></remarks>
	Public Function GetProcessAttributeText(attributeId As String, textId As String) As String Implements IQuestToolOperator.GetProcessAttributeText
		Dim thisSpecialText As New Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText
		Dim langText As String = ""
		Dim specificTextFieldType As New SpecificTextField
		' Only capability-dimension field definitions are consulted, and the text is read from the
		' attribute's area texts in the current assessment language, with no break-tag or advanced
		' practice handling.
		specificTextFieldType = CType(QTOAssessment.SpecificTextFieldsCD.SpecificTextFieldsList.Item(textId), SpecificTextField)
		If specificTextFieldType IsNot Nothing Then
			Dim currentAttribute As New ProcessAttrib
			currentAttribute = CType(QTOAssessment.StandardTextsCD.ProcessAttributes.Item(attributeId), ProcessAttrib)
			If currentAttribute.SpecificTextsAnyCD IsNot Nothing Then
				thisSpecialText = CType(currentAttribute.SpecificTextsAnyCD.Item(textId), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
			End If
			If (thisSpecialText IsNot Nothing) AndAlso (thisSpecialText.SpecificTextValue IsNot Nothing) Then
				Dim thisLang As Torrelio.QuestTool.Assessment.Languages.Lang = CType(thisSpecialText.SpecificTextValue.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
				langText = thisLang.ContentList.LangText
			End If
			' An empty string comes back both for a missing text on a known field and for a
			' genuinely empty text; only an unknown field id takes the early empty return below.
			Return langText
		Else
			Return ""
		End If
	End Function

	''' <summary>
	''' Gets the Process Attribute Objects Text (objects under attributes).
	''' </summary>
	''' <param name="attributeId">Id of the process attribute object i.e. mm1</param>
	''' <param name="processattribid">Id of the process attribute i.e. mat_a</param>
	''' <param name="textId">Id of the text i.e. AttributeName</param>
	''' <returns>the text or empty string, if the text is missing</returns>
	''' <remarks></remarks>
	Public Function GetProcessAttributeObjectText(attributeId As String, processattribid As String, textId As String) As String Implements IQuestToolOperator.GetProcessAttributeObjectText
		' attributeId is the object id and processattribid the attribute id: the object is looked
		' up inside that attribute's ProcessAttribObjects.
		Dim thisSpecialText As New Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText
		Dim langText As String = ""
		Dim specificTextFieldType As New SpecificTextField
		specificTextFieldType = CType(QTOAssessment.SpecificTextFieldsCD.SpecificTextFieldsList.Item(textId), SpecificTextField)
		If specificTextFieldType IsNot Nothing Then
			Dim currentAttribute As New ProcessAttrib
			currentAttribute = CType(QTOAssessment.StandardTextsCD.ProcessAttributes.Item(processattribid), ProcessAttrib)
			Dim processAttributeObject As New ProcessAttribObject
			processAttributeObject = CType(currentAttribute.ProcessAttribObjects.Item(attributeId), ProcessAttribObject)
			' A missing object or missing object texts leave langText empty instead of raising an
			' error.
			If (processAttributeObject IsNot Nothing) AndAlso (processAttributeObject.SpecificTexts IsNot Nothing) Then
				thisSpecialText = CType(processAttributeObject.SpecificTexts.Item(textId), Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension.SpecificText)
				If (thisSpecialText IsNot Nothing) AndAlso (thisSpecialText.SpecificTextValue IsNot Nothing) Then
					Dim thisLang As Torrelio.QuestTool.Assessment.Languages.Lang = CType(thisSpecialText.SpecificTextValue.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
					langText = thisLang.ContentList.LangText
				End If
			End If
			Return langText
		Else
			Return ""
		End If
	End Function

	''' <summary>
	''' This member is reponsible to get back the text of a hierarchy
	''' </summary>
	''' <param name="hierarchy">the hierarchy module entity what contains the text</param>
	''' <param name="textId">Id of the text i.e. "Name"</param>
	''' <returns>the text, or an empty string if the hierarchy is missing</returns>
	''' <remarks></remarks>
	Public Function GetHierarchyText(ByVal hierarchy As Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.Hierarchy, textId As String) As String Implements IQuestToolOperator.GetHierarchyText
		Dim langText As String = ""
		If hierarchy IsNot Nothing Then
			Dim thisSpecialText As New Torrelio.QuestTool.Assessment.Languages.Lang
			' Only "Acronym", "Name" and "Description" are handled; any other id leaves the
			' freshly constructed Lang in place, so the result comes from its default content.
			Select Case textId
				Case "Acronym"
					thisSpecialText = CType(hierarchy.Acronym.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
				Case "Name"
					thisSpecialText = CType(hierarchy.Name.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
				Case "Description"
					thisSpecialText = CType(hierarchy.Description.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
			End Select
			langText = thisSpecialText.ContentList.LangText
			Return langText
		Else
			Return ""
		End If
	End Function

	''' <summary>
	''' Retrieves a specific chart text.
	''' </summary>
	''' <param name="chartId">The chart id.</param>
	''' <param name="textId">The text id (in 'Name', 'AxisXText', 'AxisYText').</param>
	''' <returns>The template text.</returns>
	Public Function GetChartText(chartId As String, textId As String) As String Implements IQuestToolOperator.GetChartText
		Dim langText As String = ""
		' The chart definition is fetched by chartId and wrapped in a QuestChart, whose ChartName,
		' AxisXText and AxisYText tables are read in the current assessment language.
		Dim lChart As QuestChart = New QuestChart(CType(QTOAssessment.AssessmentCharts.AssessmentChartsList.Item(chartId), AssessmentChart))
		If lChart IsNot Nothing Then
			Dim thisSpecialText As New Torrelio.QuestTool.Assessment.Languages.Lang
			' As in GetHierarchyText, an id outside "Name", "AxisXText" and "AxisYText" reads the
			' freshly constructed Lang.
			Select Case textId
				Case "Name"
					thisSpecialText = CType(lChart.ChartName.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
				Case "AxisXText"
					thisSpecialText = CType(lChart.AxisXText.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
				Case "AxisYText"
					thisSpecialText = CType(lChart.AxisYText.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
			End Select
			langText = thisSpecialText.ContentList.LangText
			Return langText
		Else
			Return ""
		End If
	End Function

	''' <summary>
	''' This member is reponsible to get back the text of a hierarchyLevel
	''' </summary>
	''' <param name="hierarchyLevel">the hierarchyLevel module entity what contains the text</param>
	''' <param name="textId">Id of the text i.e. "Name"</param>
	''' <returns>the text, or an empty string if the hierarchy level is missing</returns>
	''' <remarks></remarks>
	Public Function GetHierarchyLevelText(ByVal hierarchyLevel As Torrelio.QuestTool.Assessment.StandardTextsProcessDimension.HierarchyLevel, textId As String) As String Implements IQuestToolOperator.GetHierarchyLevelText
		Dim langText As String = ""
		If hierarchyLevel IsNot Nothing Then
			Dim thisSpecialText As New Torrelio.QuestTool.Assessment.Languages.Lang
			' Only "Name" is handled; other ids read the freshly constructed Lang.
			Select Case textId
				Case "Name"
					thisSpecialText = CType(hierarchyLevel.Name.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
			End Select
			langText = thisSpecialText.ContentList.LangText
			Return langText
		Else
			Return ""
		End If
	End Function

	''' <summary>
	''' This method is to get the Levels Depiction Name.
	''' </summary>
	''' <returns>List of values as ArrayList</returns>
	''' <remarks></remarks>
	Public Function ReceiveHierarchyLevels() As ArrayList Implements IQuestToolOperator.ReceiveHierarchyLevels
		Dim dataList As New ArrayList
		Dim value As String
		' Adds one entry per hierarchy level in list order, so index i of the result is the name
		' of level i.
		For i As Integer = 0 To QTOAssessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel.Count - 1
			Dim hierarchyLevel As HierarchyLevel = CType(QTOAssessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel.Item(i), HierarchyLevel)
			value = GetHierarchyLevelText(hierarchyLevel, "Name")
			dataList.Add(value)
		Next
		Return dataList
	End Function

	''' <summary>
	''' This method is responsible to get the Predefined Values Text of the UserField.
	''' </summary>
	''' <param name="userField">UserField</param>
	''' <returns>List of values as ArrayList</returns>
	''' <remarks></remarks>
	Public Function GetPredefinedValues(userField As UserField) As ArrayList Implements IQuestToolOperator.GetPredefinedValues
		Dim dataList As New ArrayList

		' A missing user field raises ArgumentNullException, unlike the other getters here, which
		' return empty strings.
		If userField Is Nothing Then
			Throw New ArgumentNullException("userField")
		End If

		For i As Integer = 0 To userField.PredefinedValuesList.PredefinedValue.Count - 1
			Dim predefVal As PredefinedValue = CType(userField.PredefinedValuesList.PredefinedValue.Item(i), PredefinedValue)
			Dim langText As Lang = CType(predefVal.PredefinedText.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Lang)
			' Falls back to the system assessment language when the current language has no entry.
			' Values keep the order of the predefined list, so each index matches its predefined
			' value.
			If langText Is Nothing Then
				langText = CType(predefVal.PredefinedText.Item(AssessmentConfiguration.SystemAssessmentLanguageId), Lang)
			End If
			Dim value As String = langText.ContentList.LangText
			dataList.Add(value)
		Next

		Return dataList
	End Function

	''' <summary>
	''' Shared helper that builds one CurrentProcessLayout per area layout and appends it to
	''' currprocess.LayoutAreas. The passed object is modified in place and also returned.
	''' </summary>
	Private Shared Function addAreaStringToCurrentProcess(
					currprocess As ICurrentProcess,
					layoutdefinition As Torrelio.QuestTool.Assessment.Layout.LayoutDefinition) As ICurrentProcess

		Dim enumerator As DictionaryEntry
		For Each enumerator In layoutdefinition.AreaLayoutList
			Dim layout As New CurrentProcessLayout
			Dim thisarealayout As AreaLayout = CType(enumerator.Value, AreaLayout)
			Dim header, footer, htmlstring As String

			' Layout strings are stored with braces instead of angle brackets, and each brace is
			' swapped for the matching bracket, so "{b}Title{/b}" becomes "<b>Title</b>". Every
			' brace is converted, including ones meant literally.
			header = thisarealayout.Header
			header = header.Replace("{"c, "<"c)
			header = header.Replace("}"c, ">"c)

			htmlstring = thisarealayout.Main
			htmlstring = htmlstring.Replace("{"c, "<"c)
			htmlstring = htmlstring.Replace("}"c, ">"c)

			footer = thisarealayout.Footer
			footer = footer.Replace("{"c, "<"c)
			footer = footer.Replace("}"c, ">"c)

			layout.AreaLayoutId = thisarealayout.AreaLayoutId
			layout.MainHtmlString = htmlstring
			layout.HeaderHtmlString = header
			layout.FooterHtmlString = footer

			' Areas are appended in the enumeration order of AreaLayoutList and existing entries
			' are kept, so calling twice on the same process adds each area twice.
			currprocess.LayoutAreas.Add(layout)
		Next
		Return currprocess
	End Function


#End Region

End Class
