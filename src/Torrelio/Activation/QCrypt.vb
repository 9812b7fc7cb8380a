Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.Torrelio.Activation

    ''' <summary>
    ''' TripleDES encryption of texts, Base64 out, with the tool's own key or a given one; and the
    ''' client id that keys one activation request.
    ''' </summary>
    Public NotInheritable Class QCrypt

        ''' <summary>
        ''' Key of the tool's own encrypted data (settings, questionnaires, assessments).
        ''' </summary>
        Private Const DEFAULT_KEY As String = "QuestTool.Data.2f7c91e4"

        Private Const CLIENT_ID_DATE_FORMAT As String = "yyyyMMddHHmmss"

        Private Sub New()
        End Sub

        Public Shared Function EncryptTripleDES(ByVal plainText As String) As String
            Return EncryptTripleDES(plainText, DEFAULT_KEY)
        End Function

        ''' <summary>
        ''' The Base64 text of plainText encrypted with key.
        ''' </summary>
        Public Shared Function EncryptTripleDES(ByVal plainText As String, ByVal key As String) As String
            Dim data As Byte() = Encoding.UTF8.GetBytes(plainText)
            Using des As TripleDES = createTripleDES(key), encryptor As ICryptoTransform = des.CreateEncryptor()
                Return Convert.ToBase64String(encryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function

        Public Shared Function DecryptTripleDES(ByVal encryptedText As String) As String
            Return DecryptTripleDES(encryptedText, DEFAULT_KEY)
        End Function

        ''' <summary>
        ''' The text that EncryptTripleDES(text, key) gave encryptedText for.
        ''' </summary>
        Public Shared Function DecryptTripleDES(ByVal encryptedText As String, ByVal key As String) As String
            Dim data As Byte() = Convert.FromBase64String(encryptedText)
            Using des As TripleDES = createTripleDES(key), decryptor As ICryptoTransform = des.CreateDecryptor()
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function

        ''' <summary>
        ''' A new client id: the date (yyyyMMddHHmmss), eight random hex digits and a check part.
        ''' </summary>
        Public Shared Function generateClientID(ByVal clientDate As Date) As String
            Dim id As String = clientDate.ToString(CLIENT_ID_DATE_FORMAT, CultureInfo.InvariantCulture) &
                Guid.NewGuid().ToString("N").Substring(0, 8).ToUpperInvariant()
            Return id & checkPart(id)
        End Function

        ''' <summary>
        ''' Whether clientID has the form generateClientID gives.
        ''' </summary>
        Public Shared Function validateClientID(ByVal clientID As String) As Boolean
            Dim clientDate As Date
            If clientID Is Nothing OrElse clientID.Length <> 26 Then Return False
            Return Date.TryParseExact(clientID.Substring(0, 14), CLIENT_ID_DATE_FORMAT, CultureInfo.InvariantCulture, DateTimeStyles.None, clientDate) AndAlso
                clientID.Substring(22).Equals(checkPart(clientID.Substring(0, 22)))
        End Function

        Private Shared Function checkPart(ByVal id As String) As String
            Using sha As SHA256 = SHA256.Create()
                Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(id & DEFAULT_KEY)), 0, 2).Replace("-", "")
            End Using
        End Function

        ''' <summary>
        ''' TripleDES (CBC, PKCS7) with key and IV taken from the SHA-256 hash of key.
        ''' </summary>
        Private Shared Function createTripleDES(ByVal key As String) As TripleDES
            Dim hash As Byte()
            Using sha As SHA256 = SHA256.Create()
                hash = sha.ComputeHash(Encoding.UTF8.GetBytes(key))
            End Using
            Dim des As TripleDES = TripleDES.Create()
            des.Key = hash.Take(24).ToArray()
            des.IV = hash.Skip(24).ToArray()
            Return des
        End Function

    End Class

End Namespace
