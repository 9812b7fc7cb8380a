Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.Torrelio.Activation

    ''' <summary>
    ''' One activation as the registry and the hidden activation file keep it. Every value is held
    ''' encrypted with the default QCrypt key: PcNC computer name, CNC company name, UNC user name,
    ''' AKC activation key, FC features, CVC confirmation value. AVC and RFC are check values
    ''' computed from the others, so an entry changed by hand no longer matches them.
    ''' </summary>
    Public Class ActivationData

        Private _TC As String
        Private _PcNC As String
        Private _CNC As String
        Private _UNC As String
        Private _AKC As String
        Private _FC As String
        Private _CVC As String
        Private _storedAVC As String
        Private _storedRFC As String

        Private Sub New()
        End Sub

        ''' <summary>
        ''' encrypted is True when the values are read back from the registry, still encrypted, and
        ''' False for the plain values of a new activation. The computer is always the current one.
        ''' </summary>
        Public Sub New(ByVal tool As String, ByVal company As String, ByVal userName As String, ByVal key As String, ByVal features As String, ByVal confirmationDate As String, ByVal encrypted As Boolean)
            If encrypted Then
                _TC = tool
                _CNC = company
                _UNC = userName
                _AKC = key
                _FC = features
                _CVC = If(confirmationDate, "")
            Else
                _TC = QCrypt.EncryptTripleDES(tool)
                _CNC = QCrypt.EncryptTripleDES(company)
                _UNC = QCrypt.EncryptTripleDES(userName)
                _AKC = QCrypt.EncryptTripleDES(key)
                _FC = QCrypt.EncryptTripleDES(features)
                _CVC = If(String.IsNullOrEmpty(confirmationDate), "", QCrypt.EncryptTripleDES(confirmationDate))
            End If
            _PcNC = QCrypt.EncryptTripleDES(Environment.MachineName.Trim.ToUpper)
            ' Values that cannot be decrypted leave the check values empty, so every check fails.
            Try
                _storedAVC = AVC
                _storedRFC = RFC
            Catch ex As Exception
                _storedAVC = ""
                _storedRFC = ""
            End Try
        End Sub

#Region "Stored values"
        Public ReadOnly Property PcNC() As String
            Get
                Return _PcNC
            End Get
        End Property
        Public ReadOnly Property CNC() As String
            Get
                Return _CNC
            End Get
        End Property
        Public ReadOnly Property UNC() As String
            Get
                Return _UNC
            End Get
        End Property
        Public ReadOnly Property AKC() As String
            Get
                Return _AKC
            End Get
        End Property
        Public ReadOnly Property FC() As String
            Get
                Return _FC
            End Get
        End Property
        Public ReadOnly Property CVC() As String
            Get
                Return _CVC
            End Get
        End Property

        ''' <summary>
        ''' Check value over tool, computer, company, user and key.
        ''' </summary>
        Public ReadOnly Property AVC() As String
            Get
                Return checkValue("AVC", QCrypt.DecryptTripleDES(_TC), QCrypt.DecryptTripleDES(_PcNC), Companyname, Username, QCrypt.DecryptTripleDES(_AKC))
            End Get
        End Property

        ''' <summary>
        ''' Check value over tool, computer and features.
        ''' </summary>
        Public ReadOnly Property RFC() As String
            Get
                Return checkValue("RFC", QCrypt.DecryptTripleDES(_TC), QCrypt.DecryptTripleDES(_PcNC), Features)
            End Get
        End Property

        Public ReadOnly Property Companyname() As String
            Get
                Return QCrypt.DecryptTripleDES(_CNC)
            End Get
        End Property
        Public ReadOnly Property Username() As String
            Get
                Return QCrypt.DecryptTripleDES(_UNC)
            End Get
        End Property
        ''' <summary>
        ''' The rights, separated by ";".
        ''' </summary>
        Public ReadOnly Property Features() As String
            Get
                Return QCrypt.DecryptTripleDES(_FC)
            End Get
        End Property
#End Region

#Region "Confirmation"
        ''' <summary>
        ''' Marks the activation as confirmed by the server, bound to this activation's check value.
        ''' </summary>
        Public Sub setConfirmationValue()
            _CVC = QCrypt.EncryptTripleDES(Now.ToString("yyyyMMdd") & ";" & AVC)
        End Sub

        Public Sub resetConfirmationValue()
            _CVC = ""
        End Sub

        ''' <summary>
        ''' 0 while not confirmed, 1 when confirmed, -1 when the confirmation value does not belong
        ''' to this activation.
        ''' </summary>
        Public Function checkConfirmationValue() As Integer
            If String.IsNullOrEmpty(_CVC) Then
                Return 0
            End If
            Try
                Dim parts() As String = QCrypt.DecryptTripleDES(_CVC).Split(";"c)
                If parts.Length = 2 AndAlso parts(1) = AVC Then
                    Return 1
                End If
            Catch ex As Exception
            End Try
            Return -1
        End Function
