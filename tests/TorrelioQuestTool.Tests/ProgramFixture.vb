Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Starts the program as a user does, through StartModule.Main on a UI thread of its own, and
''' lets the tests run their steps on that thread. The program's modal dialogs (the licence
''' dialog at start, message boxes, questions) are answered by pressing the first button whose
''' text is in Answers, and every dialog's text is kept in Dialogs.
''' </summary>
Public Class ProgramFixture
    Implements IDisposable

    Public Shared ReadOnly Property Window As Form
    Private Shared _uiThread As Thread
    Private Shared ReadOnly _started As New ManualResetEventSlim(False)
    Private Shared _closer As Threading.Timer
    Private Shared _mainReturned As Boolean = False

    ''' <summary>Button texts pressed in open dialogs, in order of preference.</summary>
    Public Shared Property Answers As String() = {"Close", "No", "OK", "Keep"}
    ''' <summary>Type name and text of every dialog answered so far.</summary>
    Public Shared ReadOnly Property Dialogs As New List(Of String)

    Public Sub New()
        If _uiThread IsNot Nothing Then Return
        _closer = New Threading.Timer(AddressOf answerDialogs, Nothing, 500, 300)
        _uiThread = New Thread(Sub()
                                   AddHandler Application.Idle, AddressOf onIdle
                                   Torrelio.QuestTool.StartModule.Main()
                                   _mainReturned = True
                                   _started.Set()
                               End Sub)
        _uiThread.SetApartmentState(ApartmentState.STA)
        _uiThread.IsBackground = True
        _uiThread.Start()
        If Not _started.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("The main window did not finish loading.")
        If _mainReturned Then Throw New InvalidOperationException("The program ended at start: " & String.Join(" | ", Dialogs))
    End Sub

    Private Shared Sub onIdle(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms
            If TypeOf f Is Torrelio.QuestTool.MainWindow AndAlso Not CType(f, Torrelio.QuestTool.MainWindow)._loading Then
                _Window = f
                AddHandler f.FormClosed, AddressOf disposeLeftControls
                RemoveHandler Application.Idle, AddressOf onIdle
                _started.Set()
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' The window's own controls that are not on it when it closes (the contents not shown, tool
    ''' windows) are disposed while the display is still there: Mono would otherwise finalize them
    ''' when the test domain unloads, and fail.
    ''' </summary>
    Private Shared Sub disposeLeftControls(sender As Object, e As FormClosedEventArgs)
        Dim seen As New HashSet(Of Object)(New ReferenceComparer())
        disposeControlsOf(sender, seen, 0)
        For Each field As FieldInfo In GetType(Torrelio.QuestTool.MainWindowModule).GetFields(BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
            disposeControlsOf(field.GetValue(Nothing), seen, 0)
        Next
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f IsNot sender Then f.Dispose()
        Next
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Private Shared Sub disposeControlsOf(value As Object, seen As HashSet(Of Object), depth As Integer)
        If value Is Nothing OrElse depth > 6 OrElse TypeOf value Is String OrElse value.GetType().IsPrimitive OrElse Not seen.Add(value) Then Return
        If TypeOf value Is IEnumerable AndAlso Not TypeOf value Is Control Then
            Try
                For Each item As Object In CType(value, IEnumerable)
                    If TypeOf item Is DictionaryEntry Then item = CType(item, DictionaryEntry).Value
                    disposeControlsOf(item, seen, depth + 1)
                Next
            Catch ex As Exception
            End Try
        End If
        Dim t As Type = value.GetType()
        If t.Assembly Is GetType(Torrelio.QuestTool.MainWindow).Assembly OrElse TypeOf value Is Control Then
            While t IsNot Nothing AndAlso t IsNot GetType(Object)
                If t.Assembly Is GetType(Torrelio.QuestTool.MainWindow).Assembly Then
                    For Each field As FieldInfo In t.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
                        disposeControlsOf(field.GetValue(value), seen, depth + 1)
                    Next
                End If
                t = t.BaseType
            End While
        End If
        Dim c As Control = TryCast(value, Control)
        If c IsNot Nothing AndAlso Not c.IsDisposed Then c.Dispose()
    End Sub

    Private Class ReferenceComparer
        Implements IEqualityComparer(Of Object)
        Public Overloads Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
            Return x Is y
        End Function
        Public Overloads Function GetHashCode(obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
            Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(obj)
        End Function
    End Class

    ''' <summary>Runs a step on the UI thread and returns its result.</summary>
    Public Shared Function Run(Of T)(action As Func(Of T)) As T
        Dim result As T = Nothing
        Run(Sub() result = action())
        Return result
    End Function

    Public Shared Sub Run(action As Action)
        Dim failure As Exception = Nothing
        Window.Invoke(New MethodInvoker(Sub()
                                            Try
                                                action()
                                            Catch ex As Exception
                                                failure = ex
                                            End Try
                                        End Sub))
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure)
    End Sub

    ''' <summary>Runs a step with other answers for the dialogs it opens.</summary>
    Public Shared Sub RunAnswering(answers As String(), action As Action)
        Dim before As String() = ProgramFixture.Answers
        ProgramFixture.Answers = answers
        Try
            Run(action)
        Finally
            ProgramFixture.Answers = before
        End Try
    End Sub

    Private Shared Sub answerDialogs(state As Object)
        Dim f As Form = Nothing
        Try
            For Each open As Form In Application.OpenForms
                If open.Modal AndAlso open.Visible Then f = open
            Next
        Catch ex As InvalidOperationException
            Return
        End Try
        If f Is Nothing Then Return
        Try
            f.BeginInvoke(New MethodInvoker(Sub() answer(f)))
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub answer(f As Form)
        If f.IsDisposed OrElse Not f.Visible Then Return
        Dim buttons As New List(Of Button)
        collectButtons(f, buttons)
        Dim text As String = f.Text
        Dim message As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If message IsNot Nothing Then text &= ": " & CStr(message.GetValue(f))
        SyncLock Dialogs
            Dialogs.Add(f.GetType().Name & " " & text)
        End SyncLock
        For Each wanted As String In Answers
            For Each b As Button In buttons
                If b.Visible AndAlso b.Enabled AndAlso b.Text.Replace("&", "").Trim().Equals(wanted, StringComparison.OrdinalIgnoreCase) Then
                    b.PerformClick()
                    Return
                End If
            Next
        Next
        f.DialogResult = DialogResult.Cancel
    End Sub

    Private Shared Sub collectButtons(parent As Control, buttons As List(Of Button))
        For Each c As Control In parent.Controls
            If TypeOf c Is Button Then buttons.Add(CType(c, Button))
            collectButtons(c, buttons)
        Next
    End Sub

    ''' <summary>The dialogs answered while the step ran.</summary>
    Public Shared Function DialogsDuring(action As Action) As List(Of String)
        Dim first As Integer
        SyncLock Dialogs
            first = Dialogs.Count
        End SyncLock
        Run(action)
        SyncLock Dialogs
            Return Dialogs.GetRange(first, Dialogs.Count - first)
        End SyncLock
    End Function

    ''' <summary>Closes the main window as a user does, so StartModule.Main returns.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Window Is Nothing OrElse _mainReturned Then Return
        Answers = {"No", "OK", "Close"}
        Window.BeginInvoke(New MethodInvoker(Sub() Window.Close()))
        _uiThread.Join(TimeSpan.FromMinutes(1))
        _closer.Dispose()
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class
