Namespace SupportingControls
    ''' <summary>A label used purely for tagging purposes</summary>
    Public Class SuperLabel
        Inherits Label

#Region "Member Variables"
        ''' <summary>Purely for tagging purposes - it can hold anything I choose it to</summary>
        Private pSpecialKey As String = ""

#End Region


#Region "Properties"
        ''' <summary>
        ''' Returns an empty string until first assigned.
        ''' </summary>
        Public Property SpecialKey() As String
            Get
                Return pSpecialKey
            End Get
            Set(value As String)
                ' Stored without a check, so setting Nothing makes the getter return Nothing, not
                ' an empty string.
                pSpecialKey = value
            End Set
        End Property
#End Region


    End Class
End Namespace
