' Lets the user maintain a list of questionnaire folders in a C1FlexGrid whose columns hold a row
' number, a name, a folder path, a default flag, and the FullPath and IsRelativeLink values.
' Entries are loaded from AssessmentTool.UserSettings.QuestionnairePaths when the form is built.
' They are changed through inline edits, a folder dialog opened from an arrow image in the path
' column, and the delete and sort links. Nothing is written back to the settings until OK is
' clicked. Row 0 is the fixed header and the last row is a blank entry row, so the loops over
' entries run from 1 to Rows.Count - 2. The per-row default checks and the standard-questionnaire
' checkbox are kept mutually exclusive by the edit and checkbox handlers.
Imports C1.Win.C1FlexGrid
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.MainWindowModule

Public Class QuestPathsForm

	''' <summary>
	''' Set by updateMenuImage to the row whose path cell last showed the arrow image; -1 until the
	''' pointer first reaches such a cell.
	''' </summary>
	Private _LastMouseMovedRow As Integer = -1
	Private _MenuImage As Image = Nothing
	''' <summary>
	''' Blank bitmap with the menu image's size, put into path cells without the arrow so the cell
	''' image slot keeps one size whether the arrow shows or not.
	''' </summary>
	Private _MenuEmptyImage As Image = Nothing

	Public Sub New()

		' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
		InitializeComponent()

		'Hintergrundfarbe setzen
		setColors()

		_MenuImage = ImageNameConstants.getImage("moveDown.gif")
		If Not IsNothing(_MenuImage) Then
			' The blank image is only created when the arrow image loaded; otherwise both stay
			' Nothing.
			_MenuEmptyImage = New Bitmap(_MenuImage.Width, _MenuImage.Height)
		End If

		'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
		initSettings()
	End Sub

	''' <summary>
	''' Binds the form and link colours and the fonts to ColorManager.Instance, so they take their
	''' values from that shared object rather than from the designer.
	''' </summary>
	Private Sub setColors()
		DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "ControlBackColor"))
		linkLabelDelEntry.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance, "SettingLinkColor"))
		linkLabelDelInvalidPaths.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance, "SettingLinkColor"))
		linkLabelSortEntriesByName.DataBindings.Add(New Binding("LinkColor", ColorManager.Instance, "SettingLinkColor"))
		flexGridQuestionnaireList.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "Font"))
		DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "Font"))
		' Builds a bold variant of the tool font for the label; if that fails, the label keeps its
		' designer font.
		Try
			lblStdQuest.Font = New Font(ColorManager.Instance.FontTool.FontName, ColorManager.Instance.FontTool.FontSize, FontStyle.Bold)
		Catch exp As Exception
		End Try
	End Sub

	''' <summary>
	''' Prepares the grid, builds the header, loads the saved entries and sizes the path column; it
	''' must run after InitializeComponent because it touches designer controls.
	''' </summary>
	Public Sub initSettings()
		Dim flex As C1FlexGrid
		flex = flexGridQuestionnaireList
		flex.Styles.EmptyArea.BackColor = Drawing.Color.Transparent
		initFlexGridPart(flex)

		'init header
		Dim textHeader As String
		' The leading empty cell is the header of the row-number column; the pipes split the
		' string into columns when AddItem parses it.
		textHeader = "" & "|"c
		textHeader += My.Resources.questPathHeaderName & "|"c
		textHeader += My.Resources.questPathHeaderPath & "|"c
		Dim headerName As String = My.Resources.questPathHeaderDefault
		textHeader += headerName & "|"c
		textHeader += "FullPath|IsRelativeLink"

		flex.AddItem(textHeader, 0)
		' Makes the header row fixed, so it is not scrolled or edited with the entries.
		flex.Rows.Fixed = 1

		Dim color As Color
		color = System.Drawing.SystemColors.GradientInactiveCaption
		Dim colorName As String
		colorName = color.Name
		' The header style is named after the colour plus the row number, e.g.
		' "GradientInactiveCaption0", and is rendered bold.
		formatRow(flex, 0, True, color, colorName)
		flex.Cols(3).Caption = headerName

		loadQuestionnairePathList()
		' The standard-questionnaire label and checkbox are only shown when not running as the
		' master tool.
		If Not QuestToolConstants.IsMasterTool Then
			lblStdQuest.Visible = True
			chkStdQuestionnaire.Visible = True
		Else
			lblStdQuest.Visible = False
			chkStdQuestionnaire.Visible = False
		End If
		' Calls the resize handler directly so the path column fills the free width before the
		' first real resize.
		flexGridQuestionnaireList_SizeChanged(flexGridQuestionnaireList, New System.EventArgs())
	End Sub

	''' <summary>
	''' Sets keyboard, style and clipboard behaviour, then empties the grid so initSettings can add
	''' the header as row 0.
	''' </summary>
	Private Sub initFlexGridPart(ByRef flex As C1FlexGrid)
		flex.KeyActionTab = KeyActionEnum.MoveAcrossOut
		flex.KeyActionEnter = KeyActionEnum.MoveDown

		flex.AllowResizing = AllowResizingEnum.None 'Resize fixed to false 
		flex.Styles.Normal.Border.Style = BorderStyleEnum.Flat
		flex.Styles.Normal.TextAlign = TextAlignEnum.LeftTop 'Textausrichtung
		flex.Styles.Normal.WordWrap = True

		' The first separator, '|', is what splits the AddItem strings into cells, so a name or
		' path containing '|' would spread into the next column.
		flex.ClipSeparators = "|;"
		flex.Styles.Normal.BackColor = ColorManager.Instance.DocListEvenRowBackColor
		flex.Styles.Alternate.BackColor = ColorManager.Instance.DocListOddRowBackColor
		' Transparent focus and highlight colours keep the row shading visible on the selected
		' cell.
		flex.Styles.Focus.BackColor = Drawing.Color.Transparent
		flex.Styles.Highlight.BackColor = Drawing.Color.Transparent

		Dim n As Integer = flex.Rows.Count
		' Removes rows from the bottom up so the remaining indices stay valid during the loop.
		For i As Integer = n - 1 To 0 Step -1
			flex.RemoveItem(i)
		Next
		' Guarantees a row 0 exists for the RemoveItem(0) that follows.
		If flex.Rows.Count = 0 Then
			flex.AddItem("") 'Neue Leere Zeile
		End If
		flex.RemoveItem(0)
	End Sub

	''' <summary>
	''' Gives one row its own style, named stylesName plus the row number. The style is cloned from
	''' the row's current style, or from Normal, the first time, and then reused. Each call sets the
	''' back colour and a bold or regular copy of the Normal font; if assigning the style fails,
	''' this is only logged.
	''' </summary>
	Private Sub formatRow(ByRef flex As C1FlexGrid, ByVal rowNum As Integer, ByVal bold As Boolean, ByVal backColor As Color, ByVal stylesName As String)
		stylesName &= rowNum.ToString
		If IsNothing(flex.Styles(stylesName)) Then
			If Not IsNothing(flex.Rows(rowNum).Style) Then
				flex.Styles.Add(stylesName, flex.Styles(flex.Rows(rowNum).Style.Name))
			Else
				flex.Styles.Add(stylesName, flex.Styles("Normal"))
			End If
		End If
		flex.Styles(stylesName).BackColor = backColor
		If bold Then
			flex.Styles(stylesName).Font = New Font(flex.Styles("Normal").Font, flex.Styles("Normal").Font.Style Or FontStyle.Bold)
		Else
			flex.Styles(stylesName).Font = New Font(flex.Styles("Normal").Font, flex.Styles("Normal").Font.Style)
		End If
		Try
			flex.Rows(rowNum).Style = flex.Styles(stylesName)
		Catch exp As Exception
			Logger.log(Me).Debug("Could not set Style in formatRow (flex: " & flex.Name & ")")
		End Try
	End Sub

	''' <summary>
	''' After any edit the row height is refitted and the numbering and FullPath column are
	''' refreshed through updateQuestionnairePathList.
	''' </summary>
	Private Sub flexGridQuestionnaireList_AfterEdit(sender As Object, e As RowColEventArgs) Handles flexGridQuestionnaireList.AfterEdit
		Dim flex As C1FlexGrid = CType(sender, C1FlexGrid)

		'Update Row 
		flex.AutoSizeRow(flex.Row)

		' Column 3 holds the default flag; checking it clears every other row's flag and the
		' standard checkbox, and unchecking it turns the standard checkbox on.
		If flex.Col = 3 Then
			Dim existChecked As Boolean = False
			If Not IsNothing(flex.Item(flex.Row, flex.Col)) Then
				' Cells loaded as "0" or "1" still convert, since VB's Boolean conversion accepts
				' numeric strings.
				Dim isChecked As Boolean = CType(flex.Item(flex.Row, flex.Col), Boolean)
				If isChecked Then
					'set other checks to false
					Dim i As Integer
					' Only rows whose flag cell is non-empty are reset; the blank last row is
					' skipped.
					For i = 1 To flex.Rows.Count - 2 'to skip the existing or deleted rows
						If Not IsNothing(flex.Item(i, 3)) Then 'Check if Col "isDefault" witch col.Index = 3 is set to True and if Row >= 1
							If Not i = flex.Row Then
								flex(i, 3) = False
							End If
						End If
					Next
					chkStdQuestionnaire.Checked = False
				Else
					chkStdQuestionnaire.Checked = True
				End If
			End If

		End If
		Me.updateQuestionnairePathList()
		Logger.log(Me).Debug("after edit")
	End Sub

	''' <summary>
	''' Before editing the path cell by double click, its text is replaced with the value from the
	''' fullPath column.
	''' </summary>
	Private Sub flexGridQuestionnaireList_BeforeDoubleClick(sender As Object, e As BeforeMouseDownEventArgs) Handles flexGridQuestionnaireList.BeforeDoubleClick
		Dim flex As C1FlexGrid = CType(sender, C1FlexGrid)
		If flex.MouseCol = 2 Then 'modify only last element cause it holds the full path (with Name before)
			Dim fullPath As String = ""
			If Not IsNothing(flex.Item(flex.MouseRow, "fullPath")) Then
				fullPath = flex.Item(flex.MouseRow, "fullPath").ToString
			End If
			flex(flex.MouseRow, flex.MouseCol) = fullPath
		End If
	End Sub

	''' <summary>
	''' Sizes the path column to the space left after columns 0, 1 and 3 and a 22-pixel margin, e.g.
	''' width 600 with columns of 40, 150 and 60 gives 328; errors, such as columns not yet
	''' existing, are ignored.
	''' </summary>
	Private Sub flexGridQuestionnaireList_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles flexGridQuestionnaireList.SizeChanged
		Try
			Dim flex As C1FlexGrid = CType(sender, C1FlexGrid)
			Dim sizeColPath As Integer
			sizeColPath = flex.Width - flex.Cols(0).Width - flex.Cols(1).Width - flex.Cols(3).Width - 22
			flex.Cols(2).Width = sizeColPath
			Logger.log(Me).Debug("---- set size of flexGridQuestList to: " & sizeColPath.ToString)
		Catch exp As Exception
		End Try
	End Sub

	''' <summary>
	''' A single click on the arrow image in the path column opens the folder dialog; double clicks
	''' are left to the double-click and edit handling.
	''' </summary>
	Private Sub flexGridQuestionnaireList_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles flexGridQuestionnaireList.MouseDown
		Dim flex As C1FlexGrid = CType(sender, C1FlexGrid)
		If e.Clicks.Equals(2) Then
			Return
		End If
		Dim mcol As Integer = flex.MouseCol
		Dim mrow As Integer = flex.MouseRow

		' Clicks on the header row or outside any column do nothing.
		If mrow < 1 Or mcol < 0 Then Exit Sub

		' Tests the grid's current column, not MouseCol, together with the image hit test.
		If flex.Col = 2 AndAlso checkMouseOverMenuImage(flex, e) Then
			addPath(flex, e)
		End If
	End Sub

	''' <summary>
	''' Replaces every arrow in the path column with the blank image when the pointer leaves the
	''' grid.
	''' </summary>
	Private Sub flexGridQuestionnaireList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexGridQuestionnaireList.MouseLeave
		Dim flex As C1FlexGrid = CType(sender, C1FlexGrid)
		Dim r As Integer
		For r = 0 To flex.Rows.Count - 1
			flex.SetCellImage(r, 2, _MenuEmptyImage)
		Next
	End Sub

	Private Sub flexGridQuestionnaireList_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles flexGridQuestionnaireList.MouseMove
		Dim flex As C1FlexGrid = CType(sender, C1FlexGrid)
		' The header row never gets the arrow.
		If Not flex.MouseRow = 0 Then
			updateMenuImage(flex, 2)
		End If
	End Sub

	''' <summary>
	''' Asks for a folder and stores it in the current row. If that row is the blank last row, a new
	''' blank row is added so one stays at the end. An empty name is filled from the folder name.
	''' </summary>
	Private Sub addPath(ByVal sender As Object, ByVal e As System.EventArgs)

		Dim flex As C1FlexGrid = CType(sender, C1FlexGrid)
		updateMenuImage(flex, 2)

		Dim formToShow As FolderBrowserDialog = New FolderBrowserDialog()
		Dim absPath As String = ""
		' Picks the folder the dialog starts in. The order is the current cell's path if it
		' exists, then the common document path for the non-master tool. For the master tool it is
		' the CommonDocuments subfolder, which a non-empty registry value can override and which
		' is only used if it exists. Any failure is logged and the dialog opens without a preset.
		Try
			' Navigate to a specific Environment.SpecialFolder. 
			absPath = flex.Item(flex.Row, 2) 'try to recover path
			If Not String.IsNullOrEmpty(absPath) Then
				If Not System.IO.Directory.Exists(absPath) Then
					absPath = ""
				End If
			End If
			If String.IsNullOrEmpty(absPath) Then
				If Not QuestToolConstants.IsMasterTool Then
					absPath = PathConstants.Instance.getMyCommonDocPath
				Else
					'For MasterTool: set absPath to Commondocuments if existing
					Dim cfileMT As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments)
					If Not cfileMT.EndsWith("\") Then
						cfileMT &= "\"
					End If
					cfileMT &= "TORRELIO\ConcatenatedQuestionnaires"
					'look for new value in registry
					Try
						Dim registry As String = "Software\TORRELIO\SPiCE Concatenator\version03"
						Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(registry, False)
						If Not IsNothing(key) Then
							Dim temppath As String = CStr(key.GetValue("QuestionnairesPath"))
							If Not String.IsNullOrEmpty(temppath) Then
								'override path value
								cfileMT = temppath
							End If
							key.Close()
						End If
					Catch exTemppath As Exception
						Logger.log(Me).Debug("Could not find key in registry")
					End Try
					If System.IO.Directory.Exists(cfileMT) Then
						absPath = cfileMT
					End If
				End If
			End If
			If System.IO.Directory.Exists(absPath) Then
				formToShow.SelectedPath = absPath
			End If
		Catch exp As Exception
			Logger.log(Me).Debug("Could not get temppath")
		End Try

		Dim newPath As String = ""
		' Cancel and Abort leave the grid unchanged.
		Select Case formToShow.ShowDialog()
			Case Windows.Forms.DialogResult.OK
				newPath = formToShow.SelectedPath
			Case Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.Abort
				Exit Sub
		End Select
		Dim row As Integer = flex.Row
		If flex.Rows.Count = row + 1 Then
			flex.AddItem("")
		End If
		If Not IsNothing(newPath) Then
			flex(row, 2) = newPath

			'Check if Hmskürzel exists in TORRELIO Zeile+1
			Dim tempName As String = System.IO.Path.GetFileName(newPath)
			' Only an empty name is generated; a name the user typed is kept.
			If IsNothing(flex(row, 1)) OrElse String.IsNullOrEmpty(flex(row, 1).ToString) Then
				'Check if "torrelioString testpath2 exists max_x"
				Dim existingName As New List(Of String)
				' Builds a unique name from the folder name. It looks, case-insensitively, for
				' names that start with it and reads a numeric suffix. With "Quest" and "Quest3"
				' present the result is "Quest4"; with only "Quest" it is "Quest2"; with no match
				' it stays "Quest".
				Dim max_x As Integer = 1
				'Kein altes Kürzel gefunden
				For index As Integer = 1 To flex.Rows.Count - 2
					If Not IsNothing(flex(index, 1)) Then
						Dim name As String = CStr(flex(index, 1))
						' Any name with the prefix counts as existing, even if its remainder is
						' not a number, e.g. "Questionnaire" for the base "Quest".
						If name.ToLower.StartsWith(tempName.ToLower) Then
							Dim sub_x As String = name.ToLower.Substring(tempName.Length)
							Dim x As Integer
							If Integer.TryParse(sub_x, x) Then
								If x > max_x Then
									max_x = x
								End If
							End If
							existingName.Add(name.ToLower)
						End If
					End If
				Next index
				If existingName.Count > 0 Then
					tempName &= (max_x + 1).ToString
				End If
				flex(row, 1) = tempName
			End If
		End If
		updateQuestionnairePathList()
	End Sub

	''' <summary>
	''' Puts the arrow image into the cell under the pointer in the given column and the blank image
	''' into the same column of all other rows. The grid is only repainted for the row under the
	''' pointer.
	''' </summary>
	Private Sub updateMenuImage(ByRef flex As C1FlexGrid, ByVal menuColIndex As Integer)
		Dim r As Integer
		For r = 0 To flex.Rows.Count - 1
			If flex.MouseRow = r And flex.MouseCol = menuColIndex Then
				'Switch between two elements        
				_LastMouseMovedRow = r
				' The image is only set again when the cell does not already hold it.
				If IsNothing(flex.GetCellImage(r, menuColIndex)) OrElse Not flex.GetCellImage(r, menuColIndex).Equals(_MenuImage) Then
					flex.SetCellImage(r, menuColIndex, _MenuImage)
				End If
				flex.Refresh()
			Else
				flex.SetCellImage(r, menuColIndex, _MenuEmptyImage)
			End If
		Next
	End Sub

	''' <summary>
	''' Tells whether the pointer is over the arrow image, which sits right-aligned and vertically
	''' centred in the cell. For a cell at Left 100, Width 200, Top 40, Height 30 and a 16x16 image,
	''' the hit area starts at x 284, y 47. It relies on _MenuImage being loaded, as it reads its
	''' size.
	''' </summary>
	Private Function checkMouseOverMenuImage(ByRef flex As C1FlexGrid, ByRef e As MouseEventArgs) As Boolean
		Dim startX As Integer
		Dim rect As Rectangle = flex.GetCellRect(flex.MouseRow, flex.MouseCol, True)
		Dim rectMouse As Rectangle = New Rectangle(e.Location, New Size(1, 1))
		startX = rect.Left + rect.Width - _MenuImage.Width
		Dim startY As Integer
		' CInt rounds halves to even, so a height of 25 gives 12, not 13.
		startY = rect.Top + CInt(rect.Height / 2) - CInt(_MenuImage.Height / 2)

		rect = New Rectangle(startX, startY, _MenuImage.Width, _MenuImage.Height)
		If (rect.IntersectsWith(rectMouse)) Then
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' A path is valid only if the directory exists and the questionnaire set built from it reports
	''' all its files present; a Nothing or empty path is invalid.
	''' </summary>
	Private Function isValidQuestPath(ByVal path As String) As Boolean
		Dim valid As Boolean = False

		If System.IO.Directory.Exists(path) Then
			Dim set1 As New QuestionnaireSetImpl(path, False)
			valid = set1.allFilesExists
		End If

		Return valid

	End Function

	''' <summary>
	''' Removes the current row only if it is an entry, not the header or the blank last row. The
	''' selection then moves to the same index, or to the row above when the removed row was the
	''' last entry. With rows 1 to 3 as entries, deleting row 3 selects row 2.
	''' </summary>
	Private Sub linkLabelDelEntry_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles linkLabelDelEntry.LinkClicked
		Dim flex As C1FlexGrid = flexGridQuestionnaireList
		Dim oldRow As Integer = -1
		If flex.Row > 0 And flex.Row < flex.Rows.Count - 1 Then
			oldRow = flex.Row
			flex.RemoveItem(flex.Row)
		End If
		If oldRow > 0 And oldRow < flex.Rows.Count Then
			If oldRow = flex.Rows.Count - 1 Then
				oldRow -= 1
			End If
			If oldRow > 0 Then
				Try
					flex.Row = oldRow
					flex.ShowCell(flex.Row, flex.Col)
					flex.Focus()
				Catch exp As Exception
				End Try
			End If
		End If
		updateQuestionnairePathList()
	End Sub

	''' <summary>
	''' Collects the invalid rows first and then removes them. Each index is shifted by the number
	''' already removed, so entries in rows 2 and 5 are removed as rows 2 and 4.
	''' </summary>
	Private Sub linkLabelDelInvalidPaths_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles linkLabelDelInvalidPaths.LinkClicked
		Dim flex As C1FlexGrid = flexGridQuestionnaireList
		Dim listInvalidPaths As New List(Of Integer)
		For i As Integer = 1 To flex.Rows.Count - 2 'skip the last row
			Dim path As String = CStr(flex(i, 2))
			' A row whose check throws is kept; an empty path counts as invalid and is removed.
			Try
				If Not isValidQuestPath(path) Then
					listInvalidPaths.Add(i)
				End If
			Catch exp As Exception
			End Try
		Next
		Try
			Dim index As Integer = 0
			For Each rowItem As Integer In listInvalidPaths
				rowItem += index
				flex.Rows.Remove(rowItem)
				'adapt index
				index -= 1
			Next
		Catch exp As Exception
		End Try

		updateQuestionnairePathList()
	End Sub

	''' <summary>
	''' Sorts by the name column, then renumbers the rows.
	''' </summary>
	Private Sub linkLabelSortEntriesByName_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles linkLabelSortEntriesByName.LinkClicked
		flexGridQuestionnaireList.Sort(SortFlags.Ascending, 1)
		updateQuestionnairePathList()
	End Sub

	'Update the index and save questPathList
	Private Sub updateQuestionnairePathList()
		' Renumbers column 0 from 1 and copies each path into fullPath, so both stay in step after
		' edits, deletes and sorts.
		Dim flex As C1FlexGrid = flexGridQuestionnaireList
		Dim row As Integer
		For row = 1 To flex.Rows.Count - 2 'skip the last row
			flex(row, 0) = row
			If Not IsNothing(flex(row, 2)) Then
				Dim path As String = flex(row, 2).ToString
				flex(row, "fullPath") = path
			End If
		Next
		flex.AutoSizeRows()
	End Sub

	''' <summary>
	''' Inserts each saved entry just above the last row, writing the default flag as "0"/"1", the
	''' path into fullPath as well, and False for IsRelativeLink.
	''' </summary>
	Private Sub loadQuestionnairePathList()
		Dim flex As C1FlexGrid = flexGridQuestionnaireList
		Dim setIsDefault As Boolean = False
		For Each item As QuestPathItem In AssessmentTool.UserSettings.QuestionnairePaths
			Dim content As String = ""
			Dim isDefault As String = "0"
			If item.IsDefault Then
				isDefault = "1"
				setIsDefault = True
			End If
			content = CStr(flex.Rows.Count - 1) & "|"c & item.Name & "|"c & item.Path & "|"c & isDefault & "|"c & item.Path & "|False|"
			flex.AddItem(content, flex.Rows.Count - 1)
		Next
		flex.AutoSizeRows()
		' With no saved default, the standard-questionnaire checkbox is checked instead.
		If setIsDefault = False Then
			chkStdQuestionnaire.Checked = Not setIsDefault
		End If

	End Sub

	''' <summary>
	''' Only OK copies the grid back to the settings; Cancel discards all edits made in the grid.
	''' </summary>
	Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
		DialogResult = DialogResult.OK
		updateQuestPaths()
	End Sub

	Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
		DialogResult = DialogResult.Cancel
	End Sub

	''' <summary>
	''' Rebuilds the saved list from the entry rows, with empty name and path strings for empty
	''' cells and False for an empty flag, then calls the save and default-path methods.
	''' </summary>
	Private Sub updateQuestPaths()
		Dim flex As C1FlexGrid = flexGridQuestionnaireList
		AssessmentTool.UserSettings.QuestionnairePaths.Clear()
		Dim row As Integer
		For row = 1 To flex.Rows.Count - 2 'skip the last row
			Dim qpath As New QuestPathItem
			Dim name As String = ""
			Dim path As String = ""
			Dim isDefault As Boolean = False
			If Not IsNothing(flex(row, 1)) Then
				name = flex(row, 1).ToString
			End If
			If Not IsNothing(flex(row, 2)) Then
				path = flex(row, 2).ToString
			End If
			If Not IsNothing(flex(row, 3)) Then
				Dim chkVal As Object = CType(flex(row, 3), Object)
				isDefault = CType(chkVal, Boolean)
			End If
			qpath.Name = name
			qpath.Path = path
			qpath.IsDefault = isDefault
			AssessmentTool.UserSettings.QuestionnairePaths.Add(qpath)
		Next

		saveQuestionnairePathList()
		updateDefaultQuestPath()
	End Sub

	''' <summary>
	''' Checking the standard-questionnaire box clears the default flag of every entry; unchecking
	''' it changes nothing in the grid.
	''' </summary>
	Private Sub chkStdQuestionnaire_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStdQuestionnaire.CheckedChanged
		Dim checkbox As CheckBox = CType(sender, CheckBox)
		Dim flex As C1FlexGrid = flexGridQuestionnaireList

		'Wenn Checked werden alle isDefault checkboxen auf False gesetzt.
		If checkbox.Checked Then
			Dim i As Integer
			For i = 1 To flex.Rows.Count - 2 'to skip the existing or deleted rows
				If Not IsNothing(flex(i, 3)) Then 'Check if Col "is selected"
					flex(i, 3) = False
				End If
			Next
		End If
	End Sub

End Class
