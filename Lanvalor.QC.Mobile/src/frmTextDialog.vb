' Provides a modal text editor whose layout, font, spell checking and captions are set when the
' form loads. OK and Cancel each set DialogResult before closing, and picking a lookup value
' appends it to the text.
Imports Lanvalor.QC.Common


Public Class frmTextDialog

    ''' <summary>
    ''' Stays Nothing unless spell checking is enabled at load.
    ''' </summary>
    Dim mySpellChecker As clsSpellChecker

    Private Sub frmTextDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        FormatControls(Me)

        ' The font is set after FormatControls, so the configured size overrides whatever that
        ' call applied.
        Dim newFont As New Font("Verdana", QMSSettings("FontSize"))
        Me.Font = newFont

        If Owner IsNot Nothing Then
            ' The dialog takes 60% of the owner's size, offset by 20%. An owner of 1000x800 gives
            ' 600x480 at 200,160 from the owner's top-left. Without an owner, the designer size is kept.
            Me.Width = Owner.Width * 0.6
            Me.Left = Owner.Left + Owner.Width * 0.2
            Me.Height = Owner.Height * 0.6
            Me.Top = Owner.Top + Owner.Height * 0.2
        End If

        If QMSSettings("SpellCheckEnabled") = True Then
            mySpellChecker = New clsSpellChecker(spellChecker)
            ' Right-click spell suggestions come from the wrapper's MouseDown handler on the text
            ' box.
            AddHandler txt.MouseDown, AddressOf mySpellChecker.TextBox_MouseDown_SpellCheck
        Else
            ' Manual mode stops the checker from marking words while the user types.
            spellChecker.Mode = Infragistics.Win.UltraWinSpellChecker.SpellCheckingMode.Manual
        End If

        SetCaptions()


    End Sub

    Private Sub SetCaptions()
        Me.Text = myResources.LookupResource("CAP_TextEditor")
        btnOK.Text = myResources.LookupResource("CAP_Enter")
        btnCancel.Text = myResources.LookupResource("CAP_Cancel")
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.DialogResult = DialogResult.Cancel
        Me.Close()


    End Sub

    Private Sub cboLookup_ValueChanged(sender As Object, e As EventArgs) Handles cboLookup.ValueChanged
        ' The value is appended with no separator, and choosing the same item again appends it a
        ' second time.
        If Not IsNull(cboLookup.Value) Then txt.Text += ConvString(cboLookup.Value)
    End Sub

End Class
