' Keeps rotating backup copies of the current assessment and derives rating values for the fill-in
' screen. createAssessmentBackupFile serializes the assessment into a numbered per-instance backup
' slot and then hands that file to alwaysCreatedBackupFile, which mirrors it into a fixed pair of
' slots. getAttributeRatingBySliderId turns the weighted numeric user ratings of one process
' attribute into a whole percentage, and saveAttributeRating pushes such a value onto the matching
' slider control. calculateReachedCL fills the shared field QTOsortedProcessAttributes with stored
' percentages keyed by capability level, and getReachedAmount reads that field, so it only gives
' meaningful results after calculateReachedCL has rebuilt it.
Imports System.IO
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.GlobalSettings

Partial Public Class QuestToolOperator
    Implements IQuestToolOperator

#Region "Members"
    ' The current fillin process contains information of the current process that one 
    ' is working with
#End Region

#Region "Methods"
#Region "Serialization"

    ''' <summary>
    ''' Picks the next numbered backup slot for this running instance, shifting older slots down
    ''' when all BackupFileAmount slots are taken, then serializes the assessment there and mirrors
    ''' it.
    ''' </summary>
    Private Sub createAssessmentBackupFile()
        Logger.log(Me).Debug("Start backup")
        Dim backupFileName As String = ""
        ' Upper bound on numbered backup slots kept per running instance.
        Dim backupFileSize As Integer = Me.QTOUserSettings.BackupFileAmount
        Dim currentBackUpPath As String = ""
        If (Not Directory.Exists(Me.QTOUserSettings.BackupPath)) Then
            Directory.CreateDirectory(Me.QTOUserSettings.BackupPath)
        End If
        ' The leading backslash is needed because the name is appended directly to BackupPath; the
        ' "~" prefix is what the directory filter below looks for.
        Dim backupBaseName As String = "\~"
        If (String.IsNullOrEmpty(Me.QTOAssessment.AssessmentPath)) Then
            backupBaseName += My.Resources.Resources.newAssessment + "."
        Else
            backupBaseName += Path.GetFileNameWithoutExtension(Me.QTOAssessment.AssessmentPath)
            backupBaseName += "."
        End If
        Dim processId As String = ""
        Try
            ' The process id is converted to text and embedded in every name, so backups from
            ' several running instances keep separate numbered sets.
            processId = System.Diagnostics.Process.GetCurrentProcess.Id
        Catch ex As Exception
            processId = "asdf"
        End Try
        Logger.log(Me).Debug("proccessId: " & processId)
        ' The trailing ".0" means the slot number is appended after a zero, so slot 3 becomes
        ' ".03".
        backupBaseName += processId & ".0"

        Dim lsSorted As New SortedList
        Try
            Dim dirInfo = New DirectoryInfo(MainWindowModule.AssessmentTool.UserSettings.BackupPath)
            ' Only top-level files carrying the assessment extension are considered.
            Dim allFiles As IO.FileInfo() = dirInfo.GetFiles("*." + MainWindowModule.AssessmentTool.ToolSettings.AssessmentFileExtension, SearchOption.TopDirectoryOnly)

            For Each fileInfo As IO.FileInfo In allFiles
                ' Keeps only backups of this instance: names starting with "~" and containing
                ' ".<processId>.".
                If ((fileInfo.Name.IndexOf("." & processId & ".") > -1 AndAlso fileInfo.Name.StartsWith("~"))) Then
                    ' Key is the full path and value the bare name; the rotation below parses the
                    ' name and moves the file by its path.
                    lsSorted.Add(fileInfo.FullName, fileInfo.Name)
                End If
            Next
        Catch ex As Exception
            ' If listing fails, lsSorted holds only what was added so far, so a low slot number is
            ' chosen and no rotation takes place.
            Logger.log(Me).Debug("ERRROOORRRRR")
        End Try


        If lsSorted.Count < backupFileSize Then
            ' Example: two existing backups of "Plan" under id 4711 give
            ' "\~Plan.4711.03.<extension>" beneath BackupPath.
            currentBackUpPath = Me.QTOUserSettings.BackupPath + backupBaseName + (lsSorted.Count + 1).ToString + "." + Me.ToolSettings.AssessmentFileExtension
            Try
                ' Creates an empty file to claim the name and closes it at once so the serializer
                ' can open it.
                Dim myFile As System.IO.FileStream = System.IO.File.Create(currentBackUpPath)
                myFile.Close()
            Catch ex As Exception

            End Try
        Else

            ' All slots are in use, so the files are renumbered by their parsed slot index before
            ' the newest one is written.
            Dim mySortedList = New SortedList

            ' Integer keys sort in numeric order; a repeated index keeps only the
            ' first file found.
            For Each e As DictionaryEntry In lsSorted


                Dim strCurrent As String = e.Value
                ' Takes the characters between ".<processId>." and the next ".", e.g. "03" from
                ' "~Plan.4711.03.<extension>"; its numeric value is the sort key for the
                ' rotation.
                Dim indexStart As Integer = strCurrent.IndexOf("." & processId & ".") + 2 + processId.Length
                strCurrent = strCurrent.Substring(indexStart, strCurrent.IndexOf(".", indexStart) - indexStart)

                If Not mySortedList.ContainsKey(CInt(strCurrent)) Then
                    mySortedList.Add(CInt(strCurrent), e.Key)
                End If


            Next


            ' Moves each file one slot down: with slots 1 to 5, slot 2 is copied over 1, 3 over 2,
            ' and so on until 5 over 4, which frees the highest slot.
            For counter = 0 To mySortedList.Count - 2 Step 1

                Dim strNext As String = mySortedList.GetByIndex(counter + 1)
                Dim strCurrent As String = mySortedList.GetByIndex(counter)
                Dim indexStart As Integer = strCurrent.IndexOf("." & processId & ".") + 2 + processId.Length
                Dim newIndex As String = strCurrent.Substring(indexStart, strCurrent.IndexOf(".", indexStart) - indexStart)
                Dim newPath As String = ""
                ' Keeps the path of the higher file up to and including ".<processId>." and
                ' appends the lower file's index text, so the index keeps its leading zero.
                newPath = strNext.Substring(0, strNext.IndexOf("." & processId & ".") + 2 + processId.Length)
                newPath = newPath + newIndex + "." + Me.ToolSettings.AssessmentFileExtension
                Try
                    ' Copy with overwrite replaces the lower slot; if the copy throws, the delete
                    ' is skipped and the higher file remains.
                    System.IO.File.Copy(strNext, newPath, True)
                    System.IO.File.Delete(strNext)

                Catch ex As Exception

                End Try

            Next
            ' The new backup always takes the highest slot, e.g. ".05" when BackupFileAmount is 5.
            backupFileName = backupBaseName & backupFileSize & "." + Me.ToolSettings.AssessmentFileExtension
            currentBackUpPath = Me.QTOUserSettings.BackupPath + backupFileName

        End If


        Logger.log(Me).Debug("vor backup serialize: " & Date.Now.Second & ":" & Date.Now.Millisecond)

        Try
            XMLFileHandling.serializeObject(Me.QTOAssessment, currentBackUpPath, True)

            ' Mirroring happens only after serialization succeeded, so the fixed slots never
            ' receive a file that failed to write.
            Me.alwaysCreatedBackupFile(currentBackUpPath)
        Catch ex As Exception
            Logger.log(Me).Debug("Backup could not be written: " & currentBackUpPath & " : " & ex.Message)
            Try
                ' Removes a partly written backup so it does not join later rotations.
                If File.Exists(currentBackUpPath) Then
                    File.Delete(currentBackUpPath)
                End If
            Catch exDelete As Exception

            End Try
        End Try
        Logger.log(Me).Debug("nach backup serialize: " & Date.Now.Second & ":" & Date.Now.Millisecond)


        Logger.log(Me).Debug("End backup for: " + currentBackUpPath)

    End Sub

    ''' <summary>
    ''' Copies a finished backup into two fixed slots, "BackupAssessment01" and
    ''' "BackupAssessment02", with 02 receiving the newest copy once both exist; every error is
    ''' swallowed.
    ''' </summary>
    Private Sub alwaysCreatedBackupFile(ByVal currentBackUpPath As String)

        Try
            Dim backupBaseName As String = "\BackupAssessment0"

            Dim backupFileSize As Integer = 2
            Dim backupFileName As String = ""
            Dim backupFilePath As String = ""
            Dim id As Integer
            ' Stops at the first slot file that does not exist; backupFilePath is left pointing at
            ' that slot.
            For id = 1 To backupFileSize + 1 Step 1

                backupFileName = backupBaseName & id.ToString & "." + Me.ToolSettings.AssessmentFileExtension
                backupFilePath = Me.QTOUserSettings.BackupPath + backupFileName
                If Not (File.Exists(backupFilePath)) Then
                    Exit For
                End If
            Next

            ' A free slot 1 or 2 is reserved with an empty file and filled by the copy at the end.
            If id <= backupFileSize Then
                Try
                    Dim myFile As System.IO.FileStream = System.IO.File.Create(backupFilePath)
                    myFile.Close()
                Catch ex As Exception

                End Try
            ElseIf (id = backupFileSize + 1) Then
                ' Both slots exist and slot 3 is missing (the loop stopped at id 3): slot 2 is
                ' copied over slot 1, so the older copy moves down.
                For i = 2 To backupFileSize Step 1
                    Dim newFilePath As String = Me.QTOUserSettings.BackupPath + backupBaseName & _
                    i.ToString & "." + Me.ToolSettings.AssessmentFileExtension
                    Dim oldFilePath As String = Me.QTOUserSettings.BackupPath + backupBaseName & _
                    (i - 1).ToString & "." + Me.ToolSettings.AssessmentFileExtension
                    Try
                        System.IO.File.Copy(newFilePath, oldFilePath, True)

                    Catch ex As Exception

                    End Try

                Next
                ' After shifting, the new copy goes to slot 2.
                backupFileName = backupBaseName & backupFileSize & "." + Me.ToolSettings.AssessmentFileExtension
                backupFilePath = Me.QTOUserSettings.BackupPath + backupFileName

            End If

            ' Overwrites the chosen slot with the serialized backup.
            System.IO.File.Copy(currentBackUpPath, backupFilePath, True)

        Catch ex As Exception

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Resolves which slider an object belongs to and returns that slider's id with its computed
    ''' rating for the current process.
    ''' </summary>
    Public Function getAttributeRating(ByVal objectId As String) As KeyValuePair(Of String, String) Implements IQuestToolOperator.getAttributeRating
        Dim processId As String = Me.QTOCurrentProcess.ProcessId

        Dim myPD As StandardTextsProcessDimension.Process = CType(Me.QTOAssessment.StandardTextsPD.Processes.Item(processId), StandardTextsProcessDimension.Process)
        Dim attributeId As String = ""

        ' An id found among the process objects yields its attribute directly; otherwise it is
        ' treated as a generic-practice id.
        Dim myObject As StandardTextsProcessDimension.ProcessObject = CType(myPD.ProcessObjects.Item(objectId), StandardTextsProcessDimension.ProcessObject)

        Dim myAttrib As New ProcessAttrib
        If myObject Is Nothing Then
            ' Scans every capability attribute's objects; Exit For leaves only the inner loop, so
            ' the outer scan continues over the remaining attributes.
            For Each objPA As DictionaryEntry In Me.QTOAssessment.StandardTextsCD.ProcessAttributes
                Dim currentAttrib As ProcessAttrib = CType(objPA.Value, ProcessAttrib)
                For Each objPaO As DictionaryEntry In currentAttrib.ProcessAttribObjects
                    Dim myAttribObject As ProcessAttribObject = CType(objPaO.Value, ProcessAttribObject)
                    If myAttribObject.ProcessAttribObjectId.Equals(objectId) Then
                        attributeId = currentAttrib.ProcessAttribId
                        myAttrib = currentAttrib
                        Exit For
                    End If
                Next


            Next
        Else
            attributeId = myObject.ProcessAttribId
            ' The object's attribute id selects the attribute from the capability dimension table.
            myAttrib = CType(Me.QTOAssessment.StandardTextsCD.ProcessAttributes(attributeId), ProcessAttrib)
        End If
        Dim sliderId As String
        sliderId = myAttrib.Belongs2slider
        Dim sliderValue As String
        ' The rating is recomputed from the stored user values rather than read from the slider.
        sliderValue = Me.getAttributeRatingBySliderId(sliderId)

        Dim myReturn As New KeyValuePair(Of String, String)(sliderId, sliderValue)

        Return myReturn

    End Function

    ''' <summary>
    ''' Rates the slider against the process currently being filled in.
    ''' </summary>
    Public Function getAttributeRatingBySliderId(ByVal sliderId As String) As String Implements IQuestToolOperator.getAttributeRatingBySliderId
        Return getAttributeRatingBySliderId(sliderId, Me.QTOCurrentProcess.ProcessId)
    End Function


    ''' <summary>
    ''' Averages the rating values of all rated practices and generic practices of the slider's
    ''' attribute, each weighted by its configured weighting.
    ''' </summary>
    Public Function getAttributeRatingBySliderId(ByVal sliderId As String, ByVal processId As String) As String Implements IQuestToolOperator.getAttributeRatingBySliderId
        ' gets the attribute rating for the specified slider and process based on the assessed entities in the attribute  
        ' if for this combination no assessed element can be found nothing (string.Empty) is returned
        Dim sliderValue = ""

        Dim myPD As StandardTextsProcessDimension.Process = CType(Me.QTOAssessment.StandardTextsPD.Processes.Item(processId), StandardTextsProcessDimension.Process)
        ' The user entry of the process holds the user values scanned in both passes below.
        Dim myAPE As UserInput.AssessedProcessEntry = CType(Me.QTOAssessment.UserData.UserDataListProcesses.Item(myPD.ProcessId), UserInput.AssessedProcessEntry)

        Dim mySlider As UserControls.SliderControl = _
CType(MainWindow.FillinContent.pnlFillin.Controls(sliderId), UserControls.SliderControl)

        Dim myAttrib As StandardTextsCapabilityDimension.ProcessAttrib = Nothing

        ' Uses the first attribute whose Belongs2slider matches; an unknown slider id is rejected
        ' below.
        For Each catOneAttrib As StandardTextsCapabilityDimension.ProcessAttrib In Me.QTOAssessment.StandardTextsCD.ProcessAttributes.Values
            If catOneAttrib.Belongs2slider.Equals(sliderId) Then
                myAttrib = catOneAttrib
                Exit For
            End If
        Next

        If IsNothing(myAttrib) Then
            Throw New ArgumentOutOfRangeException("No valid slider could be found - aborting calculation of ratings for slider: " + sliderId)
        End If

        Dim myRatingvalue As Double

        ' calculates the weighting sum of all process attributes
        Dim allAttributeWeighting As Double
        allAttributeWeighting = 0

        Dim actorCount As Integer = 0

        Dim allWeightingValues As New ArrayList
        Dim allRatingValues As New ArrayList

        ' First pass: process objects (practices) assigned to this attribute.
        For Each objPO As DictionaryEntry In myPD.ProcessObjects
            ' sucht die ProcessObjects des ProcessAttributes sammelt das gewichtung und die anzahl der Akteure 
            ' baut die arrays mit den gefundenen Akteuren und deren Gewichtung auf
            Dim myPrObject As ProcessObject = CType(objPO.Value, ProcessObject)
            If myPrObject.ProcessAttribId.Equals(myAttrib.ProcessAttribId) Then

                ' An empty weighting excludes the object from the rating entirely.
                Dim tWeighting As String = GetSettingsFieldsValue(myPD, "PracticeWeighting", myPrObject.ProcessObjectId, myAttrib.ProcessAttribId)

                If Not String.IsNullOrEmpty(tWeighting) Then

                    For Each myUV As DictionaryEntry In myAPE.ProcessUserValues

                        Dim myUserValue As UserInput.UserValue = CType(myUV.Value, UserInput.UserValue)

                        If myUserValue.DataObjectId.Equals(myPrObject.ProcessObjectId) Then
                            ' The VB "And" also evaluates IsNumeric on empty text; only numeric,
                            ' non-empty values go on to conversion.
                            If Not String.IsNullOrEmpty(myUserValue.TextValue) And IsNumeric(myUserValue.TextValue) Then
                                Dim iRatingLevel As Integer
                                Try
                                    iRatingLevel = CInt(myUserValue.TextValue)
                                    ' Negative levels are ignored, as if unrated.
                                    If iRatingLevel >= 0 Then

                                        Dim rVal As Double = 0
                                        Try
                                            ' Maps the stored level to a numeric rating value for
                                            ' the field it belongs to.
                                            rVal = GuiParsing.GlobalControlsHolder.translateUserValueToRatingValue(myUserValue.UserFieldId, iRatingLevel, Me.QTOAssessment)
                                        Catch ex As InvalidCastException
                                            Logger.log(Me).Debug("UserValue: " & myUserValue.DataObjectId & " : " & myUserValue.UserFieldId & " TextVal: " & myUserValue.TextValue & " is no RatingField")
                                            ' Continue For moves on to the next user value, so a
                                            ' non-rating field does not stop the search for this
                                            ' object.
                                            Continue For
                                        End Try

                                        actorCount = actorCount + 1
                                        allAttributeWeighting += CDbl(tWeighting)
                                        ' The formula below pairs the weightings and the
                                        ' translated ratings by index, so both lists must always be
                                        ' appended together.
                                        allWeightingValues.Add(CDbl(tWeighting))
                                        allRatingValues.Add(rVal)
                                        ' Only the first usable user value of an object is
                                        ' counted.
                                        Exit For
                                    End If
                                Catch eee As InvalidCastException
                                    Logger.log(Me).Debug("Could not cast userValue to integer in getAttributeRatingBySliderId for processobjects")
                                End Try
                            End If
                        End If

                    Next

                End If
            End If
        Next

        ' Second pass: the same collection for the attribute's generic practices, using the
        ' GenericPracticeWeighting setting.
        For Each genericPractice As DictionaryEntry In myAttrib.ProcessAttribObjects
            Dim myGP As ProcessAttribObject = CType(genericPractice.Value, ProcessAttribObject)
            Dim tWeightingGP As String = GetSettingsFieldsValue(myPD, "GenericPracticeWeighting", myGP.ProcessAttribObjectId, myAttrib.ProcessAttribId)

            If Not String.IsNullOrEmpty(tWeightingGP) Then

                For Each myUV As DictionaryEntry In myAPE.ProcessUserValues

                    Dim myUserValue As UserInput.UserValue = CType(myUV.Value, UserInput.UserValue)

                    If myUserValue.DataObjectId.Equals(myGP.ProcessAttribObjectId) Then
                        If Not String.IsNullOrEmpty(myUserValue.TextValue) And IsNumeric(myUserValue.TextValue) Then
                            Dim iRatingLevel As Integer
                            Try
                                iRatingLevel = CInt(myUserValue.TextValue)
                                If iRatingLevel >= 0 Then

                                    Dim rVal As Double = 0
                                    Try
                                        rVal = GuiParsing.GlobalControlsHolder.translateUserValueToRatingValue(myUserValue.UserFieldId, iRatingLevel, Me.QTOAssessment)
                                    Catch ex As InvalidCastException
                                        Logger.log(Me).Debug("UserValue: " & myUserValue.DataObjectId & " : " & myUserValue.UserFieldId & " TextVal: " & myUserValue.TextValue & " is no RatingField")
                                        Continue For
                                    End Try

                                    actorCount = actorCount + 1
                                    allAttributeWeighting += CDbl(tWeightingGP)
                                    allWeightingValues.Add(CDbl(tWeightingGP))
                                    allRatingValues.Add(rVal)
                                    Exit For
                                End If
                            Catch exce As InvalidCastException
                                Logger.log(Me).Debug("Could not cast userValue to integer in getAttributeRatingBySliderId for procattribobjects")
                            End Try
                        End If
                    End If

                Next

            End If
        Next


        ' The term (1 / actorCount) * actorCount cancels, leaving sum(rating * weight) /
        ' totalWeight * 100; e.g. weights 1 and 3 with ratings 0.5 and 1.0 give (0.5 + 3.0) / 4 *
        ' 100 = 87.5.
        If actorCount > 0 Then
            myRatingvalue = 0
            For i = 0 To allWeightingValues.Count - 1 Step 1
                ' bindet die Antwortvalue mit dem Weight der eigenen Antwort und dem Werte der anderen Akteure ein
                myRatingvalue += CDbl(allRatingValues(i)) * (1 / actorCount) * actorCount * (CDbl(allWeightingValues(i)) / allAttributeWeighting * 100)
            Next

            ' CInt rounds to the nearest integer, with halves going to the even number, so 87.5
            ' becomes "88".
            sliderValue = CStr(CInt(myRatingvalue))

        Else


            ' No usable rating at all yields an empty string rather than "0".
            sliderValue = ""

        End If

        Return sliderValue

    End Function

    ''' <summary>
    ''' Clears the checkbox ratings and then shows the given percentage on the slider control named
    ''' by sliderId.
    ''' </summary>
    Public Sub saveAttributeRating(ByVal sliderId As String, ByVal sliderValue As String) Implements IQuestToolOperator.saveAttributeRating

        ' The checkbox reset runs even when sliderId is empty.
        Me.ResetCheckBoxRatings()

        If (String.IsNullOrEmpty(sliderId)) Then
            Logger.log(Me).Debug("There is an Error in the calculation of the attribute rating (questtooloperator: calculateAttributeRating)")
        Else
            ' The slider is looked up by control name on the fill-in panel, so sliderId must equal
            ' that control's name.
            Dim mySlider As UserControls.SliderControl = _
            CType(MainWindow.FillinContent.pnlFillin.Controls(sliderId), UserControls.SliderControl)

            ' saves the percent Value to the slider
            mySlider.Percentage = sliderValue

        End If

    End Sub

    ''' <summary>
    ''' Runs the capability level calculation for the current process.
    ''' </summary>
    Private Sub calculateReachedCL(ByVal attributeId As String, ByVal AttributeSliderId As String, ByVal percentValue As String)
        Me.calculateReachedCL(attributeId, AttributeSliderId, percentValue, Me.QTOCurrentProcess.ProcessId)
    End Sub

    ''' <summary>
    ''' Finds the highest capability level whose attributes reach ReachedCLMinimumThreshold while
    ''' the level directly below reaches LowerCLsThreshold, and stores it as "CLreached".
    ''' </summary>
    Private Sub calculateReachedCL(ByVal attributeId As String, ByVal attributeSliderId As String, ByVal percentValue As String, ByVal processId As String)
        'Calculates the capabilitylevel reached

        Dim reachedCapLevel = ""

        Dim myProcessAttribute As DictionaryEntry


        ' Rebuilt on every call; getReachedAmount reads this shared list.
        Me.QTOsortedProcessAttributes = New System.Collections.SortedList

        Dim myPD As StandardTextsProcessDimension.Process = CType(Me.QTOAssessment.StandardTextsPD.Processes.Item(processId), StandardTextsProcessDimension.Process)

        'Sortiert die Prozess-Attribute nach dem Capabilitylevel

        For Each myProcessAttribute In Me.QTOAssessment.StandardTextsCD.ProcessAttributes


            Dim myAttrib As StandardTextsCapabilityDimension.ProcessAttrib = CType(myProcessAttribute.Value, StandardTextsCapabilityDimension.ProcessAttrib)
            ' The stored percentage may be empty when the attribute has not been rated.
            Dim tpercent = GetUserValue("ratingPercentPractice", myPD.ProcessId, myAttrib.ProcessAttribId)

            Dim sliderId = myAttrib.Belongs2slider

            ' An attribute's capability level comes from the global slider with the same id;
            ' attributes without a matching slider are left out of the list.
            For sliderIndex As Integer = 0 To Me.QTOAssessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1 Step 1

                Dim currentSlider As Slider = CType(Me.QTOAssessment.GlobalAssessmentSettings.Sliders.Slider(sliderIndex), Slider)

                If currentSlider.SliderId.Equals(sliderId) Then
                    Dim cl = CStr(currentSlider.CapLevel)
                    ' Keys like "2;PA2.1" sort as text, so levels come out in ascending order as
                    ' long as each is a single digit.
                    Dim key = cl & ";" & myAttrib.ProcessAttribId

                    ' SortedList.Add throws on a repeated key.
                    Me.QTOsortedProcessAttributes.Add(key, tpercent)
                    Exit For
                End If
            Next


        Next

        'Deklaration Schleifenvariable
        Dim i As Integer

        'Schleife über jedes Attribute in sortedProcessAttributes
        For i = 0 To Me.QTOsortedProcessAttributes.Count - 1 Step 1

            'Deklaration und Zuweisung
            Dim key As String
            ' Walks the attributes from the lowest level upward.
            key = Me.QTOsortedProcessAttributes.GetKey(i)

            Dim parts As String() = key.Split(New Char() {";"c})
            ' Normalizes the level text through Double, e.g. "2" stays "2", so it matches the
            ' strings built for comparison.
            Dim capLevel As String = CStr(CDbl(parts.GetValue(0)))

            ' Once a level is reached, its remaining attributes are skipped.
            If (Not (capLevel.Equals(reachedCapLevel))) Then
                ' Es wird nur weitergemacht, wenn das letzte gefundene Cl von dem neuen Cl aus dem Key unterschiedlich ist
                Dim value As String
                value = Me.QTOsortedProcessAttributes.GetByIndex(i)

                Dim reachedAmount As Boolean
                ' Example with both thresholds at 50: level 1 = {90} passes; level 2 = {80, 40}
                ' fails, the value "80" is non-empty and 2 is not below 1, so the result stays
                ' "1".
                reachedAmount = Me.getReachedAmount(capLevel, CDbl(Me.QTOAssessment.GlobalAssessmentSettings.ReachedCLMinimumThreshold))


                If reachedAmount Then
                    'Wenn das Rating nicht <3 ist, wird geprüft, ob die niedrigeren Levels das Attribut erreicht haben
                    If CDbl(capLevel) - 1 > 0 Then
                        Dim belowReachedAmount As Boolean
                        ' Level 2 and above also require the level just below to pass the lower
                        ' threshold.
                        belowReachedAmount = Me.getReachedAmount(CStr(CDbl(capLevel) - 1), CDbl(Me.QTOAssessment.GlobalAssessmentSettings.LowerCLsThreshold))

                        If belowReachedAmount Then
                            reachedCapLevel = capLevel
                        Else
                            ' A failing lower level ends the search and keeps the last reached
                            ' level.
                            Exit For
                        End If
                    Else
                        ' Level 1 has no lower level to check.
                        reachedCapLevel = capLevel
                    End If
                Else
                    ' Eines der Attribute in dem Cl der Schleife ist kleiner 3
                    If Not String.IsNullOrEmpty(value) Then
                        ' A rated level that fails before any level was reached records "0".
                        If String.IsNullOrEmpty(reachedCapLevel) Then
                            ' Es wurde mit dem Niedrigsten Cl gestartet (bewertete Attribute) und weil es falsch war
                            reachedCapLevel = "0"
                        ElseIf Not String.IsNullOrEmpty(reachedCapLevel) AndAlso CDbl(capLevel) < CDbl(reachedCapLevel) Then
                            ' A rated level below the level already reached resets the result to
                            ' "0".
                            reachedCapLevel = "0"
                        End If
                    End If
                End If
            End If
        Next

        ' An empty result is stored as is when no level was decided.
        Me.SaveProcessUserValue(processId, "CLreached", reachedCapLevel)

        ' Gui updaten
        FlexGridGui.updateProcessFillInNavigationTrees(processId)

    End Sub

    ''' <summary>
    ''' True when every attribute of the given level in QTOsortedProcessAttributes is either unrated
    ''' or at least threshold, and at least one is rated at or above threshold.
    ''' </summary>
    Private Function getReachedAmount(ByVal CapabilityLevel As String, ByVal threshold As Double) As Boolean

        Dim atLeastThreshold = 0
        ' Sortieren aller Prozess Attribute mit dem Capability level = CapabilityLevel

        Dim sortedAttributes As New SortedList

        For i = 0 To Me.QTOsortedProcessAttributes.Keys.Count - 1 Step 1
            Dim key As String = Me.QTOsortedProcessAttributes.GetKey(i)
            Dim value As String = Me.QTOsortedProcessAttributes.GetByIndex(i)

            ' Selects attributes by the "<level>;" part of the key.
            If key.Contains(CapabilityLevel & ";") Then
                sortedAttributes.Add(key, value)
            End If
        Next

        'Test auf Ratings >= thresholdAmount

        Dim leastOneRatingThreshold = False

        For j = 0 To sortedAttributes.Count() - 1 Step 1


            Dim value As String = sortedAttributes.GetByIndex(j)

            If Not String.IsNullOrEmpty(value) Then

                ' The comparison is inclusive: a value equal to the threshold passes.
                If CDbl(value) >= threshold Then

                    atLeastThreshold = atLeastThreshold + 1

                    leastOneRatingThreshold = True
                End If
            Else
                ' Unrated attributes count as passing but do not on their own make the level pass.
                atLeastThreshold = atLeastThreshold + 1
            End If

        Next

        'If each value of the capLevel is >= threshold then return true
        If atLeastThreshold = sortedAttributes.Count And leastOneRatingThreshold Then
            ' Example with threshold 85: {"", "90"} passes; {"", "60"} and {"", ""} fail, as does
            ' a level with no attributes.
            Return True
        Else
            Return False
        End If

    End Function

#End Region

End Class
