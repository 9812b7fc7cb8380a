Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports Torrelio.Activation

Namespace Assessment

    ''' <summary>
    ''' Writes objects to XML files and reads them back with XmlSerializer. An encrypted file holds
    ''' the XML text encrypted by QCrypt (Base64 text).
    ''' </summary>
    Public NotInheritable Class XMLFileHandling

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Writes objectToSerialize to path; throws AssessmentSerializationException on failure.
        ''' </summary>
        Public Shared Sub serializeObject(ByVal objectToSerialize As Object, ByVal path As String, ByVal encrypted As Boolean)
            Try
                Dim xml As String = toXml(objectToSerialize)
                If encrypted Then xml = QCrypt.EncryptTripleDES(xml)
                File.WriteAllText(path, xml, New UTF8Encoding(False))
            Catch ex As Exception
                Throw New AssessmentSerializationException(String.Format("The file {0} could not be written: {1}", path, ex.Message), ex)
            End Try
        End Sub

        ''' <summary>
        ''' Reads an object of the type of typeInstance from path; throws
        ''' AssessmentSerializationException on failure.
        ''' </summary>
        Public Shared Function deserializeObject(ByVal typeInstance As Object, ByVal path As String, ByVal encrypted As Boolean) As Object
            Try
                Dim xml As String = File.ReadAllText(path, Encoding.UTF8)
                If encrypted Then xml = QCrypt.DecryptTripleDES(xml)
                Using reader As New StringReader(xml)
                    Return New XmlSerializer(typeInstance.GetType()).Deserialize(reader)
                End Using
            Catch ex As Exception
                Throw New AssessmentSerializationException(String.Format("The file {0} could not be read: {1}", path, ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' The XML text (UTF-8 declared) of an object; line breaks in texts are kept as written.
        ''' </summary>
        Public Shared Function toXml(ByVal objectToSerialize As Object) As String
            Dim serializer As New XmlSerializer(objectToSerialize.GetType())
            Dim settings As New XmlWriterSettings With {.Encoding = New UTF8Encoding(False), .NewLineHandling = NewLineHandling.Entitize}
            Using stream As New MemoryStream(), writer As XmlWriter = XmlWriter.Create(stream, settings)
                serializer.Serialize(writer, objectToSerialize)
                writer.Flush()
                Return Encoding.UTF8.GetString(stream.ToArray())
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Thrown by XMLFileHandling when a file cannot be written or read.
    ''' </summary>
    Public Class AssessmentSerializationException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

End Namespace
