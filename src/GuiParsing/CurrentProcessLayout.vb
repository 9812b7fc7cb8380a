Namespace GuiParsing
''' <summary>
''' Plain holder for the HTML produced for one layout area. The area id and all three strings stay
''' Nothing until set, and nothing here checks or renders them.
''' </summary>
Public Class CurrentProcessLayout
#Region "Variables"
    Dim CPLayoutLayoutAreaId As String
    Dim CPLayoutFooter As String

    Private CDLayoutMain As String

    Private CDPLayoutHeader As String

#End Region

#Region "Properties"
    ''' <summary>
    ''' Identifies which layout area the three HTML strings below belong to.
    ''' </summary>
    Public Property AreaLayoutId() As String
        Get
            Return CPLayoutLayoutAreaId
        End Get
        Set(ByVal value As String)
            CPLayoutLayoutAreaId = value
        End Set
    End Property


    ''' <summary>
    ''' The html string which is resulting when reading out the layout with the layoutparser and creating an html string,
    ''' which is obtained from the layout,  the specific LayountArea relevant rating
    ''' html for every page of the LayoutArea in format
    ''' </summary>
    Public Property MainHtmlString() As String
        Get
            Return CDLayoutMain
        End Get
        Set(ByVal value As String)
            CDLayoutMain = value
        End Set
    End Property

    ''' <summary>
    ''' The html string which is resulting when reading out the footer with the layoutparser and creating an html string,
    ''' It will be "rendered out" within a frame from which it 
    ''' </summary>
    Public Property FooterHtmlString() As String
        Get
            Return CPLayoutFooter
        End Get
        Set(ByVal value As String)
            CPLayoutFooter = value
        End Set
    End Property
    ''' <summary>
    ''' The html string which is resulting when reading out the Header with the layoutparser and creating an html string,
    ''' It will be "rendered out" within a frame from which it 
    ''' </summary>
    Public Property HeaderHtmlString() As String
        Get
            Return CDPLayoutHeader
        End Get
        Set(ByVal value As String)
            CDPLayoutHeader = value
        End Set
    End Property
#End Region

End Class
End Namespace
