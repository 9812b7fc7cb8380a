Namespace Languages

    ''' <summary>
    ''' This class represents a gui language which is supported by quest tool
    ''' </summary>
    <Serializable()> _
    Public Class GuiLanguage
        Implements IGuiLanguage

        Private langName As String
        ''' <summary>
        ''' A name for this language in this language. This name is shown in the assessment for the user.
        ''' </summary>
        Public Property Name As String Implements IGuiLanguage.Name
            Get
                Return langName
            End Get
            Set(ByVal value As String)
                langName = value
            End Set
        End Property

        Private langId As String
        ''' <summary>
        ''' the id to store for this language
        ''' </summary>
        Property GuiLanguageId As String Implements IGuiLanguage.GuiLanguageId
            Get
                Return langId
            End Get
            Set(ByVal value As String)
                langId = value
            End Set
        End Property

        Private langShortId As String
        ''' <summary>
        ''' The string which will be used to store the language in documents like CAR and MAR
        ''' </summary>
        Property GuiLanguageShortId As String Implements IGuiLanguage.GuiLanguageShortId
            Get
                Return langShortId
            End Get
            Set(ByVal value As String)
                langShortId = value
            End Set
        End Property

        Private langFoldername As String
        ''' <summary>
        ''' The name of the foldername in the assessments folder which contains this gui language.
        ''' </summary>
        Property FolderName As String Implements IGuiLanguage.FolderName
            Get
                Return langFoldername
            End Get
            Set(ByVal value As String)
                langFoldername = value
            End Set
        End Property

        Private langNotes As Torrelio.QuestTool.ToolSettings.Notes
        ''' <summary>
        ''' Notes which belongs to this language
        ''' </summary>
        Property Notes As Torrelio.QuestTool.ToolSettings.Notes Implements IGuiLanguage.Notes
            Get
                Return langNotes
            End Get
            Set(ByVal value As Torrelio.QuestTool.ToolSettings.Notes)
                langNotes = value
            End Set
        End Property

        Private langDesc As Torrelio.QuestTool.ToolSettings.Descriptions
        ''' <summary>
        ''' Descriptions which belongs to this language
        ''' </summary>
        Property Descriptions As Torrelio.QuestTool.ToolSettings.Descriptions Implements IGuiLanguage.Descriptions
            Get
                Return langDesc
            End Get
            Set(ByVal value As Torrelio.QuestTool.ToolSettings.Descriptions)
                langDesc = value
            End Set
        End Property

        Private langWordDenotation As Integer
        ''' <summary>
        ''' The current number which denotates this language
        ''' </summary>
        Property WordDenotation As Integer Implements IGuiLanguage.WordDenotation
            Get
                Return langWordDenotation
            End Get
            Set(ByVal value As Integer)
                langWordDenotation = value
            End Set
        End Property

        ''' <summary>
        ''' This property does not implement IGuiLanguage, so it is reachable only through the
        ''' GuiLanguage type.
        ''' </summary>
        Private langToolInfoButtonText As String
        ''' <summary>
        ''' localized text for the tool info button
        ''' </summary>
        Property ToolInfoButtonText As String
            Get
                Return langToolInfoButtonText
            End Get
            Set(ByVal value As String)
                langToolInfoButtonText = value
            End Set
        End Property

        Private langSpecificNames As Torrelio.QuestTool.Assessment.Languages.LanguageDependentTextsDictionary
        ''' <summary>
        ''' Localized names for kind of assessments
        ''' </summary>
        Property LanguageSpecificNames As Torrelio.QuestTool.Assessment.Languages.LanguageDependentTextsDictionary Implements IGuiLanguage.LanguageSpecificNames
            Get
                Return langSpecificNames
            End Get
            Set(ByVal value As Torrelio.QuestTool.Assessment.Languages.LanguageDependentTextsDictionary)
                langSpecificNames = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' This class contains all languages which are supported by quest tool and save them in a key-value-pair.
    ''' </summary>
    <Serializable()> _
    Public Class GuiLanguagesDictionary
        Inherits Torrelio.QuestTool.Assessment.SerializableHashtableDictionary

        ''' <summary>
        ''' Shadows hides the base-class member of the same name. Code in the base class keeps using
        ''' its own member, not this one.
        ''' </summary>
        Private Shadows HashtableSerializer As System.Xml.Serialization.XmlSerializer
        ''' <summary>
        ''' Constructor of HashtableDictionary
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' The serializer is bound to GuiLanguagesListEntry, so the XML methods below handle
            ' only GuiLanguage values with string keys.
            HashtableSerializer = New System.Xml.Serialization.XmlSerializer(GetType(GuiLanguagesListEntry))
        End Sub

        'für Remoting: BinarySerialisierung
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

            If info Is Nothing Then
                Throw New ArgumentNullException("info")
            End If

            ' The serializer is not part of the serialized data, so a new one is created here.
            HashtableSerializer = New System.Xml.Serialization.XmlSerializer(GetType(GuiLanguagesListEntry))
        End Sub

        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            If info Is Nothing Then
                Throw New ArgumentNullException("info")
            End If

            ' The serializer is not stored; the deserialization constructor creates a new one.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the hashtable objects into XML
        ''' </summary>
        ''' <param name="writer">XML Writer</param>
        Public Overrides Sub WriteXml(ByVal writer As System.Xml.XmlWriter)
            Dim myDictionaryList As GuiLanguagesListEntry
            Dim stringKey As String
            ' A key that is not a String, or a value that is not a GuiLanguage, makes the loop
            ' throw InvalidCastException.
            For Each stringKey In MyBase.Keys
                myDictionaryList = New GuiLanguagesListEntry()
                myDictionaryList.Key = stringKey
                myDictionaryList.Value = DirectCast(Me.Item(stringKey), GuiLanguage)
                ' Each pair is written as its own GuiLanguagesListEntry element with no wrapper,
                ' which is the shape ReadXml expects inside the parent element.
                HashtableSerializer.Serialize(writer, myDictionaryList)
            Next stringKey
        End Sub

        ''' <summary>
        ''' Reads from an XML file into this hashtable
        ''' </summary>
        ''' <param name="reader">XML Reader</param>
        Public Overrides Sub ReadXml(ByVal reader As System.Xml.XmlReader)
            If reader IsNot Nothing Then
                ' An empty element has no end tag, so it is consumed and left without calling
                ' ReadEndElement. The dictionary stays unchanged.
                If reader.IsEmptyElement Then
                    reader.Read()
                    Return
                End If

                ' This steps past the parent start tag to its first child, skipping whitespace.
                reader.Read()
                reader.MoveToContent()

                While Not reader.EOF
                    ' Reading stops at the first element with any other name, and ReadEndElement
                    ' then expects the parent end tag there.
                    If reader.Name = "GuiLanguagesListEntry" Then
                        Dim myDictionaryList As GuiLanguagesListEntry = DirectCast(HashtableSerializer.Deserialize(reader), GuiLanguagesListEntry)
                        Me.Add(myDictionaryList.Key, myDictionaryList.Value)
                        ' Deserialize leaves the reader after the entry. MoveToContent skips
                        ' whitespace so the name check sees the next element.
                        reader.MoveToContent()
                    Else
                        Exit While
                    End If
                End While

                reader.ReadEndElement()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' This class represents a list with key-value elements.
    ''' </summary>
    Public Class GuiLanguagesListEntry
        Private ListEntryKey As String
        Private ListEntryValue As GuiLanguage
        Public Property Value As GuiLanguage
            Get
                Return ListEntryValue
            End Get
            Set(ByVal value As GuiLanguage)
                ListEntryValue = value
            End Set
        End Property
        Public Property Key As String
            Get
                Return ListEntryKey
            End Get
            Set(ByVal value As String)
                ListEntryKey = value
            End Set
        End Property
    End Class
End Namespace
