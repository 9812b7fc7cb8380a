' Wires the analysis panel's controls to shared helpers: three labels take their font from the
' common menu-caption font, and grid, checkbox and annotation events are handed to the FlexGridGui
' and AnalyzeGui helpers of MainWindowModule. The alias box redraws the current chart when focus
' leaves it.
Option Explicit On

Imports System.Windows.Forms
Imports Torrelio.QuestTool.ToolSettings

Namespace Contents
Public Class AnalyzeContent
    ''' <summary>
    ''' The bindings are added after InitializeComponent so the three labels already exist and take
    ''' their Font from the shared caption font.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        lblChartsHeader.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenuCaption, "Font"))
        LblCharts.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenuCaption, "Font"))
        LblChooseChart.DataBindings.Add(New Binding("Font", ColorManager.Instance().FontMenuCaption, "Font"))

    End Sub

#Region "Flex Grid Events"
    Private Sub FlexGridCharts_Click(sender As Object, e As EventArgs) Handles FlexGridCharts.Click
        MainWindowModule.FlexGridGui.flexGridChartsSelected(sender)

    End Sub
    Private Sub FlexGridCharts_KeyUp(sender As Object, e As KeyEventArgs) Handles FlexGridCharts.KeyUp
        ' Up, Down and Enter re-run the selection just as a click does.
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Enter Then
            MainWindowModule.FlexGridGui.flexGridChartsSelected(sender)
        End If
    End Sub
    Private Sub FlexGridCharts_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FlexGridCharts.MouseMove
        MainWindowModule.FlexGridGui.showToolTipLabel(sender, e.Button)
    End Sub
#End Region


    Private Sub chkChartinReport_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkChartinReport.CheckedChanged
        MainWindowModule.AnalyzeGui.chkInReportChanged()
    End Sub
    Private Sub RTFChartAnnotation_Leave(sender As Object, e As EventArgs) Handles RTFChartAnnotation.Leave
        MainWindowModule.AnalyzeGui.annotationLeave()
    End Sub
    Private Sub txtAliasname_GotFocus(sender As Object, e As EventArgs) Handles txtAliasname.GotFocus
        Dim noText As Boolean = False
        ' Selecting all on focus lets typing replace the whole alias at once.
        CType(sender, TextBox).SelectAll()

    End Sub
    Private Sub txtAliasname_MouseDown(sender As Object, e As MouseEventArgs) Handles txtAliasname.MouseDown
    End Sub
    ''' <summary>
    ''' This handler is bound to TextChanged, so the alias helper runs on every edit.
    ''' </summary>
    Private Sub txtAliasname_Leave(sender As Object, e As EventArgs) Handles txtAliasname.TextChanged
        MainWindowModule.AnalyzeGui.txtAliasNameLeave()
    End Sub
    ''' <summary>
    ''' This handler is bound to Leave. The chart is redrawn only when a charting engine exists and
    ''' the alias-as-header toggle is pressed.
    ''' </summary>
    Private Sub txtAliasname_TextChanged(sender As Object, e As EventArgs) Handles txtAliasname.Leave
        'Display Alias Name in Chart
        If Not IsNothing(MainWindowModule.AssessmentTool.ChartingEngine) And My.Forms.MainWindow.ribbonToggleButtonUseAliasAsHeader.Pressed Then
            MainWindowModule.AssessmentTool.ChartingEngine.displayCurrentChart(My.Forms.MainWindow.AnalyzeContent.ChartingComponent)
        End If
    End Sub

End Class
End Namespace
