' Holds process-wide shared state for the GUI parsing code: sorted lists of controls, the
' currently selected rating scales, two scratch RichTextBoxes created on first use, and lists that
' map picture keys to temporary image files. generateRatingScalePictures is the entry point for
' images. It first deletes every earlier temp file and clears the lists. It then renders each
' rating scale through a RatingScaleControl into one file per step, and finally renders the chart
' legends from group boxes. The practice and attribute scales must be set before that call,
' because they are used without a Nothing check. translateUserValueToRatingValue later reads the
' same selected scales to turn a user field's step index into a numeric value.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.GlobalSettings
Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.UserControls

Namespace GuiParsing
Public NotInheritable Class GlobalControlsHolder

    ''' <summary>
    ''' Every field is Shared, so only one copy exists per process and all callers see the same
    ''' lists and selections.
    ''' </summary>
    Private Shared GCHRatingFields As New Collections.SortedList
    Private Shared GCHCurrentRatingScalePracticeToCheck As RatingScalePractice
    Private Shared GCHCurrentRatingScaleAttributeToCheck As ProcessAttributeRatingScale

    Private Shared GCHRichTextBoxes As New Collections.SortedList
    Private Shared GCHTemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperation As RichTextBox
    Private Shared pTemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperationTheSecond As RichTextBox

    Private Shared GCHEvidenceComboBoxes As New Collections.SortedList
    Private Shared GCHApplicableComboBoxes As New Collections.SortedList

    ''' <summary>
    ''' These four lists, and the process-control and legend lists below, map a picture key such as
    ''' ratingPic0 to the full path of a temporary file. deleteRatingScalePictures deletes those
    ''' files and also empties the lists.
    ''' </summary>
    Private Shared GCHTemporaryRatingFields As New Generic.SortedList(Of String, String)
    Private Shared GCHTemporaryRatingPics As New Generic.SortedList(Of String, String)
    Private Shared GCHTemporaryRatingAttributeFields As New Generic.SortedList(Of String, String)
    Private Shared GCHTemporaryRatingAttributePics As New Generic.SortedList(Of String, String)

    Private Shared pProcessControls As New Collections.SortedList
    Private Shared pCurrentRatingScaleProcessControlToCheck As RatingScaleProcessControl
    Private Shared pTemporaryProcessControls As New Generic.SortedList(Of String, String)

    Private Shared pChartLegends As New Generic.SortedList(Of String, String)

    ''' <summary>
    ''' Selects how a scale is rendered: largePics saves the whole scale strip for every step, while
    ''' smallPics saves only the slice that belongs to that step.
    ''' </summary>
    Private Enum picSize
        smallPics
        largePics
    End Enum

    Public Sub New()
    End Sub

    Public Shared ReadOnly Property RatingFields() As Collections.SortedList
        Get
            Return GCHRatingFields
        End Get
    End Property

    Public Shared Property CurrentRatingScalePracticeToCheck() As RatingScalePractice
        Set(ByVal value As RatingScalePractice)
            GCHCurrentRatingScalePracticeToCheck = value
        End Set

        Get
            Return GCHCurrentRatingScalePracticeToCheck
        End Get
    End Property

    Public Shared Property CurrentRatingScaleAttributeToCheck() As ProcessAttributeRatingScale
        Set(ByVal value As ProcessAttributeRatingScale)
            GCHCurrentRatingScaleAttributeToCheck = value
        End Set

        Get
            Return GCHCurrentRatingScaleAttributeToCheck
        End Get
    End Property

    Public Shared ReadOnly Property RichTextBoxes() As Collections.SortedList
        Get
            Return GCHRichTextBoxes
        End Get
    End Property

    ''' <summary>
    ''' Unlike the read-only lists, this setter replaces the whole shared list, so any reference
    ''' handed out earlier keeps pointing to the old list.
    ''' </summary>
    Public Shared Property EvidenceComboBoxes() As Collections.SortedList
        Set(ByVal value As Collections.SortedList)
            GCHEvidenceComboBoxes = value
        End Set
        Get
            Return GCHEvidenceComboBoxes
        End Get
    End Property

    Public Shared Property ApplicableComboBoxes() As Collections.SortedList
        Set(ByVal value As Collections.SortedList)
            GCHApplicableComboBoxes = value
        End Set
        Get
            Return GCHApplicableComboBoxes
        End Get
    End Property

    Public Shared ReadOnly Property TemporaryRatingFields() As Generic.SortedList(Of String, String)
        Get
            Return GCHTemporaryRatingFields
        End Get
    End Property

    Public Shared ReadOnly Property TemporaryRatingPics() As Generic.SortedList(Of String, String)
        Get
            Return GCHTemporaryRatingPics
        End Get
    End Property

    Public Shared ReadOnly Property TemporaryRatingAttributeFields() As Generic.SortedList(Of String, String)
        Get
            Return GCHTemporaryRatingAttributeFields
        End Get
    End Property

    Public Shared ReadOnly Property TemporaryRatingAttributePics() As Generic.SortedList(Of String, String)
        Get
            Return GCHTemporaryRatingAttributePics
        End Get
    End Property

    Public Shared ReadOnly Property ChartLegends() As Generic.SortedList(Of String, String)
        Get
            Return pChartLegends
        End Get
    End Property
    ''' <summary>
    ''' Global RTF Box Control to ensure no exceptions of any kind of operation are thrown between UI and Worker Thread
    ''' </summary>
    Public Shared ReadOnly Property TemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperation() As RichTextBox
        Get
            ' The box is created on first read and then reused by every caller, so its text and
            ' formatting carry over between uses unless the caller resets them.
            If IsNothing(GCHTemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperation) Then
                GCHTemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperation = New RichTextBox
                ' Its handle is made at once: under Mono a box without one writes one run per
                ' character, and the formatting set on a part of its text is lost when read back.
                GCHTemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperation.CreateControl()
            End If
            Return GCHTemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperation
        End Get
    End Property

    Public Shared ReadOnly Property TemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperationTheSecond() As RichTextBox
        Get
            ' This box is created lazily as a single instance like the first one, but its handle
            ' is not forced at creation.
            If IsNothing(pTemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperationTheSecond) Then
                pTemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperationTheSecond = New RichTextBox
            End If
            Return pTemporaryGlobalRTFBoxForAbuseOfAnyKindOfOperationTheSecond
        End Get
    End Property

    Public Shared ReadOnly Property ProcessControls() As Collections.SortedList
        Get
            Return pProcessControls
        End Get
    End Property

    Public Shared Property CurrentRatingScaleProcessControlToCheck() As RatingScaleProcessControl
        Set(ByVal value As RatingScaleProcessControl)
            pCurrentRatingScaleProcessControlToCheck = value
        End Set

        Get
            Return pCurrentRatingScaleProcessControlToCheck
        End Get
    End Property

    Public Shared ReadOnly Property TemporaryProcessControls() As Generic.SortedList(Of String, String)
        Get
            Return pTemporaryProcessControls
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds every picture from scratch. The delete step runs first so that the keyed Add calls
    ''' below never meet a key left over from an earlier run, which would throw.
    ''' </summary>
    Public Shared Sub generateRatingScalePictures()
        deleteRatingScalePictures()

        'draw rating field pics
        generateRatingScalePictures(CurrentRatingScalePracticeToCheck, TemporaryRatingFields, "ratingField", picSize.largePics)
        'draw rating pics
        generateRatingScalePictures(CurrentRatingScalePracticeToCheck, TemporaryRatingPics, "ratingPic", picSize.smallPics)
        'draw Attribute rating field pics
        generateRatingAttributeScalePictures(CurrentRatingScaleAttributeToCheck, TemporaryRatingAttributeFields, "ratingAttributeField", picSize.largePics)
        'draw Attribute rating pics
        generateRatingAttributeScalePictures(CurrentRatingScaleAttributeToCheck, TemporaryRatingAttributePics, "ratingAttributePic", picSize.smallPics)
        ' Process-control pictures are optional. When no such scale is selected, its list stays
        ' empty after the earlier clear.
        If Not IsNothing(CurrentRatingScaleProcessControlToCheck) Then
            'draw process control pics
            generateRatingScalePictures(CurrentRatingScaleProcessControlToCheck, TemporaryProcessControls, "processControl", picSize.largePics)
        End If
        generateLegendForCharting()

    End Sub

    ''' <summary>
    ''' Renders one picture per chart legend by filling an off-screen GroupBox and drawing it into a
    ''' bitmap. The ids come from the values of the legend definitions table plus one fixed id, and
    ''' they must be distinct because the generic list's Add rejects a repeated key.
    ''' </summary>
    Private Shared Sub generateLegendForCharting()
        Dim charts As AssessmentCharts = AssessmentTool.Assessment.AssessmentCharts
        Dim legendsToCreate As New List(Of String)
        If Not IsNothing(charts.LegendDefinitions) Then
            For Each legend As ChartLegend In CType(charts.LegendDefinitions, Hashtable).Values
                legendsToCreate.Add(legend.ChartLegendId)
            Next
        End If
        'faking standard slider legend here so we don't forget that we need slider pic in legends
        legendsToCreate.Add("StandardSliderLegend")
        For Each legenId As String In legendsToCreate
            ' Each box is 90 pixels high, black on white, and uses the caption of the main
            ' window's legend group.
            Dim grb As New GroupBox()
            grb.Height = 90
            grb.Text = MainWindow.AnalyzeContent.grp_legend.Text
            grb.ForeColor = Color.Black
            grb.BackColor = Color.White
            'Create dynamic legend
            AnalyzeGui.updateAnalyzeLegend(grb, legenId)
            ' After the legend helper fills the box, labels are aligned middle-left, and every
            ' child is widened by 4 pixels and moved up by 3.
            For Each ctl As Control In grb.Controls
                If GetType(Label).Equals(ctl.GetType) Then
                    CType(ctl, Label).TextAlign = ContentAlignment.MiddleLeft
                End If
                ctl.Width += 4
                ctl.Top -= 3
            Next

            Dim tempName As String = System.IO.Path.GetTempFileName
            ' The bitmap is 3 pixels wider and 2 pixels taller than the box. For a 200 by 90 box
            ' it is 203 by 92, and because the box is drawn at x = 1 this leaves a 1-pixel left
            ' margin, a 2-pixel right margin and 2 pixels below.
            Dim wmfBmp As New Bitmap(grb.Width + 3, grb.Height + 2, Imaging.PixelFormat.Format32bppArgb)
            grb.Refresh()

            ' A plain label in the box's background colour is drawn over the whole bitmap first,
            ' so the margins come out white rather than transparent.
            Dim colorBox As New Label
            colorBox.Width = wmfBmp.Width
            colorBox.Height = wmfBmp.Height
            colorBox.BackColor = grb.BackColor
            colorBox.DrawToBitmap(wmfBmp, New Rectangle(0, 0, colorBox.Width, colorBox.Height))

            grb.DrawToBitmap(wmfBmp, New Rectangle(1, 0, grb.Width, grb.Height))

            ' GetTempFileName has already created an empty file at this path. Save overwrites it,
            ' and the path is then stored under the legend id.
            wmfBmp.Save(tempName, Imaging.ImageFormat.Wmf)
            pChartLegends.Add(legenId, tempName)
            wmfBmp.Dispose()
            colorBox.Dispose()
            grb.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Deletes the files behind every picture list, legends included, and empties the lists. It is
    ''' public, so callers can release the files without regenerating them.
    ''' </summary>
    Public Shared Sub deleteRatingScalePictures()
        'delete temp files
        DeleteTempFileList(GCHTemporaryRatingFields)
        GCHTemporaryRatingFields.Clear()
        DeleteTempFileList(GCHTemporaryRatingPics)
        GCHTemporaryRatingPics.Clear()
        DeleteTempFileList(GCHTemporaryRatingAttributeFields)
        GCHTemporaryRatingAttributeFields.Clear()
        DeleteTempFileList(GCHTemporaryRatingAttributePics)
        GCHTemporaryRatingAttributePics.Clear()
        DeleteTempFileList(pTemporaryProcessControls)
        pTemporaryProcessControls.Clear()
        DeleteTempFileList(pChartLegends)
        pChartLegends.Clear()

    End Sub

    ''' <summary>
    ''' Walks the stored file paths, which are the values rather than the keys. A path that no
    ''' longer exists is skipped, and a failed delete is only logged at debug level, so the file can
    ''' stay on disk while the caller still clears its entry.
    ''' </summary>
    Private Shared Sub DeleteTempFileList(ByVal myList As Generic.SortedList(Of String, String))
        For Each key As String In myList.Values
            If IO.File.Exists(key) Then
                Try
                    IO.File.Delete(key)
                    Logger.log(GetType(GlobalControlsHolder)).Debug("Temporary File deleted at: " & key)
                Catch ex As Exception
                    Logger.log(GetType(GlobalControlsHolder)).Debug("Exception: Temporary File could not be deleted at: " & key)
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Renders a rating scale through a RatingScaleControl and saves one picture per step plus one
    ''' extra. The control's width is the sum of its children's widths, and its height is that of
    ''' the last child visited, or 1 when it has no children.
    ''' </summary>
    Private Shared Sub generateRatingScalePictures(ByVal ratingScale As IRatingScale, ByRef listToAdd As Generic.SortedList(Of String, String), ByVal keyName As String, ByVal pSize As picSize)
        Dim scaleControl As New RatingScaleControl(ratingScale)
        Dim totalWidth As Integer = 0
        Dim totalHeight As Integer = 1
        For Each ctl As Control In scaleControl.Controls
            ctl.Text = ctl.Text
            ctl.BackColor = Color.FromArgb(ctl.BackColor.A, ctl.BackColor.R, ctl.BackColor.G, ctl.BackColor.B)
            totalHeight = ctl.Height
            totalWidth += ctl.Width
        Next
        scaleControl.Width = totalWidth
        scaleControl.Height = totalHeight
        scaleControl.Text = "-1"

        ' The loop runs StepAmount + 1 times. Steps 0 to StepAmount - 1 get keys like ratingPic0
        ' and control text equal to the step; the final pass gets the bare key name and text -1.
        ' With StepAmount 3 the keys are ratingPic0, ratingPic1, ratingPic2 and ratingPic.
        For i = 0 To ratingScale.StepAmount
            Dim picKeyName As String = keyName
            If i <> ratingScale.StepAmount Then
                picKeyName &= i.ToString
                scaleControl.Text = CStr(i)
            Else
                scaleControl.Text = "-1"
            End If
            Dim tempName As String = System.IO.Path.GetTempFileName
            Dim wmfBmp As New Bitmap(scaleControl.Width, scaleControl.Height, Imaging.PixelFormat.Format32bppArgb)
            scaleControl.DrawToBitmap(wmfBmp, New Rectangle(0, 0, scaleControl.Width, scaleControl.Height))

            Dim resultBmp As Bitmap
            If pSize = picSize.largePics Then
                wmfBmp.Save(tempName, Imaging.ImageFormat.Wmf)
            Else
                ' A small picture is one equal slice of the strip. With a 150-pixel strip and
                ' StepAmount 5, each slice is 30 pixels wide and step 2 copies x 60 to 90.
                ' StepAmount must be above zero here, because the slice width divides by it.
                resultBmp = New Bitmap(CInt(scaleControl.Width / ratingScale.StepAmount), scaleControl.Height, Imaging.PixelFormat.Format32bppArgb)
                Dim resultGraphics As Graphics = Graphics.FromImage(resultBmp)
                resultGraphics.DrawImage(wmfBmp, New Rectangle(0, 0, CInt(scaleControl.Width / ratingScale.StepAmount), scaleControl.Height), New Rectangle(CInt(scaleControl.Width / ratingScale.StepAmount) * i, 0, CInt(scaleControl.Width / ratingScale.StepAmount), scaleControl.Height), GraphicsUnit.Pixel)
                'draw line on first pic
                If i = ratingScale.StepAmount Then
                    ' On the extra -1 pass, a 2-pixel dim gray line is drawn across the middle,
                    ' inset 5 pixels from each side. For a 30-wide slice it runs from x 5 to 25.
                    Using linePen As New Pen(Color.DimGray, 2)
                        resultGraphics.DrawLine(linePen, 5, CSng(scaleControl.Height / 2), CInt(scaleControl.Width / ratingScale.StepAmount) - 5.0F, CSng(scaleControl.Height / 2))
                    End Using
                End If
                resultBmp.Save(tempName, Imaging.ImageFormat.Wmf)
                resultGraphics.Dispose()
                resultBmp.Dispose()
            End If
            listToAdd.Add(picKeyName, tempName)
            wmfBmp.Dispose()

        Next
        scaleControl.Dispose()
        scaleControl = Nothing
    End Sub

    ''' <summary>
    ''' Works the same way as generateRatingScalePictures but takes a ProcessAttributeRatingScale.
    ''' Keys, sizing, slicing and the extra -1 picture follow the same rules.
    ''' </summary>
    Private Shared Sub generateRatingAttributeScalePictures(ByVal ratingScale As ProcessAttributeRatingScale, ByRef listToAdd As Generic.SortedList(Of String, String), ByVal keyName As String, ByVal pSize As picSize)
        Dim scaleControl As New RatingScaleControl(ratingScale)
        Dim totalWidth As Integer = 0
        Dim totalHeight As Integer = 1
        For Each ctl As Control In scaleControl.Controls
            ctl.Text = ctl.Text
            ctl.BackColor = Color.FromArgb(ctl.BackColor.A, ctl.BackColor.R, ctl.BackColor.G, ctl.BackColor.B)
            totalHeight = ctl.Height
            totalWidth += ctl.Width
        Next
        scaleControl.Width = totalWidth
        scaleControl.Height = totalHeight
        scaleControl.Text = "-1"

        For i = 0 To ratingScale.StepAmount
            Dim picKeyName As String = keyName
            If i <> ratingScale.StepAmount Then
                picKeyName &= i.ToString
                scaleControl.Text = CStr(i)
            Else
                scaleControl.Text = "-1"
            End If
            Dim tempName As String = System.IO.Path.GetTempFileName
            Dim wmfBmp As New Bitmap(scaleControl.Width, scaleControl.Height, Imaging.PixelFormat.Format32bppArgb)
            scaleControl.DrawToBitmap(wmfBmp, New Rectangle(0, 0, scaleControl.Width, scaleControl.Height))

            Dim resultBmp As Bitmap
            If pSize = picSize.largePics Then
                wmfBmp.Save(tempName, Imaging.ImageFormat.Wmf)
            Else
                resultBmp = New Bitmap(CInt(scaleControl.Width / ratingScale.StepAmount), scaleControl.Height, Imaging.PixelFormat.Format32bppArgb)
                Dim resultGraphics As Graphics = Graphics.FromImage(resultBmp)
                resultGraphics.DrawImage(wmfBmp, New Rectangle(0, 0, CInt(scaleControl.Width / ratingScale.StepAmount), scaleControl.Height), New Rectangle(CInt(scaleControl.Width / ratingScale.StepAmount) * i, 0, CInt(scaleControl.Width / ratingScale.StepAmount), scaleControl.Height), GraphicsUnit.Pixel)
                'draw line on first pic
                If i = ratingScale.StepAmount Then
                    Using linePen As New Pen(Color.DimGray, 2)
                        resultGraphics.DrawLine(linePen, 5, CSng(scaleControl.Height / 2), CInt(scaleControl.Width / ratingScale.StepAmount) - 5.0F, CSng(scaleControl.Height / 2))
                    End Using
                End If
                resultBmp.Save(tempName, Imaging.ImageFormat.Wmf)
                resultGraphics.Dispose()
                resultBmp.Dispose()
            End If
            listToAdd.Add(picKeyName, tempName)
            wmfBmp.Dispose()

        Next
        scaleControl.Dispose()
        scaleControl = Nothing
    End Sub


    ''' <summary>
    ''' Maps a user field's chosen step index to the numeric value of that step. The field's Type
    ''' picks the scale: ratingField uses the selected practice scale, processControl uses the
    ''' selected process-control scale, and any other type throws InvalidCastException.
    ''' </summary>
    Public Shared Function translateUserValueToRatingValue(ByVal userFieldId As String, ByVal userValue As Integer, ByRef questAssessment As CurrentQuestAssessment) As Double
        Dim userFieldDef As Assessment.UserFieldDefinitions.UserField = Nothing
        ' An id that is missing from the user field table yields Nothing here, so reading Type
        ' below then fails with a NullReferenceException.
        userFieldDef = CType(CType(questAssessment.UserFields.UserFieldsList, Hashtable)(userFieldId), Assessment.UserFieldDefinitions.UserField)
        Dim ratingStep As RatingScaleStep
        Dim ratingScale As IRatingScale = Nothing
        Select Case userFieldDef.Type
            Case "ratingField"
                ratingScale = GlobalControlsHolder.CurrentRatingScalePracticeToCheck
            Case "processControl"
                ratingScale = GlobalControlsHolder.CurrentRatingScaleProcessControlToCheck
            Case Else
                Throw New InvalidCastException("no rating field!")
        End Select
        ' userValue is used directly as the index into the scale's steps, so it must be one of
        ' that scale's step indices. The selected scale must also be set, or this line fails on
        ' Nothing.
        ratingStep = CType(ratingScale.RatingScaleSteps.RatingStep(userValue), RatingScaleStep)
        Return ratingStep.Value
    End Function
End Class
End Namespace
