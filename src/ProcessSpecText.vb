''' <summary>
''' Stores the process-specific text shown for a popup, together with the popup's id, type and
''' whether it is visible in split screen. Each property reads and writes its own private field. The
''' string fields start as empty strings rather than Nothing, and the visibility flag starts False.
''' </summary>
Public Class ProcessSpecText

    Private PSTProcSpecText As String = ""
    Private PSTPopUpId As String = ""
    Private PSTPopupType As String = ""
    Private PSTVisibleForSplitScreen As Boolean = False

    Public Property ProcSpecText() As String
        Get
            Return PSTProcSpecText
        End Get
        Set(ByVal value As String)
            PSTProcSpecText = value
        End Set
    End Property
    Public Property PopUpId() As String
        Get
            Return PSTPopUpId
        End Get
        Set(ByVal value As String)
            PSTPopUpId = value
        End Set
    End Property
    Public Property PopupType() As String
        Get
            Return PSTPopupType
        End Get
        Set(ByVal value As String)
            PSTPopupType = value
        End Set
    End Property
    Public Property VisibleForSplitScreen() As Boolean
        Get
            Return PSTVisibleForSplitScreen
        End Get
        Set(ByVal value As Boolean)
            PSTVisibleForSplitScreen = value
        End Set
    End Property

End Class
