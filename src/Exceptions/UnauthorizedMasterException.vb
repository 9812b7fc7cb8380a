Option Strict On
Namespace Exceptions
''' <summary>
''' Exception type indicating a mastertype which is beyond acceptable values 
''' </summary>
Public Class UnauthorizedMasterException
    Inherits Exception


    ''' <summary>
    ''' Without a message, the base Exception supplies its default text.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Exception for invalid document type.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
End Namespace
