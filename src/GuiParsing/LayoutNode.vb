' Describes one node of a layout tree. Every formatting, position and size attribute is held as a
' String whose default text means "not set", and children are kept in an untyped ArrayList of
' further nodes. Disposing a node disposes its whole subtree; the parent link is a plain reference
' and is left untouched.
Option Strict On
Option Explicit On

Namespace GuiParsing
Public Class LayoutNode
    Implements IDisposable

    ''' <summary>
    ''' This flag is set after the first Dispose call whatever the disposing argument was, so any
    ''' later call does nothing, even one with disposing True.
    ''' </summary>
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' When disposing is True, each child is disposed in turn, so disposing a root frees the whole
    ''' tree depth first. ChildNodes must hold only LayoutNode objects, because each element is cast
    ''' to LayoutNode in the loop.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                If Me.ChildNodes.Count > 0 Then
                    For Each node As LayoutNode In Me.ChildNodes
                        node.Dispose()
                        node = Nothing
                    Next
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Used only to build default text. CStr on an enum gives its number, so the format fields
    ''' start as the text 2 and the alignment fields as 3, not as the name Undefined.
    ''' </summary>
    Private Enum FormatState
        Yes
        No
        Undefined
    End Enum
    Private Enum Alignment
        Center
        Left
        Right
        Undefined
    End Enum

    ''' <summary>
    ''' Defaults differ by field. Bold, italic, underline, strike, border, subscript and superscript
    ''' start as 2, and the two alignments as 3. Other format fields start as the word undefined,
    ''' while field type, content and node type start as noField, noContent and noType.
    ''' </summary>
    Private nodeBld As String = CStr(FormatState.Undefined)
    Private nodeItalic As String = CStr(FormatState.Undefined)
    Private nodeDisplayLevel As String = "undefined"
    Private nodeUnderline As String = CStr(FormatState.Undefined)
    Private nodeFonttype As String = "undefined"
    Private nodeAlignmet As String = CStr(Alignment.Undefined)
    Private nodeBGCol As String = "undefined"
    Private nodeFGCol As String = "undefined"
    Private nodeFeldType As String = "noField"
    Private nodeStrike As String = CStr(FormatState.Undefined)
    Private nodeContent As String = "noContent"
    Private nodeNodeType As String = "noType"
    Private nodeBorder As String = CStr(FormatState.Undefined)
    Private nodeSubscript As String = CStr(FormatState.Undefined)
    Private nodeSuperscript As String = CStr(FormatState.Undefined)
    Private nodeListstyle As String = "undefined"
    Private nodeVAlign As String = CStr(Alignment.Undefined)
    Private nodeBorderWidth As String = "undefined"
    Private nodeBorderCol As String = "undefined"
    ''' <summary>
    ''' This is not filled in by adding the node to another node's ChildNodes; callers must set it
    ''' themselves.
    ''' </summary>
    Private nodeParent As LayoutNode
    ''' <summary>
    ''' Coordinates, font size, height and width are numbers stored as text starting at 0, so
    ''' whoever reads them has to parse them.
    ''' </summary>
    Private nodeX As String = CStr(0)
    Private nodeY As String = CStr(0)
    Private nodeFontsize As String = CStr(0)
    Private nodeHeight As String = CStr(0)
    Private nodeWidth As String = CStr(0)
    ''' <summary>
    ''' Starts as vertical; the value is free text and nothing in this class checks it.
    ''' </summary>
    Private nodeBehaviour As String = "vertical"
    Private nodeChilds As New ArrayList
    ''' <summary>
    ''' Object and process attribute numbers start as 1, the defined width as 100%, the maximum
    ''' width as 100 and the last line width as 0.
    ''' </summary>
    Private nodeObjectNr As String = "1"
    Private nodePANr As String = "1"
    Private nodeDefinedWidth As String = "100%"
    Private nodeMaxWidth As String = "100"
    Private nodeLastLineWidth As String = "0"
    ''' <summary>
    ''' Starts at -1, which lies outside the range of any list index.
    ''' </summary>
    Private nodeControlIndex As Integer = -1

    Public Property NodeType() As String
        Get
            Return nodeNodeType
        End Get
        Set(ByVal Value As String)
            nodeNodeType = Value
        End Set
    End Property

    Public Property ControlIndex() As Integer
        Get
            Return nodeControlIndex
        End Get
        Set(ByVal Value As Integer)
            nodeControlIndex = Value
        End Set
    End Property

    Public Property LastLineWidth() As String
        Get
            Return nodeLastLineWidth
        End Get
        Set(ByVal Value As String)
            nodeLastLineWidth = Value
        End Set
    End Property

    Public Property FormatMaxWidth() As String
        Get
            Return nodeMaxWidth
        End Get
        Set(ByVal Value As String)
            nodeMaxWidth = Value
        End Set
    End Property

    Public Property ProcessAttributeNumber() As String
        Get
            Return nodePANr
        End Get
        Set(ByVal Value As String)
            nodePANr = Value
        End Set
    End Property

    Public Property ObjectNumber() As String
        Get
            Return nodeObjectNr
        End Get
        Set(ByVal Value As String)
            nodeObjectNr = Value
        End Set
    End Property

    Public Property ParentNode() As LayoutNode
        Get
            Return nodeParent
        End Get
        Set(ByVal Value As LayoutNode)
            nodeParent = Value
        End Set
    End Property

    Public Property XCoordinate() As String
        Get
            Return nodeX
        End Get
        Set(ByVal Value As String)
            nodeX = Value
        End Set
    End Property

    Public Property YCoordinate() As String
        Get
            Return nodeY
        End Get
        Set(ByVal Value As String)
            nodeY = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list rather than a copy, so callers add and remove children on it directly.
    ''' Every element added must be a LayoutNode for Dispose to work.
    ''' </summary>
    Public ReadOnly Property ChildNodes() As ArrayList
        Get
            Return nodeChilds
        End Get
    End Property

    Public Property FormatBold() As String
        Get
            Return nodeBld
        End Get
        Set(ByVal Value As String)
            nodeBld = Value
        End Set
    End Property

    Public Property FormatItalic() As String
        Get
            Return nodeItalic
        End Get
        Set(ByVal Value As String)
            nodeItalic = Value
        End Set
    End Property

    Public Property FormatUnderline() As String
        Get
            Return nodeUnderline
        End Get
        Set(ByVal Value As String)
            nodeUnderline = Value
        End Set
    End Property

    Public Property FormatFontType() As String
        Get
            Return nodeFonttype
        End Get
        Set(ByVal Value As String)
            nodeFonttype = Value
        End Set
    End Property

    Public Property FormatFontSize() As String
        Get
            Return nodeFontsize
        End Get
        Set(ByVal Value As String)
            nodeFontsize = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the raw alignment text, which is 3 until a value is set.
    ''' </summary>
    Public Property FormatAlignment() As String
        Get
            Return nodeAlignmet
        End Get
        Set(ByVal Value As String)
            nodeAlignmet = Value
        End Set
    End Property

    Public Property FormatBGColor() As String
        Get
            Return nodeBGCol
        End Get
        Set(ByVal Value As String)
            nodeBGCol = Value
        End Set
    End Property

    Public Property FormatFGColor() As String
        Get
            Return nodeFGCol
        End Get
        Set(ByVal Value As String)
            nodeFGCol = Value
        End Set
    End Property

    Public Property FormatWidth() As String
        Get
            Return nodeWidth
        End Get
        Set(ByVal Value As String)
            nodeWidth = Value
        End Set
    End Property

    Public Property FormatHeight() As String
        Get
            Return nodeHeight
        End Get
        Set(ByVal Value As String)
            nodeHeight = Value
        End Set
    End Property

    Public Property DisplayLevel() As String
        Get
            Return nodeDisplayLevel
        End Get
        Set(ByVal Value As String)
            nodeDisplayLevel = Value
        End Set
    End Property

    Public Property FieldType() As String
        Get
            Return nodeFeldType
        End Get
        Set(ByVal Value As String)
            nodeFeldType = Value
        End Set
    End Property

    Public Property FormatStrike() As String
        Get
            Return nodeStrike
        End Get
        Set(ByVal Value As String)
            nodeStrike = Value
        End Set
    End Property

    Public Property Content() As String
        Get
            Return nodeContent
        End Get
        Set(ByVal Value As String)
            nodeContent = Value
        End Set
    End Property

    Public Property FormatSuperscript() As String
        Get
            Return nodeSuperscript
        End Get
        Set(ByVal Value As String)
            nodeSuperscript = Value
        End Set
    End Property

    Public Property FormatSubscript() As String
        Get
            Return nodeSubscript
        End Get
        Set(ByVal Value As String)
            nodeSubscript = Value
        End Set
    End Property

    Public Property FormatVAlignment() As String
        Get
            Return nodeVAlign
        End Get
        Set(ByVal Value As String)
            nodeVAlign = Value
        End Set
    End Property

    Public Property FormatListStyle() As String
        Get
            Return nodeListstyle
        End Get
        Set(ByVal Value As String)
            nodeListstyle = Value
        End Set
    End Property

    Public Property FormatBorderWidth() As String
        Get
            Return nodeBorderWidth
        End Get
        Set(ByVal Value As String)
            nodeBorderWidth = Value
        End Set
    End Property

    Public Property FormatBorderColor() As String
        Get
            Return nodeBorderCol
        End Get
        Set(ByVal Value As String)
            nodeBorderCol = Value
        End Set
    End Property

    Public Property FormatBorder() As String
        Get
            Return nodeBorder
        End Get
        Set(ByVal Value As String)
            nodeBorder = Value
        End Set
    End Property

    Public Property PositioningBehavior() As String
        Get
            Return nodeBehaviour
        End Get
        Set(ByVal Value As String)
            nodeBehaviour = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the width as given, such as the default 100%, separately from FormatWidth, which
    ''' starts at 0.
    ''' </summary>
    Public Property FormatDefinedWidth() As String
        Get
            Return nodeDefinedWidth
        End Get
        Set(ByVal Value As String)
            nodeDefinedWidth = Value
        End Set
    End Property


#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Calls the overload with True so the children are disposed, then asks the runtime to skip
        ' finalization of this instance.
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
End Namespace
