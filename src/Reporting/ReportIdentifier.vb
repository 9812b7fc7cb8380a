Option Explicit On
Option Strict On

Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.ProcessData
Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.GuiParsingProcess
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.RatingCalc

Namespace Reporting

    ''' <summary> Class ReportIdentifier </summary>
    Public Class ReportIdentifier

        ''' <summary> separator to build up a full path of attributes </summary>
        Private Const SEP As Char = "."c

        ''' <summary> separator to indicate the different parameters </summary>
        Private Const PARAM_SEP As Char = " "c

        ''' <summary> separator to separate a parameter name from its value </summary>
        Private Const PARAM_VALUE_SEP As Char = "="c

        ''' <summary> The i FR core identifier </summary>
        Private IFRcoreIdentifier As String

        ''' <summary> The current quest tool operator interface object of the current QuestToolOperator </summary>
        Private IFRCurrentQuestToolOperator As IQuestToolOperator

        ''' <summary> The i FR is valid </summary>
        Private IFRIsValidIdentifier As Boolean = True

        ''' <summary> The i FR has parameters </summary>
        Private IFRHasParams As Boolean = False

        ''' <summary> The i FR parameter list </summary>
        Private IFRParamList As Dictionary(Of String, String) =
                New Dictionary(Of String, String)

        ''' <summary> The i FR prefix </summary>
        Private IFRPrefix As String = ""

        ''' <summary> The i FR process identifier </summary>
        Private IFRProcessId As String = ""
        
        ''' <summary> The i FR is charts identifier </summary>
        Private IFRIsChartsIdentifier As Boolean = False

        ''' <summary> The i FR is process identifier </summary>
        Private IFRIsProcessIdentifier As Boolean = False

        ''' <summary> The i FR is general question identifier </summary>
        Private IFRIsGeneralQuestionIdentifier As Boolean = False

        ''' <summary> The i FR is default identifier </summary>
        Private IFRIsDefaultIdentifier As Boolean = False

        ''' <summary> The i FR is layout identifier </summary>
        Private IFRIsLayoutIdentifier As Boolean = False

        ''' <summary> The i FR is specific identifier </summary>
        Private IFRIsSpecificIdentifier As Boolean = False

        ''' <summary> The i FR identifier </summary>
        Private IFRIdentifier As String = ""

        ''' <summary> The layout identifier </summary>
        Private IFRLayoutId As String = ""

        ''' <summary> The i FR process attribute identifier </summary>
        Private IFRProcessAttributeIdentifier As String = ""

        ''' <summary> The i FR is process attribute identifier </summary>
        Private IFRIsProcessAttributeIdentifier As Boolean = False

        ''' <summary> The type of a show request (e.g. checkbox, text, optioncheckbox, ...) </summary>
        Private IFRFieldType As String = ""

        ''' <summary> Contains the Report identifier process
        ''' </summary>
        Private IFRIdentifierProcess As ReportIdentifierProcess = Nothing

        ''' <summary>
        ''' Characters trimmed from both ends of every parameter value in setParameterList; the same
        ''' characters inside a value are kept.
        ''' </summary>
        Private Shared paramValueMargin() As Char = {Chr(&H22), Chr(&H84), Chr(&H93), Chr(&H94)}

        Private ReadOnly Property CurrentQuestToolOperator() As IQuestToolOperator
            Get
                Return IFRCurrentQuestToolOperator
            End Get
        End Property

        Public ReadOnly Property IsValid() As Boolean
            Get
                Return IFRIsValidIdentifier
            End Get
        End Property

        Public ReadOnly Property HasParams() As Boolean
            Get
                Return IFRHasParams
            End Get
        End Property

        ''' <summary>
        ''' The dictionary is returned by reference and checkIfTypeOfProcessIdentifier adds to it
        ''' too. Template names and values are lower-cased, but the "group" value added for
        ''' ProcessChart is "PRC".
        ''' </summary>
        Public ReadOnly Property ParamList() As Dictionary(Of String, String)
            Get
                Return IFRParamList
            End Get
        End Property

        ''' <summary> Provides the core identifier </summary>
        ''' <value> String, containing the core identifier or an empty string</value>
        ''' <returns>String, containing the core identifier or an empty string</returns>
        Public ReadOnly Property CoreIdentifier() As String
            Get
                Return IFRcoreIdentifier
            End Get
        End Property

        ''' <summary>
        ''' Holds the lookup key once a type is detected; it stays empty for an invalid identifier
        ''' and for a layout match with more than three parts.
        ''' </summary>
        Public ReadOnly Property Identifier() As String
            Get
                Return IFRIdentifier
            End Get
        End Property

        ''' <summary> Provides prefix information </summary>
        ''' <value> String, containing prefix information or an empty string</value>
        ''' <returns>String, containing prefix information or an empty string</returns>
        Public ReadOnly Property Prefix() As String
            Get
                Return IFRPrefix
            End Get
        End Property

        ''' <summary> Provides process identifier information </summary>
        ''' <value> String, containing a process identifier or an empty string</value>
        ''' <returns>String, containing a process identifier or an empty string</returns>
        Public ReadOnly Property ProcessId() As String
            Get
                Return IFRProcessId
            End Get
        End Property

        ''' <summary> Provides layout identifier information </summary>
        ''' <value> String, containing a layout identifier or an empty string</value>
        ''' <returns>String, containing a layout identifier or an empty string</returns>
        Public ReadOnly Property LayoutId() As String
            Get
                Return IFRLayoutId
            End Get
        End Property

        ''' <summary> Provides information if this identifier is a chart identifier or not </summary>
        ''' <value> Boolean value indicating if the identifier is a group identifier
        ''' <para>true: it's a group identifier</para>
        ''' <para>false: it's an identifier designating a process information or a special value</para>
        ''' </value>
        ''' <returns> A boolean describing if the identifier is a group identifier or not</returns>
        Public ReadOnly Property IsChartsIdentifier() As Boolean
            Get
                Return IFRIsChartsIdentifier
            End Get
        End Property

        ''' <summary> Provides information if this identifier is a general question identifier or not </summary>
        ''' <value> Boolean value indicating if the identifier is a general question identifier
        ''' <para>true: it's a general question identifier</para>
        ''' <para>false: it's a process identifier or a special value</para>
        ''' </value>
        ''' <returns> A boolean describing if the identifier is a general question identifier or not</returns>
        Public ReadOnly Property IsGeneralQuestion() As Boolean
            Get
                Return IFRIsGeneralQuestionIdentifier
            End Get
        End Property

        ''' <summary> Provides information if this identifier is a process identifier </summary>
        ''' <value> Boolean value indicating if the identifier is a process identifier
        ''' <para>true: it's a process identifier</para>
        ''' <para>false: it's a special value</para>
        ''' </value>
        ''' <returns> A boolean describing if the identifier is a process identifier or not</returns>
        Public ReadOnly Property IsProcessIdentifier() As Boolean
            Get
                Return IFRIsProcessIdentifier
            End Get
        End Property

        ''' <summary> 
        ''' Provides information if this identifier is a default value identifier or not 
        ''' </summary>
        ''' <value> Boolean value indicating if the identifier is a default value identifier
        ''' <para>true: it's a default value identifier</para>
        ''' <para>false: it's a process indentifier, a genral question identifier, specific identifier or not a valid identifier</para>
        ''' </value>
        ''' <returns> A boolean describing if the identifier is a default identifier or not</returns>
        Public ReadOnly Property IsDefaultIdentifier() As Boolean
            Get
                Return IFRIsDefaultIdentifier
            End Get
        End Property

        ''' <summary> Provides information if this identifier is a layout identifier </summary>
        Public ReadOnly Property IsLayoutIdentifier() As Boolean
            Get
                Return IFRIsLayoutIdentifier
            End Get
        End Property


        ''' <summary> Provides information if this identifier is a specific question identifier </summary>
        Public ReadOnly Property IsSpecificIdentifier() As Boolean
            Get
                Return IFRIsSpecificIdentifier
            End Get
        End Property

        Public ReadOnly Property IdentifierProcess() As ReportIdentifierProcess
            Get
                Return IFRIdentifierProcess
            End Get
        End Property

        ''' <summary> Provides process attribute </summary>
        ''' <value> String, containing information of the process attribute or an empty string</value>
        ''' <returns> String, containing information of the process attribute or an empty string</returns>
        Public ReadOnly Property ProcessAttribute() As String
            Get
                Return IFRProcessAttributeIdentifier
            End Get
        End Property

        ''' <summary> Provides information if this identifier is a process attribute identifier </summary>
        ''' <value> Boolean value indicating if the identifier is a process attribute identifier
        ''' <para>true: it's a process attribute identifier</para>
        ''' <para>false: it's another type of an identifier</para>
        ''' </value>
        ''' <returns> A boolean describing if the identifier is a process attribute identifier or not</returns>
        Public ReadOnly Property IsProcessAttributeIdentifier() As Boolean
            Get
                Return IFRIsProcessAttributeIdentifier
            End Get
        End Property

        ''' <summary> 
        ''' Submit the type of a show request (e.g. checkbox, text, optioncheckbox, ...) 
        ''' </summary>
        Public ReadOnly Property FieldType() As String
            Get
                Return IFRFieldType
            End Get
        End Property

        ''' <summary>
        ''' All parsing happens here, so every flag is set once the constructor returns.
        ''' coreIdentifier must not be Nothing because it is trimmed before the empty check. The
        ''' operator must expose Assessment.UserData, since setPrefix reads its id.
        ''' </summary>
        Public Sub New(
               ByVal coreIdentifier As String,
               ByRef currentQuestToolOperator As IQuestToolOperator
               )

            IFRcoreIdentifier = coreIdentifier
            IFRCurrentQuestToolOperator = currentQuestToolOperator
            initializeIdentifierInformation()
        End Sub

        ''' <summary> The function sets up all information of this identifier 
        ''' </summary>
        ''' <remarks> This function processes the following steps:
        ''' 1. set parameters and remove the parameters from the identifier
        ''' 2. check prerequisites
        ''' 3. Set prefix infomation and remove the prefix from the identifier
        ''' 4. check if the identifier is default -> return
        ''' 5. check if the identifier belongs to a process -> return 
        ''' 6. check if the identifier belongs to a process general question -> return 
        ''' </remarks>
        Private Sub initializeIdentifierInformation()

            ' Trimming first makes a whitespace-only identifier count as empty. It also keeps a
            ' leading or trailing space from being read as a parameter separator.
            IFRcoreIdentifier = CoreIdentifier.Trim()

            '' 2. Check prerequisites
            If String.IsNullOrEmpty(CoreIdentifier) Then
                ' An empty identifier leaves every type flag False and ParamList empty.
                IFRIsValidIdentifier = False
                log(Me).Debug("empty identifier...")
                Exit Sub
            End If

            '' 1. Remove parameter from identifier and set parameter information
            setParameterList()

            '' -1. divide identifier to different parts
            Dim idfArray As List(Of String) = New List(Of String)(
                    CoreIdentifier.Split(SEP)
                )

            '' 3. Set prefix and remove it from identifier
            Call setPrefix(idfArray)

            '' -1. check if an invalid identifier was read 
            '' or if it is a charts identifier (which holds the prefix chart.identifier...)
            If Not IsValid Or IsChartsIdentifier() Then
                ' setPrefix marks an identifier invalid only for a short chart identifier or a bare
                ' prefix with nothing after it. A chart
                ' identifier is already complete here, so the process and general question checks
                ' must not run on it.
                Exit Sub
            End If

            '' 4. check for a default identifier
            If checkIfDefault(idfArray) Then
                ' The checks run in this order, so a single-part name in the default list is never
                ' resolved as a process or a general question.
                Exit Sub
            End If

            '' 5a. check for a process identifier
            If checkIfTypeOfProcessIdentifier(idfArray) Then
                ' True only means the first part named a known process. The identifier can still
                ' be invalid, for example two parts that are neither specific nor ProcessChart,
                ' and the general question check is skipped.
                Exit Sub
            End If

            '' 5b. check for a general question identifier
            If checkIfTypeOfGQIdentifier(idfArray) Then
                Exit Sub
            End If

            ' Reached only when no check claimed the identifier.
            IFRIsValidIdentifier = False

        End Sub

        ''' <summary>
        ''' Parameters are split off on spaces before the identifier is split on dots. The first
        ''' token is the identifier and later name=value tokens become parameters. Example:
        ''' "P1.practice show=answered group=followup" gives CoreIdentifier "P1.practice" and two
        ''' entries. A value cannot hold a space, tokens without "=" are dropped, and text after a
        ''' second "=" is lost.
        ''' </summary>
        Private Sub setParameterList()
            Dim params As String() = CoreIdentifier.Split(CType(PARAM_SEP, Char))
            If params.Length > 1 Then
                ' HasParams becomes True as soon as a space is present, even when no token forms a
                ' parameter.
                IFRcoreIdentifier = CStr(params.GetValue(0))
                IFRHasParams = True
                '' -2. delete all other spaces from list
                Array.Clear(params, 0, 1)
                ' The first slot was cleared, so the IsNullOrEmpty test skips it along with the
                ' empty tokens left by repeated spaces.
                For Each p As String In params
                    If String.IsNullOrEmpty(p) OrElse Not p.IndexOf(PARAM_VALUE_SEP) > -1 Then
                        Continue For
                    End If
                    Dim name As String = CStr(p.Split(CType(PARAM_VALUE_SEP, Char)).GetValue(0))
                    Dim value As String = CStr(p.Split(CType(PARAM_VALUE_SEP, Char)).GetValue(1))
                    value = value.Trim(paramValueMargin)

                    ' Names and values are lower-cased, so parameter name and value constants must
                    ' be lower case to match.
                    name = name.ToLower()
                    value = value.ToLower()

                    ' A name given twice, in any letter case, makes Dictionary.Add throw
                    ' ArgumentException.
                    IFRParamList.Add(name, value)
                Next
            End If
        End Sub

        ''' <summary>
        ''' The prefix is set to the user data id whether or not the identifier starts with it, and
        ''' later lookups prepend it anyway, so the prefix is optional in templates. It is matched
        ''' only against the first two parts. Example: prefix "a.b" turns "a.b.P1.practice" into
        ''' parts ["P1", "practice"] and CoreIdentifier "P1.practice".
        ''' </summary>
        Private Sub setPrefix(ByVal idfArray As List(Of String))

            IFRPrefix = CurrentQuestToolOperator.Assessment.UserData.UserDataId

            '' -1. first check the true prefix
            '' e.g. impr.process.practice.BP.2
            If idfArray.Count > 1 Then
                Dim prefixP2 As String = idfArray(0) & SEP & idfArray(1)
                If Prefix.Equals(prefixP2) Then
                    '' -2, delete prefix from idfArray
                    idfArray.RemoveRange(0, 2)
                    '' -3, delete prefix from identifier
                    IFRcoreIdentifier = CoreIdentifier.Replace(prefixP2 & SEP, "")
                End If
            End If

            '' -2. There are some special prefixes like chart.
            '' check for identifiers like chart.process.practice.buh.2 
            '' if the prefix is chart, the next part will be the identifier
            '' chart.SysRP.PRC.PRC024-01.practice.BP1

            '' chart.identifier
            If idfArray.Count = 0 Then
                IFRIsValidIdentifier = False
                Exit Sub
            End If
            If idfArray(0).Equals("CHART") Then

                '' -2.1 short identifier like chart.GP
                '' missing the value as second part of the identifier
                If idfArray.Count < 3 Then
                    ' The test is case-sensitive, so only upper-case "CHART" starts a chart
                    ' identifier. It needs at least a group part and a value part after it.
                    IFRIsValidIdentifier = False
                    Exit Sub
                End If

                '' -2.2 full identifier like chart.process.practice.BP.1
                IFRPrefix = idfArray(0)

                '' until now we have chart.process
                IFRIdentifier = idfArray(1)

                '' now collect the rest
                For i As Int32 = 2 To idfArray.Count - 1
                    ' Everything after CHART is rejoined with dots. Example: "CHART.PRC.P1.x"
                    ' gives Prefix "CHART" and Identifier "PRC.P1.x".
                    IFRIdentifier = IFRIdentifier & SEP & idfArray(i)
                Next

                ' This flag makes initializeIdentifierInformation stop before the default, process
                ' and general question checks.
                IFRIsChartsIdentifier = True

            End If


        End Sub

        ''' <summary>
        ''' Only a one-part identifier listed by DefaultReportIdentifiers counts. A listed name
        ''' followed by more parts falls through to the process check.
        ''' </summary>
        Private Function checkIfDefault(ByRef idfArray As List(Of String)) As Boolean
            If DefaultReportIdentifiers.getDefaultIdentifiers().Contains(idfArray(0)) _
                AndAlso idfArray.Count = 1 Then
                IFRIsDefaultIdentifier = True
                IFRIdentifier = idfArray(0)
                log(Me).Debug("Default: " & Me.Identifier)
            End If
            Return IsDefaultIdentifier
        End Function

        ''' <summary> check if the prefix of a identifier belongs to a process </summary>
        ''' <param name="idfArray">An array containing the words of the identifier</param>
        ''' <returns> true: it's a process identifier </returns>
        Private Function checkIfTypeOfProcessIdentifier(ByRef idfArray As List(Of String)) As Boolean

            ' Process keys carry the prefix, so the first part is looked up as Prefix.part; prefix
            ' "a.b" and parts ["P1", "practice"] look up "a.b.P1". The part count decides the
            ' kind: 1 is the whole process, 2 is a specific entry or process chart, 3 or more is a
            ' layout or specific entry.
            Dim result = False
            Dim processIdentifier As String = ""

            '' -11. make the full process identifier ..processgroup.processid
            ' for instance prefix.PreviewMap.PRC.PRC108-01

            processIdentifier = Prefix & SEP & idfArray(0)

            '' -12. compare process identifier with all process identifiers
            If CurrentQuestToolOperator.SortedProcesses.ContainsValue(processIdentifier) Then
                IFRProcessId = processIdentifier
                result = True

                ' IdentifierProcess must be filled before the specific and layout checks below,
                ' which look up its dictionaries.
                IFRIdentifierProcess = New ReportIdentifierProcess(ProcessId)

                Dim reportGuiData As New ReportGenerator(CurrentQuestToolOperator)
                reportGuiData.setupReportProcessForIdentifier(IdentifierProcess)

                '' -3. add plaintext to identifier to easy up the comparison
                '' could be for instance:
                '' question
                '' question.practice
                '' GQ.risk.possibility
                Select Case idfArray.Count
                ' Note: all process identifiers have to be added to the list of default identifiers
                    '' -4. first case only a processidentifier was identified
                    '' e.g. impr.process
                    '' hence, the complete information of this process have to be displayed
                    Case 1

                        IFRIdentifier = processIdentifier
                        IFRIsProcessIdentifier = True

                    '' -5. second case contains a process identifier and one procent attribute
                    '' e.g. impr.process.practice
                    Case 2

                        '' -6. report the information to the report
                        ' Note: possibility values are not searched for
                        If isTypeOfSpecificIdentifier() Then
                        ElseIf idfArray(1).Equals("ProcessChart") Then
                            ' ProcessChart turns a process identifier into a chart identifier with
                            ' Prefix "CHART" and Identifier "PRC." plus the process id, e.g.
                            ' "PRC.a.b.P1".
                            IFRIsChartsIdentifier = True
                            IFRPrefix = "CHART"
                            IFRIdentifier = "PRC" & SEP & ProcessId
                            ' A group given in the template wins. The guard also keeps Add from
                            ' throwing on a duplicate key.
                            If Not ParamList.ContainsKey("group") Then
                                ParamList.Add("group", "PRC")
                            End If
                            ' Forced True because the group parameter now exists even if the
                            ' template gave none.
                            IFRHasParams = True
                        Else
                            '' in this case all attributes of the processgroup will be printed
                            '' will be ignored at the moment
                            IFRIsValidIdentifier = False
                        End If

                    '' -7. third case it's an attribute of an process

                    Case Else
                        ' isTypeOfLayoutIdentifier reads idfArray(2), so it must stay in this
                        ' branch, where at least three parts exist. Layout is tried first, so a
                        ' key found in both places is treated as a layout.
                        If isTypeOfLayoutIdentifier(idfArray) Then
                        ElseIf isTypeOfSpecificIdentifier() Then
                        Else
                            ' result stays True, so the caller stops without trying general
                            ' questions.
                            IFRIsValidIdentifier = False
                        End If
                End Select

            End If
            '' -15. compare identifier
            Return result
        End Function

        ''' <summary> check if the prefix of a identifier belongs to a general question </summary>
        ''' <param name="idfArray">An array containing the words of the identifier</param>
        ''' <returns> true: it's a general question identifier </returns>
        Private Function checkIfTypeOfGQIdentifier(ByRef idfArray As List(Of String)) As Boolean

            '' -21. compare process identifier with all process identifiers
            If idfArray.Count >= 2 AndAlso
                    CurrentQuestToolOperator.SortedGQs.ContainsValue(idfArray(0) & SEP & idfArray(1)) Then
                '' -10. make the full process identifier ..processgroup.processid
                ' for instance prefix.GQ.risk
                IFRProcessId = idfArray(0) & SEP & idfArray(1)

                ' General question keys are the first two parts without the prefix; parts ["GQ",
                ' "risk", "possibility"] look up "GQ.risk". ProcessId and IdentifierProcess are
                ' set before the part count is checked.
                IFRIdentifierProcess = New ReportIdentifierProcess(ProcessId)

                Dim reportGuiData As New ReportGenerator(CurrentQuestToolOperator)
                reportGuiData.setupReportProcessForIdentifier(IdentifierProcess)

                '' -11. fourth case it's an attribute of a process
                If idfArray.Count = 2 Then
                    ' Exactly two parts select the whole general question.
                    IFRIsGeneralQuestionIdentifier = True
                    IFRIdentifier = ProcessId
                    Return True
                Else
                    If isTypeOfSpecificIdentifier() Then
                        Return True
                    ElseIf isShortenedGQIdentifier(idfArray) Then
                        Return True
                    End If
                End If

            ElseIf isShortenedGQIdentifier(idfArray) Then
                ' When the first two parts name no general question, every general question is
                ' tried as an implied leading part.
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Tries each general question id as a leading part. With id "GQ.risk" and parts
        ''' ["possibility"], the candidate is "GQ.risk.possibility". The first candidate in
        ''' SortedGQs enumeration order that isTypeOfSpecificIdentifier accepts wins. Each candidate
        ''' sets up a fresh ReportIdentifierProcess, so the cost grows with the number of general
        ''' questions.
        ''' </summary>
        Private Function isShortenedGQIdentifier(ByRef idfArray As List(Of String)) As Boolean

            '' -21. compare process identifier with all general question identifiers
            For Each gq As KeyValuePair(Of Int32, String) In CurrentQuestToolOperator.SortedGQs

                Dim gqProcessId As String = gq.Value

                ' CoreIdentifier is overwritten for every candidate and is not restored when none
                ' matches.
                IFRcoreIdentifier = gqProcessId
                IFRIdentifierProcess = New ReportIdentifierProcess(gqProcessId)

                Dim rptGen As New ReportGenerator(CurrentQuestToolOperator)
                rptGen.setupReportProcessForIdentifier(IdentifierProcess)

                For Each part As String In idfArray
                    IFRcoreIdentifier = IFRcoreIdentifier & SEP & part
                Next

                If isTypeOfSpecificIdentifier() Then
                    IFRProcessId = gqProcessId
                    Return True
                End If

            Next
            Return False
        End Function

        ''' <summary>
        ''' Reads idfArray(1) and idfArray(2), so at least three parts are required. The layout key
        ''' is the second and third part; parts ["P1", "practice", "layout"] give "practice.layout".
        ''' </summary>
        Private Function isTypeOfLayoutIdentifier(ByRef idfArray As List(Of String)) As Boolean

            '' -2. there could be a layout identifier like
            '' impr.process.practice.layout.layoutname
            Dim layoutKey As String
            Dim result = False

            '' -3. this code will perform the comparison
            layoutKey = idfArray(1) & SEP & idfArray(2)
            If IdentifierProcess.IdentifierLayouts.ContainsKey(layoutKey) Then
                IFRLayoutId = layoutKey
                result = True
                ' Exactly three parts select the whole layout. With more parts only LayoutId is
                ' set, Identifier stays empty, and the method still returns True.
                If idfArray.Count = 3 Then
                    IFRIdentifier = layoutKey
                    IFRIsLayoutIdentifier = True
                End If
            End If
            Return result
        End Function


        ''' <summary>
        ''' IdentifierProcess must already be set up. If any part equals "GQ", CoreIdentifier is
        ''' used as the key as it stands. Otherwise the prefix is prepended: prefix "a.b" and
        ''' "P1.practice" give "a.b.P1.practice". IdentifierDictionary uses the default comparer, so
        ''' the match is case-sensitive.
        ''' </summary>
        Private Function isTypeOfSpecificIdentifier() As Boolean
            Dim identifierscheme As String
            Dim isSpecificIdentifier = False

            identifierscheme = ""

            ''exception-handling specific-scheme GQ
            If CoreIdentifier.Split(CType(SEP, Char)).Contains("GQ") Then
                identifierscheme = CoreIdentifier
            Else
                identifierscheme = Prefix & SEP & CoreIdentifier
            End If


            If IdentifierProcess.IdentifierDictionary.ContainsKey(identifierscheme) Then
                isSpecificIdentifier = True
                IFRIdentifier = identifierscheme
                IFRIsSpecificIdentifier = True
            End If

            Return isSpecificIdentifier
        End Function

    End Class

End Namespace
