' A vertical percentage slider: the user sets a value from 0 to 100 either by dragging on a bar or
' by typing into a text box, and both paths end in TxtValue's TextChanged handler. That handler
' clamps the number, resizes the cover box, shows the matching rating step and saves the value
' through the tool operator. The bar is two picture boxes: PicValueBar is pinned at 100 pixels
' high and PicNegativValue covers its top, so one pixel is one percent and the uncovered part is
' the value. Dragging is gated by the moveValue flag, and focusing the text box highlights this
' slider, clears other sliders' borders and scrolls the pane to the slider's stored position. A
' warning icon with a tooltip appears while the entered value differs from the rating the operator
' suggests.
Imports log4net
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.MainWindowModule
Imports System.Drawing
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Forms
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Assessment.GlobalSettings
Imports Torrelio.QuestTool.Assessment.Assessment
Imports Torrelio.QuestTool.Assessment.Languages
Imports Torrelio.QuestTool.Constants

Namespace UserControls
''' <summary>
''' Other code finds sliders by looking up Me.Name in pnlFillin and in
''' AssessmentConfiguration.SliderPositions, so the control's Name must match those keys.
''' </summary>
Public Class SliderControl

    ''' <summary>
    ''' True while a drag is in progress; setValueOnBar ignores mouse moves unless it is set, and
    ''' TextChanged uses it to defer saving until the mouse button is released.
    ''' </summary>
    Private moveValue As Boolean
    ''' <summary>
    ''' Supplies the rating steps whose thresholds and colours displayStepInformation uses; when it
    ''' is Nothing, TextChanged neither shows step information nor saves.
    ''' </summary>
    Private ratingScaleAttribute As ProcessAttributeRatingScale

    'Object to display information, while entering values into bar
    Private LblInfo As Label

    'Variables to control if entered value in the bar is within current detection range
    Private currentUpper As Double
    ''' <summary>
    ''' Cached inclusive range of the step last matched; -1 for both means no step has matched yet.
    ''' </summary>
    Private currentLower As Double

    Private paText As String
    Private paAcr As String
    ''' <summary>
    ''' Read by other sliders' showBorder to decide whether they must clear this slider's highlight.
    ''' </summary>
    Private borderActive As Boolean = False
    ''' <summary>
    ''' When False, value changes update only the display and no SaveProcessAttributeUserValue call
    ''' is made anywhere in the class.
    ''' </summary>
    Private SCUserValueShouldBeSaved As Boolean = True

    'every slider know its parent operator
    Private toolOperator As IQuestToolOperator

    ''' <summary>
    ''' MainWindow.FillinContent must already exist, because the info label is added to its panel,
    ''' and iconFilePath must point to a loadable icon file.
    ''' </summary>
    Public Sub New(ByRef ratingAttribute As ProcessAttributeRatingScale, ByRef questToolOperator As IQuestToolOperator, sliderText As String, sliderAcr As String, iconFilePath As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Eine Initialisierung finden Sie nach dem InitializeComponent()-Aufruf.
        'Halt das Control ohne Flickern dort wo es ist. 
        Dim styles As ControlStyles = ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer
        ' Painting everything into a double buffer keeps the bar from flickering while the cover
        ' height changes on every mouse move.
        Me.SetStyle(styles, True)

        ' Bound to ColorManager's font object, so changing FontSlider there restyles the slider
        ' without further code.
        Me.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "FontSlider"))

        LblSliderNumber.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "FontSliderAcr"))

        ' A cover as tall as the bar shows the value 0 as an empty bar.
        PicNegativValue.Height = PicValueBar.Height
        ' This fires TextChanged, but toolOperator is still Nothing at this point, so the handler
        ' does nothing; the operator must be assigned after this line for that to hold.
        TxtValue.Text = 0

        ratingScaleAttribute = ratingAttribute

        'Configure Info label for RatingSteps
        LblInfo = New Label()
        LblInfo.AutoSize = True
        LblInfo.Visible = False

        ' The label lives in the fill-in panel rather than inside this control so it can extend
        ' past the slider's bounds; its position is therefore computed from Me.Left and Me.Top.
        MainWindow.FillinContent.pnlFillin.Controls.Add(LblInfo)

        ' The -1 sentinel forces the first displayStepInformation call to scan the steps.
        currentUpper = -1
        currentLower = -1

        LblPercent.Text = My.Resources.guiTextPercentCharacter

        'remember my tool operator 
        toolOperator = questToolOperator

        'Get smaller icon and set slider text and acronym
        Dim sliderIcon As Icon = New Icon(iconFilePath)
        Me.PicBoxIcon.Image = sliderIcon.ToBitmap()
        ' ToBitmap produced a separate bitmap, so the icon itself can be released here.
        sliderIcon.Dispose()
        paText = sliderText
        paAcr = sliderAcr

        'Create warning object
        Dim warningIconPath = ImageNameConstants.getImagePath("warning.png")
        
        'Restore background (hidden by image)
        picBoxWarningIcon.BackgroundImage = New System.Drawing.Bitmap(13, 13)
        Dim warningGraphics As Graphics = Graphics.FromImage(picBoxWarningIcon.BackgroundImage)
        ' Copies the 13x13 region of the slider icon that starts at (19, 20) into the warning
        ' box's background, so the transparent parts of the warning image show icon pixels instead
        ' of a blank square.
        warningGraphics.DrawImage(PicBoxIcon.Image, New Point(-19, -20))
        warningGraphics.Dispose()

        'Restore Image
        Dim bmp = New Bitmap(warningIconPath)
        picBoxWarningIcon.Image = bmp

        picBoxWarningIcon.Visible = False

        'Show sliderAcronym and sliderText
        BtnSliderBackGround.Controls.Add(Me.PicBoxPAText) ' picture box to draw PA text rotated
        PicBoxPAText.Left = 2
        PicBoxPAText.Top = 6
        ' Leaves 20 pixels at the bottom of the background button for the acronym label.
        PicBoxPAText.Height = BtnSliderBackGround.Height - 20

        'Show sliderName
        BtnSliderBackGround.Controls.Add(Me.LblSliderNumber) ' label to draw slider name
        LblSliderNumber.Text = paAcr
        ' Right-aligned with a 2-pixel margin and bottom-aligned inside the background button.
        LblSliderNumber.Left = BtnSliderBackGround.Width - LblSliderNumber.Width - 2
        LblSliderNumber.Top = BtnSliderBackGround.Height - LblSliderNumber.Height


    End Sub
    ''' <summary>
    ''' Clicking the icon, text or acronym forwards focus to the text box, which triggers the border
    ''' highlight and scrolling in TxtValue_GotFocus.
    ''' </summary>
    Private Sub PicBoxPAText_Click(sender As Object, e As EventArgs) Handles PicBoxPAText.Click
        TxtValue.Focus()
    End Sub
    Private Sub LblSliderNumber_Click(sender As Object, e As EventArgs) Handles LblSliderNumber.Click
        TxtValue.Focus()
    End Sub
    Private Sub PicBoxPAText_Paint(sender As Object, e As PaintEventArgs) Handles PicBoxPAText.Paint
        Dim sf As New StringFormat

        ' Moving the origin to the bottom-left and rotating by 270 degrees makes the text run
        ' upwards along the box's height.
        e.Graphics.TranslateTransform(0, PicBoxPAText.Height)
        e.Graphics.RotateTransform(270)

        e.Graphics.DrawString(paText, ColorManager.Instance.FontTool.FontSliderPAText, Brushes.DarkBlue, 1.0F, 1.0F)
    End Sub
    Private Sub LblSliderNumber_Paint(sender As Object, e As PaintEventArgs) Handles LblSliderNumber.Paint
        ' Text and alignment are reapplied on each paint, so a value set through SliderAcr shows
        ' without a separate update call.
        LblSliderNumber.Text = paAcr
        LblSliderNumber.Left = BtnSliderBackGround.Width - LblSliderNumber.Width - 2
        LblSliderNumber.Top = BtnSliderBackGround.Height - LblSliderNumber.Height
    End Sub

    ''' <summary>
    ''' Starts the drag, shows the info label and applies the click position at once; focusing the
    ''' background button then hands focus on to TxtValue through its GotFocus handler.
    ''' </summary>
    Private Sub PicValueBar_MouseDown(sender As Object, e As MouseEventArgs) Handles PicValueBar.MouseDown
        moveValue = True
        LblInfo.Visible = True

        If e.Y <> PicValueBar.Height Then
        End If

        setValueOnBar(sender, e)
        BtnSliderBackGround.Focus()
    End Sub
    Private Sub PicNegativValue_MouseDown(sender As Object, e As MouseEventArgs) Handles PicNegativValue.MouseDown
        moveValue = True
        LblInfo.Visible = True
        setValueOnBar(sender, e)
        BtnSliderBackGround.Focus()
    End Sub

    Private Sub PicValueBar_MouseMove(sender As Object, e As MouseEventArgs) Handles PicValueBar.MouseMove
        setValueOnBar(sender, e)
    End Sub
    Private Sub PicNagativValue_MouseMove(sender As Object, e As MouseEventArgs) Handles PicNegativValue.MouseMove
        setValueOnBar(sender, e)
    End Sub

    Private Sub PicValueBar_MouseUp(sender As Object, e As MouseEventArgs) Handles PicValueBar.MouseUp
        ' Ends the drag and stores the final value, since TextChanged skips saving while a drag
        ' runs without Ctrl held.
        moveValue = False
        LblInfo.Visible = False
        If e.Y <> PicValueBar.Height Then
            toolOperator.ResetCheckBoxRatings()
        End If

        Dim enteredValue As String = TxtValue.Text
        ' The "?" placeholder is not numeric, so it is stored as an empty value.
        If Not IsNumeric(enteredValue) Then
            enteredValue = ""
        End If

        If UserValueShouldBeSaved Then
            toolOperator.SaveProcessAttributeUserValue("ratingPercentPractice", enteredValue, Me.Name)
            toolOperator.CurrentAssessmentUserValueChanged = True
        End If
    End Sub
    Private Sub PicNegativValue_MouseUp(sender As Object, e As MouseEventArgs) Handles PicNegativValue.MouseUp
        moveValue = False
        LblInfo.Visible = False
        If e.Y <> PicValueBar.Height Then
            toolOperator.ResetCheckBoxRatings()
        End If

        Dim enteredValue As String = TxtValue.Text
        If Not IsNumeric(enteredValue) Then
            enteredValue = ""
        End If

        If UserValueShouldBeSaved Then
            toolOperator.SaveProcessAttributeUserValue("ratingPercentPractice", enteredValue, Me.Name)
            toolOperator.CurrentAssessmentUserValueChanged = True
        End If
    End Sub

    ''' <summary>
    ''' The getter returns the raw text, which may be "?".
    ''' </summary>
    Public Property Percentage() As String
        Get
            Return TxtValue.Text
        End Get
        Set(value As String)
            ' Null, empty or negative input displays "?"; other text goes through CInt, so a
            ' non-numeric string raises InvalidCastException to the caller. The save below passes
            ' the argument as given, not the displayed text.
            If String.IsNullOrEmpty(value) Then
                TxtValue.Text = "?"
            ElseIf CInt(value) < 0 Then
                TxtValue.Text = "?"
            Else
                TxtValue.Text = value
            End If
            If UserValueShouldBeSaved Then
                toolOperator.SaveProcessAttributeUserValue("ratingPercentPractice", value, Me.Name)
            End If

        End Set
    End Property

    Public ReadOnly Property IsBorderActive() As Boolean
        Get
            Return borderActive
        End Get
    End Property
    Public Property SliderText() As String
        Get
            Return paText
        End Get
        Set(value As String)
            paText = value
        End Set
    End Property

    Public Property SliderAcr() As String
        Get
            Return paAcr
        End Get
        Set(value As String)
            paAcr = value
        End Set
    End Property

    ''' <summary>
    ''' Checked before every save call in this class.
    ''' </summary>
    Public Property UserValueShouldBeSaved() As Boolean
        Get
            Return SCUserValueShouldBeSaved
        End Get
        Set(value As Boolean)
            SCUserValueShouldBeSaved = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the mouse Y to a value: with the bar at 100 pixels, Y = 30 gives a 30-pixel cover and
    ''' the value 70. A Y outside 0 to bar height is ignored, so dragging beyond the bar keeps the
    ''' last value. Setting TxtValue.Text hands clamping and saving on to TextChanged.
    ''' </summary>
    Private Sub setValueOnBar(sender As Object, e As EventArgs)
        If moveValue Then

            Dim m As MouseEventArgs = CType(e, MouseEventArgs)
            Dim value As Integer
            If m.Location.Y >= 0 And m.Location.Y <= PicValueBar.Height Then
                PicNegativValue.Height = m.Location.Y
                value = PicValueBar.Height - m.Location.Y
                TxtValue.Text = value
                Me.displayStepInformation(value) 'Show RatingStep Information and set color of PicValueBar
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does nothing while the value stays inside the cached step range. Otherwise it takes the
    ''' first step, in order, whose inclusive thresholds contain the value. If no step matches, the
    ''' colours, label and cache stay as they were. Example: the cache is 0–15 and the value is 20,
    ''' so it rescans, matches a 16–50 step and caches 16 and 50.
    ''' </summary>
    Private Sub displayStepInformation(value As Integer)

        'Check if we need to display info
        If currentUpper = -1 And currentLower = -1 Or value > currentUpper Or value < currentLower Then

            'If yes, then...go through every ratingStep and look which lies inside current value
            For i As Integer = 0 To ratingScaleAttribute.StepAmount - 1
                Dim scaleStep As RatingScaleStepAtt = CType(ratingScaleAttribute.RatingScaleSteps.RatingStep(i), RatingScaleStepAtt)

                If value <= CDbl(scaleStep.UpperThreshold) And value >= CDbl(scaleStep.LowerThreshold) Then

                    'Set Current Detection Borders
                    currentUpper = CType(scaleStep.UpperThreshold, Double)
                    currentLower = CType(scaleStep.LowerThreshold, Double)

                    ' The bar uses the step colour fully opaque, while the label below gets the
                    ' same colour with alpha 100 as a translucent tint.
                    Me.PicValueBar.BackColor = Color.FromArgb(255, CType(scaleStep, RatingStep).StepColors.StepBackColor.Red, CType(scaleStep, RatingStep).StepColors.StepBackColor.Green, CType(scaleStep, RatingStep).StepColors.StepBackColor.Blue)

                    'Set Font- and Backcolor for Info Label
                    Me.LblInfo.ForeColor = Color.FromArgb(255, CType(scaleStep, RatingStep).StepColors.StepForeColor.Red, CType(scaleStep, RatingStep).StepColors.StepForeColor.Green, CType(scaleStep, RatingStep).StepColors.StepForeColor.Blue)
                    Me.LblInfo.BackColor = Color.FromArgb(100, CType(scaleStep, RatingStep).StepColors.StepBackColor.Red, CType(scaleStep, RatingStep).StepColors.StepBackColor.Green, CType(scaleStep, RatingStep).StepColors.StepBackColor.Blue)

                    'Get language-dependent RatingStep Text
                    Dim stepNameLang As Lang = CType(CType(CType(scaleStep, RatingStep).Name, Hashtable).Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Lang)
                    Me.LblInfo.Text = stepNameLang.ContentList.LangText


                    Me.LblInfo.Left = Me.Left + PicValueBar.Left + PicValueBar.Width + 3
                    ' For a 16–50 step: 50 - CInt(34 / 2) = 33, and 100 - 33 = 67 pixels below the
                    ' bar top, which is the 33 % mark.
                    Me.LblInfo.Top = Me.Top + PicNegativValue.Top + (PicValueBar.Height - (currentUpper - CInt((currentUpper - currentLower) / 2))) 'Vertically centered to his interval on PicValueBar

                    'If Info label lies outside the PicFillIn, then draw it inside
                    If LblInfo.Left + LblInfo.Width >= MainWindow.FillinContent.PicFillIn.Left Then
                        ' Flips the label to the left side of the bar when its right edge would
                        ' reach PicFillIn.
                        LblInfo.Left = Me.Left + PicValueBar.Left - LblInfo.Width
                    End If

                    LblInfo.BringToFront()
                    Exit For

                End If

            Next

        End If
    End Sub
    ''' <summary>
    ''' Entering with Ctrl held starts a drag without a click, and TextChanged then saves each
    ''' intermediate value because Ctrl is down.
    ''' </summary>
    Private Sub PicNegativValue_MouseEnter(sender As Object, e As EventArgs) Handles PicNegativValue.MouseEnter
        Me.Cursor = Cursors.Hand
        If Control.ModifierKeys.Equals(Keys.Control) Then
            moveValue = True
        End If
    End Sub
    Private Sub PicNegativeValue_MouseLeave(sender As Object, e As EventArgs) Handles PicNegativValue.MouseLeave
        Me.Cursor = Cursors.Default
        ' Leaving the box stops further mouse moves from changing the value.
        moveValue = False
    End Sub
    Private Sub PicValueBar_MouseEnter(sender As Object, e As EventArgs) Handles PicValueBar.MouseEnter
        Me.Cursor = Cursors.Hand
        If Control.ModifierKeys.Equals(Keys.Control) Then
            moveValue = True
        End If
    End Sub
    Private Sub PicValueBar_MouseLeave(sender As Object, e As EventArgs) Handles PicValueBar.MouseLeave
        Me.Cursor = Cursors.Default
        moveValue = False
    End Sub
    ''' <summary>
    ''' Pins the bar at 100 pixels so the pixel-to-percent mapping holds, and keeps the cover from
    ''' growing taller than the bar.
    ''' </summary>
    Private Sub SliderControl_SizeChanged(sender As Object, e As EventArgs) Handles PicValueBar.SizeChanged
        PicValueBar.Height = 100
        If PicNegativValue.Height > PicValueBar.Height Then
            PicNegativValue.Height = PicValueBar.Height
        End If
    End Sub
    Private Sub TxtValue_GotFocus(sender As Object, e As EventArgs) Handles TxtValue.GotFocus
        elementFocused()
        ' Selecting all the text lets a new number replace the old one.
        TxtValue.SelectAll()
    End Sub
    Private Sub TxtValue_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TxtValue.MouseDown
        TxtValue.SelectAll()
    End Sub
    Private Sub TxtValue_LostFocus(sender As Object, e As EventArgs) Handles TxtValue.LostFocus
        ' Red text marks an out-of-range or non-numeric entry; focus is pulled back, so the user
        ' cannot leave the box until it is corrected. An empty box becomes "?".
        If TxtValue.ForeColor = Color.Red Then
            TxtValue.Focus()
        Else
            TxtValue.ForeColor = Color.Black
            If String.IsNullOrEmpty(TxtValue.Text) Then
                TxtValue.Text = "?"
            End If
        End If

    End Sub

    Private Sub TxtValue_TextChanged(sender As Object, e As EventArgs) Handles TxtValue.TextChanged
        If Not (toolOperator Is Nothing) Then
            ' Because of AndAlso, ResetCheckBoxRatings is only called when the text is not "?" or
            ' the box has focus; for example, an unfocused box set to "?" by code skips the call.
            ' Its Boolean result decides whether the label is hidden.
            If (Not (TxtValue.Text.Equals("?")) Or TxtValue.Focused) AndAlso toolOperator.ResetCheckBoxRatings() Then
                LblInfo.Visible = False
                Logger.log(Me).Debug("Reset check box rating called by textChanged")
            End If

            Try 'Check if TextBox is empty
                If String.IsNullOrEmpty(TxtValue.Text) Or TxtValue.Text.Equals("?") Then
                    TxtValue.ForeColor = Color.Black
                    Dim value As String = ""

                    If UserValueShouldBeSaved Then
                        toolOperator.SaveProcessAttributeUserValue("ratingPercentPractice", value, Me.Name)
                    End If

                    ' An empty entry shows the bar as empty.
                    PicNegativValue.Height = PicValueBar.Height - 0

                Else 'Else Check if TextBox contains numeric value

                    Dim value As String = TxtValue.Text
                    If IsNumeric(value) Then

                        Dim numValue As Integer = CInt(value.ToString())
                        ' Only the bar height is clamped; the text stays as typed. For example,
                        ' "150" stays in the box in red while the cover drops to 0, and "-3" draws
                        ' the bar as 0.
                        If numValue > 100 Then
                            numValue = 100
                            TxtValue.ForeColor = Color.Red
                        ElseIf numValue < 0 Then
                            numValue = 0
                            TxtValue.ForeColor = Color.Red
                        Else
                            TxtValue.ForeColor = Color.Black
                        End If

                        PicNegativValue.Height = PicValueBar.Height - numValue 'If entered value was numeric then calculate new height for PicNegativeValue

                        If Not (ratingScaleAttribute Is Nothing) Then 'If an slider lies on an process attribute picture

                            Me.displayStepInformation(numValue)
                            ' Saves when no drag is running or when the drag runs with Ctrl held;
                            ' otherwise the MouseUp handlers save the final value. The text is
                            ' saved as typed.
                            If Not moveValue Or (moveValue And Control.ModifierKeys.Equals(Keys.Control)) Then
                                If UserValueShouldBeSaved Then
                                    toolOperator.SaveProcessAttributeUserValue("ratingPercentPractice", TxtValue.Text, Me.Name)
                                    toolOperator.CurrentAssessmentUserValueChanged = True
                                End If
                            End If
                        End If
                    Else
                        TxtValue.ForeColor = Color.Red
                    End If
                End If

            Catch ex As InvalidCastException
                ' A failed conversion is shown the same way as any other invalid entry.
                TxtValue.ForeColor = Color.Red
            End Try

            ' Any text change re-evaluates the warning icon against the suggested rating.
            Me.checkForSuggestedInfo()
            ToolTipHandling.closeSuggestedForm(False)
        End If
    End Sub

    ''' <summary>
    ''' The button only forwards focus, so keyboard focus always ends in the text box.
    ''' </summary>
    Private Sub BtnSliderBackGround_GotFocus(sender As Object, e As EventArgs) Handles BtnSliderBackGround.GotFocus
        TxtValue.Focus()

    End Sub
    Private Sub BtnSliderBackGround_LostFocus(sender As Object, e As EventArgs) Handles BtnSliderBackGround.LostFocus
    End Sub

    Public Sub hideBorder()
        borderActive = False
        PanelBorderRight.Visible = False
        PanelBottom.Visible = False
        PanelBorderLeft.Visible = False
        PanelBorderTop.Visible = False
    End Sub

    ''' <summary>
    ''' Highlights this slider and clears any other slider that still has its border active, so at
    ''' most one of the sliders listed in SliderPositions is highlighted. Every key in
    ''' SliderPositions must name a SliderControl in pnlFillin.
    ''' </summary>
    Sub showBorder()
        borderActive = True
        PanelBorderRight.Visible = True
        PanelBottom.Visible = True
        PanelBorderLeft.Visible = True
        PanelBorderTop.Visible = True

        Dim sliderPair As DictionaryEntry
        For Each sliderPair In AssessmentConfiguration.SliderPositions
            Dim takenSlider As SliderControl = CType(MainWindow.FillinContent.pnlFillin.Controls.Item(CType(sliderPair.Key, String)), SliderControl)
            If Not (CType(sliderPair.Key, String).Equals(Me.Name)) Then
                If takenSlider.IsBorderActive Then
                    takenSlider.hideBorder()
                    ' Repaints at once so the removed border disappears without waiting for the
                    ' next paint.
                    takenSlider.Refresh()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scrolls so the slider sits 20 pixels below the top of the view. Example: a stored position
    ''' of 300 gives a scroll value of 280; a stored position of 15 gives -5 and scrolls to 0. If
    ''' the unreduced position exceeds the scroll bar's Maximum, Maximum is used instead.
    ''' </summary>
    Private Sub elementFocused()
        showBorder()
        'Scroll to Slider-Position
        Dim savedMargin As Integer = CType(AssessmentConfiguration.SliderPositions.Item(Me.Name), Integer)
        savedMargin -= 20

        Dim sliderPicPicInfoNotePane As PictureBox = FillInGui.ActivePicInfoNotesPane

        Dim scrollBar As VScrollBar = FillInGui.ActiveScrollBarPicInfoNotesPane
        If savedMargin > 0 Then
            'We will set the margin 20 pixels above the slider, because user can see the context
            If CType(AssessmentConfiguration.SliderPositions.Item(Me.Name), Integer) > scrollBar.Maximum Then
                scrollBar.Value = scrollBar.Maximum
            Else
                scrollBar.Value = savedMargin
            End If
        Else
            scrollBar.Value = 0
        End If

        ' Moves the pane up by the scroll amount.
        sliderPicPicInfoNotePane.Top = 0 - scrollBar.Value
    End Sub
    Private Sub PicBoxIcon_Click(sender As Object, e As EventArgs) Handles PicBoxIcon.Click
        TxtValue.Focus()
    End Sub
    Private Sub showSuggestedInfo(percent As String)
        Me.picBoxWarningIcon.Visible = True
        ' Clearing first leaves only the new message on the tooltip.
        Me.pSuggestedToolTip.RemoveAll()

        Dim message As String = ""

        ' Set according to language
        If String.IsNullOrEmpty(percent) Then
            message = My.Resources.suggestedRatingEmpty
        Else
            message = percent + " %"
        End If

        ' The first placeholder takes the acronym and text, and the second takes the percent or
        ' the text for an empty suggestion.
        message = String.Format(My.Resources.suggestedRatingToolTip, Me.SliderAcr + " " + Me.SliderText, message)

        Me.pSuggestedToolTip.SetToolTip(picBoxWarningIcon, message)
    End Sub

    Private Sub hideSuggestedInfo()
        Me.picBoxWarningIcon.Visible = False
        Me.pSuggestedToolTip.RemoveAll()
    End Sub

    Private pSuggestedToolTip As New System.Windows.Forms.ToolTip
    Private Sub picBoxWarningIcon_Click(sender As Object, e As EventArgs) Handles picBoxWarningIcon.Click

        Dim alreadyShown As Boolean = False

        ' Focuses the text box, opens the suggested-rating display, then rechecks whether the icon
        ' should stay.
        Me.PicBoxIcon_Click(Nothing, Nothing)
        ToolTipHandling.showSuggestedRating(Me.Name)
        Me.checkForSuggestedInfo()

    End Sub
    Public Sub checkForSuggestedInfo()
        Dim suggestedPercent As String = toolOperator.getAttributeRatingBySliderId(Me.Name)

        ' And binds before OrElse. The icon hides when there is no suggestion and the value is
        ' "?", or when the text exactly matches the suggestion; "50" and "050" count as different.
        ' For example, no suggestion with the text "40" shows the icon with the empty-suggestion
        ' message.
        If String.IsNullOrEmpty(suggestedPercent) And Me.Percentage.Equals("?") OrElse Me.Percentage.Equals(suggestedPercent) Then
            Me.hideSuggestedInfo()

        Else
            showSuggestedInfo(suggestedPercent)
        End If
    End Sub
End Class
End Namespace
