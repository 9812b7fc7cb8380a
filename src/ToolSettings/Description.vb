' Defines the XML shape for lists of intensity entries. Descriptions and Notes each wrap an
' untyped ArrayList whose items are written as Intensity elements, and Intensity carries a name,
' number, description text and index. No code here sorts, checks or links these values, and both
' wrappers start with a Nothing list.
Imports System.Xml.Serialization

Namespace ToolSettings
Public Class Descriptions
    #Region "Private Member"
    Private descIntensities As ArrayList
    #End Region

    #Region "Public Accessors"
    ''' <summary>
    ''' With XmlElement and no wrapper element, each item is written as a repeated "Description"
    ''' element directly inside the parent. On reading, each such element becomes an Intensity.
    ''' </summary>
    <XmlElement(GetType(Intensity))> _
    Public Property Description() As ArrayList
        Get
            Return descIntensities
        End Get
        Set(ByVal value As ArrayList)
            descIntensities = value
        End Set
    End Property
#End Region

End Class

Public Class Notes
    #Region "Private Member"
    Private notesIntensities As ArrayList
    #End Region

    #Region "Public Accessors"
    ''' <summary>
    ''' Uses the same mapping as Descriptions, but with repeated "Note" elements.
    ''' </summary>
    <XmlElement(GetType(Intensity))> _
    Public Property Note() As ArrayList
        Get
            Return notesIntensities
        End Get
        Set(ByVal value As ArrayList)
            notesIntensities = value
        End Set
    End Property
#End Region

End Class

Public Class Intensity
#Region "Private Member"
    Private intensName As String
    Private intensDesc As String
    Private intensNumber As Integer
    Private intensIndex As Integer
#End Region

#Region "Public Accessors"
    Public Property Name() As String
        Get
            Return intensName
        End Get
        Set(ByVal value As String)
            intensName = value
        End Set
    End Property

    Public Property Number() As Integer
        Get
            Return intensNumber
        End Get
        Set(ByVal value As Integer)
            intensNumber = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return intensDesc
        End Get
        Set(ByVal value As String)
            intensDesc = value
        End Set
    End Property

    Public Property Index() As Integer
        Get
            Return intensIndex
        End Get
        Set(ByVal value As Integer)
            intensIndex = value
        End Set
    End Property
#End Region

End Class
End Namespace
