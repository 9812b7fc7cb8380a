Option Strict On
Option Explicit On

Namespace Reporting

    ''' <summary>
    ''' Class holds information about Identifiers in a PowerPoint Slide
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PowerPointIdentifierInfo

        ''' <summary>
        ''' Contains the sliders name
        ''' </summary>
        ''' <remarks></remarks>
        Private PPIISliderName As String

        ''' <summary>
        ''' Contains the name of the shape, which holds the identifier 
        ''' </summary>
        ''' <remarks></remarks>
        Private PPIIShapeName As String

        ''' <summary>
        ''' Contains the identifier 
        ''' </summary>
        ''' <remarks></remarks>
        Private PPIIIdentifier As String


        ''' <summary>
        ''' Contains the  complete raw identifier 
        ''' </summary>
        ''' <remarks></remarks>
        Private PPIIRawIdentifier As String

        Public Property SliderName() As String
            Get
                Return PPIISliderName
            End Get
            Set(ByVal value As String)
                PPIISliderName = value
            End Set
        End Property

        Public Property ShapeName() As String
            Get
                Return PPIIShapeName
            End Get
            Set(ByVal value As String)
                PPIIShapeName = value
            End Set
        End Property

        Public Property Identifier() As String
            Get
                Return PPIIIdentifier
            End Get
            Set(ByVal value As String)
                PPIIIdentifier = value
            End Set
        End Property

        ''' <summary>
        ''' Keeps the complete placeholder text alongside Identifier.
        ''' </summary>
        Public Property RawIdentifier() As String
            Get
                Return PPIIRawIdentifier
            End Get
            Set(ByVal value As String)
                PPIIRawIdentifier = value
            End Set
        End Property

        ''' <summary>
        ''' Every property starts as an empty string, so readers need no Nothing check unless a
        ''' caller assigns Nothing.
        ''' </summary>
        Public Sub New()
            SliderName = ""
            ShapeName = ""
            Identifier = ""
            RawIdentifier = ""
        End Sub

        ''' <summary>
        ''' Arguments are stored as given; Nothing is not replaced by an empty string here.
        ''' </summary>
        Public Sub New(ByVal sliderName As String, ByVal shapeName As String, ByVal identifier As String, ByVal rawIdentifier As String)
            Me.SliderName = sliderName
            Me.ShapeName = shapeName
            Me.Identifier = identifier
            Me.RawIdentifier = rawIdentifier
        End Sub

    End Class
End Namespace
