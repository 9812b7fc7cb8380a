' Keeps the state of one process shown in preview: its id, layout string, root layout node, layout
' areas, popup labels and the combo boxes made for process control. Callers fill the exposed lists
' directly, because the read-only properties hand out the same list instances rather than copies.
' Dispose releases only the combo boxes, and the root node, layout areas and popup labels are left
' untouched.
Option Explicit On
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Torrelio.QuestTool.GuiParsing

Namespace GuiParsing
Public Class CurrentPreviewProcess
    Implements IDisposable, ICurrentProcess
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Guards against repeat calls, and the flag is set even when disposing is False, so a
        ' later Dispose(True) then does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                ' Each element is cast to Control as it is read, so an item of another type throws
                ' and stops the loop before Clear runs.
                For Each dynamicPanelinCurrentProcess As Windows.Forms.Control In Me.ComboBoxesForPC
                    dynamicPanelinCurrentProcess.Dispose()
                    ' Clears only the loop variable; the list keeps its entries until Clear on the
                    ' next step.
                    dynamicPanelinCurrentProcess = Nothing
                Next
                Me.ComboBoxesForPC.Clear()
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Variables"

    Private CPPProcessId As String

    Private CPPLayoutStringPrepare As String
    Private CPPRootLayoutNodePrepare As LayoutNode


    'area management
    Private CPPCurrentLayoutAreas As New ArrayList()

    'dynamic controls for process control
    Private CPComboboxesForPC As New ArrayList()

    Private CPPopupLabels As New SortedList(Of String, ProcessSpecText)

#End Region

    Public ReadOnly Property LayoutAreas() As ArrayList Implements ICurrentProcess.LayoutAreas
        Get
            Return CPPCurrentLayoutAreas
        End Get
    End Property

    Public Property ProcessId() As String
        Get
            Return CPPProcessId
        End Get
        Set(ByVal value As String)
            CPPProcessId = value
        End Set
    End Property

    Public Property LayoutString() As String
        Get
            Return CPPLayoutStringPrepare
        End Get
        Set(ByVal value As String)
            CPPLayoutStringPrepare = value
        End Set
    End Property

    Public Property RootNode() As LayoutNode
        Get
            Return CPPRootLayoutNodePrepare
        End Get
        Set(ByVal value As LayoutNode)
            CPPRootLayoutNodePrepare = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the popup labels.
    ''' </summary>
    Public Property PopupLabels() As SortedList(Of String, ProcessSpecText)
        Get
            Return CPPopupLabels
        End Get
        Set(ByVal value As SortedList(Of String, ProcessSpecText))
            ' The list can be replaced here by another one or by Nothing, so readers should not
            ' keep the old instance.
            CPPopupLabels = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the additional combobox for the PA rating.
    ''' </summary>
    Public ReadOnly Property ComboBoxesForPC() As ArrayList
        Get
            ' The only controls Dispose releases, so anything added here is disposed along with
            ' this object.
            Return CPComboboxesForPC
        End Get
    End Property

End Class
End Namespace
