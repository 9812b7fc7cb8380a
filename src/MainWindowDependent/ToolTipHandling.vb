' Builds and manages floating ToolTipWindow popups for the main window: a read-only info text, a
' suggested rating for a fill-in slider, and a merge-conflict prompt that compares a current value
' with a value from a merge file. The info and suggested-rating popups are cached in fields and
' rebuilt on demand once they are Nothing or disposed. Each of these two popups starts a 200 ms
' timer that polls focus and closes the popup when focus has left it; the popup's FormClosing
' handler disposes that timer. When the fill-in view is expanded, the suggested rating goes to a
' toolstrip button instead of a popup. The slider id and value are stored in CustomParams on the
' popup or the button, so the OK handler and the layout-switch handler can read them back later.
Imports Torrelio.QuestTool.SupportingControls
Imports Torrelio.QuestTool.UserControls
Imports Torrelio.QuestTool.Merging
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Logging

Namespace MainWindowDependent
    ''' <summary>
    ''' An instance holds at most one info popup and one suggested-rating popup at a time through
    ''' its fields; merge windows are built fresh on every call and are not tracked here.
    ''' </summary>
    Public Class ToolTipHandling
        ''' <summary>
        ''' Operator used for the user settings (FillInExpanded, RatingCalculation), for reading a
        ''' slider's rating, and for saving the rating the user accepts.
        ''' </summary>
        Private assTool As IQuestToolOperator
        ''' <summary>
        ''' Nothing until getSuggestedForm first builds the popup; closeSuggestedForm sets it back
        ''' to Nothing, which forces a rebuild on the next show.
        ''' </summary>
        Private pSuggestedForm As ToolTipWindow = Nothing
        ''' <summary>
        ''' Polls focus for pSuggestedForm; it is created together with the popup and is disposed
        ''' and cleared by closeFocusTicker when that popup closes.
        ''' </summary>
        Private pSuggestedFormTimer As Timer = Nothing
        ''' <summary>
        ''' Cached info popup, with the same lifecycle as pSuggestedForm but cleared by
        ''' closeInfoForm.
        ''' </summary>
        Private pInfoForm As ToolTipWindow = Nothing
        ''' <summary>
        ''' Focus-polling timer for pInfoForm, disposed and cleared by closeFocusTicker2.
        ''' </summary>
        Private pInfoFormTimer As Timer = Nothing

        Private pMergeIsActive As Boolean = False

        ''' <summary>
        ''' Only keeps the operator; no popup is created until it is first shown.
        ''' </summary>
        Public Sub New(ByRef assTool As IQuestToolOperator)
            Me.assTool = assTool
        End Sub

        ''' <summary>
        ''' Plain get/set over pMergeIsActive with no side effects.
        ''' </summary>
        Public Property MergeIsActive() As Boolean
            Get
                Return pMergeIsActive
            End Get
            Set(ByVal value As Boolean)
                pMergeIsActive = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the live info popup unchanged when one exists, so infoText only takes effect
        ''' when a new popup is built; a closed popup must first be cleared by closeInfoForm.
        ''' </summary>
        Private Function getInfoForm(infoText As String) As ToolTipWindow
            If IsNothing(pInfoForm) OrElse pInfoForm.IsDisposed Then
                ' The popup is at most half the main window in each direction and shrinks to fit
                ' the measured text.
                Dim bitMap As System.Drawing.Bitmap
                Dim graphicObject As System.Drawing.Graphics

                ' adjust infoForm's width to the width of the mianWindow (0.5 width of mainWindow used for InfoForm)
                Dim wWidthForm As Integer = CInt(Math.Floor(My.Forms.MainWindow.Width * 0.5))
                ' adjust infoForm's length to the height of the mianWindow (0.5 height of mainWindow used for InfoForm)
                Dim wHeightForm As Integer = CInt(Math.Floor(My.Forms.MainWindow.Height * 0.5))
                Dim wLocationX As Integer = 10
                Dim wLocationY As Integer = 9
                Dim wSize As Drawing.SizeF

                ' Create the bitmap used for measuring the text
                bitMap = New Drawing.Bitmap(wWidthForm, wHeightForm)
                ' Create graphic object that will draw onto the bitmap
                graphicObject = Drawing.Graphics.FromImage(bitMap)
                ' MeasureString with a width limit wraps the text at the maximum width; the bitmap
                ' exists only to provide a Graphics object for measuring.
                wSize = graphicObject.MeasureString(infoText, ColorManager.Instance().FontTool.Font, wWidthForm)
                ' The measuring objects are not needed after this point, so they are released
                ' right away.
                graphicObject.Dispose()
                bitMap.Dispose()

                ' Clamps the measured size to the half-window maximum, e.g. a 1000x800 window
                ' gives a 500x400 maximum, and text that measures 320x120 keeps width 320.
                wWidthForm = Math.Min(CInt(wSize.Width), wWidthForm)
                ' Adds the top offset, the header height (font size times 1.5) and a fixed 50
                ' pixel margin; with the 320x120 example and font size 12 this gives 120 + 9 + 18
                ' + 50 = 197.
                wHeightForm = Math.Min(CInt(wSize.Height), wHeightForm) + wLocationY + CInt(ColorManager.Instance().FontTool.FontSize * 1.5) + 50


                pInfoForm = New ToolTipWindow(wWidthForm, wHeightForm)
                pInfoForm.FadeInOutEnabeld = True
                pInfoForm.FadeInTime = 0.5
                pInfoForm.FadeOutTime = 0.3
                pInfoForm.ShowArrow = True
                pInfoForm.AnchorPointOnEdge = True
                pInfoForm.AnchorPosition = ToolTipWindow.AnchorPositions.RIGHT
                ' The anchor offset is 90 percent of the popup height, e.g. 177 for a height of
                ' 197.
                pInfoForm.AnchorAwayFromEdge = CInt(pInfoForm.Height * 0.9)
                pInfoForm.ShowCloseButton = True

                Dim header As New Label
                header.Name = "lblHeader"
                header.Font = New Font(ColorManager.Instance().FontTool.FontName, ColorManager.Instance().FontTool.FontSize, FontStyle.Bold)
                header.AutoSize = False
                header.Width = wWidthForm
                ' The header height follows the font size, so larger fonts are not clipped; the
                ' text box position below depends on it.
                header.Height = CInt(ColorManager.Instance().FontTool.FontSize * 1.5) ' Changed from 18 to Fontsize * 1.5
                header.BackColor = Color.Transparent
                header.Text = "More Information"
                header.Location = New Point(wLocationX, wLocationY)
                pInfoForm.Controls.Add(header)

                Dim text As New RichTextBox
                text.Name = "txtRTF"
                ' The text box is 25 pixels narrower than the popup, leaving room on the right.
                text.Width = wWidthForm - 25

                text.ScrollBars = RichTextBoxScrollBars.Both
                text.Font = New Font(ColorManager.Instance().FontTool.FontName, ColorManager.Instance().FontTool.FontSize)
                text.Text = infoText
                ' Placed 10 pixels below the header; with font size 12 this gives a top of 9 + 18
                ' + 10 = 37.
                text.Location = New Point(wLocationX, wLocationY + header.Height + 10)
                ' Fills the popup down to 15 pixels above its bottom, e.g. 197 - 37 - 15 = 145.
                text.Height = pInfoForm.Height - text.Top - 15
                ' Selecting everything and protecting that selection makes the whole text
                ' uneditable; Select(0, 0) then removes the visible highlight.
                text.SelectAll()
                text.SelectionProtected = True
                text.Select(0, 0)
                text.BringToFront()

                pInfoForm.Controls.Add(text)

                ' The timer is created and enabled before the popup is shown; each tick runs
                ' checkFocusTicker2, and the FormClosing handler stops it when this popup closes.
                pInfoFormTimer = New Timer With {.Interval = 200}
                AddHandler pInfoFormTimer.Tick, AddressOf checkFocusTicker2
                pInfoFormTimer.Enabled = True
                AddHandler pInfoForm.FormClosing, AddressOf closeFocusTicker2
            End If
            Return pInfoForm
        End Function

        ''' <summary>
        ''' Builds the suggested-rating popup with a fixed 130 pixel height and a width chosen by
        ''' font size: up to 12 gives 200, above 12 up to 14 gives 240, and above 14 gives 280.
        ''' </summary>
        Private Function getSuggestedForm() As ToolTipWindow
            If IsNothing(pSuggestedForm) OrElse pSuggestedForm.IsDisposed Then
                Dim wWidthForm, wHeightForm, wLocationX, wLocationY As Integer
                wWidthForm = 200
                If ColorManager.Instance().FontTool.FontSize > 12 Then
                    wWidthForm = 240
                End If
                ' The checks run in order, so a font size of 16 passes both and ends at 280.
                If ColorManager.Instance().FontTool.FontSize > 14 Then
                    wWidthForm = 280
                End If
                wHeightForm = 130
                wLocationX = 10
                wLocationY = 9

                pSuggestedForm = New ToolTipWindow(wWidthForm, wHeightForm)
                pSuggestedForm.FadeInOutEnabeld = True
                pSuggestedForm.FadeInTime = 0.5
                pSuggestedForm.FadeOutTime = 0.3
                pSuggestedForm.ShowArrow = True
                pSuggestedForm.AnchorPointOnEdge = True
                pSuggestedForm.AnchorPointDistanceFromCenter = New System.Drawing.Point(-6, -50)
                pSuggestedForm.ShowCloseButton = True

                Dim header As New Label
                header.Name = "lblHeader"
                header.Font = New Font(ColorManager.Instance().FontTool.FontName, ColorManager.Instance().FontTool.FontSize, FontStyle.Bold)
                header.AutoSize = False
                ' The header is 30 pixels narrower than the popup.
                header.Width = wWidthForm - 30
                header.Height = 28
                header.BackColor = Color.Transparent
                header.Text = My.Resources.suggestedRatingHeader
                pSuggestedForm.Controls.Add(header)
                ' The location is set after the label is added to the popup; all positions are
                ' relative to the popup's client area.
                header.Location = New Point(wLocationX, wLocationY)

                Dim text As New Label
                text.Name = "lblText"
                text.Width = wWidthForm - 20
                text.Height = 40
                text.BackColor = Color.Transparent
                text.AutoSize = False
                text.Text = My.Resources.suggestedRatingText
                pSuggestedForm.Controls.Add(text)
                ' Sits directly under the header, at y = 9 + 28 = 37.
                text.Location = New Point(wLocationX, wLocationY + header.Height)
                text.BringToFront()

                Dim value As New Label
                value.Name = "lblValue"
                value.Font = New Font(ColorManager.Instance().FontTool.FontName, ColorManager.Instance().FontTool.FontSize, FontStyle.Bold)
                value.BackColor = Color.Transparent
                value.AutoSize = True
                ' Placeholder text only; showSuggestedRating replaces it through the control name
                ' lblValue.
                value.Text = "basic %"
                pSuggestedForm.Controls.Add(value)
                ' Centers the label near the middle, shifted by 25 pixels, using its current
                ' auto-sized width; with width 200 and a label 60 wide, x = 100 - 30 + 10 + 15 =
                ' 95. Its bottom lines up with the bottom of the text label.
                value.Location = New Point(CInt(wWidthForm / 2 - value.Width / 2 + wLocationX + 15), wLocationY + header.Height + text.Height - value.Height)
                value.BringToFront()

                ' Although the variable is named ok, this is the cancel button; its click closes
                ' the popup with a fade.
                Dim ok As New Button
                ok.Name = "btnCancel"
                ok.Width = 100
                ok.Height = 26
                ok.Text = My.Resources.btnCancel
                AddHandler ok.Click, AddressOf closeSuggestedForm
                pSuggestedForm.Controls.Add(ok)
                ' Bottom-right corner: with width 200 this gives x = 200 - 100 - 10 = 90 and y =
                ' 130 - 26 - 9 = 95.
                ok.Location = New Point(wWidthForm - ok.Width - wLocationX, wHeightForm - ok.Height - wLocationY)

                Dim ok2 As New Button
                ok2.Name = "btnOk"
                ' Takes the remaining width, e.g. 200 - 100 - 10 - 10 - 5 = 75.
                ok2.Width = wWidthForm - ok.Width - wLocationX - wLocationX - 5
                ok2.Height = 26
                ok2.Text = My.Resources.btnOK
                ' The click saves the rating stored in the popup's CustomParams;
                ' calculateAttributeRatingForSlider finds the popup through the button's Parent.
                AddHandler ok2.Click, AddressOf calculateAttributeRatingForSlider
                pSuggestedForm.Controls.Add(ok2)
                ' With width 200 this gives x = 200 - 75 - 100 - 10 - 5 = 10, so the left edge
                ' lines up with the labels.
                ok2.Location = New Point(wWidthForm - ok2.Width - ok.Width - wLocationX - 5, wHeightForm - ok2.Height - wLocationY)

                ' Same focus polling as the info popup, but each tick runs checkFocusTicker, which
                ' has its own keep-open rules.
                pSuggestedFormTimer = New Timer With {.Interval = 200}
                AddHandler pSuggestedFormTimer.Tick, AddressOf checkFocusTicker
                pSuggestedFormTimer.Enabled = True
                AddHandler pSuggestedForm.FormClosing, AddressOf closeFocusTicker
            End If
            Return pSuggestedForm
        End Function

        ''' <summary>
        ''' Runs when the suggested popup closes; it stops the timer so no tick runs against a
        ''' closed popup. Because of the Nothing check, repeated closes do nothing.
        ''' </summary>
        Private Sub closeFocusTicker(ByVal sender As Object, ByVal e As FormClosingEventArgs)
            Logger.log(Me).Debug("Close timer is called...")
            If Not IsNothing(pSuggestedFormTimer) Then
                pSuggestedFormTimer.Enabled = False
                pSuggestedFormTimer.Dispose()
                pSuggestedFormTimer = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Counterpart of closeFocusTicker for the info popup's timer.
        ''' </summary>
        Private Sub closeFocusTicker2(ByVal sender As Object, ByVal e As FormClosingEventArgs)
            If Not IsNothing(pInfoFormTimer) Then
                pInfoFormTimer.Enabled = False
                pInfoFormTimer.Dispose()
                pInfoFormTimer = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Runs every 200 ms while the suggested popup exists and closes it once focus has left
        ''' every area that should keep it open.
        ''' </summary>
        Private Sub checkFocusTicker(ByVal sender As Object, ByVal e As EventArgs)
            Dim applicationIsActive As Boolean = False
            Dim focusInToolTip As Boolean
            Dim focusInFillIn As Boolean
            ' The slider is looked up in pnlFillin by the sliderId that showSuggestedRating stored
            ' in the popup's CustomParams.
            Dim focusInSliderControl As Boolean
            ' Form.ActiveForm is Nothing while another application has focus, and the popup then
            ' stays open.
            If Not IsNothing(Form.ActiveForm) Then
                applicationIsActive = True
            End If

            ' is the focus stil inside the tooltipwindow?
            focusInToolTip = My.Forms.MainWindow.FillinContent.checkForFocusRecursive(pSuggestedForm)
            ' is the focus still in the slider or its tooltopwindow ?
            focusInSliderControl = My.Forms.MainWindow.FillinContent.checkForFocusRecursive(My.Forms.MainWindow.FillinContent.pnlFillin.Controls.Item(pSuggestedForm.CustomParams.Item("sliderId")))

            ' is the focus still in the fillin area?
            focusInFillIn = My.Forms.MainWindow.FillinContent.checkForFocusRecursive(My.Forms.MainWindow.FillinContent.PicFillIn)
            ' And binds tighter than Or, so the popup stays open when the app is inactive, when
            ' focus is in the fill-in and rating calculation is ValueRatingWithSuggestions, when
            ' focus is in the popup, or when focus is in the slider. All operands are evaluated
            ' because Or and And do not short-circuit.
            If applicationIsActive = False Or focusInFillIn = True And assTool.UserSettings.RatingCalculation.Equals(RegistryName.ValueRatingWithSuggestions) = True Or focusInToolTip Or focusInSliderControl Then
                ' do nothing
            Else
                ' on lost focus to fillin and toolTipWindow
                Logger.log(Me).Debug(" ... NOT FOCUSED !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                ' Closes with a fade; the FormClosing handler then disposes this timer.
                closeSuggestedForm(False)
            End If
        End Sub

        ''' <summary>
        ''' Unlike the suggested popup, the info popup is kept open only while focus is inside it or
        ''' the application is inactive.
        ''' </summary>
        Private Sub checkFocusTicker2(ByVal sender As Object, ByVal e As EventArgs)
            Dim applicationIsActive As Boolean = False
            Dim focusInToolTip As Boolean

            If Not IsNothing(Form.ActiveForm) Then
                applicationIsActive = True
            End If

            ' is the focus stil inside the tooltipwindow?
            focusInToolTip = My.Forms.MainWindow.FillinContent.checkForFocusRecursive(pInfoForm)

            ' For example, a click on the main window's grid makes the main window active while
            ' focus is outside the popup, so the popup closes.
            If applicationIsActive = True And focusInToolTip = False Then
                ' close the tooltipWindow
                closeInfoForm()
            End If
        End Sub

        '----------------------------------------'
        '-----   INFO-FORM-SPECIFIC-METHODS -----'
        '----------------------------------------'
        Private Sub closeInfoForm()
            ' Close starts the fade-out and fires FormClosing, which disposes the timer; the
            ' DoEvents loop keeps pumping messages until the popup is fully transparent and
            ' hidden, so the field is not cleared during the fade.
            If Not IsNothing(pInfoForm) Then
                pInfoForm.Close()
                Do
                    Application.DoEvents()
                Loop While Not IsNothing(pInfoForm) AndAlso (pInfoForm.Opacity > 0 Or pInfoForm.Visible)
                ' Clearing the field makes the next getInfoForm call build a new popup with the
                ' new text.
                pInfoForm = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Shows info-form with instruction to click on slider.
        ''' </summary>
        ''' <param name="infoText"></param>
        ''' <remarks></remarks>
        Public Sub showInfoForm(ByVal infoText As String)
            Dim wTip As ToolTipWindow

            ' Reuses the cached popup when it is still alive; otherwise a new one sized to
            ' infoText is built.
            wTip = getInfoForm(infoText)
            ' The popup is shown against the rule-details grid, so it is positioned relative to
            ' that control.
            wTip.Show(My.Forms.MainWindow.flexgridRuleDetails)
            ' Selecting the popup moves focus into it, which is what checkFocusTicker2 tests for
            ' keeping it open.
            wTip.Select()
        End Sub

        '--------------------------------------------'
        '-----   SUGGESTED-RATING-FORM-SPECIFIC -----'
        '--------------------------------------------'
        ''' <summary>
        ''' Called only when a new slider is selected. Shows only if in fillin selected radio-button is automatic.
        ''' If expanded, results are shown in the the Suggestion Button also on top of the fillin.
        ''' If collapsed, results are shown in a suggestion window at the position of the slider.
        ''' </summary>
        ''' <param name="sliderId"></param>
        ''' <remarks></remarks>
        Public Sub showSuggestedRating(ByVal sliderId As String)
            ' called only when a new slider is selected
            Dim value As String = assTool.getAttributeRatingBySliderId(sliderId)
            ' Reads the current rating for the slider from the operator and passes it on as the
            ' displayed value.
            showSuggestedRating(sliderId, value)
        End Sub

        ''' <summary>
        ''' Called after sliderControl's text has been changed.
        ''' If expanded, results are shown in the the Suggestion Button also on top of the fillin.
        ''' If collapsed, results are shown in a suggestion window at the position of the slider.
        ''' </summary>
        ''' <param name="sliderId"></param>
        ''' <param name="sliderValue"></param>
        ''' <remarks></remarks>
        Public Sub showSuggestedRating(ByVal sliderId As String, ByVal sliderValue As String)
            ' Reads the expanded setting at call time to choose between the popup and the
            ' toolstrip button.
            Dim expanded As Boolean = assTool.UserSettings.FillInExpanded
            showSuggestedRating(sliderId, sliderValue, expanded)
        End Sub

        ''' <summary>
        ''' Actually drawing the values on the respective displays.
        ''' </summary>
        ''' <param name="sliderId"></param>
        ''' <param name="sliderValue"></param>
        ''' <param name="fillInExpanded"></param>
        ''' <remarks></remarks>
        Private Sub showSuggestedRating(ByVal sliderId As String, ByVal sliderValue As String, ByVal fillInExpanded As Boolean)
            ' Collapsed layout shows the value in a popup next to the slider; expanded layout puts
            ' it on the toolstrip button.
            If Not fillInExpanded Then
                ' collapsed ...
                Dim tip As ToolTipWindow
                Dim xValueText As String
                Dim xSuggestedRatings As SortedList(Of String, String)
                Dim xSliderPositions As SortedList
                Dim de As DictionaryEntry
                Dim kvp As KeyValuePair(Of String, String)
                Dim id As Integer
                Dim sc As SliderControl

                ' get suggested form as place for displaying suggested rating
                tip = getSuggestedForm()
                ' The keys are created once and then overwritten, so a reused popup always carries
                ' the latest slider, which the focus ticker and the OK handler read.
                If Not tip.CustomParams.ContainsKey("sliderId") Then
                    tip.CustomParams.Add("sliderId", "")
                End If
                tip.CustomParams.Item("sliderId") = sliderId
                If Not tip.CustomParams.ContainsKey("sliderValue") Then
                    tip.CustomParams.Add("sliderValue", "")
                End If
                tip.CustomParams.Item("sliderValue") = sliderValue

                xValueText = ""
                ' An empty or Nothing value shows the resource's empty text; otherwise " %" is
                ' appended, e.g. "40" becomes "40 %".
                If String.IsNullOrEmpty(sliderValue) Then
                    xValueText += My.Resources.suggestedRatingEmpty
                Else
                    xValueText += sliderValue & " %"
                End If
                ' Finds the value label by the name given to it in getSuggestedForm.
                tip.Controls.Item("lblValue").Text = xValueText

                xSuggestedRatings = New SortedList(Of String, String)
                xSliderPositions = New SortedList
                ' slider positions->retrieve a sorted list from the global list
                For Each de In AssessmentConfiguration.SliderPositions
                    xSuggestedRatings.Add(CStr(de.Key), CStr(de.Value))
                Next

                ' find the selected slider in the sorted list to decide on which side the window is anchored
                For Each kvp In xSuggestedRatings
                    If kvp.Key.Equals(sliderId) Then
                        id = xSuggestedRatings.IndexOfKey(kvp.Key)
                        ' The first five sliders in sorted order (indexes 0 to 4) anchor on the
                        ' left and the rest on the right; e.g. index 2 gives LEFT and index 6
                        ' gives RIGHT.
                        If id < 5 Then
                            tip.AnchorPosition = ToolTipWindow.AnchorPositions.LEFT
                        Else
                            tip.AnchorPosition = ToolTipWindow.AnchorPositions.RIGHT
                        End If

                        ' The popup is shown against the slider control with the same name in the
                        ' fill-in panel.
                        sc = CType(My.Forms.MainWindow.FillinContent.pnlFillin.Controls.Item(kvp.Key), SliderControl)
                        tip.Show(sc)
                        ' Return leaves the whole method, not only the loop.
                        Return ' Exits the loop when the first slider is found
                    End If
                Next
            Else
                ' expanded
                Dim sc As SliderControl
                Dim msg As String
                Dim btnSuggestedRating As ExtendedToolStripButton
                Dim text As String = ""

                ' The slider must exist in pnlFillin under sliderId; its acronym and text form the
                ' label used in the button's tooltip.
                sc = CType(My.Forms.MainWindow.FillinContent.pnlFillin.Controls.Item(sliderId), SliderControl)
                text = sc.SliderAcr & " " & sc.SliderText

                msg = ""
                If String.IsNullOrEmpty(sliderValue) Then
                    msg += My.Resources.suggestedRatingEmpty
                Else
                    msg += sliderValue & " %"
                End If

                ' Finds the toolstrip item by the designer button's name and casts it, so the
                ' button must be an ExtendedToolStripButton.
                btnSuggestedRating = CType(My.Forms.MainWindow.ToolStripQuestTool.Items.Item(My.Forms.MainWindow.ToolStripButtonSuggestedRating.Name), ExtendedToolStripButton)
                ' Uses the same CustomParams keys as the popup, so
                ' calculateAttributeRatingForSlider and the layout switch can read either one.
                If Not btnSuggestedRating.CustomParams.ContainsKey("sliderId") Then
                    btnSuggestedRating.CustomParams.Add("sliderId", "")
                End If
                btnSuggestedRating.CustomParams.Item("sliderId") = sliderId
                If Not btnSuggestedRating.CustomParams.ContainsKey("sliderValue") Then
                    btnSuggestedRating.CustomParams.Add("sliderValue", "")
                End If
                btnSuggestedRating.CustomParams.Item("sliderValue") = sliderValue
                ' Shows, for example, the header resource followed by ": 40 %".
                btnSuggestedRating.Text = My.Resources.suggestedRatingHeader & ": " & msg
                ' The format resource receives the slider label as argument 0 and the value text
                ' as argument 1.
                btnSuggestedRating.ToolTipText = String.Format(My.Resources.suggestedRatingToolTip, text, msg)
                ' Visibility marks the suggestion as open in expanded mode;
                ' checkSuggestionInfoByChangingFillInExpanded and closeSuggestedForm depend on it.
                btnSuggestedRating.Visible = True
            End If
        End Sub

        ''' <summary>
        ''' Event-handler form used by the popup's cancel button; it closes with the normal fade.
        ''' </summary>
        Private Sub closeSuggestedForm(ByVal sender As Object, ByVal e As EventArgs)
            closeSuggestedForm(False)
        End Sub

        ''' <summary>
        ''' ignoreFadeOut is passed to ToolTipWindow.Close; the DoEvents loop then waits until the
        ''' popup is transparent and hidden before the field is cleared.
        ''' </summary>
        Public Sub closeSuggestedForm(ByVal ignoreFadeOut As Boolean)
            Dim btnSuggestedRating As ExtendedToolStripButton
            If Not IsNothing(pSuggestedForm) Then
                pSuggestedForm.Close(ignoreFadeOut)
                Logger.log(Me).Debug("close suggested form was called")
                Do
                    Logger.log(Me).Debug("still open")
                    ' This is logged on every pass of the wait loop, so a long fade produces many
                    ' entries.
                    Application.DoEvents()
                Loop While Not IsNothing(pSuggestedForm) AndAlso (pSuggestedForm.Opacity > 0 Or pSuggestedForm.Visible)
                pSuggestedForm = Nothing
            End If

            ' close the buttonForm
            btnSuggestedRating = CType(My.Forms.MainWindow.ToolStripQuestTool.Items.Item(My.Forms.MainWindow.ToolStripButtonSuggestedRating.Name), ExtendedToolStripButton)
            btnSuggestedRating.Visible = False
        End Sub

        ''' <summary>
        ''' Keeps an open suggestion on screen when the fill-in switches layout: it reads the slider
        ''' and value from whichever display is open, closes both, and shows the suggestion again in
        ''' the layout given by expanding.
        ''' </summary>
        Public Sub checkSuggestionInfoByChangingFillInExpanded(ByVal expanding As Boolean)
            Dim isOpen As Boolean = False
            Dim btnSuggestedRating As ExtendedToolStripButton = CType(My.Forms.MainWindow.ToolStripQuestTool.Items.Item(My.Forms.MainWindow.ToolStripButtonSuggestedRating.Name), ExtendedToolStripButton)
            Dim sliderId As String = ""
            Dim sliderValue As String = ""

            ' is PageLayoutSwitch to Collapsed, we have to restore information with open suggestedRatingForm
            ' if the button is visible, the FillInView is currently expanded
            ' if suggestedForm is visible, then we are currently collapsing
            If assTool.UserSettings.RatingCalculation.Equals(RegistryName.ValueRatingWithSuggestions) = True Then
                ' An opacity above zero counts as an open popup, even while it is fading.
                If Not IsNothing(pSuggestedForm) AndAlso pSuggestedForm.Opacity > 0 Then
                    isOpen = True
                    sliderId = pSuggestedForm.CustomParams.Item("sliderId")
                    sliderValue = pSuggestedForm.CustomParams.Item("sliderValue")
                End If

                ' Read after the popup, so if both are open the button's values win.
                If btnSuggestedRating.Visible = True Then
                    isOpen = True
                    sliderId = btnSuggestedRating.CustomParams.Item("sliderId")
                    sliderValue = btnSuggestedRating.CustomParams.Item("sliderValue")
                End If
            End If

            ' Runs even when suggestions are not active, so a layout switch always clears both
            ' displays, and True asks Close to skip the fade so the switch happens at once.
            closeSuggestedForm(True)
            If isOpen = True Then
                ' Passing expanding directly chooses the target display without reading
                ' FillInExpanded; e.g. an open popup for a slider at 40 becomes the button text
                ' ending in "40 %" when expanding is True.
                showSuggestedRating(sliderId, sliderValue, expanding)
            End If
        End Sub

        ''' <summary>
        ''' Shared click handler for the popup's OK button and the expanded toolstrip button; it
        ''' reads the slider id and value from the sender's CustomParams, saves them through the
        ''' operator, and closes both displays.
        ''' </summary>
        Public Sub calculateAttributeRatingForSlider(ByVal sender As Object, ByVal e As EventArgs)
            Dim sliderId As String = ""
            Dim suggestedRating = ""
            ' The check compares exact types, so only an ExtendedToolStripButton itself takes the
            ' first branch; any other sender is treated as a Button whose Parent is the popup.
            If GetType(ExtendedToolStripButton).Equals(sender.GetType) Then
                Dim btnSuggestedRating As ExtendedToolStripButton = CType(sender, ExtendedToolStripButton)
                sliderId = btnSuggestedRating.CustomParams.Item("sliderId")
                suggestedRating = btnSuggestedRating.CustomParams.Item("sliderValue")
            Else
                Dim tip As ToolTipWindow = CType(CType(sender, Button).Parent, ToolTipWindow)
                sliderId = tip.CustomParams.Item("sliderId")
                suggestedRating = tip.CustomParams.Item("sliderValue")
            End If
            ' The stored value is saved as it is, which may be an empty string when no suggestion
            ' was available.
            assTool.saveAttributeRating(sliderId, suggestedRating)
            closeSuggestedForm(False)
        End Sub

        '----------------------------------------'
        '-----   MERGE-WINDOW-SPECIFIC-METHODS -----'
        '----------------------------------------'
        ''' <summary>
        ''' Creates the window which shall inform the user that his current data values and those coming
        ''' from a merge process are conflicting
        ''' Return a ToolTipWindow which can be used to show the error info in form of a tooltip.
        ''' </summary>
        ''' <param name="userFieldType"></param>
        ''' <param name="firstUserValue"></param>
        ''' <param name="secondUserValue"></param>
        ''' <param name="mergeOptions"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getMergeWindow(ByVal userFieldType As String, ByVal firstUserValue As String, ByVal secondUserValue As String, mergeOptions As MergeOptions) As ToolTipWindow
            Dim formWid As Integer = 250 ' the width of the tooltipWindow in pixel 
            Dim formHei As Integer = 210 ' the height of the tooltipWindow in pixel
            Dim wDistanceXAnchor As Integer = 10 ' the x distance of controls in tooltip window from left window edge
            Dim wDistanceYAnchor As Integer = 9 ' the y distance of controls in tooltip window from top window edge
            Dim wMinDistanceX As Integer = 20 ' the minimum x distance of controls in tooltip window from left window edge
            Dim buttonCloseLeft As Integer
            Dim buttonYes As Button
            Dim buttonNo As Button
            Dim buttonAbort As Button
            Dim wHei As Integer
            Dim tip As ToolTipWindow
            Dim wTop As Integer
            Dim labelHeader As Label ' the header label with information having the design which is used after this header is set
            Dim labelFirstText As Label ' the text refers to its button 
            Dim labelSecondText As Label ' the text refers to its button
            Dim labelOvertakeText As Label ' the text refers to every button ')
            ' Field type for percentage ratings; it selects the left anchor and also serves as a
            ' Case label further down.
            Dim wMergeHeader As String = "AttributeRating"

            ' parameters for GUI items with possible information from file
            Dim firstRTFHei As Integer
            Dim secondRTFHei As Integer
            Dim textHei As Integer ' the height of the tooltipWindow RichTextBox in pixel
            Dim firstRTFLbl As String
            Dim secondRTFLbl As String
            Dim firstRTF As RichTextBox
            Dim secondRTF As RichTextBox
            Dim firstRSC As RatingScaleControl
            Dim secondRSC As RatingScaleControl

            Dim firstEvidenceCombo As EvidenceComboBoxControl
            Dim secondEvidenceCombo As EvidenceComboBoxControl
            Dim firstApplicableCombo As ApplicableComboBoxControl
            Dim secondApplicableCombo As ApplicableComboBoxControl

            Dim firstTxt As TextBox
            Dim secondTxt As TextBox
            Dim firstCombo As ComboBox
            Dim secondCombo As ComboBox
            Dim firstCheck As CheckBox
            Dim secondCheck As CheckBox
            Dim firstCtrl As RadioButton
            Dim secondCtrl As RadioButton
            Dim firstValue As Label
            Dim secondValue As Label
            Dim tempValue As String

            ' The layout values are set again here before use; wMinDistanceX ends up as 30.
            formWid = 250 ' the width of the tooltipWindow in pixel
            formHei = 210 ' the height of the tooltipWindow in pixel
            textHei = 60 ' the height of the tooltipWindow RichTextBox in pixel
            wDistanceXAnchor = 10 ' the x distance of controls in tooltip window from left window edge
            wDistanceYAnchor = 9 ' the y distance of controls in tooltip window from top window edge
            wMinDistanceX = 30 ' the minimum x distance of controls in tooltip window from left window edge


            ' Only RTF changes the size; every other field type keeps 250x210 with a 60 pixel band
            ' for each value control.
            Select Case userFieldType
                Case "RTF"
                    ' Splits on CR and LF separately, so "a" & vbCrLf & "b" gives 3 pieces; the
                    ' value is RTF markup, so markup lines are counted. The count is stored in a
                    ' String and converted back for the comparisons and the multiplication.
                    firstRTFLbl = firstUserValue.Split(vbCrLf.ToCharArray()).Length
                    If firstRTFLbl = 1 Then
                        ' One piece gives 10 pixels, two pieces give 34, and n above 2 gives n
                        ' times 14, e.g. 12 pieces give 168.
                        firstRTFHei = firstRTFLbl * 10
                    ElseIf firstRTFLbl > 2 Then
                        firstRTFHei = firstRTFLbl * 14
                    Else
                        firstRTFHei = firstRTFLbl * 17
                    End If
                    secondRTFLbl = secondUserValue.Split(vbCrLf.ToCharArray()).Length
                    If secondRTFLbl = 1 Then
                        secondRTFHei = secondRTFLbl * 10
                    ElseIf secondRTFLbl > 2 Then
                        secondRTFHei = secondRTFLbl * 14
                    Else
                        secondRTFHei = secondRTFLbl * 17
                    End If
                    ' The larger of the two heights, clamped to 60..150, sets both text bands;
                    ' e.g. 42 and 168 give 150, and two single lines give 60.
                    textHei = Math.Max(firstRTFHei, secondRTFHei)
                    textHei = Math.Max(textHei, 60)
                    textHei = Math.Min(textHei, 150)
                    formWid = 640 ' the width of the tooltipWindow in pixel
                    ' Two text bands plus 150 for the header, labels and buttons, e.g. 150 * 2 +
                    ' 150 = 450, at a width of 640.
                    formHei = textHei * 2 + 150
                Case "ratingField"

                Case "processControl"

                Case "ApplicableCombo"

                Case "EvidenceCombo"

            End Select
            ' Need the only label height (calculated: sum(label) = formHei - sum(checkBoxes)
            tip = New ToolTipWindow(formWid, formHei)
            tip.ShowArrow = True
            tip.ShowCloseButton = True
            tip.AnchorPointOnEdge = True
            ' Attribute ratings anchor on the left; all other field types anchor at the bottom.
            If userFieldType.Equals(wMergeHeader) Then
                tip.AnchorPosition = ToolTipWindow.AnchorPositions.LEFT
            Else
                tip.AnchorPosition = ToolTipWindow.AnchorPositions.BOTTOM
            End If

            ' Header
            labelHeader = New Label
            labelHeader.Name = "lblHeader"
            ' The header font is data-bound to FontMenuCaption, so it follows later changes there;
            ' the other labels copy the tool font only once.
            labelHeader.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenuCaption, "Font"))
            labelHeader.AutoSize = False
            labelHeader.Width = formWid - 30
            labelHeader.Height = 40
            labelHeader.BackColor = Color.Transparent
            labelHeader.Text = My.Resources.mergeHeader
            tip.Controls.Add(labelHeader)
            wTop = wDistanceYAnchor
            labelHeader.Location = New Point(wDistanceXAnchor, wTop)

            ' add labels showing the current value and the first text
            labelFirstText = New Label
            labelFirstText.Name = "lblFirstValue"
            labelFirstText.Font = New Font(ColorManager.Instance().FontTool.FontName, ColorManager.Instance().FontTool.FontSize, FontStyle.Bold)
            labelFirstText.AutoSize = False
            labelFirstText.Width = formWid - 30
            labelFirstText.Height = 20
            labelFirstText.BackColor = Color.Transparent
            ' An empty prefix uses the default resource text; a longer one is cut to 27 characters
            ' plus "..." and gets a trailing colon, so a 35-character prefix becomes 31
            ' characters.
            If String.IsNullOrEmpty(mergeOptions.PrefixCurrent) Then
                labelFirstText.Text = My.Resources.mergeCurrentValue
            Else
                tempValue = mergeOptions.PrefixCurrent
                If tempValue.Length > 30 Then
                    tempValue = tempValue.Substring(0, 27) & "..."
                End If
                If Not tempValue.EndsWith(":") Then
                    tempValue += ":"
                End If
                labelFirstText.Text = tempValue
            End If
            tip.Controls.Add(labelFirstText)

            wTop = labelHeader.Height
            ' The first label sits below the header at y = 9 + 40 = 49.
            labelFirstText.Location = New Point(wDistanceXAnchor + 5, wDistanceYAnchor + wTop)
            labelFirstText.BringToFront()

            ' add labels showing the current value and the first text
            labelSecondText = New Label
            labelSecondText.Name = "lblSecondValue"
            labelSecondText.Font = New Font(ColorManager.Instance().FontTool.FontName, ColorManager.Instance().FontTool.FontSize, FontStyle.Bold)
            labelSecondText.AutoSize = False
            labelSecondText.Width = formWid - 30
            labelSecondText.Height = 20
            labelSecondText.BackColor = Color.Transparent
            If String.IsNullOrEmpty(mergeOptions.PrefixMergeFile) Then
                labelSecondText.Text = My.Resources.mergeValueMergeFile
            Else
                tempValue = mergeOptions.PrefixMergeFile
                If tempValue.Length > 30 Then
                    tempValue = tempValue.Substring(0, 27) & "..."
                End If
                If Not tempValue.EndsWith(":") Then
                    tempValue += ":"
                End If
                labelSecondText.Text = tempValue
            End If
            tip.Controls.Add(labelSecondText)
            ' The second label comes after the first value band; with textHei 60 it sits at 9 + 40
            ' + 20 + 60 = 129.
            wTop = labelHeader.Height + labelFirstText.Height + textHei
            labelSecondText.Location = New Point(wDistanceXAnchor + 5, wDistanceYAnchor + wTop)
            labelSecondText.BringToFront()

            Select Case userFieldType
                Case "RTF"
                    firstRTF = New RichTextBox()
                    firstRTF.Name = "firstRTF"
                    firstRTF.Width = formWid - 30
                    ' Five pixels less than the band, leaving a gap above the next label.
                    firstRTF.Height = textHei - 5
                    ' Non-empty values must be valid RTF markup because they are assigned to Rtf;
                    ' an empty value leaves the box blank.
                    If Not String.IsNullOrEmpty(firstUserValue) Then
                        firstRTF.Rtf = firstUserValue
                    End If
                    firstRTF.ScrollBars = RichTextBoxScrollBars.Vertical
                    firstRTF.ReadOnly = True

                    secondRTF = New RichTextBox()
                    secondRTF.Name = "secondRTF"
                    secondRTF.Width = formWid - 30
                    secondRTF.Height = textHei - 5
                    If Not String.IsNullOrEmpty(secondUserValue) Then
                        secondRTF.Rtf = secondUserValue
                    End If
                    secondRTF.ScrollBars = RichTextBoxScrollBars.Vertical
                    secondRTF.ReadOnly = True

                    tip.Controls.Add(firstRTF)
                    ' The first value starts at 9 + 40 + 20 = 69; the second starts at 69 +
                    ' textHei + 20, e.g. 149 with the default band.
                    firstRTF.Location = New Point(wDistanceXAnchor + 5, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height)
                    tip.Controls.Add(secondRTF)
                    secondRTF.Location = New Point(wDistanceXAnchor + 5, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height + textHei + labelSecondText.Height)
                Case "ratingField"
                    ' Both copies are disabled, so they only display the two values; ratingField
                    ' and processControl differ only in the scale they use and the transparent
                    ' background.
                    firstRSC = New RatingScaleControl(GuiParsing.GlobalControlsHolder.CurrentRatingScalePracticeToCheck)
                    firstRSC.BackColor = Color.Transparent
                    firstRSC.Name = "firstRSC"
                    firstRSC.Text = firstUserValue
                    firstRSC.Enabled = False

                    secondRSC = New RatingScaleControl(GuiParsing.GlobalControlsHolder.CurrentRatingScalePracticeToCheck)
                    secondRSC.BackColor = Color.Transparent
                    secondRSC.Name = "secondRSC"
                    secondRSC.Text = secondUserValue
                    secondRSC.Enabled = False

                    tip.Controls.Add(firstRSC)
                    firstRSC.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height)
                    tip.Controls.Add(secondRSC)
                    secondRSC.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height + textHei + labelSecondText.Height)
                Case "processControl"
                    firstRSC = New RatingScaleControl(GuiParsing.GlobalControlsHolder.CurrentRatingScaleProcessControlToCheck)
                    firstRSC.Name = "firstRSC"
                    firstRSC.Text = firstUserValue
                    firstRSC.Enabled = False

                    secondRSC = New RatingScaleControl(GuiParsing.GlobalControlsHolder.CurrentRatingScaleProcessControlToCheck)
                    secondRSC.Name = "secondRSC"
                    secondRSC.Text = secondUserValue
                    secondRSC.Enabled = False

                    tip.Controls.Add(firstRSC)
                    firstRSC.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height)
                    tip.Controls.Add(secondRSC)
                    secondRSC.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height + textHei + labelSecondText.Height)
                Case "EvidenceCombo"
                    firstEvidenceCombo = New EvidenceComboBoxControl()
                    firstEvidenceCombo.Name = "firstEvidenceCombo"
                    ' An empty value is displayed as "2".
                    If String.IsNullOrEmpty(firstUserValue) Then
                        firstEvidenceCombo.Text = "2"
                    Else
                        firstEvidenceCombo.Text = firstUserValue
                    End If
                    firstEvidenceCombo.Enabled = False

                    secondEvidenceCombo = New EvidenceComboBoxControl()
                    secondEvidenceCombo.Name = "secondEvidenceCombo"
                    If String.IsNullOrEmpty(secondUserValue) Then
                        secondEvidenceCombo.Text = "2"
                    Else
                        secondEvidenceCombo.Text = secondUserValue
                    End If
                    secondEvidenceCombo.Enabled = False

                    tip.Controls.Add(firstEvidenceCombo)
                    firstEvidenceCombo.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height)
                    tip.Controls.Add(secondEvidenceCombo)
                    secondEvidenceCombo.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height + textHei + labelSecondText.Height)
                Case "ApplicableCombo"
                    firstApplicableCombo = New ApplicableComboBoxControl()
                    firstApplicableCombo.Name = "firstApplicableCombo"
                    If String.IsNullOrEmpty(firstUserValue) Then
                        firstApplicableCombo.Text = "2"
                    Else
                        firstApplicableCombo.Text = firstUserValue
                    End If
                    firstApplicableCombo.Enabled = False

                    secondApplicableCombo = New ApplicableComboBoxControl()
                    secondApplicableCombo.Name = "secondApplicableCombo"
                    If String.IsNullOrEmpty(secondUserValue) Then
                        secondApplicableCombo.Text = "2"
                    Else
                        secondApplicableCombo.Text = secondUserValue
                    End If
                    secondApplicableCombo.Enabled = False

                    tip.Controls.Add(firstApplicableCombo)
                    firstApplicableCombo.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height)
                    tip.Controls.Add(secondApplicableCombo)
                    secondApplicableCombo.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height + textHei + labelSecondText.Height)

                Case "TextOnly"
                    firstTxt = New TextBox()
                    firstTxt.Name = "firstTxt"
                    firstTxt.Width = formWid - 30
                    firstTxt.Text = firstUserValue
                    firstTxt.Enabled = False

                    secondTxt = New TextBox()
                    secondTxt.Name = "secondTxt"
                    secondTxt.Width = formWid - 30
                    secondTxt.Text = secondUserValue
                    secondTxt.Enabled = False

                    tip.Controls.Add(firstTxt)
                    firstTxt.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height)
                    tip.Controls.Add(secondTxt)
                    secondTxt.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height + textHei + labelSecondText.Height)
                Case "Combobox"
                    firstCombo = New ComboBox()
                    firstCombo.Name = "firstCombo"
                    firstCombo.Width = formWid - 30

                    ' The value is added as the only item and put in SelectedText, so each combo
                    ' shows just that one entry.
                    firstCombo.Items.Add(firstUserValue)
                    firstCombo.SelectedText = firstUserValue
                    firstCombo.Enabled = False

                    secondCombo = New ComboBox()
                    secondCombo.Name = "secondCombo"
                    secondCombo.Width = formWid - 30

                    secondCombo.Items.Add(secondUserValue)
                    secondCombo.SelectedText = secondUserValue
                    secondCombo.Enabled = False

                    tip.Controls.Add(firstCombo)
                    firstCombo.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height)
                    tip.Controls.Add(secondCombo)
                    secondCombo.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height + textHei + labelSecondText.Height)
                Case "Checkbox"
                    firstCheck = New CheckBox()
                    firstCheck.Name = "firstCheck"
                    firstCheck.Width = 25
                    firstCheck.BackColor = Color.Transparent
                    ' Only the exact string "1" checks the box; any other text, including an empty
                    ' string, leaves it unchecked. A Nothing value would fail on Equals.
                    If firstUserValue.Equals("1") Then
                        firstCheck.Checked = True
                    End If
                    firstCheck.Enabled = False

                    secondCheck = New CheckBox()
                    secondCheck.Name = "secondCheck"
                    secondCheck.Width = 25
                    secondCheck.BackColor = Color.Transparent
                    If secondUserValue.Equals("1") Then
                        secondCheck.Checked = True
                    End If
                    secondCheck.Enabled = False

                    tip.Controls.Add(firstCheck)
                    firstCheck.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height)
                    tip.Controls.Add(secondCheck)
                    secondCheck.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height + textHei + labelSecondText.Height)
                Case "Option"
                    firstCtrl = New RadioButton()
                    firstCtrl.Name = "firstCtrl"
                    firstCtrl.Width = 25
                    firstCtrl.BackColor = Color.Transparent
                    ' Same "1" rule as the check boxes, applied to disabled radio buttons.
                    If firstUserValue.Equals("1") Then
                        firstCtrl.Checked = True
                    End If
                    firstCtrl.Enabled = False

                    secondCtrl = New RadioButton()
                    secondCtrl.Name = "secondCtrl"
                    secondCtrl.Width = 25
                    secondCtrl.BackColor = Color.Transparent
                    If secondUserValue.Equals("1") Then
                        secondCtrl.Checked = True
                    End If
                    secondCtrl.Enabled = False

                    tip.Controls.Add(firstCtrl)
                    firstCtrl.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height)
                    tip.Controls.Add(secondCtrl)
                    secondCtrl.Location = New Point(wDistanceXAnchor + 10, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height + textHei + labelSecondText.Height)
                ' Matches "AttributeRating"; both values are shown as percentages, or as the
                ' empty-rating text, in labels indented 30 pixels.
                Case wMergeHeader
                    firstValue = New Label()
                    firstValue.Name = "firstCtrl"
                    firstValue.Width = 100
                    firstValue.BackColor = Color.Transparent
                    Dim tempText As String = ""
                    ' Same text rule as the suggested popup, so "40" shows as "40 %".
                    If String.IsNullOrEmpty(firstUserValue) Then
                        tempText += My.Resources.suggestedRatingEmpty
                    Else
                        tempText = firstUserValue & " %"
                    End If
                    firstValue.Text = tempText

                    secondValue = New Label()
                    secondValue.Name = "secondCtrl"
                    secondValue.Width = 100
                    secondValue.BackColor = Color.Transparent
                    tempText = ""
                    If String.IsNullOrEmpty(secondUserValue) Then
                        tempText += My.Resources.suggestedRatingEmpty
                    Else
                        tempText = secondUserValue & " %"
                    End If
                    secondValue.Text = tempText

                    tip.Controls.Add(firstValue)
                    firstValue.Location = New Point(wDistanceXAnchor + 30, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height)
                    tip.Controls.Add(secondValue)
                    secondValue.Location = New Point(wDistanceXAnchor + 30, wDistanceYAnchor + labelHeader.Height + labelFirstText.Height + textHei + labelSecondText.Height)
            End Select

            ' ################################++################################################
            ' show the abort command
            buttonAbort = New Button()
            buttonAbort.Name = "btnAbort"
            buttonAbort.Width = 85
            buttonAbort.Height = 26
            buttonAbort.Text = My.Resources.btnAbort
            ' The buttons call the popup's own handlers, so the popup handles the result, not this
            ' class.
            AddHandler buttonAbort.Click, AddressOf tip.ABORT_Click
            tip.Controls.Add(buttonAbort)
            ' Bottom-right corner: with 250x210 this gives x = 250 - 85 - 10 = 155 and y = 210 -
            ' 26 - 9 = 175.
            buttonAbort.Location = New Point(formWid - buttonAbort.Width - wDistanceXAnchor, formHei - buttonAbort.Height - wDistanceYAnchor)
            ' Tracks the leftmost button placed so far, so the No button goes to its left.
            buttonCloseLeft = buttonAbort.Left
            ' show the combine command
            Select Case userFieldType
                ' Only RTF values get a Combine button; with width 640, Abort sits at 545 and
                ' Combine at 545 - 100 - 5 = 440.
                Case "RTF"
                    Dim buttonCombine As New Button()
                    buttonCombine.Name = "btnCombine"
                    buttonCombine.Width = 100
                    buttonCombine.Height = 26
                    buttonCombine.Text = My.Resources.btnCombine
                    AddHandler buttonCombine.Click, AddressOf tip.COMBINE_Click
                    tip.Controls.Add(buttonCombine)
                    buttonCombine.Location = New Point(buttonAbort.Left - buttonCombine.Width - 5, formHei - buttonCombine.Height - wDistanceYAnchor)
                    buttonCloseLeft = buttonCombine.Left
            End Select

            ' ################################++################################################

            ' show the NO-Button
            buttonNo = New Button()
            buttonNo.Name = "btnNo"
            buttonNo.Width = 50
            buttonNo.Height = 26
            buttonNo.Text = My.Resources.btnNo
            AddHandler buttonNo.Click, AddressOf tip.NO_Click
            tip.Controls.Add(buttonNo)
            ' Five pixels left of the leftmost button, e.g. 155 - 50 - 5 = 100 without Combine.
            buttonNo.Location = New Point(buttonCloseLeft - buttonNo.Width - 5, formHei - buttonNo.Height - wDistanceYAnchor)
            ' ################################++################################################

            ' show the YES-Button
            buttonYes = New Button()
            buttonYes.Name = "btnYes"
            buttonYes.Width = 50
            buttonYes.Height = 26
            buttonYes.Text = My.Resources.btnYes
            AddHandler buttonYes.Click, AddressOf tip.YES_Click
            tip.Controls.Add(buttonYes)
            ' Left of No, e.g. 100 - 50 - 5 = 45.
            buttonYes.Location = New Point(buttonNo.Left - buttonYes.Width - 5, formHei - buttonYes.Height - wDistanceYAnchor)
            ' ################################++################################################
            wHei = 23
            ' the text at the bottom of the tooltip
            labelOvertakeText = New Label()
            labelOvertakeText.Name = "lblText"
            labelOvertakeText.Width = formWid - 20
            labelOvertakeText.Height = wHei
            labelOvertakeText.BackColor = Color.Transparent
            labelOvertakeText.AutoSize = False
            ' Same prefix rule as above, but with an 18-character limit: longer prefixes become 15
            ' characters plus "..." before the colon is added.
            If String.IsNullOrEmpty(mergeOptions.PrefixMergeFile) Then
                labelOvertakeText.Text = My.Resources.mergeOvertakeValue
            Else
                Dim tempFirstLabel As String = mergeOptions.PrefixMergeFile
                If tempFirstLabel.Length > 18 Then
                    tempFirstLabel = tempFirstLabel.Substring(0, 15) & "..."
                End If
                If Not tempFirstLabel.EndsWith(":") Then
                    tempFirstLabel += ":"
                End If
                ' The shortened prefix is inserted into the resource template.
                labelOvertakeText.Text = String.Format(My.Resources.mergeOvertakeValueFrom, tempFirstLabel)
            End If
            tip.Controls.Add(labelOvertakeText)
            wTop = labelFirstText.Top + labelSecondText.Top

            ' Sits directly above the buttons, e.g. 210 - 26 - 23 - 9 = 152 for the default
            ' height.
            labelOvertakeText.Location = New Point(wDistanceXAnchor + 5, formHei - buttonAbort.Height - labelOvertakeText.Height - wDistanceYAnchor)
            labelOvertakeText.BringToFront()
            ' Returned unshown; the caller decides where the popup is anchored and shown.
            Return tip
        End Function

    End Class
End Namespace
