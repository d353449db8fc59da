''' <summary>
''' A modal dialog that collects a password and a matching confirmation, then returns it through the
''' public Password field with DialogResult OK. The caller sets Password and intCallingForm before
''' showing it. Load fills the fields from those values, and OK runs ValidateData before copying the
''' confirmation back.
''' </summary>
Public Class frmPassword
    Public Password As String
    Public intCallingForm As Integer = 0

    Private Sub frmPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormatControls(Me)

        If intCallingForm = 1 Then
            txtPassword.Text = ""
        Else
            txtPassword.Text = Password
        End If

        ' Password must be non-null here, because And evaluates Length even when intCallingForm is
        ' 1. With a stored password outside mode 1, only the confirmation box can be typed in, so
        ' the dialog becomes a re-entry check.
        If Password.Length > 0 And (Not intCallingForm = 1) Then txtPassword.Enabled = False Else Me.BringToFront()
        txtConfirm.Text = ""
    End Sub

    Private Function ValidateData() As Boolean
        Dim isValid As Boolean = False
        Try
            If txtConfirm.Text.Trim = "" Then
                MessageBox.Show(myResources.LookupResource("MSG_TextBlank"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtConfirm.Focus()
                Exit Try
            End If

            If txtPassword.Text <> txtConfirm.Text Then
                MessageBox.Show(myResources.LookupResource("MSG_PasswordNoMatch"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtConfirm.Focus()
                Exit Try
            End If

            ' In mode 1 the new password must differ from the stored one, so typing the old value
            ' again is rejected as expired.
            If (intCallingForm = 1 And txtPassword.Text = Password) Then
                MessageBox.Show(myResources.LookupResource("MSG_UserPasswordExpired"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtPassword.Focus()
                Exit Try
            End If

            isValid = True

        Catch ex1 As Exception
            ' Any exception leaves isValid False, so OK keeps the dialog open.
            ErrLog.WriteToErrLog(ex1, "frmPassword ValidateData", eErrorLevel.Low, "", False, 0)
        End Try

        Return isValid
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If ValidateData() Then
            ' After validation txtConfirm equals txtPassword, so either box supplies the result.
            Password = txtConfirm.Text
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
