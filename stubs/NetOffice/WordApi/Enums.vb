' Plain stand-in for the enumerations of Microsoft Word as used through NetOffice.WordApi.Enums:
' Word is a host program that can't be had here. Only the members the program uses; language ids
' are the ordinary Windows LCIDs, line widths are eighths of a point, colours are OLE colours.
Namespace NetOffice.WordApi.Enums

    Public Enum WdBorderType
        wdBorderBottom = 1
    End Enum

    Public Enum WdColor
        wdColorBlack = 0
    End Enum

    Public Enum WdGoToDirection
        wdGoToFirst = 1
    End Enum

    Public Enum WdGoToItem
        wdGoToSection = 1
    End Enum

    Public Enum WdLanguageID
        wdGerman = 1031
        wdEnglishUK = 2057
    End Enum

    Public Enum WdLineWidth
        wdLineWidth025pt = 2
        wdLineWidth150pt = 12
    End Enum

    Public Enum WdParagraphAlignment
        wdAlignParagraphLeft = 0
        wdAlignParagraphCenter = 1
    End Enum

    Public Enum WdSaveFormat
        wdFormatDocument = 0
    End Enum

    Public Enum WdSeekView
        wdSeekMainDocument = 0
        wdSeekPrimaryHeader = 1
        wdSeekFirstPageHeader = 2
        wdSeekEvenPagesHeader = 3
        wdSeekPrimaryFooter = 4
        wdSeekFirstPageFooter = 5
        wdSeekEvenPagesFooter = 6
        wdSeekFootnotes = 7
        wdSeekEndnotes = 8
    End Enum

    Public Enum WdSpecialPane
        wdPaneNone = 0
    End Enum

    Public Enum WdStatistic
        wdStatisticPages = 1
    End Enum

    Public Enum WdStoryType
        wdMainTextStory = 1
        wdFootnotesStory = 2
        wdEndnotesStory = 3
        wdPrimaryHeaderStory = 4
        wdEvenPagesHeaderStory = 5
        wdFirstPageHeaderStory = 6
        wdPrimaryFooterStory = 7
        wdEvenPagesFooterStory = 8
        wdFirstPageFooterStory = 9
    End Enum

    Public Enum WdUnits
        wdStory = 1
    End Enum

    Public Enum WdViewType
        wdNormalView = 1
        wdOutlineView = 2
        wdPrintView = 3
    End Enum

End Namespace
