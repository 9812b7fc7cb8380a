Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.UserFieldDefinitions
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Logging

Namespace Reporting
Partial Public Class ReportGenerator
    Implements IDisposable

    ''' <summary>
    ''' Numbers the popups of the HTML pages, so every popup on a page has its own element id.
    ''' </summary>
    Private htmlPopupCounter As Integer = 0

#Region "Layout tree helpers"

    ''' <summary>
    ''' The display level filter of all report writers: a node is written when its absolute level
    ''' is at most MaxDisplayLevel; negative levels mark notes and are written only when
    ''' considerSettings is set. "undefined" and non-numeric levels count as 0. With
    ''' ignoreVisibilitySettings every node counts as level 1 and notes are written.
    ''' </summary>
    Private Function isShownInReport(ByVal node As LayoutNode, ByVal reportApp As ReportApplication, ByVal ignoreVisibilitySettings As Boolean, ByRef considerSettings As Boolean) As Boolean
        ' The level stays 0 when the text is "undefined" or cannot be parsed, because TryParse
        ' writes 0 into displayLevel on failure. Such nodes therefore pass whenever
        ' MaxDisplayLevel is at least 0.
        Dim displayLevel As Integer = 0
        If node.DisplayLevel <> "undefined" Then
            Integer.TryParse(node.DisplayLevel, displayLevel)
        End If
        ' considerSettings is an output for the caller, which uses it to decide whether notes and
        ' other user values of this node are written. It is set on every call, including calls
        ' that return False.
        considerSettings = reportApp.DisplayNotes
        If ignoreVisibilitySettings Then
            displayLevel = 1
            considerSettings = True
        End If
        ' Worked example with MaxDisplayLevel 2 and DisplayNotes off: level -1 fails the first
        ' test, level 2 passes and level 3 fails the second test. With DisplayNotes on, level -2
        ' passes because Math.Abs turns it into 2. The forced level 1 is still compared against
        ' MaxDisplayLevel, so a MaxDisplayLevel of 0 hides even forced nodes.
        Return Not (considerSettings = False And displayLevel < 0) And Math.Abs(displayLevel) <= reportApp.MaxDisplayLevel
    End Function

    ''' <summary>
    ''' The user value of a UserField node: the key joins content and object number, e.g. "Notes"
    ''' and "1.2" give "Notes;1.2". A value stored with the process wins over a general question
    ''' value. Missing values give "".
    ''' </summary>
    Private Function getReportUserValue(ByVal node As LayoutNode, ByVal processId As String) As String
        ' Starting from "" means a field with neither a general question value nor a stored
        ' process value gives "".
        Dim userValue As String = ""
        ' The same key serves both lookups below: the general question store and the process's
        ' ProcessUserValues.
        Dim userValueId As String = node.Content & ";" & node.ObjectNumber
        ' Only object numbers ending in ".GQ" consult the general question store. Any other field
        ' gets its value from the process alone.
        If node.ObjectNumber.EndsWith(".GQ") Then
            userValue = CurrentQuestToolOperator.GetUserValueGQ(userValueId, node.ObjectNumber)
        End If
        Dim processEntry As AssessedProcessEntry = CurrentQuestToolOperator.Assessment.UserData.UserDataListProcesses.Item(processId)
        ' When the process holds a value under the same key, it replaces the general question
        ' value fetched above. A process that is not in the list keeps that earlier value.
        If Not IsNothing(processEntry) Then
            Dim processUserValue As UserValue = processEntry.ProcessUserValues.Item(userValueId)
            If Not IsNothing(processUserValue) Then
                userValue = processUserValue.TextValue
            End If
        End If
        ' Turns a Nothing result from either store into "". Callers can then compare the value
        ' with strings and pass it on without their own null checks.
        Return If(userValue, "")
    End Function

    ''' <summary>
    ''' Stored values 0 to 3 map to the evidence texts; an empty value reads as not inspected.
    ''' </summary>
    Private Shared Function getEvidenceComboText(ByVal userValue As String) As String
        ' Nothing and "" both read as not inspected, which is the same text as stored value 2.
        If String.IsNullOrEmpty(userValue) Then
            Return My.Resources.cmbItemNotInspected
        End If
        ' Under Option Strict Off, CInt converts the string. A non-numeric value throws
        ' InvalidCastException. A number outside 0 to 3 falls through to the "" below: for example
        ' "3" gives the no-statement text and "7" gives "".
        Select Case CInt(userValue)
            Case 0
                Return My.Resources.cmbItemInspected
            Case 1
                Return My.Resources.cmbItemMissing
            Case 2
                Return My.Resources.cmbItemNotInspected
            Case 3
                Return My.Resources.cmbItemNoStatement
        End Select
        ' For an unknown number the HTML writer's drawHTMLUserText returns "", so no empty span is
        ' written.
        Return ""
    End Function

    ''' <summary>
    ''' Stored values 0 to 2 map to the applicability texts; an empty value reads as OK.
    ''' </summary>
    Private Shared Function getApplicableComboText(ByVal userValue As String) As String
        ' Nothing and "" both read as OK, the same text as stored value 0.
        If String.IsNullOrEmpty(userValue) Then
            Return My.Resources.cmbItemOK
        End If
        ' The conversion follows the same rules as the evidence combo: non-numeric input throws,
        ' and numbers other than 0, 1 and 2 give "".
        Select Case CInt(userValue)
            Case 0
                Return My.Resources.cmbItemOK
            Case 1
                Return My.Resources.cmbItemNotOK
            Case 2
                Return My.Resources.cmbItemNotApplicable
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' A rating of "-1" (reset) or "" is shown as the unrated picture, whose name has no number.
    ''' </summary>
    Private Shared Function getRatingPictureSuffix(ByVal userValue As String) As String
        ' Example: "2" gives "2", so the picture name becomes ratingField2.png. "-1" gives "", so
        ' the name becomes ratingField.png. An empty value passes through unchanged to that same
        ' unrated name.
        If userValue = "-1" Then
            Return ""
        End If
        Return userValue
    End Function

    ''' <summary>
    ''' The text of an RTF value; a value that is no RTF is returned as it is.
    ''' </summary>
    Private Shared Function getPlainText(ByVal rtfText As String) As String
        ' Nothing or "" returns at once, without creating a control.
        If String.IsNullOrEmpty(rtfText) Then
            Return ""
        End If
        Try
            ' The RichTextBox parses the RTF and exposes its plain Text. Using disposes the
            ' control after each call.
            Using box As New RichTextBox
                box.Rtf = rtfText
                Return box.Text
            End Using
        Catch ex As ArgumentException
            ' RichTextBox.Rtf raises ArgumentException for text that is not RTF. Plain text stored
            ' in an RTF field therefore comes back unchanged.
            Return rtfText
        End Try
    End Function

