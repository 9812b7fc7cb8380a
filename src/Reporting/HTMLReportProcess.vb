' Holds the state of one process in an HTML report behind the IReportProcess properties: its
' layout areas, its process id, two layout strings and their parsed root nodes. The properties
' only store and return their backing fields, so callers may set them in any order.
' encodeStringToHTML is a standalone helper that turns plain text with line breaks and Chr(149)
' bullet characters into HTML.
Namespace Reporting
''' <summary>
''' Class for html reporting processes
''' </summary>
Public Class HTMLReportProcess
    Implements IReportProcess

    Private HRPLayoutAreas As New ArrayList
    Private HRPProcessId As String
    Private HRPLayoutString As String
    Private HRPRootNode As Torrelio.QuestTool.GuiParsing.LayoutNode
    Private HRPProcessValues As New Hashtable
    Private HRPDirectoryPath As String
    Private HRPWeltadexLayoutString As String
    Private HRPWeltadexLayoutNode As Torrelio.QuestTool.GuiParsing.LayoutNode

    Public ReadOnly Property LayoutAreas() As System.Collections.ArrayList Implements IReportProcess.LayoutAreas
        Get
            Return HRPLayoutAreas
        End Get
    End Property

    Public Property ProcessId() As String Implements IReportProcess.ProcessId
        Get
            Return HRPProcessId
        End Get
        Set(ByVal value As String)
            HRPProcessId = value
        End Set
    End Property

    Public Property LayoutString() As String Implements IReportProcess.LayoutString
        Get
            Return HRPLayoutString
        End Get
        Set(ByVal value As String)
            HRPLayoutString = value
        End Set
    End Property

    Public Property RootNode() As GuiParsing.LayoutNode Implements IReportProcess.RootNode
        Get
            Return HRPRootNode
        End Get
        Set(ByVal value As GuiParsing.LayoutNode)
            HRPRootNode = value
        End Set
    End Property

    Public Property WeltadexLayoutString() As String Implements IReportProcess.WeltadexLayoutString
        Get
            Return HRPWeltadexLayoutString
        End Get
        Set(ByVal value As String)
            HRPWeltadexLayoutString = value
        End Set
    End Property

    Public Property WeltadexNode() As Torrelio.QuestTool.GuiParsing.LayoutNode Implements IReportProcess.WeltadexNode
        Get
            Return HRPWeltadexLayoutNode
        End Get
        Set(ByVal value As Torrelio.QuestTool.GuiParsing.LayoutNode)
            HRPWeltadexLayoutNode = value
        End Set
    End Property

#Region "Help methods"
    ''' <summary>
    ''' Text without a Chr(149) bullet only gets each Environment.NewLine replaced by &lt;br/&gt;.
    ''' Text with a bullet is walked character by character. The first bullet opens
    ''' &lt;ul&gt;&lt;li&gt; and later ones open &lt;li&gt;. A newline closes an open item with
    ''' &lt;/li&gt; and otherwise becomes &lt;br/&gt;. One &lt;/ul&gt; goes after the last
    ''' &lt;/li&gt;, so the text keeps a single list even if bullets are spread apart.
    ''' </summary>
    Public Function encodeStringToHTML(ByVal givenText As String) As String
        Dim textBuilder As String = ""

        If givenText.IndexOf(Chr(149)) > -1 Then
            Dim firstBullet As Boolean = True
            Dim insertClose As Integer
            Dim isBullet As Boolean = False
            For Each c As Char In givenText.ToCharArray
                Select Case c
                    Case Chr(149)
                        If firstBullet = False Then
                            textBuilder += "<li>"
                            isBullet = True
                        Else
                            textBuilder += "<ul><li>"
                            isBullet = True
                            firstBullet = False
                        End If
                    ' Only the first character of Environment.NewLine is matched, which is CR on
                    ' Windows. The LF that follows falls to Case Else and is copied unchanged.
                    Case CChar(Environment.NewLine.ToCharArray.GetValue(0))
                        If isBullet = True Then
                            textBuilder += "</li>"
                            isBullet = False
                        Else
                            textBuilder += "<br/>"
                        End If
                    Case Else
                        textBuilder += c
                End Select
            Next

            ' Text that ends inside a bullet item still gets that item closed, so the search below
            ' finds it.
            If isBullet = True Then
                textBuilder += "</li>"
            End If

            ' Adding 5, the length of "</li>", puts </ul> directly after the last closing tag, and
            ' any text after it stays outside the list. Example: bullet, "a", CR LF, "b" gives
            ' "<ul><li>a</li></ul>", then LF and "b".
            insertClose = textBuilder.LastIndexOf("</li>")

            If insertClose > -1 Then
                insertClose += 5
                textBuilder = textBuilder.Insert(insertClose, "</ul>")
            End If
        Else
            ' Without bullets no tag state is needed, so one replace covers the whole text.
            textBuilder = givenText.Replace(Environment.NewLine, "<br/>")
        End If

        Return textBuilder
    End Function
#End Region
End Class
End Namespace
