Option Explicit On
Option Strict On

Imports Torrelio.QuestTool.Assessment.Languages

Namespace Reporting
	''' <summary>
	''' Describes one report template. XmlSerializer handles it inside ReportMappingListEntry, so it
	''' needs the implicit public parameterless constructor and public read/write properties; a
	''' property without a setter is not written. All fields start as Nothing.
	''' </summary>
	Public Class ReportMappingEntry
        ''' <summary>
        ''' Each private field backs exactly one public property below, and each setter stores its
        ''' value unchanged, with no check, trimming or default, so Nothing or an empty string
        ''' passes straight through.
        ''' </summary>
        Private RMLEForApplication As String
		Private RMLEFileName As String
        Private RMLETextToDisplay As LanguageDependentTextsDictionary
		''' <summary>
		''' The three preview picture names are kept apart; when one is Nothing, no getter here
		''' falls back to another.
		''' </summary>
		Private RMLEPreviewPictureNameAll As String
        Private RMLEPreviewPictureNameFew As String
        Private RMLEPreviewPictureNameMostImp As String

        ''' <summary>
        ''' ForApplication returns the exact string it was given, so any comparison made with it
        ''' sees the stored case and spacing.
        ''' </summary>
        Public Property ForApplication() As String
            Get
                Return RMLEForApplication
            End Get
            Set(ByVal value As String)
                RMLEForApplication = value
            End Set
        End Property

		Public Property FileName() As String
			Get
				Return RMLEFileName
			End Get
			Set(ByVal value As String)
				RMLEFileName = value
			End Set
		End Property

        ''' <summary>
        ''' TextToDisplay stays Nothing until it is set; nothing here creates an empty dictionary.
        ''' </summary>
        Public Property TextToDisplay() As LanguageDependentTextsDictionary
            Get
                Return RMLETextToDisplay
            End Get
            Set(ByVal value As LanguageDependentTextsDictionary)
                RMLETextToDisplay = value
            End Set
        End Property

		Public Property PreviewPictureNameAll() As String
			Get
				Return RMLEPreviewPictureNameAll
			End Get
			Set(ByVal value As String)
				RMLEPreviewPictureNameAll = value
			End Set
        End Property

        Public Property PreviewPictureNameFew() As String
            Get
                Return RMLEPreviewPictureNameFew
            End Get
            Set(ByVal value As String)
                RMLEPreviewPictureNameFew = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other two preview names, this one is stored and returned as given.
        ''' </summary>
        Public Property PreviewPictureNameMostImp() As String
            Get
                Return RMLEPreviewPictureNameMostImp
            End Get
            Set(ByVal value As String)
                RMLEPreviewPictureNameMostImp = value
            End Set
        End Property

    End Class
End Namespace
