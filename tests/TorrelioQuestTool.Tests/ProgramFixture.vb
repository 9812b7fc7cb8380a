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
    ''' <summary>Typed into a dialog's editable combo box (a file dialog's name) before a button is pressed.</summary>
    Public Shared Property FileName As String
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
                RemoveHandler Application.Idle, AddressOf onIdle
                _started.Set()
                Return
            End If
        Next
    End Sub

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
    Public Shared Sub RunAnswering(answers As String(), action As Action, Optional fileName As String = Nothing)
        Dim before As String() = ProgramFixture.Answers
        ProgramFixture.Answers = answers
        ProgramFixture.FileName = fileName
        Try
            Run(action)
        Finally
            ProgramFixture.Answers = before
            ProgramFixture.FileName = Nothing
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
        Dim boxes As New List(Of ComboBox)
        collect(f, buttons, boxes)
        For Each box As ComboBox In boxes
            If FileName IsNot Nothing AndAlso box.DropDownStyle = ComboBoxStyle.DropDown Then box.Text = FileName
        Next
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

    Private Shared Sub collect(parent As Control, buttons As List(Of Button), boxes As List(Of ComboBox))
        For Each c As Control In parent.Controls
            If TypeOf c Is Button Then buttons.Add(CType(c, Button))
            If TypeOf c Is ComboBox Then boxes.Add(CType(c, ComboBox))
            collect(c, buttons, boxes)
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
