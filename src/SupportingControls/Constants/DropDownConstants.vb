' Style names for even and odd rows of the boilerplate and document lists. The private constructor
' keeps the class from being instantiated.
Namespace SupportingControls.Constants
Public Class DropDownConstants
    Public Const BOILERPLATES_EVEN_ROW_STYLE_NAME As String = "BPEvenRow"
    Public Const BOILERPLATES_ODD_ROW_STYLE_NAME As String = "BPOddRow"
    Public Const DOCLIST_EVEN_ROW_STYLE_NAME As String = "DLEvenRow"
    Public Const DOCLIST_ODD_ROW_STYLE_NAME As String = "DLOddRow"

    Private Sub New()

    End Sub
End Class
End Namespace
