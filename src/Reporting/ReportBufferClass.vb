' Holds a heading and a buffered string as two settable properties, both starting empty, with no
' processing of its own.
Namespace Reporting
Public Class ReportBufferClass

    Private RBCCurrentHeading As String = ""
    Private RBCBufferedString As String = ""

    Public Property CurrentHeading() As String
        Get
            Return RBCCurrentHeading
        End Get
        Set(ByVal value As String)
            RBCCurrentHeading = value
        End Set
    End Property

    Public Property BufferedString() As String
        Get
            Return RBCBufferedString
        End Get
        Set(ByVal value As String)
            RBCBufferedString = value
        End Set
    End Property

    Public Sub New()

    End Sub

End Class
End Namespace
