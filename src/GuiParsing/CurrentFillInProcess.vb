Option Explicit On
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Torrelio.QuestTool.GuiParsing

Namespace GuiParsing
''' <summary>
''' Fill-in state for one process: its layout, root nodes, buffered image and all generated form
''' controls. Dispose releases the image, the three root nodes and the check, combo, option and
''' text-only controls.
''' </summary>
Public Class CurrentFillInProcess
    Implements IDisposable, ICurrentProcess
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The image is disposed first and outside the Try. If it was set to Nothing, a
        ' NullReferenceException leaves every node and control below undisposed.
        If Not Me.disposedValue Then
            If disposing Then

                'bufferedImage can safely be disposed as it is a usercontrol and does not occur anywhere else
                CPBufferedFillInImg.Dispose()
                CPBufferedFillInImg = Nothing
                'Rootnodes can safely be disposed as they will not be used outside the current processs and
                'are always onyl treated and referenced within the layout area the current process belongs to
                Try
                    ' Each node is disposed on its own, so one that throws does not skip the others.
                    If Me.RootNodeProcessName IsNot Nothing Then Me.RootNodeProcessName.Dispose()
                Catch ex As Exception
                    Logging.Logger.log(Me).Error("Could not dispose a root node: " & ex.Message)
                End Try
                Try
                    If Me.RootNodeProcessPurpose IsNot Nothing Then Me.RootNodeProcessPurpose.Dispose()
                Catch ex As Exception
                    Logging.Logger.log(Me).Error("Could not dispose a root node: " & ex.Message)
                End Try
                Try
                    If Me.RootNode IsNot Nothing Then Me.RootNode.Dispose()
                Catch ex As Exception
                    Logging.Logger.log(Me).Error("Could not dispose a root node: " & ex.Message)
                End Try

                ' These references are cleared even when disposing a node failed above.
                Me.RootNodeProcessName = Nothing
                Me.RootNodeProcessPurpose = Nothing
                Me.RootNode = Nothing
                'Dispose all dynamically created controls
                'checkBox
                For Each dynamicCheckBox As Windows.Forms.Control In Me.CheckBoxes
                    ' Each of these four lists must hold only Controls, or the For Each cast
                    ' throws and the remaining lists are left as they are.
                    dynamicCheckBox.Dispose()
                    dynamicCheckBox = Nothing
                Next
                Me.CheckBoxes.Clear()
                For Each dynamicComboBox As Windows.Forms.Control In Me.ComboBoxes
                    dynamicComboBox.Dispose()
                    dynamicComboBox = Nothing
                Next
                Me.ComboBoxes.Clear()
                For Each dynamicOptionButton As Windows.Forms.Control In Me.OptionButtons
                    dynamicOptionButton.Dispose()
                    dynamicOptionButton = Nothing
                Next
                Me.OptionButtons.Clear()
                For Each dynamicTextOnlyField As Windows.Forms.Control In Me.TextOnlyFields
                    dynamicTextOnlyField.Dispose()
                    dynamicTextOnlyField = Nothing
                Next
                ' RatingFields, ProcessControls, EvidenceComboBoxes and ApplicableComboBoxes are
                ' neither disposed nor cleared by Dispose.
                Me.TextOnlyFields.Clear()
                'RichtextBoxes will probably be the most precious data 
                'th user can produce within a single process, therefore they are NOT disposed and
                'cleared, but instead saved into the current assessment's corresponding currentLayoutarea's
                'datasets which will then on their part be disposed, when the document is closed.
            End If

        End If
        ' Set even when disposing is False, so a later Dispose(True) releases nothing.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Variables"

#Region "Integer"

#End Region

#Region "Strings and Objects (String publc members for UserPreferences!)"
    Dim CPCurrentId As String

    ''' <summary>
    ''' The capability level is kept as a string. The constructor sets it to "1".
    ''' </summary>
    Dim CPLoadedCL As String

    'layout management
    Dim CPLayoutFillIn As String 'current processs guilayout

#End Region

