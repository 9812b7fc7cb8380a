Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Torrelio.QuestTool.GuiParsing

Namespace GuiParsing
''' <summary>
''' Second-screen state for one process: a main layout plus two more (One and Two), each with its
''' own string, root node and buffered image. Dispose releases the images and nodes.
''' </summary>
Public Class CurrentSecondScreenProcess
    Implements IDisposable, ICurrentProcess
    Private disposedValue As Boolean = False

#Region "Variables"

#Region "Integer"

#End Region

#Region "Strings and Objects (String publc members for UserPreferences!)"
#End Region

#Region "arrays, (Windows.forms, (RichTextBox)) which are private and public "
    'level 1 containers

    'area management
    Private _LayoutAreas As New ArrayList()
#End Region

#Region "Layout managed generic dynamic controls"

#End Region

#End Region

#Region " IDisposable Support "

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' A second Dispose call does nothing. The flag is set even when disposing is False.
        If Not Me.disposedValue Then
            If disposing Then
                'bufferedImage can safely be disposed as it is a usercontrol and does not occur anywhere else
                _BufferedImage.Dispose()
                _BufferedImage = Nothing
                ' The images are disposed outside the Try. If any was set to Nothing, the
                ' exception skips the rest, including all root nodes.
                _BufferedImageOne.Dispose()
                _BufferedImageOne = Nothing
                _BufferedImageTwo.Dispose()
                _BufferedImageTwo = Nothing
                'Rootnodes can safely be disposed as they will not be used outside the current processs and
                'are always onyl treated and referenced within the layout area the current process belongs to
                Try
                    ' Each node is checked for Nothing, so a process without the extra layouts
                    ' still disposes cleanly.
                    If Not IsNothing(Me.RootNode) Then
                        RootNode.Dispose()
                    End If
                    If Not IsNothing(Me.RootNodeOne) Then
                        RootNodeOne.Dispose()
                    End If
                    If Not IsNothing(Me.RootNodeTwo) Then
                        RootNodeTwo.Dispose()
                    End If


                Catch ex As Exception
                End Try

                Me.RootNode = Nothing
                Me.RootNodeOne = Nothing
                Me.RootNodeTwo = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Properties"
    Public Sub New()

    End Sub

    Public ReadOnly Property LayoutAreas() As ArrayList Implements ICurrentProcess.LayoutAreas
        Get
            Return _LayoutAreas
        End Get
    End Property

    Public Property LayoutString() As String

    Public Property ProcessId() As String

    Public Property RootNode() As LayoutNode

    Public Property LayoutStringOne() As String

    Public Property LayoutStringTwo() As String
    Public Property RootNodeOne() As LayoutNode

    Public Property RootNodeTwo() As LayoutNode

    ''' <summary>
    ''' Each instance allocates three 1000 x 1000 bitmaps at construction. At the default 32 bits
    ''' per pixel that is 4,000,000 bytes each, about 12 MB in all.
    ''' </summary>
    Public Property BufferedImageOne() As Image = New Bitmap(1000, 1000)

    Public Property BufferedImageTwo() As Image = New Bitmap(1000, 1000)

    Public Property ProcessName As String


    ''' <summary>
    ''' Gets or sets the original loaded capabilityLevel of the Process
    ''' </summary>
    ''' <remarks>
    ''' As the generator is able to generate own modifications of the reference model,
    ''' it could be possible, that the process models could be named as they like, eg. L3 because they are regarded as L3 and not contained in L1 or L2.
    ''' Therefore we avoid trouble for now by ONLY allowing changes for baseprocesses and the corresponding ratings 
    ''' by ALLOWING NO process DELETIONS and ONLY allowing ADDITIONS of processes THROUGH COPYING. maybe this will be changed to assign the
    ''' reliability of the  generator to produce clean models, holiday. 
    ''' </remarks>
    Public Property LoadedCapabilityLevel() As String = CStr(1)

    'working image to be reset with every new current process when new layoutarea is created
    Public Property BufferedImage As Image = New Bitmap(1000, 1000)

    ''' <summary>
    ''' Gets or sets the popup labels.
    ''' </summary>
    Public Property PopupLabels() As SortedList(Of String, ProcessSpecText) = New SortedList(Of String, ProcessSpecText)


#End Region

End Class
End Namespace
