' Groups a list of series (an untyped ArrayList) with a name and a label text; the list is created
' once in the constructor and handed out by reference, so callers add and remove entries on it
' directly.
Namespace ChartingEngine
Public Class SeriesSet
    Public Sub New()
        setSeries = New ArrayList()
    End Sub

    Private setSeries As ArrayList
    Private setName As String
    Private setLabel As String

    Public Property Name() As String
        Get
            Return setName
        End Get
        Set(ByVal Value As String)
            setName = Value
        End Set
    End Property

    Public ReadOnly Property SeriesList() As ArrayList
        Get
            Return setSeries
        End Get
    End Property

    Public Property LabelText() As String
        Get
            Return setLabel
        End Get
        Set(ByVal Value As String)
            setLabel = Value
        End Set
    End Property
End Class
End Namespace
