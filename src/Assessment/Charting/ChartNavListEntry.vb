' Immutable entry for a chart navigation list: the display text, group id and chart id are fixed
' by the constructor and can only be read afterwards, and isNode reports whether the group id
' marks the entry as a node.
Namespace Assessment.Charting

    Public Class ChartNavListEntry
        Private CNLETextToDisplay As String
        Private CNLEGroupId As String
        Private CNLEChartId As String

        Public ReadOnly Property TextToDisplay() As String
            Get
                Return CNLETextToDisplay
            End Get
        End Property

        Public ReadOnly Property GroupId() As String
            Get
                Return CNLEGroupId
            End Get
        End Property

        Public ReadOnly Property ChartId() As String
            Get
                Return CNLEChartId
            End Get
        End Property

        Public Sub New(ByVal textToDisplay As String, ByVal groupId As String, ByVal chartId As String)
            CNLETextToDisplay = textToDisplay
            CNLEGroupId = groupId
            CNLEChartId = chartId
        End Sub

        Public Function isNode() As Boolean
            Dim result As Boolean = False

            ' Exact, case-sensitive match, so "node" or " Node" gives False; a GroupId of Nothing
            ' throws NullReferenceException here, since the constructor stores whatever it is
            ' given.
            If GroupId.Equals("Node") Then
                result = True
            End If

            Return result

        End Function

    End Class

End Namespace
