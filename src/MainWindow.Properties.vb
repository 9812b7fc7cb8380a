' Gives outside code access to the main ribbon form's state: two read-write Boolean flags that
' pass straight through to their backing fields, and six read-only properties that return the menu
' content objects held in underscore-prefixed fields. No accessor checks or changes a value, so
' the code that assigns the fields decides what callers see.
Partial Public Class MainWindow
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Declared WithEvents so handlers in the class can bind with Handles clauses; assigning a new
    ''' control to the field moves those handlers to it.
    ''' </summary>
    Public WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Public WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Public WithEvents C1DockingTabPageboilerplates As C1.Win.C1Command.C1DockingTabPage

#Region "Properties"
    ''' <summary>
    ''' Reads and writes changedbeforewriting directly and raises no change notification.
    ''' </summary>
    Public Property ColorChangedBeforeWriting() As Boolean
        Get
            Return changedbeforewriting
        End Get
        Set(ByVal value As Boolean)
            changedbeforewriting = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to loadselpro; setting it triggers nothing here.
    ''' </summary>
    Public Property LoadSelectedProcessesFromFile() As Boolean
        Get
            Return loadselpro
        End Get
        Set(ByVal value As Boolean)
            loadselpro = value
        End Set
    End Property

    'Custom Menu Contents
    Public ReadOnly Property PrepareContent() As Torrelio.QuestTool.Contents.PrepareContent
        Get
            Return _PrepareContent
        End Get
    End Property
    ''' <summary>
    ''' Has no setter, like the other content properties, so callers can use the object but not
    ''' replace it; it returns Nothing until _FillinContent is assigned.
    ''' </summary>
    Public ReadOnly Property FillinContent() As Torrelio.QuestTool.Contents.FillinContent
        Get
            Return _FillinContent
        End Get
    End Property
    Public ReadOnly Property AnalyzeContent() As Torrelio.QuestTool.Contents.AnalyzeContent
        Get
            Return _AnalyzeContent
        End Get
    End Property
    Public ReadOnly Property ReportsContent() As Torrelio.QuestTool.Contents.ReportsContent
        Get
            Return _ReportsContent
        End Get
    End Property
    Public ReadOnly Property MenuInfoContent() As Torrelio.QuestTool.Contents.MenuInfoContent
        Get
            Return _MenuInfoContent
        End Get
    End Property
    Public ReadOnly Property MenuOptionsContent() As Torrelio.QuestTool.Contents.MenuOptionsContent
        Get
            Return _MenuOptionsContent
        End Get
    End Property


#End Region

    
End Class
