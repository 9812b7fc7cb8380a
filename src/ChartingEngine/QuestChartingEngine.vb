' Builds C1Chart bar or pie charts of assessment results and keeps the chart ribbon toggles in
' step with the stored user settings. DisplayChart drives every render. It hides old data labels,
' restores the chart's user texts and applies orientation, 3D and font settings.
' initializeQuestCharts then builds one series set per capability level or process attribute, and
' AddChartingValues fills one data row per process, hierarchy element or maturity-level process.
' DisplayChart copies those sets and rows into chart group 0 and the background sets into group 1,
' and because rows are read by position, the set building and the value filling must keep the same
' series order. The last layout and data ids are remembered so displayCurrentChart can render the
' same chart again.
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.MainWindowDependent
Imports Torrelio.QuestTool.Assessment.StandardTextsCapabilityDimension
Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.Assessment.GlobalSettings
Imports Torrelio.QuestTool.Assessment.Languages
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.ToolSettings
Imports C1.Win.C1Chart

Namespace ChartingEngine

''' <summary>
''' The settings are plain fields behind properties, and no setter redraws anything, so callers
''' change a property and then call DisplayChart or displayCurrentChart to see the effect.
''' </summary>
Public Class QuestChartingEngine
#Region "Properties and variables"
    ''' <summary>
    ''' Length limits in characters for names on the category axis: 45 when Orientation is exactly
    ''' "horizontal", 25 otherwise. Longer names are cut at word boundaries to fit the limit minus
    ''' 4, which leaves room for the " ..." suffix.
    ''' </summary>
    Private Const maxVertLabelLength As Integer = 25
    Private Const maxHoriLabelLength As Integer = 45

    ''' <summary>
    ''' contains the current instance of Questassessmentfunctions that is used for charting
    ''' </summary>
    ''' <remarks>this information is known to the setup in the initialization of the class</remarks>
    Private ChartingAssessmentTool As IQuestToolOperator

    ''' <summary>
    ''' Filter for charted processes and hierarchy elements: 0 needs a process to be rated and
    ''' selected, 1 needs it to be selected, 2 takes every process in scope. getChartHierarchyList
    ''' treats any other value like 0, while the process filters in initializeQuestCharts and
    ''' AddChartingValues let nothing through for it.
    ''' </summary>
    Private QCWhatToShow As Integer = 0
    ''' <summary>
    ''' Either empty (no value labels), "percent" or "rating", the names of ShowValuesValues; the
    ''' constructor replaces any other stored text with empty.
    ''' </summary>
    Private QCShowValues As String = ""
    ''' <summary>
    ''' Exactly "vertical" keeps the chart area upright and any other value inverts it; only exactly
    ''' "horizontal" selects the longer 45-character label limit.
    ''' </summary>
    Private QCOrientation As String = "horizontal"
    Private QCEShow3D As Boolean = False
    Private QCCustomSequence As Boolean = False
    Private QCEUseAlias As Boolean = False
    Private QCEShowFilled As Boolean = False
    ''' <summary>
    ''' Overwritten by initializeDisplaySettings on every render (95 with ShowFilled on, 50
    ''' otherwise) and then used as bar cluster width or pie inner radius, so a value set directly
    ''' does not last past the next render.
    ''' </summary>
    Private QCEShowFilledClusterWidth As Integer = 50

    'the avalaible font sizes
    Private ReadOnly chartFontSizes() As Integer = {4, 5, 6, 8, 10, 12, 14, 16, 18, 24, 36}

    ' Current DataId: for Analyze/Report GUI
    Private QCCurrentDataId As String = ""
    ' Current LayoutId: for Analyze/Report GUI
    Private QCCurrentLayoutId As String = ""

    ' current value for the font size
    Private QCCurrentMainFontSize As Integer = 8


    ''' <summary>
    ''' getChartHierarchyList reads this property while the process filters read the field directly;
    ''' both see the same value.
    ''' </summary>
    Public Property WhatToShow() As Integer
        Get
            Return QCWhatToShow
        End Get
        Set(ByVal newVal As Integer)
            QCWhatToShow = newVal
        End Set
    End Property

    Public Property ShowValues() As String
        Get
            Return QCShowValues
        End Get
        Set(ByVal newVal As String)
            QCShowValues = newVal
        End Set
    End Property

    Public Property Show3D() As Boolean
        Get
            Return QCEShow3D
        End Get
        Set(ByVal newVal As Boolean)
            QCEShow3D = newVal
        End Set
    End Property

    Public Property UseAliasAsHeader() As Boolean
        Get
            Return QCEUseAlias
        End Get
        Set(ByVal newVal As Boolean)
            QCEUseAlias = newVal
        End Set
    End Property

    Public Property ShowFilled() As Boolean
        Get
            Return QCEShowFilled
        End Get
        Set(ByVal newVal As Boolean)
            QCEShowFilled = newVal
        End Set
    End Property

    Public Property ShowFilledClusterWidth() As Integer
        Get
            Return QCEShowFilledClusterWidth
        End Get
        Set(ByVal newVal As Integer)
            QCEShowFilledClusterWidth = newVal
        End Set
    End Property

    Public Property Orientation() As String
        Get
            Return QCOrientation
        End Get
        Set(ByVal newVal As String)
            QCOrientation = newVal
        End Set
    End Property

    ''' <summary>
    ''' Base point size for chart text and axes; setChartsFont derives the header size from it and
    ''' keeps that between 16 and 36.
    ''' </summary>
    Public Property CurrentMainFontSize() As Integer
        Get
            Return QCCurrentMainFontSize
        End Get
        Set(ByVal newVal As Integer)
            QCCurrentMainFontSize = newVal
        End Set
    End Property


    ''' <summary>
    ''' When on, tenant rows are keyed by each process's stored "assessedOrder" user value instead
    ''' of its original order number; the constructor sets it to the inverse of
    ''' ReportUseStandardSequence.
    ''' </summary>
    Public Property CustomSequence() As Boolean
        Get
            Return QCCustomSequence
        End Get
        Set(ByVal newVal As Boolean)
            QCCustomSequence = newVal
        End Set
    End Property


    ''' <summary>
    ''' Returns the field's array itself, the fixed set of sizes from 4 to 36 points.
    ''' </summary>
    Public ReadOnly Property FontSizes() As Integer()
        Get
            Return chartFontSizes
        End Get
    End Property

    ''' <summary>
    ''' The label style properties reach the chart only when initializeDataLabels rebuilds its label
    ''' pool; a new back or fore color forces that rebuild on the next call, while a new font or
    ''' border style alone waits until the pool is rebuilt for another reason.
    ''' </summary>
    Public Property LABEL_FONT As Font
        Get
            Return _LABEL_FONT
        End Get
        Set(value As Font)
            _LABEL_FONT = value
        End Set
    End Property

    Public Property LABEL_BACK_COLOR As Color
        Get
            Return _LABEL_BACK_COLOR
        End Get
        Set(value As Color)
            _LABEL_BACK_COLOR = value
        End Set
    End Property

    Public Property LABEL_FORE_COLOR As Color
        Get
            Return _LABEL_FORE_COLOR
        End Get
        Set(value As Color)
            _LABEL_FORE_COLOR = value
        End Set
    End Property

    Public Property LABEL_BORDER_STYLE As BorderStyleEnum
        Get
            Return _LABEL_BORDER_STYLE
        End Get
        Set(value As BorderStyleEnum)
            _LABEL_BORDER_STYLE = value
        End Set
    End Property
#End Region

    Private Enum ChartTypeName
        Bar = 0
        Pie = 1
    End Enum

    Private Enum DataXBasisName
        Processes = 0
        Hierarchies
        MaturityLevel
    End Enum

    Private Enum DataYBasisName
        ProcessAttribute = 0
        CapabilityLevel
    End Enum

    Private Enum DataValues
        Stepscale = 0
        Reached
        Percent
        EquivalentStagingDefinition
    End Enum

    ''' <summary>
    ''' The enum names converted with ToString give the accepted ShowValues strings "percent" and
    ''' "rating"; the value code compares ShowValues against these strings.
    ''' </summary>
    Private Enum ShowValuesValues
        percent = 0
        rating
    End Enum

    ''' <summary>
    ''' initializes member variables on instantiation
    ''' </summary>
    ''' <remarks>as we have to have an instance of AssessmentTool in order to make a ChartingEngine object,
    ''' i use this instance. It MAY be possible to make a little redesign, but atm I do not have time to do so.</remarks>
    Public Sub New(ByVal questTool As QuestToolOperator)

        ' Each stored chart setting is read once, written to its property and mirrored on the
        ' matching ribbon toggle, so the ribbon shows the state the engine draws with.
        Dim tmpShow3D As Boolean = False
        Dim tmpSwitch As Boolean = False

        ' Assigned first because initializeDataLabels at the end reads the process and slider
        ' counts through it to size the label pool.
        ChartingAssessmentTool = questTool

        tmpShow3D = questTool.UserSettings.ChartsShow3D
        Show3D = tmpShow3D
        MainWindow.ribbonToggleButtonAnalyzeShow3D.Pressed = tmpShow3D

        ' A True ReportUseStandardSequence (the reference-model sequence) turns CustomSequence off;
        ' a False one turns it on and presses the own-sequence button.
        tmpSwitch = questTool.UserSettings.ReportUseStandardSequence
        CustomSequence = Not tmpSwitch
        If (tmpSwitch = False) Then
            MainWindow.ribbonToggleButtonReportsSequenceOwn.Pressed = True
            MainWindow.ribbonToggleButtonReportsSequenceRefModel.Pressed = False
        Else
            MainWindow.ribbonToggleButtonReportsSequenceRefModel.Pressed = True
            MainWindow.ribbonToggleButtonReportsSequenceOwn.Pressed = False
        End If

        tmpSwitch = questTool.UserSettings.ChartsUseAliasAsHeader
        UseAliasAsHeader = tmpSwitch
        MainWindow.ribbonToggleButtonUseAliasAsHeader.Pressed = tmpSwitch

        ' Only an exact match with the stored horizontal value presses the horizontal toggle; any
        ' other value, empty included, presses the vertical toggle, while the raw text still goes
        ' to Orientation.
        Dim tmpAxis As String = questTool.UserSettings.ChartingAxis
        Orientation = tmpAxis
        If (tmpAxis.Equals(RegistryName.ValueChartsAxisHorizontal)) Then
            MainWindow.ribbonToggleButtonAnalyzeHorizontal.Pressed = True
        Else
            MainWindow.ribbonToggleButtonAnalyzeVertical.Pressed = True
        End If

        Dim tmpString As String = ""
        tmpString = questTool.UserSettings.ChartsShowValues
        ' Accepts empty or the enum names "percent" and "rating"; anything else is logged and
        ' replaced by empty, which releases both value toggles below.
        If (Not String.IsNullOrEmpty(tmpString) And Not tmpString.Equals(ShowValuesValues.percent.ToString) And Not tmpString.Equals(ShowValuesValues.rating.ToString)) Then
            Logger.log(Me).Debug("problem: " & tmpString)
            tmpString = ""
        End If
        ShowValues = tmpString
        ' A valid value presses its toggle only when it equals the registry constant for it;
        ' otherwise both toggles are released.
        Select Case ShowValues
            Case RegistryName.ValueChartsShowValuesPercent
                MainWindow.ribbonToggleButtonAnalyzeValuesPercent.Pressed = True
            Case RegistryName.ValueChartsShowValuesRating
                MainWindow.ribbonToggleButtonAnalyzeValuesRating.Pressed = True
            Case Else
                MainWindow.ribbonToggleButtonAnalyzeValuesPercent.Pressed = False
                MainWindow.ribbonToggleButtonAnalyzeValuesRating.Pressed = False
        End Select

        tmpSwitch = False
        tmpSwitch = questTool.UserSettings.ChartsShowFilled
        ShowFilled = tmpSwitch
        MainWindow.ribbonToggleButtonAnalyzeShowFilled.Pressed = ShowFilled
        ' Builds the pool of hidden data labels on the analyze chart, sized from the process and
        ' slider counts reachable through ChartingAssessmentTool.
        initializeDataLabels(MainWindow.AnalyzeContent.ChartingComponent)
    End Sub


    ''' <summary>
    ''' Rebuilds the chart's series sets and their background sets before any data is added, one set
    ''' per capability level or per process attribute. AddChartingValues later looks these sets up
    ''' by key, position or name, so it must run after this method. When ChartingOnlyToMaxCL is on,
    ''' the highest capability-level limit among the processes in scope decides which levels or
    ''' attributes get a set.
    ''' </summary>
    Private Sub initializeQuestCharts(currentChart As QuestChart, dataId As String)
        ' clear current charts' values
        currentChart.SeriesSets.Clear()
        currentChart.SeriesSetsBackground.Clear()

        ' used for background coloring
        Dim clMax As Integer = -1
        ' clMax stays -1 when the setting is off or no process in scope gives a numeric limit; -1
        ' means no level or attribute is left out below.
        If (ChartingAssessmentTool.UserSettings.ChartingOnlyToMaxCL) Then

            'implementation: aggregate the CLmaxima for all processes within the scope of the chart
            Dim clMaxList = New List(Of String)()
            Dim currentHier = ""
            Dim currentFaq = ""
            Dim isProcessInHierarchy As Boolean = False

            ' For tenant charts the scope and WhatToShow test repeat the row test in
            ' AddChartingValues. For hierarchy charts only processes that are both rated and
            ' selected count, whatever WhatToShow says. Maturity-level x data collects nothing,
            ' which leaves clMax at -1.
            Select Case currentChart.AxisXDataBasis
                Case QuestChart.DataXBasis.Tenant
                    Dim currentProcess As Process
                    Dim isAll As Boolean = False
                    Dim wantsSingleProcess As Boolean = False
                    Dim isProcessDefined As Boolean = False
                    Dim isProcessSelected As Boolean = False

                    Dim tmpEnum As IDictionaryEnumerator = ChartingAssessmentTool.Assessment.StandardTextsPD.Processes.GetEnumerator()
                    While (tmpEnum.MoveNext())

                        Dim processEntry As DictionaryEntry = tmpEnum.Current
                        currentProcess = processEntry.Value

                        '' check if the current process is rated
                        isProcessDefined = ChartingAssessmentTool.CheckIfProcessIsRated(currentProcess.ProcessId)

                        '' check if the current process is in the area of practice
                        isProcessSelected = ChartingAssessmentTool.AllProcessesToAssess.ContainsValue(currentProcess.ProcessId)

                        ' Data ids are read by position. A ".ALL" suffix takes every process, and
                        ' a "PRC" prefix names one process by the text from index 4 on. Characters
                        ' 4 to 6 equal to "FQD" select nothing. Any other id is split at the first
                        ' "." after index 4: "ABC.H01.LVL" gives "H01" as hierarchy and "LVL" for
                        ' the membership check.
                        If dataId.EndsWith(".ALL") Then
                            'case one: PÖR based charting: whole tenant
                            isAll = True
                        ElseIf (dataId.StartsWith("PRC")) Then
                            'case two: PÖR based charting: single process
                            If (currentProcess.ProcessId = dataId.Substring(4)) Then _
                                wantsSingleProcess = True Else wantsSingleProcess = False
                        ElseIf (dataId.Substring(4, 3) = "FQD") Then
                            'FQD data ids are left out here
                        Else
                            'case three: hierarchy based charting
                            Dim indexOfPointSignFromCutDataID = dataId.IndexOf(".", 4 + 0)
                            Dim dataIDlength = indexOfPointSignFromCutDataID - 4
                            currentHier = dataId.Substring(4, dataIDlength)

                            currentFaq = dataId.Substring(4 + dataIDlength + 1)
                            isProcessInHierarchy = ChartingAssessmentTool.CheckIfProcessInHierarchy(currentProcess.ProcessId, currentFaq)
                        End If

                        ' And binds tighter than Or, so this reads as three alternatives, one per
                        ' WhatToShow value, each also needing the process to be in the data id's
                        ' scope.
                        If (QCWhatToShow = 2 And (wantsSingleProcess Or isAll Or isProcessInHierarchy) Or _
                           QCWhatToShow = 0 And isProcessDefined And isProcessSelected And (wantsSingleProcess Or isAll Or isProcessInHierarchy) Or _
                           QCWhatToShow = 1 And isProcessSelected And (wantsSingleProcess Or isAll Or isProcessInHierarchy)) Then

                            'we want to show this process. It adds the CLmax to our list of all processes from the chart scope
                            clMaxList.Add(currentProcess.ProcessId)
                        End If
                    End While

                Case QuestChart.DataXBasis.Hierarch
                    ' getChartHierarchyList already applies WhatToShow to whole elements; inside
                    ' each element only processes that are both rated and selected are collected.
                    Dim hierarchyList As ArrayList = getChartHierarchyList(dataId)
                    Dim currentElement As ChartHierarchyItem
                    For i = 0 To hierarchyList.Count - 1
                        currentElement = hierarchyList(i)

                        ' we only take the processes which are actually taken into account for hierarchy-based charting
                        For j = 0 To currentElement.ContainedHierarchyProcesses.Count - 1
                            Dim currentProcess As ChartHierarchyProcess = currentElement.ContainedHierarchyProcesses(j)
                            If (currentProcess.IsRated And currentProcess.IsSelected) Then
                                clMaxList.Add(currentProcess.ProcessId)
                            End If
                        Next

                    Next

                Case QuestChart.DataXBasis.MaturityLevel
                    ' maturity level based charting

            End Select

            ' Each collected process contributes its "CLmax" user value, or the
            ' MaxAssessedCapabilityLevel setting when that is empty, and non-numeric values are
            ' skipped. Example: "3", empty with setting "5", and "abc" give clMax 5.
            If (clMaxList.Count > 0) Then
                Dim isProcessRated As Boolean = False
                For Each processId As String In clMaxList
                    Dim clMaxUSV = ChartingAssessmentTool.GetProcessUserValue("CLmax", processId)
                    If (String.IsNullOrEmpty(clMaxUSV)) Then
                        ' if there is no user value for max CL, load it
                        clMaxUSV = ChartingAssessmentTool.UserSettings.MaxAssessedCapabilityLevel
                    End If

                    '' if cl_max is higher than our known cl_maxima in the chart scope, then we store it as
                    '' global maximum for our chart.
                    If (IsNumeric(clMaxUSV)) AndAlso (CInt(clMaxUSV) > clMax) Then clMax = CInt(clMaxUSV)
                Next

            End If
        End If

        Select Case currentChart.AxisYDataBasis

            Case QuestChart.DataYBasis.MaturityLevel

                ' retrieve current CL scale
                Dim CLScale As New SortedList()


                ' Collects each distinct slider capability level once, sorted by level; several
                ' sliders on one level are skipped by the Contains check.
                For i = 0 To ChartingAssessmentTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1
                    Dim currentSlider As ISlider = ChartingAssessmentTool.Assessment.GlobalAssessmentSettings.Sliders.Slider(i)
                    If (Not CLScale.Contains(currentSlider.CapLevel)) Then CLScale.Add(currentSlider.CapLevel, "CL " & currentSlider.CapLevel)
                Next

                ' if clMax is set as "-1", don't ever handle it

                Dim chartSeriesSet As SeriesSet
                Dim cls As String

                ' we have a charting series set for every CL
                For i = 0 To CLScale.Count - 1

                    ' A level gets a set only when no limit applies or it is at most clMax.
                    ' Example: levels 1 to 5 with clMax 3 give sets keyed 0, 1, 2 and named "1",
                    ' "2", "3". The integer keys let AddChartingValues fetch them with
                    ' SeriesSets(index), and the names are parsed back as level numbers.
                    If (clMax <= -1 OrElse CInt(CLScale.GetKey(i)) <= clMax) Then

                        ' create the regular series set
                        chartSeriesSet = New SeriesSet()
                        ' The set index seeds the series numbers, so no two series in the chart
                        ' share a number.
                        getSerieSet(currentChart, i, chartSeriesSet.SeriesList)
                        cls = CStr(CLScale.GetKey(i))
                        chartSeriesSet.Name = cls
                        chartSeriesSet.LabelText = "CL " & cls
                        currentChart.SeriesSets.Add(i, chartSeriesSet)

                        ' create background
                        Dim bgSeriesSet As New SeriesSet()
                        ' The background set shares its foreground set's index and stays without
                        ' series when no equivalent staging definitions exist.
                        setBackgroundSerieSet(i, bgSeriesSet.SeriesList)
                        bgSeriesSet.Name = cls
                        bgSeriesSet.LabelText = "ML " & cls
                        currentChart.SeriesSetsBackground.Add(i, bgSeriesSet)
                    End If

                Next

            Case QuestChart.DataYBasis.ProcessAttribute


                ' to keep things sorted, load the data into a sorted list and store them by attributeNr as key
                Dim processAttribs As New SortedList()

                ' Keyed by ProcessAttribNumber so the sets come out in attribute-number order; the
                ' value is the attribute id, used for lookups and as the set name.
                For Each processEntry As DictionaryEntry In ChartingAssessmentTool.Assessment.StandardTextsCD.ProcessAttributes
                    Dim pa As ProcessAttrib = processEntry.Value
                    processAttribs.Add(pa.ProcessAttribNumber, pa.ProcessAttribId)
                Next

                ' we have a charting series set for every process attribute
                For i = 0 To processAttribs.Count - 1

                    ' if clMax is set as "-1", don't ever handle it
                    If (clMax > -1) Then
                        ' Finds the slider the attribute belongs to. The attribute is skipped when
                        ' that slider's capability level is above clMax and kept when no slider
                        ' matches. Example: clMax 2 hides attributes on level-3 sliders.
                        Dim pa As ProcessAttrib = ChartingAssessmentTool.Assessment.StandardTextsCD.ProcessAttributes(CStr(processAttribs.GetByIndex(i)))

                        Dim hide As Boolean = False
                        Dim currentSlider As ISlider
                        For sliderNdx = 0 To ChartingAssessmentTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count - 1
                            currentSlider = ChartingAssessmentTool.Assessment.GlobalAssessmentSettings.Sliders.Slider(sliderNdx)
                            If (currentSlider.SliderId.Equals(pa.Belongs2slider)) Then
                                If (currentSlider.CapLevel <= clMax) Then
                                    Exit For
                                Else
                                    hide = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' A skipped attribute still uses up its index i, so later sets keep the
                        ' series numbers they would have had with no limit.
                        If (hide) Then Continue For

                    End If

                    ' create the regular series set
                    Dim chartSeriesSet As New SeriesSet()
                    getSerieSet(currentChart, i, chartSeriesSet.SeriesList)
                    ' The set name is the attribute id, and AddChartingValues finds an attribute's
                    ' set by comparing this name; these sets are keyed by id, so the integer
                    ' lookup used for capability-level sets does not apply to them.
                    chartSeriesSet.Name = CStr(processAttribs.GetByIndex(i))

                    Dim pal As String = ChartingAssessmentTool.GetProcessAttributeText(CStr(processAttribs.GetByIndex(i)), "processattributeAcr")
                    chartSeriesSet.LabelText = pal


                    ' default behaviour: everything's fine
                    currentChart.SeriesSets.Add(CStr(processAttribs.GetByIndex(i)), chartSeriesSet)

                    ' create background
                    Dim bgSeriesSet As New SeriesSet()
                    setBackgroundSerieSet(i, bgSeriesSet.SeriesList)
                    bgSeriesSet.Name = CStr(processAttribs.GetByIndex(i))
                    ' Background sets are keyed by position i even though the foreground sets here
                    ' are keyed by attribute id.
                    bgSeriesSet.LabelText = "ML " & i
                    currentChart.SeriesSetsBackground.Add(i, bgSeriesSet)
                Next
        End Select

        ' The configured user-field text color is applied to the annotation and alias boxes each
        ' time the series sets are rebuilt.
        Dim stdUserTextColor As Color = ColorTranslator.FromHtml(ChartingAssessmentTool.ToolSettings.DesignSettings.StandardUserFieldsTextColor)
        MainWindow.AnalyzeContent.RTFChartAnnotation.ForeColor = stdUserTextColor
        MainWindow.AnalyzeContent.txtAliasname.ForeColor = stdUserTextColor
    End Sub

#Region "Charting data"

    ''' <summary>
    ''' Fills seriesList with one set's series according to the chart's value basis. Each branch has
    ''' a fixed series count per set and numbers a series as set index times that count plus its
    ''' position, so numbers never collide across sets. A value basis not listed here leaves the
    ''' list empty.
    ''' </summary>
    Private Sub getSerieSet(CurrentChart As QuestChart, setIndex As Integer, seriesList As ArrayList)

        ' get amount of series
        Dim seriesAmount As Integer = 0
        Select Case CurrentChart.DataValueBasis
            ' Two series: position 0 in the chart's reached color and position 1 fully
            ' transparent; set 2 gets numbers 4 and 5. AddChartingValues puts 1 on exactly one of
            ' them per row, so each set shows either a colored or an empty unit.
            Case QuestChart.DataValue.Reached
                seriesAmount = 2
                For i As Integer = 0 To seriesAmount - 1
                    Dim s As New ChartingSeries()
                    s.SeriesNumber = setIndex * seriesAmount + i
                    s.SeriesName = "reached" & (setIndex * seriesAmount + i)
                    If (i = 1) Then
                        Dim alphaColor As New ChartColor()
                        alphaColor.Alpha = 0
                        alphaColor.Red = 100
                        s.Color = alphaColor
                    Else
                        s.Color = CurrentChart.ReachedColor
                    End If
                    seriesList.Add(s)
                Next
            ' One series per equivalent staging definition, named by its id and colored with its
            ' fore color, plus a last series named "Transparent" for levels with no staging. With
            ' 3 definitions each set has 4 series, so set 1 uses numbers 4 to 7.
            Case QuestChart.DataValue.EquivalentStagingDefinition
                'get amount of equivalent staging definitions
                'plus one for the space
                seriesAmount = (ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions.Count + 1)

                For i As Integer = 0 To seriesAmount - 1
                    Dim s As New ChartingSeries()
                    s.SeriesNumber = setIndex * seriesAmount + i
                    Dim c As New ChartColor()
                    If (i = seriesAmount - 1) Then
                        'the last one is the transparent space
                        s.SeriesName = "Transparent"
                        c.Alpha = 0
                        c.Red = 100
                    Else
                        'set their id
                        Dim currentEquivalentStaginDefiniton As EquivalentStagingDefinition = ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions(i)
                        s.SeriesName = currentEquivalentStaginDefiniton.EquivalentStagingId
                        'set their colors
                        c.Alpha = currentEquivalentStaginDefiniton.ESForeColor.Alpha
                        c.Red = currentEquivalentStaginDefiniton.ESForeColor.Red
                        c.Green = currentEquivalentStaginDefiniton.ESForeColor.Green
                        c.Blue = currentEquivalentStaginDefiniton.ESForeColor.Blue

                    End If
                    s.Color = c
                    seriesList.Add(s)
                Next
            ' Position 0 is transparent and position 1 uses the chart's percent color;
            ' AddChartingValues gives the colored series the rated share and the transparent one
            ' the rest.
            Case QuestChart.DataValue.Percent
                seriesAmount = 2
                For i As Integer = 0 To seriesAmount - 1
                    Dim s As New ChartingSeries()
                    s.SeriesNumber = setIndex * seriesAmount + i
                    s.SeriesName = "percent" & (setIndex * seriesAmount + i)
                    If (i = 0) Then
                        Dim alphaColor As New ChartColor()
                        alphaColor.Alpha = 0
                        alphaColor.Blue = 100
                        s.Color = alphaColor
                    Else
                        s.Color = CurrentChart.PercentColor
                    End If
                    seriesList.Add(s)
                Next
            ' One series per rating step plus a transparent "-1" series for values that match no
            ' step, so a set holds StepAmount + 1 series.
            Case QuestChart.DataValue.Stepscale
                Dim sortedChartingSeries As New SortedList()


                ' retrieve current rating scale
                seriesAmount = ChartingAssessmentTool.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute.StepAmount

                ' Runs to StepAmount inclusive; the extra pass creates the "-1" series.
                For i As Integer = 0 To seriesAmount
                    Dim s As New ChartingSeries()
                    If (i = seriesAmount) Then
                        ' The "-1" series takes the highest number in its set, and the step
                        ' numbers count down as i rises. Example: with StepAmount 4, set 1 gives
                        ' steps i = 0 to 3 the numbers 9, 8, 7, 6 and "-1" gets 10, so set 1
                        ' occupies 6 to 10 and set 0 occupies 1 to 5.
                        s.SeriesNumber = setIndex * (seriesAmount + 1) + i + 1
                        s.SeriesName = "-1"

                        Dim alphaColor As New ChartColor()
                        alphaColor.Alpha = 0
                        alphaColor.Blue = 100

                        s.Color = alphaColor
                        sortedChartingSeries.Add(CInt(s.SeriesName), s)
                    Else
                        Dim rss As RatingScaleStepAtt = ChartingAssessmentTool.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute.RatingScaleSteps.RatingStep(i)


                        s.SeriesNumber = setIndex * (seriesAmount + 1) + (seriesAmount - i)
                        ' The series name holds the step's upper threshold as text. It is the sort
                        ' key here and the number compared against a rating in AddChartingValues,
                        ' so thresholds must convert with CInt and be distinct for the sorted
                        ' list.
                        s.SeriesName = rss.UpperThreshold
                        Dim acronymLang As Lang = rss.Acronym.Item(AssessmentConfiguration.CurrentAssessmentLanguageId)
                        ' Label text is the step acronym in the current assessment language, shown
                        ' when ShowValues is "rating".
                        s.LabelText = acronymLang.ContentList.LangText

                        Dim clrblue As Integer = rss.StepColors.StepBackColor.Blue
                        Dim clrgrn As Integer = rss.StepColors.StepBackColor.Green
                        Dim clrred As Integer = rss.StepColors.StepBackColor.Red
                        ' Steps are drawn fully opaque whatever the step color's alpha is.
                        Dim clralph As Integer = 255
                        Dim c As New ChartColor()

                        c.Red = clrred
                        c.Green = clrgrn
                        c.Blue = clrblue
                        c.Alpha = clralph

                        s.Color = c

                        Dim tmpLabelString As String
                        If (CInt(s.SeriesName) < 10) Then
                            tmpLabelString = "00" & s.SeriesName
                        ElseIf CInt(s.SeriesName) < 100 Then
                            tmpLabelString = "0" & s.SeriesName
                        Else
                            tmpLabelString = s.SeriesName
                        End If
                        sortedChartingSeries.Add(CInt(s.SeriesName), s)
                    End If

                Next

                Dim k As Integer

                ' The series are added in descending threshold order, so the highest step comes
                ' first and "-1", the lowest key, comes last. Example: thresholds 15, 50, 85, 100
                ' give the order 100, 85, 50, 15, -1.
                For k = sortedChartingSeries.Count - 1 To 0 Step -1
                    Dim newCS As New ChartingSeries()
                    newCS = sortedChartingSeries.GetByIndex(k)
                    seriesList.Add(newCS)
                Next
        End Select


    End Sub
    ''' <summary>
    ''' Uses the same layout and numbering as the equivalent-staging branch of getSerieSet, but
    ''' colors each series with its definition's background color. With no staging list, or an empty
    ''' one, seriesList is left unchanged, so the background set has no series.
    ''' </summary>
    Private Sub setBackgroundSerieSet(setIndex As Integer, ByRef seriesList As ArrayList)
        If (IsNothing(ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList) = False) Then
            If (ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions.Count > 0) Then
                Dim seriesAmount As Integer = (ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions.Count + 1)
                For i As Integer = 0 To seriesAmount - 1
                    Dim s As New ChartingSeries()
                    s.SeriesNumber = setIndex * seriesAmount + i
                    Dim k As New ChartColor()
                    If (i = seriesAmount - 1) Then
                        'the last one is the transparent space
                        s.SeriesName = "Transparent"
                        k.Alpha = 0
                        k.Red = 100
                    Else
                        s.SeriesName = ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions(i).EquivalentStagingId
                        k.Alpha = ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions(i).ESBackgroundColor.Alpha
                        k.Red = ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions(i).ESBackgroundColor.Red
                        k.Green = ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions(i).ESBackgroundColor.Green
                        k.Blue = ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions(i).ESBackgroundColor.Blue

                    End If

                    s.Color = k

                    seriesList.Add(s)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears and refills the chart's data rows, one ChartingData per charted process (tenant and
    ''' maturity-level x bases) or per hierarchy element. DisplayChart reads each row's values by
    ''' position to feed the C1 series in creation order, so a row needs one value for every series
    ''' of every set. The series sets from initializeQuestCharts must exist before this runs.
    ''' </summary>
    Private Sub AddChartingValues(currentChart As QuestChart, DataId As String)
        'ok - to clarify everything we have an axisY - series parts,after this function we have to know how many series parts we have
        'each seriesPart contains for example 5 series
        Dim isProcessInHierarchy As Boolean = False

        If (currentChart Is Nothing) Then Throw New ArgumentNullException("currentChart")

        'full clear of the current charts data
        currentChart.ChartingData.Clear()
        currentChart.ChartDataBackground.Clear()

        Select Case currentChart.AxisXDataBasis
            ' Each process in the standard texts becomes a row when it falls in the data id's
            ' scope and passes the WhatToShow test; the id parsing and the test mirror
            ' initializeQuestCharts.
            Case QuestChart.DataXBasis.Tenant


                '' go through all processes we know
                '' and add the process acronym to the text returned from this function

                Dim currentHier = ""
                Dim currentFaq = ""
                Dim useAll As Boolean = False
                Dim wantsSingleProcess As Boolean = False
                Dim isProcessDefined As Boolean = False
                Dim isProcessSelected As Boolean = False

                Dim tmpEnum As IDictionaryEnumerator = ChartingAssessmentTool.Assessment.StandardTextsPD.Processes.GetEnumerator()
                While (tmpEnum.MoveNext())
                    Dim processEntry As DictionaryEntry = tmpEnum.Current
                    Dim currentProcess As Process = processEntry.Value

                    '' check if the current process is rated
                    isProcessDefined = ChartingAssessmentTool.CheckIfProcessIsRated(currentProcess.ProcessId)

                    '' check if the current process is in the area of practice
                    isProcessSelected = ChartingAssessmentTool.AllProcessesToAssess.ContainsValue(currentProcess.ProcessId)

                    If (DataId.EndsWith(".ALL")) Then
                        'case one: PÖR based charting: whole tenant
                        useAll = True
                    ElseIf (DataId.StartsWith("PRC")) Then
                        'case two: PÖR based charting: single process
                        If (currentProcess.ProcessId = DataId.Substring(4)) Then _
                            wantsSingleProcess = True Else wantsSingleProcess = False
                    ElseIf (DataId.Substring(4, 3) = "FQD") Then
                        'FQD data ids are left out here
                    Else
                        'case three: hierarchy based charting
                        Dim indexOfPointSignFromCutDataID = DataId.IndexOf(".", 4 + 0)
                        Dim dataIDlength = indexOfPointSignFromCutDataID - 4
                        currentHier = DataId.Substring(4, dataIDlength)

                        currentFaq = DataId.Substring(4 + dataIDlength + 1)
                        isProcessInHierarchy = ChartingAssessmentTool.CheckIfProcessInHierarchy(currentProcess.ProcessId, currentFaq)
                    End If

                    If (QCWhatToShow = 2 And (wantsSingleProcess Or useAll Or isProcessInHierarchy) Or _
                       QCWhatToShow = 0 And isProcessDefined And isProcessSelected And (wantsSingleProcess Or useAll Or isProcessInHierarchy) Or _
                       QCWhatToShow = 1 And isProcessSelected And (wantsSingleProcess Or useAll Or isProcessInHierarchy)) Then

                        ' The row label is the acronym, a space and the language-specific name,
                        ' cut to the orientation's length limit.
                        Dim currentData As New ChartingData()

                        '** take the right process name according to language
                        Dim tmpProcessName As String = ChartingAssessmentTool.GetProcessSpecificText(currentProcess, "ProcessName", currentProcess.ProcessId, currentProcess.ProcessId).ProcSpecText
                        Dim tmpProcessAcr As String = ChartingAssessmentTool.GetProcessSpecificText(currentProcess, "ProcessAcr", currentProcess.ProcessId, currentProcess.ProcessId).ProcSpecText
                        Dim tmpStringBuilderAcrPN As New Text.StringBuilder()
                        tmpStringBuilderAcrPN.Append(tmpProcessAcr)
                        tmpStringBuilderAcrPN.Append(" ")
                        tmpStringBuilderAcrPN.Append(tmpProcessName)
                        tmpProcessName = tmpStringBuilderAcrPN.ToString

                        ' set label
                        Dim sb As New Text.StringBuilder()
                        Dim tmpStringBuilderTruncatedLabel As New Text.StringBuilder()
                        Dim maxLabelLength As Integer = 0
                        If Orientation.Equals("horizontal") Then
                            maxLabelLength = maxHoriLabelLength
                        Else
                            maxLabelLength = maxVertLabelLength
                        End If
                        ' Words are appended, each with a leading space, while the built text plus
                        ' the next word fits in the limit minus 4. The first word that does not
                        ' fit ends the loop with " ...". The check does not count the added
                        ' spaces, so a name over the limit never fits whole, and a cut label
                        ' always starts with a space and ends with " ...". Example at limit 25:
                        ' "XYZ.1 Collect widget requirements data" becomes " XYZ.1 Collect widget
                        ' ...".
                        If tmpProcessName.Length > maxLabelLength Then
                            Dim parts() As String = tmpProcessName.Split(" "c)
                            Dim truncatedLabel As String = ""

                            For j = 0 To parts.Length - 1
                                Dim nextStringPart = CStr(parts.GetValue(j))
                                If ((tmpStringBuilderTruncatedLabel.ToString.Length + nextStringPart.Length) <= (maxLabelLength - 4)) Then
                                    tmpStringBuilderTruncatedLabel.Append(" ")
                                    tmpStringBuilderTruncatedLabel.Append(CStr(parts.GetValue(j)))

                                Else
                                    tmpStringBuilderTruncatedLabel.Append(" ...")
                                    Exit For
                                End If
                            Next
                            truncatedLabel = tmpStringBuilderTruncatedLabel.ToString
                            sb.Append(truncatedLabel)
                        Else
                            sb.Append(tmpProcessName)
                        End If
                        currentData.LabelText = sb.ToString

                        Select Case currentChart.AxisYDataBasis

                            ' Each capability-level set gets 1 on its colored series (position 0)
                            ' when the set's level is at most the reached level, and otherwise 1
                            ' on the transparent series (position 1). This relies on the
                            ' two-series Reached layout. Example: reached 2 with sets "1" to "3"
                            ' gives colored, colored, empty.
                            Case QuestChart.DataYBasis.MaturityLevel
                                ' A missing or non-numeric "CLreached" counts as level 0, so every
                                ' set shows empty.
                                Dim tmpReached = ChartingAssessmentTool.GetProcessUserValue("CLreached", currentProcess.ProcessId)
                                Dim reachedNo As Integer
                                Try
                                    If (IsNumeric(tmpReached)) Then
                                        reachedNo = CInt(tmpReached)
                                    Else
                                        reachedNo = 0
                                    End If
                                Catch ex As Exception
                                    Logger.log(Me).Debug("Reached exception")
                                    reachedNo = 0
                                End Try
                                For seriesNdx = 0 To currentChart.SeriesSets.Count - 1
                                    Dim chartSeriesSet As SeriesSet = currentChart.SeriesSets(CType(seriesNdx, Object))
                                    Dim firstSerie As ChartingSeries = chartSeriesSet.SeriesList(1)
                                    Dim secondSerie As ChartingSeries = chartSeriesSet.SeriesList(0)

                                    If (CInt(chartSeriesSet.Name) <= reachedNo) Then
                                        currentData.SeriesValues.Add(firstSerie.SeriesNumber, 0)
                                        currentData.SeriesValues.Add(secondSerie.SeriesNumber, 1)
                                        Select Case ShowValues
                                            Case ""
                                                currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, "")
                                                currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "")
                                            ' With "percent" a reached level always reads "100%";
                                            ' with "rating" the colored segment is labeled with
                                            ' the set's level, e.g. "CL 2".
                                            Case ShowValuesValues.percent.ToString
                                                currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, "")
                                                currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "100%")
                                            Case ShowValuesValues.rating.ToString
                                                currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, "")
                                                currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "CL " & chartSeriesSet.Name)
                                        End Select
                                    Else
                                        currentData.SeriesValues.Add(firstSerie.SeriesNumber, 1)
                                        currentData.SeriesValues.Add(secondSerie.SeriesNumber, 0)
                                        currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, "")
                                        currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "")
                                    End If
                                Next


                            ' Each attribute's rating percentage user value is placed in the set
                            ' named by that attribute's id; attributes hidden by clMax have no set
                            ' and are passed over.
                            Case QuestChart.DataYBasis.ProcessAttribute
                                ' decide for every process attribute
                                For Each processEntry2 As DictionaryEntry In ChartingAssessmentTool.Assessment.StandardTextsCD.ProcessAttributes

                                    Dim pattrib As ProcessAttrib = processEntry2.Value


                                    Dim value As String = ChartingAssessmentTool.GetUserValue("ratingPercentPractice", currentProcess.ProcessId, pattrib.ProcessAttribId)


                                    For seriesSetNdx = 0 To currentChart.SeriesSets.Count - 1
                                        Dim chartSeriesSet As SeriesSet = currentChart.SeriesSets.GetByIndex(seriesSetNdx)

                                        If (chartSeriesSet.Name.Equals(pattrib.ProcessAttribId)) Then

                                            Select Case currentChart.DataValueBasis
                                                Case QuestChart.DataValue.Percent


                                                    Dim firstSerie As ChartingSeries = chartSeriesSet.SeriesList(1)
                                                    Dim secondSerie As ChartingSeries = chartSeriesSet.SeriesList(0)
                                                    If Not String.IsNullOrEmpty(value) Then
                                                        ' CInt needs a numeric value. For example, 85 gives
                                                        ' 0.85 on SeriesList(1), the colored series, and
                                                        ' 0.15 on the transparent SeriesList(0).
                                                        currentData.SeriesValues.Add(firstSerie.SeriesNumber, CInt(value) / 100)
                                                        currentData.SeriesValues.Add(secondSerie.SeriesNumber, 1 - (CInt(value) / 100))
                                                        Select Case ShowValues
                                                            Case ""
                                                                currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, value & "")
                                                                currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "")
                                                            Case ShowValuesValues.percent.ToString
                                                                ' A zero rating gets an empty label instead of "0%".
                                                                If Not String.IsNullOrEmpty(value) AndAlso CInt(value) > 0 Then
                                                                    currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, value & "%")
                                                                Else
                                                                    currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, "")
                                                                End If
                                                                currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "")
                                                            Case ShowValuesValues.rating.ToString
                                                                currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, firstSerie.LabelText)
                                                                currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "")
                                                        End Select
                                                    Else
                                                        currentData.SeriesValues.Add(firstSerie.SeriesNumber, 0)
                                                        currentData.SeriesValues.Add(secondSerie.SeriesNumber, 1)
                                                        currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, "")
                                                        currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "")
                                                    End If
                                                    Exit For

                                                Case QuestChart.DataValue.Stepscale

                                                    ' Stepscale picks the step with the smallest upper
                                                    ' threshold not below the rating; series come in
                                                    ' falling threshold order, so each later qualifying
                                                    ' series replaces the earlier one. Example: 60
                                                    ' against 100, 85, 50, 15 picks "85". "-1" is both
                                                    ' the no-match marker and the transparent series
                                                    ' name, so an empty rating or one above every
                                                    ' threshold lands on the transparent series.
                                                    Dim tmpMatchingUpperThreshhold = "-1"

                                                    If String.IsNullOrEmpty(value) Then
                                                        tmpMatchingUpperThreshhold = "-1"
                                                    Else

                                                        For sSeries = 0 To chartSeriesSet.SeriesList.Count - 1

                                                            Dim currentSeries As ChartingSeries = chartSeriesSet.SeriesList(sSeries)

                                                            ' if that User Value is smaller (or equal) than the current upper treshhold
                                                            ' it may belong to the current rating step
                                                            If (CDbl(value) <= CDbl(currentSeries.SeriesName)) Then
                                                                If tmpMatchingUpperThreshhold.Equals("-1") Then
                                                                    tmpMatchingUpperThreshhold = currentSeries.SeriesName
                                                                ElseIf (CDbl(tmpMatchingUpperThreshhold) > CDbl(value)) Then
                                                                    tmpMatchingUpperThreshhold = currentSeries.SeriesName
                                                                End If
                                                            End If
                                                        Next
                                                    End If

                                                    For sSeries = 0 To chartSeriesSet.SeriesList.Count - 1

                                                        Dim currentSeries As ChartingSeries = chartSeriesSet.SeriesList(sSeries)

                                                        ' Exactly one series per set gets 1 and the rest get
                                                        ' 0 with empty labels, so each stacked set spans one
                                                        ' unit.
                                                        If currentSeries.SeriesName.Equals(tmpMatchingUpperThreshhold) Then
                                                            currentData.SeriesValues.Add(currentSeries.SeriesNumber, 1)
                                                            Select Case ShowValues
                                                                Case ""
                                                                    currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, "")
                                                                Case ShowValuesValues.percent.ToString
                                                                    If Not String.IsNullOrEmpty(value) Then
                                                                        currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, value & "%")
                                                                    Else
                                                                        currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, "")
                                                                    End If
                                                                Case ShowValuesValues.rating.ToString
                                                                    currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, currentSeries.LabelText)
                                                            End Select
                                                        Else
                                                            currentData.SeriesValues.Add(currentSeries.SeriesNumber, 0)
                                                            currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, "")
                                                        End If
                                                    Next
                                                    Exit For

                                            End Select

                                        End If
                                    Next
                                Next

                        End Select

                        ' The row key starts from the process's original order number, keeping
                        ' only the part before any "|".
                        Dim nextDataName As String = currentProcess.OriginalOrderNr
                        nextDataName = nextDataName.Split("|"c)(0)

                        '*' SET Order if needed
                        If (CustomSequence) Then
                            ' With a custom sequence the stored "assessedOrder" value replaces the
                            ' original number as the row key.
                            Dim customOrder = ChartingAssessmentTool.GetProcessUserValue("assessedOrder", currentProcess.ProcessId)


                            nextDataName = customOrder
                        End If
                        Dim sbno As New Text.StringBuilder()
                        ' Padded to three digits because the keys are text: "7" becomes "007" and
                        ' "42" becomes "042", so rows sort as 007, 042, 120 instead of 120, 42, 7;
                        ' numbers of 100 or more stay unpadded.
                        If CInt(nextDataName) < 10 Then
                            sbno.Append("00")
                            sbno.Append(nextDataName)
                        ElseIf CInt(nextDataName) < 100 Then
                            sbno.Append("0")
                            sbno.Append(nextDataName)
                        Else
                            sbno.Append(nextDataName)
                        End If

                        nextDataName = sbno.ToString
                        currentChart.ChartingData.Add(nextDataName, currentData)
                    End If

                End While

            ' One row per element returned by getChartHierarchyList, keyed by its position in that
            ' list; the row aggregates the element's processes that pass the WhatToShow test.
            Case QuestChart.DataXBasis.Hierarch

                Dim elements As ArrayList = getChartHierarchyList(DataId)
                Dim currentElement As ChartHierarchyItem

                For i = 0 To elements.Count - 1

                    currentElement = elements(i)
                    Dim currentData As New ChartingData()

                    Dim ProcessName = ""
                    ' The acronym is prefixed only when ShowAcronymForFQDCharts is exactly the
                    ' text "True" and the acronym is not empty.
                    If (ChartingAssessmentTool.UserSettings.ShowAcronymForFQDCharts = "True") Then

                        ProcessName = currentElement.HierarchyAcr

                        If Not String.IsNullOrEmpty(ProcessName) Then ProcessName = ProcessName & " "
                    End If


                    ProcessName = ProcessName & currentElement.HierarchyName


                    Dim sb As New Text.StringBuilder

                    Dim tmpStringBuilderPN As New Text.StringBuilder()
                    Dim maxLabelLength As Integer = 0
                    If Orientation.Equals("horizontal") Then
                        maxLabelLength = maxHoriLabelLength
                    Else
                        maxLabelLength = maxVertLabelLength
                    End If
                    'sb is to build the label for text representation
                    If ProcessName.Length > maxLabelLength Then

                        Dim parts() As String = ProcessName.Split(" "c)
                        Dim truncatedLabel As String = ""
                        For j = 0 To parts.Length - 1
                            Dim nextStringPart = CStr(parts.GetValue(j))
                            If ((tmpStringBuilderPN.ToString.Length + nextStringPart.Length) <= (maxLabelLength - 4)) Then
                                tmpStringBuilderPN.Append(" ")
                                tmpStringBuilderPN.Append(CStr(parts.GetValue(j)))

                            Else
                                tmpStringBuilderPN.Append(" ...")
                                Exit For
                            End If
                        Next
                        truncatedLabel = tmpStringBuilderPN.ToString
                        sb.Append(truncatedLabel)
                    Else
                        sb.Append(ProcessName)
                    End If
                    currentData.LabelText = sb.ToString

                    '** WhatToShow (0 = rated, 1 = selected, 2 = all)
                    '****************************************************************************'
                    '' each index points to a capability level; it counts the processes
                    '' that have reached this level
                    '****************************************************************************'
                    Dim reachedCounter As List(Of Integer) = New List(Of Integer)
                    Dim processCount As Integer = 0

                    ' reachedCounter has one slot more than there are sets. Slot 0 counts every
                    ' counted process, slot n counts those reaching level n, and set index k reads
                    ' slot k + 1. A process at level 2 raises slots 0, 1 and 2.
                    reachedCounter.Add(0)
                    For SliderNdx = 0 To currentChart.SeriesSets.Count - 1
                        reachedCounter.Add(0)
                    Next

                    '****************************************************************************'
                    '' for the backgrounds we need a counter per rating step for each series set
                    '' of the currentChart
                    '****************************************************************************'

                    Dim allValuesBackground As New ArrayList()
                    Dim allValues As New ArrayList()
                    ' Each set gets its own list of StepAmount + 1 zero counters, one per series
                    ' position in a Stepscale set including "-1"; Clone gives each set a separate
                    ' ArrayList, and an increment replaces the boxed counter rather than changing
                    ' a shared one.
                    Dim clStepCount = ChartingAssessmentTool.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute.StepAmount
                    For SliderNdx = 0 To clStepCount
                        allValues.Add(0)
                    Next
                    For SliderNdx = 0 To currentChart.SeriesSets.Count - 1
                        allValuesBackground.Add(allValues.Clone)
                    Next

                    For ProcessNdx = 0 To currentElement.ContainedHierarchyProcesses.Count - 1
                        Dim currentProcess As ChartHierarchyProcess = currentElement.ContainedHierarchyProcesses(ProcessNdx)

                        ' Unlike getChartHierarchyList, which filters whole elements, this test is
                        ' applied to each process: 2 takes all, 0 needs rated and selected, 1
                        ' needs selected.
                        If (QCWhatToShow = 2 Or (QCWhatToShow = 0 And currentProcess.IsRated = True And currentProcess.IsSelected = True)) Or _
                            (QCWhatToShow = 1 And currentProcess.IsSelected = True) Then

                            Select Case currentChart.AxisYDataBasis

                                Case QuestChart.DataYBasis.MaturityLevel

                                    Dim tmpValue As String = ChartingAssessmentTool.GetProcessUserValue("CLreached", currentProcess.ProcessId)

                                    ' An empty or unconvertible "CLreached" is logged and counted
                                    ' as level 0, which still counts the process in slot 0 and in
                                    ' processCount.
                                    Dim tmpCLCounter As Integer
                                    Try
                                        tmpCLCounter = CInt(tmpValue)
                                    Catch ex As Exception
                                        Logger.log(Me).Debug("Reached CL Exception")
                                        tmpCLCounter = 0
                                    End Try
                                    For slIt = 0 To tmpCLCounter
                                        reachedCounter(slIt) = reachedCounter(slIt) + 1
                                    Next
                                    processCount = processCount + 1

                                Case QuestChart.DataYBasis.ProcessAttribute
                                    For Each processEntry As DictionaryEntry In ChartingAssessmentTool.Assessment.StandardTextsCD.ProcessAttributes
                                        Dim pattrib As ProcessAttrib = processEntry.Value
                                        Dim value As String = ChartingAssessmentTool.GetUserValue("ratingPercentPractice", currentProcess.ProcessId, pattrib.ProcessAttribId)

                                        For seriesSetNdx = 0 To currentChart.SeriesSets.Count - 1
                                            Dim chartSeriesSet As SeriesSet = currentChart.SeriesSets.GetByIndex(seriesSetNdx)

                                            If (chartSeriesSet.Name.Equals(pattrib.ProcessAttribId)) Then

                                                Select Case currentChart.DataValueBasis
                                                    Case QuestChart.DataValue.Percent

                                                    Case QuestChart.DataValue.Stepscale


                                                        Dim tmpMatchingUpperThreshhold = "-1"
                                                        If String.IsNullOrEmpty(value) Then
                                                            tmpMatchingUpperThreshhold = "-1"
                                                        Else

                                                            For sSeries = 0 To chartSeriesSet.SeriesList.Count - 1

                                                                Dim currentSeries As ChartingSeries = chartSeriesSet.SeriesList(sSeries)

                                                                ' if that User Value is smaller (or equal) than the current upper treshhold
                                                                ' it may belong to the current rating step
                                                                If (CDbl(value) <= CDbl(currentSeries.SeriesName)) Then
                                                                    If tmpMatchingUpperThreshhold.Equals("-1") Then
                                                                        tmpMatchingUpperThreshhold = currentSeries.SeriesName
                                                                    ElseIf (CDbl(tmpMatchingUpperThreshhold) > CDbl(value)) Then
                                                                        tmpMatchingUpperThreshhold = currentSeries.SeriesName
                                                                    End If
                                                                End If
                                                            Next
                                                        End If

                                                        ' count the process for the matching rating step
                                                        For sSeries = 0 To chartSeriesSet.SeriesList.Count - 1
                                                            Dim currentSeries As ChartingSeries = chartSeriesSet.SeriesList(sSeries)

                                                            ' The matching series' position in the set indexes
                                                            ' the counter, so the counters line up with
                                                            ' SeriesList order.
                                                            If currentSeries.SeriesName.Equals(tmpMatchingUpperThreshhold) Then
                                                                Dim stepCounts As ArrayList = CType(allValuesBackground(seriesSetNdx), ArrayList)
                                                                stepCounts(sSeries) = CInt(stepCounts(sSeries)) + 1
                                                                Exit For
                                                            End If
                                                        Next
                                                        Exit For

                                                End Select

                                            End If
                                        Next
                                    Next

                            End Select
                        End If
                    Next

                    'calculation
                    '* for each series one series set
                    Select Case currentChart.AxisYDataBasis
                        '****************************************************************************'
                        '' here we always relate to the current hierarchy element's
                        '' count of processes, which is taken as 100 percent.
                        '****************************************************************************'
                        Case QuestChart.DataYBasis.MaturityLevel
                            ' An element with no counted process divides by 1 instead of 0, so all
                            ' its shares are 0.
                            If (processCount = 0) Then processCount = 1
                            For slIt = 0 To currentChart.SeriesSets.Count - 1
                                Dim chartSeriesSet As SeriesSet = currentChart.SeriesSets(CType(slIt, Object))
                                Dim firstSerie As ChartingSeries = chartSeriesSet.SeriesList(1)
                                Dim secondSerie As ChartingSeries = chartSeriesSet.SeriesList(0)
                                ' The share of counted processes reaching the set's level; the
                                ' colored series at position 0 gets this share and the transparent
                                ' one the rest. Example: 3 of 4 processes at level 2 or higher
                                ' give 0.75 and 0.25 for set index 1, labeled "75%" or "CL 2".
                                Dim currentPercentValue As Double = CDbl(reachedCounter(slIt + 1) / processCount)

                                Dim remainingPercentValue As Double = (1 - currentPercentValue)
                                currentData.SeriesValues.Add(firstSerie.SeriesNumber, remainingPercentValue)
                                currentData.SeriesValues.Add(secondSerie.SeriesNumber, currentPercentValue)

                                ' Rounded to two decimals before scaling, so 2 of 3 shows "67%"; a
                                ' share that rounds to 0 gets no label.
                                Dim currentPercentValueinteger = CInt(System.Math.Round(currentPercentValue, 2) * 100)
                                Select Case ShowValues
                                    Case ""
                                        currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "")
                                        currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, "")
                                    Case ShowValuesValues.percent.ToString

                                        If (currentPercentValueinteger > 0) Then
                                            currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, currentPercentValueinteger & "%")
                                        Else
                                            currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "")
                                        End If
                                        currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, "")
                                    Case ShowValuesValues.rating.ToString
                                        If (currentPercentValueinteger > 0) Then
                                            ' The rating label uses the set position plus one, the
                                            ' same slot the share was read from, not the set name.
                                            currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "CL " & CStr(slIt + 1))
                                        Else
                                            currentData.SerieLabelTexts.Add(secondSerie.SeriesNumber, "")
                                        End If
                                        currentData.SerieLabelTexts.Add(firstSerie.SeriesNumber, "")
                                End Select
                            Next

                        Case QuestChart.DataYBasis.ProcessAttribute
                            For slIt = 0 To currentChart.SeriesSets.Count - 1
                                Dim chartSeriesSet As SeriesSet = currentChart.SeriesSets.GetByIndex(slIt)


                                Select Case currentChart.DataValueBasis
                                    'purpose: we add the individual percentages
                                    Case QuestChart.DataValue.Percent
                                        'do nothing
                                    Case QuestChart.DataValue.Stepscale
                                        ' Step counters for this set. Their sum is the number of
                                        ' processes that fell into any series of the set, and each
                                        ' series gets its count divided by that sum. Example: 3 on
                                        ' "85" and 1 on "-1" give 0.75 and 0.25.
                                        Dim steps As ArrayList = allValuesBackground(slIt)
                                        Dim calculatedMaximum As Integer = 0
                                        For stepsCount = 0 To steps.Count - 1
                                            calculatedMaximum = calculatedMaximum + CInt(steps(stepsCount))
                                        Next
                                        ' now calc the percentages
                                        For sSeries = 0 To chartSeriesSet.SeriesList.Count - 1

                                            Dim currentSeries As ChartingSeries = chartSeriesSet.SeriesList(sSeries)


                                            Select Case calculatedMaximum
                                                Case 0
                                                    '** if nothing was assigned, the transparent serie gets 100 percent
                                                    If currentSeries.SeriesName.Equals("-1") Then
                                                        currentData.SeriesValues.Add(currentSeries.SeriesNumber, 1)
                                                        currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, "")
                                                    Else
                                                        currentData.SeriesValues.Add(currentSeries.SeriesNumber, 0)
                                                        currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, "")
                                                    End If

                                                Case Else

                                                    ' the transparent serie gets its share but never a label
                                                    If currentSeries.SeriesName.Equals("-1") Then
                                                        Dim currentPercent As Double = CInt(steps(sSeries)) / calculatedMaximum
                                                        currentData.SeriesValues.Add(currentSeries.SeriesNumber, currentPercent)

                                                        currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, "")
                                                    Else
                                                        Dim currentPercent As Double = CInt(steps(sSeries)) / calculatedMaximum
                                                        currentData.SeriesValues.Add(currentSeries.SeriesNumber, currentPercent)

                                                        ' With ShowValues empty no label text is stored for
                                                        ' these series; DisplayChart reads label texts only
                                                        ' when ShowValues is set.
                                                        Select Case ShowValues
                                                            ' if we show a percent value, we show the percent only IF IT IS GREATER THAN ZERO.
                                                            Case ""
                                                            Case ShowValuesValues.percent.ToString
                                                                ' The percent text is the share rounded to two
                                                                ' decimals times 100, e.g. 0.75 gives "75%".
                                                                If currentPercent > 0 Then currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, CStr(System.Math.Round(currentPercent, 2) * 100) & "%") Else currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, "")
                                                            Case ShowValuesValues.rating.ToString
                                                                If currentPercent > 0 Then currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, currentSeries.LabelText) Else currentData.SerieLabelTexts.Add(currentSeries.SeriesNumber, "")
                                                        End Select
                                                    End If

                                            End Select
                                        Next
                                End Select

                            Next

                    End Select

                    Dim nextDataName As New Text.StringBuilder()

                    ' The element position is padded to three digits to keep rows in list order: 0
                    ' becomes "000", 12 becomes "012".
                    If i < 10 Then
                        nextDataName.Append("00")
                        nextDataName.Append(CStr(i))
                    ElseIf i < 100 Then
                        nextDataName.Append("0")
                        nextDataName.Append(CStr(i))
                    Else
                        nextDataName.Append(CStr(i))
                    End If

                    currentChart.ChartingData.Add(nextDataName.ToString, currentData)
                Next

            ' Maturity-level x basis, one row per process from getMLProcessList. The scope flags
            ' become True only for a data id ending in ".ALL", so any other id produces no rows;
            ' with ".ALL", WhatToShow 0, 1 and 2 all pass.
            Case QuestChart.DataXBasis.MaturityLevel
                Dim useMaturityLevelGrids As Boolean = False
                Dim isTenant As Boolean = False
                Dim isProcBased As Boolean = False
                Dim isProcessRated As Boolean = False
                Dim isSubTenantBased As Boolean = False
                Dim appXValueIdxS As SortedList(Of Integer, String) = getMLProcessList()

                For Each processEntry As KeyValuePair(Of Integer, String) In appXValueIdxS
                    Dim currentProcess As Process = ChartingAssessmentTool.Assessment.StandardTextsPD.Processes(processEntry.Value)

                    'checking for charting type
                    If (DataId.EndsWith(".ALL")) Then
                        isTenant = True
                        isProcessRated = True
                        isSubTenantBased = True
                    End If

                    If (QCWhatToShow = 2 And (isProcBased Or isTenant Or isProcessInHierarchy)) Or _
                        (QCWhatToShow = 0 And isProcessRated And isSubTenantBased And (isProcBased Or isTenant Or isProcessInHierarchy)) Or _
                        (QCWhatToShow = 1 And isSubTenantBased And (isProcBased Or isTenant Or isProcessInHierarchy)) Then
                        Dim currentData As New ChartingData()
                        Dim currentDataBackground As New ChartingData()

                        '** take the right process name according to language
                        Dim tmpProcessName As String = ChartingAssessmentTool.GetProcessSpecificText(currentProcess, "ProcessName", currentProcess.ProcessId, currentProcess.ProcessId).ProcSpecText
                        Dim tmpProcessAcr As String = ChartingAssessmentTool.GetProcessSpecificText(currentProcess, "ProcessAcr", currentProcess.ProcessId, currentProcess.ProcessId).ProcSpecText
                        Dim tmpStringBuilderAcrPN As New Text.StringBuilder()
                        tmpStringBuilderAcrPN.Append(tmpProcessAcr)
                        tmpStringBuilderAcrPN.Append(" ")
                        tmpStringBuilderAcrPN.Append(tmpProcessName)
                        tmpProcessName = tmpStringBuilderAcrPN.ToString

                        ' set label
                        Dim sb As New Text.StringBuilder()
                        Dim tmpStringBuilderTruncatedLabel As New Text.StringBuilder
                        Dim maxLabelLength As Integer = 0
                        If Orientation.Equals("horizontal") Then
                            maxLabelLength = maxHoriLabelLength
                        Else
                            maxLabelLength = maxVertLabelLength
                        End If
                        If tmpProcessName.Length > maxLabelLength Then
                            Dim parts() As String = tmpProcessName.Split(" "c)
                            Dim truncatedLabel As String = ""

                            For j = 0 To parts.Length - 1
                                Dim nextStringPart = CStr(parts.GetValue(j))
                                If ((tmpStringBuilderTruncatedLabel.ToString.Length + nextStringPart.Length) <= (maxLabelLength - 4)) Then
                                    tmpStringBuilderTruncatedLabel.Append(" ")
                                    tmpStringBuilderTruncatedLabel.Append(CStr(parts.GetValue(j)))

                                Else
                                    tmpStringBuilderTruncatedLabel.Append(" ...")
                                    Exit For
                                End If
                            Next
                            truncatedLabel = tmpStringBuilderTruncatedLabel.ToString
                            sb.Append(truncatedLabel)
                        Else
                            sb.Append(tmpProcessName)
                        End If
                        currentData.LabelText = sb.ToString


                        Select Case currentChart.AxisYDataBasis
                            ' Only the capability-level y basis fills values here; the row gets a
                            ' value for every series of every set, plus a background row of the
                            ' same shape.
                            Case QuestChart.DataYBasis.MaturityLevel

                                Dim reachedCL As Integer
                                Dim tmpCL = ChartingAssessmentTool.GetProcessUserValue("CLreached", currentProcess.ProcessId)
                                Try
                                    If (IsNumeric(tmpCL)) Then
                                        reachedCL = CInt(tmpCL)
                                    Else
                                        reachedCL = 0
                                    End If
                                Catch ex As Exception
                                    Logger.log(Me).Debug("Reached exception")
                                    reachedCL = 0
                                End Try

                                ' get CL -> ML values (remark: a single process can reach multiple ml's but only ONE cl).
                                Dim ml_cl As SortedList(Of Integer, String) = getCLValuesListForML(currentProcess.ProcessId, reachedCL)

                                ' for all series (in our case each serie is a maturity level), check the ml (compare with ml)
                                For seriesSetNdx = 0 To currentChart.SeriesSets.Count - 1
                                    Dim chartSeriesSet As SeriesSet = currentChart.SeriesSets(CType(seriesSetNdx, Object))
                                    For serieNdx = 0 To chartSeriesSet.SeriesList.Count - 1
                                        Dim currentSerie As ChartingSeries = chartSeriesSet.SeriesList(serieNdx)

                                        ' Set names are level numbers looked up in the five-entry
                                        ' map, so they must lie in 1 to 5. The series whose name
                                        ' equals the mapped staging id, or "Transparent", gets 1.
                                        ' Example: reached level 2 with definition "A" gives
                                        ' series "A" = 1 for sets "1" and "2" and the transparent
                                        ' series = 1 for higher sets.
                                        If ml_cl(CInt(chartSeriesSet.Name)).Equals(currentSerie.SeriesName) Then
                                            currentData.SeriesValues.Add(currentSerie.SeriesNumber, 1)
                                            ' The transparent series never gets a label text.
                                            If (currentSerie.SeriesName.Equals("Transparent") = False) Then
                                                Select Case ShowValues
                                                    Case ""
                                                        currentData.SerieLabelTexts.Add(currentSerie.SeriesNumber, "")
                                                    Case ShowValuesValues.percent.ToString
                                                        currentData.SerieLabelTexts.Add(currentSerie.SeriesNumber, "100%")
                                                    Case ShowValuesValues.rating.ToString
                                                        currentData.SerieLabelTexts.Add(currentSerie.SeriesNumber, "CL " & chartSeriesSet.Name)
                                                End Select

                                            Else
                                                currentData.SerieLabelTexts.Add(currentSerie.SeriesNumber, "")
                                            End If
                                        Else
                                            currentData.SeriesValues.Add(currentSerie.SeriesNumber, 0)
                                            currentData.SerieLabelTexts.Add(currentSerie.SeriesNumber, "")
                                        End If
                                    Next
                                Next

                                '***at this point we compute the background series set for the current maturity level.
                                ' get the ml values for every available ml: The series itself are the DataColumns
                                Dim ml_values As SortedList(Of Integer, String) = getMLValuesList(currentProcess.ProcessId)

                                ' for all series (in our case each serie is a maturity level), check the ml (compare with ml)
                                For seriesSetNdx = 0 To currentChart.SeriesSetsBackground.Count - 1
                                    ' Background sets are fetched by integer key, matching the
                                    ' index keys initializeQuestCharts gives them.
                                    Dim chartSeriesSet As SeriesSet = currentChart.SeriesSetsBackground(CInt(seriesSetNdx))
                                    For serieNdx = 0 To chartSeriesSet.SeriesList.Count - 1
                                        Dim currentSerie As ChartingSeries = chartSeriesSet.SeriesList(serieNdx)

                                        ' The background follows the staging levels for the
                                        ' process, not its reached level, so each level band shows
                                        ' the definition whose staged capability level covers it.
                                        If ml_values(CInt(chartSeriesSet.Name)).Equals(currentSerie.SeriesName) Then
                                            currentDataBackground.SeriesValues.Add(currentSerie.SeriesNumber, 1)
                                        Else
                                            currentDataBackground.SeriesValues.Add(currentSerie.SeriesNumber, 0)
                                        End If
                                    Next
                                Next

                                useMaturityLevelGrids = False

                        End Select

                        ' The row key is the running number from getMLProcessList, padded like the
                        ' tenant keys; the background row is stored under the same number as an
                        ' integer key, so background rows sort in the same order as the data rows.
                        Dim nextDataName As String = processEntry.Key.ToString
                        nextDataName = nextDataName.Split("|"c)(0)
                        Dim sbno As New Text.StringBuilder()
                        '*** pad so that the names are sorted numerically ***'
                        If CInt(nextDataName) < 10 Then
                            sbno.Append("00")
                            sbno.Append(nextDataName)
                        ElseIf CInt(nextDataName) < 100 Then
                            sbno.Append("0")
                            sbno.Append(nextDataName)
                        Else
                            sbno.Append(nextDataName)
                        End If

                        nextDataName = sbno.ToString

                        currentChart.ChartingData.Add(nextDataName, currentData)
                        ' A row with no background values (no background sets) is left out, so
                        ' ChartDataBackground stays empty and group 1 draws no points.
                        If (currentDataBackground.SeriesValues.Count > 0) Then
                            currentChart.ChartDataBackground.Add(CInt(nextDataName), currentDataBackground)
                        End If
                    End If
                Next


        End Select

    End Sub

