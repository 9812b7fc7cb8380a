' Hosts the fill-in view shown when a process is selected in the tree, and wires its controls to
' shared helpers (FillInGui, FlexGridGui, MainWindowGui, PicBoxDrawing) that do the actual layout,
' drawing and scoring. The outer split container's right panel follows the width of the main
' window's command dock, and a user drag of the splitter is written back to that dock and to the
' user settings. The two info-notes panes scroll by moving a tall picture box up inside its
' parent, with Top equal to minus the scroll value, and each change is mirrored onto the second
' window's two screens. Further handlers drive an emulated drag for the fill-in split screen,
' process navigation, the three scoring grids and the expand arrow.
Imports Torrelio.QuestTool.MainWindowDependent
Imports Torrelio.QuestTool.FlexGridDependent
Imports Torrelio.QuestTool.PicBoxes
Imports System.Drawing
Imports Torrelio.QuestTool.SupportingControls
Imports C1.Win.C1FlexGrid
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.CommentsProcessDimension
Imports Torrelio.QuestTool.Logging

Namespace Contents
''' <summary>
'''DIESER CONTENT IST AKTIV, WENN IM BAUM EIN PROZESS ANGEWÄHLT IST
''' </summary>
''' <remarks></remarks>
Public Class FillinContent
	''' <summary>
	''' True only while the mouse is over splitContainerFillin (MouseEnter/MouseLeave, not keyboard
	''' focus). splitterMoved ignores moves while this is False, so splitter changes made in code,
	''' such as those in updateToolBox, do not overwrite the stored dock width.
	''' </summary>
	Private _SplitterFocus As Boolean = False

	''' <summary>
	''' InitializeComponent must run first because every later statement touches designer-created
	''' controls.
	''' </summary>
	Public Sub New()
		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

		Me.splitContainerFillin.BackgroundImage = Constants.ImageNameConstants.getImage("splitBackground.png")
		Me.splitContainerFillin.BackgroundImageLayout = ImageLayout.Tile

		' These three handlers are attached by hand; together they let splitterMoved tell a mouse
		' drag apart from a move made in code.
		AddHandler splitContainerFillin.MouseEnter, AddressOf splitterGotFocus
		AddHandler splitContainerFillin.MouseLeave, AddressOf splitterLostFocus
		AddHandler splitContainerFillin.SplitterMoved, AddressOf splitterMoved


		Me.SplitContainerForFillIn.BackgroundImage = Constants.ImageNameConstants.getImage("splitBackground.png")
		Me.SplitContainerForFillIn.BackgroundImageLayout = ImageLayout.Tile

		' Sizes the outer split container to the current dock state once at construction; the
		' method is public so the layout can be refreshed later.
		updateToolBox()
		' Binding the Font property to the shared FontTool object makes the three check boxes
		' follow font changes made there.
		Me.CheckBoxNotClear.DataBindings.Add(New Binding("Font", ToolSettings.ColorManager.Instance.FontTool, "Font"))
		Me.CheckBoxNotApplicable.DataBindings.Add(New Binding("Font", ToolSettings.ColorManager.Instance.FontTool, "Font"))
		Me.CheckBoxNotRateable.DataBindings.Add(New Binding("Font", ToolSettings.ColorManager.Instance.FontTool, "Font"))
	End Sub

	Private Sub splitterGotFocus(sender As Object, e As EventArgs)
		log(Me).Debug("###### FILLIN SPLITTER GOT FOCUS ##############")
		_SplitterFocus = True
	End Sub
	Private Sub splitterLostFocus(sender As Object, e As EventArgs)
		log(Me).Debug("###### FILLIN SPLITTER LOST FOCUS ##############")
		_SplitterFocus = False
	End Sub
	''' <summary>
	''' Acts only on a drag while the mouse is over the container and only once FillInGui and an
	''' assessment exist. The fill-in layout is redefined first, then the dock is given Panel2's
	''' width, and that width is saved as text in both UserSettings and the registry key. Example:
	''' Panel2 at 320 px gives a dock width of 320 and the stored value "320".
	''' </summary>
	Private Sub splitterMoved(sender As Object, e As SplitterEventArgs)
		If _SplitterFocus = False Then Exit Sub
		log(Me).Debug("###### FILLIN SPLITTER MOVED ##############")
		If Not IsNothing(FillInGui) AndAlso Not IsNothing(AssessmentTool.Assessment) Then
			FillInGui.redefineFillIn()

			If Not IsNothing(MainWindow.C1CommandDock1) Then
				MainWindow.C1CommandDock1.Width = Me.splitContainerFillin.Panel2.Width

				Dim defaultBoilerPlatWidth As String = MainWindow.C1CommandDock1.Width.ToString
				AssessmentTool.UserSettings.BoilerPlatesDocListWidth = defaultBoilerPlatWidth.ToString
				ChangedUserSetting(RegistryName.KeyBoilerPlatesDocLinkWidth, defaultBoilerPlatWidth.ToString)
			End If
		End If
	End Sub
	''' <summary>
	''' Hides and disables the boilerplate document list and sets Panel2MinSize to 0 so the right
	''' panel may shrink to nothing. It then picks one of three layouts: no dock, a pinned dock, or
	''' an auto-hiding dock. Any exception ends the method silently and leaves whatever was already
	''' set.
	''' </summary>
	Public Sub updateToolBox()
		Try
			ToolBoxDocListBoilerPlates.Visible = False
			ToolBoxDocListBoilerPlates.Enabled = False

			Me.splitContainerFillin.Panel2MinSize = 0

			' Without a dock the right panel is collapsed and locked, and the method returns
			' before the container is made visible.
			If IsNothing(MainWindow.C1CommandDock1) Then
				Me.splitContainerFillin.Panel2Collapsed = True
				Me.splitContainerFillin.IsSplitterFixed = True
				Exit Sub
			Else
				If MainWindow.C1DockingTab1.AutoHiding = False Then
					Me.splitContainerFillin.IsSplitterFixed = False

					' The splitter is placed so that Panel2 matches the dock width, minus 6 px.
					' Example: a 1000 px container and a 300 px dock give 700 - 6 = 694. If that
					' falls at or below Panel1MinSize, the distance becomes Panel1MinSize + 1.
					Dim foundIdealDistance As Integer = Me.splitContainerFillin.Width - MainWindow.C1CommandDock1.Width()
					If foundIdealDistance > Me.splitContainerFillin.Panel1MinSize Then
						Me.splitContainerFillin.SplitterDistance = foundIdealDistance - 6
					Else
						Me.splitContainerFillin.SplitterDistance = Me.splitContainerFillin.Panel1MinSize + 1
					End If
				Else
					' For an auto-hiding dock the splitter is locked and asked for a distance one
					' pixel past the container width, which leaves no room for Panel2. If the
					' setter throws, the Catch below skips the Visible assignment.
					Me.splitContainerFillin.IsSplitterFixed = True
					Me.splitContainerFillin.SplitterDistance = Me.splitContainerFillin.Width + 1
				End If
			End If
			Me.splitContainerFillin.Visible = True
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Scrolling is emulated by shifting the picture box. Example: a new value of 150 sets Top to
	''' -150, so the band from 150 down is visible. The slider highlight then follows the new
	''' position.
	''' </summary>
	Private Sub ScrollbarInfoNotesPane_Scroll(sender As Object, e As ScrollEventArgs) Handles ScrollbarInfoNotesPane.Scroll
		PicInfoNotesPane.Top = 0 - e.NewValue
		MainWindowGui.hiliteCurrentSlider(e.NewValue, PicInfoNotesPane)
	End Sub

	''' <summary>
	''' ValueChanged fires for any value change, including keyboard and wheel scrolling through the
	''' helpers, so the mirror onto the second window runs for all of them.
	''' </summary>
	Private Sub ScrollBarInfoNotesPane_ValueChanged(sender As Object, e As EventArgs) Handles ScrollbarInfoNotesPane.ValueChanged
		'Einfluss der rechten auf die linke ... weil in rechter nach unten geblättert wird !!!!!!
		test(CType(sender, VScrollBar))

	End Sub

	Private Sub ScrollbarInfoNotesPaneSecond_Scroll(sender As Object, e As ScrollEventArgs) Handles ScrollBarInfoNotesPaneSecond.Scroll
		PicInfoNotesPaneSecond.Top = 0 - e.NewValue
		MainWindowGui.hiliteCurrentSlider(e.NewValue, PicInfoNotesPaneSecond)
	End Sub

	Private Sub ScrollBarInfoNotesPaneSecond_ValueChanged(sender As Object, e As EventArgs) Handles ScrollBarInfoNotesPaneSecond.ValueChanged
		'Einfluss der rechten auf die linke ... weil in rechter nach unten geblättert wird !!!!!!
		test(CType(sender, VScrollBar))
	End Sub
	' hints --> einfluss der rechten auf die linke ... weil in rechter nach unten geblättert wird !!!!!!1
	' hints / --> einfluss der linken auf die rechte ... weil da nach unten geblättert wird !!!!!!1
	Private Sub test(ByRef sourceScrollBar As VScrollBar)
		If Not IsNothing(MainWindow.SecondWindow) Then
			Dim pbScreenOne As System.Windows.Forms.PictureBox = Nothing
			Dim pbScreenTwo As System.Windows.Forms.PictureBox = Nothing
			Dim vsbScreenOne As System.Windows.Forms.VScrollBar = MainWindow.SecondWindow.scrollBarScreenOne
			pbScreenOne = MainWindow.SecondWindow.picBoxScreenOne
			Dim vsbScreenTwo As System.Windows.Forms.VScrollBar = MainWindow.SecondWindow.scrollBarScreenTwo
			pbScreenTwo = MainWindow.SecondWindow.picBoxScreenTwo

			Dim tempScreenOneVsbMaximum As Integer = -1
			If MainWindow.SecondWindow.SplitShown AndAlso Not IsNothing(AssessmentConfiguration.SliderPositions) Then
				Try
					' The boundary is the slider position stored under SliderIdFirstLevel2. If
					' that id is missing, the second entry in enumeration order is used instead.
					' Any exception, such as a failed CInt, leaves the value at -1.
					If Not String.IsNullOrEmpty(AssessmentConfiguration.SliderIdFirstLevel2) AndAlso AssessmentConfiguration.SliderPositions.ContainsKey(AssessmentConfiguration.SliderIdFirstLevel2) Then
						tempScreenOneVsbMaximum = CInt(AssessmentConfiguration.SliderPositions(AssessmentConfiguration.SliderIdFirstLevel2))
					Else
						'OBACHT!!! IN SLIDERPOSITIONS WIRD DAS GLOSSAR NICHT BEACHTET UND IST IMMER AN ERSTER STELLE
						Dim stepCounter = 0
						Dim sliderEnumerator As IDictionaryEnumerator = AssessmentConfiguration.SliderPositions.GetEnumerator
						While sliderEnumerator.MoveNext
							Dim sliderPosition As DictionaryEntry = CType(sliderEnumerator.Current, DictionaryEntry)
							stepCounter = stepCounter + 1
							If stepCounter = 2 Then
								tempScreenOneVsbMaximum = CInt(sliderPosition.Value)
								Exit While
							End If
						End While

					End If
				Catch ex As Exception
				End Try
			End If

			Dim targetScrollBar As VScrollBar = Nothing
			Dim targetPictureBox As PictureBox = Nothing
			Dim targetValue As Integer = 0

			' No boundary: the source value is scaled by the ratio of the maximums. Example:
			' target Maximum 1000, source Maximum 2000, value 500 gives 0.5 x 500 = 250. A source
			' Maximum of 0 makes the Decimal division throw DivideByZeroException, which this
			' method does not catch.
			If tempScreenOneVsbMaximum < 0 Then
				targetScrollBar = vsbScreenOne
				targetPictureBox = pbScreenOne
				Dim relationsScrollBarToSubBar As Decimal = CDec(targetScrollBar.Maximum) / CDec(sourceScrollBar.Maximum)
				targetValue = Convert.ToInt32(relationsScrollBarToSubBar * sourceScrollBar.Value)
			ElseIf sourceScrollBar.Value + 21 <= tempScreenOneVsbMaximum Then
				targetScrollBar = vsbScreenOne
				targetPictureBox = pbScreenOne
				Dim relationsScrollBarToSubBar As Decimal = CDec(tempScreenOneVsbMaximum) / CDec(sourceScrollBar.Maximum)
				targetValue = Convert.ToInt32(relationsScrollBarToSubBar * sourceScrollBar.Value)

				vsbScreenTwo.Value = 0
				pbScreenTwo.Top = 0
			Else
				targetScrollBar = vsbScreenTwo
				targetPictureBox = pbScreenTwo
				Dim relationsScrollBarToSubBar As Decimal = CDec(targetScrollBar.Maximum) / CDec(sourceScrollBar.Maximum - tempScreenOneVsbMaximum)
				targetValue = Convert.ToInt32(relationsScrollBarToSubBar * (sourceScrollBar.Value - tempScreenOneVsbMaximum))

				vsbScreenOne.Value = 0
				pbScreenOne.Top = 0
			End If

			' The result is moved 20 units up and clamped to 0..Maximum before it is applied. The
			' examples above thus end at 230, 220 and 80. The picture box then takes the same Top
			' = -value offset as the local panes.
			targetValue = targetValue - 20
			If targetValue < 0 Then
				targetScrollBar.Value = 0
			ElseIf targetValue < targetScrollBar.Maximum Then
				targetScrollBar.Value = targetValue
			Else
				targetScrollBar.Value = targetScrollBar.Maximum
			End If

			targetPictureBox.Top = 0 - targetScrollBar.Value
		End If
	End Sub

	''' <summary>
	''' A click focuses the pane so that the GotFocus handler below marks it as the active pane.
	''' </summary>
	Private Sub PricInfoNotesPane_Click(sender As Object, e As EventArgs) Handles PicInfoNotesPane.Click
		PicInfoNotesPane.Focus()
	End Sub

	''' <summary>
	''' Records this pane and its scroll bar as active in FillInGui; picBoxExpandFillIn_Click later
	''' refocuses whichever pane was recorded. A failing highlight is logged and otherwise ignored.
	''' </summary>
	Private Sub PicInfoNotesPane_GotFocus(sender As Object, e As EventArgs) Handles PicInfoNotesPane.GotFocus
		FillInGui.ActivePicInfoNotesPane = PicInfoNotesPane
		FillInGui.ActiveScrollBarPicInfoNotesPane = ScrollbarInfoNotesPane
		Try
			If FillInGui.HighliteCurrentSlider Then MainWindowGui.hiliteCurrentSlider(ScrollbarInfoNotesPane.Value, PicInfoNotesPane)
		Catch ex As Exception
			log(Me).Debug("Highlite current slider does not work")
		End Try
	End Sub

	''' <summary>
	''' Only logs, telling apart focus that moved into a child of the pane from focus that left it
	''' entirely.
	''' </summary>
	Private Sub PicInfoNotesPane_LostFocus(sender As Object, e As EventArgs) Handles PicInfoNotesPane.LostFocus

		log(Me).Debug("lost focus on pic info notes pane ..........................................")
		If checkForFocusRecursive(PicInfoNotesPane) Then
			log(Me).Debug("any ctrl in picinfonotespane has the focus ....")
		Else
			log(Me).Debug("LOST FOCUS ------------------------------------------------------------------")
		End If
	End Sub

	''' <summary>
	''' Depth-first search that returns True as soon as the control itself or any descendant reports
	''' Focused.
	''' </summary>
	Public Function checkForFocusRecursive(ctrl As Control) As Boolean
		If ctrl.Focused Then Return True

		If ctrl.HasChildren Then
			For Each subctrl As Control In ctrl.Controls
				If checkForFocusRecursive(subctrl) Then Return True
			Next
		End If

		Return False
	End Function

	''' <summary>
	''' Depth-first search for the focused control. A focused child found by recursion is passed
	''' through getFocusedControl once more, which returns it at once because it is focused. Returns
	''' Nothing when nothing in the subtree has focus.
	''' </summary>
	Public Function getFocusedControl(ctrl As Control) As Control
		If ctrl.Focused Then Return ctrl

		If ctrl.HasChildren Then
			For Each subctrl As Control In ctrl.Controls
				Dim subsubctrl As Control = getFocusedControl(subctrl)
				If Not IsNothing(subsubctrl) AndAlso subsubctrl.Focused Then Return getFocusedControl(subsubctrl)
			Next
		End If

		Return Nothing
	End Function

	Private Sub PicInfoNotesPane_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicInfoNotesPane.MouseWheel
		' The pane's visible band runs from the scroll value to the scroll value plus the parent
		' height, because the box is shifted up by that value. The delta is negated, so a positive
		' (upward) wheel turn lowers the scroll value.
		If e.X > PicInfoNotesPane.Left And e.X < PicInfoNotesPane.Left + PicInfoNotesPane.Width And e.Y > ScrollbarInfoNotesPane.Value And e.Y < ScrollbarInfoNotesPane.Value + PicInfoNotesPane.Parent.Height Then
			MainWindowGui.scrollPictureBox(ScrollbarInfoNotesPane, PicInfoNotesPane, -e.Delta)
		End If
	End Sub

	Private Sub PicInfoNotesPane_Paint(sender As Object, e As PaintEventArgs) Handles PicInfoNotesPane.Paint
		PicBoxDrawing.drawInfoNotesPane(e)
	End Sub

	Private Sub PicInfoNotesPane_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles PicInfoNotesPane.PreviewKeyDown
		' Only arrow and page keys are routed to the shared key scrolling with this pane's scroll
		' bar; other keys pass through unchanged.
		If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp Then MainWindowGui.scrollPicByKeyEvent(sender, e, ScrollbarInfoNotesPane)
	End Sub

	Private Sub PicInfoNotesPaneSecond_Click(sender As Object, e As EventArgs) Handles PicInfoNotesPaneSecond.Click
		PicInfoNotesPaneSecond.Focus()
	End Sub

	''' <summary>
	''' Same as the first pane's GotFocus handler: the second pane and its own scroll bar become the
	''' active pair in FillInGui.
	''' </summary>
	Private Sub PicInfoNotesPaneSecond_GotFocus(sender As Object, e As EventArgs) Handles PicInfoNotesPaneSecond.GotFocus
		FillInGui.ActivePicInfoNotesPane = PicInfoNotesPaneSecond
		FillInGui.ActiveScrollBarPicInfoNotesPane = ScrollBarInfoNotesPaneSecond
		Try
			If FillInGui.HighliteCurrentSlider Then MainWindowGui.hiliteCurrentSlider(ScrollBarInfoNotesPaneSecond.Value, PicInfoNotesPaneSecond)
		Catch ex As Exception
			log(Me).Debug("Highlite current slider (for second) does not work")
		End Try
	End Sub

	''' <summary>
	''' Performs the scrolling of the PicInfoNotesPane2 by Mausewheel.
	''' </summary>
	Private Sub PicInfoNotesPaneSecond_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicInfoNotesPaneSecond.MouseWheel
		Dim pb As PictureBox = CType(sender, PictureBox)
		Dim vsb As VScrollBar = Me.ScrollBarInfoNotesPaneSecond
		' pb.Right equals Left + Width, so this is the same bounds test as the first pane's
		' handler, applied to the sender.
		If e.X > pb.Left And e.X < pb.Right And e.Y > vsb.Value And e.Y < vsb.Value + pb.Parent.Height Then
			MainWindowGui.scrollPictureBox(vsb, pb, -e.Delta)
		End If
	End Sub

	Private Sub picInfoNotesPaneSecond_Paint(sender As Object, e As PaintEventArgs) Handles PicInfoNotesPaneSecond.Paint
		PicBoxDrawing.drawInfoNotesPane(e)
	End Sub

	Private Sub PicInfoNotesPaneSecond_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles PicInfoNotesPaneSecond.PreviewKeyDown
		If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp Then MainWindowGui.scrollPicByKeyEvent(sender, e, ScrollBarInfoNotesPaneSecond)
	End Sub

	Private Sub PicProcessPurpose_Click(sender As Object, e As EventArgs) Handles PicProcessPurpose.Click
		Dim pic As PictureBox = CType(sender, PictureBox)
		pic.Focus()
	End Sub

	Private Sub PicProcessName_Paint(sender As Object, e As PaintEventArgs) Handles PicProcessName.Paint
		PicBoxDrawing.drawProcessNameField(e)
	End Sub
	Private Sub PicProcessPurpose_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicProcessPurpose.MouseWheel
		' The visible band height comes from PicPurposeField rather than from the scrolled box.
		' Scrolling happens only while the purpose scroll bar is shown, so a purpose text that
		' fits is never moved.
		If e.X > PicProcessPurpose.Left And e.X < PicProcessPurpose.Left + PicProcessPurpose.Width And e.Y > ScrollBarPurposeField.Value And e.Y < ScrollBarPurposeField.Value + PicPurposeField.Height Then

			If ScrollBarPurposeField.Visible Then _
			MainWindowGui.scrollPictureBox(ScrollBarPurposeField, PicProcessPurpose, -e.Delta)
		End If
	End Sub

	Private Sub PicProcessPurpose_Paint(sender As Object, e As PaintEventArgs) Handles PicProcessPurpose.Paint
		PicBoxDrawing.drawPurposeField(e)
	End Sub

	Private Sub ScrollBarPurposeField_Scroll(sender As Object, e As ScrollEventArgs) Handles ScrollBarPurposeField.Scroll
		PicProcessPurpose.Top = 0 - e.NewValue
		'Funktion hiliteCurrentSlider kann nur für eine PicBox benutzt werden
	End Sub

	''' <summary>
	''' The four navigation buttons each delegate to the matching process navigation routine; none
	''' keeps state of its own.
	''' </summary>
	Private Sub BtnFirst_Click(sender As Object, e As EventArgs) Handles BtnFirst.Click
		goToFirstProcess()
	End Sub

	Private Sub BtnBack_Click(sender As Object, e As EventArgs) Handles BtnBack.Click
		goToPreviousProcess()
	End Sub

	Private Sub BtnLast_Click(sender As Object, e As EventArgs) Handles BtnLast.Click
		goToLastProcess()
	End Sub

	Private Sub BtnForeward_Click(sender As Object, e As EventArgs) Handles BtnForeward.Click
		goToNextProcess()
	End Sub

	''' <summary>
	''' All three check boxes share one routine, which receives the box that changed so it can tell
	''' which flag was toggled.
	''' </summary>
	Private Sub CheckBoxNotClear_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxNotClear.CheckedChanged
		Dim checkBox As CheckBox = CType(sender, CheckBox)
		notRatedClearApplicableChanged(checkBox)
	End Sub

	Private Sub CheckBoxNotApplicable_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxNotApplicable.CheckedChanged
		Dim checkBox As CheckBox = CType(sender, CheckBox)
		notRatedClearApplicableChanged(checkBox)
	End Sub

	Private Sub CheckBoxNotRateable_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxNotRateable.CheckedChanged
		Dim checkBox As CheckBox = CType(sender, CheckBox)
		notRatedClearApplicableChanged(checkBox)
	End Sub

	Private Sub CmbHierarchiesFillin_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbHierarchiesFillin.SelectedIndexChanged
		'Das Muss auch gemacht werden, wenn im Fillin-Tree sorted sortiert wird -- der Tree muss kurz rekursiv expandiert
		'und wieder kollabiert werden, damit richtig dargestellt wird !!!!!!!
		FlexGridGui.resetSortedFillInTree()
		log(Me).Debug("cmb - fillin called")
		Dim cmb As ComboBox = CType(sender, ComboBox)
		If cmb.SelectedIndex <> MainWindow.PrepareContent.CmbHierarchyLevels.SelectedIndex Then
			MainWindow.PrepareContent.CmbHierarchyLevels.SelectedIndex = cmb.SelectedIndex
		End If
	End Sub

	Private Sub FlexGridAllFillin_Click(sender As Object, e As EventArgs) Handles FlexGridAllFillin.Click
		'EventHandling for the scoring
		FlexGridGui.flexGridFillInSelected(sender)
		FlexGridAllFillin.Focus()
	End Sub

	Private Sub FlexGridAllFillin_KeyUp(sender As Object, e As KeyEventArgs) Handles FlexGridAllFillin.KeyUp
		' Only Up, Down and Enter rerun the selection, since these are the keys that move to or
		' confirm a row; other keys leave the scoring untouched.
		If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Enter Then
			FlexGridGui.flexGridFillInSelected(sender)
			FlexGridAllFillin.Focus()
		End If
	End Sub

	Private Sub FlexGridAllFillin_MouseMove(sender As Object, e As MouseEventArgs) Handles FlexGridAllFillin.MouseMove
		' The pressed button state is passed along so the helper can decide how to show the
		' tooltip label for the cell under the mouse.
		FlexGridGui.showToolTipLabel(sender, e.Button)
	End Sub

	Private Sub FlexGridCategoryFillin_Click(sender As Object, e As EventArgs) Handles FlexGridCategoryFillin.Click
		'EventHandling for the scoring
		FlexGridGui.flexGridFillInSelected(sender)
		FlexGridCategoryFillin.Focus()
	End Sub

	Private Sub FlexGridCategoryFillin_KeyUp(sender As Object, e As KeyEventArgs) Handles FlexGridCategoryFillin.KeyUp
		If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Enter Then
			FlexGridGui.flexGridFillInSelected(sender)
			FlexGridCategoryFillin.Focus()
		End If
	End Sub

	Private Sub FlexGridCategoryFillin_MouseMove(sender As Object, e As MouseEventArgs) Handles FlexGridCategoryFillin.MouseMove
		FlexGridGui.showToolTipLabel(sender, e.Button)
	End Sub

	Private Sub FlexGridGQFillin_Click(sender As Object, e As EventArgs) Handles FlexGridGQFillin.Click
		'EventHandling for the scoring
		FlexGridGui.flexGridFillInSelected(sender)
		FlexGridGQFillin.Focus()
	End Sub

	Private Sub FlexGridGQFillin_KeyUp(sender As Object, e As KeyEventArgs) Handles FlexGridGQFillin.KeyUp
		If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Enter Then
			FlexGridGui.flexGridFillInSelected(sender)
			FlexGridGQFillin.Focus()
		End If
	End Sub
	Private Sub FlexGridGQFillin_MouseMove(sender As Object, e As MouseEventArgs) Handles FlexGridGQFillin.MouseMove
		FlexGridGui.showToolTipLabel(sender, e.Button)
	End Sub
	Private Sub TabNavigation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabNavigation.SelectedIndexChanged
		' The fill-in grids react to the tab that is now selected, identified by its index.
		FlexGridGui.fillInTabChanged(TabNavigation.SelectedIndex)
	End Sub

	Private Sub PicProcessPurpose_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles PicProcessPurpose.PreviewKeyDown
		If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp Then _
		MainWindowGui.scrollPicByKeyEvent(sender, e, ScrollBarPurposeField)
	End Sub

	Private Sub btnSomethingTesting_Click(sender As Object, e As EventArgs)
		Dim breakpointSetInFunction As Boolean = False
		Dim standardStaging As StandardTextsProcessDimension.StagingElement = AssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions(0).Stagings.StagingElements(0)
		Dim even As Boolean = False
	End Sub

	Private Sub btnExpandPicFillIn_Click(sender As Object, e As EventArgs) Handles btnExpandPicFillIn.Click
	End Sub

	''' <summary>
	''' The expand call gets True when the view is already expanded or the split-screen user setting
	''' is on, and False otherwise. Focus then returns to the recorded active pane. If that fails,
	''' for example because no pane was recorded, the first pane is focused instead.
	''' </summary>
	Private Sub picBoxExpandFillIn_Click(sender As Object, e As EventArgs) Handles picBoxExpandFillIn.Click
		If FillInGui.FillInExpanded Then
			FillInGui.expandFillInToLeft(True)
		ElseIf CBool(AssessmentTool.UserSettings.ShowSplitScreen) Then
			FillInGui.expandFillInToLeft(True)
		Else
			FillInGui.expandFillInToLeft(False)
		End If
		Try
			FillInGui.ActivePicInfoNotesPane.Focus()
		Catch ex As Exception
			PicInfoNotesPane.Focus()
			log(Me).Debug("Could not set focus to activePicInfoNotesPane")
		End Try
	End Sub

	Private Sub picBoxExpandFillIn_MouseEnter(sender As Object, e As EventArgs) Handles picBoxExpandFillIn.MouseEnter
		Dim pic As PictureBox = CType(sender, PictureBox)
		pic.BackColor = SystemColors.ControlLightLight
	End Sub

	Private Sub picBoxExpandFillIn_MouseLeave(sender As Object, e As EventArgs) Handles picBoxExpandFillIn.MouseLeave
		Dim pic As PictureBox = CType(sender, PictureBox)
		pic.BackColor = ToolSettings.ColorManager.Instance.ControlBackColor
	End Sub

	Private Sub picBoxExpandFillIn_Paint(sender As Object, e As PaintEventArgs) Handles picBoxExpandFillIn.Paint
		' Draws "<" while the fill-in view is collapsed and ">" while it is expanded, at half the
		' box height. The small bold font is created and disposed on every paint.
		If Not IsNothing(e) Then
			Dim g As Graphics = e.Graphics

			Using arrowFont As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 7, FontStyle.Bold)
			If Not FillInGui.FillInExpanded Then
				g.DrawString("<", arrowFont, Brushes.Black, 1, CInt(Me.picBoxExpandFillIn.Height / 2))
			Else
				g.DrawString(">", arrowFont, Brushes.Black, 1, CInt(Me.picBoxExpandFillIn.Height / 2))
			End If
			End Using
		End If
	End Sub

	''' <summary>
	''' A single press shows the preview panel at the top so a drag can be seen, while a double
	''' click switches the split screen on at once without dragging.
	''' </summary>
	Private Sub btnSplitContainerHelper_MouseDown(sender As Object, e As MouseEventArgs) Handles btnSplitContainerHelper.MouseDown
		If e.Clicks <> 2 Then
			Me.pnlEmulateSplitScreen.Top = 0
			Me.pnlEmulateSplitScreen.Visible = True
			Me.pnlEmulateSplitScreen.BringToFront()
		Else
			FillInGui.switchShowSplitScreen(True)
		End If
	End Sub

	Private Sub btnSplitContainerHelper_MouseMove(sender As Object, e As MouseEventArgs) Handles btnSplitContainerHelper.MouseMove
		Dim sender2 As Boolean = False
		' The preview panel follows the pointer's Y coordinate while the button is dragged.
		Me.pnlEmulateSplitScreen.Top = e.Y
	End Sub

	Private Sub btnSplitContainerHelper_MouseUp(sender As Object, e As MouseEventArgs) Handles btnSplitContainerHelper.MouseUp
		' The preview always hides on release, and the split is created at the release height only
		' when that point lies more than 30 px below the top and more than 35 px above the bottom
		' of PicFillIn. Example: with a 600 px PicFillIn, a release at 200 splits and a release at
		' 580 does nothing.
		Me.pnlEmulateSplitScreen.Visible = False
		If e.Y > 30 And e.Y < Me.PicFillIn.Height - 35 Then
			FillInGui.switchShowSplitScreen(True, e.Y)
		End If
	End Sub

	Private Sub SplitContainerForFillIn_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainerForFillIn.SplitterMoved
		Dim sender2 As Boolean = False
		' Dragging the splitter to within 30 px of either edge closes the split screen. Example:
		' with a 500 px container, a SplitY of 480 or of 20 turns it off.
		If e.SplitY < 30 Or e.SplitY > CType(sender, SplitContainer).Height - 30 Then
			FillInGui.switchShowSplitScreen(False)
		End If
	End Sub

	Private Sub SplitContainerForFillIn_MouseClick(sender As Object, e As MouseEventArgs) Handles SplitContainerForFillIn.MouseDown
		' Wired to MouseDown despite its name; a double click anywhere on the container closes the
		' split screen.
		If e.Clicks = 2 Then
			FillInGui.switchShowSplitScreen(False)
		End If
	End Sub

	Private Sub pnlEmulateSplitScreen_Paint(sender As Object, e As PaintEventArgs) Handles pnlEmulateSplitScreen.Paint

	End Sub

	Private Sub picBoxButtonToolBox_picClicked(sender As PicBoxButton, e As EventArgs) Handles picBoxButtonToolBox.picClicked
	End Sub

	Private Sub picBoxButtonToolBox_picEntered(sender As PicBoxButton) Handles picBoxButtonToolBox.picEntered

	End Sub

	Private Sub picBoxButtonToolBox_picLeaved(sender As PicBoxButton) Handles picBoxButtonToolBox.picLeaved

	End Sub

	Private Sub FillinContent_BackColorChanged(sender As Object, e As EventArgs) Handles Me.BackColorChanged

	End Sub
End Class
End Namespace
