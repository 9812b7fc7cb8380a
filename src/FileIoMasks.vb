''' <summary>
''' Name parts that mark what an id or a file stands for.
''' </summary>
Public NotInheritable Class FileIoMasks

    Private Shared _Instance As New FileIoMasks

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Instance As FileIoMasks
        Get
            Return _Instance
        End Get
    End Property

    ''' <summary>
    ''' The end of every general question id, e.g. "Company.GQ".
    ''' </summary>
    Public ReadOnly Property GqExtension As String
        Get
            Return ".GQ"
        End Get
    End Property

End Class
