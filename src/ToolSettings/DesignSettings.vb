' Stores design options for the fill-in pane and the tool as strings: font sizes, style flags,
' alignments, colors, border and list style, tool font style, and a text color for standard user
' fields. Every value passes through unchanged, with no parsing, defaults or validation. The
' meaning and format of each value therefore rest with the code that writes and reads it.
Namespace ToolSettings
Public Class DesignSettings
#Region "Private Members"
    ''' <summary>
    ''' All fields start as Nothing because there is no constructor or initializer. Field names
    ''' don't always match their properties: designFontsize backs FillInPaneFontSize,
    ''' designUserFieldFontSize backs FillInPaneUserFieldFontSize, and designToolFontsize backs
    ''' ToolFontSize.
    ''' </summary>
    Private designFontsize As String
    Private designUserFieldFontSize As String
    Private designBold As String
    Private designItalic As String
    Private designStrike As String
    Private designUnderline As String
    ''' <summary>
    ''' Backs FillInPaneAlignment, which is separate from designVAlign; designVAlign backs
    ''' FillInPaneVerticalAlignment.
    ''' </summary>
    Private designAlignmet As String
    Private designSubscript As String
    Private designSuperscript As String
    Private designFonttype As String
    Private designBGCol As String
    Private designFGCol As String
    Private designBorderCol As String
    ''' <summary>
    ''' Backs FillInPanePositioningBehavior. designBorder and designBorderWidth back
    ''' FillInPaneBorder and FillInPaneBorderWidth.
    ''' </summary>
    Private designPosBehaviour As String
    Private designBorder As String
    Private designListstyle As String
    Private designVAlign As String
    Private designBorderWidth As String
    Private designToolFontstyle As String
    Private designToolFontsize As String
    Private designStandardUserFieldsTextColor As String
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' ToolFontSize, ToolFontStyle and StandardUserFieldsTextColor are the only properties here
    ''' without the FillInPane prefix. Each of the rest maps one to one onto its own design field.
    ''' </summary>
    Public Property ToolFontSize() As String
        Get
            Return designToolFontsize
        End Get
        Set(ByVal value As String)
            designToolFontsize = value
        End Set
    End Property
    Public Property FillInPaneBorderWidth() As String
        Get
            Return designBorderWidth
        End Get
        Set(ByVal value As String)
            designBorderWidth = value
        End Set
    End Property
    ''' <summary>
    ''' Bold, italic, strike, underline, subscript and superscript are strings like everything else
    ''' here. Any text is accepted, so the writer and reader must agree on how each state is
    ''' spelled.
    ''' </summary>
    Public Property FillInPaneBold() As String
        Get

            Return designBold
        End Get
        Set(ByVal value As String)
            designBold = value
        End Set
    End Property
    Public Property FillInPaneItalic() As String
        Get
            Return designItalic
        End Get
        Set(ByVal value As String)
            designItalic = value
        End Set
    End Property
    Public Property FillInPaneStrike() As String
        Get
            Return designStrike
        End Get
        Set(ByVal value As String)
            designStrike = value
        End Set
    End Property
    Public Property FillInPaneUnderline() As String
        Get
            Return designUnderline
        End Get
        Set(ByVal value As String)
            designUnderline = value
        End Set
    End Property
    Public Property FillInPaneAlignment() As String
        Get
            Return designAlignmet
        End Get
        Set(ByVal value As String)
            designAlignmet = value
        End Set
    End Property
    Public Property FillInPaneSubscript() As String
        Get
            Return designSubscript
        End Get
        Set(ByVal value As String)
            designSubscript = value
        End Set
    End Property
    Public Property FillInPaneSuperscript() As String
        Get
            Return designSuperscript
        End Get
        Set(ByVal value As String)
            designSuperscript = value
        End Set
    End Property
    Public Property FillInPaneFontType() As String
        Get
            Return designFonttype
        End Get
        Set(ByVal value As String)
            designFonttype = value
        End Set
    End Property
    ''' <summary>
    ''' Colors are kept as text too. Turning them into a Color, and handling Nothing or an
    ''' unreadable value, is left to callers.
    ''' </summary>
    Public Property FillInPaneBackgroundColor() As String
        Get
            Return designBGCol
        End Get
        Set(ByVal value As String)
            designBGCol = value
        End Set
    End Property
    Public Property FillInPaneForegroundColor() As String
        Get
            Return designFGCol
        End Get
        Set(ByVal value As String)
            designFGCol = value
        End Set
    End Property
    Public Property FillInPaneBorderColor() As String
        Get
            Return designBorderCol
        End Get
        Set(ByVal value As String)
            designBorderCol = value
        End Set
    End Property
    Public Property FillInPanePositioningBehavior() As String
        Get
            Return designPosBehaviour
        End Get
        Set(ByVal value As String)
            designPosBehaviour = value
        End Set
    End Property
    Public Property FillInPaneBorder() As String
        Get
            Return designBorder
        End Get
        Set(ByVal value As String)
            designBorder = value
        End Set
    End Property
    ''' <summary>
    ''' Note the lowercase "list" in this property name. If the class is written with XmlSerializer,
    ''' the element name follows this exact spelling.
    ''' </summary>
    Public Property FillInPanelistStyle() As String
        Get
            Return designListstyle
        End Get
        Set(ByVal value As String)
            designListstyle = value
        End Set
    End Property
    Public Property FillInPaneVerticalAlignment() As String
        Get
            Return designVAlign
        End Get
        Set(ByVal value As String)
            designVAlign = value
        End Set
    End Property
    ''' <summary>
    ''' This size is independent of ToolFontSize and FillInPaneUserFieldFontSize; setting one does
    ''' not touch the others.
    ''' </summary>
    Public Property FillInPaneFontSize() As String
        Get
            Return designFontsize
        End Get
        Set(ByVal value As String)
            designFontsize = value
        End Set
    End Property
    Public Property FillInPaneUserFieldFontSize() As String
        Get
            Return designUserFieldFontSize
        End Get
        Set(ByVal value As String)
            designUserFieldFontSize = value
        End Set
    End Property
    Public Property ToolFontStyle() As String
        Get

            Return designToolFontstyle
        End Get
        Set(ByVal value As String)
            designToolFontstyle = value
        End Set
    End Property

    ''' <summary>
    ''' Like every property here, this returns Nothing until it is assigned.
    ''' </summary>
    Public Property StandardUserFieldsTextColor() As String
        Get
            Return designStandardUserFieldsTextColor
        End Get
        Set(ByVal value As String)
            designStandardUserFieldsTextColor = value
        End Set
    End Property

#End Region

End Class
End Namespace
