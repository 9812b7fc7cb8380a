''' <summary>
''' Ids of the layout areas that frame every process, and the user value ids of the three
''' fill-in check boxes (not clear, not applicable, not rateable).
''' </summary>
Public NotInheritable Class LayoutTagMasks

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property GqId As String = "StyleDefinitions.GQ"
    Public Shared ReadOnly Property PdId As String = "StyleDefinitions.PD"
    Public Shared ReadOnly Property AnyPdId As String = "AnyPD.PD"

    Public Shared ReadOnly Property RateableNotClear As String = "NotClear"
    Public Shared ReadOnly Property Rateable As String = "NotApplicable"
    Public Shared ReadOnly Property NotRateable As String = "NotRateable"

End Class
