Option Strict On
Namespace Exceptions
''' <summary>
''' Exception type indicating annupported AssessmentType 
''' AssessmentTypes than SubProcess or SubProcAttEval are currently not supported!
''' </summary>
Public Class InvalidAssessmentException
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

Namespace Exceptions

''' <summary>
''' Thrown when a version cannot be read. It carries only a message, with no inner exception.
''' </summary>
Public Class InvalidVersionException
    Inherits Exception


    Public Sub New()
    End Sub
    ''' <summary>
    ''' Exception for invalid version reading.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class


End Namespace
