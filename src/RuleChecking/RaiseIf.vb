' Has the same five string parts as ApplyIf (element A by type and id, a Compare operator and
' element B), but Rule holds only one of these, in its RaiseIf property. Nothing here compares or
' validates the values.
Imports System.Xml.Serialization

Namespace RuleChecking
    ''' <summary>
    ''' The root name applies only when a RaiseIf is serialized on its own; as Rule's RaiseIf
    ''' property it is written under that property's element name.
    ''' </summary>
    <XmlRoot("RaiseIf")>
    Public Class RaiseIf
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
