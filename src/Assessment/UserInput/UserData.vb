Imports System.Xml.Serialization

Namespace Assessment.UserInput

    ''' <summary>
    ''' Root of 07UserData.xmq: everything the assessor enters.
    ''' </summary>
    Public Class UserData
        Inherits AssessmentPart

        ''' <summary>
        ''' Prefix of the process ids of the questionnaire.
        ''' </summary>
        Public Property UserDataId As String

        ''' <summary>
        ''' User values of each process by ProcessId.
        ''' </summary>
        Public Property UserDataListProcesses As New UserDataProcessesDictionary

        ''' <summary>
        ''' User values of the general questions.
        ''' </summary>
        Public Property UserDataListGQ As New UserDataListGQ

        Public Property DocumentList As New DocumentList.DocumentList

        Public Property AssessmentNote As String = ""

        ''' <summary>
        ''' Password asked for before the assessment opens; empty for none.
        ''' </summary>
        Public Property PassPhrase As String = ""

        ''' <summary>
        ''' Highest capability level assessed.
        ''' </summary>
        Public Property MaxCapabilityLevel As String = ""

        Public Property LastSavedToolVersion As String
        Public Property LastSavedToolDate As String

        ''' <summary>
        ''' Users allowed to open the questionnaire in the master tool.
        ''' </summary>
        Public Property RegisteredMasterKeys As RegisteredMasterKeys

    End Class

    Public Class UserDataListGQ

        <XmlElement("GQuserValues")> _
        Public Property GQuserValues As New List(Of GQuserValues)

    End Class

    ''' <summary>
    ''' User values of the general questions, as key/value entries.
    ''' </summary>
    Public Class GQuserValues

        <XmlElement("UserValueListEntry", GetType(UserValueListEntry))> _
        Public Property UserValueListEntry As New ArrayList

    End Class

    ''' <summary>
    ''' Sorts the entries of GQuserValues.
    ''' </summary>
    Public Class GQUserValuesComparer
        Implements IComparer

        Public Enum PropToSort
            ''' <summary>
            ''' By Key.
            ''' </summary>
            Id
        End Enum

        Public Sub New(ByVal propertyToSort As PropToSort)
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return String.CompareOrdinal(CType(x, UserValueListEntry).Key, CType(y, UserValueListEntry).Key)
        End Function
    End Class

    Public Class RegisteredMasterKeys

        <XmlElement("MasterKey")> _
        Public Property MasterKeyList As New List(Of MasterKey)

    End Class

    ''' <summary>
    ''' A registered user of the master tool.
    ''' </summary>
    Public Class MasterKey

        Public Property CompanyName As String
        Public Property UserName As String

    End Class

End Namespace
