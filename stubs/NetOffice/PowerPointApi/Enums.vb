' Plain stand-in for the enumerations of Microsoft PowerPoint as used through
' NetOffice.PowerPointApi.Enums: PowerPoint is a host program that can't be had here. Only the
' members the program uses.
Namespace NetOffice.PowerPointApi.Enums

    Public Enum PpBorderType
        ppBorderBottom = 1
    End Enum

    ''' <summary>Slide layouts: title and text; title, object and text below it.</summary>
    Public Enum PpSlideLayout
        ppLayoutText = 1
        ppLayoutObjectOverText = 2
    End Enum

    Public Enum PpWindowState
        ppWindowMinimized = 1
    End Enum

End Namespace
