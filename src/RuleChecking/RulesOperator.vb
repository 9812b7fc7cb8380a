' Holds the shared state that rule checking works on: counters and per-rule result dictionaries,
' filter flags, status images, rule lists and mapping tables. NewRulesOperator is the entry point
' that fills this state, so it must run before the rest is used. It resets the per-check counters,
' loads the images and syncs the environment menu items with SpecificEnvironments. It then sorts
' RulesAvailableInXml and builds a scope list for each rule, then builds the rating-scale tables.
' RulesAvailableInXml and the assessment's rating scales therefore have to be in place before it
' is called, and SetLabels runs only after everything else is ready.
Imports Torrelio.QuestTool.Constants
Imports Torrelio.QuestTool.RuleChecking
Imports Torrelio.QuestTool.InspectionAssistent

Imports Torrelio.QuestTool.SupportingControls



Namespace RuleChecking

    ''' <summary>
    ''' Module for all functions to be executed by the rule checking 
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Module RulesOperator
        ''' <summary>
        ''' GetCurrentMethod here runs inside the module's type initializer, so DeclaringType is
        ''' RulesOperator and the logger is named after this module.
        ''' </summary>
        Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

        ''' <summary>
        ''' Stores the amount of Errors present to one check
        ''' </summary>
        ''' <remarks></remarks>
        Private AmountOfErrors As Integer = 0

        ''' <summary>
        ''' Stores the amount of Ignores present to one check
        ''' </summary>
        ''' <remarks></remarks>
        Private AmountOfIgnores As Integer = 0


        ''' <summary>
        ''' Stores the amount of Warnings present to one check
        ''' </summary>
        ''' <remarks></remarks>
        Private AmountOfWarnings As Integer = 0

        ''' <summary>
        ''' Stores the amount of Satisfied present to one check
        ''' </summary>
        ''' <remarks></remarks>
        Private AmountOfSatisfied As Integer = 0

        ''' <summary>
        ''' Stores the amount of Indetermined present by one check
        ''' </summary>
        ''' <remarks></remarks>
        Private AmountOfIndetermined As Integer = 0

        ''' <summary>
        ''' Stores the amount of Not Applicables present by one check
        ''' </summary>
        ''' <remarks></remarks>
        Private AmountOfNotApplicable As Integer = 0

        ''' <summary>
        ''' Stored value if all processes of an assessment shall be assessed with true or not
        ''' </summary>
        ''' <remarks></remarks>
        Private CheckAllProcessesToAssessfield As Boolean = Nothing

        ''' <summary>
        ''' Stored value if rules need to be checked or not
        ''' </summary>
        ''' <remarks></remarks>
        Private RulesCheckRefreshedfield As Boolean = Nothing

        ''' <summary>
        ''' Stored value if last rule check was for all Processes or one Process
        ''' </summary>
        ''' <remarks></remarks>
        Private LastRuleCheckWasSingleProcessfield As Boolean = True

        ''' <summary>
        ''' Stored value if rules need to be checked after value has been changed or not
        ''' </summary>
        ''' <remarks></remarks>
        Private RulesCheckedAndNoUserValueHasChangedfield As Boolean = True

        ''' <summary>
        ''' Stores if rulefile is valid
        ''' </summary>
        ''' <remarks></remarks>
        Private RuleFileIsValidfield As Boolean = False

        ''' <summary>
        ''' The image fields stay Nothing until NewRulesOperator loads them, and each call replaces
        ''' them with freshly loaded images. ImageAllRulesPassed and ImageRuleOk are loaded from the
        ''' same file name.
        ''' </summary>
        Private ImageIgnored As System.Drawing.Image
        Private ImageNotIgnored As System.Drawing.Image
        Private ImageError As System.Drawing.Image
        Private ImageErrorCommented As System.Drawing.Image
        Private ImageWarning As System.Drawing.Image
        Private ImageWarningCommented As System.Drawing.Image
        Private ImageAllRulesPassed As System.Drawing.Image
        Private ImageRuleOk As System.Drawing.Image
        Private ImageRuleNotApplicable As System.Drawing.Image
        Private ImageRuleNotApplicableIcon As System.Drawing.Image
        Private ImageRuleDetail As System.Drawing.Image
        Private ImageRuleSatisfied As System.Drawing.Image
        Private ImageRuleIndetermined As System.Drawing.Image
        Private ImageRuleIndeterminedError As System.Drawing.Image
        Private ImageRuleIndeterminedErrorCommented As System.Drawing.Image
        Private ImageRuleIndeterminedSatisfied As System.Drawing.Image
        Private ImageRuleIndeterminedSatisfiedCommented As System.Drawing.Image
        Private ImageRuleIndeterminedWarning As System.Drawing.Image
        Private ImageRuleIndeterminedWarningCommented As System.Drawing.Image
        Private ImageRuleWeakSatisfied As System.Drawing.Image
        Private ImageRuleNotAvailable As System.Drawing.Image
        Private ImageRuleRaiseError As System.Drawing.Image
        Private ImageRuleRaiseWarning As System.Drawing.Image
        Private ImageRuleRaiseSatisfied As System.Drawing.Image
        Private ImageRuleRaiseIndetermined As System.Drawing.Image

        Private templateFlexGridRow As RuleCheckFlexGridRow

        ''' <summary>
        ''' Default view filter: errors and warnings are shown, while ignored, satisfied,
        ''' indetermined and not-applicable results are hidden. NewRulesOperator does not touch
        ''' these flags, so user choices survive a re-initialisation.
        ''' </summary>
        Private ShowErrorsField As Boolean = True
        Private ShowWarningsField As Boolean = True
        Private ShowIgnoredField As Boolean = False
        Private ShowSatisfiedField As Boolean = False
        Private ShowIndeterminedField As Boolean = False
        Private ShowNotApplicableField As Boolean = False
        ''' <summary>
        ''' Six flags, one per environment, in the same positions as the EnvironmentMapping values
        ''' and the menu items set in NewRulesOperator. The field is Nothing until it is assigned or
        ''' NewRulesOperator replaces it.
        ''' </summary>
        Private SpecificEnvironmentsField As Boolean()
        ''' <summary>
        ''' Maps an environment acronym to its index in SpecificEnvironments. It is rebuilt on every
        ''' NewRulesOperator call.
        ''' </summary>
        Private EnvironmentMapping As Dictionary(Of String, Integer)
        Private descriptionstops As List(Of Integer)
        Private commentstops As List(Of Integer)
        Private tmpRTF As RichTextBox
        ''' <summary>
        ''' Both tables map a slider step to the index of a distinct rating letter, with -1 mapped
        ''' to -1. CreateNPLFDictionaries builds them from the process-attribute scale and the
        ''' practice scale.
        ''' </summary>
        Private SliderNumberToNPLF As Dictionary(Of Integer, Integer)
        Private PracticeRatingsToNPLF As Dictionary(Of Integer, Integer)
        ''' <summary>
        ''' Fixed table from the letters N, P, L and F to the strings "0" to "3". It holds text
        ''' values, not integers.
        ''' </summary>
        Private NPLFtoNumber As Dictionary(Of String, String)

        ''' <summary>
        ''' The setter accepts an array of any length, or Nothing. NewRulesOperator applies the
        ''' flags to the menu only when there are exactly six; otherwise it replaces the array with
        ''' six False values.
        ''' </summary>
        Public Property SpecificEnvironments() As Boolean()
            Get
                Return SpecificEnvironmentsField
            End Get
            Set(ByVal value As Boolean())
                SpecificEnvironmentsField = value
            End Set
        End Property

        Public Property ShowErrors() As Boolean
            Get
                Return ShowErrorsField
            End Get
            Set(ByVal value As Boolean)
                ShowErrorsField = value
            End Set
        End Property

        Public Property ShowWarnings() As Boolean
            Get
                Return ShowWarningsField
            End Get
            Set(ByVal value As Boolean)
                ShowWarningsField = value
            End Set
        End Property

        Public Property ShowIgnored() As Boolean
            Get
                Return ShowIgnoredField
            End Get
            Set(ByVal value As Boolean)
                ShowIgnoredField = value
            End Set
        End Property

        Public Property ShowSatisfied() As Boolean
            Get
                Return ShowSatisfiedField
            End Get
            Set(ByVal value As Boolean)
                ShowSatisfiedField = value
            End Set
        End Property

        Public Property ShowIndetermined() As Boolean
            Get
                Return ShowIndeterminedField
            End Get
            Set(ByVal value As Boolean)
                ShowIndeterminedField = value
            End Set
        End Property

        Public Property ShowNotApplicable() As Boolean
            Get
                Return ShowNotApplicableField
            End Get
            Set(ByVal value As Boolean)
                ShowNotApplicableField = value
            End Set
        End Property

        
        ''' <summary>
        ''' Starts False and is not reset by NewRulesOperator, so it keeps whatever value was last
        ''' assigned.
        ''' </summary>
        Public Property RuleFileIsValid() As Boolean
            Get
                Return RuleFileIsValidfield
            End Get
            Set(value As Boolean)
                RuleFileIsValidfield = value
            End Set
        End Property

        ''' <summary>
        ''' Stores value if all processes shall be checked
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CheckAllProcessesToAssess() As Boolean
            Get
                ' The backing field is initialised with Nothing, which for a Boolean means False,
                ' so this reads False until it is set.
                Return CheckAllProcessesToAssessfield
            End Get
            Set(ByVal value As Boolean)
                CheckAllProcessesToAssessfield = value
            End Set
        End Property

        ''' <summary>
        ''' Stores value if rules have been checked and no user value has changed
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RulesCheckedAndNoUserValueHasChanged() As Boolean
            Get
                Return RulesCheckedAndNoUserValueHasChangedfield
            End Get
            Set(ByVal value As Boolean)
                RulesCheckedAndNoUserValueHasChangedfield = value
            End Set
        End Property

        ''' <summary>
        ''' Stores value if rules have been checked after the last assessment changes
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RulesCheckRefreshed() As Boolean
            Get
                ' The backing field starts as False, and NewRulesOperator sets it to True on every
                ' call.
                Return RulesCheckRefreshedfield
            End Get
            Set(ByVal value As Boolean)
                RulesCheckRefreshedfield = value
            End Set
        End Property

        ''' <summary>
        ''' Starts True, so before any check has run, the last check counts as a single-process
        ''' check.
        ''' </summary>
        Public Property LastRuleCheckWasSingleProcess() As Boolean
            Get
                Return LastRuleCheckWasSingleProcessfield
            End Get
            Set(ByVal value As Boolean)
                LastRuleCheckWasSingleProcessfield = value
            End Set
        End Property

        ''' <summary>
        ''' The getters hand out the live lists, not copies. NewRulesOperator sorts
        ''' RulesAvailableInXml in place, so any caller holding this list sees the new order.
        ''' </summary>
        Public Property RulesAvailableInXml() As List(Of Rule)
            Get
                Return RulesAvailableInXmlfield
            End Get
            Set(ByVal value As List(Of Rule))
                RulesAvailableInXmlfield = value
            End Set
        End Property

        Public Property RulesNotApplicableInXml() As List(Of Rule)
            Get
                Return RulesNotApplicableInXmlfield
            End Get
            Set(ByVal value As List(Of Rule))
                RulesNotApplicableInXmlfield = value
            End Set
        End Property

        Public Property RulesApplicableInXml() As List(Of Rule)
            Get
                Return RulesApplicableInXmlfield
            End Get
            Set(ByVal value As List(Of Rule))
                RulesApplicableInXmlfield = value
            End Set
        End Property

        Public Property RulesForCurrentProcess() As List(Of Rule)
            Get
                Return RulesForCurrentProcessfield
            End Get
            Set(ByVal value As List(Of Rule))
                RulesForCurrentProcessfield = value
            End Set
        End Property

        ''' <summary>
        ''' This list is separate from RulesForCurrentProcess. Both start as empty lists rather than
        ''' Nothing.
        ''' </summary>
        Public Property RulesForCurrentProcessSave() As List(Of Rule)
            Get
                Return RulesForCurrentProcessfieldSave
            End Get
            Set(ByVal value As List(Of Rule))
                RulesForCurrentProcessfieldSave = value
            End Set
        End Property

        ''' <summary>
        ''' List for rules available in Xml
        ''' </summary>
        ''' <remarks></remarks>
        Private RulesAvailableInXmlfield As New List(Of Rule)

        ''' <summary>
        ''' List for rules not applicable in Xml
        ''' </summary>
        ''' <remarks></remarks>
        Private RulesNotApplicableInXmlfield As New List(Of Rule)

        ''' <summary>
        ''' List for rules applicable in Xml
        ''' </summary>
        ''' <remarks></remarks>
        Private RulesApplicableInXmlfield As New List(Of Rule)

        ''' <summary>
        ''' List for rules applicable for current Process
        ''' </summary>
        ''' <remarks></remarks>
        Private RulesForCurrentProcessfield As New List(Of Rule)

        ''' <summary>
        ''' List for saving value
        ''' </summary>
        Private RulesForCurrentProcessfieldSave As New List(Of Rule)

        ''' <summary>
        ''' NewRulesOperator clears only the six ListAmountof* dictionaries. RulesListViolated,
        ''' RulesListAP_Violated, RulesListPassed and the mapping dictionaries keep their contents
        ''' across calls.
        ''' </summary>
        Private RulesListViolated As New Dictionary(Of String, String)
        Private RulesListAP_Violated As New Dictionary(Of String, String)
        Private RulesListPassed As New Dictionary(Of String, String)
        Private ListAmountofErrors As New Dictionary(Of String, Integer)
        Private ListAmountofWarnings As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' Unlike the other count dictionaries, ignores are keyed by a pair of strings, so the same
        ''' first key can appear once for each distinct second key.
        ''' </summary>
        Private ListAmountofIgnores As New Dictionary(Of Tuple(Of String, String), Integer)
        Private ListAmountofSatisfied As New Dictionary(Of String, Integer)
        Private ListAmountofIndetermined As New Dictionary(Of String, Integer)
        Private ListAmountofNotApplicable As New Dictionary(Of String, Integer)
        Private RulesListwithEffectedProcess As New Dictionary(Of Integer, String)
        ''' <summary>
        ''' Maps each rule ID to the comma-separated entries of its Scope. NewRulesOperator clears
        ''' and rebuilds it from RulesAvailableInXml.
        ''' </summary>
        Private RulesListForLevelOneCheck As New Dictionary(Of String, List(Of String))
        Private ProcessMapping As New Dictionary(Of String, String)
        Private PAMapping As New Dictionary(Of String, String)
        Private BPMapping As New Dictionary(Of String, String)
        Private GPMapping As New Dictionary(Of String, String)
        Private ElementCompareMapping As New Dictionary(Of String, String)
        ''' <summary>
        ''' Public and Nothing until assigned from outside this module.
        ''' </summary>
        Public ToolBoxDocListBoilerPlates As ToolBoxDocListBoilerPlates = Nothing

        ''' <summary>
        ''' Seperator used for Rules in XML files and in Dictionary
        ''' </summary>
        ''' <remarks></remarks>
        Private RuleSeparator As Char = "."c
        Private RuleSeparatorOtherProcess As Char = "#"c
        Private tempElementIDSplittedA() As String
        Private tempElementIDSplittedB() As String
        Private RaiseOrApplyIfBelongstoCurrentProcess As Boolean = True


        ''' <summary>
        ''' These percentages are Single values and start at zero.
        ''' </summary>
        Private tempPercentageValueCheckedandPassed As Single
        Private tempPercentageValueError As Single
        Private tempPercentageValueWarning As Single
        Private tempPercentageValueIgnored As Single
        Private tempPercentageValueNotApplicable As Single
        Private tempPercentageValue As Single
        Private tempPercentageValueIndetermined As Single

        Private ProcessPassedAllRules As Boolean = False
        Private AllProcessesPassedAllRules As Boolean = False
        Private RulesPassedList As String
        Private RulesNotApplicableList As String
        Private RulesPassedListAllRulesCheck As String
        Private RulesNotApplicableListAllRulesCheck As String
        ''' <summary>
        ''' Three Integer counters declared in one statement, all starting at zero.
        ''' </summary>
        Private RulesApplicableForAllProcesses, RulesAmountOfPassedForAllProcesses, RulesAmountOfNotApplicableForAllProcesses As Integer

        ''' <summary>
        ''' Dictionary for rules which are not applicable in Xml 
        ''' </summary>
        ''' <remarks></remarks>
        Private AP_RulesNotApplicableInXml As New SortedDictionary(Of String, Integer)

        ''' <summary>
        ''' Dictionary showing amount of errors
        ''' </summary>
        Private AP_ListAmountofErrors As New SortedDictionary(Of String, Integer)

        ''' <summary>
        ''' Dictionary showing amount of warnings
        ''' </summary>
        Private AP_ListAmountofWarnings As New SortedDictionary(Of String, Integer)

        ''' <summary>
        ''' SortedDictionary orders Tuple keys by their first string and then their second. None of
        ''' the AP_ dictionaries are cleared by NewRulesOperator.
        ''' </summary>
        Private AP_ListAmountofIgnored As New SortedDictionary(Of Tuple(Of String, String), Integer)

        ''' <summary>
        ''' Dictionary showing amount of passed rules for a process
        ''' </summary>
        Private AP_RulesPassedList As New SortedDictionary(Of String, Integer)

        ''' <summary>
        ''' Dictionary showing amount of rules applicable for a process
        ''' </summary>
        Private AP_RulesApplicableList As New SortedDictionary(Of String, Integer)

        ''' <summary>
        ''' Like the other AP_ dictionaries, this one keeps its keys in sorted order, so enumeration
        ''' follows key order rather than insertion order.
        ''' </summary>
        Private AP_RulesViolatedList As New SortedDictionary(Of String, Integer)

        ''' <summary>
        ''' Dictionary showing processes with rules
        ''' </summary>
        Private AP_ListOfProcessesWithRules As New SortedDictionary(Of String, Integer)

        ''' <summary>
        ''' Dictionary for Indetermined rules
        ''' </summary>
        ''' <remarks></remarks>
        Private AP_ListAmountofIndetermined As New SortedDictionary(Of String, Integer)

        ''' <summary>
        ''' List for flex grid entries
        ''' </summary>
        ''' <remarks></remarks>
        Private AP_FlexGridEntriesList As New SortedDictionary(Of Integer, RuleCheckFlexGridRow)

        ''' <summary>
        ''' List for clipboard 
        ''' </summary>
        ''' <remarks></remarks>
        Private AP_ClipboardEntriesList As New SortedDictionary(Of Integer, RuleCheckFlexGridRow)

        ''' <summary>
        ''' Nothing until a row is assigned.
        ''' </summary>
        Private currentlyDisplayedRuleCheckFlexGridRow As RuleCheckFlexGridRow

        ''' <summary>
        ''' This is an ordinary Sub, not a constructor, so it has to be called explicitly and may be
        ''' called again to re-initialise. Each call rebuilds the mapping tables as new objects, so
        ''' repeated Add calls do not collide with earlier entries.
        ''' </summary>
        Public Sub NewRulesOperator()

            ' Only the per-check totals and their per-rule dictionaries are reset here. The AP_
            ' dictionaries and the view filter flags are left as they are.
            AmountOfErrors = 0
            AmountOfWarnings = 0
            AmountOfIgnores = 0
            AmountOfSatisfied = 0
            AmountOfIndetermined = 0
            AmountOfNotApplicable = 0
            ListAmountofErrors.Clear()
            ListAmountofIgnores.Clear()
            ListAmountofWarnings.Clear()
            ListAmountofSatisfied.Clear()
            ListAmountofIndetermined.Clear()
            ListAmountofNotApplicable.Clear()

            ' Marks the rule check as refreshed before the images and tables are rebuilt.
            RulesCheckRefreshed = True

            ImageIgnored = ImageNameConstants.getImage("RuleIgnored_36x36.png")
            ImageNotIgnored = ImageNameConstants.getImage("RuleNotIgnored_36x36.png")
            ImageError = ImageNameConstants.getImage("RuleError_36x36.png")
            ImageErrorCommented = ImageNameConstants.getImage("RuleError_commented_36x36.png")
            ImageWarning = ImageNameConstants.getImage("RuleWarning_36x36.png")
            ImageWarningCommented = ImageNameConstants.getImage("RuleWarning_commented_36x36.png")
            ImageAllRulesPassed = ImageNameConstants.getImage("RuleOk_36x36.png")
            ImageRuleDetail = ImageNameConstants.getImage("RuleDetail_36x36.png")
            ImageRuleNotApplicable = ImageNameConstants.getImage("RuleNotApplicable_36x36.png")
            ImageRuleNotApplicableIcon = ImageNameConstants.getImage("RuleNotApplicableIcon_36x19.png")
            ImageRuleOk = ImageNameConstants.getImage("RuleOk_36x36.png")
            ImageRuleSatisfied = ImageNameConstants.getImage("RuleSatisfied_36x36.png")
            ImageRuleWeakSatisfied = ImageNameConstants.getImage("RuleWeakSatisfied_36x36.png")
            ImageRuleIndetermined = ImageNameConstants.getImage("RuleIndetermined_36x36.png")
            ImageRuleIndeterminedError = ImageNameConstants.getImage("RuleIndetermined_error_36x36.png")
            ImageRuleIndeterminedErrorCommented = ImageNameConstants.getImage("RuleIndetermined_error_commented_36x36.png")
            ImageRuleIndeterminedSatisfied = ImageNameConstants.getImage("RuleIndetermined_satisfied_36x36.png")
            ImageRuleIndeterminedSatisfiedCommented = ImageNameConstants.getImage("RuleIndetermined_satisfied_commented_36x36.png")
            ImageRuleIndeterminedWarning = ImageNameConstants.getImage("RuleIndetermined_warning_36x36.png")
            ImageRuleIndeterminedWarningCommented = ImageNameConstants.getImage("RuleIndetermined_warning_commented_36x36.png")
            ImageRuleRaiseError = ImageNameConstants.getImage("RuleRaiseError_36x36.png")
            ImageRuleRaiseWarning = ImageNameConstants.getImage("RuleRaiseWarning_36x36.png")
            ImageRuleRaiseSatisfied = ImageNameConstants.getImage("RuleRaiseSatisfied_36x36.png")
            ImageRuleRaiseIndetermined = ImageNameConstants.getImage("RuleRaiseIndetermined_36x36.png")

            ' Count on the array gives its length. With exactly six flags, index 0 to 5 go to the
            ' MBD, AGE, DID, TPS, PLS and APA menu items in that order. Slot 2 always drives the
            ' DID item, even when EnvironmentMapping calls that slot DEX.
            If Not SpecificEnvironments Is Nothing AndAlso SpecificEnvironmentsField.Count = 6 Then

                MainWindow.toolstripAllRules.ToolStripMenuItemMBD.Checked = SpecificEnvironmentsField(0)
                MainWindow.toolstripAllRules.ToolStripMenuItemAGE.Checked = SpecificEnvironmentsField(1)
                MainWindow.toolstripAllRules.ToolStripMenuItemDID.Checked = SpecificEnvironmentsField(2)
                MainWindow.toolstripAllRules.ToolStripMenuItemTPS.Checked = SpecificEnvironmentsField(3)
                MainWindow.toolstripAllRules.ToolStripMenuItemPLS.Checked = SpecificEnvironmentsField(4)
                MainWindow.toolstripAllRules.ToolStripMenuItemAPA.Checked = SpecificEnvironmentsField(5)

            Else
                ' With Nothing or any other length, all six environments are switched off. The
                ' menu items are not updated in this branch.
                SpecificEnvironmentsField =
                New Boolean() {
                    False, False, False, False, False, False
                }
            End If

            ' Index values match the SpecificEnvironments positions. Slot 2 is keyed DEX under
            ' IsPAM4 and DID otherwise, so only one of those two acronyms is present.
            EnvironmentMapping = New Dictionary(Of String, Integer)
            EnvironmentMapping.Clear()
            EnvironmentMapping.Add("MBD", 0)
            EnvironmentMapping.Add("AGE", 1)
            If QuestToolConstants.IsPAM4 Then
                EnvironmentMapping.Add("DEX", 2)
            Else
                EnvironmentMapping.Add("DID", 2)
            End If
            EnvironmentMapping.Add("TPS", 3)
            EnvironmentMapping.Add("PLS", 4)
            EnvironmentMapping.Add("APA", 5)

            ' Sorts the shared list in place into ascending order, using the ID's own CompareTo,
            ' before the scope dictionary is filled.
            RulesAvailableInXml.Sort(Function(x As Rule, y As Rule) x.ID.CompareTo(y.ID))
            RulesListForLevelOneCheck.Clear()
            For Each Rule As Rule In RulesAvailableInXml
                ' Add throws on an ID that is already present, and this dictionary is cleared just
                ' before, so each rule ID may appear only once in the list. Scope is split on commas without
                ' trimming, so spaces stay in the entries, and an empty scope gives a single empty
                ' entry.
                RulesListForLevelOneCheck.Add(Rule.ID, CType(Rule.Scope.Split(","c).ToList, List(Of String)))
            Next

            ' CreateNPLFDictionaries reads the rating scales of
            ' MainWindowModule.AssessmentTool.Assessment, so an assessment with its global
            ' settings must be loaded before this call.
            CreateRuleTextToSoftwareStructureMapping()
            CreateNPLFDictionaries()

            ' Created new on each call, so the four Add calls never meet an existing key.
            NPLFtoNumber = New Dictionary(Of String, String)
            NPLFtoNumber.Add("N", "0")
            NPLFtoNumber.Add("P", "1")
            NPLFtoNumber.Add("L", "2")
            NPLFtoNumber.Add("F", "3")

            ' Runs last, after the counters, images, environment flags and tables are all in
            ' place.
            SetLabels()

        End Sub

        ''' <summary>
        ''' For each rating scale, maps each slider step to the position of its acronym's first
        ''' letter in a list of distinct first letters. For example, with steps 0 to 5 whose
        ''' acronyms start with N, P, P, L, L and F, the list becomes N, P, L, F and the steps map
        ''' to 0, 1, 1, 2, 2 and 3.
        ''' </summary>
        Private Sub CreateNPLFDictionaries()
            ' New dictionaries on each call, each seeded with -1 mapped to -1 so that a step of -1
            ' can be looked up too.
            SliderNumberToNPLF = New Dictionary(Of Integer, Integer)
            PracticeRatingsToNPLF = New Dictionary(Of Integer, Integer)

            SliderNumberToNPLF.Add(-1, -1)
            PracticeRatingsToNPLF.Add(-1, -1)

            Dim NPLF As New List(Of String)
            ' Loops over steps 0 to StepAmount minus 1. A StepAmount of 0 leaves only the -1
            ' entry. Each acronym must have at least one character for Substring(0, 1) to succeed.
            For SliderNumber As Integer = 0 To (MainWindowModule.AssessmentTool.Assessment.GlobalAssessmentSettings.RatingScales.RatingScaleAttribute.StepAmount - 1)
                Dim NumberToCheck As String = MainWindowModule.AssessmentTool.getRatingAcronymForProcessAttribute(SliderNumber.ToString)
                If Not NPLF.Contains(NumberToCheck.Substring(0, 1)) Then
                    NPLF.Add(NumberToCheck.Substring(0, 1))
                End If
                ' Count minus 1 is the index of the most recently added letter. It equals this
                ' step's letter only when steps that share a first letter come one after another,
                ' as the rating scales are ordered.
                SliderNumberToNPLF.Add(SliderNumber, NPLF.Count - 1)
            Next

            ' The letter list is emptied so that the practice scale numbers its letters from 0 on
            ' its own, independently of the attribute scale.
            NPLF.Clear()
            ' Same mapping for the practice scale. A step's index here may differ from the
            ' attribute scale when the two scales use different acronyms or step counts.
            For SliderNumber As Integer = 0 To (MainWindowModule.AssessmentTool.Assessment.GlobalAssessmentSettings.RatingScales.RatingScalePractice.StepAmount - 1)
                Dim NumberToCheck As String = MainWindowModule.AssessmentTool.getRatingAcronymForPractice(SliderNumber.ToString)
                If Not NPLF.Contains(NumberToCheck.Substring(0, 1)) Then
                    NPLF.Add(NumberToCheck.Substring(0, 1))
                End If
                PracticeRatingsToNPLF.Add(SliderNumber, NPLF.Count - 1)
            Next


        End Sub

    End Module

End Namespace
