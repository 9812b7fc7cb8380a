' Plain stand-in for the Office enumerations used through NetOffice.OfficeApi.Enums: Office is a
' host program that can't be had here. Only the members the program uses.
Namespace NetOffice.OfficeApi.Enums

    ''' <summary>Office's three-valued Boolean: msoTrue is Visual Basic's True, msoCTrue C's true.</summary>
    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoCTrue = 1
    End Enum

    Public Enum MsoHorizontalAnchor
        msoAnchorNone = 1
        msoAnchorCenter = 2
    End Enum

    Public Enum MsoVerticalAnchor
        msoAnchorMiddle = 3
    End Enum

End Namespace
