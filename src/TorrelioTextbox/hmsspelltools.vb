' Spell-checks rich text boxes through a hidden Word instance. hmsinit starts Word and clears the
' session lists. hmsspellcheckcollection walks the boxes starting from the focused one, and
' hmsspellcheck copies each box's text into a new Word document, walks Word's spelling errors and
' lets the user settle each one in frm_hmsspelledit. Corrections go straight into the box, which
' is saved after every word. The replace-always and ignore-always lists live in this instance, so
' they span every box checked until the next hmsinit, which must run before any check.
Imports NetOffice.WordApi
Imports NetOffice.WordApi.Enums
Imports Torrelio.QuestTool.Logging

Namespace TorrelioTextbox
Public Class hmsspelltools

    Public started As Boolean = False

    Private wordapp As NetOffice.WordApi.Application = Nothing

    ''' <summary>
    ''' Replace-always pairs: row 0 holds the wrong word and row 1 its replacement, one column per
    ''' pair. Pairs sit in the second dimension because ReDim Preserve can only grow the last one,
    ''' and the last column is kept empty as the free slot for the next pair.
    ''' </summary>
    Private arrAlwaysChange As String(,) = New String(0, 0) {}
    ''' <summary>
    ''' Nothing until hmsinit; like arrAlwaysChange, its last element is the empty free slot.
    ''' </summary>
    Private arrAlwaysIgnore As String()

    ''' <summary>
    ''' Applied to both the Word selection and the document range before the box text is typed in.
    ''' </summary>
    Private HcurrentLanguageId As Integer = 2057
    Public Property currentLanguageId As Integer
        Get
            Return Me.HcurrentLanguageId
        End Get
        Set(ByVal value As Integer)
            Me.HcurrentLanguageId = value
        End Set
    End Property

    ''' <summary>
    ''' Joins the active custom dictionary's folder and file name with a backslash; gives Nothing
    ''' when Word isn't started or reading the dictionary throws.
    ''' </summary>
    Function getuserdict() As String
        If Me.started Then
            Try
                Dim path As String = wordapp.CustomDictionaries.ActiveCustomDictionary.Path + "\" + wordapp.CustomDictionaries.ActiveCustomDictionary.Name
                Return path
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function

    Private Sub startword()
        If IsNothing(Me.wordapp) Then
            Me.wordapp = New NetOffice.WordApi.Application
            Me.wordapp.Visible = False
        End If
        Me.started = True
    End Sub

    ''' <summary>
    ''' Returns False only when Word can't be started; otherwise both lists are reset to one empty
    ''' slot, discarding earlier always-change and always-ignore choices.
    ''' </summary>
    Public Function hmsinit() As Boolean
        Try
            Me.startword()
        Catch ex As Exception
            Return False
        End Try
        ReDim arrAlwaysChange(1, 0)
        ReDim arrAlwaysIgnore(0)
        Return True
    End Function

    Public Sub test()
    End Sub

    ''' <summary>
    ''' A failing Quit, including when Word was never started, is ignored, so the state is reset
    ''' either way.
    ''' </summary>
    Public Sub hmsshutdown()
        Try
            Me.wordapp.Quit(False)
        Catch ex As Exception

        End Try
        Me.started = False
        Me.wordapp = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when the user aborted the whole check in the dialog; skipped boxes return
    ''' False.
    ''' </summary>
    Public Function hmsspellcheck(ByRef box As hmstextbox) As Boolean
        ' Names have the form id;categoryId, e.g. "12;7" gives paramCatId "7"; a name without ';'
        ' makes GetValue(1) throw to the caller.
        Dim paramName As String() = box.Name.Split(";")
        Dim paramId As String = paramName.GetValue(0)
        Dim paramCatId As String = paramName.GetValue(1)
        Dim paramCat As Assessment.UserFieldDefinitions.UserField = AssessmentTool.Assessment.UserFields.UserFieldsList(paramCatId)
        Dim initValue As String = ""
        If Not paramCat Is Nothing Then
            Dim values As ArrayList = AssessmentTool.GetPredefinedValues(paramCat)
            initValue = values(0).ToString
            ' A box is checked only when its category has a non-empty first predefined value and
            ' the box's RTF, newlines removed, differs from it.
            If Not String.IsNullOrEmpty(initValue) AndAlso Not initValue.Equals(box.Rtf.Replace(System.Environment.NewLine, "")) Then
                Return Me.doTheTorrelioSpellCheck(box)
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Types the box text into a new Word document and settles each Word spelling error through the
    ''' dialog. On Abort it restores the grammar option, closes the document unsaved and returns
    ''' True; otherwise it returns False.
    ''' </summary>
    Private Function doTheTorrelioSpellCheck(ByVal box As hmstextbox) As Boolean
        Dim wordobj As Document = Me.wordapp.Documents.Add

        Me.wordapp.Selection.LanguageID = currentLanguageId
        Me.wordapp.Selection.NoProofing = False

        Dim wordrng As Range = wordapp.ActiveDocument.Range
        wordrng.LanguageID = currentLanguageId

        Try
            ' Selecting from 0 to the story end makes TypeText replace whatever the new document
            ' already holds.
            Dim endInt As Integer = Me.wordapp.Selection.EndKey(WdUnits.wdStory)
            Logger.log(Me).Debug("endInt: " & endInt)
            Me.wordapp.Selection.SetRange(0, endInt)
            If Not String.IsNullOrEmpty(box.Text) Then
                Me.wordapp.Selection.TypeText(box.Text)
            Else
                ' An empty box becomes one space, a document with no spelling errors.
                Me.wordapp.Selection.TypeText(" ")
            End If
        Catch ex As Exception
            wordrng.InsertAfter(box.Text)
        End Try

        wordrng = wordapp.ActiveDocument.Range
        ' Turns off Word's automatic language detection so the language id set above is kept.
        wordapp.CheckLanguage = False

        ' Only spelling errors are collected; the user's grammar setting is restored on both exit
        ' paths.
        Dim optval As Boolean = wordapp.Options.CheckGrammarWithSpelling
        wordapp.Options.CheckGrammarWithSpelling = False

        Dim winTop As Integer
        Dim winLeft As Integer

        ' Both saved coordinates at 0 means no dialog has closed yet, so it is placed relative to
        ' the main window's centre; otherwise it reopens where it last closed.
        If (torrelioSpellEditTop = 0 And torrelioSpellEditLeft = 0) Then
            winTop = My.Forms.MainWindow.Top + CInt(My.Forms.MainWindow.Height / 2) - 145
            winLeft = My.Forms.MainWindow.Left + CInt(My.Forms.MainWindow.Width / 2) - 265
        Else
            winTop = Torrelio.QuestTool.MainWindowModule.torrelioSpellEditTop
            winLeft = Torrelio.QuestTool.MainWindowModule.torrelioSpellEditLeft
        End If

        Dim win As New frm_hmsspelledit(winTop, winLeft)

        Dim errcoll As ProofreadingErrors = wordrng.SpellingErrors
        If errcoll.Count > 0 Then
            Try
                box.Focus()
                Dim j As Integer
                Dim strWrongword As String
                Dim winrslt As System.Windows.Forms.DialogResult
                Dim i As Integer
                Dim colsugg As SpellingSuggestions
                Dim start As Integer

                For i = 1 To errcoll.Count
                    strWrongword = errcoll.Item(i).Text

                    'Skip getting suggestions for ignore always
                    If Me.GetIgnore(strWrongword) >= 0 Then GoTo skipword

                    'is it on my always change list
                    j = Me.GetAlways(strWrongword)
                    ' A stored pair is applied without the dialog: in the box by String.Replace
                    ' and in the Word copy by Find.Execute, whose last argument 2 replaces all.
                    ' Because replace-all doesn't touch the Word copy, a later error for the same
                    ' word lands here, e.g. a second "teh" once "teh"/"the" is stored.
                    If j >= 0 Then
                        'replace this word and all others too
                        box.Text = box.Text.Replace(Me.arrAlwaysChange(0, j), Me.arrAlwaysChange(1, j))
                        With Me.wordapp.Selection.Find
                            .Text = Me.arrAlwaysChange(0, j)
                            .Replacement.Text = Me.arrAlwaysChange(1, j)
                            .Forward = True
                            .Format = False
                            .MatchCase = False
                            .MatchWholeWord = False
                            .MatchWildcards = False
                            .MatchSoundsLike = False
                            .MatchAllWordForms = False

                        End With
                        Me.wordapp.Selection.Find.Execute(Me.arrAlwaysChange(0, j), False, False, False, False, False, True, False, False, Me.arrAlwaysChange(1, j), 2)
                        GoTo skipword
                    End If

                    win.edit_error.Text = strWrongword
                    win.edit_replace.Text = strWrongword

                    'Find the word in the actual text control
                    Try
                        ' Find selects the match and returns its start or -1, so ScrollToCaret
                        ' brings the word into view.
                        start = box.Find(strWrongword, System.Windows.Forms.RichTextBoxFinds.WholeWord)
                        ' Mono misses a whole word at the very end of some boxes.
                        If start < 0 Then start = box.Find(strWrongword)
                    Catch ex As Exception
                    End Try

                    box.ScrollToCaret()

                    ' The first suggestion is preset as the replacement; with none, edit_replace
                    ' keeps the wrong word.
                    colsugg = errcoll.Item(i).GetSpellingSuggestions
                    win.list_suggestion.Items.Clear()
                    If colsugg.Count > 0 Then
                        For j = 1 To colsugg.Count
                            If j = 1 Then
                                'set replace text to first suggestion
                                win.edit_replace.Text = colsugg.Item(j).Name
                            End If
                            win.list_suggestion.Items.Add(colsugg.Item(j).Name)

                        Next
                    Else
                        win.list_suggestion.Items.Add("No suggestions.")
                    End If
                    winrslt = win.ShowDialog
                    Select Case winrslt
                        ' Returning True also makes hmsspellcheckcollection skip the remaining
                        ' boxes and the completion message.
                        Case Windows.Forms.DialogResult.Abort
                            'close all
                            Me.wordapp.Options.CheckGrammarWithSpelling = optval
                            win.Dispose()
                            Try
                                wordobj.Close(False)
                            Catch ex As Exception
                            End Try
                            Return True
                        Case Windows.Forms.DialogResult.Cancel
                            GoTo skipword
                        Case Else

                    End Select

                    Select Case win.buttonpressed
                        Case "replaceword"
                            'replace text
                            ' Selected again: Mono drops the selection while the dialog is shown.
                            If start >= 0 Then
                                box.Select(start, strWrongword.Length)
                                box.SelectedText = win.edit_replace.Text
                            End If
                            Logger.log(Me).Debug("Replace word")
                            GoTo skipword
                        ' The pair goes into the free column and a new empty column is added: from
                        ' the initial single column, "teh"/"the" fills column 0 and the array
                        ' grows to two columns.
                        Case "replaceall"
                            'replace text
                            box.Text = box.Text.Replace(win.edit_error.Text, win.edit_replace.Text)
                            Logger.log(Me).Debug("Replace all")
                            'add to my list to replace always
                            Dim i1 As Long = UBound(Me.arrAlwaysChange, 2)
                            Me.arrAlwaysChange(0, i1) = win.edit_error.Text
                            Me.arrAlwaysChange(1, i1) = win.edit_replace.Text
                            ReDim Preserve Me.arrAlwaysChange(1, i1 + 1)
                        Case "ignoreword"
                            GoTo skipword
                        ' Same free-slot scheme as replaceall; afterwards control reaches skipword
                        ' like the other cases.
                        Case "ignoreall"
                            'add string to always ignore.
                            Dim i1 As Long = UBound(Me.arrAlwaysIgnore)
                            Me.arrAlwaysIgnore(i1) = win.edit_error.Text
                            ReDim Preserve Me.arrAlwaysIgnore(i1 + 1)
                    End Select
