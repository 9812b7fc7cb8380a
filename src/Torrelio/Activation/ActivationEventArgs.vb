Namespace Global.Torrelio.Activation

    ''' <summary>
    ''' Carries the rights of a successful activation, one feature name per entry, as the licence
    ''' holds them.
    ''' </summary>
    Public Class ActivationEventArgs
        Inherits EventArgs

        Private _Rights() As String

        Public Sub New(ByVal rights() As String)
            _Rights = rights
        End Sub

        Public ReadOnly Property Rights() As String()
            Get
                Return _Rights
            End Get
        End Property
    End Class

End Namespace
