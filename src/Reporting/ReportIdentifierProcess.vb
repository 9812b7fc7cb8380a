Option Explicit On
Option Strict On

Imports Torrelio.QuestTool.GuiParsing

Namespace Reporting

    ''' <summary> Class ReportIdentifierProcess </summary>
    Public Class ReportIdentifierProcess
        Implements IReportProcess

        ''' <summary> the layout areas of a process
        ''' </summary>
        Private RIPLayoutAreas As ArrayList

        ''' <summary> The report layout string </summary>
        Private RIPLayoutString As String = ""

        ''' <summary> Represents the process id </summary>
        Private RIPProcessId As String = ""

        ''' <summary> Represents layoutnode with root level </summary>
        Private RIPRootNode As LayoutNode

        ''' <summary> Represents a list of shows with their identifier </summary>
        Private RIPIdentifiersDict As Dictionary(Of String, LayoutNode)

        ''' <summary> Represents a list of shows with their identifier 
        ''' <para>In each case one layout node is attached to the identifier. This property can be used to print the </para> 
        ''' <para>complete information of a layout (all nodes of a layout)</para>
        ''' </summary>
        Private RIPIdentifierLayouts As Dictionary(Of String, LayoutNode)

        ''' <summary>
        ''' Starts as Nothing, unlike LayoutString, which starts empty.
        ''' </summary>
        Private RIPWeltadexLayoutString As String

        ''' <summary>Represents the Layout Node to the weltadex Identifier.</summary>
        Private RIPWeltadexLayoutNode As LayoutNode

        ''' <summary>
        ''' Created in the constructor and never replaced; callers fill this same instance.
        ''' </summary>
        Public ReadOnly Property LayoutAreas() As ArrayList Implements ICurrentProcess.LayoutAreas
            Get
                Return RIPLayoutAreas
            End Get
        End Property

        Public Property LayoutString() As String Implements IReportProcess.LayoutString
            Get
                Return RIPLayoutString
            End Get
            Set(ByVal value As String)
                RIPLayoutString = value
            End Set
        End Property

        Public Property ProcessId() As String Implements IReportProcess.ProcessId
            Get
                Return RIPProcessId
            End Get
            Set(ByVal value As String)
                RIPProcessId = value
            End Set
        End Property

        ''' <summary>
        ''' Stays Nothing until a caller assigns the layout tree, as does WeltadexNode.
        ''' </summary>
        Public Property RootNode() As LayoutNode Implements IReportProcess.RootNode
            Get
                Return RIPRootNode
            End Get
            Set(ByVal value As LayoutNode)
                RIPRootNode = value
            End Set
        End Property

        ''' <summary>
        ''' Created once in the constructor, so it is never Nothing. ReportIdentifier looks up full
        ''' keys here: prefix plus identifier, or the identifier alone when a part is "GQ".
        ''' </summary>
        Public ReadOnly Property IdentifierDictionary() As Dictionary(Of String, LayoutNode)
            Get
                Return RIPIdentifiersDict
            End Get
        End Property

        ''' <summary>
        ''' Keys are two-part layout keys such as "practice.layout", through which ReportIdentifier
        ''' selects a whole layout.
        ''' </summary>
        Public ReadOnly Property IdentifierLayouts() As Dictionary(Of String, LayoutNode)
            Get
                Return RIPIdentifierLayouts
            End Get
        End Property

        Public Property WeltadexLayoutString() As String Implements IReportProcess.WeltadexLayoutString
            Get
                Return RIPWeltadexLayoutString
            End Get
            Set(ByVal value As String)
                RIPWeltadexLayoutString = value
            End Set
        End Property

        Public Property WeltadexNode() As LayoutNode Implements IReportProcess.WeltadexNode
            Get
                Return RIPWeltadexLayoutNode
            End Get
            Set(ByVal value As LayoutNode)
                RIPWeltadexLayoutNode = value
            End Set
        End Property


        Public Sub New()

            RIPLayoutAreas = New ArrayList
            RIPIdentifiersDict = New Dictionary(Of String, LayoutNode)
            RIPIdentifierLayouts = New Dictionary(Of String, LayoutNode)
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor so the collections exist before ProcessId is
        ''' set.
        ''' </summary>
        Public Sub New(ByVal processId As String)
            Me.New()
            Me.ProcessId = processId
        End Sub

    End Class
End Namespace
