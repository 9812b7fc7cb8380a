' Shows the outcome of a merge as a dialog. Assigning the MergeResult property, or loading the
' form, runs setDataToFlexGrid. That method rebuilds the grid through initializeFlexGrid, which
' clears all rows and writes one fixed header row. It then sets the overview count labels and adds
' one row per ProcessDetail. Colors and fonts are bound to ColorManager in the constructor, so
' they are set once, before any data arrives.
Imports Torrelio.QuestTool.Merging.MergeResults
Imports Torrelio.QuestTool.Constants
Imports C1.Win.C1FlexGrid
Imports Torrelio.QuestTool.ToolSettings
Imports Torrelio.QuestTool.Merging.MergeResults.Constants
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.MainWindowModule

Public Class MergeResultsForm

    ''' <summary>
    ''' Starts as a new empty MergeResult, so the property returns an object even if the caller
    ''' never assigns one.
    ''' </summary>
    Private pMergeResult As MergeResult = New MergeResult

    ''' <summary>
    ''' Gets the MergeResult object and sets the data to the FlexGrid.
    ''' </summary>
    ''' <value>The MergeResult object</value>
    ''' <remarks></remarks>
    Public Property MergeResult As MergeResult
        Get
            Return pMergeResult
        End Get
        Set(value As MergeResult)
            ' The field must be updated before the refresh, because setDataToFlexGrid reads the
            ' data back through the MergeResult property.
            pMergeResult = value
            ' Assigning before the form loads is allowed. Load rebuilds the grid again, and
            ' initializeFlexGrid clears every row first, so the rows are not duplicated.
            setDataToFlexGrid()
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        setColors()
    End Sub

    Private Sub setColors()
        ' Bindings rather than one-off assignments, so these properties take their values from
        ' ColorManager's properties instead of fixed colors and fonts.
        Me.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "ControlBackColor"))
        MainWindowGui.setFlexColors(Me.flexGridMergeResults)
        Me.pnlLegend.DataBindings.Add(New Binding("BackColor", ColorManager.Instance, "FlexGridLabelBackColor"))
        Me.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontTool, "Font"))
        Me.lblOverview.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontMenuCaption, "Font"))
        Me.lblDetails.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontMenuCaption, "Font"))
        Me.lblLegend.DataBindings.Add(New Binding("Font", ColorManager.Instance.FontMenuCaption, "Font"))
    End Sub

    ''' <summary>
    ''' Executed on loading the MergeResultsForm. Sets all texts and values
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MergeResultsForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Without the tool or its user settings, Load only logs and returns. The resource texts
        ' are not set and the grid is not rebuilt.
        If AssessmentTool Is Nothing OrElse AssessmentTool.UserSettings Is Nothing Then
            Logger.log(Me).Debug("Cannot open MergeResultsForm. Close it")
            Exit Sub
        End If
        Try
            ' A missing or unreadable icon file is swallowed, so it never stops the form from
            ' loading.
            Me.Icon = New Icon(ImageNameConstants.getImagePath("merge.ico"))
        Catch ex As Exception
            ' currently ignored, icon not important.
        End Try

        setTextFromResources()
        setDataToFlexGrid()
    End Sub

    ''' <summary>
    '''  Sets the texts for the different fields from the resource file
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub setTextFromResources()
        lblNumOfProcs.Text = My.Resources.mergeResultsNumberOfProcesses
        lblNumOfProcsCurrent.Text = My.Resources.mergeResultsNumOfProcsCurrent
        lblNumOfProcsMerge.Text = My.Resources.mergeResultsNumOfProcsMerge
    End Sub

    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click
        ' Setting DialogResult closes a modal dialog and reports OK to the caller of ShowDialog.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    '-----------------
    '      METHODS
    '-----------------

    ''' <summary>
    ''' Initializes the passed C1FlexGrid
    ''' </summary>
    ''' <param name="flex">The C1FlexGrid</param>
    ''' <remarks></remarks>
    Private Sub initializeFlexGrid(ByRef flex As C1FlexGrid)
        ' Column 0 holds the tree, and the process name column follows in the row layout.
        flex.Tree.Column = 0
        flex.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Complete
        flex.Styles.Normal.Border.Style = BorderStyleEnum.None
        flex.Styles.Normal.WordWrap = True
        ' Removes every row, including the previous header. This makes the method safe to call
        ' again on each refresh.
        If (flex.Rows.Count > 0) Then
            flex.Rows.RemoveRange(0, flex.Rows.Count)
        End If
        flex.SelectionMode = SelectionModeEnum.Row
        flex.AllowEditing = False
        ' AddItem splits its string at these characters. A lone "|" therefore adds a row of empty
        ' cells, which are then filled by column name.
        flex.ClipSeparators = "|;"

        Dim workStyle As CellStyle = Nothing
        Dim styleName As String = String.Empty
        Dim styleColor As Color = Color.Empty

        ' Each of the three styles is created on the first call and fetched on later calls.
        ' Calling Styles.Add again with an existing name is avoided.
        styleName = "itemsFromCurrentQuest"
        styleColor = Torrelio.QuestTool.Merging.MergeResults.Constants.MergeResultsConstants.FLEX_ITEM_COLOR_CURRENT_QUEST
        If Not flex.Styles.Contains(styleName) Then
            workStyle = flex.Styles.Add(styleName)
            workStyle.ForeColor = styleColor
        Else
            workStyle = flex.Styles.Item(styleName)
        End If
        ' Columns ending in 1 carry counts from the current quest, columns ending in 2 counts from
        ' the merge file, and columns ending in 3 the not-affected counts.
        flex.Cols.Item("mR1").Style = workStyle
        flex.Cols.Item("mN1").Style = workStyle
        flex.Cols.Item("mAR1").Style = workStyle

        styleName = "itemsFromMergeFile"
        styleColor = Torrelio.QuestTool.Merging.MergeResults.Constants.MergeResultsConstants.FLEX_ITEM_COLOR_MERGE_FILE
        If Not flex.Styles.Contains(styleName) Then
            workStyle = flex.Styles.Add(styleName)
            workStyle.ForeColor = styleColor
        Else
            workStyle = flex.Styles.Item(styleName)
        End If
        flex.Cols.Item("mR2").Style = workStyle
        flex.Cols.Item("mN2").Style = workStyle
        flex.Cols.Item("mAR2").Style = workStyle

        styleName = "itemsNotAffected"
        styleColor = Torrelio.QuestTool.Merging.MergeResults.Constants.MergeResultsConstants.FLEX_ITEM_COLOR_NOT_AFFECTED
        If Not flex.Styles.Contains(styleName) Then
            workStyle = flex.Styles.Add(styleName)
            workStyle.ForeColor = styleColor
        Else
            workStyle = flex.Styles.Item(styleName)
        End If
        flex.Cols.Item("mR3").Style = workStyle
        flex.Cols.Item("mN3").Style = workStyle
        flex.Cols.Item("mAR3").Style = workStyle

        '--------------------------------------------------------------------------------------------------------------------

        Dim processName As String = My.Resources.mergeResultsProcessName
        Dim mergeStatus As String = My.Resources.mergeResultsStatus
        Dim mergedRatings As String = My.Resources.mergeResultsMergedRatings
        Dim mergedNotes As String = My.Resources.mergeResultsMergedNotes
        Dim mergedAttributeRatings As String = My.Resources.mergeResultsMergedAttributeRatings

        '--------------------------------------------------------------------------------------------------------------------

        Dim strLine As String = "|"
        Dim currentColStart, currentColEnd As Integer
        flex.AddItem(strLine)
        ' Merging is allowed on the header row so that neighbouring cells holding the same caption
        ' can be drawn as one cell.
        flex.Rows.Item(flex.Rows.Count - 1).AllowMerging = True
        Dim cr As New CellRange
        flex.Rows(flex.Rows.Count - 1)("processName") = processName
        flex.Rows(flex.Rows.Count - 1)("mergeStatus") = mergeStatus

        currentColStart = flex.Cols.IndexOf("mR0")
        currentColEnd = flex.Cols.IndexOf("mR4")
        ' The range covers columns mR0 through mR4 of the header row. Setting Data on a range
        ' writes the value into every cell of it, so all five columns carry the same caption. The
        ' same pattern follows for notes and attribute ratings.
        cr = flex.GetCellRange(flex.Rows.Count - 1, currentColStart, flex.Rows.Count - 1, currentColEnd)
        cr.Data = Nothing
        cr.Data = mergedRatings

        currentColStart = flex.Cols.IndexOf("mN0")
        currentColEnd = flex.Cols.IndexOf("mN4")
        cr = flex.GetCellRange(flex.Rows.Count - 1, currentColStart, flex.Rows.Count - 1, currentColEnd)
        cr.Data = Nothing
        cr.Data = mergedNotes

        currentColStart = flex.Cols.IndexOf("mAR0")
        currentColEnd = flex.Cols.IndexOf("mAR4")
        cr = flex.GetCellRange(flex.Rows.Count - 1, currentColStart, flex.Rows.Count - 1, currentColEnd)
        cr.Data = Nothing
        cr.Data = mergedAttributeRatings

        ' Makes the header row fixed, so it is treated as a header rather than as a data row.
        flex.Rows.Fixed = 1

        '------------------------------------------------------------------------------------------------------------

        flex.Redraw = True
    End Sub

    ''' <summary>
    ''' Sets/updates the data to the flex grid from the MergeResult object.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataToFlexGrid()
        ' Rebuilds the grid from scratch. For example, a result holding three ProcessDetails
        ' produces the header row plus three data rows.
        Me.initializeFlexGrid(Me.flexGridMergeResults)
        Me.lblNumOfProcsValue.Text = Me.MergeResult.OverviewProcesses.TotalAmount.ToString
        Me.lblNumOfProcsCurrentValue.Text = Me.MergeResult.OverviewProcesses.AmountOfCurrentQuest.ToString
        Me.lblNumOfProcsMergeValue.Text = Me.MergeResult.OverviewProcesses.AmountOfMergeFile.ToString
        ' General question counts appear only in these labels; the grid lists processes only.
        Me.lblNumOfGQsValue.Text = Me.MergeResult.OverviewGeneralQuestions.TotalAmount.ToString
        Me.lblNumOfGQsCurrentValue.Text = Me.MergeResult.OverviewGeneralQuestions.AmountOfCurrentQuest.ToString
        Me.lblNumOfGQsMergeValue.Text = Me.MergeResult.OverviewGeneralQuestions.AmountOfMergeFile.ToString

        '------------------------------------------------

        For Each procDetail As ProcessDetail In Me.MergeResult.ProcessDetails.Values
            Dim strLine As String = "|"
            ' A successful process gets the OK image and nine counts. Each of ratings, notes and
            ' attribute ratings is split into current quest, merge file and not affected.
            If (procDetail.Status = True) Then
                Me.flexGridMergeResults.AddItem(strLine)
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "processName") = procDetail.ProcessName
                Dim columnAmount As Integer = Me.flexGridMergeResults.Cols.IndexOf("mergeStatus")
                Me.flexGridMergeResults.SetCellImage(Me.flexGridMergeResults.Rows.Count - 1, columnAmount, ImageNameConstants.getImage("mergeOk.png"))
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "mR1") = procDetail.MergedRatings.AffectedFromCurrentQuest
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "mR2") = procDetail.MergedRatings.AffectedFromMergeFile
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "mR3") = procDetail.MergedRatings.NotAffected
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "mN1") = procDetail.MergedNotes.AffectedFromCurrentQuest
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "mN2") = procDetail.MergedNotes.AffectedFromMergeFile
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "mN3") = procDetail.MergedNotes.NotAffected
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "mAR1") = procDetail.MergedAttributeRatings.AffectedFromCurrentQuest
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "mAR2") = procDetail.MergedAttributeRatings.AffectedFromMergeFile
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "mAR3") = procDetail.MergedAttributeRatings.NotAffected
            Else
                ' A failed process has no counts. Its row allows merging so that the status text
                ' can span all the detail columns.
                Me.flexGridMergeResults.AddItem(strLine)
                Me.flexGridMergeResults.Rows.Item(Me.flexGridMergeResults.Rows.Count - 1).AllowMerging = True
                Me.flexGridMergeResults.Item(Me.flexGridMergeResults.Rows.Count - 1, "processName") = procDetail.ProcessName
                Dim columnAmount As Integer = Me.flexGridMergeResults.Cols.IndexOf("mergeStatus")
                Me.flexGridMergeResults.SetCellImage(Me.flexGridMergeResults.Rows.Count - 1, columnAmount, ImageNameConstants.getImage("mergeNOk.png"))

                ' The span runs from mR0 to mAR4, covering every column of the ratings, notes and
                ' attribute rating groups.
                Dim ColumnCurrentStart As Integer = Me.flexGridMergeResults.Cols.IndexOf("mR0")
                Dim ColumnCurrentEnd As Integer = Me.flexGridMergeResults.Cols.IndexOf("mAR4")

                Dim cr As New CellRange
                cr = Me.flexGridMergeResults.GetCellRange(Me.flexGridMergeResults.Rows.Count - 1, ColumnCurrentStart, Me.flexGridMergeResults.Rows.Count - 1, ColumnCurrentEnd)
                cr.Data = Nothing
                ' The same StatusInfo text is written into each cell of the span. Because the row
                ' allows merging, the identical values can be drawn as one wide message cell.
                cr.Data = procDetail.StatusInfo
            End If

        Next
        ' Word wrap was switched on during initialization, so this step grows rows to fit long
        ' process names or status texts.
        Me.flexGridMergeResults.AutoSizeRows()
    End Sub

End Class
