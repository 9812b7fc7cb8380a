Imports System.Text
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.UserControls
Imports C1.Win.C1Input
Imports MainWindowModule
Imports Torrelio.QuestTool.Popups
Imports Torrelio.QuestTool.Assessment.QuestPopups
Imports Torrelio.QuestTool.Assessment.FixTexts02
Imports Torrelio.QuestTool.Assessment.Languages
Imports Torrelio.QuestTool.Assessment.ProcessAssessmentModel01
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension
Partial Public Class QuestToolOperator
    Implements IQuestToolOperator


#Region "IQuestToolOperator Implementation"

#Region "public class attributes"
#End Region


    ''' <summary>
    ''' creates the description information pane in the preperation phase, containing the
    ''' info pane, the header and the footer. 
    ''' </summary>
    ''' <param name="Parser"></param>
    ''' <param name="processObject"></param>
    ''' <remarks></remarks>
    Private Sub createDescriptionPaneImage(ByVal Parser As QuestToolHtmlParser, ByVal processObject As StandardTextsProcessDimension.Process)
        Dim PreviewBuffer As Bitmap
        Dim footerHtml As String
        Dim headerHtml As String
        Dim mainHtml As String
        Dim purposeHtml As String

        Dim preparePurposeHtml As String = String.Empty

        ' GQ processes use the GQ header and footer and their own process id as the main area. All
        ' other processes share the PD header and footer and the common AnyPdId area.
        If processObject.ProcessId.EndsWith(FileIoMasks.Instance.GqExtension) Then

            headerHtml = getLayoutAreaString(LayoutTagMasks.GqId, QTOPreviewProcess, LayoutAreaPart.Header.ToString)
            footerHtml = getLayoutAreaString(LayoutTagMasks.GqId, QTOPreviewProcess, LayoutAreaPart.Footer.ToString)

        Else

            headerHtml = getLayoutAreaString(LayoutTagMasks.PdId, QTOPreviewProcess, LayoutAreaPart.Header.ToString)
            footerHtml = getLayoutAreaString(LayoutTagMasks.PdId, QTOPreviewProcess, LayoutAreaPart.Footer.ToString)

        End If


        If processObject.ProcessId.EndsWith(FileIoMasks.Instance.GqExtension) Then

            mainHtml = getLayoutAreaString(processObject.ProcessId, QTOPreviewProcess, LayoutAreaPart.Main.ToString)
            purposeHtml = getLayoutAreaString(processObject.ProcessId, QTOPreviewProcess, LayoutAreaPart.Header.ToString)
            preparePurposeHtml = getLayoutAreaString(processObject.ProcessId, QTOPreviewProcess, LayoutAreaPart.Footer.ToString)
        Else

            mainHtml = getLayoutAreaString(LayoutTagMasks.AnyPdId, QTOPreviewProcess, LayoutAreaPart.Main.ToString)
            purposeHtml = getLayoutAreaString(LayoutTagMasks.AnyPdId, QTOPreviewProcess, LayoutAreaPart.Header.ToString)
            preparePurposeHtml = getLayoutAreaString(LayoutTagMasks.AnyPdId, QTOPreviewProcess, LayoutAreaPart.Footer.ToString)

        End If


        Dim tempMainHTML As String
        Dim tempHTML As New StringBuilder

        ' The order purpose, main, prepare purpose sets the order of the sections in the pane.
        ' Field tags are replaced once on the combined text.
        tempHTML.Append(purposeHtml)
        tempHTML.Append(mainHtml)
        tempHTML.Append(preparePurposeHtml)
        tempMainHTML = tempHTML.ToString

        'replace dublicated fields
        tempMainHTML = replaceFieldTagLayoutAreaPD(tempMainHTML, QTOPreviewProcess, processObject, "")

        Dim fullHTML As New StringBuilder


        ' The header comes before the body and the footer comes last.
        fullHTML.Append(headerHtml)
        fullHTML.Append(tempMainHTML)
        fullHTML.Append(Environment.NewLine)
        fullHTML.Append("%nbsp;")
        fullHTML.Append(Environment.NewLine)
        fullHTML.Append(footerHtml)
        QTOPreviewProcess.LayoutString = fullHTML.ToString

        'parse preparation process (everything switched off)
        QTOPreviewProcess.RootNode = Parser.ParseLayoutTextToTree(QTOPreviewProcess.LayoutString, New LayoutNode)
        ' The design width is the description picture box width, passed as a string.
        setDesignProperties(QTOPreviewProcess.RootNode, QTOToolSettings.DesignSettings, _
                            CStr(MainWindow.PrepareContent.picDescription.Width))

        ' This bitmap only serves to measure the layout. RootNode keeps the computed FormatHeight
        ' after the bitmap is disposed.
        PreviewBuffer = New Bitmap(MainWindow.PrepareContent.picDescription.Width, MainWindow.PrepareContent.picDescription.Height)
        Parser.DefineFinalNodePropertiesPreview(QTOPreviewProcess.RootNode, QTOPreviewProcess, _
                                            PreviewBuffer, False)

        PreviewBuffer.Dispose()

        ' The first argument here is the current info notes pane height, not a freshly measured
        ' fill-in height.
        PicBoxDrawing.definePictureBoxSizes(MainWindow.FillinContent.PicInfoNotesPane.Height, CInt(QTOPreviewProcess.RootNode.FormatHeight), _
                            MainWindow.FillinContent.PicProcessPurpose.Height)
    End Sub

#Region "Rating detail"

    ''' <summary>
    ''' if there are any checkbox markers in the current process, the function will reset them and prompt
    ''' a message box.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ResetCheckBoxRatings() As Boolean Implements IQuestToolOperator.ResetCheckBoxRatings

        ' Returns True and clears all three markers if any of them holds a value. Otherwise the
        ' function ends without Return and yields False.
        If Not String.IsNullOrEmpty(GetProcessUserValue(LayoutTagMasks.RateableNotClear, QTOCurrentProcess.ProcessId)) _
        Or Not String.IsNullOrEmpty(GetProcessUserValue(LayoutTagMasks.Rateable, QTOCurrentProcess.ProcessId)) _
        Or Not String.IsNullOrEmpty(GetProcessUserValue(LayoutTagMasks.NotRateable, QTOCurrentProcess.ProcessId)) Then
            UpdateCheckBoxes(LayoutTagMasks.RateableNotClear, False)
            UpdateCheckBoxes(LayoutTagMasks.Rateable, False)
            UpdateCheckBoxes(LayoutTagMasks.NotRateable, False)
            showInfoMessageBox(My.Resources.msgProcessRated)
            Return True
        End If


    End Function

    ''' <summary>
    ''' if there are any checkbox markers in the passed process, the function will reset them and prompt
    ''' a message box. As the parameter processId is sometimes not the current process id, 
    ''' a check is necessary if process id is equal to current process id.
    ''' </summary>
    ''' <param name="processId"></param>
    ''' <remarks></remarks>
    Sub ResetCheckBoxRatings(ByVal processId As String) Implements IQuestToolOperator.ResetCheckBoxRatings

        ' Only the current process is reset. For any other process id with stored markers nothing
        ' changes and no message is shown.
        If Not String.IsNullOrEmpty(GetProcessUserValue(LayoutTagMasks.RateableNotClear, processId)) _
             Or Not String.IsNullOrEmpty(GetProcessUserValue(LayoutTagMasks.Rateable, processId)) _
             Or Not String.IsNullOrEmpty(GetProcessUserValue(LayoutTagMasks.NotRateable, processId)) Then
            If processId.Equals(QTOCurrentProcess.ProcessId) Then
                ' Here the message is shown before the checkboxes are cleared.
                showInfoMessageBox(My.Resources.msgProcessRated)
                UpdateCheckBoxes(LayoutTagMasks.RateableNotClear, False)
                UpdateCheckBoxes(LayoutTagMasks.Rateable, False)
                UpdateCheckBoxes(LayoutTagMasks.NotRateable, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Format flags are stored as the strings "0" and "1". Border and positioning take the literal
    ''' "undefined", while the background color is left empty.
    ''' </summary>
    Private Shared Sub setProcessNameRootLayout(ByVal CurrProcess As CurrentFillInProcess)
        CurrProcess.RootNodeProcessName.FormatBold = CStr(0)
        CurrProcess.RootNodeProcessName.FormatItalic = CStr(1)
        CurrProcess.RootNodeProcessName.FormatStrike = CStr(1)
        CurrProcess.RootNodeProcessName.FormatUnderline = CStr(1)

        CurrProcess.RootNodeProcessName.FormatAlignment = "right"

        CurrProcess.RootNodeProcessName.FormatSubscript = CStr(1)
        CurrProcess.RootNodeProcessName.FormatSuperscript = CStr(1)
        CurrProcess.RootNodeProcessName.FormatBGColor = ""
        ' ColorTranslator.ToHtml gives a color name for named colors (e.g. "Black") and "#RRGGBB"
        ' otherwise.
        CurrProcess.RootNodeProcessName.FormatFGColor = System.Drawing.ColorTranslator.ToHtml(ColorManager.Instance.PicBoxForeColor)
        'change to gui-font
        CurrProcess.RootNodeProcessName.FormatFontType = ColorManager.Instance.FontContent.FontName

        CurrProcess.RootNodeProcessName.FormatBorder = "undefined"
        CurrProcess.RootNodeProcessName.FormatBorderWidth = "undefined"
        CurrProcess.RootNodeProcessName.FormatBorderColor = "undefined"
        CurrProcess.RootNodeProcessName.PositioningBehavior = "undefined"
        'set the correct fontsize for the current process fields
        CurrProcess.RootNodeProcessName.FormatFontSize = _
            CStr(ColorManager.Instance.FontContent.FontSize + 1)
    End Sub

    Private Shared Sub setProcessPurposeRootLayout(ByVal CurrProcess As CurrentFillInProcess)
        CurrProcess.RootNodeProcessPurpose.FormatItalic = CStr(1)
        CurrProcess.RootNodeProcessPurpose.FormatStrike = CStr(1)
        CurrProcess.RootNodeProcessPurpose.FormatUnderline = CStr(1)


        CurrProcess.RootNodeProcessPurpose.FormatAlignment = "right"


        CurrProcess.RootNodeProcessPurpose.FormatSubscript = CStr(1)
        CurrProcess.RootNodeProcessPurpose.FormatSuperscript = CStr(1)
        CurrProcess.RootNodeProcessPurpose.FormatBGColor = ""
        CurrProcess.RootNodeProcessPurpose.FormatFGColor = System.Drawing.ColorTranslator.ToHtml(ColorManager.Instance.PicBoxForeColor)
        'change to gui-font
        CurrProcess.RootNodeProcessPurpose.FormatFontType = ColorManager.Instance.FontContent.FontName

        CurrProcess.RootNodeProcessPurpose.FormatBorder = "undefined"
        CurrProcess.RootNodeProcessPurpose.FormatBorderWidth = "undefined"
        CurrProcess.RootNodeProcessPurpose.FormatBorderColor = "undefined"
        CurrProcess.RootNodeProcessPurpose.PositioningBehavior = "undefined"
        ' Bold is set last here. Unlike the process name, the purpose gets FormatBold "1".
        CurrProcess.RootNodeProcessPurpose.FormatBold = CStr(1)
        CurrProcess.RootNodeProcessPurpose.FormatFontSize = CStr(ColorManager.Instance.FontContent.FontSize)

    End Sub

    ''' <summary>
    ''' resets the passed practice in all data structures
    ''' </summary>
    ''' <param name="sliderId"></param>
    ''' <remarks></remarks>
    Sub ResetPracticeRatings(ByVal sliderId As String) Implements IQuestToolOperator.ResetPracticeRatings

        Dim currentProcess As StandardTextsProcessDimension.Process
        Dim currentProcessUserValues As AssessedProcessEntry
        Dim attribEntry As DictionaryEntry
        Dim sliderIdTmp As String
        Dim currentAttrib As ProcessAttrib
        Dim currentObjectsEntry As DictionaryEntry
        Dim pCount As Integer
        Dim currentObject As ProcessObject
        Dim currentRatingScale As RatingScaleControl
        Dim itemText As String
        Dim itemPath As Array
        Dim ItemOcId As String
        Dim contentUserValue As UserValue
        Dim oCId As String
        Dim currentAttrObjectsEntry As DictionaryEntry
        Dim pACount As Integer
        Dim currentAttrObject As ProcessAttribObject
        Dim currentAttrRatingScale As RatingScaleControl
        Dim itemAttrText As String
        Dim itemAttrPath As Array
        Dim itemAttrOcId As String
        Dim contentAttrUserValue As UserValue
        Dim aOcId As String


        ' The current process must exist both in the standard texts and in the user data, or the
        ' loops below fail.
        currentProcess = QTOAssessment.StandardTextsPD.Processes(QTOCurrentProcess.ProcessId)
        currentProcessUserValues = QTOAssessment.UserData.UserDataListProcesses(currentProcess.ProcessId)

        'reset all data for practices
        For Each attribEntry In QTOAssessment.StandardTextsCD.ProcessAttributes
            currentAttrib = CType(attribEntry.Value, ProcessAttrib)
            sliderIdTmp = currentAttrib.Belongs2slider
            ' Nothing is reset when no attribute belongs to the passed sliderId.
            If sliderIdTmp.Equals(sliderId) Then

                For Each currentObjectsEntry In currentProcess.ProcessObjects

                    currentObject = CType(currentObjectsEntry.Value, ProcessObject)

                    ' Every rating field of the current process is checked again for each process
                    ' object.
                    For pCount = 0 To QTOCurrentProcess.RatingFields.Count - 1

                        currentRatingScale = CType(QTOCurrentProcess.RatingFields(pCount), RatingScaleControl)

                        ' Contains is a substring match, so an object id that is the start of a
                        ' longer id (e.g. "P1" inside "P10") also selects the longer one's rating
                        ' fields.
                        If currentRatingScale.Name.Contains(currentObject.ProcessObjectId) Then

                            'reset all values concerned with PRACTICE - Userfieldid, objects
                            currentRatingScale.Text = STR_ResetValue
                            itemText = currentRatingScale.Name
                            ' Rating field names must hold at least two ';'-separated parts,
                            ' otherwise GetValue(1) throws. The user value key is the field id
                            ' before the object id: "part1;part0".
                            itemPath = itemText.Split(CChar(";"))
                            ItemOcId = CStr(itemPath.GetValue(1))
                            oCId = CStr(itemPath.GetValue(0))
                            ' There is no Nothing check, so an entry must already exist for every
                            ' matched rating field or the next line throws.
                            contentUserValue = CType(currentProcessUserValues.ProcessUserValues(CStr(ItemOcId & ";" & oCId)), UserValue)
                            contentUserValue.TextValue = STR_ResetValue

                        End If

                    Next

                Next

                For Each currentAttrObjectsEntry In currentAttrib.ProcessAttribObjects

                    currentAttrObject = CType(currentAttrObjectsEntry.Value, ProcessAttribObject)


                    For pACount = 0 To QTOCurrentProcess.RatingFields.Count - 1

                        currentAttrRatingScale = CType(QTOCurrentProcess.RatingFields(pACount), RatingScaleControl)

                        ' Attribute rating fields are cleared to an empty display text, while the
                        ' stored user value still gets the reset marker "-1".
                        If currentAttrRatingScale.Name.Contains(currentAttrObject.ProcessAttribObjectId) Then

                            currentAttrRatingScale.Text = ""
                            itemAttrText = currentAttrRatingScale.Name
                            itemAttrPath = itemAttrText.Split(CChar(";"))
                            itemAttrOcId = CStr(itemAttrPath.GetValue(1))
                            ' The attribute key is the second name part plus the attribute object
                            ' id, not the first two name parts used for practices above.
                            aOcId = CStr(itemAttrOcId & ";" & currentAttrObject.ProcessAttribObjectId)

                            contentAttrUserValue = CType(currentProcessUserValues.ProcessUserValues(aOcId), UserValue)
                            contentAttrUserValue.TextValue = STR_ResetValue

                        End If

                    Next

                Next

                ' Only the first attribute whose Belongs2slider equals sliderId is reset. Any
                ' later attribute bound to the same slider keeps its values.
                Exit For
            End If
        Next


    End Sub

    ''' <summary>
    ''' parses the rootNode (of the respective area) of the passed layout area into 
    ''' a string and returns the string
    ''' </summary>
    ''' <param name="areaId">id of the layout area</param>
    ''' <param name="currprocess">CurrentProcess or CurrentPreviewProcess</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function getLayoutAreaString(ByVal areaId As String, _
                                                ByVal currprocess As ICurrentProcess, _
                                                ByVal layoutAreaPart As String) As String

        Dim pCount As Integer
        Dim layoutArea As CurrentProcessLayout
        Dim htmlString As String = ""

        ' The first layout area with a matching id is used.
        For pCount = 0 To currprocess.LayoutAreas.Count - 1

            layoutArea = CType(currprocess.LayoutAreas(pCount), CurrentProcessLayout)

            If layoutArea.AreaLayoutId.Equals(areaId) Then

                ' The part must be exactly "Main", "Header" or "Footer" (the LayoutAreaPart
                ' names). Any other part, or no matching area, returns an empty string.
                Select Case layoutAreaPart
                    Case "Main"
                        htmlString = layoutArea.MainHtmlString
                        Exit For
                    Case "Header"
                        htmlString = layoutArea.HeaderHtmlString
                        Exit For
                    Case "Footer"
                        htmlString = layoutArea.FooterHtmlString
                        Exit For
                    Case Else

                        Exit For

                End Select

            End If

        Next

        Return htmlString

    End Function

