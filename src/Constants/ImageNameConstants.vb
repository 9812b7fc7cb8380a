' Maps each user-interface image to its file name in the application's resource folder and loads
' those files on request. The constants hold bare file names; getImagePath puts
' PathConstants.Instance().ResourcePath in front of them, and getImage passes that full path to
' Image.FromFile. ResourcePath is the startup folder's Resources subfolder with a trailing
' separator, resolved once and cached in the PathConstants singleton. When a load fails, it is
' logged at debug level and getImage returns Nothing instead of throwing, so every caller must
' handle a missing image.
Imports Torrelio.QuestTool.MainWindowModule
Imports Torrelio.QuestTool.Logging

Namespace Constants
Public NotInheritable Class ImageNameConstants
    ''''' RIBBON ICONS '''''
    Public Const ABOUT_PICTURE As String = "About.jpg"
    Public Const ASSESSED_ICON As String = "assessed.png"
    Public Const BACKGROUND_IMAGE As String = "background.jpg"
    Public Const BOLD_ICON As String = "bold.gif"
    Public Const CHECKBOX_CHECKED As String = "checkBox-checked.jpg"
    Public Const CHECKBOX_NOT_CHECKED As String = "checkBox-notchecked.jpg"
    Public Const CHECK_SPELLING_ICON As String = "check_spelling.png"
    Public Const CLOSE_BUTTON As String = "closeButton.bmp"
    Public Const COPY_ICON As String = "copy-icon.png"
    Public Const COPY_ICON_CLICKED As String = "copy-icon-clicked.png"
    Public Const COPY_ICON_HIGHLIGHTED As String = "copy-icon-highlighted.png"
    Public Const EXIT_ICON As String = "exit.png"
    Public Const FONT_SIZE_ICON As String = "fontsize.bmp"
    Public Const FORECOLOR_ICON As String = "forecolor.bmp"
    ''' <summary>
    ''' FORECOLOR_ICON and FORECOLOR_ICON2 differ only in format, as do the two highlight entries;
    ''' each constant names its own file, so a name loads only if that exact file exists.
    ''' </summary>
    Public Const FORECOLOR_ICON2 As String = "forecolor.png"
    Public Const GO_BACK_ICON As String = "goBack.gif"
    Public Const GO_FIRST_ICON As String = "goFirst.gif"
    Public Const GO_LAST_ICON As String = "goLast.gif"
    Public Const GO_NEXT_ICON As String = "goNext.gif"
    Public Const HELP_ICON As String = "help.png"
    Public Const HIGHLIGHT_ICON As String = "highlight.bmp"
    Public Const HIGHLIGHT_ICON2 As String = "highlight.png"
    Public Const TORRELIO_LOGO As String = "torrelio_logo.gif"
    Public Const NOT_ANSWERED_ICON As String = "NotAnswered.png"
    Public Const RATING_IN_PROGRESS_ICON As String = "ratingInProgress.png"
    Public Const RATING_COMPLETE_ICON As String = "ratingComplete.png"
    Public Const INFORMATION_ICON As String = "information.png"
    Public Const INSPECTED_ICON As String = "inspected.bmp"
    Public Const ITALIC_ICON As String = "italic.bmp"
    Public Const LANGUAGE_ICON As String = "language.png"
    Public Const LIST_BULLETS_ICON As String = "list_bullets.bmp"
    Public Const MENU_HEADER_IMAGE As String = "header_options.jpg"
    Public Const MERGE_ICON As String = "merge.ico"
    Public Const MERGE_OK_ICON As String = "mergeOk.png"
    Public Const MERGE_NOT_OK_ICON As String = "mergeNOk.png"
    Public Const MISSING_ICON As String = "missing.bmp"
    Public Const MOVE_UP_ICON As String = "moveUp.gif"
    Public Const MOVE_DOWN_ICON As String = "moveDown.gif"
    Public Const NEW_ICON As String = "new.png"
    Public Const NEW_STD_ICON As String = "newStd.png"
    Public Const NO_STATEMENT_ICON As String = "noStatement.bmp"
    Public Const NOT_INSPECTED_ICON As String = "notInspected.bmp"
    Public Const OPEN_ICON As String = "open.png"
    Public Const OPTION_CHECKED As String = "option-checked.jpg"
    Public Const OPTION_NOT_CHECKED As String = "option-notchecked.jpg"
    Public Const OPTIONS_ICON As String = "options.png"
    Public Const OPTIONS_ICON_ICO As String = "options.ico"
    Public Const TOOL_ICON As String = "Quest.ico"
    Public Const PRINT_ICON As String = "print.bmp"
    Public Const RCREFRESH As String = "RCrefresh.gif"
    Public Const REGISTRATION_ICON As String = "registration.png"
    Public Const REFRESH_ICON As String = "refresh.png"
    Public Const REPORT_CANCEL_ICON As String = "cancelReportIcon.png"
    Public Const REPORT_HTML_ICON As String = "reportHtml.gif"
    Public Const REPORT_POWERPOINT_ICON As String = "reportPowerPoint.gif"
    Public Const REPORT_POWERPOINT_TEMPLATE_ICON As String = "reportPowerPointTemplate.gif"
    Public Const REPORT_WINWORD_ICON As String = "reportWinWord.gif"
    Public Const REPORT_EXCEL_ICON As String = "reportExcel.gif"
    Public Const REPORT_EXCEL_TEMPLATE_ICON As String = "reportExcel.gif"
    Public Const REPORT_WINWORD_TEMPLATE_ICON As String = "reportWinWordTemplate.gif"
    ' toolbar icons in toolbar overview
    Public Const RULECHECKER_IGNORED As String = "RuleIgnored_36x36.png"
    Public Const RULECHECKER_NOTIGNORED As String = "RuleNotIgnored_36x36.png"
    Public Const RULECHECKER_ALL_BUTTON_ICON As String = "RuleCheckAll_16x16.png"
    Public Const RULECHECKER_PROCESS_BUTTON_ICON As String = "RuleCheck_16x16.png"
    Public Const RULECHECKER_REFRESH_BUTTON_ICON As String = "RuleRecheck_20x20.png"
    ' toolbar results in toolbar overview
    Public Const RULECHECKER_ERROR As String = "RuleError_36x36.png"
    Public Const RULECHECKER_ERROR_COMMENTED As String = "RuleError_commented_36x36.png"
    Public Const RULECHECKER_WARNING As String = "RuleWarning_36x36.png"
    Public Const RULECHECKER_WARNING_COMMENTED As String = "RuleWarning_commented_36x36.png"
    Public Const RULECHECKER_DETAIL As String = "RuleDetail_36x36.png"
    Public Const RULECHECKER_NOTAPPLICABLE As String = "RuleNotApplicable_36x36.png"
    Public Const RULECHECKER_NOTAPPLICABLE_ICON As String = "RuleNotApplicableIcon_36x19.png"
    Public Const RULECHECKER_SATISFIED As String = "RuleSatisfied_36x36.png"
    Public Const RULECHECKER_INDETERMINED As String = "RuleIndetermined_36x36.png"
    Public Const RULECHECKER_INDETERMINED_ERROR As String = "RuleIndetermined_error_36x36.png"
    Public Const RULECHECKER_INDETERMINED_ERROR_COMMENTED As String = "RuleIndetermined_error_commented_36x36.png"
    Public Const RULECHECKER_INDETERMINED_SATISFIED As String = "RuleIndetermined_satisfied_36x36.png"
    Public Const RULECHECKER_INDETERMINED_SATISFIED_COMMENTED As String = "RuleIndetermined_satisfied_commented_36x36.png"
    Public Const RULECHECKER_INDETERMINED_WARNING As String = "RuleIndetermined_warning_36x36.png"
    Public Const RULECHECKER_INDETERMINED_WARNING_COMMENTED As String = "RuleIndetermined_warning_commented_36x36.png"
    Public Const RULECHECKER_OK As String = "RuleOk_36x36.png"
    Public Const RULECHECKER_WEAKSATISFIED As String = "RuleWeakSatisfied_36x36.png"
    ' toolbar rulechecker status icons
    Public Const RULECHECKER_RAISEWARNING As String = "RuleRaiseWarning_36x36.png"
    Public Const RULECHECKER_RAISEERROR As String = "RuleRaiseError_36x36.png"
    Public Const RULECHECKER_RAISESATISFIED As String = "RuleRaiseSatisfied_36x36.png"
    Public Const RULECHECKER_RAISEINDETERMINED As String = "RuleRaiseIndetermined_36x36.png"
    Public Const SAVE_ICON As String = "save.png"
    ''' <summary>
    ''' Unlike every other entry, the slider is stored as a base name and an extension without the
    ''' dot, so neither constant alone is a name getImage can load; a caller must join them, e.g.
    ''' "slider" &amp; "." &amp; "ico" gives "slider.ico".
    ''' </summary>
    Public Const SLIDER_ICON_NAME As String = "slider"
    Public Const SLIDER_ICON_EXTENSION As String = "ico"
    Public Const SPLIT_BACKGROUND As String = "splitBackground.png"
    Public Const TOOLBAR_FIRST_ICON As String = "first.png"
    Public Const TOOLBAR_BACK_ICON As String = "back.png"
    Public Const TOOLBAR_NEXT_ICON As String = "next.png"
    Public Const TOOLBAR_LAST_ICON As String = "last.png"
    Public Const TOOLBAR_SECOND_SCREEN_ICON As String = "secondScreen.png"
    Public Const UNDERLINE_ICON As String = "underline.png"
    Public Const WARNING_ICON As String = "warning.png"

    Private Sub New()
        ' Prevent instance of this Class
    End Sub

    ''' <summary>
    ''' Builds the path by plain concatenation with the cached resource folder, which already ends
    ''' in a separator. With the program started from C:\App, getImagePath(HELP_ICON) gives
    ''' "C:\App\Resources\help.png". It does not check that the file exists.
    ''' </summary>
    Public Shared Function getImagePath(imageName As String) As String
        Dim imagePath As String = PathConstants.Instance().ResourcePath + imageName
        Return imagePath
    End Function

    ''' <summary>
    ''' Loads a new Image on each call with no caching, so the caller owns the returned object and
    ''' should dispose of it; Image.FromFile keeps the file locked until then.
    ''' </summary>
    Public Shared Function getImage(imageName As String) As Image
        Dim imageFile As Image = Nothing
        Try
            ' Image.FromFile throws both for a missing file and for a file it cannot decode, and
            ' either case ends in the Catch below with imageFile still Nothing.
            imageFile = Image.FromFile(getImagePath(imageName))
        Catch ex As Exception
            ' The message says "could not find" for every failure, including an undecodable file.
            Logger.log(GetType(ImageNameConstants)).Debug("could not find image: " + imageName)
        End Try
        Return imageFile
    End Function
End Class
End Namespace