#End Region

#Region "Checks"
        ''' <summary>
        ''' False once a right "expires:yyyy-MM-dd" names a day that has passed, or cannot be read.
        ''' </summary>
        Public Function checkDate() As Boolean
            Try
                For Each right As String In Features.Split(";"c)
                    right = right.Trim.ToLower
                    If right.StartsWith("expires:") Then
                        Dim lastDay As Date = Date.ParseExact(right.Substring("expires:".Length).Trim, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
                        If Today > lastDay Then
                            Return False
                        End If
                    End If
                Next
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Every value is present and can be decrypted.
        ''' </summary>
        Public ReadOnly Property checkValues() As Boolean
            Get
                Try
                    For Each value As String In New String() {_TC, _PcNC, _CNC, _UNC, _AKC, _FC}
                        If String.IsNullOrEmpty(QCrypt.DecryptTripleDES(value)) Then
                            Return False
                        End If
                    Next
                Catch ex As Exception
                    Return False
                End Try
                Return True
            End Get
        End Property

        Public ReadOnly Property checkComputerName() As Boolean
            Get
                Try
                    Return QCrypt.DecryptTripleDES(_PcNC) = Environment.MachineName.Trim.ToUpper
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        Public ReadOnly Property checkActivationValue() As Boolean
            Get
                Try
                    Return _storedAVC = AVC
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        Public ReadOnly Property checkFeatures() As Boolean
            Get
                Try
                    Return _storedRFC = RFC
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        Private Shared Function checkValue(ByVal ParamArray values() As String) As String
            Using sha As SHA256 = SHA256.Create()
                Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(String.Join(ChrW(31), values))))
            End Using
        End Function
#End Region

#Region "File"
        ''' <summary>
        ''' Writes all values, as they are held, to the activation file.
        ''' </summary>
        Public Sub Serialize(ByVal file As String)
            Using writer As New BinaryWriter(New FileStream(file, FileMode.Create, FileAccess.Write))
                For Each value As String In New String() {_TC, _PcNC, _CNC, _UNC, _AKC, _FC, _CVC, _storedAVC, _storedRFC}
                    writer.Write(If(value, ""))
                Next
            End Using
        End Sub

        Public Shared Function Deserialize(ByVal file As String) As ActivationData
            Dim data As New ActivationData
            Using reader As New BinaryReader(New FileStream(file, FileMode.Open, FileAccess.Read))
                data._TC = reader.ReadString()
                data._PcNC = reader.ReadString()
                data._CNC = reader.ReadString()
                data._UNC = reader.ReadString()
                data._AKC = reader.ReadString()
                data._FC = reader.ReadString()
                data._CVC = reader.ReadString()
                data._storedAVC = reader.ReadString()
                data._storedRFC = reader.ReadString()
            End Using
            Return data
        End Function
#End Region

    End Class

End Namespace