#End Region

    ''' <summary>
    ''' provides the possibility to access node formatting properties for an additional node
    ''' which has to be drawn in the app
    ''' </summary>
    ''' <param name="whichNode">'fillin', 'prepare' or 'secondscreen'. This selector defines to changes of which 
    ''' screen elements are relevant for the changes of the node properties and therefore 
    ''' which node properties will be changed</param>
    ''' <remarks></remarks>
    Sub SetNewNodeProperties(ByVal whichNode As String) Implements IQuestToolOperator.SetNewNodeProperties

        Dim parser As New QuestToolHtmlParser(Me)

        ' Any selector other than "fillin", "prepare" or "secondscreen" does nothing. The
        ' comparison is case-sensitive.
        Select Case whichNode
            Case "fillin"

                Dim sliderPositions As Hashtable
                Dim slider As DictionaryEntry
                Dim BufferedImage As Bitmap

                sliderPositions = New Hashtable
                ' A new table is filled and swapped in instead of overwriting values inside the
                ' loop, because changing a Hashtable while it is being enumerated throws.
                For Each slider In AssessmentConfiguration.SliderPositions
                    sliderPositions.Add(slider.Key, STR_ResetValue)
                Next
                AssessmentConfiguration.SliderPositions = sliderPositions
                'reset the height and the visibility in order to hide the flex grid
                QTOCurrentProcess.RootNode.FormatHeight = CStr(0)
                QTOCurrentProcess.RootNode.FormatWidth = CStr(0)
                QTOCurrentProcess.RootNode.XCoordinate = CStr(0)
                QTOCurrentProcess.RootNode.YCoordinate = CStr(0)
                ' The layout wraps at the current width of the info notes pane.
                QTOCurrentProcess.RootNode.FormatMaxWidth = CStr(MainWindow.FillinContent.PicInfoNotesPane.Width)


                'replace the draw image with the clear image
                QTOCurrentProcess.BufferedFillInImage.Dispose()
                QTOCurrentProcess.BufferedFillInImage = Nothing

                ' This bitmap is only a drawing surface for measuring the layout. It is disposed
                ' once the computed FormatHeight values have been passed on.
                BufferedImage = New Bitmap(MainWindow.FillinContent.PicInfoNotesPane.Width, MainWindow.FillinContent.PicInfoNotesPane.Height)
                parser.DefineFinalNodeProperties(QTOCurrentProcess.RootNode, QTOCurrentProcess, _
                                                BufferedImage)

                ' The arguments are the fill-in root height, the preview root height and the
                ' purpose root height. All three must already hold numeric strings or CInt throws.
                PicBoxDrawing.definePictureBoxSizes(CInt(QTOCurrentProcess.RootNode.FormatHeight), CInt(QTOPreviewProcess.RootNode.FormatHeight), _
                            CInt(QTOCurrentProcess.RootNodeProcessPurpose.FormatHeight))
                BufferedImage.Dispose()
                BufferedImage = Nothing

                ' The new image is created only after the picture box sizes are defined, so it is
                ' drawn at the new height.
                QTOCurrentProcess.BufferedFillInImage = PicBoxDrawing.createBufferedImage(MainWindow.FillinContent.PicInfoNotesPane, QTOCurrentProcess.RootNode, "fillin")

            Case "prepare"

                Dim PreviewBuffer As Bitmap

                QTOPreviewProcess.RootNode.FormatHeight = CStr(0)
                QTOPreviewProcess.RootNode.FormatWidth = CStr(0)
                QTOPreviewProcess.RootNode.XCoordinate = CStr(0)
                QTOPreviewProcess.RootNode.YCoordinate = CStr(0)
                QTOPreviewProcess.RootNode.FormatMaxWidth = CStr(MainWindow.PrepareContent.picDescription.Width)

                PreviewBuffer = New Bitmap(MainWindow.PrepareContent.picDescription.Width, MainWindow.PrepareContent.picDescription.Height)
                parser.DefineFinalNodePropertiesPreview(QTOPreviewProcess.RootNode, QTOPreviewProcess, _
                                                PreviewBuffer, False)

                ' The preview has no stored image. Only its measured height is needed to resize
                ' the picture boxes.
                PicBoxDrawing.definePictureBoxSizes(CInt(QTOCurrentProcess.RootNode.FormatHeight), CInt(QTOPreviewProcess.RootNode.FormatHeight), _
                                                    CInt(QTOCurrentProcess.RootNodeProcessPurpose.FormatHeight))
                PreviewBuffer.Dispose()
                PreviewBuffer = Nothing

            Case "secondscreen"
                'This selector relates to the second Window screen only. Therefore, if there has not been a second window yet
                'loaded, the structures CurrentSecondScreenProcess are not yet set and the function is left immediately.
                If Not (IsNothing(_CurrentSecondScreenProcess)) Then
                    'shortcuts
                    Dim currProcess As CurrentSecondScreenProcess = _CurrentSecondScreenProcess
                    Dim screenOne As PictureBox = MainWindow.SecondWindow.picBoxScreenOne
                    Dim screenTwo As PictureBox = MainWindow.SecondWindow.picBoxScreenTwo
                    Dim isSplit As Boolean = MainWindow.SecondWindow.SplitShown

                    currProcess.RootNode.FormatHeight = CStr(0)
                    currProcess.RootNode.FormatWidth = CStr(0)
                    currProcess.RootNode.XCoordinate = CStr(0)
                    currProcess.RootNode.YCoordinate = CStr(0)
                    currProcess.RootNode.FormatMaxWidth = CStr(screenOne.Width)

                    ' All three second screen images must exist here, since each one is disposed
                    ' before it is rebuilt.
                    currProcess.BufferedImage.Dispose()
                    currProcess.BufferedImage = Nothing

                    Dim BufferedImage As Bitmap

                    BufferedImage = New Bitmap(screenOne.Width, screenOne.Height)
                    parser.DefineFinalNodePropertiesSecondScreen(currProcess.RootNode, currProcess, _
                                                    BufferedImage)

                    'height and width of the picture box will not be changed, only the 
                    'height and width properties in the memory 
                    screenOne.Height = CInt(currProcess.RootNode.FormatHeight)
                    currProcess.BufferedImage = PicBoxDrawing.createBufferedImage(screenOne, currProcess.RootNode, "secondscreen")

                    currProcess.RootNodeOne.FormatHeight = CStr(0)
                    currProcess.RootNodeOne.FormatWidth = CStr(0)
                    currProcess.RootNodeOne.XCoordinate = CStr(0)
                    currProcess.RootNodeOne.YCoordinate = CStr(0)
                    currProcess.RootNodeOne.FormatMaxWidth = CStr(screenOne.Width)

                    currProcess.BufferedImageOne.Dispose()
                    currProcess.BufferedImageOne = Nothing
                    BufferedImage.Dispose()
                    BufferedImage = Nothing
                    ' The measuring bitmap is recreated for every tree. RootNodeTwo uses
                    ' screenTwo's size, while both other trees use screenOne's width.
                    BufferedImage = New Bitmap(screenOne.Width, screenOne.Height)
                    parser.DefineFinalNodePropertiesSecondScreen(currProcess.RootNodeOne, currProcess, _
                                                    BufferedImage)
                    'height and width of the picture box will not be changed, only the 
                    'height and width properties in the memory 
                    screenOne.Height = CInt(currProcess.RootNodeOne.FormatHeight)
                    currProcess.BufferedImageOne = PicBoxDrawing.createBufferedImage(screenOne, currProcess.RootNodeOne, "secondscreen")

                    currProcess.RootNodeTwo.FormatHeight = CStr(0)
                    currProcess.RootNodeTwo.FormatWidth = CStr(0)
                    currProcess.RootNodeTwo.XCoordinate = CStr(0)
                    currProcess.RootNodeTwo.YCoordinate = CStr(0)
                    currProcess.RootNodeTwo.FormatMaxWidth = CStr(screenTwo.Width)
                    currProcess.BufferedImageTwo.Dispose()
                    currProcess.BufferedImageTwo = Nothing

                    BufferedImage.Dispose()
                    BufferedImage = Nothing
                    BufferedImage = New Bitmap(screenTwo.Width, screenTwo.Height)
                    parser.DefineFinalNodePropertiesSecondScreen(currProcess.RootNodeTwo, currProcess, _
                                                    BufferedImage)
                    BufferedImage.Dispose()
                    BufferedImage = Nothing

                    screenTwo.Height = CInt(currProcess.RootNodeTwo.FormatHeight)
                    currProcess.BufferedImageTwo = PicBoxDrawing.createBufferedImage(screenTwo, currProcess.RootNodeTwo, "secondscreen")

                    ' In split view screenOne shows RootNodeOne, otherwise it shows the full
                    ' RootNode.
                    If isSplit Then
                        screenOne.Height = CInt(currProcess.RootNodeOne.FormatHeight)
                    Else
                        screenOne.Height = CInt(currProcess.RootNode.FormatHeight)
                    End If


                End If


        End Select

    End Sub

    ''' <summary>
    ''' returns the fix text for the passed textId
    ''' </summary>
    ''' <param name="textId">textId in the form of QuestTextId</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetFixText(ByVal textId As String) As String Implements IQuestToolOperator.GetFixText

        'shortcuts
        Dim fixText As FixTexts02.FixText
        Dim currentLang As Assessment.Languages.Lang
        Dim currLangText As String

        'get the list of fixtexts for the current language
        fixText = CType(QTOAssessment.FixTexts.FixTextsList(textId), FixText)
        currentLang = CType(fixText.FixTextValue(AssessmentConfiguration.CurrentAssessmentLanguageId), Lang)
        currLangText = currentLang.ContentList.LangText
        ' Break tags are replaced before space tags.
        currLangText = replaceBreakTag(currLangText)
        currLangText = replaceSpaceTag(currLangText)

        Return currLangText

    End Function

    ''' <summary>
    ''' stores the text for popup questions for the given text id in a popup data structure and 
    ''' returns the data structure
    ''' </summary>
    ''' <param name="textId">id of the popup question in the form of QuestTextId</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetPopUpText(ByVal textId As String) As PopupLangDependentContent _
    Implements IQuestToolOperator.GetPopUpText

        'shortcuts
        Dim popupText As Popup
        Dim popupRk As New PopupLangDependentContent
        Dim currentLang As Lang

        ' Only the first popup with a matching id is used. If none matches, caption and content
        ' keep their initial values.
        For Each popupText In QTOAssessment.FixTexts.PopupsList.Popups.Popup
            If popupText.PopupId.Equals(textId) Then
                If Not String.IsNullOrEmpty(popupText.PopupTypId) Then
                    Dim PopupTypeName As String
                    PopupTypeName = popupText.PopupTypId
                    ' The type name is the text after the last '.', e.g. "A.B.Info" gives "Info".
                    ' With no '.', LastIndexOf returns -1 and the whole id is kept.
                    PopupTypeName = PopupTypeName.Substring(PopupTypeName.LastIndexOf(".") + 1)
                    popupRk.PopupType = PopupTypeName
                End If
                'texts
                currentLang = CType(popupText.Labelling(AssessmentConfiguration.CurrentAssessmentLanguageId), Lang)
                popupRk.CaptionText = currentLang.ContentList.LangText
                currentLang = CType(popupText.ContentLink(AssessmentConfiguration.CurrentAssessmentLanguageId), Lang)
                popupRk.ContentText = currentLang.ContentList.LangText
                Exit For
            End If
        Next

        ' Only break tags are replaced in popup texts, not space tags as in GetFixText.
        popupRk.CaptionText = replaceBreakTag(popupRk.CaptionText)
        popupRk.ContentText = replaceBreakTag(popupRk.ContentText)

        Return popupRk

    End Function

    ''' <summary>
    ''' returns the correct user value for each possible datafield of the detailed rating
    ''' for the current process
    ''' </summary>
    ''' <param name="fieldId">the technical id in Quest</param>
    ''' <param name="currentProcessId">process, the technical id is to be provided</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetProcessUserValue(ByVal fieldId As String, _
                                 ByVal currentProcessId As String _
                                ) As String _
    Implements IQuestToolOperator.GetProcessUserValue

        'shortcuts
        Dim currentProcess As AssessedProcessEntry
        Dim contentUserValue As UserValue
        Dim currUserValue As UserValue
        Dim gqUserValueEntry As UserValueListEntry
        Dim gqUserValues As GQuserValues
        Dim newGqFieldId As String
        Dim gqFieldId As String

        Dim j As Integer

        Dim _str_UserValue As String = ""
        newGqFieldId = fieldId & ";" & currentProcessId

        ' Ids ending in ".GQ" are read from the general question store. Every other id is read
        ' from that process's own user value table.
        If Not currentProcessId.EndsWith(".GQ") Then
            currentProcess = CType(QTOAssessment.UserData.UserDataListProcesses(currentProcessId), AssessedProcessEntry)

            ' Any exception during this lookup, including a missing process entry, leaves the
            ' result as an empty string.
            Try
                contentUserValue = CType(currentProcess.ProcessUserValues(newGqFieldId), UserValue)

                'if there is no value submitted so far, no contentUserValue exists for the given field id
                If contentUserValue IsNot Nothing Then
                    _str_UserValue = contentUserValue.TextValue
                End If


            Catch ex As Exception

            End Try


        Else


            ' Only the first GQuserValues set is searched, so at least one set must exist.
            gqUserValues = CType(QTOAssessment.UserData.UserDataListGQ.GQuserValues.Item(0), GQuserValues)

            ' For the general questions CLmax and CLreached always return the reset marker "-1",
            ' whatever is stored.
            If (fieldId = "CLmax" Or fieldId = "CLreached") _
                Then
                _str_UserValue = STR_ResetValue
            Else
                For j = 0 To gqUserValues.UserValueListEntry.Count - 1
                    gqUserValueEntry = CType(gqUserValues.UserValueListEntry.Item(j), UserValueListEntry)
                    currUserValue = gqUserValueEntry.Value
                    ' An entry matches only if its DataObjectId equals the passed process id. The
                    ' first match wins.
                    gqFieldId = currUserValue.UserFieldId & ";" & currUserValue.DataObjectId
                    If gqFieldId = newGqFieldId Then
                        _str_UserValue = currUserValue.TextValue
                        Exit For
                    End If
                Next
            End If

        End If


        'returns and empty string, if no value has been stored so far
        Return _str_UserValue

    End Function

    ''' <summary>
    ''' returns the correct user value for each possible datafield of the detailed rating
    ''' for the current process
    ''' </summary>
    ''' <param name="fieldId">the technical id in Quest</param>
    ''' <param name="currentProcessId">process, the technical id is to be provided</param>
    ''' <param name="objectId">optional parameter</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetUserValue(ByVal fieldId As String, _
                             ByVal currentProcessId As String, _
                             ByVal objectId As String) As String _
                             Implements IQuestToolOperator.GetUserValue

        'shortcuts
        Dim currentProcess As AssessedProcessEntry
        Dim contentUserValue As UserValue
        Dim newPdFieldId As String

        Dim _str_UserValue As String = ""

        currentProcess = CType(QTOAssessment.UserData.UserDataListProcesses(currentProcessId), AssessedProcessEntry)
        newPdFieldId = fieldId & ";" & objectId

        ' Unlike GetProcessUserValue, there is no Try and no Nothing check here. The process entry
        ' and the "fieldId;objectId" entry must already exist.
        contentUserValue = CType(currentProcess.ProcessUserValues(newPdFieldId), UserValue)

        _str_UserValue = contentUserValue.TextValue

        Return _str_UserValue

    End Function

    ''' <summary>
    ''' returns the correct user value for each possible datafield of the descriptive due diligence
    ''' of the general questions
    ''' </summary>
    ''' <param name="fieldId">the technical id in Quest</param>
    ''' <param name="GQName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetUserValueGQ(ByVal fieldId As String, ByVal GQName As String) As String Implements IQuestToolOperator.GetUserValueGQ

        'shortcuts
        Dim gqUserValues As GQuserValues
        Dim gqUserValueEntry As UserValueListEntry
        Dim currUserVal As UserValue
        Dim gqFieldId As String

        Dim i As Integer

        Dim _str_UserValue As String = ""

        gqUserValues = CType(QTOAssessment.UserData.UserDataListGQ.GQuserValues.Item(0), GQuserValues)
        gqFieldId = fieldId

        For i = 0 To gqUserValues.UserValueListEntry.Count - 1
            gqUserValueEntry = CType(gqUserValues.UserValueListEntry.Item(i), UserValueListEntry)
            ' This matches the entry key against the bare fieldId, with no process id appended,
            ' unlike the GQ branch of GetProcessUserValue.
            If gqUserValueEntry.Key = gqFieldId Then
                currUserVal = CType(gqUserValueEntry.Value, UserValue)
                _str_UserValue = currUserVal.TextValue
                Exit For
            End If
        Next

        'returns and empty string, if no value has been stored so far
        Return _str_UserValue

    End Function

    ''' <summary>
    ''' returns the correct texts substituted according to the current assessment language and 
    ''' the multiprocess model selected
    ''' </summary>
    ''' <param name="process"></param>
    ''' <param name="textId">textId in the form of QuestTextId</param>
    ''' <param name="currentObjectNumber">id of the object for which the standard text is searched, if any.
    ''' Can be an empty string</param>
    ''' <param name="currentAttributeNumber">id of the attribute for which the standard text is searched, if any.
    ''' Optional parameter.</param>
    ''' <returns></returns>
    ''' <remarks>This function is only used for processes, not for the GQ</remarks>
    Function GetProcessSpecificText(ByVal process As StandardTextsProcessDimension.Process, _
                                    ByVal textId As String, _
                                    ByVal currentObjectNumber As String, _
                                    ByVal currentAttributeNumber As String) As ProcessSpecText _
    Implements IQuestToolOperator.GetProcessSpecificText

        ' This forwards to the overload that takes a language id, fixed here to the current
        ' assessment language.
        Return GetProcessSpecificText(process, textId, currentObjectNumber, currentAttributeNumber, AssessmentConfiguration.CurrentAssessmentLanguageId)

    End Function

#End Region

End Class
