' Keeps the report state of one process for the reporting interface: its id, its layout strings
' and layout nodes, the operator that gives access to the assessment, and the list of layout
' areas. It also offers three helpers that work on that state. encodeStringToHTML turns plain text
' into HTML and converts bullet-mark characters into a single unordered list. addBasicAreaIds
' looks for the ids of the LayoutAreas entries in a layout string and appends the ids it finds to
' LayoutAreaIds, in the order they first occur. LayoutAreas must be filled before addBasicAreaIds
' is called, and CurrentQuestToolOperator and ProcessId must be set before getTextForIdentifier is
' called.
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.Logging

Namespace Reporting
    Public Class ReportWordProcess
        Implements Torrelio.QuestTool.Reporting.IReportProcess

        ''' <summary>
        ''' Holds CurrentProcessLayout objects; addBasicAreaIds converts each entry to that type, so
        ''' an entry of any other type makes that conversion fail.
        ''' </summary>
        Private RPLayoutAreas As New ArrayList

        ''' <summary>
        ''' Id of the process to report
        ''' </summary>
        ''' <remarks></remarks>
        Private RPProcessId As String

        ''' <summary>
        ''' Layout string of the sub-process element
        ''' </summary>
        ''' <remarks></remarks>
        Private RPLayoutString As String

        ''' <summary>
        ''' Layout node of the current assessment element
        ''' </summary>
        ''' <remarks></remarks>
        Private RPRootNode As GuiParsing.LayoutNode

        Private RPProcessValues As New Hashtable

        ''' <summary>
        ''' Filled only by addBasicAreaIds, which appends and never clears it, so calling it twice
        ''' for the same layout repeats the ids.
        ''' </summary>
        Private RPLayoutAreaIds As New ArrayList

        Private RPSystemIdentifiers As New ArrayList

        Private RPLayoutIdentifiers As ArrayList

        Private RPPrefix As String

        Private RPCurrentQuestToolOperator As IQuestToolOperator

        Private RPWeltadexLayoutString As String

        Private RPWeltadexLayoutNode As GuiParsing.LayoutNode

        ''' <summary>
        ''' Returns the list itself rather than a copy, so callers fill it through this property;
        ''' processValues, LayoutAreaIds and SystemIdentifiers hand out their collections the same
        ''' way.
        ''' </summary>
        Public ReadOnly Property LayoutAreas As ArrayList Implements GuiParsing.ICurrentProcess.LayoutAreas
            Get
                Return RPLayoutAreas
            End Get
        End Property

        Public Property ProcessId As String Implements Torrelio.QuestTool.Reporting.IReportProcess.ProcessId
            Get
                Return RPProcessId
            End Get
            Set(ByVal value As String)
                RPProcessId = value
            End Set
        End Property

        Public Property LayoutString As String Implements Torrelio.QuestTool.Reporting.IReportProcess.LayoutString
            Get
                Return RPLayoutString
            End Get
            Set(ByVal value As String)
                RPLayoutString = value
            End Set
        End Property

        Public Property RootNode As GuiParsing.LayoutNode Implements Torrelio.QuestTool.Reporting.IReportProcess.RootNode
            Get
                Return RPRootNode
            End Get
            Set(ByVal value As GuiParsing.LayoutNode)
                RPRootNode = value
            End Set
        End Property

        Public ReadOnly Property processValues As Hashtable
            Get
                Return RPProcessValues
            End Get
        End Property

        Public ReadOnly Property LayoutAreaIds As ArrayList
            Get
                Return RPLayoutAreaIds
            End Get
        End Property

        Public ReadOnly Property SystemIdentifiers As ArrayList
            Get
                Return RPSystemIdentifiers
            End Get
        End Property

        Public Property Prefix As String
            Get
                Return RPPrefix
            End Get
            Set(ByVal value As String)
                RPPrefix = value
            End Set
        End Property

        Public Property CurrentQuestToolOperator As IQuestToolOperator
            Get
                Return RPCurrentQuestToolOperator
            End Get
            Set(ByVal value As IQuestToolOperator)
                RPCurrentQuestToolOperator = value
            End Set
        End Property

        Public Property WeltadexLayoutString As String Implements Torrelio.QuestTool.Reporting.IReportProcess.WeltadexLayoutString
            Get
                Return RPWeltadexLayoutString
            End Get
            Set(ByVal value As String)
                RPWeltadexLayoutString = value
            End Set
        End Property

        Public Property WeltadexNode As GuiParsing.LayoutNode Implements Torrelio.QuestTool.Reporting.IReportProcess.WeltadexNode
            Get
                Return RPWeltadexLayoutNode
            End Get
            Set(ByVal value As GuiParsing.LayoutNode)
                RPWeltadexLayoutNode = value
            End Set
        End Property

        ''' <summary>
        ''' If the text has no Chr(&amp;H95) character, which the code treats as a bullet mark, each
        ''' full Environment.NewLine becomes &lt;br/&gt;. Otherwise the text is walked character by
        ''' character: the first bullet opens &lt;ul&gt;&lt;li&gt;, later bullets open &lt;li&gt;, a
        ''' newline closes an open item with &lt;/li&gt; or else becomes &lt;br/&gt;, and one
        ''' &lt;/ul&gt; is placed after the last &lt;/li&gt;. givenText must not be Nothing, because
        ''' IndexOf is called on it.
        ''' </summary>
        Public Function encodeStringToHTML(ByVal givenText As String) As String
            Dim htmlCode As String = ""
            If givenText.IndexOf(Chr(&H95&)) > -1 Then
                Dim firstBulletMark As Boolean = True
                Dim index As Integer
                Dim listItemTagChanged As Boolean = False

                ' Only one <ul> is ever opened, so bullet lines separated by plain lines still
                ' share one list; on Windows the input bullet, a, newline, bullet, b gives
                ' <ul><li>a</li>, the LF, then <li>b</li></ul>.
                For Each actChar As Char In givenText.ToCharArray
                    Select Case actChar
                        Case Chr(&H95&)
                            If firstBulletMark = False Then
                                htmlCode &= "<li>"
                                listItemTagChanged = True
                            Else
                                htmlCode &= "<ul><li>"
                                listItemTagChanged = True
                                firstBulletMark = False
                            End If
                        ' Only the first character of Environment.NewLine is compared here; on
                        ' Windows that is CR, so the LF that follows falls to Case Else and is
                        ' copied into the output.
                        Case Environment.NewLine.ToCharArray.GetValue(0)
                            If listItemTagChanged Then
                                htmlCode &= "</li>"
                                listItemTagChanged = False
                            Else
                                htmlCode &= "<br/>"
                            End If
                        Case Else
                            htmlCode &= actChar
                    End Select
                Next

                ' Closes the item that is still open when the text ends inside a bullet line.
                If listItemTagChanged Then htmlCode &= "</li>"

                'check for closing of ul-tag
                index = htmlCode.LastIndexOf("</li>")
                ' The </ul> is inserted five characters past the start of the last </li>, right
                ' after that tag, so plain text that follows the last bullet line stays outside
                ' the list; bullet, a, newline, x gives <ul><li>a</li></ul>, the LF, then x.
                If index > -1 Then
                    index = index + 5
                    htmlCode = htmlCode.Insert(index, "</ul>")
                End If
            Else
                ' Without bullet marks only full newline sequences are changed; HTML special
                ' characters such as < and & are passed through as they are.
                htmlCode = givenText.Replace(Environment.NewLine, "<br/>")
            End If
            Return htmlCode
        End Function

        'copied from AssessmentAttribute
        'does not add the reached level string
        Public Sub addBasicAreaIds(layoutString As String, currentProcessObject As Assessment.StandardTextsProcessDimension.Process)
            ' Keys are the first index at which each area id occurs in layoutString, so iterating
            ' the list gives the ids in document order; SortedList.Add throws ArgumentException
            ' when two ids share a first index, for example two LayoutAreas entries with the same
            ' AreaLayoutId.
            Dim areaIdRelatedFields As New SortedList

            'find out the latest areaId definitions and add them to the sortedlist
            'only those that are initialized in router line are added to generate result array in right order
            Dim layoutAreaPattern = New System.Text.RegularExpressions.Regex("<field displayLevel=""\W*\w*\W*\w*"" fieldType=""LayoutArea"" fieldId=""\W*\w*\W*\w*"" objectNumber=""\W*\w*\W*\w*"" processAttributeNumber=""\W*\w*\W*\w*"">\s*</field>")
            ' The generic pattern needs an empty LayoutArea field element whose four attributes
            ' appear in exactly this order with single spaces, each value matched loosely by
            ' \W*\w*\W*\w*; when no such element exists, nothing is added to LayoutAreaIds.
            If layoutAreaPattern.IsMatch(layoutString) Then
                'check for areaids and add them to arraylist
                Dim actLayoutPattern As String = ""
                Dim actReplacePattern As String = ""
                Dim listReplacedLayoutAreaMainHtml As String = ""
                For counterAreas As Integer = 0 To LayoutAreas.Count - 1
                    Dim actProcessLayout As CurrentProcessLayout = LayoutAreas.Item(counterAreas)
                    Logger.log(Me).Debug(actProcessLayout.AreaLayoutId)
                    ' IndexOf is a case-sensitive substring search over the whole layout string,
                    ' so an id counts as present even when it occurs outside a field element.
                    Dim existingInLayoutString As Integer = layoutString.IndexOf(actProcessLayout.AreaLayoutId)
                    If existingInLayoutString > -1 Then
                        areaIdRelatedFields.Add(layoutString.IndexOf(actProcessLayout.AreaLayoutId), actProcessLayout.AreaLayoutId)
                    End If
                    'process replacing areas only for those layoutareas that have to be reported
                    actLayoutPattern = "<field displayLevel=""\W*\w*\W*\w*"" fieldType=""LayoutArea"" fieldId=""" + actProcessLayout.AreaLayoutId + """ objectNumber=""\W*\w*\W*\w*"" processAttributeNumber=""\W*\w*\W*\w*"">\s*</field>"
                    ' The area id is placed into the pattern without escaping, so any character in
                    ' an id that has a regex meaning changes what the pattern matches.
                    Dim actLayoutPattern2 As New System.Text.RegularExpressions.Regex(actLayoutPattern)
                    If actLayoutPattern2.IsMatch(layoutString) Then
                        Dim stringBuilderLayoutPart As New System.Text.StringBuilder
                        actReplacePattern = ""
                        Dim countObjects As Integer = 0
                        ' Keyed by ProcessObjectNumber; a repeated number makes Hashtable.Add
                        ' throw.
                        Dim sortedList As Hashtable = New Hashtable
                        stringBuilderLayoutPart.Append(actProcessLayout.HeaderHtmlString)
                        For Each processObjectEntry As DictionaryEntry In currentProcessObject.ProcessObjects
                            Dim actProcessObject As Assessment.StandardTextsProcessDimension.ProcessObject = processObjectEntry.Value
                            If actProcessObject.AreaLayoutId.Equals(actProcessLayout.AreaLayoutId) Then
                                countObjects += 1
                                ' Each matching object gets its own copy of MainHtmlString in
                                ' which objectNumber="1" is replaced by its ProcessObjectId, so
                                ' one template yields one HTML block per object.
                                Dim actObjectNumber As String = "objectNumber=""1"""
                                Dim actObjectNumberReplacement As String = ""
                                actObjectNumberReplacement = System.Text.RegularExpressions.Regex.Replace(actProcessLayout.MainHtmlString, actObjectNumber, "objectNumber=""" + actProcessObject.ProcessObjectId + """")
                                sortedList.Add(actProcessObject.ProcessObjectNumber, actObjectNumberReplacement)
                            End If

                        Next
                        If countObjects > 0 Then
                            ' Blocks are read back under the string keys "1" to the count, so
                            ' objects numbered "2" then "1" are still appended as 1, 2; if the
                            ' numbers are not exactly the strings 1 to n, a lookup returns Nothing
                            ' and ToString throws.
                            For counter As Integer = 1 To sortedList.Count
                                Dim actSortedListHtmlPart As String = ""
                                actSortedListHtmlPart = sortedList(CStr(counter)).ToString
                                stringBuilderLayoutPart.Append(actSortedListHtmlPart)
                            Next
                            ' The footer follows the object blocks; an area with no matching
                            ' objects gets an empty replacement, without header or footer.
                            stringBuilderLayoutPart.Append(actProcessLayout.FooterHtmlString)
                            actReplacePattern = stringBuilderLayoutPart.ToString
                        Else
                            actReplacePattern = ""
                        End If
                        listReplacedLayoutAreaMainHtml = actLayoutPattern2.Replace(layoutString, actReplacePattern)
                    End If
                Next
            End If

            Dim actObjectNumberInProcess As String = "objectNumber=""1"""
            layoutString = System.Text.RegularExpressions.Regex.Replace(layoutString, actObjectNumberInProcess, "objectNumber=""" + currentProcessObject.ProcessId + """")

            ' Appends in ascending index order, keeping any ids already in the list; with area B
            ' first found at index 40 and area A at 120, B is added before A.
            For Each oneArea As DictionaryEntry In areaIdRelatedFields
                LayoutAreaIds.Add(oneArea.Value)
            Next
        End Sub

        'get the text for a specific identifier
        Public Function getTextForIdentifier(ByVal identifier2 As ReportIdentifier) As String
            ' Looks up the process by ProcessId in the assessment's StandardTextsPD.Processes,
            ' then asks CurrentQuestToolOperator for the text stored under the identifier's
            ' CoreIdentifier, which is passed as both text arguments.
            Dim searchString As String = identifier2.CoreIdentifier
            Dim procSpecText As String = ""
            Dim actProcess As Assessment.StandardTextsProcessDimension.Process

            Logger.log(Me).Debug("core: " & searchString)

            'search for text identified by searchString - additionally check if procSpecLangId would be relevant
            actProcess = CurrentQuestToolOperator.Assessment.StandardTextsPD.Processes.Item(ProcessId())
            '1 as procSpecTextsVersionsId
            procSpecText = CurrentQuestToolOperator.GetProcessSpecificText(actProcess, searchString, searchString, "1").ProcSpecText
            Return procSpecText

        End Function

    End Class

End Namespace