#End Region

#Region "methods"
    ''' <summary>
    ''' Loads the annotation, alias and in-report flag of the chart selected in the analyze grid
    ''' into the side panel, or disables those controls when no chart is selected.
    ''' </summary>
    Public Sub RestoreChartUservalues()
        Dim aliasName As String
        Dim inReport As String
        Dim chartText As String
        ' The chart id and name come from the analyze grid's current selection, not from a layout
        ' passed to DisplayChart.
        Dim tmpChartId As String = MainWindowModule.AnalyzeGui.getChartId(MainWindow.AnalyzeContent.FlexGridCharts)
        chartText = MainWindowModule.AnalyzeGui.getChartName(MainWindow.AnalyzeContent.FlexGridCharts)

        If (tmpChartId = "") Then
            MainWindow.AnalyzeContent.RTFChartAnnotation.Enabled = False
            MainWindow.AnalyzeContent.txtAliasname.Enabled = False
            MainWindow.AnalyzeContent.chkChartinReport.Enabled = False
        Else

            MainWindow.AnalyzeContent.RTFChartAnnotation.Enabled = True
            MainWindow.AnalyzeContent.txtAliasname.Enabled = True
            MainWindow.AnalyzeContent.chkChartinReport.Enabled = True
            MainWindow.AnalyzeContent.RTFChartAnnotation.Rtf = ChartingAssessmentTool.GetChartUservalue("Annotation", tmpChartId)
            ' Both text boxes use the user-text font family at the configured fill-in font size.
            MainWindow.AnalyzeContent.RTFChartAnnotation.Font = New Font(ColorManager.Instance.FontUserText.FontName, CInt(ChartingAssessmentTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize))

            aliasName = ""
            aliasName = ChartingAssessmentTool.GetChartUservalue("Aliasname", tmpChartId)

            '*** If there is no alias name then use the original chart name '
            If (String.IsNullOrEmpty(aliasName)) Then aliasName = chartText
            MainWindow.AnalyzeContent.txtAliasname.Text = aliasName
            MainWindow.AnalyzeContent.txtAliasname.Font = New Font(ColorManager.Instance.FontUserText.FontName, CInt(ChartingAssessmentTool.ToolSettings.DesignSettings.FillInPaneUserFieldFontSize))

            inReport = ChartingAssessmentTool.GetChartUservalue("InReport", tmpChartId)

            ' Only the stored text "0" unchecks the box; an empty or missing value counts as in
            ' report.
            If inReport = "0" Then
                MainWindow.AnalyzeContent.chkChartinReport.Checked = False
            Else
                MainWindow.AnalyzeContent.chkChartinReport.Checked = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Renders layout LayoutId with data scope DataId into Charttodisplay, in a fixed order. First
    ''' labels are hidden and display settings applied, then series sets are built and the chart
    ''' type set. Rows are added next, and finally series, points, axis labels, the background group
    ''' and value labels are written. forReport skips the analyze-window updates: the choose-chart
    ''' prompt, the legend and the refresh.
    ''' </summary>
    Public Sub DisplayChart(ByVal LayoutId As String, ByVal DataId As String, ByVal Charttodisplay As C1Chart, ByVal forReport As Boolean)
        Dim labels As C1.Win.C1Chart.ChartDataSeriesCollection
        Dim tmpChart As C1Chart
        Dim tmpChartName As String
        Dim currentChart As QuestChart
        Dim i As Integer
        Dim j As Integer
        Dim currentRow As Integer
        Dim isXAxisinvertetn As Boolean

        'store the identifying vars
        QCCurrentDataId = DataId
        QCCurrentLayoutId = LayoutId

        ' Any orientation other than "vertical" reverses the row order along the x axis, matching
        ' the inverted chart area that initializeDisplaySettings sets.
        isXAxisinvertetn = Not Orientation.Equals("vertical")

        '***chartstyles
        initializeDataLabels(Charttodisplay)


        ' erscheint auch in report
        RestoreChartUservalues()

        ' erscheint auch in report
        initializeDisplaySettings(Charttodisplay)


        ' The layout definition supplies the axis bases, value basis, chart type, stacking and
        ' colors used by the steps below.
        currentChart = New QuestChart(CType(ChartingAssessmentTool.Assessment.AssessmentCharts.AssessmentChartsList(LayoutId), AssessmentChart))

        If (Not forReport) Then
            MainWindow.AnalyzeContent.LblChooseChart.Visible = False
            MainWindowModule.AnalyzeGui.updateAnalyzeLegend(MainWindow.AnalyzeContent.grp_legend, currentChart.ChartLegendId)
        End If

        initializeQuestCharts(currentChart, DataId)
        tmpChart = Charttodisplay
        If (Not forReport) Then tmpChart.Refresh()

        currentRow = MainWindow.AnalyzeContent.FlexGridCharts.Row
        tmpChartName = CStr(MainWindow.AnalyzeContent.FlexGridCharts(currentRow, 0))
        ' Only the analyze window's own chart puts its title in the separate header label and
        ' hides the built-in header; any other target uses the built-in header. The grid-selected
        ' chart's alias replaces the title when the alias setting is on and the alias is not
        ' empty; for other targets ReportGui must also equal True.
        If (tmpChart.Equals(MainWindow.AnalyzeContent.ChartingComponent)) Then
            '** use this to set the analyze charts header only after selection
            MainWindow.AnalyzeContent.lblChartsHeader.Text = tmpChartName
            tmpChart.Header.Text = tmpChartName

            '** To prevent that the name will be shown in addition to the label
            tmpChart.Header.Visible = False
            If (MainWindowModule.AssessmentTool.UserSettings.ChartsUseAliasAsHeader) Then

                Dim aliasName As String
                Dim tmpChartId As String = MainWindowModule.AnalyzeGui.getChartId(MainWindow.AnalyzeContent.FlexGridCharts)
                aliasName = ChartingAssessmentTool.GetChartUservalue("Aliasname", tmpChartId)
                If (Not aliasName = "" And (Not aliasName Is Nothing)) Then MainWindow.AnalyzeContent.lblChartsHeader.Text = aliasName

            End If
        Else
            tmpChart.Header.Text = tmpChartName
            tmpChart.Header.Visible = True
            If (CBool(MainWindowModule.AssessmentTool.UserSettings.ChartsUseAliasAsHeader) And MainWindowModule.ReportGui.Equals(True)) Then

                Dim aliasName As String
                Dim tmpChartId As String = MainWindowModule.AnalyzeGui.getChartId(MainWindow.AnalyzeContent.FlexGridCharts)
                aliasName = ChartingAssessmentTool.GetChartUservalue("Aliasname", tmpChartId)
                If (Not aliasName = "" And (Not aliasName Is Nothing)) Then tmpChart.Header.Text = aliasName

            End If

        End If

        ' setting the chart description for the y axis title
        tmpChart.ChartArea.AxisY.Visible = currentChart.AxisYVisible
        ' A leading line break on the y title and two trailing ones on the x title move the titles
        ' away from the axis labels.
        tmpChart.ChartArea.AxisY.Text = Environment.NewLine & ChartingAssessmentTool.GetChartText(LayoutId, "AxisYText")

        ' setting the chart description for the x axis title
        tmpChart.ChartArea.AxisX.Visible = currentChart.AxisXVisible
        tmpChart.ChartArea.AxisX.Text = ChartingAssessmentTool.GetChartText(LayoutId, "AxisXText") & Environment.NewLine & Environment.NewLine

        ' ShowFilledClusterWidth, set by initializeDisplaySettings earlier in this method, becomes
        ' the bar width or the pie inner radius.
        Select Case currentChart.ChartType
            Case QuestChart.ChartTypeBasis.Bar
                tmpChart.ChartGroups.Group0.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar
                tmpChart.ChartGroups.Group0.Bar.ClusterWidth = ShowFilledClusterWidth
            Case QuestChart.ChartTypeBasis.Pie
                tmpChart.ChartGroups.Group0.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Pie
                tmpChart.ChartGroups.Group0.Pie.InnerRadius = ShowFilledClusterWidth
        End Select
        tmpChart.ChartGroups.Group0.Stacked = currentChart.Stacked

        ' add data values
        AddChartingValues(currentChart, DataId)

        ' set the series
        labels = Charttodisplay.ChartGroups(0).ChartData.SeriesList

        ' clear all series
        labels.Clear()
        ' clear all labels
        tmpChart.ChartArea.AxisY.ValueLabels.Clear()

        ' for every seriesSet a separated group
        For i = 0 To currentChart.SeriesSets.Count - 1
            ' C1 series are created set by set in SeriesList order, so the C1 index is set
            ' position times series per set plus series position; rows must list their values in
            ' that same order.
            Dim chartSeriesSet As SeriesSet = currentChart.SeriesSets.GetByIndex(i)

            For j = 0 To chartSeriesSet.SeriesList.Count - 1
                Dim serviceSerie As ChartingSeries = chartSeriesSet.SeriesList(j)
                labels.AddNewSeries()
                labels(j + (i * chartSeriesSet.SeriesList.Count)).Label = serviceSerie.SeriesName
                ' set color
                Dim serieColor As ChartColor = serviceSerie.Color
                Dim tmpRed As Integer = serieColor.Red
                Dim tmpGreen As Integer = serieColor.Green
                Dim tmpBlue As Integer = serieColor.Blue
                Dim tmpAlpha As Integer = serieColor.Alpha

                labels(j + (i * chartSeriesSet.SeriesList.Count)).FillStyle.Color1 = Color.FromArgb(tmpAlpha, tmpRed, tmpGreen, tmpBlue)

            Next

            ' the name of the seriesset is stored within the labelText (axis y labels shown in main window)
            Dim seriesLabel As C1.Win.C1Chart.ValueLabel = tmpChart.ChartArea.AxisY.ValueLabels.AddNewLabel
            ' Each set's label sits at i + 0.5 on the value axis; when stacked with one unit per
            ' set, that is the middle of set i's band, e.g. 1.5 for the second set.
            seriesLabel.Text = chartSeriesSet.LabelText
            '*** And put it on the right place
            seriesLabel.NumericValue = i + 0.5

        Next

        ' fill in the right datarows
        For i = 0 To labels.Count - 1
            Dim serie As ChartDataSeries = tmpChart.ChartGroups(0).ChartData.SeriesList(i)
            ' Every series gets one point per row, with Y the row's i-th value by position. For X,
            ' three rows give -0.5, 0.5, 1.5 in normal order and 1.5, 0.5, -0.5 reversed; the
            ' category labels below use the same positions.
            serie.PointData.Length = currentChart.ChartingData.Count

            For j = 0 To currentChart.ChartingData.Count - 1
                Dim data As ChartingData = currentChart.ChartingData.GetByIndex(j)

                If (isXAxisinvertetn) Then
                    serie.X(j) = currentChart.ChartingData.Count - 1 - j - 0.5
                Else
                    serie.X(j) = j - 0.5
                End If
                serie.Y(j) = data.SeriesValues.GetByIndex(i)
            Next

        Next

        'set the x sorted labels
        tmpChart.ChartArea.AxisX.ValueLabels.Clear()
        For j = 0 To currentChart.ChartingData.Count - 1
            Dim data As ChartingData = currentChart.ChartingData.GetByIndex(j)
            Dim processLabel As C1.Win.C1Chart.ValueLabel = tmpChart.ChartArea.AxisX.ValueLabels.AddNewLabel()
            processLabel.Text = data.LabelText
            If (isXAxisinvertetn) Then
                processLabel.NumericValue = currentChart.ChartingData.Count - 1 - j - 0.5
            Else
                processLabel.NumericValue = j - 0.5
            End If
        Next

        ' The background group is filled after AddChartingValues, so ChartDataBackground is
        ' already populated.
        showEquivalentTest(tmpChart, currentChart, isXAxisinvertetn)

        ' add labels if the user has chosen the percent or the rating
        If Not String.IsNullOrEmpty(ShowValues) Then
            Dim tmpCurrChartLabelNdx As Integer = 0
            ' Hands out the pre-built hidden labels in turn, series by series and rows from last
            ' to first, to every non-empty label text; once the pool from initializeDataLabels
            ' runs out, the remaining texts are not shown. Compass is set again because the pool
            ' may have been built before the current orientation was applied.
            For i = 0 To labels.Count - 1
                Dim serie As ChartDataSeries = tmpChart.ChartGroups(0).ChartData.SeriesList(i)
                serie.PointData.Length = currentChart.ChartingData.Count

                For j = currentChart.ChartingData.Count - 1 To 0 Step -1
                    Dim data As ChartingData = currentChart.ChartingData.GetByIndex(j)
                    If (Not String.IsNullOrEmpty(CStr(data.SerieLabelTexts.GetByIndex(i)))) AndAlso (Not tmpCurrChartLabelNdx + 1 > tmpChart.ChartLabels.LabelsCollection.Count) Then
                        Dim chartLabel As C1.Win.C1Chart.Label = tmpChart.ChartLabels.LabelsCollection(tmpCurrChartLabelNdx)
                        tmpCurrChartLabelNdx = tmpCurrChartLabelNdx + 1

                        chartLabel.Text = CStr(data.SerieLabelTexts.GetByIndex(i))
                        If (tmpChart.ChartArea.Inverted) Then
                            chartLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.East
                        Else
                            chartLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.North

                        End If
                        chartLabel.Visible = True
                        chartLabel.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.DataIndex
                        Dim attachMethData As C1.Win.C1Chart.AttachMethodData = chartLabel.AttachMethodData
                        attachMethData.SeriesIndex = i
                        attachMethData.PointIndex = j
                    End If
                Next
            Next



        End If

    End Sub

    ''' <summary>
    ''' Renders the last chart shown by DisplayChart again into chartComponent as a non-report
    ''' chart; does nothing before the first display or after ResetChartData has cleared the ids.
    ''' </summary>
    Public Sub displayCurrentChart(ByVal chartComponent As C1.Win.C1Chart.C1Chart)
        If ((Not String.IsNullOrEmpty(QCCurrentDataId)) And (Not String.IsNullOrEmpty(QCCurrentLayoutId))) Then
            DisplayChart(QCCurrentLayoutId, QCCurrentDataId, chartComponent, False)
        End If
    End Sub


    ''' <summary>
    ''' Adds the maturity level background series to the second chart group.
    ''' </summary>
    Private Sub showEquivalentTest(ByRef chart As C1.Win.C1Chart.C1Chart, ByRef currentChart As QuestChart, ByVal showAsc As Boolean)
        ' Group 1 bars fill the whole cluster width and follow group 0's stacking, so they form
        ' bands behind the data bars; the x positions repeat group 0's formula, so rows line up
        ' when both groups have the same row count.
        chart.ChartGroups.Group1.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar
        chart.ChartGroups.Group1.Bar.ClusterWidth = 100
        chart.ChartGroups.Group1.Stacked = currentChart.Stacked

        Dim labels As C1.Win.C1Chart.ChartDataSeriesCollection
        labels = chart.ChartGroups(1).ChartData.SeriesList
        'full clear of the serielist
        labels.Clear()

        For i As Integer = 0 To currentChart.SeriesSetsBackground.Count - 1
            Dim serieSet As SeriesSet = currentChart.SeriesSetsBackground(i)
            For j As Integer = 0 To serieSet.SeriesList.Count - 1
                Dim serieSetItem As ChartingSeries = serieSet.SeriesList(j)
                labels.AddNewSeries()
                Dim serieSetColor As ChartColor = serieSetItem.Color

                Dim tmpRed As Integer
                Dim tmpGreen As Integer
                Dim tmpBlue As Integer
                Dim tmpAlpha As Integer

                ' A series without a color keeps all components at 0, which gives a fully
                ' transparent fill.
                If Not IsNothing(serieSetColor) Then
                    tmpRed = serieSetColor.Red
                    tmpGreen = serieSetColor.Green
                    tmpBlue = serieSetColor.Blue
                    tmpAlpha = serieSetColor.Alpha
                End If

                labels(j + (i * serieSet.SeriesList.Count)).FillStyle.Color1 = Color.FromArgb(tmpAlpha, tmpRed, tmpGreen, tmpBlue)
            Next
        Next

        For i As Integer = 0 To labels.Count - 1
            Dim serie As ChartDataSeries = chart.ChartGroups(1).ChartData.SeriesList(i)
            ' Only the maturity-level x basis fills ChartDataBackground; for other bases it is
            ' empty and every background series gets zero points.
            serie.PointData.Length = currentChart.ChartDataBackground.Count

            For j As Integer = 0 To currentChart.ChartDataBackground.Count - 1
                Dim data As ChartingData = currentChart.ChartDataBackground.GetByIndex(j)
                If showAsc Then
                    serie.X(j) = currentChart.ChartDataBackground.Count - 1 - j - 0.5
                Else
                    serie.X(j) = j - 0.5
                End If

                serie.Y(j) = data.SeriesValues.GetByIndex(i)
            Next

        Next

    End Sub


    ''' <summary>
    ''' Empties both chart groups and the axis labels of the analyze chart, clears its titles, shows
    ''' the choose-chart prompt and forgets the current ids, so displayCurrentChart does nothing
    ''' until the next DisplayChart.
    ''' </summary>
    Public Sub ResetChartData()

        Dim defaultChart = MainWindow.AnalyzeContent.ChartingComponent
        Dim labels As C1.Win.C1Chart.ChartDataSeriesCollection
        labels = MainWindow.AnalyzeContent.ChartingComponent.ChartGroups(0).ChartData.SeriesList
        'full clear of the serielist
        labels.Clear()

        labels = MainWindow.AnalyzeContent.ChartingComponent.ChartGroups(1).ChartData.SeriesList
        'full clear of the serielist
        labels.Clear()

        defaultChart.ChartArea.AxisX.ValueLabels.Clear()
        defaultChart.ChartArea.AxisY.ValueLabels.Clear()
        defaultChart.ChartArea.AxisY.Text = ""
        defaultChart.ChartArea.AxisX.Text = ""

        If (defaultChart.Equals(MainWindow.AnalyzeContent.ChartingComponent)) Then
            MainWindow.AnalyzeContent.lblChartsHeader.Text = ""
            defaultChart.Refresh()
        Else
            defaultChart.Header.Text = ""
            defaultChart.Refresh()
        End If
        MainWindow.AnalyzeContent.LblChooseChart.Visible = True

        QCCurrentLayoutId = ""
        QCCurrentDataId = ""
    End Sub

    ''' <summary>
    ''' Returns one ChartHierarchyItem per hierarchy whose level id equals the text after the last
    ''' "." in DataId, in HierarchiesList order, with each process flagged as rated and selected.
    ''' Example: "X.Y.LVL2" selects the hierarchies at level "LVL2". Items are then kept or dropped
    ''' as a whole by WhatToShow.
    ''' </summary>
    Public Function getChartHierarchyList(ByVal DataId As String) As ArrayList
        Dim returnList As New ArrayList
        Dim hierTmp As String
        Dim currentHierarchy As Hierarchy
        Dim hierItem As ChartHierarchyItem
        Dim hierProcess As ChartHierarchyProcess
        Dim isHierInAoP As Boolean
        Dim isHierRated As Boolean

        hierTmp = DataId.Substring(DataId.LastIndexOf(".") + 1, DataId.Length - DataId.LastIndexOf(".") - 1)

        For i As Integer = 0 To ChartingAssessmentTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel.Count - 1

            Dim hierLevel As HierarchyLevel = ChartingAssessmentTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel(i)

            If (hierLevel.HierarchyLevelId.Equals(hierTmp) = True) Then

                For j = 0 To ChartingAssessmentTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy.Count - 1

                    currentHierarchy = ChartingAssessmentTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy(j)

                    If (currentHierarchy.HierarchyLevel.Equals(hierLevel.HierarchyLevelId) = True) Then

                        hierItem = New ChartHierarchyItem()
                        hierItem.HierarchyName = ChartingAssessmentTool.GetHierarchyText(currentHierarchy, "Name")
                        hierItem.HierarchyAcr = ChartingAssessmentTool.GetHierarchyText(currentHierarchy, "Acronym")
                        isHierInAoP = False
                        isHierRated = False
                        ' A hierarchy without contained elements gives an item with no processes,
                        ' which passes only WhatToShow 2.
                        If Not currentHierarchy.ContainedElements Is Nothing Then
                            For k = 0 To currentHierarchy.ContainedElements.HierarchyElements.Count - 1
                                hierProcess = New ChartHierarchyProcess()
                                Dim processElement As HierarchyElement = CType(currentHierarchy.ContainedElements.HierarchyElements(k), HierarchyElement)
                                hierProcess.ProcessId = processElement.ElementId

                                hierProcess.IsRated = ChartingAssessmentTool.CheckIfProcessIsRated(hierProcess.ProcessId)
                                hierProcess.IsSelected = ChartingAssessmentTool.AllProcessesToAssess.ContainsValue(hierProcess.ProcessId)
                                hierItem.ContainedHierarchyProcesses.Add(hierProcess)
                                If (hierProcess.IsSelected = True) Then isHierInAoP = True
                                If (hierProcess.IsRated = True) Then isHierRated = True
                            Next
                        End If


                        ' Case 0 needs some rated process and some selected process, not
                        ' necessarily the same one; 1 needs a selected process; 2 takes every
                        ' item; any other value acts like 0.
                        Select Case WhatToShow '(0 = rated, 1 = selected, 2 = all)
                            Case 0
                                If (isHierRated = True And isHierInAoP = True) Then returnList.Add(hierItem)
                            Case 1
                                If (isHierInAoP = True) Then returnList.Add(hierItem)
                            Case 2
                                returnList.Add(hierItem)
                            Case Else
                                If (isHierRated = True And isHierInAoP = True) Then returnList.Add(hierItem)
                        End Select

                    End If

                Next

            End If

        Next

        Return returnList
    End Function

    ''' <summary>
    ''' Applies orientation, 3D depth, fill width and fonts to the chart component; DisplayChart
    ''' calls it before setting the chart type, so ShowFilledClusterWidth is current by then.
    ''' </summary>
    Private Sub initializeDisplaySettings(ByVal chartComponent As C1Chart)

        ' Vertical keeps the chart area upright and turns the category labels by 90 degrees; any
        ' other orientation inverts the chart area, so bars run horizontally and the value-axis
        ' labels are turned instead.
        If (Orientation.Equals("vertical")) Then
            chartComponent.ChartArea.Inverted = False
            chartComponent.ChartArea.AxisX.AnnotationRotation = 90
            chartComponent.ChartArea.AxisY.AnnotationRotation = 0

        Else
            chartComponent.ChartArea.Inverted = True
            chartComponent.ChartArea.AxisX.AnnotationRotation = 0
            chartComponent.ChartArea.AxisY.AnnotationRotation = 90
        End If

        If Show3D = True Then
            '****** Steuert die 3 d darstellung '
            chartComponent.ChartArea.PlotArea.View3D.Depth = 20
            ' The background group stays flat in 3D mode.
            chartComponent.ChartGroups.Group1.Use3D = False
        Else

            chartComponent.ChartArea.PlotArea.View3D.Depth = 0
        End If

        If (ShowFilled = True) Then
            ShowFilledClusterWidth = 95
        Else
            ShowFilledClusterWidth = 50
        End If

        setChartsFont(chartComponent)


    End Sub

    '***  Initializes the font sizes of the chart, its axes, header and labels'
    Private Sub setChartsFont(ByVal chartComponent As C1Chart)
        Dim HValue As Integer

        '***  For the chart header '
        HValue = CInt(CurrentMainFontSize * 1.5)

        ' The header size is 1.5 times the main size, kept between 16 and 36: 8 gives 16, 14 gives
        ' 21, 30 gives 36.
        Select Case HValue
            Case Is < 16
                HValue = 16
            Case Is > 36
                HValue = 36
        End Select

        chartComponent.Font = New Font(chartComponent.Font.FontFamily, CSng(CurrentMainFontSize))
        chartComponent.ChartArea.AxisX.Font = New Font(chartComponent.ChartArea.AxisX.Font.FontFamily, CSng(CurrentMainFontSize))
        chartComponent.ChartArea.AxisY.Font = New Font(chartComponent.ChartArea.AxisY.Font.FontFamily, CSng(CurrentMainFontSize))
        chartComponent.ChartArea.AxisY2.Font = New Font(chartComponent.ChartArea.AxisY2.Font.FontFamily, CSng(CurrentMainFontSize))

        chartComponent.Header.Style.Font = New Font(chartComponent.Header.Style.Font.FontFamily, CSng(HValue))

        Dim BValue As Integer
        Dim currentStyle = chartComponent.ChartLabels.DefaultLabelStyle
        ' The default label style keeps its size but is rebuilt as Regular, dropping any bold or
        ' italic.
        BValue = CInt(currentStyle.Font.Size)
        currentStyle.Font = New Font(currentStyle.Font.FontFamily, CSng(BValue), FontStyle.Regular)

    End Sub

    ''' <summary>
    ''' The label colors last applied to the pool; when the current colors differ,
    ''' initializeDataLabels clears the pool so it is rebuilt with the new style.
    ''' </summary>
    Private _ChartLabelBackColorRememberer As Color = New Color()
    Private _ChartLabelForeColorRememberer As Color = New Color()
    Private _LABEL_BACK_COLOR As Color = ColorManager.Instance.ChartsLabelBackColor
    Private _LABEL_FORE_COLOR As Color = ColorManager.Instance.ChartsLabelForeColor
    Private _LABEL_FONT As Font = New Font("Tahoma", 7)
    Private _LABEL_BORDER_STYLE As BorderStyleEnum = CType(3, BorderStyleEnum)

    'defines the maximum of chart data labels, the real needed count of chart data labels
    'will be calculated in initializeDataLabels() and the maximum of data label capacity will
    'be set on change there
    Private Sub initializeDataLabels(ByVal chart As C1.Win.C1Chart.C1Chart)

        ' the charts labels may only be resetted if the colors of the labels have changed. on all other paints, this operation consumes only performace without reason

        ' clear chart labels collection if label backcolor changed
        If (_ChartLabelBackColorRememberer <> LABEL_BACK_COLOR) Then
            _ChartLabelBackColorRememberer = LABEL_BACK_COLOR
            chart.ChartLabels.LabelsCollection.Clear()
        End If

        ' clear chart labels collection if label forecolor changed
        If (_ChartLabelForeColorRememberer <> LABEL_FORE_COLOR) Then
            _ChartLabelForeColorRememberer = LABEL_FORE_COLOR
            chart.ChartLabels.LabelsCollection.Clear()
        End If

        ' The pool is built only when empty. The default style gets the label properties, then
        ' desiredCount hidden labels attached by data index to group 0 are added. desiredCount is
        ' 450, raised to processes times sliders when that product is above 450 and below 999.
        ' Example: 40 × 15 gives 600 labels, while 80 × 15 = 1200 keeps 450.
        If chart.ChartLabels.LabelsCollection.Count <= 0 Then

            Dim defaultStyle As C1.Win.C1Chart.Style = chart.ChartLabels.DefaultLabelStyle

            defaultStyle.Font = LABEL_FONT
            defaultStyle.BackColor = LABEL_BACK_COLOR
            defaultStyle.ForeColor = LABEL_FORE_COLOR
            defaultStyle.Opaque = True
            defaultStyle.Border.BorderStyle = LABEL_BORDER_STYLE

            Dim desiredCount As Integer = 450
            If Not IsNothing(ChartingAssessmentTool) Then
                Dim tmp_processesCount As Integer = ChartingAssessmentTool.SortedProcesses.Count
                Dim tmp_slidersCount As Integer = ChartingAssessmentTool.Assessment.GlobalAssessmentSettings.Sliders.Slider.Count
                Dim result As Integer = tmp_processesCount * tmp_slidersCount
                If (desiredCount < result And result < 999) Then
                    desiredCount = result
                End If
            End If

            Logger.log(Me).Debug("Capacity of Charting labels set to: " & desiredCount)
            chart.ChartLabels.LabelsCollection.Capacity = desiredCount

            For j As Integer = 0 To desiredCount - 1
                Dim chartLabel As C1.Win.C1Chart.Label
                chartLabel = chart.ChartLabels.LabelsCollection.AddNewLabel()
                If (chart.ChartArea.Inverted) Then
                    chartLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.East
                Else
                    chartLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.North
                End If
                chartLabel.Offset = 1

                chartLabel.Connected = True
                chartLabel.Visible = False

                ' set the right attachmethod
                chartLabel.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.DataIndex
                Dim labelAttachMethData As C1.Win.C1Chart.AttachMethodData = chartLabel.AttachMethodData
                labelAttachMethData.GroupIndex = 0
            Next
        End If

        ' set all labels invisible
        For i As Integer = 0 To chart.ChartLabels.LabelsCollection.Count - 1

            ' Every render starts with all labels hidden; DisplayChart then shows only the labels
            ' it fills.
            Dim chartLabel As C1.Win.C1Chart.Label = chart.ChartLabels.LabelsCollection(i)
            chartLabel.Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Numbers, from 1 upward, the processes of every hierarchy that has an equivalent staging
    ''' entry. Hierarchies are ordered by HierarchieId text, the key of the sorted list they are
    ''' collected in, and processes inside one by OriginalOrderNr. Example: "H1" with order numbers
    ''' 3 and 1 and "H2" with 2 give 1 for order 1, 2 for order 3 and 3 for the "H2" process. A
    ''' process in two such hierarchies appears twice.
    ''' </summary>
    Private Function getMLProcessList() As SortedList(Of Integer, String)
        'get the list of the processes as the aoP
        Dim returnList As New SortedList(Of Integer, String)
        'get the list of the processes which are on every ml [ml,si[processid, sorter]]
        Dim unsortedPiD As New SortedList(Of String, SortedList(Of Integer, String))
        For i As Integer = 0 To ChartingAssessmentTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel.Count - 1
            Dim hL As HierarchyLevel = ChartingAssessmentTool.Assessment.StandardTextsPD.HierarchyLevelList.HierarchyLevel(i)
            For j As Integer = 0 To ChartingAssessmentTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy.Count - 1
                Dim hierachy As Hierarchy = ChartingAssessmentTool.Assessment.StandardTextsPD.HierarchiesList.Hierarchy(j)
                If (hierachy.HierarchyLevel.Equals(hL.HierarchyLevelId) And Not String.IsNullOrEmpty(hierachy.EquivalentStaging)) Then
                    Dim tmpsortedprocesslist As New SortedList(Of Integer, String)
                    ' OriginalOrderNr must convert with CInt and be unique within a hierarchy,
                    ' since it is the sorted list's key.
                    For Each element As HierarchyElement In hierachy.ContainedElements.HierarchyElements
                        Dim elementProcess As Process = ChartingAssessmentTool.Assessment.StandardTextsPD.Processes(element.ElementId)
                        tmpsortedprocesslist.Add(CInt(elementProcess.OriginalOrderNr), elementProcess.ProcessId)
                    Next
                    unsortedPiD.Add(hierachy.HierarchieId, tmpsortedprocesslist)
                End If
            Next
        Next

        '' get the number of the processes
        Dim counter As Integer = 1
        For Each listToAdd In unsortedPiD.Values
            For Each key In listToAdd.Values
                returnList.Add(counter, key)
                counter = counter + 1
            Next
        Next

        Return returnList
    End Function

    'returns a sortedlist, where key is ml_index, and value the matching cl
    Private Function getMLValuesList(ByVal processId As String) As SortedList(Of Integer, String)

        'return value: sortedList<index=ml, value=LevelId>
        Dim retVal As New SortedList(Of Integer, String)

        'helper variable: sortedList<level=ml, value=rank_position>
        Dim tmpHelpSortedList As New SortedList(Of String, Integer)

        ' Records, for each definition that stages this process, the capability level it stages it
        ' at; the helper list sorts these definitions by id text.
        For Each definition As EquivalentStagingDefinition In ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions
            For Each staging As StagingElement In definition.Stagings.StagingElements
                If (staging.ProcessId.Equals(processId)) Then
                    '** here we have the maximal CL for every Maturity level
                    tmpHelpSortedList.Add(definition.EquivalentStagingId, CInt(staging.CapabilityLevel))
                End If
            Next
        Next

        Dim counter As Integer
        Dim tmpHelpString As String
        ' For each level 1 to 5, takes the first definition in id order whose staged level is at
        ' least that level, else "Transparent". Example: "A" at 3 and "B" at 5 give A, A, A, B, B;
        ' a process staged nowhere gives five "Transparent".
        For counter = 1 To 5

            ' reset value to undefined
            tmpHelpString = "Transparent"

            For Each stagingEntry As KeyValuePair(Of String, Integer) In tmpHelpSortedList
                If (counter <= stagingEntry.Value) Then
                    tmpHelpString = stagingEntry.Key
                    Exit For
                Else
                    tmpHelpString = "Transparent"
                End If
            Next
            retVal.Add(counter, tmpHelpString)
        Next

        Return retVal
    End Function


    ''' <summary>
    ''' Maps levels 1 to 5 for the foreground. The first definition in list order that stages the
    ''' process is used for every level up to reachedCL, and "Transparent" above it. Example:
    ''' reachedCL 2 with definition "D" gives D, D and then three "Transparent". A process that no
    ''' definition stages gets "Transparent" throughout, and set names above 5 have no entry.
    ''' </summary>
    Private Function getCLValuesListForML(ByVal processId As String, ByVal reachedCL As Integer) As SortedList(Of Integer, String)
        Dim retVal As New SortedList(Of Integer, String)
        Dim tmpHelpIsFound As Boolean
        'create different positions
        Dim tmpHelpString As String = "Transparent"
        tmpHelpIsFound = False
        For Each definition As EquivalentStagingDefinition In ChartingAssessmentTool.Assessment.StandardTextsPD.EquivalentStagingList.EquivalentStagingDefinitions
            For Each staging As StagingElement In definition.Stagings.StagingElements
                If (staging.ProcessId.Equals(processId)) Then
                    tmpHelpString = definition.EquivalentStagingId
                    tmpHelpIsFound = True
                    Exit For
                End If
            Next
            If (tmpHelpIsFound = True) Then Exit For
        Next


        For counter As Integer = 1 To 5

            If (counter <= reachedCL) Then
                retVal.Add(counter, tmpHelpString)
            Else
                retVal.Add(counter, "Transparent")
            End If

        Next

        Return retVal
    End Function

#End Region

End Class

End Namespace
