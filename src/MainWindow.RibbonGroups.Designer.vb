Partial Class MainWindow
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Friend WithEvents ribbonButtonPrepareResetOrder As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonGroupAnalyzeShowValues As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonToggleButtonAnalyzeValuesPercent As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonAnalyzeValuesRating As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonGroupAnalyzeAppearance As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonComboBoxAnalyzeWhatToShow As C1.Win.C1Ribbon.RibbonComboBox
    Friend WithEvents ribbonGroupAnalyzeOrientation As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonToggleButtonAnalyzeHorizontal As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonAnalyzeVertical As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonGroupAnalyzeFontSize As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonButtonAnalyzeFontBigger As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonAnalyzeFontSmaller As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonGroupAnalyzeOptions As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonButtonAnalyzeCopyToClipboard As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonToolBar1 As C1.Win.C1Ribbon.RibbonToolBar
    Friend WithEvents ribbonToggleButtonAnalyzeShow3D As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents ribbonToggleButtonAnalyzeShowFilled As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonGroupReportsSequence As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonGroupReportsOptions As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonComboBoxReportsDescription As C1.Win.C1Ribbon.RibbonComboBox
    Friend WithEvents ribbonToggleButtonReportsIncludeCharts As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonReportsIncludeNotesInReport As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonReportsSequenceRefModel As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonReportsSequenceOwn As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonReportsShowMSWord As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonReportsShowExcel As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonReportsEnableMacros As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonReportsFormatNotes As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonButtonReportsCreateIdentifiers As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonGroupFillinTestOptions As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonGroupFillinNavigation As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonGroupFillinDisplay As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonToolBar4 As C1.Win.C1Ribbon.RibbonToolBar
    Friend WithEvents ribbonComboBoxFillinDescription As C1.Win.C1Ribbon.RibbonComboBox
    Friend WithEvents RibbonSeparator8 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents ribbonButtonFillinDescFontBigger As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonFillinDescFontSmaller As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonToolBar41 As C1.Win.C1Ribbon.RibbonToolBar
    Friend WithEvents ribbonComboBoxFillinNotes As C1.Win.C1Ribbon.RibbonComboBox
    Friend WithEvents RibbonSeparator81 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents ribbonButtonFillinNotesFontBigger As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonFillinNotesFontSmaller As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator7 As C1.Win.C1Ribbon.RibbonSeparator
End Class
