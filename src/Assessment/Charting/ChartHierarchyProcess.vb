' Records the chart state of one process: whether it has been rated, whether it is selected, and
' its id. The constructor starts both flags at False and every string at empty, so a fresh
' instance reads as an unrated, unselected process with an empty id rather than Nothing.
Namespace Assessment.Charting

    Public Class ChartHierarchyProcess

        Private CHPProcessName As String
        Private CHPProcessAcr As String

        Private CHPIsRated As Boolean
        Private CHPIsSelected As Boolean
        Private CHPProcessId As String

        Public Property IsRated() As Boolean
            Get
                Return CHPIsRated
            End Get
            Set(ByVal value As Boolean)
                CHPIsRated = value
            End Set
        End Property


        Public Property IsSelected() As Boolean
            Get
                Return CHPIsSelected
            End Get
            Set(ByVal value As Boolean)
                CHPIsSelected = value
            End Set
        End Property

        Public Property ProcessId() As String
            Get
                Return CHPProcessId
            End Get
            Set(ByVal value As String)
                CHPProcessId = value
            End Set
        End Property

        Public Sub New()
            CHPIsRated = False
            CHPIsSelected = False
            CHPProcessAcr = ""
            CHPProcessName = ""
            CHPProcessId = ""
        End Sub

    End Class

End Namespace
