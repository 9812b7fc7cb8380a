' Shows the questionnaire paths in a C1FlexGrid menu panel and offers links to edit them or
' restore the default questionnaire. initSettings clears the grid, adds a header row, then
' loadQuestionnairePathList adds one row per saved path and, outside the master tool, a built-in
' default row at index 1. updateQuestionnairePathList then re-copies paths and re-applies
' alternating row styles, and it runs again after every cell edit. The owner must call
' setMainWindowRef before either link does anything. The _SettingsInitialized flag keeps the
' selection handler idle while the grid is being rebuilt.
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.Constants
Imports C1.Win.C1FlexGrid

Namespace Contents.MenuParts
Public Class QuestionnairePaths
    ''' <summary>
    ''' Stays Nothing until setMainWindowRef is called, and both link handlers do nothing while it
    ''' is Nothing.
    ''' </summary>
    Private _MainWindowRef As MainWindow = Nothing
    ''' <summary>
    ''' False while initSettings rebuilds the grid, so selection-change events raised by the rebuild
    ''' skip the color copying; set True only after the rebuild ends.
    ''' </summary>
    Private _SettingsInitialized As Boolean = False

#Region "Public Methods"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        setColors()

    End Sub

    ''' <summary>
    ''' The reference is used to close the ribbon application menu and to own the dialog opened by
    ''' the edit link.
    ''' </summary>
    Public Sub setMainWindowRef(ByVal mainWindowRef As MainWindow)
        _MainWindowRef = mainWindowRef
    End Sub

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Called once from the constructor; the controls take their link color and header font from
    ''' ColorManager.Instance through data binding.
    ''' </summary>
    Private Sub setColors()
        linkLabelEditOutside.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance, "SettingLinkColor"))
        linkLabelResetToDefault.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance, "SettingLinkColor"))
        lblHeader.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontMenuCaption, "Font"))
    End Sub

    ''' <summary>
    ''' initializes the flexgrid to display the current questionnaire path list
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub initSettings()
        ' Cleared first so AfterSelChange ignores the events the rebuild triggers.
        _SettingsInitialized = False

        Dim flex As C1FlexGrid = flexGridQuestionnaireList

        flex.Styles.EmptyArea.BackColor = Color.Transparent

        ' Removes every existing row, so repeated calls start from an empty grid before the header
        ' is added.
        Me.initFlexGridPart(flex)

        Dim displayText As String
        ' Five pipe-separated fields, three captions plus FullPath and IsRelativeLink, which
        ' AddItem splits into columns 0 to 4 because initFlexGridPart sets '|' as a clip
        ' separator.
        displayText = My.Resources.questPathHeaderName & "|" & My.Resources.questPathHeaderPath & "|" & My.Resources.questPathHeaderDefault & "|"
        displayText = displayText & "FullPath|IsRelativeLink"
        ' Inserted at index 0 so it becomes the header once one fixed row is set.
        flex.AddItem(displayText, 0)


        flex.Rows.Fixed = 1

        Dim backColor As Color = SystemColors.GradientInactiveCaption
        ' The color name doubles as the style prefix, so formatRow creates a header style named
        ' from it plus "0".
        Dim stylesName As String = backColor.Name

        formatRow(flex, 0, True, backColor, stylesName)
        flex.Cols(2).Caption = My.Resources.questPathHeaderDefault


        '------------------------------------------------------------------------------------------------------
        loadQuestionnairePathList()
        '------------------------------------------------------------------------------------------------------


        'set autosize for documentlist
        Try
            ' A failed autosize is only logged, so the flag below is still set.
            flex.AutoSizeRows()
        Catch ex As Exception
            log(Me).Debug("Could not AutoSize Rows!")
        End Try

        _SettingsInitialized = True
    End Sub

    ''' <summary>
    ''' Sets the menu font, fixed sizes, no borders, wrapping and '|' or ';' as separators, then
    ''' removes rows from last to first so each index stays valid while rows disappear.
    ''' </summary>
    Private Sub initFlexGridPart(ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid)
        flex.Font = ColorManager.Instance.FontMenu.Font
        log(Me).Debug("font set to: " & flex.Font.Name & ", " & flex.Font.Size.ToString)

        flex.AllowResizing = AllowResizingEnum.None
        flex.Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
        flex.Styles.Normal.TextAlign = TextAlignEnum.LeftTop
        flex.Styles.Normal.WordWrap = True
        flex.ClipSeparators = "|;"

        flex.Styles.Focus.BackColor = Color.Transparent
        flex.Styles.Highlight.BackColor = Color.Transparent

        Dim rowCount As Integer = flex.Rows.Count
        For i As Integer = rowCount - 1 To 0 Step -1
            flex.RemoveItem(i)
        Next i
    End Sub

    ''' <summary>
    ''' Gives the row its own style named stylesName plus the row number, e.g. "DLEvenRow" and row 2
    ''' give "DLEvenRow2"; on first use it is copied from the row's current style or from "Normal",
    ''' later calls reuse and update it.
    ''' </summary>
    Private Sub formatRow(ByRef flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal rowNum As Integer, ByVal bold As Boolean, ByVal backColor As Color, ByVal stylesName As String)
        stylesName = stylesName & rowNum.ToString

        If IsNothing(flex.Styles(stylesName)) Then
            If Not IsNothing(flex.Rows(rowNum).Style) Then
                flex.Styles.Add(stylesName, flex.Styles(flex.Rows(rowNum).Style.Name))
            Else
                flex.Styles.Add(stylesName, flex.Styles("Normal"))
            End If
        End If

        flex.Styles(stylesName).BackColor = backColor

        ' The font follows the Normal style, adding Bold when asked: Normal in regular style with
        ' bold True gives the same face and size in bold; a matching font is kept as is.
        Dim normalFont As Font = flex.Styles("Normal").Font
        Dim currentFont As Font = flex.Styles(stylesName).Font
        Dim wantedStyle As FontStyle = normalFont.Style
        If bold = True Then wantedStyle = wantedStyle Or FontStyle.Bold
        ' A new font is created only when the style's font differs from the one wanted.
        If IsNothing(currentFont) OrElse currentFont.Name <> normalFont.Name OrElse currentFont.Size <> normalFont.Size OrElse currentFont.Style <> wantedStyle Then
            flex.Styles(stylesName).Font = New Font(normalFont, wantedStyle)
        End If

        ' A failed assignment is only logged, leaving the row's previous style.
        Try
            flex.Rows(rowNum).Style = flex.Styles(stylesName)
        Catch ex As Exception
            log(Me).Debug("Could not set Style in formatRow (flex: " & flex.Name & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Walks the data rows from 1, copies column 1 into the fullPath column and stripes them: even
    ''' rows get the even color, odd rows the odd color, and row 1 is bold only outside the master
    ''' tool, where it holds the built-in default.
    ''' </summary>
    Private Sub updateQuestionnairePathList()
        Dim flex As C1FlexGrid = flexGridQuestionnaireList

        Dim path As String

        For i As Integer = 1 To flex.Rows.Count - 1 Step 1
            If Not IsNothing(flex(i, 1)) Then
                path = flex(i, 1).ToString
                flex(i, "fullPath") = path
            End If

            'format row
            If i Mod 2 = 0 Then
                formatRow(flex, i, False, ColorManager.Instance.DocListEvenRowBackColor, "DLEvenRow")
            Else
                formatRow(flex, i, i = 1 AndAlso Not Constants.QuestToolConstants.IsMasterTool, ColorManager.Instance.DocListOddRowBackColor, "DLOddRow")
            End If
        Next i

        flex.AutoSizeRows()

    End Sub

    ''' <summary>
    ''' Each QuestPathItem becomes name|path|default|path|False, with the default written as "1" or
    ''' "0".
    ''' </summary>
    Private Sub loadQuestionnairePathList()
        Dim flex As C1FlexGrid = flexGridQuestionnaireList

        Dim displayText As String
        ' Records whether any saved path is already the default, which decides the built-in row's
        ' flag.
        Dim defaultChange As Boolean = False
        displayText = "" : Dim isDefault As String = "0"

        For Each pathItem As QuestPathItem In AssessmentTool.UserSettings.QuestionnairePaths
            displayText = "" : isDefault = "0"

            If pathItem.IsDefault Then
                isDefault = "1" : defaultChange = True
            End If

            displayText = pathItem.Name & "|" & pathItem.Path & "|" & isDefault & "|" & pathItem.Path & "|False|"

            flex.AddItem(displayText)
        Next


        '-------------------------------------------
        If Not Constants.QuestToolConstants.IsMasterTool Then
            ' The built-in row is the default only when no saved path was, e.g. all saved items
            ' with IsDefault False give "1".
            isDefault = "1"
            If defaultChange = True Then isDefault = "0"

            'set default questionnaire
            Dim defaultQuestName As String = "Standard"
            ' The name is "Standard" unless QuestName.txt exists in the default folder, whose
            ' whole text is then used unchanged.
            If System.IO.File.Exists(Constants.PathConstants.Instance.DefaultQuestionnairePath & "QuestName.txt") Then
                defaultQuestName = System.IO.File.ReadAllText(Constants.PathConstants.Instance.DefaultQuestionnairePath & "QuestName.txt")
            End If
            displayText = defaultQuestName & "|" & Constants.PathConstants.Instance.DefaultQuestionnairePath & "|" & isDefault & "|"
            displayText = displayText & Constants.PathConstants.Instance.DefaultQuestionnairePath & "|False|"

            ' Index 1 puts the built-in row directly under the header, pushing saved paths down.
            flex.AddItem(displayText, 1)
            formatRow(flex, 1, True, ColorManager.Instance.DocListOddRowBackColor, "DLOddRow")
        End If

        flex.AutoSizeRows()

        ' Runs last so stripes and bold account for the inserted row.
        updateQuestionnairePathList()
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' After an edit the row is resized; when column 2 was set to True, every other data row with a
    ''' value in column 2 is set to False, so an edit leaves a single checked default.
    ''' </summary>
    Private Sub flexGridQuestionnaireList_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexGridQuestionnaireList.AfterEdit
        Dim flexGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        flexGrid.AutoSizeRow(flexGrid.Row)

        If flexGrid.Col = 2 Then
            Dim itemSwitched As Boolean = False
            If Not IsNothing(flexGrid.Item(flexGrid.Row, flexGrid.Col)) Then
                Dim isDocDefault As Boolean = CType(flexGrid.Item(flexGrid.Row, flexGrid.Col), Boolean)
                If isDocDefault Then
                    For i As Integer = 1 To flexGrid.Rows.Count - 1 Step 1
                        If Not IsNothing(flexGrid.Item(i, 2)) Then
                            If i <> flexGrid.Row Then
                                flexGrid.Item(i, 2) = False
                            End If
                        End If
                    Next i
                End If
            End If
        End If

        updateQuestionnairePathList()

        log(Me).Debug("after edit")

        Try
            ' Copies the selection's display color onto focus and highlight, replacing the
            ' transparent colors set in initFlexGridPart.
            flexGrid.Styles.Focus.BackColor = flexGrid.Selection.StyleDisplay.BackColor
            flexGrid.Styles.Highlight.BackColor = flexGrid.Selection.StyleDisplay.BackColor
        Catch ex As Exception
            'exception on changing color when call is not in GUI process
        End Try
    End Sub

    Private Sub flexGridQuestionnaireList_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flexGridQuestionnaireList.AfterSelChange
        If Not _SettingsInitialized Then Exit Sub

        Try
            Dim flexGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

            flexGrid.Styles.Focus.BackColor = flexGrid.Selection.StyleDisplay.BackColor
            flexGrid.Styles.Highlight.BackColor = flexGrid.Selection.StyleDisplay.BackColor
        Catch ex As Exception
            'exception on changing color when call is not in GUI process
            Dim myTry As Boolean = False
        End Try
    End Sub

    Private Sub flexGridQuestionnaireList_SizeChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles flexGridQuestionnaireList.SizeChanged
        Try
            Dim flexGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

            ' Column 1 gets the width left after columns 0 and 2 and a 22-pixel allowance: a
            ' 400-pixel grid with widths 100 and 60 gives 218.
            Dim width As Integer = flexGrid.Width - flexGrid.Cols(0).Width - flexGrid.Cols(2).Width - 22
            flexGrid.Cols(1).Width = width

            log(Me).Debug("---- set size of flexGridQuestList to: " & width.ToString)

        Catch ex As Exception
            Dim myTry As Boolean = False
        End Try
    End Sub

    Private Sub linkLabelEditOutside_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles linkLabelEditOutside.LinkClicked
        If Not IsNothing(_MainWindowRef) Then
            _MainWindowRef.ribbonApplicationMenu.DroppedDown = False

            ' Shown modally with the main window as owner and disposed afterwards, since a form
            ' closed after ShowDialog is not disposed automatically.
            Dim frmQuestPaths As New QuestPathsForm

            frmQuestPaths.Owner = _MainWindowRef
            frmQuestPaths.ShowDialog()
            frmQuestPaths.Dispose()
        End If
    End Sub

    Private Sub linkLabelResetToDefault_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles linkLabelResetToDefault.LinkClicked
        If Not IsNothing(_MainWindowRef) Then
            _MainWindowRef.ribbonApplicationMenu.DroppedDown = False

            Dim dlgResult As Windows.Forms.DialogResult = MessageBoxes.showQuestionMessageBox(My.Resources.msgResetQuestionnaireText, My.Resources.msgResetQuestionnaireHeader)
            ' Only OK or Yes copies the default questionnaire; any other answer leaves the files
            ' unchanged.
            If dlgResult = Windows.Forms.DialogResult.OK OrElse dlgResult = Windows.Forms.DialogResult.Yes Then
                FileHandling.copyDefaultQuestionnaire()
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
