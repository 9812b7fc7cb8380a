Option Strict Off
Option Explicit On

Namespace Reporting
''' <summary>
''' The workbook of an MS Excel report: a new workbook made from an Excel template, whose cells
''' holding a report identifier are filled by ReportGenerator.GenerateMSExcelReport and then saved
''' under the chosen name. Excel is closed when the process is disposed.
''' </summary>
Public Class ReportMSExcelProcess
    Implements IDisposable

    ''' <summary>
    ''' Shared, so the flag applies to every MS Excel report, like ReportExcelApplication's.
    ''' </summary>
    Private Shared RMEExcelShouldBeVisible As Boolean = False
    Public Shared Property ExcelShouldBeVisible() As Boolean
        Get
            Return RMEExcelShouldBeVisible
        End Get
        Set(ByVal value As Boolean)
            RMEExcelShouldBeVisible = value
        End Set
    End Property

    Private RMEExcelApplication As NetOffice.ExcelApi.Application
    Private RMEWorkbook As NetOffice.ExcelApi.Workbook
    Private disposed As Boolean = False

    ''' <summary>
    ''' Starts Excel and opens the template; throws when either fails.
    ''' </summary>
    Public Sub New(ByVal templatePath As String)
        RMEExcelApplication = New NetOffice.ExcelApi.Application()
        RMEExcelApplication.Visible = ExcelShouldBeVisible
        RMEExcelApplication.DisplayAlerts = False
        Try
            RMEWorkbook = RMEExcelApplication.Workbooks.Open(templatePath)
        Catch ex As Exception
            RMEExcelApplication.Quit()
            RMEExcelApplication.Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Every cell of every worksheet that holds text, in sheet order.
    ''' </summary>
    Public Function getTextCells() As List(Of NetOffice.ExcelApi.Range)
        Dim textCells As New List(Of NetOffice.ExcelApi.Range)
        For Each worksheet As NetOffice.ExcelApi.Worksheet In RMEWorkbook.Worksheets
            For Each cell As NetOffice.ExcelApi.Range In worksheet.UsedRange.Cells
                If TypeOf cell.Value Is String AndAlso Not String.IsNullOrEmpty(CStr(cell.Value).Trim) Then
                    textCells.Add(cell)
                End If
            Next
        Next
        Return textCells
    End Function

    Public Sub SaveAs(ByVal filePath As String)
        RMEWorkbook.SaveAs(filePath)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not disposed Then
            ' Closing must not stop the report; a workbook or Excel that is gone already is fine.
            Try
                RMEWorkbook.Close(False)
            Catch ex As Exception
            End Try
            Try
                RMEExcelApplication.Quit()
                RMEExcelApplication.Dispose()
            Catch ex As Exception
            End Try
            disposed = True
        End If
        GC.SuppressFinalize(Me)
    End Sub

End Class
End Namespace
