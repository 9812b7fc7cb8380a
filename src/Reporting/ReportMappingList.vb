' Keeps ReportMappingEntry values by string key and moves them to and from XML, one
' ReportMappingListEntry element per key. It also supports runtime serialization. For that, it
' stores the entry type rather than the serializer, and rebuilds the serializer when the object is
' restored. Both constructors set HashtableSerializer, which WriteXml and ReadXml depend on.
Option Explicit On
Option Strict On

Imports Torrelio.QuestTool.Assessment
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters
Imports System.Xml.Serialization


Namespace Reporting
    <Serializable()> Public Class ReportMappingList
        Inherits SerializableHashtableDictionary

#Region "Constructors"

        Public Sub New()                 'constructors
            HashtableSerializer = New XmlSerializer(GetType(ReportMappingListEntry))
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            If (info Is Nothing) Then
                Throw New ArgumentNullException("info")
            End If

            ' Rebuilds the serializer from the Type that GetObjectData stored under
            ' "hashtableSerializer".
            HashtableSerializer = New XmlSerializer(CType(info.GetValue("hashtableSerializer",
              GetType(Type)), Type))
        End Sub

#End Region

#Region "Serialization/Deserialization"

        Private HashtableSerializer As XmlSerializer

        <System.Security.Permissions.SecurityPermission(
         System.Security.Permissions.SecurityAction.Demand,
         SerializationFormatter:=True)>
  Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            If info Is Nothing Then
                Throw New ArgumentNullException("info")
            End If
            ' Stores the entry Type so the deserialization constructor can create a matching
            ' XmlSerializer from it.
            info.AddValue("hashtableSerializer", GetType(ReportMappingListEntry))
            MyBase.GetObjectData(info, context)
        End Sub

        Public Overrides Sub WriteXml(ByVal writer As System.Xml.XmlWriter)
            Dim key As String
            Dim keyValuePair As ReportMappingListEntry

            For Each key In Me.Keys()

                keyValuePair = New ReportMappingListEntry
                keyValuePair.Key = key
                ' Each stored value must be a ReportMappingEntry, or CType throws here.
                keyValuePair.Value = CType(Me(key), ReportMappingEntry)

                ' Writes each pair as its own ReportMappingListEntry element inside the writer's
                ' current element.
                HashtableSerializer.Serialize(writer, keyValuePair)
            Next
        End Sub

        Public Overrides Sub ReadXml(ByVal reader As System.Xml.XmlReader)
            Dim keyValuePair As ReportMappingListEntry

            If (reader Is Nothing) Then Return

            '' -1 if empty element make a forward and return
            If reader.IsEmptyElement Then
                reader.Read()
                Exit Sub
            End If
            '' -2 after reading the report informations there should not be an EndElement
            reader.Read()
            reader.MoveToContent()

            '' -5 regular case, until EOF (end of file) or the length of the quest tool report details 
            '' -5.1 get the complete element ReportMappingListEntry
            While (Not reader.EOF AndAlso reader.Name = "ReportMappingListEntry")
                '' -5.2 process this element
                keyValuePair = DirectCast(HashtableSerializer.Deserialize(reader), ReportMappingListEntry)
                Me.Add(keyValuePair.Key, keyValuePair.Value)

                '' -5.3 read next element 
                reader.MoveToContent()
            End While

            ' Consumes the wrapper's end tag so the outer reader continues after this element.
            reader.ReadEndElement()
        End Sub

#End Region

    End Class


    ''' <summary>
    ''' A plain key/value pair with a public parameterless constructor and read/write properties,
    ''' which is the shape XmlSerializer needs to write and read each dictionary entry.
    ''' </summary>
    Public Class ReportMappingListEntry

        Private RMLEkey As String
        Private RMLEvalue As ReportMappingEntry


        Public Sub New()
        End Sub

        Public Property Key() As String
            Get
                Return RMLEkey
            End Get
            Set(ByVal value As String)
                RMLEkey = value
            End Set
        End Property

        Public Property Value() As ReportMappingEntry
            Get
                Return RMLEvalue
            End Get
            Set(ByVal value As ReportMappingEntry)
                RMLEvalue = value
            End Set
        End Property
    End Class
End Namespace
