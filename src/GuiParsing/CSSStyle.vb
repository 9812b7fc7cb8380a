' Holds one CSS style's settings as plain strings, each field starting at a placeholder that means
' "not set" until a caller assigns it. The properties only read and write their backing fields,
' with no parsing or checking, so any string a caller assigns is kept exactly as given. The two
' enums supply the defaults for the alignment and border fields. AffectedClass and AffectedTag
' pair the style with the class and tag it changes, and both start as Nothing.
Option Explicit On
Option Strict On
Imports C1.Win.C1FlexGrid

Namespace GuiParsing
Public Class CssStyle

    'CSS style information
    Private CSSName As String

    ''' <summary>
    ''' Unset text values use the literal "undefined" and unset sizes use "0", so code checking
    ''' whether a value was set must test each field against its own placeholder.
    ''' </summary>
    Private CSSFontfam As String = "undefined"
    Private CSSFontsize As String = "0"
    Private CSSFont As String = "undefined"
    Private CSSColor As String = "undefined"

    ''' <summary>
    ''' By declaration order the values are Yes=0, No=1 and Undefined=2.
    ''' </summary>
    Enum FormatState
        Yes
        No
        Undefined
    End Enum

    ''' <summary>
    ''' By declaration order the values are Center=0, Left=1, Right=2 and Undefined=3.
    ''' </summary>
    Enum Alignment
        Center
        Left
        Right
        Undefined
    End Enum

    ''' <summary>
    ''' CStr on an enum gives its numeric value, so both alignment fields start as "3", not as the
    ''' text "Undefined".
    ''' </summary>
    Private CSSVAlign As String = CStr(Alignment.Undefined)
    Private CSSTxtalign As String = CStr(Alignment.Undefined)

    Private CSSBgcol As String = "undefined"
    Private CSSBackgroud As String = "undefined"

    Private CSSListtype As String = "undefined"
    Private CSSListstyle As String = "undefined"

    ''' <summary>
    ''' The same conversion makes the border start as "2", the number of FormatState.Undefined.
    ''' </summary>
    Private CSSBorder As String = CStr(FormatState.Undefined)
    Private CSSBorderwidth As String = "0"
    Private CSSBordercol As String = "undefined"

    'This is an important concept: Not only the class has to be changed
    'but also the tag associated with it needs to be changed...
    Private CSSAffectedClass As String
    Private CSSAffectsTag As String

#Region "Public Properties"
    ''' <summary>
    ''' Only the name gets a value here; every other field keeps its initializer, and the affected
    ''' class and tag stay Nothing.
    ''' </summary>
    Public Sub New()
        CSSName = "noName"
    End Sub

    Public Property Background() As String
        Get
            Return CSSBackgroud
        End Get
        Set(ByVal value As String)
            CSSBackgroud = value
        End Set
    End Property

    Public Property BackgroundColor() As String
        Get
            Return CSSBgcol
        End Get
        Set(ByVal value As String)
            CSSBgcol = value
        End Set
    End Property

    Public Property Border() As String
        Get
            Return CSSBorder
        End Get
        Set(ByVal value As String)
            CSSBorder = value
        End Set
    End Property

    Public Property BorderColor() As String
        Get
            Return CSSBordercol
        End Get
        Set(ByVal value As String)
            CSSBordercol = value
        End Set
    End Property

    Public Property BorderWidth() As String
        Get
            Return CSSBorderwidth
        End Get
        Set(ByVal value As String)
            CSSBorderwidth = value
        End Set
    End Property

    Public Property Color() As String
        Get
            Return CSSColor
        End Get
        Set(ByVal value As String)
            CSSColor = value
        End Set
    End Property

    Public Property Font() As String
        Get
            Return CSSFont
        End Get
        Set(ByVal value As String)
            CSSFont = value
        End Set
    End Property

    Public Property FontFamily() As String
        Get
            Return CSSFontfam
        End Get
        Set(ByVal value As String)
            CSSFontfam = value
        End Set
    End Property

    Public Property FontSize() As String
        Get
            Return CSSFontsize
        End Get
        Set(ByVal value As String)
            CSSFontsize = value
        End Set
    End Property

    Public Property ListStyle() As String
        Get
            Return CSSListstyle
        End Get
        Set(ByVal value As String)
            CSSListstyle = value
        End Set
    End Property

    Public Property ListType() As String
        Get
            Return CSSListtype
        End Get
        Set(ByVal value As String)
            CSSListtype = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return CSSName
        End Get
        Set(ByVal value As String)
            CSSName = value
        End Set
    End Property

    Public Property TextAlign() As String
        Get
            Return CSSTxtalign
        End Get
        Set(ByVal value As String)
            CSSTxtalign = value
        End Set
    End Property

    Public Property VerticalAlign() As String
        Get
            Return CSSVAlign
        End Get
        Set(ByVal value As String)
            CSSVAlign = value
        End Set
    End Property

    ''' <summary>
    ''' Meant to be set together with AffectedTag, since a change applies both to the class and to
    ''' the tag linked to it.
    ''' </summary>
    Public Property AffectedClass() As String
        Get
            Return CSSAffectedClass
        End Get
        Set(ByVal value As String)
            CSSAffectedClass = value
        End Set
    End Property

    Public Property AffectedTag() As String
        Get
            Return CSSAffectsTag
        End Get
        Set(ByVal value As String)
            CSSAffectsTag = value
        End Set
    End Property


#End Region

End Class
End Namespace
