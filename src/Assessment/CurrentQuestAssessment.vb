' Holds a loaded questionnaire assessment for XML serialization under the root element
' QuestAssessment. On top of the inherited settings it adds the file location, the rules list,
' advanced practices and per-environment flags. The location properties are marked XmlIgnore, so
' they stay out of the serialized file. AssessmentPathAdvanced recomputes the advanced
' configuration's full path from them on every read.
Namespace Assessment

    <System.Xml.Serialization.XmlRoot("QuestAssessment")> _
        Public Class CurrentQuestAssessment
        Inherits AssessmentFilesInfo.QuestAssessment

        Private assPath As String = "" 'The assessments main directory path
        <System.Xml.Serialization.XmlIgnore()> _
        Public Property AssessmentPath() As String
            Get
                Return assPath
            End Get
            Set(ByVal value As String)
                assPath = value
            End Set
        End Property

        Private assFileNameAdvanced As String = "" 'The Filename of the assessments advanced configuration
        <System.Xml.Serialization.XmlIgnore()> _
        Public Property FileNameAdvanced() As String
            Get
                Return assFileNameAdvanced
            End Get
            Set(ByVal value As String)
                assFileNameAdvanced = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the advanced file's path next to the main assessment file. For example,
        ''' AssessmentPath "Q\main.xml" with FileNameAdvanced "adv.xml" gives "Q\adv.xml". An empty
        ''' or unset AssessmentPath yields an empty string instead.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property AssessmentPathAdvanced() As String
            Get
                'The assessments main directory path
                Dim vAssMainDir As String = ""
                If Not String.IsNullOrEmpty(AssessmentPath) Then
                    vAssMainDir = System.IO.Path.GetDirectoryName(Me.AssessmentPath)
                    If Not vAssMainDir.EndsWith("\") Then
                        vAssMainDir = vAssMainDir & "\"
                    End If
                    vAssMainDir = vAssMainDir & Me.FileNameAdvanced
                End If
                Return vAssMainDir
            End Get
        End Property

        Private assRules As List(Of Rule)
        Public Property AssessmentRules() As List(Of Rule)
            Get
                Return assRules
            End Get
            Set(ByVal value As List(Of Rule))
                assRules = value
            End Set
        End Property

        ''' <summary>
        ''' Advanced practices of the questionnaire, if it has them.
        ''' </summary>
        Public Property AdvancedPractices As AdvancedPractices02.AdvancedPractices

        Private assSpecEnvironments As Boolean()
        Public Property SpecificRuleEnvironments() As Boolean()
            Get
                Return assSpecEnvironments
            End Get
            Set(ByVal value As Boolean())
                assSpecEnvironments = value
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor to create the object while
        ''' reading the file.
        ''' </summary>
        Public Sub New()

        End Sub

    End Class

End Namespace
