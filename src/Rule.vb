' Models one rule of the rule checking as XmlSerializer reads and writes it: identity, type and
' rule set, English and German texts, scope, precondition, ApplyIf conditions, one RaiseIf
' condition, the affected element and per-process AppliedAt results. Almost every value is stored
' as a string, and no member checks or converts it. NameX, ExplanationX and AdditionalInformationX
' pick the German or the English text based on AssessmentConfiguration.CurrentAssessmentLanguageId
' at the moment they are called.
Imports System.Xml.Serialization
Imports Torrelio.QuestTool.RuleChecking

''' <summary>
''' XML element names come from the public property names such as ID, Type and NameEN, not from the
''' private fields, so renaming a property changes the format that is read and written; XmlRoot
''' applies when a Rule is the document root.
''' </summary>
<XmlRoot("Rules")>
Public Class Rule
    Private ruleIDField As String
    Private ruleTypeField As String
    Private nameENField As String
    Private nameDEField As String
    Private scopeField As String 'QuestToolScope
    ''' <summary>
    ''' XmlSerializer does not serialize private fields anyway; it is the XmlIgnore on the ScopeList
    ''' property that keeps the list out of the XML.
    ''' </summary>
    <XmlIgnore>
    Private scopeListfield As SortedList(Of Integer, String)
    Private preconditionCLminField As String 'Integer
    Private applyIfsField As List(Of Torrelio.QuestTool.RuleChecking.ApplyIf)
    Private raiseifField As Torrelio.QuestTool.RuleChecking.RaiseIf 'einzelner Operator
    Private affectedProcessElementField As String 'enum mit der liste der Battence und Com types; Compliance Type plus processElementID

    Private ExplanationENField As String
    Private ExplanationDEField As String

    Private dateField As String
    Private setField As String 'Integer

    Private appliedAtListField As List(Of Torrelio.QuestTool.RuleChecking.AppliedAt)

    Private determinableField As String 'Boolean

    Private additionalInformationENField As String
    Private additionalInformationDEField As String

    Public Property ID() As String
        Get
            Return Me.ruleIDField
        End Get
        Set(ByVal value As String)
            Me.ruleIDField = value
        End Set
    End Property

    Public Property Type() As String
        Get
            Return Me.ruleTypeField
        End Get
        Set(ByVal value As String)
            Me.ruleTypeField = value
        End Set
    End Property

    Public Property NameEN() As String
        Get
            Return Me.nameENField
        End Get
        Set(ByVal value As String)
            Me.nameENField = value
        End Set
    End Property

    Public Property NameDE() As String
        Get
            Return Me.nameDEField
        End Get
        Set(ByVal value As String)
            Me.nameDEField = value
        End Set
    End Property

    ''' <summary>
    ''' Returns German text only for exactly "de-DE" or "de-AT", and English for any other id,
    ''' including other German variants. An empty German name is returned as it is, with no
    ''' fallback. Being a function rather than a property, it is not serialized.
    ''' </summary>
    Public Function NameX() As String
        'Not an attribute, used for Handling language issues
        If AssessmentConfiguration.CurrentAssessmentLanguageId = "de-DE" Or AssessmentConfiguration.CurrentAssessmentLanguageId = "de-AT" Then
            Return Me.nameDEField
        Else
            Return Me.nameENField
        End If
    End Function

    Public Property PreconditionCLmin() As String
        Get
            Return Me.preconditionCLminField
        End Get
        Set(ByVal value As String)
            Me.preconditionCLminField = value
        End Set
    End Property


    Public Property Scope() As String
        Get
            Return Me.scopeField
        End Get
        Set(ByVal value As String)
            Me.scopeField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer cannot handle IDictionary types such as SortedList, so without this attribute
    ''' creating a serializer for Rule would fail; ScopeList is therefore never read from XML and
    ''' stays Nothing until code sets it.
    ''' </summary>
    <XmlIgnore>
    Public Property ScopeList() As SortedList(Of Integer, String)
        Get
            Return Me.scopeListfield
        End Get
        Set(ByVal value As SortedList(Of Integer, String))
            Me.scopeListfield = value
        End Set
    End Property

    ''' <summary>
    ''' Rule never creates this list itself, so it is Nothing until it is assigned.
    ''' </summary>
    Public Property ApplyIfsList() As List(Of Torrelio.QuestTool.RuleChecking.ApplyIf)
        Get
            Return Me.applyIfsField
        End Get
        Set(ByVal value As List(Of Torrelio.QuestTool.RuleChecking.ApplyIf))
            Me.applyIfsField = value
        End Set
    End Property


    ''' <summary>
    ''' A single condition, unlike the list in ApplyIfsList.
    ''' </summary>
    Public Property RaiseIf() As Torrelio.QuestTool.RuleChecking.RaiseIf
        Get
            Return Me.raiseifField
        End Get
        Set(ByVal value As Torrelio.QuestTool.RuleChecking.RaiseIf)
            Me.raiseifField = value
        End Set
    End Property
    Public Property AffectedProcessElement() As String
        Get
            Return Me.affectedProcessElementField
        End Get
        Set(ByVal value As String)
            Me.affectedProcessElementField = value
        End Set
    End Property

    Public Property ExplanationEN() As String
        Get
            Return Me.ExplanationENField
        End Get
        Set(ByVal value As String)
            Me.ExplanationENField = value
        End Set
    End Property

    Public Property ExplanationDE() As String
        Get
            Return Me.ExplanationDEField
        End Get
        Set(ByVal value As String)
            Me.ExplanationDEField = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same language choice as NameX: German only for "de-DE" or "de-AT", English
    ''' otherwise.
    ''' </summary>
    Public Function ExplanationX() As String
        'Not an attribute, used for Handling language issues
        If AssessmentConfiguration.CurrentAssessmentLanguageId = "de-DE" Or AssessmentConfiguration.CurrentAssessmentLanguageId = "de-AT" Then
            Return Me.ExplanationDEField
        Else
            Return Me.ExplanationENField
        End If
    End Function

    Public Property LastChangedDate() As String
        Get
            Return Me.dateField
        End Get
        Set(ByVal value As String)
            Me.dateField = value
        End Set
    End Property

    Public Property RuleSet() As String
        Get
            Return Me.setField
        End Get
        Set(ByVal value As String)
            Me.setField = value
        End Set
    End Property

    ''' <summary>
    ''' One AppliedAt entry per process; like ApplyIfsList, it is not created by Rule and is Nothing
    ''' until assigned.
    ''' </summary>
    Public Property AppliedAtList() As List(Of Torrelio.QuestTool.RuleChecking.AppliedAt)
        Get
            Return Me.appliedAtListField
        End Get
        Set(ByVal value As List(Of Torrelio.QuestTool.RuleChecking.AppliedAt))
            Me.appliedAtListField = value
        End Set
    End Property

    Public Property Determinable() As String
        Get
            Return Me.determinableField
        End Get
        Set(ByVal value As String)
            Me.determinableField = value
        End Set
    End Property

    Public Property AdditionalInformationEN() As String
        Get
            Return Me.additionalInformationENField
        End Get
        Set(ByVal value As String)
            Me.additionalInformationENField = value
        End Set
    End Property

    Public Property AdditionalInformationDE() As String
        Get
            Return Me.additionalInformationDEField
        End Get
        Set(ByVal value As String)
            Me.additionalInformationDEField = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same language choice as NameX, here for the additional information text.
    ''' </summary>
    Public Function AdditionalInformationX() As String
        'Not an attribute, used for Handling language issues
        If AssessmentConfiguration.CurrentAssessmentLanguageId = "de-DE" Or AssessmentConfiguration.CurrentAssessmentLanguageId = "de-AT" Then
            Return Me.additionalInformationDEField
        Else
            Return Me.additionalInformationENField
        End If
    End Function
End Class
