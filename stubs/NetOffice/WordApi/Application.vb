' Plain stand-in for Microsoft Word as driven through NetOffice.WordApi: a host program that can't
' be had here. The application keeps its documents in memory (see Document.vb for the file form it
' reads and writes), its options and its custom dictionary. Macros belong to the host: Run records
' each call and runs nothing; a macro the active document's template does not list fails, as in
' the host.
Imports System.IO
Imports System.Runtime.InteropServices
Imports NetOffice.WordApi.Enums

Namespace NetOffice.WordApi

    Public Class Application
        Implements IDisposable

        Private ReadOnly pDocuments As Documents
        Private ReadOnly pOptions As New Options()
        Private ReadOnly pDictionaries As New Dictionaries()

        Public Sub New()
            pDocuments = New Documents(Me)
        End Sub

        Public Property Visible As Boolean

        ''' <summary>Language detection; the stand-in always checks in the language set on the text.</summary>
        Public Property CheckLanguage As Boolean = True

        Public ReadOnly Property Documents As Documents
            Get
                Return pDocuments
            End Get
        End Property

        Public ReadOnly Property Options As Options
            Get
                Return pOptions
            End Get
        End Property

        Public ReadOnly Property CustomDictionaries As Dictionaries
            Get
                Return pDictionaries
            End Get
        End Property

        ''' <summary>The document opened last that is still open.</summary>
        Public ReadOnly Property ActiveDocument As Document
            Get
                If pDocuments.Open.Count = 0 Then Throw New COMException("This command is not available because no document is open.")
                Return pDocuments.Open(pDocuments.Open.Count - 1)
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return ActiveDocument.Selection
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return ActiveDocument.Window
            End Get
        End Property

        ''' <summary>
        ''' Records the call with the active document (SaveAs writes the record). The macro itself
        ''' is the host's and is not run: a name the document's template lists returns Nothing, any
        ''' other name raises the host's error.
        ''' </summary>
        Public Function Run(MacroName As String, ParamArray Args() As Object) As Object
            Dim document As Document = ActiveDocument
            Dim template As Template = TryCast(document.AttachedTemplate, Template)
            Dim held As Boolean = template IsNot Nothing AndAlso template.Macros.Contains(MacroName, StringComparer.OrdinalIgnoreCase)
            document.MacroCalls.Add(MacroName & "(" & String.Join(", ", Args.Select(Function(a) Convert.ToString(a))) & ")" & If(held, "", " not in the template"))
            If Not held Then Throw New COMException("Unable to run the specified macro '" & MacroName & "'.")
            Return Nothing
        End Function

        ''' <summary>Closes every document without saving it.</summary>
        Public Sub Quit(Optional SaveChanges As Object = Nothing)
            pDocuments.Open.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Options
        Public Property CheckSpellingAsYouType As Boolean = True
        Public Property CheckGrammarAsYouType As Boolean = True
        Public Property CheckGrammarWithSpelling As Boolean = True
        Public Property SuggestSpellingCorrections As Boolean = True
        Public Property SavePropertiesPrompt As Boolean = False
        ''' <summary>True: typed text replaces the selection; False: it goes in front of it.</summary>
        Public Property ReplaceSelection As Boolean = True
    End Class

    Public Class Dictionaries
        Private ReadOnly pActive As New CustomDictionary()

        Public ReadOnly Property ActiveCustomDictionary As CustomDictionary
            Get
                Return pActive
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The user's own word list: a text file, one word per line, in the user's application data
    ''' folder. The spelling check accepts its words beside those of the main word list.
    ''' </summary>
    Public Class CustomDictionary
        Public ReadOnly Property Path As String
            Get
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Proofing")
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return "Custom.dic"
            End Get
        End Property

        Friend ReadOnly Property FullName As String
            Get
                Return IO.Path.Combine(Path, Name)
            End Get
        End Property
    End Class

    ''' <summary>The window of one document. It has one pane; its view decides the story being edited.</summary>
    Public Class Window
        Private ReadOnly pView As View
        Private ReadOnly pPane As Pane

        Friend Sub New(document As Document)
            pView = New View(document)
            pPane = New Pane(pView)
        End Sub

        Public ReadOnly Property View As View
            Get
                Return pView
            End Get
        End Property

        Public ReadOnly Property ActivePane As Pane
            Get
                Return pPane
            End Get
        End Property

        Public ReadOnly Property Panes As Panes
            Get
                Return New Panes(pPane)
            End Get
        End Property
    End Class

    Public Class Panes
        Private ReadOnly pPane As Pane

        Friend Sub New(pane As Pane)
            pPane = pane
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As Pane
            Get
                If Index <> 1 Then Throw New COMException("The requested member of the collection does not exist.")
                Return pPane
            End Get
        End Property
    End Class

    Public Class Pane
        Private ReadOnly pView As View

        Friend Sub New(view As View)
            pView = view
        End Sub

        Public ReadOnly Property View As View
            Get
                Return pView
            End Get
        End Property

        ''' <summary>The only pane of a window stays open.</summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class View
        Private ReadOnly pDocument As Document
        Private pSeekView As WdSeekView = WdSeekView.wdSeekMainDocument

        Friend Sub New(document As Document)
            pDocument = document
        End Sub

        Public Property Type As WdViewType = WdViewType.wdPrintView

        Public ReadOnly Property SplitSpecial As WdSpecialPane
            Get
                Return WdSpecialPane.wdPaneNone
            End Get
        End Property

        ''' <summary>Moving to a header, footer or note story puts the selection at its start.</summary>
        Public Property SeekView As WdSeekView
            Get
                Return pSeekView
            End Get
            Set(value As WdSeekView)
                pSeekView = value
                Dim story As Story = pDocument.GetStory(StoryOfSeekView(value))
                If story IsNot pDocument.Selection.Story Then pDocument.Selection.SetTo(story, 0, 0)
            End Set
        End Property

        Friend Shared Function StoryOfSeekView(value As WdSeekView) As WdStoryType
            Select Case value
                Case WdSeekView.wdSeekPrimaryHeader : Return WdStoryType.wdPrimaryHeaderStory
                Case WdSeekView.wdSeekFirstPageHeader : Return WdStoryType.wdFirstPageHeaderStory
                Case WdSeekView.wdSeekEvenPagesHeader : Return WdStoryType.wdEvenPagesHeaderStory
                Case WdSeekView.wdSeekPrimaryFooter : Return WdStoryType.wdPrimaryFooterStory
                Case WdSeekView.wdSeekFirstPageFooter : Return WdStoryType.wdFirstPageFooterStory
                Case WdSeekView.wdSeekEvenPagesFooter : Return WdStoryType.wdEvenPagesFooterStory
                Case WdSeekView.wdSeekFootnotes : Return WdStoryType.wdFootnotesStory
                Case WdSeekView.wdSeekEndnotes : Return WdStoryType.wdEndnotesStory
                Case Else : Return WdStoryType.wdMainTextStory
            End Select
        End Function
    End Class

    ''' <summary>
    ''' The template a document is attached to, with the names of the macros it holds. A new one
    ''' is empty.
    ''' </summary>
    Public Class Template
        Friend FullName As String = ""
        Friend ReadOnly Macros As New List(Of String)()

        Public Sub New()
        End Sub
    End Class

    ''' <summary>Named by an Imports alias in the program; nothing of it is used.</summary>
    Public Class Version
    End Class

End Namespace