#Region "arrays, (Windows.forms, (RichTextBox)) which are private and public "
    'level 1 containers

    'arraylist of all process relevant dynamic controls 
    Dim pListOfAllControlIds As New List(Of String)

    'area management
    Dim CPCurrentLayoutAreas As New ArrayList()
    'working image to be reset with every new current process when new layoutarea is created
    Dim CPBufferedFillInImg As Image = New Bitmap(1000, 1000)

    'dynamic controls for base practie rating
    Dim CPRatingFields As New ArrayList()

    'dynamic controls for process controls
    Dim CPProcessControls As New ArrayList()

    Dim CPTextOnly As New ArrayList()

    ''' <summary>
    ''' A Visual Basic Collection, so its items are indexed from 1, not 0.
    ''' </summary>
    Dim CPRTF As New Collection()

    'level 3 containers
    'dynamic controls for evidences and applicability
    'the choice if and if yes ,which document or project has to be loaded and evaluated for the process is crucial 
    'allthough it could be defined in only one onbject only, as the depend on each other if both controls are present
    'they are allocated in an extra level of hierachy for easier indexing:load, widths, designation etc.
    Dim CPEvidenceBoxes As New ArrayList()
    ''' <summary>
    ''' Evidence and applicability boxes are kept in two separate lists. Dispose does not touch
    ''' either.
    ''' </summary>
    Dim CPApplicableBoxes As New ArrayList()
    '-------------------------------------


    'containers which because of their dynamic, individually designed content and 
    'function need to be individually allocated and accessible for level 2 instructions (see "controlsWriter)
    Dim CPCheckboxes As New ArrayList()
    Dim CPComboboxes As New ArrayList()
    Dim CPOptions As New ArrayList()
#End Region

    'popup labels for terms that are specified in a special way by the norm for the current process
    ' process specific class Texts. it is currentProcess, as the text is not yet defined for several processes
    Private CPPopupLabels As New SortedList(Of String, ProcessSpecText)
#End Region


#Region "Properties"
    'Expose all dynamic collections from current process to the outside world 
    Public ReadOnly Property ListOfAllControlIds() As System.Collections.Generic.List(Of String)
        Get
            Return pListOfAllControlIds
        End Get
    End Property

    Public Property RootNode() As LayoutNode
        Get
            Return CPRootFillIn
        End Get
        Set(ByVal value As LayoutNode)
            CPRootFillIn = value
        End Set
    End Property

    Public Property LoadedCapabilityLevel() As String
        Get
            Return CPLoadedCL
        End Get
        Set(ByVal value As String)
            CPLoadedCL = value
        End Set
    End Property
    'create mandatory new instances of memory consuming elements
    Public Sub New()
        ' CStr(1) gives "1". The level starts at 1 until a loaded process sets it.
        Me.CPLoadedCL = CStr(1)
    End Sub

    Public Property ProcessId() As String
        Get
            Return CPCurrentId
        End Get
        Set(ByVal value As String)
            CPCurrentId = value
        End Set
    End Property
    Public ReadOnly Property LayoutAreas() As ArrayList Implements ICurrentProcess.LayoutAreas
        Get
            Return CPCurrentLayoutAreas
        End Get
    End Property


    Public Property LayoutString() As String
        Get
            Return CPLayoutFillIn
        End Get
        Set(ByVal value As String)
            CPLayoutFillIn = value
        End Set
    End Property

    ''' <summary>
    ''' Setting a new image does not dispose the previous one. Dispose releases only the image held
    ''' at that moment.
    ''' </summary>
    Public Property BufferedFillInImage() As Image
        Get
            Return CPBufferedFillInImg
        End Get
        Set(ByVal value As Image)
            CPBufferedFillInImg = value
        End Set
    End Property

    Public Property RootNodeProcessName() As LayoutNode
        Get
            Return CPRootName
        End Get
        Set(ByVal value As LayoutNode)
            CPRootName = value
        End Set
    End Property
    Public Property RootNodeProcessPurpose() As LayoutNode
        Get
            Return CPRootPurpose
        End Get
        Set(ByVal value As LayoutNode)
            CPRootPurpose = value
        End Set
    End Property

    Public ReadOnly Property EvidenceComboBoxes() As ArrayList
        Get
            Return CPEvidenceBoxes
        End Get
    End Property


    Public ReadOnly Property ApplicableComboBoxes() As ArrayList
        Get
            Return CPApplicableBoxes
        End Get
    End Property

    Private CPRootFillIn As LayoutNode
    Private CPRootPurpose As LayoutNode
    Private CPRootName As LayoutNode

    'For holding the richtext fields.
    Public ReadOnly Property RichTextTextBoxes() As Collection
        Get
            Return CPRTF
        End Get
    End Property

    Public ReadOnly Property RatingFields() As ArrayList
        Get
            Return CPRatingFields
        End Get
    End Property

    Public ReadOnly Property ProcessControls() As ArrayList
        Get
            Return CPProcessControls
        End Get
    End Property

    Public ReadOnly Property TextOnlyFields() As ArrayList
        Get
            Return CPTextOnly
        End Get
    End Property

    Public ReadOnly Property CheckBoxes() As ArrayList
        Get
            Return CPCheckboxes
        End Get
    End Property

    Public ReadOnly Property ComboBoxes() As ArrayList
        Get
            Return CPComboboxes
        End Get
    End Property

    Public ReadOnly Property OptionButtons() As ArrayList
        Get
            Return CPOptions
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the popup labels.
    ''' </summary>
    Public Property PopupLabels() As SortedList(Of String, ProcessSpecText)
        Get
            Return CPPopupLabels
        End Get
        Set(ByVal value As SortedList(Of String, ProcessSpecText))
            CPPopupLabels = value
        End Set
    End Property


#End Region


End Class
End Namespace
