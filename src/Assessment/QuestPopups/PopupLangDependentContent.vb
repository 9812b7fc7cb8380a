' Carries one popup's language-specific caption and body text together with a popup type string,
' as plain read/write properties that all default to empty strings.
Namespace Assessment.QuestPopups

    Public Class PopupLangDependentContent

        Private PLDCCaptionText As String = ""
        Private PLDCContentText As String = ""

        Private pPopupType As String = ""

        ''' <summary>
        ''' Lets callers create an empty instance and fill it through the properties.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Property CaptionText() As String
            Get
                Return PLDCCaptionText
            End Get
            Set(ByVal value As String)
                PLDCCaptionText = value
            End Set
        End Property

        Public Property ContentText() As String
            Get
                Return PLDCContentText
            End Get
            Set(ByVal value As String)
                PLDCContentText = value
            End Set
        End Property

        Public Property PopupType() As String
            Get
                Return pPopupType
            End Get
            Set(ByVal value As String)
                pPopupType = value
            End Set
        End Property

    End Class

End Namespace
