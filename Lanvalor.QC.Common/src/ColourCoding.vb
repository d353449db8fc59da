' Turns colour keys into cached background and foreground colour pairs and formats colours back
' into hex strings. FromString normalises the key, returns the cached instance when there is one,
' and otherwise parses one or two colour names through ColorFromKey, which accepts "#RGB",
' "#RRGGBB" or a known colour name.
Imports System.Drawing

Public Class ColourCoding

    Public Key As String
    Public BackgroundColour As Color = Color.White
    Public ForegroundColour As Color = Color.Black

    ''' <summary>
    ''' Shared cache keyed by the normalised key. Every caller asking for the same key gets the same
    ''' instance, so a change to its fields is seen by all of them.
    ''' </summary>
    Private Shared _allStoredKeys As New Dictionary(Of String, ColourCoding)

    Public Shared Function FromString(ByVal key As String) As ColourCoding
        ' Commas and spaces both become separators, so "Red, White" becomes "Red;;White"; empty
        ' parts are skipped when splitting. A Nothing key throws here.
        key = key.Trim.Replace(",", ";").Replace(" ", ";")
        If _allStoredKeys.ContainsKey(key) Then
            Return _allStoredKeys(key)
        Else
            Dim retVal As New ColourCoding
            retVal.Key = key

            If Not String.IsNullOrEmpty(key) Then
                If key.Contains(";") Then
                    Dim colourNames() As String = key.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                    ' A key that leaves only one name after splitting, such as "Red;", keeps the
                    ' default white background and black foreground.
                    If colourNames.Count >= 2 Then
                        retVal.BackgroundColour = ColorFromKey(colourNames(0))
                        retVal.ForegroundColour = ColorFromKey(colourNames(1))
                    End If
                Else
                    retVal.BackgroundColour = ColorFromKey(key)
                End If
            End If

            _allStoredKeys.Add(key, retVal)

            Return retVal
        End If
    End Function

    Public Shared Function ColorFromKey(ByVal key As String) As Color
        ' Names without "#" go to Color.FromName. It does not throw for an unknown name; it
        ' returns a colour carrying that name.
        If key.StartsWith("#") Then
            Return ColorFromHashValue(key)
        Else
            Return Color.FromName(key)
        End If
    End Function

    Private Shared Function ColorFromHashValue(ByVal value As String) As Color
        ' Three-digit hex is widened by doubling each digit, so "#1F8" becomes "#11FF88" and then
        ' (17, 255, 136). Any length other than 7 after this gives Color.Empty. A 7-character
        ' value holding non-hex digits throws from Convert.ToInt32.
        If Len(value) = 4 Then value = System.Text.RegularExpressions.Regex.Replace(value, "^#([0-9a-f])([0-9a-f])([0-9a-f])$", "#$1$1$2$2$3$3", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If Len(value) = 7 Then
            Return Color.FromArgb(Convert.ToInt32(value.Substring(1, 2), 16), Convert.ToInt32(value.Substring(3, 2), 16), Convert.ToInt32(value.Substring(5, 2), 16))
        Else
            Return Color.Empty
        End If
    End Function

    Public Shared Function ToColourString(ByVal value As Color) As String
        ' Alpha is dropped and each channel is zero-padded, so (10, 255, 0) gives "0a", "ff", "00"
        ' and then "#0AFF00".
        Return ("#" & Convert.ToString(value.R, 16).PadLeft(2, "0"c) & Convert.ToString(value.G, 16).PadLeft(2, "0"c) & Convert.ToString(value.B, 16).PadLeft(2, "0"c)).ToUpper()
    End Function

    Public Sub New()

    End Sub

End Class
