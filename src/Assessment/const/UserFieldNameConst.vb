Namespace Assessment.[const]

    ''' <summary>
    ''' Ids of the user fields that the tool fills in itself to keep the state of a process. They
    ''' do not count when the completeness of a process is checked.
    ''' </summary>
    Public NotInheritable Class UserFieldNameConst

        Public Const Assessed As String = "assessed"
        Public Const AssessedOrder As String = "assessedOrder"
        Public Const Answered As String = "answered"
        Public Const Instances As String = "instances"
        Public Const CLmax As String = "CLmax"
        Public Const CLreached As String = "CLreached"
        Public Const NotApplicable As String = "NotApplicable"
        Public Const NotClear As String = "NotClear"
        Public Const NotRateable As String = "NotRateable"
        Public Const LastChangedDate As String = "LastChangedDate"
        Public Const RatingPercentPractice As String = "ratingPercentPractice"
        Public Const RatingPercentP As String = "RatingPercentP"

        Private Sub New()
        End Sub

    End Class

End Namespace
