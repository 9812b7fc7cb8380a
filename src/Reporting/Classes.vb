' Turns a report identifier into a plain-text rendering of its layout tree, and holds shared chart
' defaults and progress values for reporting. getTextForIdentifier classifies the identifier
' through ReportIdentifier, returns a fixed marker for default and process identifiers, and
' otherwise prepares a ReportIdentifierProcess and hands the chosen root LayoutNode to
' DrawTestRecursive. DrawTestRecursive walks the tree depth-first, filters nodes by display level
' and note setting, and appends a labelled text per field or text node, reading values through
' CurrentQuestToolOperator. ReportGlobalChartSettings keeps process-wide shared values, and
' ReportStatusBarValues holds minimum, maximum, current value and status texts.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports Torrelio.QuestTool.Diagramming
Imports Torrelio.QuestTool.PaPwc.Estimation
Imports C1.Win.C1Chart
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Common
Imports Torrelio.QuestTool.Reporting.C1.Win.C1FlexGrid
Imports C1.Win.C1SpellChecker

Imports Word = NetOffice.WordApi
Imports Excel = NetOffice.ExcelApi
Imports Ppt = NetOffice.PowerPointApi
Imports O = NetOffice.OfficeApi

Imports Torrelio.QuestTool.GuiParsing
Imports Torrelio.QuestTool.GuiParsing.ReportStructure
Imports Torrelio.QuestTool.TorrelioTextbox
Imports Torrelio.QuestTool.Logging
Imports Torrelio.QuestTool.Assessment.UserInput
Imports Torrelio.QuestTool.Assessment.UserFieldDefinitions
Imports Torrelio.QuestTool.Assessment.StandardTexts


