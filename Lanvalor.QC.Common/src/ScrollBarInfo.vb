''' <summary>
''' Scroll position of a text box's content.
''' </summary>
Public Class ScrollBarInfo

    ''' <summary>
    ''' True once the last character of the text is inside the visible area, that is, the text has
    ''' been scrolled to its end (or fits without scrolling).
    ''' </summary>
    Public Shared Function ReachedBottom(ByVal textBox As RichTextBox) As Boolean
        If textBox.TextLength = 0 Then Return True
        Dim lastCharacter As Point = textBox.GetPositionFromCharIndex(textBox.TextLength - 1)
        Return lastCharacter.Y + textBox.Font.Height <= textBox.ClientSize.Height + 1
    End Function

End Class
