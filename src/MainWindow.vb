' Declares part of the main ribbon form: the ribbon buttons and toggles, the rule checker and
' search docking pages with their grids and inputs, and private fields for window state. Every
' control is declared Friend WithEvents, so other code in the assembly can reach it and methods of
' this class can bind its events with Handles clauses. The fields have no initializers, so each
' starts as Nothing or False until assigned.
Imports System.Data.OleDb
Imports System.Threading
Imports C1.Win.C1Ribbon
Imports System.Drawing.Printing
Imports C1.Win.C1Command
Imports C1.Framework
Imports C1.Win.C1SpellChecker
Imports C1.Win.C1Input
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports System.Timers


Imports C1.Win.C1Chart

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainWindow
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents fields, assigning a new control to one moves any Handles-bound
    ''' handlers from the old instance to the new one.
    ''' </summary>
    Friend WithEvents ribbonButtonFillinMerge As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonToolBarFillinSpellingMergin As C1.Win.C1Ribbon.RibbonToolBar
    Friend WithEvents ribbonToggleButtonFillinToolbarRightAligned As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonToggleButtonFillinShowSplitScreen As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents btnTest2 As System.Windows.Forms.Button
    Friend WithEvents RibbonSeparator51 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents ribbonToggleButtonUseAliasAsHeader As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonGroupRuleChecker As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents ribbonButtonRuleCheckCurrentProcess As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonRuleCheckAllProcesses As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' The rule checker page is split in two by SplitContainer1, and both halves use a C1FlexGrid.
    ''' </summary>
    Friend WithEvents C1DockingTabPageRuleChecker As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents flexgridAllRules As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexgridRuleDetails As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' This field's type is the project's own RuleCheckerMenu, not a library control, so it offers
    ''' whatever members that type defines.
    ''' </summary>
    Friend WithEvents toolstripAllRules As RuleCheckerMenu
    Friend WithEvents lbldetailedRule As System.Windows.Forms.Label
    Friend WithEvents C1SuperLabel1 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents pnlRuleCheckerAllRulesHeader As System.Windows.Forms.Panel
    Friend WithEvents btnRuleCheckerRefresh As C1.Win.C1Input.C1Button
    Friend WithEvents ribbonButtonCopyRuleCheckResultToClipboard As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ribbonButtonFillinTestCreateTextFile As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents C1DockingTabPageSearch As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents SearchPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' If these two radio buttons share a parent container, WinForms lets only one of them be
    ''' checked at a time.
    ''' </summary>
    Friend WithEvents RadioButtonAllProcesses As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonThisProcess As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' These check boxes are independent, so any combination can be set, including none.
    ''' </summary>
    Friend WithEvents CheckBoxPAM As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxNotes As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDocList As System.Windows.Forms.CheckBox
    Friend WithEvents C1FlexGridFindings As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents SearchInfoLabel As System.Windows.Forms.Label
    Friend WithEvents SearchBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' These are the same Windows Forms types as the fully qualified declarations above, written in
    ''' short form.
    ''' </summary>
    Friend WithEvents PanelSearchBar As Panel
    Friend WithEvents btnSearch As Button

    'Start
#Region "splash/maximized/mouse/properties"
    'splash screen
    Private splash As hmssplash
    'maximized state
    Private maximized As Boolean 'holds if form was maximized at the time 
    'mouse events
    Private lastmatch As String 'last match for searching
    Private dragDrowOnAction As Boolean
    Public changedbeforewriting As Boolean 'if changes done these needs to be written to db changes have done
    Public loadselpro As Boolean
#End Region

#Region "Content Handling" 'The contents--------------------------------------

    'holding all the contents in this form with there defaults

    'These ones are real content, but these are not interacting (and the MenuInfoContent can'T be switched on)

    'holding the ribbontab for ribbon changing --------------------------------------------------------------
    Private _currentContent As Control

#End Region


#Region "2ter Screen"


    ''' <summary>
    ''' Both window references start as Nothing, so code that uses them must check for Nothing
    ''' first.
    ''' </summary>
    Private _ChartsFullScreenWindow As ChartWindow
    Private _secondWindow As SecondScreenWindow

    ''' <summary>
    ''' This TextBox is a plain private field rather than WithEvents, so Handles clauses cannot bind
    ''' to its events and AddHandler would be needed instead.
    ''' </summary>
    Private _pamLabel As TextBox

#End Region
End Class
