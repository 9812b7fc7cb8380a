' Shows a rating scale as a row of small buttons, one per step, and lets the user choose at most
' one step at a time. Each of the two constructors builds and lays out the buttons for its kind of
' scale and stores that scale in its own field, and the field that is set decides how highliteStep
' reads the steps later. A mouse click or the Space key goes through highliteEvent to
' highliteStep, which recolors the buttons and records the choice, and then ValueChanged is
' raised. The choice is kept as the chosen step's localized name, which is also the button's Name,
' so Text, Enabled and highliteStep all find the chosen button by comparing names. Callers read
' the choice back as a button index through Text, or as the step's numeric value through
' RatingValue.
Namespace UserControls
''' <summary>
''' <para>Displays and handles buttons indicating rating steps/scalesteps used in attribute rating</para>
''' </summary>
Public Class RatingScaleControl
    Inherits System.Windows.Forms.UserControl

    '#Region "Control variables"
    Private RSCScale As Torrelio.QuestTool.Assessment.GlobalSettings.IRatingScale
    ''' <summary>
    ''' Set only by the attribute-scale constructor. highliteStep uses it only when RSCScale is
    ''' Nothing.
    ''' </summary>
    Private RSCAttrScale As Torrelio.QuestTool.Assessment.GlobalSettings.ProcessAttributeRatingScale
    ''' <summary>
    ''' Holds the last result of the Text getter. The getter rebuilds it on every read.
    ''' </summary>
    Private RSCText As String
    ''' <summary>
    ''' Localized name of the chosen step, compared with button names. It is "" after a clear and
    ''' Nothing before the first selection.
    ''' </summary>
    Private RSCchosenStep As String
    ''' <summary>
    ''' Numeric value of the chosen step. It is -1 after a clear and 0, the Double default, until
    ''' something sets it.
    ''' </summary>
    Private RSCchosenStepValue As Double
    '#End Region

    ''' <summary>
    ''' <para>Gets if base rating step is chosen </para>
    ''' </summary>
    ''' <value>Gets number index of chosen rating step</value>
    Public Overrides Property Text() As String
        Get
            Dim counter As Integer
            Dim newChoice As Control.ControlCollection
            Dim newButton As Button
            ' Turns the chosen name back into a position by scanning the child buttons in order.
            ' It returns "-1" when no Name matches, which includes the time before any selection,
            ' because String.Equals with Nothing is false.
            RSCText = "-1"
            newChoice = Me.Controls
            For counter = 0 To newChoice.Count - 1
                'Get Current RScale Button
                newButton = newChoice.Item(counter)
                ' The position equals the step index because the constructors add exactly one
                ' button per step, in step order.
                If newButton.Name.Equals(RSCchosenStep) Then
                    RSCText = CStr(counter)

                    Exit For
                End If
            Next
            Return RSCText
        End Get
        Set(ByVal Value As String)
            ' Value is a step index written as text, the same form the getter returns.
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Clearing passes a throwaway button named "" to highliteStep, which then repaints
            ' every real button as unselected as long as no step's localized name is empty. The
            ' name and value are reset here by hand because highliteStep only sets them when a
            ' step matches.
            If String.IsNullOrEmpty(Value) Or (Value.Equals("-1")) Then
                Dim newButton As New Button
                newButton.Name = ""
                highliteStep(newButton)
                RSCchosenStep = newButton.Name
                RSCchosenStepValue = -1
            Else
                ' CInt throws for text that is not a number, and Item throws for an index outside
                ' the buttons. highliteStep then sets the chosen value and the colors. Unlike a
                ' click, setting Text raises no ValueChanged.
                Dim newButton As Button = Me.Controls.Item(CInt(Value))
                RSCchosenStep = newButton.Name
                highliteStep(newButton)
            End If
        End Set
    End Property
    ''' <summary>
    ''' <para>Gets the double value of a rating step.</para>
    ''' <para>In rating scales a rating could be measured in value types e.g. 0,5,...15.</para>
    ''' </summary>
    ''' <value></value>
    ''' <returns>The value of the chosen rating step</returns>
    Public ReadOnly Property RatingValue() As Double
        Get
            ' After a selection this is the chosen step's own Value converted to Double, for
            ' example 5 for a step whose Value is 5.
            Return RSCchosenStepValue
        End Get
    End Property

    ''' <summary>
    ''' <para>Enables or disables the rating Step </para>
    ''' </summary>
    ''' <value>Gets or sets the Button's state </value>
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' Overloads hides the base Enabled instead of overriding it, so the recoloring below
            ' runs only when the property is set through a RatingScaleControl reference.
            MyBase.Enabled = Value

            Dim alphaRecolor As Integer
            Dim fontRecolor As Integer
            Dim blueFont As Integer
            Dim redBack As Integer
            Dim greenBack As Integer
            Dim blueBack As Integer
            Dim A As Color
            Dim A1 As Color
            ' When enabled, unselected steps use a back-color alpha of 40 and gray text at 196.
            ' When disabled they use a fainter alpha of 25 and white text. For example, a red step
            ' with back color 200,0,0 becomes ARGB 25,200,0,0 while disabled.
            alphaRecolor = 40 'if activ
            fontRecolor = 196 'if activ
            If Value = False Then
                alphaRecolor = 25 'if inactiv
                fontRecolor = 255 'if inactiv
            End If
            ' Only instances built from an IRatingScale are recolored here. For the
            ' attribute-scale constructor RSCScale stays Nothing, so the buttons keep the colors
            ' they already have.
            If RSCScale IsNot Nothing Then
                For RSCounter As Integer = 0 To RSCScale.StepAmount - 1
                    Dim newStep As Torrelio.QuestTool.Assessment.GlobalSettings.RatingScaleStep =
                                CType(RSCScale.RatingScaleSteps.RatingStep(RSCounter), Torrelio.QuestTool.Assessment.GlobalSettings.RatingScaleStep)
                    'Check if Language is in the right language, if not use an available system language
                    Dim currentLang As Torrelio.QuestTool.Assessment.Languages.Lang

                    currentLang = CType(newStep.Name.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
                    If currentLang Is Nothing Then
                        currentLang = CType(newStep.Name.Item(AssessmentConfiguration.SystemAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
                    End If
                    '*************** ADD ATTRIBUTES TO BUTTON **********************
                    Dim newButton As Button = CType(Me.Controls(RSCounter), Windows.Forms.Button)
                    ' Button i is paired with step i. The chosen step keeps its full-opacity step
                    ' colors whether the control is enabled or disabled.
                    If currentLang.ContentList.LangText.Equals(RSCchosenStep) Then
                        blueBack = newStep.StepColors.StepBackColor.Blue
                        greenBack = newStep.StepColors.StepBackColor.Green
                        redBack = newStep.StepColors.StepBackColor.Red

                        newButton.BackColor = Color.FromArgb(255, redBack, greenBack, blueBack)
                        blueFont = newStep.StepColors.StepForeColor.Blue
                        ' The fore color's red and green go into the variables used for the back
                        ' color, and its blue goes into blueFont, so the result is exactly the
                        ' step's fore color.
                        greenBack = newStep.StepColors.StepForeColor.Green
                        redBack = newStep.StepColors.StepForeColor.Red


                        newButton.ForeColor = Color.FromArgb(255, redBack, greenBack, blueFont)
                    Else 'Color Selection
                        blueBack = newStep.StepColors.StepBackColor.Blue
                        greenBack = newStep.StepColors.StepBackColor.Green
                        redBack = newStep.StepColors.StepBackColor.Red

                        'Add Attributes to Button 
                        A = Color.FromArgb(alphaRecolor, redBack, greenBack, blueBack)
                        newButton.BackColor = A
                        A1 = Color.FromArgb(255, fontRecolor, fontRecolor, fontRecolor)
                        newButton.ForeColor = A1

                    End If
                Next
            End If

        End Set
    End Property

    ''' <summary>
    ''' <para>Initializes a new instance of RatingScaleControl </para>
    ''' </summary>
    ''' <param name="scale"> Determines RatingScale </param>
    Public Sub New(ByVal scale As Torrelio.QuestTool.Assessment.GlobalSettings.IRatingScale)
        MyBase.New()
        If scale Is Nothing Then
            Throw New ArgumentNullException("scale")
        End If
        InitializeComponent()

        ' The control's font follows the FontRatingScale property of the shared font settings
        ' through data binding. Each button is bound the same way further down.
        DataBindings.Add(New System.Windows.Forms.Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance().FontTool, "FontRatingScale"))

        'Setting Button controls
        Dim cstyle As ControlStyles
        cstyle = ControlStyles.AllPaintingInWmPaint Or
            ControlStyles.UserPaint Or
            ControlStyles.OptimizedDoubleBuffer
        Me.SetStyle(cstyle, True)

        ' Only RSCScale is set here and RSCAttrScale stays Nothing. That choice sends highliteStep
        ' into its first branch and lets Enabled recolor the buttons.
        Me.RSCScale = scale
        'Load RatingScaleSteps
        Dim newButton As Button
        Dim newRatingStep As Torrelio.QuestTool.Assessment.GlobalSettings.RatingStep
        Dim newRatingText As Torrelio.QuestTool.Assessment.Languages.Lang
        Dim newRatingAcronym As Torrelio.QuestTool.Assessment.Languages.Lang
        ' One button is added per step, in step order, so the index in Me.Controls equals the step
        ' index. Text, Enabled and highliteStep all depend on this, and the layout below reads the
        ' previous button by the same index.
        For RSCounter As Integer = 0 To scale.StepAmount - 1
            newRatingStep = CType(scale.RatingScaleSteps.RatingStep(RSCounter), Torrelio.QuestTool.Assessment.GlobalSettings.RatingStep)
            newButton = New Button
            newButton.DataBindings.Add(New System.Windows.Forms.Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance().FontTool, "FontRatingScale"))
            newButton.FlatStyle = FlatStyle.Popup
            Dim boldRatingButton As System.Drawing.Font = New System.Drawing.Font(newButton.Font, System.Drawing.FontStyle.Bold)
            newButton.Font = boldRatingButton

            'Check if Language is in the right language, if not use an available system language
            newRatingText = CType(newRatingStep.Name.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
            If newRatingText Is Nothing Then
                newRatingText = CType(newRatingStep.Name.Item(AssessmentConfiguration.SystemAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
            End If
            ' The localized step name becomes the button's Name, using the current assessment
            ' language first and the system language as a fallback. This name is the key every
            ' selection match uses and is also the tooltip text, while the button face shows the
            ' shorter acronym.
            newButton.Name = newRatingText.ContentList.LangText
            'Only the first button in ratingscale is a tab stop
            newButton.Size = New Size(19, 19)
            ' Every button after the first is taken out of the tab order, so tabbing reaches the
            ' scale once. Space on the focused button then selects it.
            If RSCounter <> 0 Then
                newButton.TabStop = False
            End If

            'Write Acronym to button
            newRatingAcronym = CType(newRatingStep.Acronym.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
            If newRatingAcronym Is Nothing Then
                newRatingAcronym = CType(newRatingStep.Acronym.Item(AssessmentConfiguration.SystemAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
            End If
            newButton.Text = newRatingAcronym.ContentList.LangText
            'Adding tooltip to button
            Dim ratingTooltip As New ToolTip
            ratingTooltip.SetToolTip(newButton, newButton.Name)
            If RSCounter = 0 Then
                'insert first rating step
                newButton.Top = CType(0, Integer)
                newButton.Left = CType(0, Integer)
                Me.Width = newButton.Width
            Else
                ' Each button sits to the right of the previous one on the same row, and the
                ' control widens by that button's width. For example, three 19-pixel buttons land
                ' at Left 0, 19 and 38, and the control ends up 57 wide.
                newButton.Top = CType(Me.Controls(RSCounter - 1), Button).Top
                newButton.Left = CType(Me.Controls(RSCounter - 1), Button).Left + CType(Me.Controls(RSCounter - 1), Button).Width
                Me.Width = Me.Width + newButton.Width
            End If
            Dim blueBack As Integer = newRatingStep.StepColors.StepBackColor.Blue
            Dim greenBack As Integer = newRatingStep.StepColors.StepBackColor.Green
            Dim redBack As Integer = newRatingStep.StepColors.StepBackColor.Red
            ' The starting alpha of 20 makes untouched steps fainter than the alpha of 40 that
            ' highliteStep later gives unselected steps. The text starts light gray.
            Dim A As Color = Color.FromArgb(20, redBack, greenBack, blueBack)
            newButton.BackColor = A
            Dim A1 As Color = Color.FromArgb(255, 196, 196, 196)
            newButton.ForeColor = A1
            ' Both handlers lead into highliteEvent, so a mouse click and the Space key select a
            ' step in the same way.
            AddHandler newButton.MouseClick, AddressOf highliteEvent
            AddHandler newButton.KeyDown, AddressOf highliteEventByKeyDown
            ' The button is added only after its position is set, so the next pass can read it as
            ' the previous button at index RSCounter.
            Me.Controls.Add(newButton)

        Next

    End Sub

    ''' <summary>
    ''' <para>Initializes a new instance of the ratingScaleControl for attributes only</para>
    ''' </summary>
    ''' <param name="scale"> Determines processRatingScale </param>
    Public Sub New(ByVal scale As Torrelio.QuestTool.Assessment.GlobalSettings.ProcessAttributeRatingScale)
        ' Builds the buttons the same way as the IRatingScale constructor, but stores
        ' RSCAttrScale. highliteStep then reads the steps as RatingScaleStepAtt, and Enabled
        ' leaves the colors unchanged.
        MyBase.New()
        If scale Is Nothing Then
            Throw New ArgumentNullException("scale")
        End If
        InitializeComponent()

        DataBindings.Add(New System.Windows.Forms.Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance().FontTool, "FontRatingScale"))

        'Setting Button controls
        Dim cstyle As ControlStyles
        cstyle = ControlStyles.AllPaintingInWmPaint Or
            ControlStyles.UserPaint Or
            ControlStyles.OptimizedDoubleBuffer
        Me.SetStyle(cstyle, True)

        ' RSCScale stays Nothing for this instance, which sends highliteStep to its second branch.
        Me.RSCAttrScale = scale
        'Load RatingScaleSteps
        Dim newButton As Button
        Dim newRatingStep As Torrelio.QuestTool.Assessment.GlobalSettings.RatingStep
        Dim newRatingText As Torrelio.QuestTool.Assessment.Languages.Lang
        Dim newRatingAcronym As Torrelio.QuestTool.Assessment.Languages.Lang
        For RSCounter As Integer = 0 To scale.StepAmount - 1
            newRatingStep = CType(CType(scale.RatingScaleSteps.RatingStep(RSCounter), Torrelio.QuestTool.Assessment.GlobalSettings.RatingStep), Torrelio.QuestTool.Assessment.GlobalSettings.RatingStep)
            newButton = New Button
            newButton.DataBindings.Add(New System.Windows.Forms.Binding("Font", Torrelio.QuestTool.ToolSettings.ColorManager.Instance().FontTool, "FontRatingScale"))

            newButton.FlatStyle = FlatStyle.Popup
            Dim boldRatingButton As System.Drawing.Font = New System.Drawing.Font(newButton.Font, System.Drawing.FontStyle.Bold)
            newButton.Font = boldRatingButton

            'Check if Language is in the right language, if not use an available system language
            newRatingText = CType(newRatingStep.Name.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
            If newRatingText Is Nothing Then
                newRatingText = CType(newRatingStep.Name.Item(AssessmentConfiguration.SystemAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
            End If
            newButton.Name = newRatingText.ContentList.LangText
            'Only the first button in ratingscale is a tab stop
            newButton.Size = New Size(24, 27)
            ' Only the first button stays in the tab order, as in the other constructor.
            If RSCounter <> 0 Then
                newButton.TabStop = False
            End If

            'Write Acronym to button
            newRatingAcronym = CType(newRatingStep.Acronym.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
            If newRatingAcronym Is Nothing Then
                newRatingAcronym = CType(newRatingStep.Acronym.Item(AssessmentConfiguration.SystemAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
            End If
            newButton.Text = newRatingAcronym.ContentList.LangText
            'Adding tooltip to button
            Dim ratingTooltip As New ToolTip
            ratingTooltip.SetToolTip(newButton, newButton.Name)
            ' These buttons are 24 by 27. For example, three steps sit at Left 0, 24 and 48, and
            ' the control is 72 wide.
            If RSCounter = 0 Then
                'insert first rating step
                newButton.Top = CType(0, Integer)
                newButton.Left = CType(0, Integer)
                Me.Width = newButton.Width
            Else
                newButton.Top = CType(Me.Controls(RSCounter - 1), Button).Top
                newButton.Left = CType(Me.Controls(RSCounter - 1), Button).Left + CType(Me.Controls(RSCounter - 1), Button).Width
                Me.Width = Me.Width + newButton.Width
            End If
            Dim blueBack As Integer = newRatingStep.StepColors.StepBackColor.Blue
            Dim greenBack As Integer = newRatingStep.StepColors.StepBackColor.Green
            Dim redBack As Integer = newRatingStep.StepColors.StepBackColor.Red
            ' Untouched steps start at alpha 20 with light gray text here too.
            Dim A As Color = Color.FromArgb(20, redBack, greenBack, blueBack)
            newButton.BackColor = A
            Dim A1 As Color = Color.FromArgb(255, 196, 196, 196)
            newButton.ForeColor = A1
            AddHandler newButton.MouseClick, AddressOf highliteEvent
            AddHandler newButton.KeyDown, AddressOf highliteEventByKeyDown
            Me.Controls.Add(newButton)

        Next

    End Sub

    ''' <summary>
    ''' <para>Direct click on an RatingScalebutton calls HighliteStep function </para>
    ''' </summary>
    ''' <param name="sender"> Determines the sender object </param>
    ''' <param name="e"> Determines the eventargs ( keydown handled by HighliteEventByKeyDown ) </param>
    Public Sub highliteEvent(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim newButton As Button
        newButton = CType(sender, Button)
        ' Clicking the step that is already chosen turns the choice off, and clicking any other
        ' step makes it the choice. ValueChanged is raised in both cases.
        If Not newButton.Name.Equals(RSCchosenStep) Then
            highliteStep(newButton)
        Else
            ' Clearing uses the same empty-named throwaway button as the Text setter. No real
            ' button matches it, so all buttons are painted as unselected.
            newButton = New Button
            newButton.Name = ""
            highliteStep(newButton)
            RSCchosenStep = newButton.Name
            RSCchosenStepValue = -1

        End If
        Me.Focus()
        ' Handlers get the mouse arguments, or synthetic ones when Space made the choice, and
        ' should read the new state from Text or RatingValue.
        onValueChanged(e)
    End Sub

    ''' <summary>
    ''' <para>KeyDown Handler on button calls HighliteEvent function </para>
    ''' </summary>
    ''' <param name="sender"> Determines the sender object </param>
    ''' <param name="e"> Determines the eventargs </param>
    Private Sub highliteEventByKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Only Space selects. Other keys do nothing. It builds a single left click at 1,1 so the
        ' click path runs unchanged, including the toggle-off when the step is already chosen.
        If e.KeyCode = Keys.Space Then
            highliteEvent(sender, New System.Windows.Forms.MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        End If
    End Sub
    ''' <summary>
    ''' <para>Highlights the controls background and forecolor to show which step is chosen </para>
    ''' </summary>
    ''' <param name="clickedButton">PropertyDescription</param>
    Private Sub highliteStep(ByVal clickedButton As Button)
        ' The constructors set exactly one of the two scale fields, and RSCScale is checked first.
        If Not RSCScale Is Nothing Then
            For RSCounter As Integer = 0 To RSCScale.StepAmount - 1
                Dim newStep As Torrelio.QuestTool.Assessment.GlobalSettings.RatingScaleStep =
                    CType(Me.RSCScale.RatingScaleSteps.RatingStep(RSCounter), Torrelio.QuestTool.Assessment.GlobalSettings.RatingScaleStep)

                'Check if Language is in the right language, if not use an available system language
                Dim currentLang As Torrelio.QuestTool.Assessment.Languages.Lang
                currentLang = CType(newStep.Name.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
                If currentLang Is Nothing Then
                    currentLang = CType(newStep.Name.Item(AssessmentConfiguration.SystemAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
                End If
                ' On a match, the clicked button itself gets full-opacity step colors and its name
                ' and value are recorded. If two steps share a localized name, the value of the
                ' later one wins.
                If currentLang.ContentList.LangText.Equals(clickedButton.Name) Then
                    RSCchosenStep = clickedButton.Name
                    RSCchosenStepValue = CType(newStep.Value, Double)
                    'select colors
                    Dim blueBack As Integer = newStep.StepColors.StepBackColor.Blue
                    Dim greenBack As Integer = newStep.StepColors.StepBackColor.Green
                    Dim redBack As Integer = newStep.StepColors.StepBackColor.Red
                    clickedButton.BackColor = Color.FromArgb(255, redBack, greenBack, blueBack)
                    'add tooltip text
                    Dim ratingTooltip As New ToolTip
                    ratingTooltip.SetToolTip(clickedButton, clickedButton.Name)
                    blueBack = newStep.StepColors.StepForeColor.Blue
                    greenBack = newStep.StepColors.StepForeColor.Green
                    redBack = newStep.StepColors.StepForeColor.Red


                    clickedButton.ForeColor = Color.FromArgb(255, redBack, greenBack, blueBack)
                    ' The ToolTip created in this branch is disposed once the colors are set.
                    ratingTooltip.Dispose()
                Else
                    ' Any step that does not match is repainted as unselected, with alpha 40 and
                    ' gray text at 196, whether or not it was chosen before. This clears the old
                    ' highlight without tracking which step was chosen.
                    Dim blueBack As Integer = newStep.StepColors.StepBackColor.Blue
                    Dim greenBack As Integer = newStep.StepColors.StepBackColor.Green
                    Dim redBack As Integer = newStep.StepColors.StepBackColor.Red
                    Dim A As Color = Color.FromArgb(40, redBack, greenBack, blueBack)
                    ' Buttons that do not match are reached through Me.Controls by step index. The
                    ' throwaway button passed in when clearing never takes this path, so it is
                    ' never painted.
                    Dim newButton As Button = CType(Me.Controls(RSCounter), Windows.Forms.Button)
                    newButton.BackColor = A
                    Dim A1 As Color = Color.FromArgb(255, 196, 196, 196)
                    newButton.ForeColor = A1
                End If
            Next

        ElseIf Not RSCAttrScale Is Nothing Then
            ' Same logic for attribute scales, with the steps read as RatingScaleStepAtt.
            For RSCounter As Integer = 0 To RSCAttrScale.StepAmount - 1
                Dim newStep As Torrelio.QuestTool.Assessment.GlobalSettings.RatingScaleStepAtt =
                    CType(Me.RSCAttrScale.RatingScaleSteps.RatingStep(RSCounter), Torrelio.QuestTool.Assessment.GlobalSettings.RatingScaleStepAtt)

                'Check if Language is in the right language, if not use an available system language
                Dim currentLang As Torrelio.QuestTool.Assessment.Languages.Lang
                currentLang = CType(newStep.Name.Item(AssessmentConfiguration.CurrentAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
                If currentLang Is Nothing Then
                    currentLang = CType(newStep.Name.Item(AssessmentConfiguration.SystemAssessmentLanguageId), Torrelio.QuestTool.Assessment.Languages.Lang)
                End If
                ' This branch sets the chosen name and value of the matching step.
                If currentLang.ContentList.LangText.Equals(clickedButton.Name) Then
                    RSCchosenStep = clickedButton.Name
                    RSCchosenStepValue = CType(newStep.Value, Double)
                    'select colors
                    Dim blueBack As Integer = newStep.StepColors.StepBackColor.Blue
                    Dim greenBack As Integer = newStep.StepColors.StepBackColor.Green
                    Dim redBack As Integer = newStep.StepColors.StepBackColor.Red
                    clickedButton.BackColor = Color.FromArgb(255, redBack, greenBack, blueBack)
                    'add tooltip text
                    Dim ratingTooltip As New ToolTip
                    ratingTooltip.SetToolTip(clickedButton, clickedButton.Name)
                    blueBack = newStep.StepColors.StepForeColor.Blue
                    greenBack = newStep.StepColors.StepForeColor.Green
                    redBack = newStep.StepColors.StepForeColor.Red

                    clickedButton.ForeColor = Color.FromArgb(255, redBack, greenBack, blueBack)
                    ratingTooltip.Dispose()

                Else
                    Dim blueBack As Integer = newStep.StepColors.StepBackColor.Blue
                    Dim greenBack As Integer = newStep.StepColors.StepBackColor.Green
                    Dim redBack As Integer = newStep.StepColors.StepBackColor.Red
                    Dim A As Color = Color.FromArgb(40, redBack, greenBack, blueBack)
                    Dim newButton As Button = CType(Me.Controls(RSCounter), Windows.Forms.Button)
                    newButton.BackColor = A
                    Dim A1 As Color = Color.FromArgb(255, 196, 196, 196)
                    newButton.ForeColor = A1
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Raised only from highliteEvent, that is after a user click or Space, and never by the Text
    ''' setter.
    ''' </summary>
    Public Event ValueChanged(ByVal Sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Protected, so derived controls can raise ValueChanged with their own arguments.
    ''' </summary>
    Protected Sub onValueChanged(ByVal e As EventArgs)
        RaiseEvent ValueChanged(Me, e)
    End Sub
End Class
End Namespace
