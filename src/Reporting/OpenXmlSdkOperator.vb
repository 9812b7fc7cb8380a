Imports System.IO

Namespace Reporting
    Public Class OpenXmlSdkOperator

        Private Shared _Instance As OpenXmlSdkOperator = Nothing

        Private Sub New()
            'empty, only singleton
        End Sub

        Public Shared Function Instance() As OpenXmlSdkOperator
            If IsNothing(_Instance) Then
                _Instance = New OpenXmlSdkOperator()
            End If
            Return _Instance
        End Function

        Public Sub saveAsDocX(filePath As String)
            Dim p1, p2 As String
            p1 = filePath
            ' For "report.doc" the target becomes "report.docx".
            p2 = filePath + "x"

            Dim tmpFilePath = Path.GetTempFileName
            Try
                wordConv(p1, tmpFilePath)
                File.Copy(tmpFilePath, p2, True)
            Finally
                ' The temporary file is deleted even when the conversion throws, in which case the
                ' target is not written.
                File.Delete(tmpFilePath)
            End Try
        End Sub

        Private Sub wordConv(fileIn As String, fileOut As String)
            Using oProcess As New Process()
            oProcess.StartInfo.FileName = "C:\Program Files\Microsoft Office\Office15\Wordconv.exe"
            oProcess.StartInfo.Arguments = String.Format("-oice -nme ""{0}"" ""{1}""", fileIn, fileOut)
            oProcess.StartInfo.CreateNoWindow = True
            oProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            oProcess.StartInfo.UseShellExecute = False
            oProcess.StartInfo.RedirectStandardError = True
            oProcess.StartInfo.RedirectStandardOutput = True
            oProcess.Start()
            ' Redirected output is read asynchronously and discarded, so the child cannot block on
            ' a full pipe before WaitForExit returns.
            oProcess.BeginOutputReadLine()
            oProcess.BeginErrorReadLine()
            oProcess.WaitForExit()
            Dim exitCode = oProcess.ExitCode
            If exitCode <> 0 Then
                Throw New IOException(String.Format("Wordconv.exe exited with code {0}.", exitCode))
            End If
            End Using
        End Sub

    End Class

End Namespace
