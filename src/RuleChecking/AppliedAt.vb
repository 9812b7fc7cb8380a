' Stores as strings how one rule stands for one process: the process id, a comment, the Ignored
' and Applicable values, a status and a user status; Rule keeps a list of these in AppliedAtList.
' The class does no parsing or checks.
Imports System.Xml.Serialization

Namespace RuleChecking
    ''' <summary>
    ''' The root name takes effect only when an AppliedAt is serialized as the document root; inside
    ''' Rule.AppliedAtList the element name is decided by how that list is serialized.
    ''' </summary>
    <XmlRoot("AppliedAts")>
    Public Class AppliedAt

        Private processIDField As String
        Private commentField As String
        Private ignoredField As String
        Private applicableField As String
        Private statusField As String
        Private userStatusField As String

        Public Property ProcessID() As String
            Get
                Return Me.processIDField
            End Get
            Set(ByVal value As String)
                Me.processIDField = value
            End Set
        End Property

        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set(ByVal value As String)
                Me.commentField = value
            End Set
        End Property

        Public Property Ignored() As String
            Get
                Return Me.ignoredField
            End Get
            Set(ByVal value As String)
                Me.ignoredField = value
            End Set
        End Property

        Public Property Applicable() As String
            Get
                Return Me.applicableField
            End Get
            Set(ByVal value As String)
                Me.applicableField = value
            End Set
        End Property

        Public Property Status() As String
            Get
                Return Me.statusField
            End Get
            Set(ByVal value As String)
                Me.statusField = value
            End Set
        End Property


        Public Property UserStatus() As String
            Get
                Return Me.userStatusField
            End Get
            Set(ByVal value As String)
                Me.userStatusField = value
            End Set
        End Property
    End Class
End Namespace
