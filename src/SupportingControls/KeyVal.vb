' Pairs an integer Key with a string Value, settable through either constructor or the properties.
Namespace SupportingControls
Public Class KeyVal

    Private _Key As Integer
    Private _Value As String

    ''' <summary>
    ''' Leaves Key at 0 and Value at Nothing until they are set.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal key As Integer, ByVal value As String)
        Me.Key = key
        Me.Value = value
    End Sub

    Public Property Key() As Integer
        Get
            Return _Key
        End Get
        Set(ByVal value As Integer)
            _Key = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property

End Class
End Namespace
