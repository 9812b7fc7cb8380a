' Stands in for System.Management (Windows Management Instrumentation, WMI), a Windows service
' that can't be had here. Only what the program asks of it: "SELECT * FROM Win32_process" (Name,
' ProcessId) and "Select * from Win32_Processor" (Name, CurrentClockSpeed), answered from this
' machine's /proc: the running processes, and the processors of /proc/cpuinfo (and lscpu and
' cpufreq where it names no model, as on Arm).
Namespace System.Management

    ''' <summary>Runs a "SELECT * FROM class" query on this machine.</summary>
    Public Class ManagementObjectSearcher
        Inherits System.ComponentModel.Component
        Private ReadOnly queryClass As String

        Public Sub New(queryString As String)
            ' The class is the word after FROM; WMI class names are not case-sensitive.
            Dim words As String() = queryString.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            queryClass = words(Array.FindIndex(words, Function(w) w.Equals("FROM", StringComparison.OrdinalIgnoreCase)) + 1).ToLowerInvariant()
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Select Case queryClass
                Case "win32_process"
                    Return New ManagementObjectCollection(processes())
                Case "win32_processor"
                    Return New ManagementObjectCollection(processors())
                Case Else
                    Throw New NotSupportedException("Invalid class " & queryClass)
            End Select
        End Function

        ''' <summary>
        ''' One object per running process. A program run by Mono is named by the .exe it runs (the
        ''' first argument ending in .exe on its command line), any other by its process name.
        ''' </summary>
        Private Shared Function processes() As List(Of ManagementObject)
            Dim list As New List(Of ManagementObject)
            For Each folder As String In Directory.GetDirectories("/proc")
                Dim id As UInteger
                If Not UInteger.TryParse(Path.GetFileName(folder), id) Then Continue For
                Try
                    Dim args As String() = File.ReadAllText(Path.Combine(folder, "cmdline")).Split(ChrW(0))
                    Dim name As String = File.ReadAllText(Path.Combine(folder, "comm")).TrimEnd(ControlChars.Lf)
                    If Path.GetFileName(args(0)).StartsWith("mono") Then
                        Dim exe As String = args.FirstOrDefault(Function(a) a.EndsWith(".exe", StringComparison.OrdinalIgnoreCase))
                        If exe IsNot Nothing Then name = Path.GetFileName(exe)
                    End If
                    list.Add(New ManagementObject(New Dictionary(Of String, Object) From {{"Name", name}, {"ProcessId", id}}))
                Catch ex As IOException
                    ' The process ended while it was read.
                End Try
            Next
            Return list
        End Function

        ''' <summary>
        ''' One object per physical processor (socket), as WMI lists them: model name and clock speed
        ''' in MHz. Where /proc/cpuinfo names no model, as on an Arm machine, lscpu names it, and the
        ''' speed is cpufreq's maximum; a speed the machine doesn't give stays empty, as in WMI.
        ''' </summary>
        Private Shared Function processors() As List(Of ManagementObject)
            Const maxFrequency As String = "/sys/devices/system/cpu/cpu0/cpufreq/cpuinfo_max_freq"
            Dim list As New List(Of ManagementObject)
            Dim sockets As New HashSet(Of String)
            ' Blocks of "key : value" lines, one block per logical processor.
            For Each block As String In File.ReadAllText("/proc/cpuinfo").Split(New String() {vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim fields As New Dictionary(Of String, String)
                For Each line As String In block.Split(ChrW(10))
                    Dim colon As Integer = line.IndexOf(":"c)
                    If colon > 0 Then fields(line.Substring(0, colon).Trim()) = line.Substring(colon + 1).Trim()
                Next
                Dim socket As String = If(fields.ContainsKey("physical id"), fields("physical id"), "0")
                If sockets.Contains(socket) Then Continue For
                Dim name As String = Nothing
                If fields.ContainsKey("model name") Then
                    name = fields("model name")
                ElseIf fields.ContainsKey("processor") Then
                    name = lscpuModelName()
                End If
                If name Is Nothing Then Continue For
                sockets.Add(socket)
                Dim speed As Object = Nothing
                If fields.ContainsKey("cpu MHz") Then
                    speed = CUInt(Math.Round(Double.Parse(fields("cpu MHz"), Globalization.CultureInfo.InvariantCulture)))
                ElseIf File.Exists(maxFrequency) Then
                    speed = CUInt(Long.Parse(File.ReadAllText(maxFrequency).Trim()) \ 1000)
                End If
                list.Add(New ManagementObject(New Dictionary(Of String, Object) From {{"Name", name}, {"CurrentClockSpeed", speed}}))
            Next
            Return list
        End Function

        ''' <summary>The "Model name" line that lscpu prints, or Nothing where it prints none.</summary>
        Private Shared Function lscpuModelName() As String
            Dim start As New ProcessStartInfo("lscpu") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            start.EnvironmentVariables("LC_ALL") = "C"
            Using lscpu As Process = Process.Start(start)
                Dim output As String = lscpu.StandardOutput.ReadToEnd()
                lscpu.WaitForExit()
                For Each line As String In output.Split(ChrW(10))
                    If line.StartsWith("Model name:") Then Return line.Substring("Model name:".Length).Trim()
                Next
            End Using
            Return Nothing
        End Function
    End Class

    ''' <summary>The objects a query found.</summary>
    Public Class ManagementObjectCollection
        Implements IEnumerable(Of ManagementObject), IDisposable
        Private ReadOnly items As List(Of ManagementObject)

        Friend Sub New(items As List(Of ManagementObject))
            Me.items = items
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ManagementObject) Implements IEnumerable(Of ManagementObject).GetEnumerator
            Return items.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        ''' <summary>Holds nothing to release here.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>One found object: its properties by name (not case-sensitive, as in WMI).</summary>
    Public Class ManagementObject
        Inherits System.ComponentModel.Component
        Private ReadOnly properties As Dictionary(Of String, Object)

        Friend Sub New(properties As Dictionary(Of String, Object))
            Me.properties = New Dictionary(Of String, Object)(properties, StringComparer.OrdinalIgnoreCase)
        End Sub

        Public Function GetPropertyValue(propertyName As String) As Object
            Return properties(propertyName)
        End Function

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return GetPropertyValue(propertyName)
            End Get
        End Property
    End Class
End Namespace