Namespace Reporting

    Partial Public Class ReportGenerator
        Implements IDisposable


        ''' <summary>
        ''' Returns an empty string for an invalid identifier, the marker "defaultIdentifier" or
        ''' "processIdentifier" for those kinds, and otherwise the rendered text of the identifier's
        ''' tree, which includes notes and display levels -3 through 3.
        ''' </summary>
        Public Function getTextForIdentifier(ByVal identifier As String) As String
            Dim macro$ = ""
            ' The report process is built for the operator's current process, so the output refers
            ' to that process and not to one chosen by the caller.
            Dim procID = CurrentQuestToolOperator.CurrentProcess.ProcessId
            Dim repProcess As New ReportIdentifierProcess(procID)

            '''' Pruefen, ob der gewählte Identifikator eine Eigenschaft, eine Prozesseigenschaft oder ein Layout Element ist oder nicht ''''
            Dim currentRepIden As New ReportIdentifier(identifier, CurrentQuestToolOperator)
            If currentRepIden.IsValid Then
                If currentRepIden.IsDefaultIdentifier Then
                    Logger.log(Me).Debug("Default Identifier")
                    ' Returns before setupReportProcessForIdentifier, so repProcess is not
                    ' prepared for default identifiers.
                    macro$ = "defaultIdentifier"
                    Return macro$
                ElseIf currentRepIden.IsProcessIdentifier Then
                    Logger.log(Me).Debug("Process Identifier")
                    setupReportProcessForIdentifier(repProcess)
                    ' macro$ is still empty here, so the result is exactly "processIdentifier";
                    ' repProcess is not used by this method after the setup call.
                    Return "processIdentifier" & macro$
                Else
                    ' Setup runs before both lookups below, which read from repProcess.
                    setupReportProcessForIdentifier(repProcess)
                    If currentRepIden.IsLayoutIdentifier Then
                        Dim rootLayout As LayoutNode = repProcess.IdentifierLayouts(currentRepIden.Identifier)
                        macro$ = DrawTestRecursive(rootLayout, repProcess, 3, True)
                    End If
                    ' Both checks run independently: an identifier that is both a layout and a
                    ' specific identifier ends with this second rendering, replacing the layout
                    ' text in macro$.
                    If currentRepIden.IsSpecificIdentifier Then
                        macro$ = DrawTestRecursive(repProcess.IdentifierDictionary(currentRepIden.Identifier), repProcess, 3, True)
                    End If
                End If
            End If
            Return macro$
        End Function

        ''' <summary>
        ''' Builds text for the descendants of parentNode, not for parentNode itself: each child's
        ''' own text is appended, then its subtree through the recursive call, giving a depth-first
        ''' pre-order result. Returns an empty string, without descending, while
        ''' CurrentQuestToolOperator.Assessment is Nothing.
        ''' </summary>
        Public Function DrawTestRecursive(ByVal parentNode As LayoutNode, ByRef reportProcess As ReportIdentifierProcess, ByVal maxDisplayLevel As Integer, ByVal displayNotes As Boolean) As String
            Dim r As String = ""
            If Not (CurrentQuestToolOperator.Assessment Is Nothing) Then
                Dim i As Integer
                For i = 0 To parentNode.ChildNodes.Count - 1
                    Dim layoutElement As LayoutNode = parentNode.ChildNodes.Item(i)
                    ' A missing or unconvertible display level counts as 0: "undefined" skips the
                    ' conversion, and text CInt cannot convert raises InvalidCastException, which
                    ' is ignored so displayLevel keeps 0.
                    Dim displayLevel As Integer = 0
                    If layoutElement.DisplayLevel <> "undefined" Then
                        Try
                            displayLevel = CInt(layoutElement.DisplayLevel)
                        Catch ex As InvalidCastException
                        End Try

                    End If

                    ' Negative levels pass only when displayNotes is True, and the absolute level
                    ' must not exceed maxDisplayLevel. With maxDisplayLevel 3: level -2 passes
                    ' only with notes on, level 2 always passes, level 4 or -4 never does.
                    If ((displayNotes = True) Or (displayLevel >= 0)) And (Math.Abs(displayLevel) <= maxDisplayLevel) Then
                        ' Node types other than "field" and "text", and unmatched field types, add
                        ' no text of their own, but their children are still visited by the
                        ' recursive call below.
                        Select Case layoutElement.NodeType
                            Case "field"
                                Select Case layoutElement.FieldType
                                    Case "prozessspezificText"
                                        Dim process As StandardTextsProcessDimension.Process = CurrentQuestToolOperator.Assessment.StandardTextsPD.Processes(reportProcess.ProcessId)
                                        Dim prozSpecText As String = CurrentQuestToolOperator.GetProcessSpecificText(process, layoutElement.Content, layoutElement.ObjectNumber, layoutElement.ProcessAttributeNumber).ProcSpecText
                                        r = r & prozSpecText

                                    Case "UserField"
                                        ' The field definition is looked up by the node's Content;
                                        ' when it is Nothing, the node adds no text.
                                        Dim userFieldDef As UserField = CurrentQuestToolOperator.Assessment.UserFields.UserFieldsList(layoutElement.Content)

                                        If Not userFieldDef Is Nothing Then
                                            Dim control As New Windows.Forms.Control
                                            Dim userFieldValue As String = ""
                                            ' Values are keyed as Content;ObjectNumber, e.g.
                                            ' Content "NotePA" with ObjectNumber "2.1" gives the
                                            ' key "NotePA;2.1".
                                            Dim key = layoutElement.Content & ";" & layoutElement.ObjectNumber
                                            ' For object numbers ending in ".GQ" a value is first
                                            ' read through GetUserValueGQ, but it is replaced
                                            ' below whenever the process has an entry in
                                            ' UserDataListProcesses.
                                            If layoutElement.ObjectNumber.EndsWith(".GQ") Then ' For old reports
                                                userFieldValue = CurrentQuestToolOperator.GetUserValueGQ(key, layoutElement.ObjectNumber)
                                            End If
                                            Dim aep As AssessedProcessEntry = CurrentQuestToolOperator.Assessment.UserData.UserDataListProcesses(reportProcess.ProcessId)
                                            If Not IsNothing(aep) Then
                                                Dim uservalue As UserValue = aep.ProcessUserValues(key)
                                                userFieldValue = uservalue.TextValue
                                            End If

                                            Select Case userFieldDef.Type
                                                Case "ratingField"
                                                    ' A stored rating of "-1" is treated as no rating,
                                                    ' so only the label is written.
                                                    If userFieldValue.Equals("-1") Then
                                                        userFieldValue = ""
                                                    End If
                                                    r &= "Rating Field: " & userFieldValue
                                                Case "TextOnly"
                                                    ' The NotePA field is left out when notes are off;
                                                    ' other TextOnly fields are always written.
                                                    If layoutElement.Content.Equals("NotePA") AndAlso displayNotes = False Then
                                                        Exit Select
                                                    End If
                                                    r &= "TextOnly:" & userFieldValue
                                                Case "RTF"
                                                    ' With notes off, or with nothing stored, RTF fields
                                                    ' add nothing, not even their label.
                                                    If displayNotes = False Or String.IsNullOrEmpty(userFieldValue) Then
                                                        Exit Select
                                                    End If

                                                    ' The RTF is loaded into a hmstextbox and its Text
                                                    ' read back, so only plain text reaches the output;
                                                    ' Using disposes the control afterwards.
                                                    Using rtfToText As New hmstextbox()
                                                        rtfToText.Rtf = userFieldValue
                                                        r &= "RTF: " & rtfToText.Text
                                                    End Using
                                                Case "EvidenceCombo"
                                                    Dim EvidenceComboText As String = ""
                                                    If Not String.IsNullOrEmpty(userFieldValue) Then
                                                        ' Stored codes 0 to 3 map to localized resource
                                                        ' texts; any other number leaves the text empty so
                                                        ' only the label is written, an empty value shows as
                                                        ' not inspected, and text CInt cannot convert raises
                                                        ' an exception out of this method.
                                                        Select Case CInt(userFieldValue)
                                                            Case 0
                                                                EvidenceComboText += My.Resources.Resources.cmbItemInspected
                                                            Case 1
                                                                EvidenceComboText += My.Resources.Resources.cmbItemMissing
                                                            Case 2
                                                                EvidenceComboText += My.Resources.Resources.cmbItemNotInspected
                                                            Case 3
                                                                EvidenceComboText += My.Resources.Resources.cmbItemNoStatement
                                                        End Select
                                                    Else
                                                        EvidenceComboText += My.Resources.Resources.cmbItemNotInspected
                                                    End If
                                                    r &= "Evidence Combo: " & EvidenceComboText
                                                Case "Checkbox"
                                                    Dim checkBoxText As String
                                                    checkBoxText = ""
                                                    ' Only the exact value "1" counts as checked; the
                                                    ' result is an HTML-style attribute text with a
                                                    ' leading space, while an unchecked box leaves only
                                                    ' the label.
                                                    If userFieldValue = "1" Then
                                                        checkBoxText = " checked=""checked"""
                                                    Else
                                                        checkBoxText = ""
                                                    End If
                                                    r &= "CheckBox: " & checkBoxText
                                                Case "Combobox"
                                                    ' Label and value are joined without a separator, so
                                                    ' a value "2" gives "ComboBox2".
                                                    r &= "ComboBox" & userFieldValue
                                                Case "Option"
                                                    Dim optionsText As String
                                                    optionsText = ""
                                                    If userFieldValue = "1" Then
                                                        ' As with Checkbox only "1" counts, but this
                                                        ' attribute text has no leading space.
                                                        optionsText = "checked=""checked"""
                                                    End If
                                                    r &= "Option: " & optionsText
                                            End Select
                                        End If

                                    Case "fixText"
                                        Dim fText As String = CurrentQuestToolOperator.GetFixText(layoutElement.Content)
                                        r = r & "FixText: " & fText

                                End Select
                            Case "text"
                                ' Text nodes are matched after trimming; "%nbsp;" and "br" both
                                ' become a line break, "hr" stays the markup "<hr/>", and any
                                ' other text content is dropped.
                                Dim nodeContent As String = layoutElement.Content.Trim
                                Select Case nodeContent

                                    Case "%nbsp;"
                                        r &= Environment.NewLine
                                    Case "br"
                                        r &= Environment.NewLine
                                    Case "hr"
                                        r = r & "<hr/>"
                                End Select
                        End Select
                    End If
                    ' Children are visited even when this node failed the display filter, so
                    ' descendants of a filtered node still appear if they pass the filter
                    ' themselves.
                    r = r & DrawTestRecursive(layoutElement, reportProcess, maxDisplayLevel, displayNotes)
                Next
            End If
            Return r
        End Function

        ''' <summary>
        ''' Members start at 1, so the default value 0 matches neither action.
        ''' </summary>
        Private Enum CryptoAction As Integer
            ActionEncrypt = 1
            ActionDecrypt = 2
        End Enum

    End Class

    ''' <summary>
    ''' All members are Shared and the class is NotInheritable, so these values form one set for the
    ''' whole process: a change through a settable property is seen by every later reader.
    ''' </summary>
    Public NotInheritable Class ReportGlobalChartSettings

        '''''''''''''''''''''''''''''''''GCS Global Chart Settings ''''''''''''''''''''''''''''''''''''''''''
        Private Shared RGCSBackColor As Color = Color.White
        Public Shared ReadOnly Property BackColor() As Color
            Get
                Return RGCSBackColor
            End Get
        End Property

        Private Shared RGCSInitialWidth As Integer = 700
        Public Shared ReadOnly Property InitialWidth() As Integer
            Get
                Return RGCSInitialWidth
            End Get
        End Property

        Private Shared RGCSInitialHeight As Integer = 500
        Public Shared ReadOnly Property InitialHeight() As Integer
            Get
                Return RGCSInitialHeight
            End Get
        End Property

        Private Shared RGCS3DSettings() As Integer = {0, 40, 40, 0}
        ''' <summary>
        ''' ReadOnly only stops the array from being replaced; the property returns the shared array
        ''' itself, so changing an element changes the setting for all callers. The same holds for
        ''' GridSettings and AxisYMaxMin.
        ''' </summary>
        Public Shared ReadOnly Property ThreeDSettings() As Integer()
            Get
                Return RGCS3DSettings
            End Get
        End Property

        Private Shared RGCSChartType As Chart2DTypeEnum = CType(9, Chart2DTypeEnum)
        Public Shared ReadOnly Property ChartType() As Chart2DTypeEnum
            Get
                Return RGCSChartType
            End Get
        End Property

        Private Shared RGCSShowOutline As Boolean = False
        Public Shared ReadOnly Property ShowOutline() As Boolean
            Get
                Return RGCSShowOutline
            End Get
        End Property

        Private Shared RGCSStacked As Boolean = True
        Public Shared ReadOnly Property Stacked() As Boolean
            Get
                Return RGCSStacked
            End Get
        End Property

        Private Shared RGCSAnnoMethod As AnnotationMethodEnum = CType(1, AnnotationMethodEnum)
        Public Shared ReadOnly Property AnnoMethod() As AnnotationMethodEnum
            Get
                Return RGCSAnnoMethod
            End Get
        End Property

        ''' <summary>
        ''' Settings stored as strings must be converted by callers element by element.
        ''' </summary>
        Private Shared RGCSGridSettings() As String = {"True", "False", "1"}
        Public Shared ReadOnly Property GridSettings() As String()
            Get
                Return RGCSGridSettings
            End Get
        End Property

        Private Shared RGCSTickMajor As TickMarksEnum = CType(0, TickMarksEnum)
        Public Shared ReadOnly Property TickMajor() As TickMarksEnum
            Get
                Return RGCSTickMajor
            End Get
        End Property

        Private Shared RGCSTickMinor As TickMarksEnum = CType(2, TickMarksEnum)
        Public Shared ReadOnly Property TickMinor() As TickMarksEnum
            Get
                Return RGCSTickMinor
            End Get
        End Property

        Private Shared RGCSAxisYMaxMin() As String = {"3", "0", "True"}
        Public Shared ReadOnly Property AxisYMaxMin() As String()
            Get
                Return RGCSAxisYMaxMin
            End Get
        End Property

        Private Shared RGCSShow3D As Boolean = False
        Public Shared Property Show3D() As Boolean
            Get
                Return RGCSShow3D
            End Get
            Set(ByVal Value As Boolean)
                RGCSShow3D = Value
            End Set
        End Property

        Private Shared RGCSShowValues As String = ""
        Public Shared Property ShowValues() As String
            Get
                Return RGCSShowValues
            End Get
            Set(ByVal Value As String)
                RGCSShowValues = Value
            End Set
        End Property

        Private Shared RGCSShowFilled As Boolean = False
        Public Shared Property ShowFilled() As Boolean
            Get
                Return RGCSShowFilled
            End Get
            Set(ByVal Value As Boolean)
                RGCSShowFilled = Value
            End Set
        End Property

        Private Shared RGCSMainFontSize As Integer = 8
        Public Shared Property MainFontSize() As Integer
            Get
                Return RGCSMainFontSize
            End Get
            Set(ByVal Value As Integer)
                RGCSMainFontSize = Value
            End Set
        End Property

        Private Shared RGCSWhatToShow As Integer = 0
        Public Shared Property WhatToShow() As Integer
            Get
                Return RGCSWhatToShow
            End Get
            Set(ByVal Value As Integer)
                RGCSWhatToShow = Value
            End Set
        End Property

        ''' <summary>
        ''' Orientation is free text; the default is "horizontal" and the setter accepts any string.
        ''' </summary>
        Private Shared RGCSOrientation As String = "horizontal"
        Public Shared Property Orientation() As String
            Get
                Return RGCSOrientation
            End Get
            Set(ByVal Value As String)
                RGCSOrientation = Value
            End Set
        End Property

        ''' <summary>
        ''' Each of these auto-properties returns the same object to every caller, so the single
        ''' shared Font must not be disposed by one user while others still draw with it.
        ''' </summary>
        Public Shared Property LABEL_FONT As Font = New Font("Tahoma", 8)
        Public Shared Property LABEL_BACK_COLOR As Color = Color.Transparent
        Public Shared Property LABEL_FORE_COLOR As Color = Color.Black
        Public Shared Property LABEL_BORDER_STYLE As BorderStyleEnum = CType(1, BorderStyleEnum)

    End Class

    ''' <summary>
    ''' Holds the values a progress display needs. MinValue can only be set through the constructor,
    ''' and no setter keeps CurrentValue between MinValue and MaxValue.
    ''' </summary>
    Public Class ReportStatusBarValues

        Private RSBMinValue As Integer = 0
        Private RSBMaxValue As Integer = 0
        Private RSBCurrentValue As Integer = 0
        Private RSBStatusText As String = ""
        Private RSBOptionalStatusText As String = ""

        Public ReadOnly Property MinValue() As Integer
            Get
                Return RSBMinValue
            End Get
        End Property

        Public Property MaxValue() As Integer
            Get
                Return RSBMaxValue
            End Get
            Set(ByVal Value As Integer)
                RSBMaxValue = Value
            End Set
        End Property

        Public Property CurrentValue() As Integer
            Get
                Return RSBCurrentValue
            End Get
            Set(ByVal Value As Integer)
                RSBCurrentValue = Value
            End Set
        End Property

        Public Property StatusText() As String
            Get
                Return RSBStatusText
            End Get
            Set(ByVal Value As String)
                RSBStatusText = Value
            End Set
        End Property

        Public Property OptionalStatusText() As String
            Get
                Return RSBOptionalStatusText
            End Get
            Set(ByVal Value As String)
                RSBOptionalStatusText = Value
            End Set
        End Property

        ''' <summary>
        ''' Leaves minimum, maximum and current value at 0 and both texts empty.
        ''' </summary>
        Public Sub New()
            'empty
        End Sub

        ''' <summary>
        ''' Progress starts at the minimum: New(10, 50, "Loading") gives MinValue 10, CurrentValue
        ''' 10 and MaxValue 50.
        ''' </summary>
        Public Sub New(ByVal minValue As Integer, ByVal maxValue As Integer, ByVal statusText As String)
            RSBMinValue = minValue
            RSBCurrentValue = minValue
            RSBMaxValue = maxValue
            RSBStatusText = statusText
        End Sub

    End Class

End Namespace
