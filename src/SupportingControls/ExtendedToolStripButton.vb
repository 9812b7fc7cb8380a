' A ToolStripButton carrying its own sorted list of string key/value parameters. The list is
' created empty in the constructor, so CustomParams is never Nothing.
Namespace SupportingControls
Public Class ExtendedToolStripButton
    Inherits ToolStripButton

    Private pCustomParams As SortedList(Of String, String)

    Public Sub New()
        MyBase.New()

        pCustomParams = New SortedList(Of String, String)

    End Sub

    Public ReadOnly Property CustomParams As SortedList(Of String, String)
        Get
            Return pCustomParams
        End Get
    End Property
End Class
End Namespace
