' A settings panel for the size and detail level of descriptions and notes. The constructor binds
' the header label fonts, and initSettings must then be called to fill the controls. Each size
' option is drawn in its own font, built from the content or user-text font name at the size that
' NotesDescFontSizes returns for the option's identifier. The panel keeps these fonts in a
' dictionary, disposes each one when it is replaced and disposes all of them when the control is
' disposed. After filling, the controls show the currently stored sizes and intensities, and the
' names of the checked size options are kept in public fields.
Namespace Contents.MenuParts
Partial Public Class NoteDescSettings
    ''' <summary>
    ''' Holds the Name of the checked description size option as set by initFontSizes, and stays
    ''' unchanged if the current identifier matches none of the cases there.
    ''' </summary>
    Public currentSelectedDescName As String = ""
    Public currentSelectedNotesName As String = ""
    ''' <summary>
    ''' Maps each option control to the Font this panel created for it, so that font can be disposed
    ''' later; fonts set on a control by other code are not tracked here.
    ''' </summary>
    Private ownedOptionFonts As New System.Collections.Generic.Dictionary(Of System.Windows.Forms.Control, System.Drawing.Font)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        setColors()

    End Sub
    ''' <summary>
    ''' The fonts are bound rather than copied, so both header labels follow the Font property of
    ''' the shared caption font object.
    ''' </summary>
    Private Sub setColors()
        lblHeader.DataBindings.Add(New Binding("Font", ToolSettings.ColorManager.Instance().FontMenuCaption, "Font"))
        lblHeader2.DataBindings.Add(New Binding("Font", ToolSettings.ColorManager.Instance().FontMenuCaption, "Font"))
    End Sub
    ''' <summary>
    ''' The old font is read first and disposed only after the new one is assigned, so the control
    ''' never holds a disposed font. On the first call for a control nothing is found, so nothing is
    ''' disposed.
    ''' </summary>
    Private Sub setOptionFont(ByVal target As System.Windows.Forms.Control, ByVal newFont As System.Drawing.Font)
        Dim oldFont As System.Drawing.Font = Nothing
        ownedOptionFonts.TryGetValue(target, oldFont)
        target.Font = newFont
        ownedOptionFonts(target) = newFont
        If oldFont IsNot Nothing Then oldFont.Dispose()
    End Sub
    ''' <summary>
    ''' Releases every font that setOptionFont created, then empties the map so no disposed font
    ''' stays referenced.
    ''' </summary>
    Private Sub NoteDescSettings_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        For Each ownedFont As System.Drawing.Font In ownedOptionFonts.Values
            ownedFont.Dispose()
        Next
        ownedOptionFonts.Clear()
    End Sub

    ''' <summary>
    ''' Font sizes are set before intensities. Repeated calls replace the earlier fonts and combobox
    ''' items.
    ''' </summary>
    Public Sub initSettings()
        initFontSizes()
        initIntensityValues()
    End Sub
    ''' <summary>
    ''' Initialize the menu items concerning the font sizes.
    ''' </summary>
    Private Sub initFontSizes()
        Dim fontSizeIdent As String
        Dim fontSizeIdentNotes As String
        Dim fontSize As System.Drawing.Font = Nothing
        Dim fontSizeNotes As System.Drawing.Font = Nothing

        ' Description options use the content font name and the identifiers +2 down to -2, largest
        ' first.
        fontSize = New System.Drawing.Font(ToolSettings.ColorManager.Instance().FontContent.FontName, CSng(MainWindowModule.NotesDescFontSizes.getFontSizeForDescription("+2")))
        setOptionFont(optDescExtraLarge, fontSize)

        fontSize = New System.Drawing.Font(ToolSettings.ColorManager.Instance().FontContent.FontName, CSng(MainWindowModule.NotesDescFontSizes.getFontSizeForDescription("+1")))
        setOptionFont(optDescLarge, fontSize)

        fontSize = New System.Drawing.Font(ToolSettings.ColorManager.Instance().FontContent.FontName, CSng(MainWindowModule.NotesDescFontSizes.getFontSizeForDescription("0")))
        setOptionFont(optDescNormal, fontSize)

        fontSize = New System.Drawing.Font(ToolSettings.ColorManager.Instance().FontContent.FontName, CSng(MainWindowModule.NotesDescFontSizes.getFontSizeForDescription("-1")))
        setOptionFont(optDescSmall, fontSize)

        fontSize = New System.Drawing.Font(ToolSettings.ColorManager.Instance().FontContent.FontName, CSng(MainWindowModule.NotesDescFontSizes.getFontSizeForDescription("-2")))
        setOptionFont(optDescVerySmall, fontSize)


        ' Notes options use the user-text font name on a scale one step higher, from +3 down to
        ' -1, so the notes option named Normal maps to "+1".
        fontSizeNotes = New System.Drawing.Font(ToolSettings.ColorManager.Instance().FontUserText.FontName, CSng(MainWindowModule.NotesDescFontSizes.getFontSizeForNotes("+3")))
        setOptionFont(optNotesExtraLarge, fontSizeNotes)

        fontSizeNotes = New System.Drawing.Font(ToolSettings.ColorManager.Instance().FontUserText.FontName, CSng(MainWindowModule.NotesDescFontSizes.getFontSizeForNotes("+2")))
        setOptionFont(optNotesLarge, fontSizeNotes)

        fontSizeNotes = New System.Drawing.Font(ToolSettings.ColorManager.Instance().FontUserText.FontName, CSng(MainWindowModule.NotesDescFontSizes.getFontSizeForNotes("+1")))
        setOptionFont(optNotesNormal, fontSizeNotes)

        fontSizeNotes = New System.Drawing.Font(ToolSettings.ColorManager.Instance().FontUserText.FontName, CSng(MainWindowModule.NotesDescFontSizes.getFontSizeForNotes("0")))
        setOptionFont(optNotesSmall, fontSizeNotes)

        fontSizeNotes = New System.Drawing.Font(ToolSettings.ColorManager.Instance().FontUserText.FontName, CSng(MainWindowModule.NotesDescFontSizes.getFontSizeForNotes("-1")))
        setOptionFont(optNotesVerySmall, fontSizeNotes)



        ' Turns the stored description size back into its identifier. The matching option is
        ' checked and its name recorded; an identifier outside the five cases changes nothing.
        fontSizeIdent = MainWindowModule.NotesDescFontSizes.getFontSizeIdentifierByCurrentValue(MainWindowDependent.NotesDescFontSizes.FontSizeSelector.Descriptions, MainWindowDependent.NotesDescFontSizes.FontSizeIdentifier.Current)

        Select Case fontSizeIdent
            Case "+2"
                optDescExtraLarge.Checked = True
                currentSelectedDescName = optDescExtraLarge.Name
            Case "+1"
                optDescLarge.Checked = True
                currentSelectedDescName = optDescLarge.Name
            Case "0"
                optDescNormal.Checked = True
                currentSelectedDescName = optDescNormal.Name
            Case "-1"
                optDescSmall.Checked = True
                currentSelectedDescName = optDescSmall.Name
            Case "-2"
                optDescVerySmall.Checked = True
                currentSelectedDescName = optDescVerySmall.Name
        End Select



        ' The same lookup for notes, matched against the shifted notes identifiers.
        fontSizeIdentNotes = MainWindowModule.NotesDescFontSizes.getFontSizeIdentifierByCurrentValue(MainWindowDependent.NotesDescFontSizes.FontSizeSelector.Notes, MainWindowDependent.NotesDescFontSizes.FontSizeIdentifier.Current)

        Select Case fontSizeIdentNotes
            Case "+3"
                optNotesExtraLarge.Checked = True
                currentSelectedNotesName = optNotesExtraLarge.Name
            Case "+2"
                optNotesLarge.Checked = True
                currentSelectedNotesName = optNotesLarge.Name
            Case "+1"
                optNotesNormal.Checked = True
                currentSelectedNotesName = optNotesNormal.Name
            Case "0"
                optNotesSmall.Checked = True
                currentSelectedNotesName = optNotesSmall.Name
            Case "-1"
                optNotesVerySmall.Checked = True
                currentSelectedNotesName = optNotesVerySmall.Name
        End Select


    End Sub
    ''' <summary>
    ''' Initialize the intensity values in the comboboxes
    ''' </summary>
    Private Sub initIntensityValues()

        ' The number of intensity levels comes from the current tool language, separately for
        ' descriptions and notes.
        Dim countDescriptions As Integer = ToolSettings.ToolConfiguration.CurrentToolLanguage.Descriptions.Description.Count
        Dim i As Integer
        Dim loadIntensity As ToolSettings.Intensity
        Dim countNotes As Integer = ToolSettings.ToolConfiguration.CurrentToolLanguage.Notes.Note.Count

        cmbDescShowInformation.Items.Clear()

        For i = 0 To countDescriptions - 1

            loadIntensity = CType(ToolSettings.ToolConfiguration.CurrentToolLanguage.Descriptions.Description(i), ToolSettings.Intensity)
            ' Each item's value is its index as text and its caption is the intensity Name. Its
            ' labelName extra is the prefix plus the index, for example
            ' "DescriptionIntensityMenuItem.2" for the third item.
            Dim labelName As String = "DescriptionIntensityMenuItem." & i
            Dim dict As New SortedList(Of String, String)
            dict.Add("labelName", labelName)
            Dim cbi As New SupportingControls.ComboBoxItem(i.ToString, loadIntensity.Name, dict)
            cmbDescShowInformation.Items.Add(cbi)

            ' The stored intensity is converted to Integer and compared with the list position, so
            ' a stored value of 1 selects the second item. A value outside the list selects
            ' nothing, because the list was cleared first.
            If i = CInt(MainWindowModule.AssessmentTool.UserSettings.DescriptionIntensity) Then
                cmbDescShowInformation.SelectedIndex = i
            End If
        Next

        cmbNotesShowInformation.Items.Clear()

        For i = 0 To countNotes - 1

            loadIntensity = CType(ToolSettings.ToolConfiguration.CurrentToolLanguage.Notes.Note(i), ToolSettings.Intensity)
            Dim labelName As String = "NotesIntensityMenuItem." & i
            Dim dict As New SortedList(Of String, String)
            dict.Add("labelName", labelName)
            Dim cbi As New SupportingControls.ComboBoxItem(i.ToString, loadIntensity.Name, dict)
            cmbNotesShowInformation.Items.Add(cbi)

            ' The same selection rule for notes, using the stored NotesIntensity.
            If i = CInt(MainWindowModule.AssessmentTool.UserSettings.NotesIntensity) Then
                cmbNotesShowInformation.SelectedIndex = i
            End If
        Next

    End Sub

End Class
End Namespace
