Option Strict On
Option Explicit On

Namespace Reporting

    ''' <summary>
    ''' Class PowerPointReportProcess
    ''' </summary>
    Public Class PowerPointReportProcess
        Implements GuiParsing.ICurrentProcess

        ''' <summary> the layout areas of a process
        ''' </summary>
        Private PPPLayoutAreas As ArrayList

        ''' <summary>
        ''' represent the current GQ or PRC
        ''' </summary>
        Private PPPProcessId As String

        ''' <summary>
        ''' Starts as Nothing, as does ProcessId; only LayoutAreas is created in the constructor.
        ''' </summary>
        Private PPPLayoutString As String

        ''' <summary>
        ''' layout of the process with the current process id
        ''' </summary>
        Private PPPRootNode As GuiParsing.LayoutNode

        Public ReadOnly Property LayoutAreas() As ArrayList Implements GuiParsing.ICurrentProcess.LayoutAreas

            Get
                Return PPPLayoutAreas
            End Get
        End Property


        Public Property ProcessId() As String
            Get
                Return PPPProcessId
            End Get
            Set(ByVal value As String)
                PPPProcessId = value
            End Set
        End Property


        Public Property LayoutString() As String
            Get
                Return PPPLayoutString
            End Get
            Set(ByVal value As String)
                PPPLayoutString = value
            End Set
        End Property

        Public Property RootNode() As GuiParsing.LayoutNode
            Get
                Return PPPRootNode
            End Get
            Set(ByVal value As GuiParsing.LayoutNode)
                PPPRootNode = value
            End Set
        End Property

        ''' <summary>
        ''' Only the layout list is created; RootNode stays Nothing until assigned.
        ''' </summary>
        Public Sub New()
            PPPLayoutAreas = New ArrayList
        End Sub

    End Class


    ''' <summary>
    ''' class contains an entire row of a PowerPoint-Table
    ''' </summary>
    ''' <remarks>
    ''' The content of a Slider will be saved in different Tables 
    ''' the row number is the key of the table
    ''' </remarks>
    Public Class PowerPointReportRowToWrite

        ''' <summary>
        ''' flag indicates, if the current row contains information, if not it can be deleted 
        ''' </summary>
        ''' <remarks>
        ''' in some cases a layout could be checked, if there is information to show
        ''' if the result is negative, the row should be deleted
        ''' </remarks>
        Private PPRRTWCanBeDisplayed As Boolean = True

        ''' <summary>
        ''' contains the columns of a row, each column has an own key
        ''' </summary>
        Private PPRRTWRowElements As SortedList

        ''' <summary>
        ''' store if this row contains a checkbox or optionbox
        ''' </summary>
        ''' <remarks>
        ''' This row will be paragraph ( a level )
        ''' </remarks>
        Private PPRRTWContainsCheckBoxOrOption As Boolean = False

        ''' <summary>
        ''' Level defines how much indentions the row has
        ''' </summary>
        ''' <remarks>
        ''' default should be 1
        ''' </remarks>
        Private PPRRTWIndentationLevel As Int32 = 1

        ''' <summary>
        ''' Defaults to True, so a row is shown unless a layout check clears the flag.
        ''' </summary>
        Public Property CanBeDisplayed() As Boolean
            Get
                Return PPRRTWCanBeDisplayed
            End Get
            Set(ByVal value As Boolean)
                PPRRTWCanBeDisplayed = value
            End Set
        End Property

        ''' <summary>
        ''' SortedList keeps entries ordered by key, so columns come out in key order. Keys must be
        ''' of one mutually comparable type, or adding throws.
        ''' </summary>
        Public ReadOnly Property RowElements() As SortedList
            Get
                Return PPRRTWRowElements
            End Get
        End Property

        Public Property ContainsCheckBoxOrOption() As Boolean
            Get
                Return PPRRTWContainsCheckBoxOrOption
            End Get
            Set(ByVal value As Boolean)
                PPRRTWContainsCheckBoxOrOption = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at 1 and is not range-checked, so zero or negative values pass through.
        ''' </summary>
        Public Property IndentationLevel() As Int32
            Get
                Return PPRRTWIndentationLevel
            End Get
            Set(ByVal value As Int32)
                PPRRTWIndentationLevel = value
            End Set
        End Property

        Public Sub New()
            PPRRTWRowElements = New SortedList
        End Sub
    End Class


End Namespace
