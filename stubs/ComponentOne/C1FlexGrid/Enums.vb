' Stand-in for the ComponentOne grid (C1.Win.C1FlexGrid), written from this program's own calls:
' the option and state enumerations of the grid.
Namespace C1.Win.C1FlexGrid

    Public Enum AllowDraggingEnum
        None
        Columns
        Rows
        Both
    End Enum

    ''' <summary>Free merges equal neighbouring cells of rows whose AllowMerging is set.</summary>
    Public Enum AllowMergingEnum
        None
        Free
    End Enum

    Public Enum AllowResizingEnum
        None
        Columns
        Rows
        Both
    End Enum

    Public Enum AllowSortingEnum
        None
        SingleColumn
    End Enum

    <Flags>
    Public Enum AutoSizeFlags
        None = 0
        IgnoreMerged = 1
    End Enum

    ''' <summary>How the grid lines of a cell are drawn.</summary>
    Public Enum BorderStyleEnum
        None
        Flat
        [Double]
        Raised
        Inset
        Groove
        Dotted
    End Enum

    ''' <summary>Check box of a cell; the TS values are the three-state box.</summary>
    Public Enum CheckEnum
        None
        Checked
        Unchecked
        Grayed
        TSChecked
        TSUnchecked
        TSGrayed
    End Enum

    ''' <summary>How image and text of a cell share it: Stack puts the image before the text.</summary>
    Public Enum DisplayEnum
        Overlay
        Stack
        ImageOnly
        TextOnly
        None
    End Enum

    <Flags>
    Public Enum DrawCellFlags
        Background = 1
        Border = 2
        Content = 4
        All = 7
    End Enum

    ''' <summary>Manual lets the program handle drops (DragEnter, DragDrop) itself.</summary>
    Public Enum DropModeEnum
        None
        Manual
    End Enum

    <Flags>
    Public Enum EditFlags
        None = 0
    End Enum

    Public Enum FocusRectEnum
        None
        Light
        Heavy
    End Enum

    Public Enum HighLightEnum
        Never
        Always
        WithFocus
    End Enum

    Public Enum ImageAlignEnum
        LeftTop
        LeftCenter
        LeftBottom
        CenterTop
        CenterCenter
        CenterBottom
        RightTop
        RightCenter
        RightBottom
        Scale
        Stretch
    End Enum

    ''' <summary>What Enter or Tab does: MoveAcrossOut leaves the grid after the last column.</summary>
    Public Enum KeyActionEnum
        None
        MoveDown
        MoveAcross
        MoveAcrossOut
    End Enum

    Public Enum SelectionModeEnum
        [Default]
        Cell
        CellRange
        Row
    End Enum

    Public Enum ShowSortPositionEnum
        None
    End Enum

    <Flags>
    Public Enum SortFlags
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    ''' <summary>General aligns numbers right and everything else left.</summary>
    Public Enum TextAlignEnum
        LeftTop
        LeftCenter
        LeftBottom
        CenterTop
        CenterCenter
        CenterBottom
        RightTop
        RightCenter
        RightBottom
        GeneralTop
        GeneralCenter
        GeneralBottom
    End Enum

    ''' <summary>Symbols draws the expand/collapse box on node rows.</summary>
    <Flags>
    Public Enum TreeStyleFlags
        None = 0
        Lines = 1
        Symbols = 2
        ButtonBar = 4
        Leaf = 8
        Complete = Lines Or Symbols Or ButtonBar
        SimpleLeaf = Lines Or Symbols Or Leaf
    End Enum

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

    ''' <summary>The frame drawn around the whole grid.</summary>
    Public Enum BorderStyleEnum
        None
        FixedSingle
        Fixed3D
        Light3D
    End Enum

End Namespace
