' Fills the language part of the options menu with three lists: tool interface language, spell
' checker language and assessment language. The constructor binds the header font, and
' initSettings must then be called to clear and refill the lists from the tool and user settings,
' preselecting each current value. The spell checker and assessment lists stay disabled unless
' Word is installed or an assessment is loaded.
Option Explicit On
Option Strict On

Imports Torrelio.QuestTool.Assessment.Languages
Imports Torrelio.QuestTool.Languages
Imports Torrelio.QuestTool.SupportingControls
Imports Torrelio.QuestTool.ToolSettings

Namespace Contents.MenuParts
Public Class LanguageSettings

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        setColors()

    End Sub

    Private Sub setColors()
        ' A binding rather than a one-time assignment, so the header keeps following the Font of
        ' the shared caption font object.
        Me.lblHeader.DataBindings.Add(New System.Windows.Forms.Binding("Font", ColorManager.Instance().FontMenuCaption, "Font"))
    End Sub

    Public Sub initSettings()
        Me.lblAssessmentLanguage.Text = My.Resources.optionsFormAssessmentLanguage

        Me.cmbToolLanguage.Items.Clear()
        Me.cmbSpellCheckerLanguage.Items.Clear()
        ' Disabled before any checks so that each early exit below leaves these lists unusable.
        Me.cmbSpellCheckerLanguage.Enabled = False
        cmbAssessmentLanguage.Enabled = False
        If Not IsNothing(AssessmentTool) Then
            ' Exiting here leaves the tool language list empty as well.
            If IsNothing(AssessmentTool.ToolSettings) Then Exit Sub
            If IsNothing(AssessmentTool.UserSettings) Then Exit Sub

            If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.ToolSettings) Then
                For Each languageEntry As GuiLanguage In AssessmentTool.ToolSettings.GuiLanguages.Values
                    Dim guiLanguageId As String = languageEntry.GuiLanguageId
                    ' Each language's name is looked up in the entry for the current interface
                    ' language, so all names appear in the language the tool is using now.
                    Dim guiLanguageName As String = CType(languageEntry.LanguageSpecificNames(ToolConfiguration.CurrentToolLanguage.GuiLanguageId), Lang).ContentList.LangText
                    Dim newCbItem As ComboBoxItem =
                                                New ComboBoxItem(guiLanguageId, guiLanguageName, Nothing)
                    Me.cmbToolLanguage.Items.Add(newCbItem)
                    If ToolConfiguration.CurrentToolLanguage.GuiLanguageId.Equals(languageEntry.GuiLanguageId) Then
                        Me.cmbToolLanguage.SelectedItem = newCbItem
                    End If

                Next
            End If
            If WordIsInstalled Then
                Me.cmbSpellCheckerLanguage.Enabled = True
                Dim englCBI As New ComboBoxItem("en-GB", My.Resources.spellCheckLangEnglish, Nothing)
                Me.cmbSpellCheckerLanguage.Items.Add(englCBI)
                Dim germCBI As New ComboBoxItem("de-DE", My.Resources.spellCheckLangGerman, Nothing)
                Me.cmbSpellCheckerLanguage.Items.Add(germCBI)
                ' Only "en-GB" selects English; any other stored value, say "fr-FR", shows German.
                If AssessmentTool.UserSettings.SpellingLanguage.Equals("en-GB") Then
                    Me.cmbSpellCheckerLanguage.SelectedItem = englCBI
                Else
                    Me.cmbSpellCheckerLanguage.SelectedItem = germCBI
                End If

            End If
            If Not IsNothing(AssessmentTool) AndAlso Not IsNothing(AssessmentTool.Assessment) Then
                Me.cmbAssessmentLanguage.Enabled = True
                Me.cmbAssessmentLanguage.Items.Clear()
                ' The SortedList orders items by language id, not by description.
                Dim assessmentLanguageList As SortedList(Of String, String) = AssessmentTool.getAssessmentLanguageList(ToolConfiguration.CurrentToolLanguage.GuiLanguageId)
                For Each languageIdDescriptionPair As KeyValuePair(Of String, String) In assessmentLanguageList
                    Dim newCbItem As New ComboBoxItem(languageIdDescriptionPair.Key, languageIdDescriptionPair.Value, Nothing)
                    Me.cmbAssessmentLanguage.Items.Add(newCbItem)
                    ' If the current assessment language matches no key, nothing is preselected.
                    If AssessmentConfiguration.CurrentAssessmentLanguageId.Equals(languageIdDescriptionPair.Key) Then
                        Me.cmbAssessmentLanguage.SelectedItem = newCbItem
                    End If
                Next
            End If
        End If
    End Sub

End Class
End Namespace
