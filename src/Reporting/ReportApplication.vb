' Renders report charts to image files through one chart control that every ReportApplication
' instance shares, and holds per-report display options set once in the constructor.
' initializeChartingComponent must run before generateChart. generateChart borrows the global
' charting engine: it saves the engine's current display settings, swaps in the report settings,
' draws the requested chart onto the shared control, then puts the old settings back. It then
' sizes the control by chart group, returns the final width and height, and writes the image. When
' a metafile is requested on a display scaled above 96 DPI, it goes through a temporary EMF and a
' scaled bitmap. Option Strict Off lets the Object values from GetValue and the string settings
' convert implicitly.
Option Strict Off
Option Explicit On

Imports MainWindowModule.Conversion
Imports MainWindowModule.dataSorting
Imports Torrelio.QuestTool.Logging.Logger
Namespace Reporting
Public Class ReportApplication

    Private RAMaxDisplayLevel As Integer = 0
    Private RADisplayNotes As Boolean = True
    Private RAStatusBarValues As ReportStatusBarValues
    Private RAUserDefinedSequence As Boolean = False
    ''' <summary>
    ''' Shared by all instances and built once by initializeChartingComponent. generateChart reads
    ''' it without a Nothing check, so the initializer must run first. destroyChartingComponent
    ''' releases it for every instance at once.
    ''' </summary>
    Private Shared RAChartingComponent As C1.Win.C1Chart.C1Chart
    ''' <summary>
    ''' The members are 0 and 1 and serve as indexes into the two-element string array that
    ''' generateChart returns.
    ''' </summary>
    Public Enum GenerateChartReturnVals
        bitmapWidth
        bitmapHeight
    End Enum

    Private RAShowLegendForCharts As Boolean = False

    Public ReadOnly Property MaxDisplayLevel() As Integer
        Get
            Return RAMaxDisplayLevel
        End Get
    End Property

    Public ReadOnly Property DisplayNotes() As Boolean
        Get
            Return RADisplayNotes
        End Get
    End Property

    Public ReadOnly Property StatusBarValues() As ReportStatusBarValues
        Get
            Return RAStatusBarValues
        End Get
    End Property

    Private ReadOnly Property ChartingComponent() As C1.Win.C1Chart.C1Chart
        Get
            Return RAChartingComponent
        End Get
    End Property

    Public ReadOnly Property UserDefinedSequence() As Boolean
        Get
            Return RAUserDefinedSequence
        End Get
    End Property

    Public ReadOnly Property ShowLegendForCharts() As Boolean
        Get
            Return RAShowLegendForCharts
        End Get
    End Property

    ''' <summary>
    ''' Each instance gets its own status bar values object, built from the given text and the
    ''' numbers 0 and 100.
    ''' </summary>
    Sub New(ByVal maxDisplayLevel As Integer,
            ByVal displayNotes As Boolean,
            ByVal statusBarText As String,
            ByVal userDefinedSequence As Boolean,
            ByVal showLegendForCharts As Boolean)

        RADisplayNotes = displayNotes
        RAMaxDisplayLevel = maxDisplayLevel
        RAStatusBarValues = New ReportStatusBarValues(0,
                                                      100,
                                                      statusBarText)
        RAUserDefinedSequence = userDefinedSequence
        RAShowLegendForCharts = showLegendForCharts
    End Sub

    ''' <summary>
    ''' Does nothing if the control already exists, so repeat calls keep the first configuration. To
    ''' rebuild it with changed global settings, call destroyChartingComponent first.
    ''' </summary>
    Public Shared Sub initializeChartingComponent()
        If IsNothing(RAChartingComponent) Then
            Dim ax As C1.Win.C1Chart.C1Chart
            ax = New C1.Win.C1Chart.C1Chart
            ax.Name = "ReportsChartComponent"

            ax.BackColor = ReportGlobalChartSettings.BackColor
            ax.ChartArea.Style.BackColor = ReportGlobalChartSettings.BackColor
            ax.ChartArea.PlotArea.BackColor = ReportGlobalChartSettings.BackColor
            ax.Width = ReportGlobalChartSettings.InitialWidth
            ax.Height = ReportGlobalChartSettings.InitialHeight

            ' Entries 0 to 3 are read as depth, elevation, rotation and shading, so the settings
            ' array needs at least four entries or GetValue throws.
            Dim threeDSettings As Integer() = ReportGlobalChartSettings.ThreeDSettings
            ax.ChartArea.PlotArea.View3D.Depth = threeDSettings.GetValue(0)
            ax.ChartArea.PlotArea.View3D.Elevation = threeDSettings.GetValue(1)
            ax.ChartArea.PlotArea.View3D.Rotation = threeDSettings.GetValue(2)
            ax.ChartArea.PlotArea.View3D.Shading = threeDSettings.GetValue(3)

            ax.ChartGroups.Group0.ChartType = ReportGlobalChartSettings.ChartType
            ax.ChartGroups.Group0.ShowOutline = ReportGlobalChartSettings.ShowOutline
            ax.ChartGroups.Group0.Stacked = ReportGlobalChartSettings.Stacked
            ax.ChartGroups.Group0.ChartData.Hole = 0
            ax.ChartGroups.Group1.ShowOutline = False
            ax.ChartGroups.Group1.Use3D = False
            ax.ChartGroups.Group1.Stacked = True
            ax.ChartGroups.Group1.ChartData.Hole = 0


            ax.ChartArea.AxisX.AnnoMethod = ReportGlobalChartSettings.AnnoMethod
            ax.ChartArea.AxisY.AnnoMethod = ReportGlobalChartSettings.AnnoMethod
            ' Entries 0 and 1 convert implicitly to Boolean for Visible and AutoSpace, and entry 2
            ' converts to Integer for Spacing, so the strings must hold values such as True or
            ' False and a whole number.
            Dim gridSettings As String() = ReportGlobalChartSettings.GridSettings
            Dim gridmajor As C1.Win.C1Chart.ChartGridStyle = ax.ChartArea.AxisX.GridMajor
            gridmajor.Visible = gridSettings.GetValue(0)
            gridmajor.AutoSpace = gridSettings.GetValue(1)
            gridmajor.Spacing = CInt(gridSettings.GetValue(2))
            ' The Y axis is given the X axis grid style just configured, so both axes follow the
            ' same grid settings.
            ax.ChartArea.AxisY.GridMajor = ax.ChartArea.AxisX.GridMajor

            ax.ChartArea.AxisX.TickMajor = ReportGlobalChartSettings.TickMajor
            ax.ChartArea.AxisX.TickMinor = ReportGlobalChartSettings.TickMinor
            ax.ChartArea.AxisY.TickMajor = ReportGlobalChartSettings.TickMajor
            ax.ChartArea.AxisY.TickMinor = ReportGlobalChartSettings.TickMinor

            ' Entries 0 and 1 convert to Integer for the Y maximum and minimum, and entry 2
            ' becomes the AutoMax flag.
            Dim ax_yMaxMin As String() = ReportGlobalChartSettings.AxisYMaxMin
            ax.ChartArea.AxisY.Max = CInt(ax_yMaxMin.GetValue(0))
            ax.ChartArea.AxisY.Min = CInt(ax_yMaxMin.GetValue(1))
            ax.ChartArea.AxisY.AutoMax = ax_yMaxMin.GetValue(2)
            ax.ChartArea.AxisY2.Visible = False
            ax.ChartArea.Inverted = True

            ' Stored only after full configuration, so the Nothing check above never sees a
            ' half-built control.
            RAChartingComponent = ax

        End If
    End Sub

    ''' <summary>
    ''' Dispose errors are ignored so that the reference is still cleared, letting the next
    ''' initializeChartingComponent call build a fresh control.
    ''' </summary>
    Public Shared Sub destroyChartingComponent()
        If Not IsNothing(RAChartingComponent) Then
            Try
                RAChartingComponent.Dispose()

            Catch ex As Exception

            End Try
            RAChartingComponent = Nothing
        End If
    End Sub

    Function generateChart(ByVal chartId As String, ByVal groupId As String, ByVal filePath As String, ByVal processChartSmaller As Boolean,
                           ByVal imgFormat As System.Drawing.Imaging.ImageFormat) As String()


        ' These locals hold the engine's current settings so they can be restored once the report
        ' chart is drawn. The engine is global, so without the restore the report settings would
        ' carry over into other charts it draws.
        Dim fldShow3D As Boolean
        Dim fldShowValues As String
        Dim fldWhatToShow As Integer
        Dim fldMainFontSize As Integer
        Dim fldOrientation As String
        Dim fldShowFilled As Boolean
        Dim fldLABEL_FONT As System.Drawing.Font
        Dim fldLABEL_BACK_COLOR As System.Drawing.Color
        Dim fldLABEL_FORE_COLOR As System.Drawing.Color
        Dim fldLABEL_BORDER_STYLE As C1.Win.C1Chart.BorderStyleEnum


        fldShow3D = AssessmentTool.ChartingEngine.Show3D
        fldShowValues = AssessmentTool.ChartingEngine.ShowValues
        fldWhatToShow = AssessmentTool.ChartingEngine.WhatToShow
        fldMainFontSize = AssessmentTool.ChartingEngine.CurrentMainFontSize
        fldOrientation = AssessmentTool.ChartingEngine.Orientation
        fldShowFilled = AssessmentTool.ChartingEngine.ShowFilled
        fldLABEL_FONT = AssessmentTool.ChartingEngine.LABEL_FONT
        fldLABEL_BACK_COLOR = AssessmentTool.ChartingEngine.LABEL_BACK_COLOR
        fldLABEL_FORE_COLOR = AssessmentTool.ChartingEngine.LABEL_FORE_COLOR
        fldLABEL_BORDER_STYLE = AssessmentTool.ChartingEngine.LABEL_BORDER_STYLE

        AssessmentTool.ChartingEngine.Show3D = ReportGlobalChartSettings.Show3D
        AssessmentTool.ChartingEngine.ShowValues = ReportGlobalChartSettings.ShowValues
        ' The user's reporting setting wins over the global chart setting because it is assigned
        ' last.
        AssessmentTool.ChartingEngine.ShowValues = AssessmentTool.UserSettings.ReportingShowValues

        AssessmentTool.ChartingEngine.WhatToShow = ReportGlobalChartSettings.WhatToShow
        AssessmentTool.ChartingEngine.CurrentMainFontSize = ReportGlobalChartSettings.MainFontSize
        AssessmentTool.ChartingEngine.Orientation = ReportGlobalChartSettings.Orientation
        AssessmentTool.ChartingEngine.ShowFilled = ReportGlobalChartSettings.ShowFilled
        AssessmentTool.ChartingEngine.LABEL_FONT = ReportGlobalChartSettings.LABEL_FONT
        AssessmentTool.ChartingEngine.LABEL_BACK_COLOR = ReportGlobalChartSettings.LABEL_BACK_COLOR
        AssessmentTool.ChartingEngine.LABEL_FORE_COLOR = ReportGlobalChartSettings.LABEL_FORE_COLOR
        AssessmentTool.ChartingEngine.LABEL_BORDER_STYLE = ReportGlobalChartSettings.LABEL_BORDER_STYLE

        ' Draws chart chartId of group groupId onto the shared report control while the report
        ' settings are in effect.
        AssessmentTool.ChartingEngine.DisplayChart(groupId, chartId, _
                                                   Me.ChartingComponent, True)

        AssessmentTool.ChartingEngine.Show3D = fldShow3D
        AssessmentTool.ChartingEngine.ShowValues = fldShowValues
        AssessmentTool.ChartingEngine.WhatToShow = fldWhatToShow
        AssessmentTool.ChartingEngine.CurrentMainFontSize = fldMainFontSize
        AssessmentTool.ChartingEngine.Orientation = fldOrientation
        AssessmentTool.ChartingEngine.ShowFilled = fldShowFilled
        AssessmentTool.ChartingEngine.LABEL_FONT = fldLABEL_FONT
        AssessmentTool.ChartingEngine.LABEL_BACK_COLOR = fldLABEL_BACK_COLOR
        AssessmentTool.ChartingEngine.LABEL_FORE_COLOR = fldLABEL_FORE_COLOR
        AssessmentTool.ChartingEngine.LABEL_BORDER_STYLE = fldLABEL_BORDER_STYLE

        ' We don't want to display a chart header
        ChartingComponent.Header.Text = ""

        Dim orignHeight As Integer
        Dim dpi_factor As Single

        ' PRC charts get no X axis title or value labels, and the Y title is a single space. With
        ' processChartSmaller the control becomes 400 by 90. Otherwise only the height changes, to
        ' 140, and the width stays whatever the previous chart left.
        Select Case groupId
            Case "PRC"
                ChartingComponent.ChartArea.AxisX.Text = ""
                ChartingComponent.ChartArea.AxisY.Text = " "
                ChartingComponent.ChartArea.AxisX.ValueLabels.Clear()

                If processChartSmaller Then
                    ChartingComponent.Width = 400
                    ChartingComponent.Height = 90
                Else
                    ChartingComponent.Height = 140
                End If
                ChartingComponent.Update()

            Case Else
                ' The height starts at 100 and grows by 16 per X axis value label, so 5 labels
                ' give 100 + 80 = 180. The width resets to the global initial width.
                orignHeight = 100 ' height for one chart
                orignHeight = orignHeight + 16 * ChartingComponent.ChartArea.AxisX.ValueLabels.Count
                ChartingComponent.Height = orignHeight
                ChartingComponent.Width = ReportGlobalChartSettings.InitialWidth
                ChartingComponent.Update()

        End Select


        ' Sizes are recorded before saving, so they describe the control itself and not the
        ' enlarged bitmap used for scaled metafiles.
        Dim ChartVals(1) As String
        ChartVals(GenerateChartReturnVals.bitmapWidth) = ChartingComponent.Width
        ChartVals(GenerateChartReturnVals.bitmapHeight) = ChartingComponent.Height
        generateChart = ChartVals

        'saving the chart as bitmap or metafile
        If Not (imgFormat Is Drawing.Imaging.ImageFormat.Wmf) And _
             Not (imgFormat Is Drawing.Imaging.ImageFormat.Emf) Then
            'simplest is saving directly in the requested format
            ChartingComponent.SaveImage(filePath, imgFormat)
        Else
            ' Non-metafile formats are saved above as is. For WMF or EMF, the registry scale
            ' factor picks the path, and at exactly 1 the control writes the requested file
            ' itself.
            dpi_factor = ReadUserDPI()

            'saving as an emf, then loading the emf and drawing it scaled
            If dpi_factor = 1 Then
                ChartingComponent.SaveImage(filePath, imgFormat)
            Else
                'saving as emf
                Dim icf As Single = 6
                ' The chart is first saved as an EMF next to the target with an _XL suffix. That
                ' temporary file is deleted once the scaled image is written.
                ChartingComponent.SaveImage(filePath & "_XL", Drawing.Imaging.ImageFormat.Emf)

                'load the emf just created
                Dim mf As New System.Drawing.Imaging.Metafile(filePath & "_XL")
                'what is the scaling factor in XL
                dpi_factor = Convert.ToSingle(mf.Width) / ChartingComponent.Width

                'Create a new Bitmap and Draw the original metafile
                'adjusted for the correct screen resolution
                Dim Bmp As New Bitmap(CInt(ChartingComponent.Width * icf), CInt(ChartingComponent.Height * icf))
                ' The registry factor has been replaced by the ratio of the metafile width to the
                ' control width. The bitmap is 6 times the control size, so a 400 by 90 chart
                ' gives 2400 by 540, and the metafile is drawn stretched by that ratio on top.
                Dim g As Graphics = Graphics.FromImage(Bmp)
                g.DrawImage(mf, 0, 0, Convert.ToSingle(ChartingComponent.Width * icf * dpi_factor), _
                                      Convert.ToSingle(ChartingComponent.Height * icf * dpi_factor))
                g.Dispose()

                'save bitmap in the requested metafile format
                Bmp.Save(filePath, imgFormat)
                ' The metafile is disposed before the delete because an open Metafile keeps its
                ' source file in use.
                mf.Dispose()
                System.IO.File.Delete(filePath & "_XL")
                Bmp.Dispose()
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads AppliedDPI for the current user, divides it by 96 (the 100 percent baseline) and
    ''' clamps the result to between 1 and 4. For example, 144 gives 1.5, 72 gives 1 and 480 gives
    ''' 4.
    ''' </summary>
    Function ReadUserDPI() As Single
        Dim dpi As Integer
        Dim gs = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Control Panel\Desktop\WindowMetrics", "AppliedDPI", Nothing)

        ' A missing or non-Integer value falls back to 96, giving a factor of 1, but only a
        ' missing value is logged.
        If TypeOf (gs) Is Integer Then
            dpi = CType(gs, Integer)
        Else
            dpi = 96
        End If

        If gs Is Nothing Then
            log("DPI scaling percentage can not be found in registry at   HKEY_CURRENT_USER\Control Panel\Desktop\WindowMetrics   using key 'AppliedDPI'")
        End If

        ReadUserDPI = dpi

        ReadUserDPI = ReadUserDPI / 96
        If ReadUserDPI < 1 Then
            ReadUserDPI = 1
        End If

        If ReadUserDPI > 4 Then ReadUserDPI = 4

        Return ReadUserDPI
    End Function

End Class


End Namespace
