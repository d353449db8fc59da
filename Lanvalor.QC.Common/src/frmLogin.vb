' Collects a username and password, checks them, and decides whether the session may go on.
' frmLogin_Load sizes the form around an optional disclaimer and a login message. btnLogin_Click
' runs ValidateData, then tries server key-exchange authentication when offline with a network,
' and falls back to UserLogin.ValidateUser. On a result of 1 it either just returns OK in
' SignOffMode, or signs the user in and works through company membership, password expiry and EULA
' checks, recording the outcome in UserLogin.LoggedIn. The form never creates UserLogin, so the
' caller must assign it before Login is pressed.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class frmLogin
    ''' <summary>
    ''' Every validation, expiry, EULA and password update call in this form goes through this
    ''' object, and its LoggedIn flag carries the result back to the caller.
    ''' </summary>
    Public UserLogin As clsUser
    ''' <summary>
    ''' When True, a successful validation only sets DialogResult to OK and closes, skipping
    ''' sign-in, the company, expiry and EULA checks, and LoggedIn.
    ''' </summary>
    Public SignOffMode As Boolean = False
    'Pass in true to restart the application in the opposite online/offline mode if connectivity has changed
    Public blnGoOnlineOffline As Boolean

    'Private objects
    Private myConfig As New clsConfig
    ''' <summary>
    ''' Used only in btnLogin_Click, to check network availability and sync authentication state and
    ''' to run the key-exchange login.
    ''' </summary>
    Private SyncConfig As New clsSyncConfig

    ''' <summary>
    ''' Grows the form and tlpLogin by whatever height the label gained when its text changed. For
    ''' example, a label going from 20 to 52 pixels adds 32 to both, while a shorter message gives a
    ''' negative delta and shrinks them. The delta is non-zero only if the control resizes itself
    ''' when its text is set.
    ''' </summary>
    Private Sub InjectTableLayoutMessage(ByVal message As String, ByVal lbl As Control)
        'This helper sub deals with expanding messaging in a label growing to fit the table layout and resizing correctly a form with transparent background

        Dim oldheight As Integer = lbl.Height
        lbl.Text = message

        ' The height must be read after the text is assigned so that it reflects the new size.
        Dim deltaheight As Integer = lbl.Height - oldheight

        Me.Height += deltaheight
        Me.tlpLogin.Height += deltaheight


    End Sub
    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A setting of "0" means no disclaimer; any other value is shown as the disclaimer text.
        If CStr(myConfig.GetSetting(clsConfig.eOptionID.LoginDisclaimerText)) <> "0" Then
            Me.txtDisclaimer.Text = myConfig.GetSetting(clsConfig.eOptionID.LoginDisclaimerText)
        Else
            'Shrink the height to fit our smaller login page
            Me.Height = 299

            ' Row 0 collapses to zero height and rows 2 to 4 get fixed heights, matching the
            ' reduced form height set above.
            Me.tlpLogin.RowStyles(0) = New RowStyle(SizeType.Absolute, 0.0!)
            Me.tlpLogin.RowStyles(2) = New RowStyle(SizeType.Absolute, 30.0!)
            Me.tlpLogin.RowStyles(3) = New RowStyle(SizeType.Absolute, 30.0!)
            Me.tlpLogin.RowStyles(4) = New RowStyle(SizeType.Absolute, 55.0!)
            Me.txtDisclaimer.Visible = False

        End If

        ' This runs after the height is fixed above, so the message's extra height is added on top
        ' of whichever layout was chosen.
        InjectTableLayoutMessage(myConfig.GetStringSetting(clsConfig.eOptionID.LoginPageMessage, ""), Me.txtLoginMessage)

        SystemGlobals.FormatControls(Me)
        btnClose.FlatAppearance.BorderColor = Color.White
        Me.Text = SystemGlobals.ApplicationName & " " & Me.Text

        ' When the global debug flag is set, the boxes are prefilled with test credentials.
        If SystemGlobals.blnDebug Then
            txtUsername.Text = "testuser"
            txtPassword.Text = "<debug-password>"
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when both boxes hold non-whitespace text. The first blank box gets a
    ''' message and focus, and the function exits still False. An exception is logged and also
    ''' yields False, because True is assigned only as the last step.
    ''' </summary>
    Private Function ValidateData() As Boolean

        ValidateData = False

        Try

            If txtUsername.Text.Trim = "" Then
                MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_TextBlank"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtUsername.Focus()
                Exit Function
            End If

            If txtPassword.Text.Trim = "" Then
                MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_TextBlank"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtPassword.Focus()
                Exit Function
            End If

            ValidateData = True

        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmLogin ValidateData", eErrorLevel.Low, "", False, 0)
        End Try

    End Function

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        If ValidateData() Then
            Try
                Dim intValidationResult As Integer = 0

                Try
                    ' AndAlso short-circuits, so the key exchange is attempted only while offline,
                    ' with a network, and not already sync-authenticated. Success counts as result
                    ' 1 and loads the user's details from the typed credentials. Any exception is
                    ' logged and control falls through to local validation.
                    If SystemGlobals.IsOffline AndAlso SyncConfig.IsNetworkAvailable AndAlso Not SyncConfig.IsSyncAuthenticated AndAlso SyncConfig.SyncKeyExchangeAuthenticate(txtUsername.Text, txtPassword.Text) Then
                        intValidationResult = 1
                        UserLogin.PopulateUserDetails(txtUsername.Text, txtPassword.Text)
                    End If
                Catch Ex As Exception
                    SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmLogin btnLogin_Click Authorise Sync", eErrorLevel.Low, "", False, 0)
                End Try

                'If not syncing or synchronisation failed then try local authentication.
                If intValidationResult <> 1 Then intValidationResult = UserLogin.ValidateUser(txtUsername.Text, txtPassword.Text)

                ' A result of 1 means valid and 0 means a bad combination; any other value is
                ' handled as a lockout.
                If intValidationResult = 1 Then
                    If SignOffMode Then
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    Else
                        'Synchronise the current user to lanvalor.db.
                        If SystemGlobals.myUser.SignIn(Nothing, True) Then
                            'Successful sync implies the user was validated by the server so can bypass further checks.

                            'Check user is still assigned to a company
                            If UserLogin.GetUserLeftCompany(txtUsername.Text) = 0 Then

                                'Check the password has not expired
                                Dim intPwdExpiryResult As Integer = UserLogin.CheckPasswordExpiryDate(txtUsername.Text)

                                ' An expiry result of 0 means the password is still valid and 1
                                ' means it has expired; any other value is handled as a disabled
                                ' account.
                                If intPwdExpiryResult = 0 Then
                                    'Check EULA acceptance.
                                    If myConfig.GetSetting(clsConfig.eOptionID.EnforceEULAAcceptance) Then
                                        ' EULA status is read and written by numeric user ID, so
                                        ' the name is looked up first.
                                        Dim intUserID As Integer = clsUserAdmin.GetUserID(txtUsername.Text)
                                        If Not UserLogin.GetEulaAcceptStatus(intUserID).Accepted Then
                                            'Show EULA form for the user to accept before he can proceed.
                                            Me.Hide()
                                            Dim frm As New frmEULA(False)

                                            ' LoggedIn follows the dialog result. Either way the
                                            ' hidden login form is then closed by the Me.Close
                                            ' after this block.
                                            If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                                'User accepted EULA; record acceptance and logon.
                                                UserLogin.UpdateEulaAcceptStatus(intUserID, True, Date.Now)
                                                UserLogin.LoggedIn = True
                                            Else
                                                'User decided not to accept; logon failed.
                                                UserLogin.LoggedIn = False
                                            End If

                                            ' The EULA form is shown with ShowDialog, so it is not
                                            ' disposed on close and must be disposed here.
                                            frm.Dispose()

                                        Else
                                            'Logon successful
                                            UserLogin.LoggedIn = True
                                        End If
                                    Else
                                        'Logon successful
                                        UserLogin.LoggedIn = True
                                    End If
                                    'Row returned, passwords match; close the form if logon is successful.
                                    Me.Close()
                                ElseIf intPwdExpiryResult = 1 Then
                                    'Password has expired.
                                    MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_UserPasswordExpired"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    ' On expiry the user can enter a new password. LoggedIn is not
                                    ' set and the login form stays open, so the user must press
                                    ' Login again.
                                    Using frm As New frmPassword
                                    frm.Password = txtPassword.Text
                                    frm.intCallingForm = 1
                                    If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                                        Dim form As New clsUserAdmin
                                        Dim intUserID As Integer = clsUserAdmin.GetUserID(txtUsername.Text)
                                        Dim strError As String = ""
                                        ' The new password must pass clsUserAdmin.ValidatePassword
                                        ' first. On failure, strError holds the reason shown, and
                                        ' the handler returns, leaving the form open.
                                        If form.ValidatePassword(frm.Password, intUserID, strError) Then
                                            If UserLogin.UpdatePassword(txtUsername.Text, frm.Password) Then
                                                MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_UserPWChanged"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                ' Putting the new password in the box lets the next
                                                ' Login click validate with it.
                                                txtPassword.Text = frm.Password
                                            End If
                                        Else
                                            MessageBox.Show(strError, SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            Exit Sub
                                        End If
                                    End If
                                    End Using
                                Else
                                    'Account is disabled.
                                    If MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_UserDisabled"), SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                                        ' Yes on the disabled-account prompt sends a ReIssue
                                        ' request. The form closes only if the request was sent;
                                        ' otherwise it stays open.
                                        If SystemGlobals.myUser.SendUnlockRequest(txtUsername.Text, clsUser.ResetRequestType.ReIssue) Then
                                            MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_UserPWReissueSent"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Me.Close()
                                        End If

                                    End If
                                End If
                            Else
                                'User left company
                                If MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_UserLeftCompany"), SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                                    ' Sends an Unlock request. While offline the request is
                                    ' reported as pending rather than sent.
                                    If SystemGlobals.myUser.SendUnlockRequest(txtUsername.Text, clsUser.ResetRequestType.Unlock) Then
                                        If SystemGlobals.IsOffline Then
                                            MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_UserUnlockSendPending"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Else
                                            MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_UserUnlockSent"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    End If
                                    ' After Yes the form closes whether or not the request
                                    ' succeeded, while No leaves it open.
                                    Me.Close()
                                End If

                            End If

                        Else
                            'User is not synced. Do not logon.
                        End If

                    End If


                ElseIf intValidationResult = 0 Then
                    ' The failed attempt is logged before the message, and focus returns to the
                    ' username box for a retry.
                    SystemGlobals.myUser.LogFailedLogin(txtUsername.Text, String.Empty, "")
                    'Row not returned, invalid combination; Increment login attempt
                    MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_InvalidUser"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtUsername.Focus()
                Else
                    ' Lockout closes the form without setting DialogResult or LoggedIn.
                    MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_UserLockedOutFailedLogins"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                End If
            Catch Ex As Exception
                ' Any unexpected error in the flow is logged at High level and the form stays
                ' open.
                SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmLogin btnLogin_Click", eErrorLevel.High, "", False, 0)
            End Try
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' When set, closing the login closes the database connection and all forms, then exits the
        ' whole application instead of cancelling.
        If blnGoOnlineOffline Then
            'Going from online to offline
            SystemGlobals.myDb.cnn.Close()
            SystemGlobals.myForms.CloseAll()
            System.Windows.Forms.Application.Exit()

        Else
            'Canceled login
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            ' Cancel tells a ShowDialog caller that no login took place.
            Me.Close()
        End If


    End Sub

    Private Sub txtPassword_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyUp
        ' Enter in the password box runs the same handler as clicking Login, including validation.
        If e.KeyCode = Keys.Enter Then
            btnLogin.PerformClick()
        End If
    End Sub

    Private Sub tlpLogin_CellPaint(sender As Object, e As TableLayoutCellPaintEventArgs) Handles tlpLogin.CellPaint

        Dim intRow As Integer = e.Row

        ' Rows 1 to 3 get a pale green background filled over the cell bounds on each paint; other
        ' rows keep the default.
        If intRow = 1 OrElse intRow = 2 OrElse intRow = 3 Then

            Dim clrBackColour As Color = Color.FromArgb(CInt(234), CInt(246), CInt(229))
            Dim cellTextBackGroundColor As New SolidBrush(clrBackColour)

            e.Graphics.FillRectangle(cellTextBackGroundColor, e.CellBounds)

        End If
    End Sub

    Private Sub pboxLock_Paint(sender As Object, e As PaintEventArgs) Handles pboxLock.Paint
        Dim loc As Point
        ' The padlock image is drawn at a fixed offset of 50,5 inside the picture box each time it
        ' paints.
        loc.X = 50
        loc.Y = 5
        e.Graphics.DrawImage(SystemGlobals.myImages.LoadImage("padlock_icon"), loc)
    End Sub
End Class
