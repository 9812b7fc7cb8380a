Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

Namespace Assessment

    ''' <summary>
    ''' Hashtable that XmlSerializer can write and read: each key/value pair is one entry element
    ''' (a class with Key and Value properties) inside the element of the property holding it.
    ''' </summary>
    <Serializable()> _
    Public Class SerializableHashtableDictionary
        Inherits Hashtable
        Implements IXmlSerializable

        ''' <summary>
        ''' Writes and reads one entry element.
        ''' </summary>
        Protected HashtableSerializer As XmlSerializer
        Private entryType As Type

        Private Shared ReadOnly entrySerializers As New Dictionary(Of Type, XmlSerializer)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' For a dictionary whose pairs are written as entryType elements.
        ''' </summary>
        Protected Sub New(ByVal entryType As Type)
            Me.entryType = entryType
            SyncLock entrySerializers
                If Not entrySerializers.TryGetValue(entryType, HashtableSerializer) Then
                    HashtableSerializer = New XmlSerializer(entryType)
                    entrySerializers.Add(entryType, HashtableSerializer)
                End If
            End SyncLock
        End Sub

        'für Remoting: BinarySerialisierung
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes every pair as one entry element.
        ''' </summary>
        Public Overridable Sub WriteXml(ByVal writer As XmlWriter) Implements IXmlSerializable.WriteXml
            Dim noNamespaces As New XmlSerializerNamespaces()
            noNamespaces.Add("", "")
            For Each key As String In Keys
                Dim entry As Object = Activator.CreateInstance(entryType)
                entry.Key = key
                entry.Value = Me(key)
                HashtableSerializer.Serialize(writer, entry, noNamespaces)
            Next
        End Sub

        ''' <summary>
        ''' Reads the entry elements and consumes the end element of the dictionary.
        ''' </summary>
        Public Overridable Sub ReadXml(ByVal reader As XmlReader) Implements IXmlSerializable.ReadXml
            If reader.IsEmptyElement Then
                reader.Read()
                Return
            End If
            reader.Read()
            reader.MoveToContent()
            While reader.NodeType = XmlNodeType.Element AndAlso HashtableSerializer.CanDeserialize(reader)
                Dim entry As Object = HashtableSerializer.Deserialize(reader)
                Add(entry.Key, entry.Value)
                reader.MoveToContent()
            End While
            reader.ReadEndElement()
        End Sub
    End Class

    ''' <summary>
    ''' String-keyed dictionary of TValue whose pairs are written as TEntry elements.
    ''' </summary>
    <Serializable()> _
    Public Class SerializableHashtableDictionary(Of TValue, TEntry As {DictionaryListEntry(Of TValue), New})
        Inherits SerializableHashtableDictionary

        Public Sub New()
            MyBase.New(GetType(TEntry))
        End Sub

        Default Public Shadows Property Item(ByVal key As Object) As TValue
            Get
                Return CType(MyBase.Item(key), TValue)
            End Get
            Set(ByVal value As TValue)
                MyBase.Item(key) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Key and value of one dictionary pair as written to XML.
    ''' </summary>
    Public Class DictionaryListEntry(Of TValue)
        Public Property Key As String
        Public Property Value As TValue
    End Class

End Namespace
