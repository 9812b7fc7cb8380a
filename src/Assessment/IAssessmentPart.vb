Namespace Assessment

    ''' <summary>
    ''' Header of every questionnaire part: the tool that wrote it and the lowest tool version
    ''' that may open it.
    ''' </summary>
    Public Interface IAssessmentPart
        ReadOnly Property MinToolVersion As String
        ReadOnly Property ToolAssemblyName As String
    End Interface

    ''' <summary>
    ''' Base of the questionnaire parts, holding the IAssessmentPart header.
    ''' </summary>
    Public MustInherit Class AssessmentPart
        Implements IAssessmentPart

        ''' <summary>
        ''' Lowest tool version (e.g. "3.0.0") that may open this part; empty for any.
        ''' </summary>
        Public Property MinToolVersion As String Implements IAssessmentPart.MinToolVersion

        ''' <summary>
        ''' Assembly name of the tool this part belongs to.
        ''' </summary>
        Public Property ToolAssemblyName As String Implements IAssessmentPart.ToolAssemblyName
    End Class

End Namespace
