Namespace Constants
Public NotInheritable Class ControlItemConstants

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''' mostly in Fullscreen Mode '''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' height used for displaying Charts on Fullscreen
    Private Shared pFlexGridChartsHeight As Integer
    Private Shared pGroupBoxLegendHeight As Integer

    Private Sub New()
        ' Prevent instance of this Class
    End Sub

    ''' <summary>
    ''' Shared across the whole application, so one value serves every form; it is 0 until some
    ''' caller assigns it.
    ''' </summary>
    Public Shared Property GroupBoxLegendHeight As Integer
        Get
            Return pGroupBoxLegendHeight
        End Get
        Set(value As Integer)
            pGroupBoxLegendHeight = value
        End Set
    End Property
End Class
End Namespace
