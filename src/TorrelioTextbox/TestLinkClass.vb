Namespace TorrelioTextbox

    ''' <summary>
    ''' A RichTextBox that can turn any selected text into a link. The link ranges are kept here;
    ''' a click inside one raises LinkClicked with the linked text, and the mouse shows a hand over
    ''' it. Changing the text drops the ranges, the owner marks them again afterwards.
    ''' </summary>
    Public Class TestLinkClass
        Inherits RichTextBox

        Private _links As New List(Of KeyValuePair(Of Integer, Integer))
        Private Shared ReadOnly IsMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

        ''' <summary>
        ''' The text as rich text. Mono reads the paragraph mark that ends the text as one more,
        ''' empty line, so every time the box took its own Rtf back it would grow by a line; that
        ''' line is taken off again.
        ''' </summary>
        Public Shadows Property Rtf As String
            Get
                Return MyBase.Rtf
            End Get
            Set(ByVal value As String)
                MyBase.Rtf = value
                If IsMono AndAlso Text.EndsWith(vbLf) Then
                    [Select](TextLength - 1, 1)
                    SelectedText = ""
                End If
            End Set
        End Property

        ''' <summary>
        ''' Makes the box's window. Mono then gives all the text the box's font, also when a new
        ''' border makes the window again; Windows keeps the text's formats, so they are set back.
        ''' </summary>
        Protected Overrides Sub CreateHandle()
            Dim keep As String = If(IsMono, MyBase.Rtf, Nothing)
            Dim links As New List(Of KeyValuePair(Of Integer, Integer))(_links)
            MyBase.CreateHandle()
            If keep Is Nothing Then Return
            Rtf = keep
            _links = links
        End Sub

        ''' <summary>
        ''' Marks the current selection as a link (True) or removes the links it overlaps (False).
        ''' </summary>
        Public Sub SetSelectionLink(ByVal link As Boolean)
            Dim start As Integer = SelectionStart
            Dim length As Integer = SelectionLength
            _links.RemoveAll(Function(range) range.Key < start + length AndAlso start < range.Key + range.Value)
            If link AndAlso length > 0 Then
                _links.Add(New KeyValuePair(Of Integer, Integer)(start, length))
            End If
        End Sub

        Private Function linkAt(ByVal location As Point) As Integer
            Dim index As Integer = GetCharIndexFromPosition(location)
            Return _links.FindIndex(Function(range) index >= range.Key AndAlso index < range.Key + range.Value)
        End Function

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            _links.Clear()
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            If _links.Count > 0 AndAlso linkAt(e.Location) >= 0 Then
                Cursor = Cursors.Hand
            Else
                Cursor = Cursors.IBeam
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button = MouseButtons.Left AndAlso SelectionLength = 0 AndAlso _links.Count > 0 Then
                Dim found As Integer = linkAt(e.Location)
                If found >= 0 AndAlso _links(found).Key + _links(found).Value <= TextLength Then
                    OnLinkClicked(New LinkClickedEventArgs(Text.Substring(_links(found).Key, _links(found).Value)))
                End If
            End If
        End Sub

    End Class

End Namespace
