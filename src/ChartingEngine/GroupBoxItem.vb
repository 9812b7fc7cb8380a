Namespace ChartingEngine

    ''' <summary>
    ''' One chart legend entry: an acronym, its explanation and the colours it is drawn with. Both
    ''' colours are Color.Empty until set.
    ''' </summary>
    Public Class GroupBoxItem

        Private pId As Integer
        Private pAcronym As String
        Private pExplanation As String
        Private pForeColor As Color
        Private pBackColor As Color

        ''' <summary>
        ''' Leaves every field at its default, so a new entry has Id 0, and Nothing for Acronym and
        ''' Explanation, until the setters run.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stored as given with no range or uniqueness check, so nothing here stops two entries
        ''' sharing an Id.
        ''' </summary>
        Public Property Id() As Integer
            Get
                Return pId
            End Get
            Set(ByVal value As Integer)
                pId = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts Nothing or an empty string unchanged; no default text is substituted.
        ''' </summary>
        Public Property Acronym() As String
            Get
                Return pAcronym
            End Get
            Set(ByVal value As String)
                pAcronym = value
            End Set
        End Property

        ''' <summary>
        ''' Like Acronym, this is stored verbatim, with no length limit or trimming.
        ''' </summary>
        Public Property Explanation() As String
            Get
                Return pExplanation
            End Get
            Set(ByVal value As String)
                pExplanation = value
            End Set
        End Property

        ''' <summary>
        ''' No check ties ForeColor to BackColor, so both may hold the same colour.
        ''' </summary>
        Public Property ForeColor() As Color
            Get
                Return pForeColor
            End Get
            Set(ByVal value As Color)
                pForeColor = value
            End Set
        End Property

        Public Property BackColor() As Color
            Get
                Return pBackColor
            End Get
            Set(ByVal value As Color)
                pBackColor = value
            End Set
        End Property

    End Class

End Namespace
