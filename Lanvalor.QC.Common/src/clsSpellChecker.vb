Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The error and text box from the last right-click are kept in fields and used by the menu
''' handlers, so only the latest menu is served.
''' </summary>
Public Class clsSpellChecker
    Private SpellChecker As Infragistics.Win.UltraWinSpellChecker.UltraSpellChecker
    Private SpellingError As Infragistics.Win.UltraWinSpellChecker.Error
    Private CurrentTextBox As TextBox
    Private SpellMenu As ContextMenuStrip


    Public Sub New(pWinSpellChecker As Infragistics.Win.UltraWinSpellChecker.UltraSpellChecker)
        SpellChecker = pWinSpellChecker
        Try
            ' One user dictionary per culture beside the executable, e.g. User.en-GB.dict. If this
            ' fails the catch clears it, which disables Add to Dictionary.
            SpellChecker.UserDictionary = My.Application.Info.DirectoryPath & "\User." & myCulture.Name & ".dict"

            'Set spell checker to use built in dictionaries
            Dim LanguageFileName As String = ""
            Dim Lang As Infragistics.Win.UltraWinSpellChecker.LanguageType

            ' Only en-GB gets a built-in dictionary, and only when its file exists beside the
            ' executable.
            Select Case myCulture.Name
                Case "en-GB"
                    LanguageFileName = "uk-english-v2-whole.dict"
                    Lang = Infragistics.Win.UltraWinSpellChecker.LanguageType.English
            End Select
            If LanguageFileName <> "" Then
                Dim DictionaryFileName As String = My.Application.Info.DirectoryPath & "\" & LanguageFileName
                If System.IO.File.Exists(DictionaryFileName) Then
                    SpellChecker.Dictionary = DictionaryFileName
                    SpellChecker.SpellOptions.LanguageParser = Lang
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsSpellChecker", eErrorLevel.Medium, "Unable to create User Dictionary", False, 0)
            SpellChecker.UserDictionary = Nothing
        End Try
        ' Outside the Try so the mode is set even when dictionary setup failed.
        SpellChecker.Mode = Infragistics.Win.UltraWinSpellChecker.SpellCheckingMode.AllAtOnceNonModal

    End Sub

    Public Sub PopulateContextMenuStrip(mnu As ContextMenuStrip)
        ' This routine adds up to 5 suggestions to the text box popup menu strip,
        ' adds a separator, adds "Ignore All", adds "Add to Dictionary".
        ' SpellingError.Suggestions contains the list of corrections.
        Try
            Dim MenuItem As ToolStripMenuItem
            Dim i As Integer

            mnu.Items.Clear()
            ' At most five suggestions; with none, the menu starts with the separator.
            For i = 0 To SpellingError.Suggestions.Count - 1
                If i = 5 Then
                    Exit For
                Else
                    MenuItem = New ToolStripMenuItem(SpellingError.Suggestions(i).ToString, Nothing, New EventHandler(AddressOf TextBox_MenuItem_Click))
                    mnu.Items.Add(MenuItem)
                End If
            Next
            'put a separator
            mnu.Items.Add(New ToolStripSeparator)
            'Put "Ignore All"
            Dim IgnoreAll As New ToolStripMenuItem(myResources.LookupResource("CAP_IgnoreAll"), Nothing, AddressOf ignoreAll_Click)
            mnu.Items.Add(IgnoreAll)
            'Put "Add to Dictionary"
            Dim AddToDictionary As New ToolStripMenuItem(myResources.LookupResource("CAP_AddToDictionary"), Nothing, AddressOf addToDictionary_Click)
            ' A Nothing path also compares equal to "" in VB, so either disables the item.
            If SpellChecker.UserDictionary = "" Then
                AddToDictionary.Enabled = False
            End If
            mnu.Items.Add(AddToDictionary)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsSpellChecker PopulateContextMenuStrip", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Public Sub TextBox_MouseDown_SpellCheck(sender As Object, e As MouseEventArgs)
        ' This checks first to see if the right click is near a spelling error.
        ' If so, it attaches a context menu strip of suggestions to the textbox.
        ' If not, it detaches the user's ContextMenuStrip from the textbox (else the user shortcut menu pops up after the spelling menu is removed)
        Try
            ' Other buttons leave the stored error and the current menu unchanged.
            If e.Button = MouseButtons.Right Then
                CurrentTextBox = sender
                Dim pt As System.Drawing.Point
                pt = New Point(e.X, e.Y)
                SpellingError = SpellChecker.GetErrorAtPoint(CurrentTextBox, pt)
                If SpellingError Is Nothing Then
                    CurrentTextBox.ContextMenuStrip = Nothing
                Else
                    If SpellMenu Is Nothing Then SpellMenu = New ContextMenuStrip
                    Dim mnu As ContextMenuStrip = SpellMenu

                    PopulateContextMenuStrip(mnu)
                    ' Mono's text box has a shortcut menu of its own (ContextMenu), shown in place of a ContextMenuStrip.
                    CurrentTextBox.ContextMenu = Nothing
                    CurrentTextBox.ContextMenuStrip = mnu
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsSpellChecker TextBox_MouseDown_SpellCheck", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub TextBox_MenuItem_Click(sender As Object, e As EventArgs)
        'Set text to selection
        Try
            Dim MyItem As ToolStripMenuItem = sender
            ' Both indexes are inclusive: a word at 4 to 7 gives a length of 4.
            Dim itemLength As Integer = SpellingError.EndIndex - SpellingError.StartIndex + 1
            CurrentTextBox.Select(SpellingError.StartIndex, itemLength)
            CurrentTextBox.SelectedText = MyItem.Text
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsSpellChecker TextBox_MenuItem_Click", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub ignoreAll_Click(sender As Object, e As EventArgs)
        ' Uses the error from the most recent right-click.
        SpellChecker.IgnoreAll(SpellingError.CheckedWord.ToString)
    End Sub

    Private Sub addToDictionary_Click(sender As Object, e As EventArgs)
        SpellChecker.AddWordToUserDictionary(SpellingError.CheckedWord.ToString)
    End Sub

End Class
