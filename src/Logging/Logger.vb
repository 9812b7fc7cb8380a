Imports log4net

Namespace Logging

    ''' <summary>
    ''' Static class which can be used to create a logger
    ''' </summary>
    Public NotInheritable Class Logger


        ''' <summary>
        ''' Contructor of Logger. Private, so the class is static
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Creates  a new instance of the log4net-Logger. Should be used for every non static class.
        ''' </summary>
        ''' <param name="loggedObject">current Instance to log</param>
        ''' <returns>new logger</returns>
        Public Shared Function log(ByRef loggedObject As Object) As ILog
            ' The ByRef argument is never reassigned. A Nothing object yields the logger named by
            ' the assembly prefix alone.
            If Not IsNothing(loggedObject) Then
                Return log(loggedObject.GetType)
            End If
            Return log(CType(Nothing, Type))
        End Function

        ''' <summary>
        ''' Creates  a new instance of the log4net-Logger. Should be used for every static class.
        ''' </summary>
        ''' <param name="objectType">Type of the object to be logged</param>
        ''' <returns>new logger</returns>
        Public Shared Function log(ByVal objectType As Type) As ILog
            Dim logname As String = ""
            Try
                ' If the assembly name cannot be read, the error is ignored and the name is just
                ' the type name, without the colon.
                logname = My.Application.Info.AssemblyName & ":"
            Catch ex As Exception

            End Try
            If Not IsNothing(objectType) Then
                ' For example, assembly "App" and type GuiLanguage give the logger name
                ' "App:GuiLanguage".
                logname &= objectType.Name
            End If
            Return LogManager.GetLogger(logname)
        End Function
    End Class

End Namespace
