' Keeps the Prepare view of the main window in step with the operator object handed to the
' constructor. It redraws and scrolls the process description preview, sets the ribbon rating
' toggles and capability-level combo from the user settings and the assessment's sliders, sizes
' the selected-processes bar, and switches the preview for a licence label. Every method reads and
' writes controls through the shared MainWindow instead of holding its own references.
' setPrepareWindowSettings sets the description picture's width, and redefinePreview later
' compares that width with the root node's FormatWidth to decide whether to rebuild.
Imports Torrelio.Constants.RegistryConst
Imports Torrelio.Constants.ImageNameConstants
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.ToolFunctions
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.Activation

Namespace MainWindowDependent
Public Class PrepareGui
#Region "Members"
    ''' <summary>
    ''' Operator shared with the caller; ByRef on the constructor parameter does not change what
    ''' this field holds, which is the reference passed in.
    ''' </summary>
    Private assTool As IQuestToolOperator
    Private popupLabelIndexer As Integer = 1
    Private popupLabelIndexerForPreview As Integer = 1

#End Region


#Region "Constructor"
    Sub New(ByRef assTool As IQuestToolOperator)

        Me.assTool = assTool

    End Sub

#End Region


#Region "Public Functions"

    ''' <summary>
    ''' Does nothing unless the current preview process is marked visible; otherwise it rebuilds or
    ''' rescales the preview and keeps the user's scroll position.
    ''' </summary>
    Public Sub redefinePreview()
        If assTool.CurrentPreviewProcessToDisplayIsVisible() Then
            ' Saved before any rebuild, because a rebuild can change the scroll bar's Maximum; it
            ' is restored and clamped below.
            Dim scrollValue As Integer = MainWindow.PrepareContent.ScrollBarPrepareWindow.Value

            'redraw preview only if sizes changed
            If Not assTool.CurrentPreviewProcess.ProcessId.EndsWith(".GQ") Then
                ' Because And binds tighter than Or, this branch is taken whenever the picture
                ' width differs from RootNode.FormatWidth. Scroll Maximum minus 9 plus the pane
                ' height is compared with FormatHeight as the height currently laid out.
                If MainWindow.PrepareContent.ScrollBarPrepareWindow.Maximum - 9 + MainWindow.PrepareContent.PicDescriptionPane.Height <> assTool.CurrentPreviewProcess.RootNode.FormatHeight And MainWindow.PrepareContent.picDescription.Width <> assTool.CurrentPreviewProcess.RootNode.FormatWidth Or
                    MainWindow.PrepareContent.picDescription.Width <> assTool.CurrentPreviewProcess.RootNode.FormatWidth Then

                    ' The picture is hidden and the pane repainted while
                    ' SetNewNodeProperties("prepare") relays the nodes, then shown and repainted
                    ' again.
                    MainWindow.PrepareContent.picDescription.Visible = False
                    MainWindow.PrepareContent.PicDescriptionPane.Refresh()
                    assTool.SetNewNodeProperties("prepare")

                    MainWindow.PrepareContent.picDescription.Visible = True
                    MainWindow.PrepareContent.PicDescriptionPane.Refresh()

                    SetMouseNormal()
                ElseIf MainWindow.PrepareContent.ScrollBarPrepareWindow.Maximum - 9 + MainWindow.PrepareContent.PicDescriptionPane.Height <> assTool.CurrentPreviewProcess.RootNode.FormatHeight Then
                    SetScrollBarValues()
                End If
            End If
            ' Clamps the restored position. For example, a saved value of 500 with a new Maximum
            ' of 320 sets Value to 320.
            If scrollValue <= MainWindow.PrepareContent.ScrollBarPrepareWindow.Maximum Then
                MainWindow.PrepareContent.ScrollBarPrepareWindow.Value = scrollValue
            Else
                MainWindow.PrepareContent.ScrollBarPrepareWindow.Value = MainWindow.PrepareContent.ScrollBarPrepareWindow.Maximum
            End If
            ' Scrolling works by moving the picture up by the scroll value inside the pane, e.g.
            ' Value 120 gives Top -120.
            MainWindow.PrepareContent.picDescription.Top = 0 - MainWindow.PrepareContent.ScrollBarPrepareWindow.Value
        End If
    End Sub

    ''' <summary>
    ''' Copies the rating type and rating calculation settings onto their ribbon toggle pairs. It
    ''' then rebuilds the highest-capability-level combo from the assessment's sliders.
    ''' </summary>
    Public Sub setPrepareWindowSettings()
        If (assTool.UserSettings.RatingType.Equals(RegistryName.ValueStepScale)) Then
            MainWindow.ribbonToggleButtonPrepareStepcaleRating.Pressed = True
        Else
            MainWindow.ribbonToggleButtonPrepareCheckboxRating.Pressed = True
        End If
        If (assTool.UserSettings.RatingCalculation.Equals(RegistryName.ValueDirectRating)) Then
            MainWindow.ribbonToggleButtonPrepareDirectRating.Pressed = True
        Else
            MainWindow.ribbonToggleButtonPrepareRatingSuggestion.Pressed = True
        End If

        Dim i As Int32
        Dim foundHighestCapabilityLevel As Boolean = False

        ' Alias for the combo so the loop below reads it by one short name.
        Dim [with] As C1.Win.C1Ribbon.RibbonComboBox = MainWindow.ribbonComboBoxPrepareHighestCapabilityLevel
        MainWindow.ribbonComboBoxPrepareHighestCapabilityLevel.Items.ClearAndDisposeItems()

        For i = 0 To assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1
            Dim s As Assessment.GlobalSettings.ISlider = assTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Item(i)

            ' Several sliders can share a capability level, so an item is added only once per
            ' level text.
            If [with].Items.Contains(s.CapLevel.ToString) = False Then

                Dim r = New C1.Win.C1Ribbon.RibbonButton

                r.Name = s.CapLevel.ToString
                r.Text = s.CapLevel.ToString
                [with].Items.Add(r)
            End If

            ' Selects the item whose text equals the stored MaxAssessedCapabilityLevel; if several
            ' sliders match, the last one leaves the same index selected.
            If CType(s.CapLevel, String).Equals(assTool.UserSettings.MaxAssessedCapabilityLevel) Then
                If [with].Items.Contains(s.CapLevel.ToString) Then

                    [with].SelectedIndex = [with].Items.IndexOf(s.CapLevel.ToString)
                    foundHighestCapabilityLevel = True
                End If
            End If
        Next

        ' With no match, the last item is selected; an exception from this assignment is caught
        ' and discarded.
        If foundHighestCapabilityLevel = False Then
            Try
                [with].SelectedIndex = [with].Items.Count - 1
            Catch exc As Exception

            End Try
        End If
        ' Leaves room for the vertical scroll bar beside the picture.
        MainWindow.PrepareContent.picDescription.Width = MainWindow.PrepareContent.PicDescriptionPane.Width - MainWindow.PrepareContent.ScrollBarPrepareWindow.Width
    End Sub
    ''' <summary>
    ''' Shows selected and unselected counts and scales the bar to the full-width label. For
    ''' example, total 20, selected 5 and full width 200 give a coefficient of 10 and a bar width of
    ''' 47 after the 3-pixel trim.
    ''' </summary>
    Public Sub updateSelectedBar()
        MainWindow.PrepareContent.LblAmountSelected.Text = AssessmentConfiguration.SelectedProcessesAmount
        MainWindow.PrepareContent.LblAmountNotSelected.Text = AssessmentConfiguration.TotalProcessAmount - AssessmentConfiguration.SelectedProcessesAmount
        Dim coefficient As Double = MainWindow.PrepareContent.LblSelectedBarAll.Width / AssessmentConfiguration.TotalProcessAmount
        MainWindow.PrepareContent.PicBarSelected.Width = AssessmentConfiguration.SelectedProcessesAmount * coefficient - 3
    End Sub
    ''' <summary>
    ''' Shows the preview when switchOn is true; otherwise it hides the preview and places the
    ''' licence label at 20,20 inside the pane. When the build is not a demo, the label's text is
    ''' first replaced with the licence message.
    ''' </summary>
    Public Sub switchPicDescription(ByVal switchOn As Boolean)
        If Torrelio.Activation.ActivationFeatures.isDemoVersion() = False Then
            MainWindow.PrepareContent.lblDemoVersionPrepare.Text = My.Resources.demoVersionNotWithThisLicence
        End If
        MainWindow.PrepareContent.lblDemoVersionPrepare.Visible = Not switchOn
        assTool.CurrentPreviewProcessToDisplayIsVisible = switchOn
        If switchOn = False Then

            MainWindow.PrepareContent.picDescription.Visible = switchOn
            MainWindow.PrepareContent.PicDescriptionPane.Controls.Add(MainWindow.PrepareContent.lblDemoVersionPrepare)
            MainWindow.PrepareContent.lblDemoVersionPrepare.Left = 20
            MainWindow.PrepareContent.lblDemoVersionPrepare.Top = 20

        End If
        MainWindow.PrepareContent.picDescription.Refresh()
        Dim log = Logger.log(Me)
        log.Debug("prepare switcher called: " + switchOn.ToString)
    End Sub

#End Region


End Class
End Namespace
