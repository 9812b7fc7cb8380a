' Carries one row of rule-check results: the Rule and the process it belongs to, names for the
' process, process attribute, attribute object and base practice, an element id, and two prepared
' strings, one for the grid and one for the comment box. Each property only stores what the caller
' sets, and none derives its value from another. The name strings are therefore not refreshed when
' RelatedRule or RelatedProcess is changed.
Imports Torrelio.QuestTool.Assessment

Namespace RuleChecking
    Public Class RuleCheckFlexGridRow

        ''' <summary>
        ''' Holds references, not copies, of the Rule and the process, so later changes to those
        ''' objects show through this row.
        ''' </summary>
        Private relatedruleField As Torrelio.QuestTool.Rule
        Private processField As StandardTextsProcessDimension.Process
        Private CDField As StandardTextsCapabilityDimension.ProcessAttribObject
        Private processacrField As String
        Private processnameField As String
        Private processattributeField As String
        Private processattributeobjectField As String
        Private elementidField As String 'maybe rename it to primary or main id-> there might be more ids added
        Private basepracticeField As String 'Base Practice or Capability
        Private flexGridContentField As String 'contains the string to be integrated in flexGrid
        Private rtfBoxCommentField As String 'contains the text to be integrated on the right hand side in the rtfbox

        Public Property RelatedRule() As Torrelio.QuestTool.Rule
            Get
                Return Me.relatedruleField
            End Get
            Set(ByVal value As Torrelio.QuestTool.Rule)
                Me.relatedruleField = value
            End Set
        End Property

        Public Property RelatedProcess() As StandardTextsProcessDimension.Process
            Get
                Return Me.processField
            End Get
            Set(ByVal value As StandardTextsProcessDimension.Process)
                Me.processField = value
            End Set
        End Property

        Public Property ProcessAcr() As String
            Get
                Return Me.processacrField
            End Get
            Set(ByVal value As String)
                Me.processacrField = value
            End Set
        End Property

        Public Property ProcessName() As String
            Get
                Return Me.processnameField
            End Get
            Set(ByVal value As String)
                Me.processnameField = value
            End Set
        End Property

        ''' <summary>
        ''' Backed by processattributeField and holds only a name string, not the attribute object
        ''' itself.
        ''' </summary>
        Public Property ProcessAttributeName() As String
            Get
                Return Me.processattributeField
            End Get
            Set(ByVal value As String)
                Me.processattributeField = value
            End Set
        End Property


        Public Property ProcessAttributeObjectName() As String
            Get
                Return Me.processattributeobjectField
            End Get
            Set(ByVal value As String)
                Me.processattributeobjectField = value
            End Set
        End Property


        Public Property BasePracticeName() As String
            Get
                Return Me.basepracticeField
            End Get
            Set(ByVal value As String)
                Me.basepracticeField = value
            End Set
        End Property

        Public Property ElementID() As String
            Get
                Return Me.elementidField
            End Get
            Set(ByVal value As String)
                Me.elementidField = value
            End Set
        End Property

        ''' <summary>
        ''' The text is stored unchanged; this class applies no formatting for the grid or the
        ''' comment box.
        ''' </summary>
        Public Property FlexGridContent() As String
            Get
                Return Me.flexGridContentField
            End Get
            Set(ByVal value As String)
                Me.flexGridContentField = value
            End Set
        End Property

        Public Property RtfBoxComment() As String
            Get
                Return Me.rtfBoxCommentField
            End Get
            Set(ByVal value As String)
                Me.rtfBoxCommentField = value
            End Set
        End Property

    End Class
End Namespace
