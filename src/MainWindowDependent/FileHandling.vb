' Manages questionnaire folders, the recent-files menu, loading and saving assessments, leftover
' backup files and demo data for the main window, mostly by delegating to the IQuestToolOperator
' passed to the constructor. setRecentFilesList rebuilds the ribbon's right pane. Each rebuilt
' entry stores an index into UserSettings.RecentFiles, which recentFile_Click hands to
' loadRecentFile, so the tags stay valid only while that list keeps its order.
' copyDefaultQuestionnaire registers numbered questionnaire folders in UserSettings and copies
' their files before saving the path list once. The demo helpers draw from one shared Random to
' fill text boxes and rating scales of the open assessment.
Imports System.Windows.Forms
Imports Torrelio.QuestTool.Config
Imports System.Text
Imports Torrelio.QuestTool.UserControls
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.Logging
Imports Torrelio.Core.DataClasses
Imports System.IO
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.Activation
Imports C1.Win.C1Ribbon

Namespace MainWindowDependent
    Public Class FileHandling
        ''' <summary>
        ''' Operator that every method works through; it is set once in the constructor, and only
        ''' the backup and demo methods check it for Nothing.
        ''' </summary>
        Private assTool As IQuestToolOperator
        Private Const INT_maxRecentFileLength As Integer = 70
        ''' <summary>
        ''' Shared so every instance draws from one sequence instead of creating new time-seeded
        ''' generators that could repeat values.
        ''' </summary>
        Private Shared ReadOnly randomGenerator As New Random()
        Public Sub New(ByRef assTool As IQuestToolOperator)
            Me.assTool = assTool
        End Sub
        Public Sub copyDefaultQuestionnaire()
            'takes the installation path, removes .../1.3 and searches for all "Questionannaires" folders
            'for each Questionannaires_x folder, all data is copied into the directory of the installed tool version
            Dim substringOldPath = PathConstants.Instance.DefaultQuestionnairePath
            ' Drops the last 15 characters of the default questionnaire path; the remainder is the
            ' prefix to which each found folder name is appended.
            substringOldPath = substringOldPath.Substring(0, substringOldPath.Length - 15)
            Dim newPath As String
            Dim pathSearchResult() As String
            Dim isAlreadyInQuestionnairePath As Boolean = False
            ' Only direct children of the startup folder whose names begin with "Questionnaires"
            ' are found, both the plain folder and numbered ones such as "Questionnaires_9".
            pathSearchResult = Directory.GetDirectories(Application.StartupPath, "Questionnaires*")
            newPath = ""

            For i As Integer = 0 To pathSearchResult.Length - 1
                Try
                    ' Appends the tail of the found path from its first "Questionn", so
                    ' "<startup>\Questionnaires_9" becomes prefix & "Questionnaires_9"; if the
                    ' text is not found, Substring throws and the Catch below skips this folder.
                    newPath = substringOldPath & pathSearchResult(i).Substring(pathSearchResult(i).IndexOf("Questionn"), pathSearchResult(i).Length - pathSearchResult(i).IndexOf("Questionn"))
                    ' Only numbered folders are registered and redirected to their inner
                    ' "Questionnaires" subfolder; the plain folder's own files are copied directly
                    ' to prefix & "Questionnaires".
                    If newPath.Contains("Questionnaires_") Then
                        isAlreadyInQuestionnairePath = False
                        'check for data in questionnaire folder
                        For Each qPath As QuestPathItem In assTool.UserSettings.QuestionnairePaths
                            Dim pathInList() As String = newPath.Split("\/".ToCharArray)
                            Dim toBeInsertedPath() As String = qPath.Path.Split("\/".ToCharArray)
                            ' Registered paths end in "\Questionnaires", so their second-to-last
                            ' segment is compared with the last segment of newPath;
                            ' "...\Questionnaires_9\Questionnaires" matches
                            ' "...\Questionnaires_9".
                            If pathInList(pathInList.Length - 1) = toBeInsertedPath(toBeInsertedPath.Length - 2) Then
                                isAlreadyInQuestionnairePath = True
                            End If
                        Next
                        If Not isAlreadyInQuestionnairePath Then
                            'find queestName.txt in Questionnaires folder and set as name for Path-item

                            If File.Exists(newPath & "\Questionnaires\QuestName.txt") Then
                                ' The whole content of QuestName.txt becomes the display name.
                                assTool.UserSettings.QuestionnairePaths.Add(New QuestPathItem With {.Name = File.ReadAllText(newPath & "\Questionnaires\QuestName.txt"), .Path = newPath & "\Questionnaires", .IsDefault = False})
                            Else
                                'read the last letter of the path and set it as name for the Path-item e.G: _9:
                                assTool.UserSettings.QuestionnairePaths.Add(New QuestPathItem With {.Name = newPath.Substring(newPath.Length - 1, 1), .Path = newPath & "\Questionnaires", .IsDefault = False})
                                MessageBoxes.showInfoMessageBox(String.Format(My.Resources.Resources.msgInfoQuestNameNotFound, newPath & "\Questionnaires", ControlChars.NewLine), My.Resources.Resources.msgInfoQuestNameNotFoundHeader)

                            End If
                        End If
                        ' From here both the target and the source point at the inner
                        ' "Questionnaires" subfolder, which is where the files below are copied
                        ' from and to.
                        newPath = newPath & "\Questionnaires"
                        pathSearchResult(i) += "\Questionnaires"
                    End If
                    If Not Directory.Exists(newPath) Then
                        Directory.CreateDirectory(newPath)
                    End If

                    Dim di As DirectoryInfo = New DirectoryInfo(pathSearchResult(i))
                    ' Only top-level files are copied; subfolders of the source are ignored.
                    Dim fiArr As FileInfo() = di.GetFiles("*.*")
                    Dim fri As FileInfo
                    For Each fri In fiArr
                        ' No file is copied onto itself (the installed folder in the demo version):
                        ' Windows refuses that copy, and Mono empties the file first.
                        If System.IO.Path.GetFullPath(newPath & "\" & fri.Name) <> System.IO.Path.GetFullPath(fri.FullName) Then
                            ' Existing files at the target are overwritten.
                            File.Copy(System.IO.Path.Combine(fri.FullName), newPath & "\" & System.IO.Path.Combine(fri.Name), True)
                        End If
                    Next fri
                Catch ex As Exception
                    ' A failure ends the work for this folder only: files already copied stay, and
                    ' the loop continues with the next folder.
                    Logger.log(Me).Debug("Could not create folder for the tool's resources ... " & newPath)
                End Try
            Next
            ' Runs once after the loop, so registrations added before any failure are still
            ' persisted.
            MainWindowModule.saveQuestionnairePathList()
            MainWindowModule.updateDefaultQuestPath()
        End Sub

        Public Sub setRecentFilesList()
            ' Items are collected first because removing them inside the index loop would shift
            ' the remaining items.
            Dim itemsToBeRemoved As New List(Of RibbonItem)
            ' The first two right-pane entries are kept; everything from index 2 onwards is
            ' rebuilt.
            For i As Integer = 2 To MainWindow.ribbonApplicationMenu.RightPaneItems.Count() - 1
                Dim item As RibbonItem = MainWindow.ribbonApplicationMenu.RightPaneItems(i)
                itemsToBeRemoved.Add(item)
            Next
            For Each item As RibbonItem In itemsToBeRemoved
                MainWindow.ribbonApplicationMenu.RightPaneItems.Remove(item)
                item.Dispose()
            Next

            For i As Integer = 0 To assTool.UserSettings.RecentFiles.Count - 1

                Dim filepath As String = assTool.UserSettings.RecentFiles(i)
                If Not String.IsNullOrEmpty(filepath) Then
                    ' Missing files stay in the settings list but get no menu entry.
                    If File.Exists(filepath) Then
                        Dim item As New RibbonListItem
                        AddHandler item.Click, AddressOf recentFile_Click
                        ' The tag is the position in RecentFiles, not in the menu, so skipped
                        ' entries don't misalign later clicks.
                        item.Tag = i
                        Dim innerItem As New RibbonButton
                        ' Long paths keep the first segment and as many trailing segments as fit.
                        ' For "C:\<40 chars>\<20 chars>\<30 chars>" (95 chars), the file (30) and
                        ' then the 20-char folder (total 52) fit, the 40-char one does not, giving
                        ' "C:\...\<20 chars>\<30 chars>".
                        If filepath.Length > INT_maxRecentFileLength Then
                            Dim pathSegments() As String = filepath.Split("\")
                            Dim shortPath As String = ""
                            For j As Integer = pathSegments.Length - 1 To 0 Step -1
                                Dim st As New StringBuilder()

                                Dim tmpString As String = pathSegments.GetValue(j).ToString
                                ' Seventy minus three leaves room for the "..." prefix; separators
                                ' already in shortPath are counted, the one for the current
                                ' segment is not.
                                If shortPath.Length + tmpString.Length < INT_maxRecentFileLength - 3 Then
                                    st.Append("\")
                                    st.Append(tmpString)
                                    st.Append(shortPath)
                                Else
                                    ' The first segment that does not fit ends the walk, and "..."
                                    ' replaces it and everything before it.
                                    st.Append("...")
                                    st.Append(shortPath)
                                    shortPath = st.ToString
                                    Exit For
                                End If
                                shortPath = st.ToString
                                st = Nothing
                            Next
                            Dim sb As New StringBuilder()
                            ' The first segment, such as a drive "C:", is always put back in front
                            ' of the shortened tail.
                            sb.Append(pathSegments.GetValue(0).ToString)
                            sb.Append("\")
                            sb.Append(shortPath)
                            filepath = sb.ToString
                        End If
                        innerItem.Text = filepath
                        item.Items.Add(innerItem)
                        MainWindow.ribbonApplicationMenu.RightPaneItems.Add(item)

                    End If
                End If
            Next
        End Sub

        Private Sub recentFile_Click(ByVal sender As Object, ByVal e As EventArgs)

            Dim item As RibbonListItem = CType(sender, RibbonListItem)
            ' The tag holds the RecentFiles index set in setRecentFilesList.
            Dim itemListIndex As Integer = CType(item.Tag, Integer)
            loadRecentFile(itemListIndex)
        End Sub

        Public Sub loadRecentFile(ByVal index As Integer)
            ' The index must be in range of RecentFiles; the path is read before anything is
            ' closed.
            Dim path As String = assTool.UserSettings.RecentFiles(index)
            If Not assTool.Assessment Is Nothing Then

                ' The save prompt appears only when the open assessment has unsaved user changes.
                If assTool.CurrentAssessmentUserValueChanged Then
                    Select Case MainWindowModule.showSaveFileMessageBox()
                        Case DialogResult.Yes
                            Select Case assTool.SaveAssessment()
                                ' An aborted or cancelled save stops loading and leaves the
                                ' current assessment open.
                                Case DialogResult.Abort, DialogResult.Cancel
                                    Logger.log(Me).Debug("save cancelled")
                                    Exit Sub
                                Case DialogResult.OK
                                    Logger.log(Me).Debug("saved")
                            End Select
                        ' No discards the changes and goes on to close and load.
                        Case DialogResult.No
                        Case DialogResult.Cancel
                            Exit Sub
                    End Select
                End If
                ' Any open assessment is closed before the new one is loaded.
                assTool.CloseAssessment(False)
            End If
            MainWindow.Refresh()
            assTool.LoadAssessment(path)
        End Sub
        Public Sub CloseAssessment()
            assTool.CloseAssessment(True)
        End Sub

        Public Sub LoadNewAssessment()
            MainWindow.Refresh()
            assTool.NewAssessment()
        End Sub
        Public Sub OpenExistingAssessment()
            MainWindow.Refresh()
            assTool.OpenAssessment()
        End Sub

        Public Sub SaveAssessment()
            assTool.SaveAssessment()
            ' Unlike the other save entry points, this one also writes all user settings.
            assTool.SaveAllUserSettings()
        End Sub
        Public Sub SaveAsAssessment()
            assTool.SaveAssessmentAs("")
        End Sub

        Public Sub SaveAssessmentAdvanced()
            assTool.SaveAssessmentAdvanced()
        End Sub

        Public Sub createAssessmentBackUp()
            If Not IsNothing(assTool) Then
                ' Does nothing when no operator was given.
                assTool.createThreadedAssessmentBackupFile()
            End If
        End Sub

        Public Sub checkForOldBackupFiles()
            If Not IsNothing(assTool) And ActivationFeatures.FeatureCanSaveFiles Then
                Try
                    Dim di As DirectoryInfo = New DirectoryInfo(MainWindowModule.AssessmentTool.UserSettings.BackupPath)
                    ' Only top-level files with the tool's assessment extension in the backup
                    ' folder are considered.
                    Dim fiArr As FileInfo() = di.GetFiles("*." & MainWindowModule.AssessmentTool.ToolSettings.AssessmentFileExtension, System.IO.SearchOption.TopDirectoryOnly)
                    ' Keyed by full path, so the dialog lists the files in path order and deletes
                    ' them by full path.
                    Dim backupFilesList As New SortedList
                    If fiArr.Length > 0 Then
                        Dim runningAppIds As New ArrayList
                        Try
                            Using wmiObjectSearcher As New Management.ManagementObjectSearcher("SELECT * FROM Win32_process"), wmiResults As Management.ManagementObjectCollection = wmiObjectSearcher.Get
                            For Each wmiProcessObject As Management.ManagementObject In wmiResults
                                Dim appName As String = CType(wmiProcessObject.GetPropertyValue("Name"), String)
                                ' Strips the ".exe" suffix so process names can be compared with
                                ' the assembly name.
                                If appName.IndexOf(".exe") > -1 Then appName = appName.Substring(0, appName.IndexOf(".exe"))
                                If appName.Equals(My.Application.Info.AssemblyName) Then
                                    ' Process IDs are kept as strings for matching inside file
                                    ' names.
                                    runningAppIds.Add(CType(wmiProcessObject.GetPropertyValue("ProcessId"), String))
                                End If
                                wmiProcessObject.Dispose()
                            Next
                            End Using

                            ' Files are collected only when at least one process with this
                            ' assembly's name is found.
                            If runningAppIds.Count > 0 Then
                                For Each fri In fiArr
                                    Logger.log(Me).Debug("Check for file: " & fri.Name)
                                    Dim isRunning As Boolean = False
                                    For Each id As String In runningAppIds
                                        ' A file whose name contains ".<pid>." for a running
                                        ' instance is in use; with PID 4321, "~a.4321.ext" is
                                        ' skipped while "~a.1200.ext" is offered if no 1200 runs.
                                        If fri.Name.IndexOf("." & id & ".") > -1 Then isRunning = True
                                    Next
                                    ' Only names starting with "~" count as backup files.
                                    If (Not isRunning) AndAlso fri.Name.StartsWith("~") Then
                                        backupFilesList.Add(fri.FullName, fri.Name)
                                    End If
                                Next
                            End If
                        Catch ex As Exception

                        End Try
                        If backupFilesList.Count > 0 Then
                            Dim pathOutput As String = ""
                            For Each entry As DictionaryEntry In backupFilesList
                                ' The message shows file names only; the folder is shown
                                ' separately below.
                                pathOutput &= entry.Value & Environment.NewLine
                            Next
                            Dim strMessage As String = ""
                            Dim filePath As String = assTool.UserSettings.BackupPath
                            strMessage = String.Format(My.Resources.Resources.backupFileNotificationPartOne, My.Application.Info.Title)
                            strMessage &= Environment.NewLine & Environment.NewLine
                            strMessage &= pathOutput & Environment.NewLine
                            strMessage &= My.Resources.Resources.backupFileNotificationPartTwo
                            strMessage &= Environment.NewLine
                            strMessage &= filePath & Environment.NewLine & Environment.NewLine
                            strMessage &= My.Resources.Resources.backupFileNotificationPartThree

                            Dim backupDialog As New BackupFilesDialog(strMessage, filePath)
                            ' Only OK or Yes deletes the listed files; every other answer keeps
                            ' them.
                            Select Case backupDialog.ShowDialog
                                Case DialogResult.Abort, DialogResult.Cancel, DialogResult.No
                                    ' do nothing
                                Case DialogResult.OK, DialogResult.Yes
                                    For Each entry As DictionaryEntry In backupFilesList
                                        ' A failed delete skips only that file; the remaining
                                        ' backups are still deleted.
                                        Try
                                            File.Delete(entry.Key)
                                        Catch ex As Exception
                                            Logger.log(Me).Debug("Could not delete backup file: " & CStr(entry.Key))
                                        End Try
                                    Next
                            End Select
                            ' The dialog is closed and disposed whatever the answer was.
                            backupDialog.Close()
                            backupDialog.Dispose()
                            backupDialog = Nothing
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        End Sub

        Public Sub createTextFile()
            Dim txt As String
            If Not IsNothing(assTool) AndAlso Not IsNothing(assTool.Assessment) Then
                ' The demo note text is both shown and stored in the assessment.
                MainWindow.txtAssessmentNote.Text = My.Resources.demoFileAssessmentNoteText
                SaveAssessmentNote(MainWindow.txtAssessmentNote.Text)
                txt = My.Computer.FileSystem.ReadAllText(PathConstants.Instance.ResourcePath & "\LoremIpsum.txt")
                ' Splitting on both CR and LF and dropping empty entries gives one candidate per
                ' non-blank line.
                Dim lines As String() = txt.Split(vbCrLf.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                ' Only the rich text boxes of the current process are filled.
                For Each rtb As RichTextBox In assTool.CurrentProcess.RichTextTextBoxes
                    rtb.Focus()
                    ' The upper bound of Next is exclusive, so every line index can be chosen.
                    Dim tmpRandom As Integer = randomGenerator.Next(0, lines.Length)
                    rtb.Text = lines(tmpRandom)
                Next
            End If
        End Sub

        Public Sub createDemoFile()
            If Not IsNothing(assTool) AndAlso Not IsNothing(assTool.Assessment) Then
                MainWindow.txtAssessmentNote.Text = My.Resources.demoFileAssessmentNoteText
                SaveAssessmentNote(MainWindow.txtAssessmentNote.Text)
                Dim ratingName As String
                Dim ratingIndex As Integer
                Dim firstFocusName As String
                ' The process collection is indexed from 1.
                For i As Integer = 1 To assTool.AllProcessesToAssess.Count
                    firstFocusName = CStr(assTool.AllProcessesToAssess.Item(i))
                    ' Each process is made current so that CurrentProcess.RatingFields refers to
                    ' its rating controls.
                    assTool.LoadCurrentFillInProcess(firstFocusName)
                    For Each ratingGroup As RatingScaleControl In assTool.CurrentProcess.RatingFields
                        ratingName = ratingGroup.Name
                        ratingGroup.Focus()
                        ' A return of -1 leaves that rating group untouched.
                        ratingIndex = getABtnIndexForDemoFile(firstFocusName, ratingGroup.Name)
                        If ratingIndex <> -1 Then
                            ' The control position inside the rating group is taken as the rating
                            ' step index.
                            Dim tmpbtn As Button = CType(ratingGroup.Controls(ratingIndex), Button)
                            ' Simulates a left click at (2,2) so the button is highlighted as if
                            ' the user had chosen it.
                            ratingGroup.highliteEvent(tmpbtn, New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
                        End If
                    Next
                Next
                ' Afterwards the first process is shown again.
                assTool.LoadCurrentFillInProcess(CStr(assTool.AllProcessesToAssess(1)))
            End If
        End Sub
        Private Function getABtnIndexForDemoFile(ByVal processId As String, ByVal ratingName As String) As Integer
            Dim i As Integer = -1
            Dim numStep As Integer
            ' The number of steps comes from the assessment's global rating scale, so the random
            ' index lies from 0 to numStep - 1.
            numStep = assTool.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute.RatingScaleSteps.RatingStep.Count
            ' Names containing "RatingBPs" or "PA" get a random step; any other name returns -1.
            If ratingName.IndexOf("RatingBPs") > -1 Then
                i = randomGenerator.Next(0, numStep)
            ElseIf ratingName.IndexOf("PA") > -1 Then
                i = randomGenerator.Next(0, numStep)
            End If
            Return i
        End Function
        Public Sub openDemoFile()
            Dim demoFilePath As String
            ' The demo file is looked up in the resource folder as "demo." plus the assessment
            ' extension.
            demoFilePath = PathConstants.Instance.ResourcePath & "demo." & assTool.ToolSettings.AssessmentFileExtension
            ' The current assessment is closed even when no demo file exists, leaving nothing
            ' loaded.
            assTool.CloseAssessment(False)
            If File.Exists(demoFilePath) Then
                assTool.LoadAssessment(demoFilePath)
            End If
        End Sub

        Public Sub showPasswordInfoMessageBox(ByVal action As String)
            ' The action text and a blank line are inserted into the resource message.
            Dim msg As String = String.Format(My.Resources.passwdEditedMsgText, action, Environment.NewLine & Environment.NewLine)
            MessageBoxes.showInfoMessageBox(msg)
            ' Marks the assessment as changed so a later close or load prompts to save.
            assTool.CurrentAssessmentUserValueChanged = True
        End Sub

        ''' <summary>
        ''' The password actions a password form can be asked to perform.
        ''' </summary>
        Enum passwordFormActionType
            createPassword
            removePassword
            askForPassword
        End Enum

        ''' <summary>
        ''' Compares two files byte by byte; it throws FileNotFoundException unless both files
        ''' exist.
        ''' </summary>
        Public Function FileEquals(ByVal path1 As String, ByVal path2 As String) As Boolean
            Dim result As Boolean = True

            If File.Exists(path1) AndAlso File.Exists(path2) Then
                Dim file1 As Byte() = File.ReadAllBytes(path1)
                Dim file2 As Byte() = File.ReadAllBytes(path2)

                ' Files of different length are unequal without reading further.
                If file1.Length = file2.Length Then
                    ' Both files are read fully into memory and every byte is compared; one
                    ' difference makes the result False.
                    For i As Integer = 0 To file1.Length - 1
                        If file1(i) <> file2(i) Then
                            result = False
                        End If
                    Next
                Else
                    result = False
                End If
            Else
                Throw New FileNotFoundException("Could not find files to compare.")
            End If
            Return result
        End Function

    End Class
End Namespace
