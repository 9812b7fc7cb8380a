' Describes one hierarchy level used in charting: an acronym, a display name and a list of the
' processes it contains. The constructor sets both strings to empty and creates the list, so
' callers can read the strings or add to ContainedHierarchyProcesses straight away.
' getHierarchyFullName joins the two strings for display.
Namespace Assessment.Charting

    Public Class ChartHierarchyItem

        Private CHIHierarchyAcr As String
        Private CHIHierarchyName As String

        Private CHIContainedHierarchyProcessList As ArrayList

        Public Property HierarchyAcr() As String
            Get
                Return CHIHierarchyAcr
            End Get
            Set(ByVal value As String)
                CHIHierarchyAcr = value
            End Set
        End Property

        Public Property HierarchyName() As String
            Get
                Return CHIHierarchyName
            End Get
            Set(ByVal value As String)
                CHIHierarchyName = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the internal list itself, so items added through it change this object; only the
        ''' reference cannot be replaced.
        ''' </summary>
        Public ReadOnly Property ContainedHierarchyProcesses() As ArrayList
            Get
                Return CHIContainedHierarchyProcessList
            End Get
        End Property

        Public Sub New()
            CHIContainedHierarchyProcessList = New ArrayList
            CHIHierarchyName = ""
            CHIHierarchyAcr = ""
        End Sub

        Public Function getHierarchyFullName() As String

            Dim myHierarchyName As String = ""

            ' Example: acronym "P1" and name "Planning" give "P1 Planning"; with both left empty
            ' the result is a single space, not an empty string.
            myHierarchyName = HierarchyAcr & " " & HierarchyName


            Return myHierarchyName

        End Function

    End Class

End Namespace
