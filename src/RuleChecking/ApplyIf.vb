' Holds one condition that relates element A, given by type and id, to element B through the
' operator string in Compare; Rule keeps all of them in ApplyIfsList. The class only stores the
' five strings and evaluates nothing.
Imports System.Xml.Serialization

Namespace RuleChecking
    ''' <summary>
    ''' The root name is used only when an ApplyIf is serialized by itself as the document; within
    ''' Rule the list's serialization names the elements.
    ''' </summary>
    <XmlRoot("ApplyIfs")>
    Public Class ApplyIf
        Private elementATypeField As String
        Private elementAIDField As String
        Private compareField As String
        Private elementBTypeField As String
        Private elementBIDField As String

        Public Property ElementAType() As String
            Get
                Return Me.elementATypeField
            End Get
            Set(ByVal value As String)
                Me.elementATypeField = value
            End Set
        End Property

        Public Property ElementAID() As String
            Get
                Return Me.elementAIDField
            End Get
            Set(ByVal value As String)
                Me.elementAIDField = value
            End Set
        End Property

        Public Property Compare() As String
            Get
                Return Me.compareField
            End Get
            Set(ByVal value As String)
                Me.compareField = value
            End Set
        End Property

        Public Property ElementBType() As String
            Get
                Return Me.elementBTypeField
            End Get
            Set(ByVal value As String)
                Me.elementBTypeField = value
            End Set
        End Property

        Public Property ElementBID() As String
            Get
                Return Me.elementBIDField
            End Get
            Set(ByVal value As String)
                Me.elementBIDField = value
            End Set
        End Property

    End Class
End Namespace