#End Region

#Region "Word"

    ''' <summary>
    ''' Writes the layout of one process to Word. Does nothing when no assessment is loaded. Errors
    ''' while writing are not passed on: unless the generator is disposing, the user sees a message
    ''' and the report thread is aborted.
    ''' </summary>
    Private Sub WriteReportChildNode(ByVal reportProcess As ReportWordProcess, ByVal reportApp As ReportWordApplication)
        ' Without a loaded assessment the method returns silently, before the argument check. A
        ' missing root is reported only while an assessment exists.
        If Not CurrentQuestToolOperator.Assessment Is Nothing Then
            If reportProcess Is Nothing OrElse reportProcess.RootNode Is Nothing Then
                ' This is thrown outside the Try, so it reaches the caller instead of the message
                ' box below. Its message is the error title resource.
                Throw New ArgumentNullException(My.Resources.msgErrorTitle)
            End If
            Try
                ' The walk starts with ignoreVisibilitySettings False and noFormatting False, so
                ' the ribbon level and notes settings apply to the whole process layout.
                WriteReportChildNodeRecursive(reportProcess.RootNode, reportProcess, reportApp, False)
            Catch ex As Exception
                ' While the generator is disposing, the exception is swallowed with neither a
                ' message nor an abort.
                If Disposing = False Then
                    showErrorMessageBox(My.Resources.msgReportingErrorWord)
                    ' The message box is shown before the abort, so the user is told about the
                    ' failure before the report thread is stopped.
                    ReportThread.Abort()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Walks the layout tree depth first, like WritePowerPointChildNodeRecursive: each child that
    ''' passes the display level filter is written, then its own children; headings, rows,
    ''' paragraphs and cells are closed after their children. User values other than ratings are
    ''' written only with notes (or ignoreVisibilitySettings). With noFormatting user texts and
    ''' notes go in as plain text.
    ''' </summary>
    Private Sub WriteReportChildNodeRecursive(ByVal parentNode As LayoutNode, ByVal reportProcess As ICurrentProcess, ByVal reportApp As ReportWordApplication, ByVal ignoreVisibilitySettings As Boolean, Optional ByVal noFormatting As Boolean = False)
        ' This guard is checked at every level, so a Nothing parent stops the recursion.
        If CurrentQuestToolOperator.Assessment Is Nothing OrElse parentNode Is Nothing Then
            Return
        End If
        ' reportProcess must also implement IReportProcess, otherwise CType throws
        ' InvalidCastException. The id is read once and reused for every lookup in this subtree.
        Dim processId As String = CType(reportProcess, IReportProcess).ProcessId

        For Each currentNode As LayoutNode In parentNode.ChildNodes
            Dim considerSettings As Boolean
            ' considerSettings is recomputed for each node. A child's notes are governed by its
            ' own level, not by its parent's.
            Dim shown As Boolean = isShownInReport(currentNode, reportApp, ignoreVisibilitySettings, considerSettings)

            If shown Then
                Select Case currentNode.NodeType
                    ' A heading starts a new line in the heading's style. The closing step after
                    ' the children switches back to "standard", so everything the heading's
                    ' subtree writes carries the heading format.
                    Case "h1", "h2", "h3"
                        reportApp.newLine()
                        reportApp.formatText(currentNode.NodeType)
                    Case "field"
                        Select Case currentNode.FieldType
                            Case "prozessspezificText"
                                ' The process specific text is taken from the standard texts of
                                ' the current process, selected by content, object number and
                                ' process attribute number.
                                Dim currentProcess As StandardTextsProcessDimension.Process = CurrentQuestToolOperator.Assessment.StandardTextsPD.Processes.Item(processId)
                                reportApp.addText(CurrentQuestToolOperator.GetProcessSpecificText(currentProcess, currentNode.Content, currentNode.ObjectNumber, currentNode.ProcessAttributeNumber).ProcSpecText)
                                reportApp.addSpace()
                            Case "fixText"
                                ' The status bar text is set before each kind of write, so the
                                ' user can follow the report's progress.
                                reportApp.StatusBarValues.OptionalStatusText = My.Resources.reportingStatusMsgAddFixText
                                reportApp.addText(CurrentQuestToolOperator.GetFixText(currentNode.Content))
                                reportApp.addSpace()
                            Case "UserField"
                                ' A field name that is not defined in UserFieldsList is skipped
                                ' without output.
                                Dim userField As UserField = CurrentQuestToolOperator.Assessment.UserFields.UserFieldsList.Item(currentNode.Content)
                                If Not userField Is Nothing Then
                                    Dim userValue As String = getReportUserValue(currentNode, processId)
                                    Select Case userField.Type
                                        ' Ratings and process control pictures ignore
                                        ' considerSettings. They appear even when notes are
                                        ' excluded from the report.
                                        Case "ratingField"
                                            reportApp.StatusBarValues.OptionalStatusText = My.Resources.reportingStatusMsgAddRatingField
                                            reportApp.addRatingField(getRatingPictureSuffix(userValue), "ratingField")
                                        Case "processControl"
                                            reportApp.addProcessControl(getRatingPictureSuffix(userValue))
                                        Case "TextOnly", "Combobox"
                                            ' Every value type from here on is written only when
                                            ' considerSettings is set, that is with notes enabled
                                            ' or visibility settings ignored.
                                            If considerSettings Then
                                                reportApp.StatusBarValues.OptionalStatusText = My.Resources.reportingStatusMsgAddUserText
                                                writeWordUserText(reportApp, userValue, noFormatting)
                                            End If
                                        Case "RTF"
                                            If considerSettings Then
                                                reportApp.StatusBarValues.OptionalStatusText = My.Resources.reportingStatusMsgAddRTFText
                                                ' With noFormatting, the note is reduced to plain
                                                ' text by getPlainText. Otherwise the RTF goes in
                                                ' with its formatting.
                                                If noFormatting Then
                                                    reportApp.addText(getPlainText(userValue))
                                                Else
                                                    reportApp.addRTFText(userValue)
                                                End If
                                            End If
                                        Case "EvidenceCombo"
                                            If considerSettings Then
                                                reportApp.StatusBarValues.OptionalStatusText = My.Resources.reportingStatusMsgAddEvidenceText
                                                writeWordUserText(reportApp, getEvidenceComboText(userValue), noFormatting)
                                            End If
                                        Case "ApplicableCombo"
                                            If considerSettings Then
                                                reportApp.StatusBarValues.OptionalStatusText = My.Resources.reportingStatusMsgAddApplicableText
                                                writeWordUserText(reportApp, getApplicableComboText(userValue), noFormatting)
                                            End If
                                        Case "Checkbox"
                                            If considerSettings Then
                                                ' The raw stored value is handed over as it is. Its
                                                ' meaning is left to addCheckBox, and to addOption
                                                ' below.
                                                reportApp.addCheckBox(userValue)
                                            End If
                                        Case "Option"
                                            If considerSettings Then
                                                reportApp.addOption(userValue)
                                            End If
                                    End Select
                                End If
                        End Select
                    Case "text"
                        ' Layout text is trimmed before matching. The tokens "%nbsp;", "br" and
                        ' "hr" stand for a space, a line break and a horizontal line.
                        Select Case currentNode.Content.Trim
                            Case "%nbsp;"
                                reportApp.addSpace()
                            Case "br"
                                reportApp.newLine()
                            Case "hr"
                                reportApp.StatusBarValues.OptionalStatusText = My.Resources.reportingStatusMsgAddHR
                                reportApp.addHorizontalLine()
                            Case Else
                                reportApp.StatusBarValues.OptionalStatusText = My.Resources.reportingStatusMsgAddText
                                ' Any other text is written trimmed and followed by a space, so
                                ' the texts of neighbouring nodes do not run together.
                                reportApp.addText(currentNode.Content.Trim)
                                reportApp.addSpace()
                        End Select
                End Select
            End If

            ' The recursion runs whether or not this node is shown. A hidden container still
            ' writes its visible descendants, because the filter acts per node, not per subtree.
            WriteReportChildNodeRecursive(currentNode, reportProcess, reportApp, ignoreVisibilitySettings, noFormatting)

            ' Closing steps run only for shown nodes, matching the opening steps above. A hidden
            ' h1 neither sets nor resets the heading style.
            If shown Then
                Select Case currentNode.NodeType
                    Case "h1", "h2", "h3"
                        reportApp.newLine()
                        reportApp.formatText("standard")
                    ' Rows and paragraphs end with a line break and cells with a space. A table
                    ' row therefore becomes one line, with its cells separated by spaces.
                    Case "tr", "p"
                        reportApp.newLine()
                    Case "td"
                        reportApp.addSpace()
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picks the plain addText for noFormatting and addUserText otherwise. Text, evidence and
    ''' applicability values all go through here, so all three follow the noFormatting switch in the
    ''' same way.
    ''' </summary>
    Private Shared Sub writeWordUserText(ByVal reportApp As ReportWordApplication, ByVal text As String, ByVal noFormatting As Boolean)
        If noFormatting Then
            reportApp.addText(text)
        Else
            reportApp.addUserText(text)
        End If
    End Sub

#End Region

#Region "HTML"

    ''' <summary>
    ''' Renders a layout tree as HTML: the layout's own tags are kept, fields become their texts,
    ''' pictures and notes, and process specific texts with a popup become a link that opens the
    ''' popup (showPopup/hidePopup of the page). Nodes filtered out by the display level lose their
    ''' own output, but their children are still rendered.
    ''' </summary>
    Public Function DrawHTMLChildNodeRecursive(ByVal parentNode As LayoutNode, ByVal reportApp As ReportHTMLApplication, ByVal reportProcess As HTMLReportProcess) As String
        ' The guard returns "" when no assessment is loaded or the parent is Nothing, which ends
        ' the recursion.
        Dim reportHtml As New StringBuilder
        If CurrentQuestToolOperator.Assessment Is Nothing OrElse parentNode Is Nothing Then
            Return ""
        End If

        For Each currentNode As LayoutNode In parentNode.ChildNodes
            Dim considerSettings As Boolean
            ' closingTag is reset for each node. It stays "" for fields, texts and filtered nodes,
            ' so only tags opened here are closed after the children.
            Dim closingTag As String = ""

            ' ignoreVisibilitySettings is always False here, so the HTML report always follows the
            ' ribbon's level and notes settings.
            If isShownInReport(currentNode, reportApp, False, considerSettings) Then
                Select Case currentNode.NodeType
                    Case "table"
                        ' The width comes from FormatDefinedWidth and is written into the
                        ' attribute without encoding.
                        reportHtml.Append("<table width=""" & currentNode.FormatDefinedWidth & """>" & Environment.NewLine)
                        closingTag = "</table>" & Environment.NewLine
                    ' Only the listed node types become tags. Any other type writes no tag of its
                    ' own, but its children are still rendered below.
                    Case "tr", "td", "p", "b", "i", "u", "s", "strike", "sub", "sup", "em", "strong", "big", "small", "center", "caption", "h1", "h2", "h3", "h4", "h5", "h6", "ul", "ol", "li"
                        reportHtml.Append("<" & currentNode.NodeType & ">")
                        closingTag = "</" & currentNode.NodeType & ">"
                    Case "field"
                        ' considerSettings is passed on, so drawHTMLField decides whether notes
                        ' and other user values appear.
                        reportHtml.Append(drawHTMLField(currentNode, reportApp, reportProcess, considerSettings))
                    Case "text"
                        Select Case currentNode.Content.Trim
                            Case "%nbsp;"
                                reportHtml.Append("&nbsp;")
                            Case "br"
                                reportHtml.Append("<br/>")
                            Case "hr"
                                reportHtml.Append("<hr/>")
                            Case Else
                                ' HtmlEncode turns characters such as <, > and & in the layout
                                ' text into entities before encodeStringToHTML processes the
                                ' result. Unlike in the Word and Excel writers, the content is not
                                ' trimmed here.
                                reportHtml.Append(reportProcess.encodeStringToHTML(Net.WebUtility.HtmlEncode(currentNode.Content)))
                        End Select
                End Select
            End If

            ' Children come before the closing tag: a shown td holding a text node gives
            ' "<td>text</td>", while a hidden td gives just "text".
            reportHtml.Append(DrawHTMLChildNodeRecursive(currentNode, reportApp, reportProcess))
            reportHtml.Append(closingTag)
        Next

        Return reportHtml.ToString
    End Function

    ''' <summary>
    ''' Builds the HTML of one field node. It returns "" for unknown field types, undefined user
    ''' fields and user values held back by considerSettings. As in the Word writer, rating and
    ''' process control pictures are written regardless of considerSettings.
    ''' </summary>
    Private Function drawHTMLField(ByVal node As LayoutNode, ByVal reportApp As ReportHTMLApplication, ByVal reportProcess As HTMLReportProcess, ByVal considerSettings As Boolean) As String
        Select Case node.FieldType
            Case "prozessspezificText"
                Dim currentProcess As StandardTextsProcessDimension.Process = CurrentQuestToolOperator.Assessment.StandardTextsPD.Processes.Item(reportProcess.ProcessId)
                Dim processSpecificText As ProcessSpecText = CurrentQuestToolOperator.GetProcessSpecificText(currentProcess, node.Content, node.ObjectNumber, node.ProcessAttributeNumber)
                Dim text As String = reportProcess.encodeStringToHTML(Net.WebUtility.HtmlEncode(processSpecificText.ProcSpecText))
                ' Only the "PopupOnly" type becomes a popup link. Every other process specific
                ' text is written as encoded text followed by a space.
                If processSpecificText.PopupType.Equals("PopupOnly") Then
                    Return drawHTMLPopup(text, processSpecificText.PopUpId, reportProcess)
                End If
                Return text & " "
            Case "fixText"
                Return reportProcess.encodeStringToHTML(Net.WebUtility.HtmlEncode(CurrentQuestToolOperator.GetFixText(node.Content))) & " "
            Case "UserField"
                Dim userField As UserField = CurrentQuestToolOperator.Assessment.UserFields.UserFieldsList.Item(node.Content)
                If userField Is Nothing Then
                    Return ""
                End If
                Dim userValue As String = getReportUserValue(node, reportProcess.ProcessId)
                Select Case userField.Type
                    Case "ratingField"
                        ' With the value "2", the src ends in "/ratingField2.png". The alt text is
                        ' the rating acronym, so the rating can still be read when the picture is
                        ' missing.
                        Return "<img src=""./" & reportApp.DirectoryPicture & "/ratingField" & getRatingPictureSuffix(userValue) & ".png"" alt=""" & CurrentQuestToolOperator.getRatingAcronymForPractice(userValue) & """/>"
                    Case "processControl"
                        Return "<img src=""./" & reportApp.DirectoryPicture & "/processControl" & getRatingPictureSuffix(userValue) & ".png"" alt=""" & Net.WebUtility.HtmlEncode(userValue) & """/>"
                End Select
                ' Every user field type handled after this point is a note-like value and is
                ' skipped without notes.
                If Not considerSettings Then
                    Return ""
                End If
                Select Case userField.Type
                    Case "TextOnly", "Combobox"
                        Return drawHTMLUserText(userValue, reportProcess)
                    Case "EvidenceCombo"
                        Return drawHTMLUserText(getEvidenceComboText(userValue), reportProcess)
                    Case "ApplicableCombo"
                        Return drawHTMLUserText(getApplicableComboText(userValue), reportProcess)
                    Case "RTF"
                        ' An empty note writes nothing, not even the rtf div.
                        If String.IsNullOrEmpty(userValue) Then
                            Return ""
                        End If
                        Dim rtfHtml As String = ""
                        ' A note that cannot be converted is written as an empty rtf block.
                        Try
                            rtfHtml = reportApp.convertRtfToHtml(userValue)
                        Catch ex As Exception
                            Logger.log(Me).Debug("Could not convert a note to HTML: " & ex.Message)
                        End Try
                        Return "<div class=""rtf"">" & rtfHtml & "</div>"
                    Case "Checkbox"
                        ' Only the exact value "1" checks the box. The disabled attribute makes
                        ' the page show it read-only.
                        Return "<input type=""checkbox"" disabled=""disabled""" & If(userValue = "1", " checked=""checked""", "") & "/>"
                    Case "Option"
                        Return "<input type=""radio"" disabled=""disabled""" & If(userValue = "1", " checked=""checked""", "") & "/>"
                End Select
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Wraps a user text in a span of class userField, encoded the same way as layout text and
    ''' followed by a space. Empty text gives "", so no empty span is written.
    ''' </summary>
    Private Shared Function drawHTMLUserText(ByVal text As String, ByVal reportProcess As HTMLReportProcess) As String
        If String.IsNullOrEmpty(text) Then
            Return ""
        End If
        Return "<span class=""userField"">" & reportProcess.encodeStringToHTML(Net.WebUtility.HtmlEncode(text)) & "</span> "
    End Function

    ''' <summary>
    ''' A hyperlink popup becomes a plain link. Any other popup becomes a link that shows a hidden
    ''' box with the popup's caption and text, closed by its close button.
    ''' </summary>
    Private Function drawHTMLPopup(ByVal linkText As String, ByVal popupId As String, ByVal reportProcess As HTMLReportProcess) As String
        Dim popup As Assessment.QuestPopups.PopupLangDependentContent = CurrentQuestToolOperator.GetPopUpText(popupId)
        ' For a hyperlink popup, ContentText is used as the link target and opens in a new window.
        ' This branch does not advance the counter.
        If popup.PopupType.Equals("hyperlinks") Then
            Return "<a href=""" & Net.WebUtility.HtmlEncode(popup.ContentText) & """ target=""_blank"">" & linkText & "</a> "
        End If
        ' The counter is incremented before use, so the first popup gets "popup1". This method
        ' never resets it, so ids keep growing across calls on the same generator.
        htmlPopupCounter += 1
        Dim elementId As String = "popup" & htmlPopupCounter
        ' The ids passed to showPopup and hidePopup match the div's id, which is what lets the
        ' page find the box. The box starts hidden. The close button picture uses the fixed path
        ' ./Pics, independent of DirectoryPicture.
        Return "<a class=""linkFake"" onclick=""showPopup('" & elementId & "')"">" & linkText & "</a> " &
            "<div class=""popup"" id=""" & elementId & """ style=""visibility:hidden"">" &
            "<img src=""./Pics/closeButton.bmp"" alt=""x"" onclick=""hidePopup('" & elementId & "')""/> " &
            "<b>" & Net.WebUtility.HtmlEncode(popup.CaptionText) & "</b><br/>" &
            reportProcess.encodeStringToHTML(Net.WebUtility.HtmlEncode(popup.ContentText)) & "</div>"
    End Function

#End Region

#Region "Excel"

    ''' <summary>
    ''' Excel counts as installed when it can be started.
    ''' </summary>
    Public Function ExcelInstalled() As Boolean
        ' The check starts a full Excel instance and quits it again. Any exception, whatever its
        ' cause, reads as Excel not being installed.
        Try
            Dim excelApplication As New NetOffice.ExcelApi.Application()
            ' Quit ends the started Excel process, and Dispose then releases the COM proxy.
            excelApplication.Quit()
            excelApplication.Dispose()
            Return True
        Catch ex As Exception
            Logger.log(Me).Debug("Excel could not be started: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The report settings of the ribbon, as the Excel reports use them.
    ''' </summary>
    Private Function newExcelReportApplication() As ReportExcelApplication
        ' The ribbon list runs from the most to the least detailed level. Example: with 4 items,
        ' index 0 gives MaxDisplayLevel 4 and the last item, index 3, gives 1.
        Dim maxDisplayLevel As Integer = MainWindow.ribbonComboBoxReportsDescription.Items.Count - MainWindow.ribbonComboBoxReportsDescription.SelectedIndex
        Return New ReportExcelApplication(MainWindow.ribbonToggleButtonReportsIncludeNotesInReport.Pressed, maxDisplayLevel,
                                          MainWindow.ribbonToggleButtonReportsSequenceOwn.Pressed, MainWindow.ribbonToggleButtonReportsIncludeCharts.Pressed,
                                          MainWindow.ribbonToggleButtonReportingValuesPercent.Pressed)
    End Function

    ''' <summary>
    ''' Asks for the Excel file to write; "" when the user cancels.
    ''' </summary>
    Private Function getExcelSaveFileName(ByVal fileNameProposal As String, ByVal extension As String) As String
        Dim fileDialog As New SaveFileDialog
        With fileDialog
            ' The filter offers only the given extension. DefaultExt adds it when the user types a
            ' name without one.
            .Filter = "Microsoft Excel (*" & extension & ")|*" & extension
            .FilterIndex = 1
            .FileName = fileNameProposal
            .RestoreDirectory = True
            .DefaultExt = extension
            .Title = My.Resources.reportingSaveGeneratedReportTo
        End With
        ' Any result other than OK, such as Cancel or closing the dialog, gives "".
        If fileDialog.ShowDialog() = DialogResult.OK Then
            Return fileDialog.FileName
        End If
        Return ""
    End Function

    ''' <summary>
    ''' The Excel report: one row per selected process with its id, name, reached capability level
    ''' and the text of its layout, written to a new workbook.
    ''' </summary>
    Public Sub GenerateExcelReport()
        ' Report menu items are disabled for the whole run. Every exit path below turns them back
        ' on with switchMenuItemsForReport(True).
        switchMenuItemsForReport(False)
        Dim reportApp As ReportExcelApplication = newExcelReportApplication()
        ' This report is always saved as .xls, and the proposal is built from an empty template
        ' name.
        Dim fileName As String = getExcelSaveFileName(getSaveFileName(""), ".xls")
        If String.IsNullOrEmpty(fileName) Then
            switchMenuItemsForReport(True)
            Return
        End If

        Dim excelApplication As NetOffice.ExcelApi.Application
        Try
            ' Creating the Application fails when Excel cannot be started. The user is told, and
            ' the method returns before the wait cursor is set.
            excelApplication = New NetOffice.ExcelApi.Application()
        Catch ex As Exception
            showErrorMessageBox(My.Resources.reportingExcelNotInstalled)
            switchMenuItemsForReport(True)
            Return
        End Try
        SetMouseWaiting()
        excelApplication.Visible = ReportExcelApplication.ExcelShouldBeVisible
        ' With alerts off, Excel shows no prompts during the run, for example when SaveAs
        ' overwrites an existing file.
        excelApplication.DisplayAlerts = False
        Dim workbook As NetOffice.ExcelApi.Workbook = excelApplication.Workbooks.Add()
        ' COM collections are 1-based, so index 1 is the first sheet of the new workbook.
        Dim worksheet As NetOffice.ExcelApi.Worksheet = workbook.Worksheets(1)

        ' Every row index points at the current sheet row; the columns are given out on first use.
        Array.Clear(columnCount, 0, columnCount.Length)
        ' The loop checks continueGenerating before each process and stops once it turns False.
        continueGenerating = True
        ' Row 1 holds the four column captions.
        setExcelRow(1)
        writeIDToExcel(ReportExcelApplication.CellNames.rowProcessAcr, ReportExcelApplication.CellNames.columnProcessAcr, "Id", worksheet)
        writeIDToExcel(ReportExcelApplication.CellNames.rowProcessName, ReportExcelApplication.CellNames.columnProcessName, My.Resources.idfProcess, worksheet)
        writeIDToExcel(ReportExcelApplication.CellNames.rowRating, ReportExcelApplication.CellNames.columnRating, "CL", worksheet)
        writeIDToExcel(ReportExcelApplication.CellNames.rowNotes, ReportExcelApplication.CellNames.columnNotes, My.Resources.notes, worksheet)

        ' Each process gets its own row, starting at 2 below the captions.
        Dim sheetRow As Integer = 1
        ' Only the selected processes are listed. UserDefinedSequence chooses between the user's
        ' own order and the default one.
        For Each process As KeyValuePair(Of Integer, String) In getProcessesForReport(ReportIdentifierParameterValues.Selected, reportApp.UserDefinedSequence, False)
            If Not continueGenerating Then
                Exit For
            End If
            sheetRow += 1
            setExcelRow(sheetRow)
            ' setupReportProcess builds the layout tree of this process, and its RootNode feeds
            ' the notes column.
            Dim reportProcess As ReportExcelProcess = CType(CurrentQuestToolOperator.setupReportProcess(process.Value, New ReportExcelProcess), ReportExcelProcess)
            writeIDToExcel(ReportExcelApplication.CellNames.rowProcessAcr, ReportExcelApplication.CellNames.columnProcessAcr, process.Value, worksheet)
            writeIDToExcel(ReportExcelApplication.CellNames.rowProcessName, ReportExcelApplication.CellNames.columnProcessName, CurrentQuestToolOperator.getProcessNameForProcessId(process.Value, False), worksheet)
            ' The CL column gets the stored "CLreached" process value unchanged.
            writeIDToExcel(ReportExcelApplication.CellNames.rowRating, ReportExcelApplication.CellNames.columnRating, CurrentQuestToolOperator.GetProcessUserValue("CLreached", process.Value), worksheet)
            ' The notes column holds the process layout as plain text, filtered by the ribbon
            ' settings and trimmed at both ends.
            writeIDToExcel(ReportExcelApplication.CellNames.rowNotes, ReportExcelApplication.CellNames.columnNotes, getExcelTextRecursive(reportProcess.RootNode, process.Value, reportApp, False).Trim, worksheet)
        Next

        Try
            ' A failed save is only reported. Excel is still closed below, so no instance is left
            ' running.
            workbook.SaveAs(fileName)
        Catch ex As Exception
            showErrorMessageBox(My.Resources.reportingExcelCouldNotSave & " " & ex.Message)
        End Try
        Try
            ' Close(False) discards unsaved changes, since the workbook was already saved above.
            ' Errors while closing are only logged.
            workbook.Close(False)
            excelApplication.Quit()
            excelApplication.Dispose()
        Catch ex As Exception
            Logger.log(Me).Debug("Could not close Excel: " & ex.Message)
        End Try
        SetMouseNormal()
        switchMenuItemsForReport(True)
    End Sub

    ''' <summary>
    ''' Points every logical row index at the same sheet row, so all values written for one process
    ''' land in that row.
    ''' </summary>
    Private Sub setExcelRow(ByVal sheetRow As Integer)
        For i As Integer = 0 To rowCount.Length - 1
            rowCount(i) = sheetRow
        Next
    End Sub

    ''' <summary>
    ''' Gives the logical column its sheet column: the first one after all columns given out so
    ''' far whose header cell is still empty.
    ''' </summary>
    Private Sub getNextEmptyColumn(ByVal worksheet As NetOffice.ExcelApi.Worksheet, ByVal columnIndex As Integer)
        ' Right after Array.Clear all entries are 0, so the search starts at sheet column 1.
        ' Example: with columns 1 and 3 given out and the header of column 4 filled, the logical
        ' column gets column 5.
        Dim sheetColumn As Integer = columnCount.Max() + 1
        While Not String.IsNullOrEmpty(CStr(worksheet.Cells(1, sheetColumn).Value))
            sheetColumn += 1
        End While
        columnCount(columnIndex) = sheetColumn
    End Sub

    ''' <summary>
    ''' The MS Excel report: a copy of the selected Excel template in which every cell holding a
    ''' report identifier is replaced by that identifier's text.
    ''' </summary>
    Public Sub GenerateMSExcelReport()
        switchMenuItemsForReport(False)
        Dim templateName As String = ""
        With MainWindow.ReportsContent.FlexGridReportExcelTemplateList
            ' The template path comes from the row selected in the template grid. A missing or
            ' empty path stops the run with an error before any dialog opens.
            templateName = CStr(.Item(.RowSel, "templatePath"))
        End With
        If String.IsNullOrEmpty(templateName) Then
            switchMenuItemsForReport(True)
            showErrorMessageBox(My.Resources.msgErrorNoValidTemplateSelected)
            Return
        End If
        Dim reportApp As ReportExcelApplication = newExcelReportApplication()
        ' Only ".xlsx" templates keep their extension. Any other template, for example
        ' "report.xlsm", is saved as ".xls".
        Dim extension As String = If(templateName.EndsWith(".xlsx"), ".xlsx", ".xls")
        Dim fileName As String = getExcelSaveFileName(getSaveFileName(templateName), extension)
        If String.IsNullOrEmpty(fileName) Then
            switchMenuItemsForReport(True)
            Return
        End If

        Dim excelProcess As ReportMSExcelProcess
        Try
            ' Opening the template can fail, for example on a missing or locked file. The user
            ' sees the reason, and the menus are turned back on.
            excelProcess = New ReportMSExcelProcess(templateName)
        Catch ex As Exception
            showErrorMessageBox(My.Resources.reportingExcelCouldNotOpen & " " & ex.Message)
            switchMenuItemsForReport(True)
            Return
        End Try
        SetMouseWaiting()
        Try
            ' A cell whose text is not an identifier gets Nothing and stays unchanged. An
            ' identifier that yields "" clears the cell.
            For Each cell As NetOffice.ExcelApi.Range In excelProcess.getTextCells()
                Dim text As String = getExcelTextForIdentifier(CStr(cell.Value), reportApp)
                If Not IsNothing(text) Then
                    cell.Value = text
                End If
            Next
            ' SaveAs sits inside the same Try as the filling loop. A failure in either shows the
            ' could-not-save message.
            excelProcess.SaveAs(fileName)
        Catch ex As Exception
            showErrorMessageBox(My.Resources.reportingExcelCouldNotSave & " " & ex.Message)
        Finally
            ' Finally releases the template and restores the cursor and menus after success and
            ' failure alike.
            excelProcess.Dispose()
            SetMouseNormal()
            switchMenuItemsForReport(True)
        End Try
    End Sub

    ''' <summary>
    ''' The text for a cell of an MS Excel template, or Nothing when the cell holds no identifier
    ''' (or a chart identifier), so the cell stays as it is.
    ''' </summary>
    Private Function getExcelTextForIdentifier(ByVal cellText As String, ByVal reportApp As ReportExcelApplication) As String
        Dim identifier As ReportIdentifier
        Try
            ' Any exception while parsing the cell text means the cell holds no identifier.
            identifier = New ReportIdentifier(cellText, CurrentQuestToolOperator)
        Catch ex As Exception
            Return Nothing
        End Try
        ' Chart identifiers are left in place, because only text is written into template cells.
        If Not identifier.IsValid OrElse identifier.IsChartsIdentifier Then
            Return Nothing
        End If

        If identifier.IsDefaultIdentifier Then
            ' Of the default identifiers, only TOOL_TITLE is filled, with the application title.
            ' All others leave the cell unchanged.
            If identifier.Identifier = DefaultReportIdentifiers.TOOL_TITLE Then
                Return My.Application.Info.Title
            End If
            Return Nothing
        End If
        ' Process identifiers and general questions render the whole layout of their process.
        If identifier.IsProcessIdentifier OrElse identifier.IsGeneralQuestion Then
            Return getExcelTextForProcess(identifier.ProcessId, reportApp)
        End If

        ' A layout identifier and a specific identifier can both apply to one cell. Their texts
        ' are appended in that order.
        Dim text As String = ""
        If Not IsNothing(identifier.IdentifierProcess) Then
            If identifier.IsLayoutIdentifier Then
                ' Layouts are filtered by the ribbon settings. Specific identifiers below pass
                ' True, so every node in them counts as level 1 and their notes are included.
                text &= getExcelTextRecursive(identifier.IdentifierProcess.IdentifierLayouts(identifier.Identifier), identifier.IdentifierProcess.ProcessId, reportApp, False)
            End If
            If identifier.IsSpecificIdentifier Then
                text &= getExcelTextRecursive(identifier.IdentifierProcess.IdentifierDictionary.Item(identifier.Identifier), identifier.IdentifierProcess.ProcessId, reportApp, True)
            End If
        End If
        ' Trim removes the trailing spaces and new lines of the rendered text. Without an
        ' identifier process, the result is "" and the cell is cleared.
        Return text.Trim
    End Function

    ''' <summary>
    ''' Builds a new layout for the process id and renders the whole tree with the ribbon settings,
    ''' trimmed. This is the text that process and general question identifiers receive.
    ''' </summary>
    Private Function getExcelTextForProcess(ByVal processId As String, ByVal reportApp As ReportExcelApplication) As String
        Dim reportProcess As ReportExcelProcess = CType(CurrentQuestToolOperator.setupReportProcess(processId, New ReportExcelProcess), ReportExcelProcess)
        Return getExcelTextRecursive(reportProcess.RootNode, processId, reportApp, False).Trim
    End Function

    ''' <summary>
    ''' The plain text of a layout tree for a cell: the same nodes as in the Word report, ratings as
    ''' their acronyms, notes without formatting, rows and line breaks as new lines.
    ''' </summary>
    Private Function getExcelTextRecursive(ByVal parentNode As LayoutNode, ByVal processId As String, ByVal reportApp As ReportExcelApplication, ByVal ignoreVisibilitySettings As Boolean) As String
        Dim text As New StringBuilder
        ' The guard returns "" when no assessment is loaded or the parent is Nothing, which ends
        ' the recursion.
        If CurrentQuestToolOperator.Assessment Is Nothing OrElse parentNode Is Nothing Then
            Return ""
        End If

        For Each currentNode As LayoutNode In parentNode.ChildNodes
            Dim considerSettings As Boolean
            Dim shown As Boolean = isShownInReport(currentNode, reportApp, ignoreVisibilitySettings, considerSettings)
            If shown Then
                Select Case currentNode.NodeType
                    Case "field"
                        Select Case currentNode.FieldType
                            Case "prozessspezificText"
                                Dim currentProcess As StandardTextsProcessDimension.Process = CurrentQuestToolOperator.Assessment.StandardTextsPD.Processes.Item(processId)
                                ' Each text written into a cell is followed by a space, so
                                ' neighbouring nodes stay apart on the same line.
                                text.Append(CurrentQuestToolOperator.GetProcessSpecificText(currentProcess, currentNode.Content, currentNode.ObjectNumber, currentNode.ProcessAttributeNumber).ProcSpecText & " ")
                            Case "fixText"
                                text.Append(CurrentQuestToolOperator.GetFixText(currentNode.Content) & " ")
                            Case "UserField"
                                Dim userField As UserField = CurrentQuestToolOperator.Assessment.UserFields.UserFieldsList.Item(currentNode.Content)
                                If Not userField Is Nothing Then
                                    Dim userValue As String = getReportUserValue(currentNode, processId)
                                    Select Case userField.Type
                                        Case "ratingField"
                                            ' The rating is written as its acronym and, like
                                            ' processControl, regardless of considerSettings.
                                            text.Append(CurrentQuestToolOperator.getRatingAcronymForPractice(userValue) & " ")
                                        Case "processControl"
                                            text.Append(userValue & " ")
                                    End Select
                                    ' The same values as in the Word writer are held back here
                                    ' when notes are excluded and visibility settings are not
                                    ' ignored.
                                    If considerSettings Then
                                        Select Case userField.Type
                                            Case "TextOnly", "Combobox"
                                                text.Append(userValue & " ")
                                            Case "RTF"
                                                Try
                                                    ' RTFformating reduces the note to text for the
                                                    ' cell. Input it rejects with ArgumentException is
                                                    ' written as it was stored.
                                                    text.Append(reportApp.RTFformating(userValue) & " ")
                                                Catch ex As ArgumentException
                                                    text.Append(userValue & " ")
                                                End Try
                                            Case "EvidenceCombo"
                                                text.Append(getEvidenceComboText(userValue) & " ")
                                            Case "ApplicableCombo"
                                                text.Append(getApplicableComboText(userValue) & " ")
                                            Case "Checkbox", "Option"
                                                ' Example: "1" gives "[x] "; "0" or "" gives "[ ] ".
                                                ' Checkboxes and options look the same in a cell.
                                                text.Append(If(userValue = "1", "[x] ", "[ ] "))
                                        End Select
                                    End If
                                End If
                        End Select
                    Case "text"
                        Select Case currentNode.Content.Trim
                            Case "%nbsp;"
                                text.Append(" ")
                            ' A horizontal line cannot be drawn in a cell, so it becomes a line
                            ' break, just like "br".
                            Case "br", "hr"
                                text.Append(Environment.NewLine)
                            Case Else
                                text.Append(currentNode.Content.Trim & " ")
                        End Select
                End Select
            End If

            ' The recursion runs whether or not this node is shown, so a hidden container still
            ' contributes its visible descendants.
            text.Append(getExcelTextRecursive(currentNode, processId, reportApp, ignoreVisibilitySettings))

            If shown Then
                Select Case currentNode.NodeType
                    ' Headings, rows and paragraphs end with a new line. Unlike the Word writer,
                    ' cells add nothing, since their texts already end in spaces.
                    Case "tr", "p", "h1", "h2", "h3"
                        text.Append(Environment.NewLine)
                End Select
            End If
        Next
        Return text.ToString
    End Function

#End Region

#Region "Template crypto"

    ''' <summary>
    ''' Decrypts an encrypted template (.syw for Word, .syp for PowerPoint) into a temporary file,
    ''' with the key its report uses, and returns that file's path; a plain template, which the
    ''' reports read without decrypting, is copied there as it is. The caller deletes the file.
    ''' </summary>
    Public Shared Function getDecrypt(ByVal fileName As String) As String
        ' GetTempFileName creates an empty file with a unique name. Each branch below overwrites
        ' it.
        Dim tempFile As String = Path.GetTempFileName()
        ' The kind of template is chosen by the file ending alone, compared with case sensitivity.
        If fileName.EndsWith(".syp") Then
            ' Each encrypted kind has its own pass phrases, turned into key bytes by CreateKey and
            ' IV bytes by CreateIV.
            EncryptDecryptFile(fileName, tempFile, CreateKey("<ENCRYPTION_KEY>"), CreateIV("<ENCRYPTION_IV>"), CryptoAction.ActionDecrypt)
        ElseIf fileName.EndsWith(".syw") Then
            EncryptDecryptFile(fileName, tempFile, CreateKey("<TEMPLATE_CRYPTO_KEY>"), CreateIV("<TEMPLATE_CRYPTO_IV>"), CryptoAction.ActionDecrypt)
        Else
            ' Overwrite must be True, because GetTempFileName has already created the target file.
            File.Copy(fileName, tempFile, True)
        End If
        Return tempFile
    End Function

    ''' <summary>
    ''' The 256 bit AES key derived from a pass phrase.
    ''' </summary>
    Private Shared Function CreateKey(ByVal passPhrase As String) As Byte()
        ' The SHA-256 digest is 32 bytes long, which makes Aes use a 256 bit key.
        Using sha As SHA256 = SHA256.Create()
            Return sha.ComputeHash(Encoding.UTF8.GetBytes(passPhrase))
        End Using
    End Function

    ''' <summary>
    ''' The 128 bit initialisation vector derived from a pass phrase.
    ''' </summary>
    Private Shared Function CreateIV(ByVal passPhrase As String) As Byte()
        ' The MD5 digest is 16 bytes long, matching the 128 bit AES block size that an IV must
        ' have.
        Using md5Hash As MD5 = MD5.Create()
            Return md5Hash.ComputeHash(Encoding.UTF8.GetBytes(passPhrase))
        End Using
    End Function

    ''' <summary>
    ''' Encrypts or decrypts inPath (AES, CBC) into outPath, which is overwritten.
    ''' </summary>
    Private Shared Sub EncryptDecryptFile(ByVal inPath As String, ByVal outPath As String, ByVal key As Byte(), ByVal iv As Byte(), ByVal direction As CryptoAction)
        ' Aes.Create uses CBC mode and PKCS7 padding unless told otherwise.
        Using aesAlgorithm As Aes = Aes.Create()
            Using transform As ICryptoTransform = If(direction = CryptoAction.ActionEncrypt, aesAlgorithm.CreateEncryptor(key, iv), aesAlgorithm.CreateDecryptor(key, iv))
                Using input As New FileStream(inPath, FileMode.Open, FileAccess.Read)
                    Using output As New FileStream(outPath, FileMode.Create, FileAccess.Write)
                        ' The streams are opened and closed in nested order. Disposing the
                        ' CryptoStream writes the final padded block before the output file
                        ' closes. On decryption, a padding mismatch raises CryptographicException
                        ' at that point.
                        Using cryptoStream As New CryptoStream(output, transform, CryptoStreamMode.Write)
                            ' The whole input is streamed through the transform, so the file is
                            ' never held in memory at once.
                            input.CopyTo(cryptoStream)
                        End Using
                    End Using
                End Using
            End Using
        End Using
    End Sub

#End Region

End Class
End Namespace
