' Keeps a font family and size as plain values for XML storage, plus a live Font and four derived
' fonts built from the same family at fixed sizes. Setting FontName or FontSize rebuilds Font. The
' Font setter then writes the resolved name and size back, raises PropertyChanged and regenerates
' the derived fonts. After deserialization the parameterless constructor has run, and then the
' stored name and size setters rebuild each Font.
Imports System.ComponentModel

Namespace ToolSettings.ColorSchemes
<Serializable()>
Public Class FontSetting
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' These are fallbacks for setters that run while Font is still Nothing: FontName pairs the new
    ''' name with _DefaultSize, and FontSize pairs the new size with _DefaultName.
    ''' </summary>
    Private _DefaultName As String = "Microsoft Sans Serif"
    Private _DefaultSize As Single = 8.25
    Private _Font As Font
    Private _FontName As String
    Private _FontSize As Single
    ''' <summary>
    ''' The derived fonts start as Segoe UI and are later replaced by the chosen family at these
    ''' same sizes and styles: 9 bold, 8 regular, 6 bold and 7 bold.
    ''' </summary>
    Private _FontRatingScale As Font = New Font("Segoe UI", 9, FontStyle.Bold)
    Private _FontSlider As Font = New Font("Segoe UI", 8)
    Private _FontSliderAcr As Font = New Font("Segoe UI", 6, FontStyle.Bold)
    Private _FontSliderPAText As Font = New Font("Segoe UI", 7, FontStyle.Bold)

    Public Sub New()
        FontName = _DefaultName
        FontSize = _DefaultSize
    End Sub
    ''' <summary>
    ''' Example: New("Arial", 12) first builds Arial 8.25 through FontName, then Arial 12 through
    ''' FontSize.
    ''' </summary>
    Public Sub New(fontName As String, fontSize As Single)
        Me.FontName = fontName
        Me.FontSize = fontSize
    End Sub
    <Xml.Serialization.XmlIgnore()>
    Public Property Font() As Font
        Get
            Return _Font
        End Get
        Set(value As Font)
            ' When Nothing is assigned, name and size keep their old values and the derived-font
            ' blocks fail on _Font.Name, so the derived fonts stay unchanged.
            _Font = value
            If value IsNot Nothing Then
                ' OriginalFontName keeps the name asked for where the system draws with another font.
                _FontName = If(String.IsNullOrEmpty(value.OriginalFontName), value.Name, value.OriginalFontName)
                _FontSize = value.Size
            End If
            ' This is raised before the derived fonts are rebuilt, so a handler running here still
            ' reads the previous ones.
            NotifyPropertyChanged("Font")
            Try

                FontRatingScale = New Font(_Font.Name, 9, FontStyle.Bold)

            Catch ex As Exception
                Dim b = False
            End Try
            ' All three fonts share one Try: if FontSlider fails, the other two also keep their
            ' old values. FontRatingScale has its own Try, so it updates regardless.
            Try
                FontSlider = New Font(_Font.Name, 8)
                FontSliderAcr = New Font(_Font.Name, 6, FontStyle.Bold)
                FontSliderPAText = New Font(_Font.Name, 7, FontStyle.Bold)
            Catch ex As Exception
                Dim b = False
            End Try
        End Set
    End Property
    Public Property FontName() As String
        Get
            Return _FontName
        End Get
        Set(value As String)
            Dim old = _FontName
            ' The new name is written first, then overwritten by the name the created Font reports
            ' through the Font setter. It is restored to the old value if the Font constructor
            ' throws.
            _FontName = value
            Try
                    If (Not IsNothing(Font)) Then
                        Font = New Font(value, Font.Size)
                    Else
                        Font = New Font(value, _DefaultSize)
                    End If
            Catch ex As Exception
                Logging.Logger.log(Me).Debug("Could not set font: " & value & ". " & ex.Message)
                _FontName = old
            End Try

        End Set
    End Property
    Public Property FontSize() As Single
        Get
            Return _FontSize
        End Get
        Set(value As Single)
            Dim old = _FontSize
            ' Follows the same write, overwrite and rollback pattern as FontName.
            _FontSize = value
            Try
                    If (Not IsNothing(Font)) Then
                        Font = New Font(Font.Name, value)
                    Else
                        Font = New Font(_DefaultName, value)
                    End If
            Catch ex As Exception
                Logging.Logger.log(Me).Debug("Could not set Font Size for font: " & Font.Name & ". " & ex.Message)
                _FontSize = old
            End Try
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()>
    Public Property FontRatingScale As Font
        Get
            Return _FontRatingScale
        End Get
        Set(value As Font)
            _FontRatingScale = value
            NotifyPropertyChanged("FontRatingScale")
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()>
    Public Property FontSlider As Font
        Get
            Return _FontSlider
        End Get
        Set(value As Font)
            _FontSlider = value
            NotifyPropertyChanged("FontSlider")
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()>
    Public Property FontSliderAcr As Font
        Get
            Return _FontSliderAcr
        End Get
        Set(value As Font)
            _FontSliderAcr = value
        NotifyPropertyChanged("FontSliderAcr")
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()>
    Public Property FontSliderPAText As Font
        Get
            Return _FontSliderPAText
        End Get
        Set(value As Font)
            _FontSliderPAText = value
        NotifyPropertyChanged("FontSliderPAText")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' FontName and FontSize raise no notification of their own, so listeners see their changes as
    ''' a "Font" change.
    ''' </summary>
    Protected Sub NotifyPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
End Namespace
