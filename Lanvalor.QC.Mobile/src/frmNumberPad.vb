' Provides an on-screen number pad dialog in which digit buttons and keyboard keys both feed one
' text box through UpdateNumber, which applies the sign, decimal-separator and leading-zero rules.
' Load sets up the decimal button from the public settings, which therefore must be assigned
' before the form is shown. Enter closes the dialog with OK only when the text is numeric.
Imports Lanvalor.QC.Common

Public Class frmNumberPad
    Public Property AllowDecimal As Boolean
    Public Property AllowLeadingZeroes As Boolean = False
    Public DecimalSeparator As String = "."

    Private Sub frmNumberPad_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' While the text box has focus it handles its own typing, so the form-level keys are
        ' ignored to avoid entering each digit twice.
        If txtValue.Focused Then Exit Sub
        Select Case e.KeyCode
            Case Keys.D0, Keys.NumPad0
                UpdateNumber(0)
            Case Keys.D1, Keys.NumPad1
                UpdateNumber(1)
            Case Keys.D2, Keys.NumPad2
                UpdateNumber(2)
            Case Keys.D3, Keys.NumPad3
                UpdateNumber(3)
            Case Keys.D4, Keys.NumPad4
                UpdateNumber(4)
            Case Keys.D5, Keys.NumPad5
                UpdateNumber(5)
            Case Keys.D6, Keys.NumPad6
                UpdateNumber(6)
            Case Keys.D7, Keys.NumPad7
                UpdateNumber(7)
            Case Keys.D8, Keys.NumPad8
                UpdateNumber(8)
            Case Keys.D9, Keys.NumPad9
                UpdateNumber(9)
            Case Keys.Decimal, Keys.OemPeriod
                ' Honours AllowDecimal through the button's enabled state, which Load sets.
                If btn_DP.Enabled Then UpdateNumber(DecimalSeparator)
            Case Keys.Back
                If txtValue.TextLength > 0 Then
                    txtValue.Text = txtValue.Text.Substring(0, txtValue.TextLength - 1)
                End If
            Case Keys.Subtract, Keys.OemMinus
                UpdateNumber("-")
        End Select
    End Sub

    Private Sub frmNumberPad_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        FormatControls(Me)
        Dim fnt As New Font("Verdana", CSng(QMSSettings("FontSize")))
        Me.Font = fnt
        ' The caption must equal DecimalSeparator, because btn_Click passes the caption to
        ' UpdateNumber, which matches it against the Case DecimalSeparator branch.
        btn_DP.Text = DecimalSeparator
        If AllowDecimal Then
            btn_DP.Enabled = True
        Else
            btn_DP.Enabled = False
        End If
    End Sub

    Private Sub btn_Enter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Enter.Click
        'validate
        If IsNumeric(txtValue.Text) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            CustomMessageBox(myResources.LookupResource("MSG_InvalidNumber"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
        End If
    End Sub

    Private Sub btn_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Del.Click
        txtValue.Text = ""
    End Sub

    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_9.Click, btn_8.Click, btn_7.Click, _
        btn_6.Click, btn_5.Click, btn_4.Click, btn_3.Click, btn_1.Click, btn_2.Click, btn_0.Click, btn_DP.Click
        Dim btn As Button = CType(sender, Button)
        ' Digit and decimal buttons pass their caption as the value.
        UpdateNumber(btn.Text)
    End Sub

    Private Sub UpdateNumber(ByVal pValue As String)
        Try
            Dim newValue As String = ""
            ' A lone "0" is dropped unless AllowLeadingZeroes is set, so typing 5 after "0" gives
            ' "5" rather than "05".
            If txtValue.Text <> "0" Or AllowLeadingZeroes Then newValue = txtValue.Text
            Select Case pValue
                Case "-"
                    If txtValue.TextLength = 0 Then
                        newValue = pValue
                    Else
                        ' The minus sign is prepended once and never toggled off; on "0" the
                        ' result is "-".
                        If txtValue.Text.Substring(0, 1) <> pValue Then
                            newValue = pValue & newValue
                        End If
                    End If
                    txtValue.Text = newValue

                Case DecimalSeparator
                    ' The separator skips the numeric check, so "5." is allowed while a second
                    ' separator is ignored.
                    If Not txtValue.Text.Contains(DecimalSeparator) Then txtValue.Text &= pValue
                Case Else
                    newValue &= pValue
                    ' A digit is kept only if the result still parses; for example, "-" plus "3"
                    ' gives "-3".
                    If IsNumeric(newValue) Then
                        txtValue.Text = newValue
                    Else
                        CustomMessageBox(myResources.LookupResource("MSG_InvalidNumber"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                    End If

            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmNumberPad UpdateNumber", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub

End Class
