Namespace TorrelioTextbox
    ''' <summary>
    ''' This class corrects all possible error chars of the string
    ''' </summary>
    Public Class RTFToHTMLAF

        ''' <summary>
        ''' These fields hold which tags are open in the HTML built so far. One instance should
        ''' serve one conversion pass, so that every tag opened here is closed here.
        ''' </summary>
        Private RTHHtmlBackColor As String = ""
        Private RTHHtmlBackColorStarted As Boolean = False
        Private RTHHtmlForeColor As String = ""
        Private RTHHtmlForeColorStarted As Boolean = False
        Private RTHIsBullet As Boolean = False
        Private RTHIsBold As Boolean = False
        Private RTHIsUnderline As Boolean = False
        Private RTHIsItalic As Boolean = False
        Private RTHPendingHighSurrogate As String = ""

        Private Property HtmlBackColor As String
            Get
                Return RTHHtmlBackColor
            End Get
            Set(value As String)
                RTHHtmlBackColor = value
            End Set
        End Property

        Private Property HtmlBackColorStarted As Boolean
            Get
                Return RTHHtmlBackColorStarted
            End Get
            Set(value As Boolean)
                RTHHtmlBackColorStarted = value
            End Set
        End Property

        Private Property HtmlForeColor As String
            Get
                Return RTHHtmlForeColor
            End Get
            Set(value As String)
                RTHHtmlForeColor = value
            End Set
        End Property

        Private Property HtmlForeColorStarted As Boolean
            Get
                Return RTHHtmlForeColorStarted
            End Get
            Set(value As Boolean)
                RTHHtmlForeColorStarted = value
            End Set
        End Property

        Public Property IsBullet As Boolean
            Get
                Return RTHIsBullet
            End Get
            Set(value As Boolean)
                RTHIsBullet = value
            End Set
        End Property

        Public Property IsBold As Boolean
            Get
                Return RTHIsBold
            End Get
            Set(value As Boolean)
                RTHIsBold = value
            End Set
        End Property

        Public Property IsUnderline As Boolean
            Get
                Return RTHIsUnderline
            End Get
            Set(value As Boolean)
                RTHIsUnderline = value
            End Set
        End Property

        Public Property IsItalic As Boolean
            Get
                Return RTHIsItalic
            End Get
            Set(value As Boolean)
                RTHIsItalic = value
            End Set
        End Property
        ''' <summary>
        ''' Constructor of RTFToHTMLAF
        ''' </summary>
        Public Sub New(htmlBackColor As String, htmlForeColor As String)
            Me.HtmlBackColor = htmlBackColor
            Me.HtmlForeColor = htmlForeColor
        End Sub

        ''' <summary>
        ''' Checks if String is a new Line, returns value
        ''' </summary>
        ''' <param name="stringToCheck">String which should be checked</param>
        ''' <returns>value if string is a newline</returns>
        Public Function isNewLine(ByVal stringToCheck As String) As Boolean
            ' This is true for the full NewLine pair and also for either of its two chars alone. A
            ' caller passing one char at a time therefore gets true for each half of the pair.
            If stringToCheck = System.Environment.NewLine Or
                stringToCheck = vbCr Or
                stringToCheck = vbLf Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Checks if new BackColor differs from old backcolor, returns result
        ''' </summary>
        ''' <param name="newBackColor">BackColor which should be checked</param>
        ''' <returns>value if backcolor changed</returns>
        Public Function backColorChanged(ByVal newBackColor As String) As Boolean
            ' String.Equals is ordinal and case-sensitive, so "Red" and "red" count as a change. A
            ' Nothing argument throws here because Equals is called on it.
            If newBackColor.Equals(HtmlBackColor) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Changes the BackColor to the new String
        ''' </summary>
        ''' <param name="newBackColor">New BackColor as String</param>
        ''' <returns>returns a string with new opening and closing tags</returns>
        Public Function changeBackColor(ByVal newBackColor As String) As String
            Dim changeString As String = ""
            ' The field is set first because the opening tag below reads it.
            HtmlBackColor = newBackColor ' Set new BackColor

            ' The old span is closed before the new one opens, so background spans never nest and
            ' at most one is open at a time.
            If HtmlBackColorStarted = True Then
                changeString = changeString + "</span>" ' close span tag if it is open
                HtmlBackColorStarted = False
            End If

            ' For example, "#FF0000" yields <span style="background-color:#FF0000">, and the span
            ' stays open until the next colour change or closeTags.
            changeString = changeString + "<span style=""background-color:" + HtmlBackColor + """>" 'Open span tag
            HtmlBackColorStarted = True
            Return changeString
        End Function

        ''' <summary>
        ''' Checks if new ForeColor differs from old ForeColor, returns result
        ''' </summary>
        ''' <param name="newForeColor">ForeColor which should be checked</param>
        ''' <returns>value if forecolor changed</returns>
        Public Function foreColorChanged(ByVal newForeColor As String) As Boolean
            ' This has the same ordinal, case-sensitive rule as backColorChanged, and a Nothing
            ' argument throws.
            If newForeColor.Equals(HtmlForeColor) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Changes the ForeColor to the new String
        ''' </summary>
        ''' <param name="newForeColor">New ForeColor as String</param>
        ''' <returns>returns a string with new opening and closing tags</returns>
        Public Function changeForeColor(ByVal newForeColor As String) As String
            Dim changeString As String = ""
            ' As with the background colour, the field is updated before the tag is built, and any
            ' open font tag is closed first so font tags never nest.
            HtmlForeColor = newForeColor

            If HtmlForeColorStarted = True Then
                changeString = changeString + "</font>"
                HtmlForeColorStarted = False
            End If

            changeString = changeString + "<font color=""" + HtmlForeColor + """>"
            HtmlForeColorStarted = True
            Return changeString
        End Function

        ''' <summary>
        ''' Checks if new Bullet differs from old Bullet, returns result
        ''' </summary>
        ''' <param name="newIsBullet">Bullet value which should be checked</param>
        ''' <returns>value if Bullet changed</returns>
        Public Function bulletChanged(ByVal newIsBullet As Boolean) As Boolean
            If newIsBullet.Equals(IsBullet) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Changes the Bullet to the new value
        ''' </summary>
        ''' <param name="newValue">New Bullet value</param>
        ''' <returns>returns a string with new opening and closing tags</returns>
        Public Function changeBullet(ByVal newValue As Boolean) As String
            Dim changeString As String = ""
            ' The emitted tag depends only on the current state, not on newValue. Calling with an
            ' unchanged value still toggles the markup, so call this only after bulletChanged
            ' returned True.
            If IsBullet = True Then
                changeString = changeString + "</li></ul>"
            Else
                changeString = changeString + "<ul><li>"
            End If
            IsBullet = newValue
            Return changeString
        End Function

        ''' <summary>
        ''' Checks if new Bold differs from old Bold, returns result
        ''' </summary>
        ''' <param name="newIsBold">Bold value which should be checked</param>
        ''' <returns>value if Bold property changed</returns>
        Public Function boldChanged(ByVal newIsBold As Boolean) As Boolean
            If newIsBold.Equals(IsBold) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Changes the Bold to the new value
        ''' </summary>
        ''' <param name="newValue">New Bold value</param>
        ''' <returns>returns a string with new opening and closing tags</returns>
        Public Function changeBold(ByVal newValue As Boolean) As String
            Dim changeString As String = ""
            ' This toggles like changeBullet, so check boldChanged first.
            If IsBold = True Then
                changeString = changeString + "</b>"
            Else
                changeString = changeString + "<b>"
            End If
            IsBold = newValue
            Return changeString
        End Function

        ''' <summary>
        ''' Checks if new Italic differs from old Italic, returns result
        ''' </summary>
        ''' <param name="newIsItalic">Italic value which should be checked</param>
        ''' <returns>value if Italic property changed</returns>
        Public Function italicChanged(ByVal newIsItalic As Boolean) As Boolean
            If newIsItalic.Equals(IsItalic) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Changes the Italic to the new value
        ''' </summary>
        ''' <param name="newValue">New Italic value</param>
        ''' <returns>returns a string with new opening and closing tags</returns>
        Public Function changeItalic(ByVal newValue As Boolean) As String
            Dim changeString As String = ""
            ' This toggles like changeBullet, so check italicChanged first.
            If IsItalic = True Then
                changeString = changeString + "</i>"
            Else
                changeString = changeString + "<i>"
            End If
            IsItalic = newValue
            Return changeString
        End Function

        ''' <summary>
        ''' Checks if new Underline differs from old Underline, returns result
        ''' </summary>
        ''' <param name="newIsUnderline">Underline value which should be checked</param>
        ''' <returns>value if Underline property changed</returns>
        Public Function underlineChanged(ByVal newIsUnderline As Boolean) As Boolean
            If newIsUnderline.Equals(IsUnderline) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Changes the Underline to the new value
        ''' </summary>
        ''' <param name="newValue">New Underline value</param>
        ''' <returns>returns a string with new opening and closing tags</returns>
        Public Function changeUnderline(ByVal newValue As Boolean) As String
            Dim changeString As String = ""
            ' This toggles like changeBullet, so check underlineChanged first.
            If IsUnderline = True Then
                changeString = changeString + "</u>"
            Else
                changeString = changeString + "<u>"
            End If
            IsUnderline = newValue
            Return changeString
        End Function

        ''' <summary>
        ''' Should be only called from Sender function closeTextTags. Closes all open text tags
        ''' </summary>
        ''' <returns>returns a string with new closing tags</returns>
        Public Function closeTags() As String
            Dim changeString As String = ""
            ' Tags close in the order u, i, b, font, span. Callers must open them in the reverse
            ' order to keep the HTML properly nested.
            If IsUnderline = True Then
                changeString = changeString + Me.changeUnderline(False)
            End If
            If IsItalic = True Then
                changeString = changeString + Me.changeItalic(False)
            End If
            If IsBold = True Then
                changeString = changeString + Me.changeBold(False)
            End If
            ' final render color changes
            If Me.HtmlForeColorStarted = True Then
                HtmlForeColorStarted = False
                changeString = changeString + "</font>"
                ' The placeholder differs from any real colour, so the next colour check reports a
                ' change and the tag is reopened after a line break.
                HtmlForeColor = "Leer"
            End If
            If Me.HtmlBackColorStarted = True Then
                HtmlBackColorStarted = False
                changeString = changeString + "</span>"
                HtmlBackColor = "Leer"
            End If
            Return changeString
        End Function

        ''' <summary>
        ''' Should be only called from Sender function closeBullet. Closes Bullet
        ''' </summary>
        ''' <returns>returns a string with new closing tags</returns>
        Public Function closePossibleBulletList() As String
            Dim changeString As String = ""

            ' When no list is open, this returns an empty string.
            If IsBullet = True Then
                changeString = changeString + Me.changeBullet(False)
            End If

            Return changeString
        End Function

        ''' <summary>
        ''' Creates new line and dependent on a Bullet or Nonbullet text a new string with closing and opening tags
        ''' </summary>
        ''' <returns>returns a string with the new line and new opening and closing tags</returns>
        Public Function changeToNewLine() As String
            Dim changeString As String = ""

            ' Text and colour tags are closed so that none stays open across the line break. The
            ' bullet list itself stays open, and the caller must reopen formatting on the next
            ' line.
            changeString = changeString + Me.closeTags() 'closes all possible open tags

            If IsBullet = True Then
                ' Inside a list, a new line ends the current item and starts the next one.
                changeString = changeString + "</li><li>"
            Else
                changeString = changeString + "<br/>"
            End If

            Return changeString
        End Function

        ''' <summary>
        ''' Corrects one char of the string
        ''' </summary>
        ''' <param name="chr">Char to be corrected</param>
        ''' <returns>returns the correct string</returns>
        Public Function replacepossiblebadChar(ByVal chr As Char) As String
            Dim ascii As Integer
            Dim returnString As String = ""

            ascii = AscW(chr)
            If RTHPendingHighSurrogate <> "" Then
                If Char.IsLowSurrogate(chr) Then
                    returnString = "&#" & Char.ConvertToUtf32(RTHPendingHighSurrogate(0), chr) & ";"
                    RTHPendingHighSurrogate = ""
                    Return returnString
                End If
                returnString = "&#" & AscW(RTHPendingHighSurrogate(0)) & ";"
                RTHPendingHighSurrogate = ""
            End If
            If Char.IsHighSurrogate(chr) Then
                RTHPendingHighSurrogate = chr
                Return returnString
            End If
            Select Case ascii
                ' Only ASCII letters, digits and space pass through unchanged. Everything else
                ' becomes a numeric character reference from its code point, e.g. "<" (60) gives
                ' "&#60;" and "ä" (228) gives "&#228;".
                Case 97 To 122, 48 To 57, 65 To 90 ' 0-9 a-z A-Z
                    returnString = returnString & chr
                    Exit Select
                Case 32  ' " "
                    returnString = returnString & chr
                    Exit Select
                Case Else
                    returnString = returnString & "&#" & ascii & ";"
            End Select

            Return returnString

        End Function

    End Class
End Namespace