skipword:
                    ' Saves the box as its focus loss does; under Mono the box gets no focus back
                    ' after the dialog, so no focus loss would save the correction.
                    AssessmentTool.saveRTFUserValue(box, EventArgs.Empty)
                Next

            Catch ex As Exception

            End Try
        End If

        ' Reached when all errors were handled, when there were none, or when an exception in the
        ' loop was swallowed.
        win.Dispose()
        Try
            Me.wordapp.Options.CheckGrammarWithSpelling = optval
            wordobj.Close(False)
        Catch ex As Exception

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Matches when a stored wrong word equals WrongWord. The empty free slot never matches.
    ''' </summary>
    Private Function GetAlways(ByVal WrongWord As String) As Long
        Dim i As Long

        For i = 0 To UBound(Me.arrAlwaysChange, 2)
            If Me.arrAlwaysChange(0, i) = WrongWord Then
                GetAlways = i
                Exit Function
            End If
        Next
        GetAlways = -1
    End Function

    Private Function GetIgnore(ByVal WrongWord As String) As Long
        Dim i As Long

        ' Guards calls made before hmsinit, while the list is still Nothing.
        If IsNothing(Me.arrAlwaysIgnore) Then Return -1

        For i = 0 To UBound(Me.arrAlwaysIgnore)
            If Me.arrAlwaysIgnore(i) = WrongWord Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' An exception on one box is swallowed and the next box is checked; the completion message
    ''' shows unless the user aborted.
    ''' </summary>
    Public Sub hmsspellcheckcollection(ByRef colhmstextbox As Collection)
        Dim singlebox As hmstextbox
        Dim currentBox As Integer = 0
        Dim index As Integer = 0
        ' currentBox is the 0-based position of the focused box, or 0 when none has focus.
        For Each singlebox In colhmstextbox
            If singlebox.Focused Then
                currentBox = index
                Exit For
            End If
            index = index + 1
        Next
        'Now create our sorted list of boxes to parse.
        Dim sortedBoxList As New SortedList
        For index = 0 To colhmstextbox.Count - 1
            ' Collection is 1-based, so index 0 maps to the focused box. With 4 boxes and the
            ' second focused (currentBox 1), the order is items 2, 3, 4, 1.
            Dim currentIndex As Integer = index + currentBox + 1
            If currentIndex > colhmstextbox.Count Then
                currentIndex = currentIndex - colhmstextbox.Count
            End If
            sortedBoxList.Add(index, colhmstextbox.Item(currentIndex))
        Next
        Dim iCtr As Integer
        For iCtr = 0 To sortedBoxList.Count - 1
            Dim currentBoxItem As hmstextbox = CType(sortedBoxList.Item(iCtr), hmstextbox)
            Try
                Dim top As Integer ' Declare a height
                ' Aims to centre the box in the visible area; the value is clamped to 0..Maximum
                ' and the pane is moved up by it.
                top = currentBoxItem.Top - My.Forms.MainWindow.FillinContent.PicFillIn.Height / 2 - currentBoxItem.Height / 2 ' The current box top location
                If top > My.Forms.MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum Then
                    My.Forms.MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = My.Forms.MainWindow.FillinContent.ScrollbarInfoNotesPane.Maximum
                ElseIf top < 0 Then
                    My.Forms.MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = 0
                Else
                    My.Forms.MainWindow.FillinContent.ScrollbarInfoNotesPane.Value = top
                End If
                My.Forms.MainWindow.FillinContent.PicInfoNotesPane.Top = 0 - My.Forms.MainWindow.FillinContent.ScrollbarInfoNotesPane.Value

                ' Lets the scrolled pane repaint before the modal dialog blocks.
                System.Windows.Forms.Application.DoEvents() 'doevent updates the GUI

                Dim result As Boolean = False

                result = hmsspellcheck(currentBoxItem)
                If result = True Then Return
            Catch ex As Exception

            End Try
        Next

        FillInGui.HighliteCurrentSlider = False
        My.Forms.MainWindow.FillinContent.PicInfoNotesPane.Focus()
        FillInGui.HighliteCurrentSlider = True
        MessageBox.Show(My.Resources.msgSpellCheckCompleted, My.Resources.captionSpellChecker, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

    End Sub

End Class
End Namespace
