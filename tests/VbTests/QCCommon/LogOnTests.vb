Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>Log on through frmLogin (clsUser.ShowLogin): EULA acceptance, and a password change when it has expired.</summary>
    <Collection("QC")>
    Public Class LogOnTests
        ''' <summary>
        ''' Seeded users are loaded with this hash. ResetUser writes it back, and the expiry test
        ''' expects it to become the single row in the password history once the password is
        ''' changed.
        ''' </summary>
        Private Const SeedHash As String = "66c462ba2e33c9af7a43746a9c14f2dab5ea1be0f2ee7ed7777804736f13990a"

        Public Sub New()
            ' Unlike the other classes here, the constructor does not sign in, because each test
            ' goes through the login form itself.
            QcSession.Start()
        End Sub

        ''' <summary>Puts a seeded user back as loaded: seed password, changed now, EULA not accepted, no sessions or failures.</summary>
        Friend Shared Sub ResetUser(userName As String)
            ' HashType 2 goes with SeedHash. Stamping PasswordChanged now keeps the password
            ' unexpired, and clearing EULADateAccepted brings the EULA form back at the next
            ' logon. LeftCompany 0 keeps the user active.
            QcSession.Execute("UPDATE tblUser SET Password = @p1, HashType = 2, PasswordChanged = NOW(3), EULADateAccepted = NULL, LeftCompany = 0 WHERE UserName = @p0", userName, SeedHash)
            ' Failed logins, open session rows and password history are cleared so each test
            ' starts from the same state whatever ran before; the expiry test counts on the
            ' history holding only the entry its own change adds.
            QcSession.Execute("DELETE FROM tblUserFailedLogin WHERE UserName = @p0", userName)
            QcSession.Execute("UPDATE tblUserLog SET LoggedOut = NOW(3) WHERE LoggedOut IS NULL AND UserID = (SELECT UserID FROM tblUser WHERE UserName = @p0)", userName)
            QcSession.Execute("DELETE FROM tblUserPasswordHistory WHERE UserID = (SELECT UserID FROM tblUser WHERE UserName = @p0)", userName)
        End Sub

        ''' <summary>
        ''' Types the credentials and clicks Log in. If the form is still showing after the click,
        ''' it is cancelled so its modal loop ends instead of waiting. It returns True so the dialog
        ''' handler counts the form as answered.
        ''' </summary>
        Private Shared Function FillAndLogIn(f As Form, userName As String, password As String) As Boolean
            DialogDriver.Ctl(Of TextBox)(f, "txtUsername").Text = userName
            DialogDriver.Ctl(Of TextBox)(f, "txtPassword").Text = password
            DialogDriver.Ctl(Of Button)(f, "btnLogin").PerformClick()
            If f.Visible Then f.DialogResult = DialogResult.Cancel
            Return True
        End Function

        <Fact>
        Public Sub LogOn_AcceptsEulaAndOpensSession()
            ResetUser(QcSession.AdminUser)
            ' The handler is offered each form that opens. Returning False leaves it unanswered,
            ' and the test then asserts that Dialogs.Unexpected is empty.
            QcSession.Dialogs.Answer(Function(f)
                                         If TypeOf f Is frmLogin Then Return FillAndLogIn(f, QcSession.AdminUser, QcSession.AdminPassword)
                                         If TypeOf f Is frmEULA Then
                                             Dim text = DialogDriver.Ctl(Of RichTextBox)(f, "EULARichTextBox")
                                             ' The text is scrolled to its end before the box is
                                             ' ticked and Agree is clicked, as a user reaching the
                                             ' end would.
                                             text.SelectionStart = text.TextLength
                                             text.ScrollToCaret()
                                             DialogDriver.Ctl(Of CheckBox)(f, "AgreeCheckBox").Checked = True
                                             DialogDriver.Ctl(Of Button)(f, "AgreeButton").PerformClick()
                                             Return True
                                         End If
                                         Return False
                                     End Function)

            Dim loggedIn = QcSession.Run(Function() SystemGlobals.myUser.ShowLogin(False))

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.True(loggedIn)
            Assert.Equal("QC Administrator", SystemGlobals.myUser.FullName)
            ' ResetUser cleared this column, so a value here shows the acceptance was recorded.
            Assert.NotEqual(DBNull.Value, QcSession.Scalar("SELECT EULADateAccepted FROM tblUser WHERE UserName = 'admin'"))
            ' The session row opened by the logon; SignOut must stamp LoggedOut on that same row.
            Dim session = SystemGlobals.myUser.SessionID
            Assert.True(session > 0)
            Assert.True(QcSession.Run(Function() SystemGlobals.myUser.SessionActive()))
            QcSession.Run(Sub() SystemGlobals.myUser.SignOut())
            Assert.NotEqual(DBNull.Value, QcSession.Scalar("SELECT LoggedOut FROM tblUserLog WHERE UserLogID = @p0", session))
        End Sub

        <Fact>
        Public Sub LogOn_ExpiredPasswordIsChanged()
            ResetUser("qcuser")
            ' Backdating the last change by 95 days makes the password count as expired at logon,
            ' so the expiry message and frmPassword appear.
            QcSession.Execute("UPDATE tblUser SET PasswordChanged = DATE_SUB(NOW(3), INTERVAL 95 DAY) WHERE UserName = 'qcuser'")
            Const NewPassword As String = "Inspect#0r2027"
            Dim passwordDialog As Form = Nothing
            QcSession.Dialogs.Answer(Function(f)
                                         ' The admin password works for qcuser because ResetUser
                                         ' gave both users SeedHash.
                                         If TypeOf f Is frmLogin Then Return FillAndLogIn(f, "qcuser", QcSession.AdminPassword)
                                         If TypeOf f Is frmPassword Then
                                             ' Kept so that, after the sign-in, the test can check
                                             ' the dialog was disposed.
                                             passwordDialog = f
                                             DialogDriver.Ctl(Of TextBox)(f, "txtPassword").Text = NewPassword
                                             DialogDriver.Ctl(Of TextBox)(f, "txtConfirm").Text = NewPassword
                                             DialogDriver.Ctl(Of Button)(f, "btnOK").PerformClick()
                                             Return True
                                         End If
                                         ' The expiry and password-changed messages come as
                                         ' message boxes answered OK; their texts are checked
                                         ' afterwards through Dialogs.Seen.
                                         If f.GetType().Name = "MessageBoxForm" Then Return DialogDriver.Reply(f, DialogResult.OK)
                                         Return False
                                     End Function)

            QcSession.Run(Function() SystemGlobals.myUser.ShowLogin(False))

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Dim expired = SystemGlobals.myResources.LookupResource("MSG_UserPasswordExpired")
            Dim changed = SystemGlobals.myResources.LookupResource("MSG_UserPWChanged")
            ' Seen holds each dialog's text; EndsWith allows for text shown before the resource
            ' message.
            Assert.Contains(QcSession.Dialogs.Seen, Function(s) s.EndsWith(expired))
            Assert.Contains(QcSession.Dialogs.Seen, Function(s) s.EndsWith(changed))
            ' Disposed by the sign-in, not left to a finalizer (under Mono one that ends the process).
            Assert.True(passwordDialog.IsDisposed, "password dialog not disposed")
            ' 1 means the new password validates, and 0 from the expiry check means the fresh
            ' change is not expired.
            Assert.Equal(1, QcSession.Run(Function() SystemGlobals.myUser.ValidateUser("qcuser", NewPassword)))
            Assert.Equal(0, QcSession.Run(Function() SystemGlobals.myUser.CheckPasswordExpiryDate("qcuser")))
            ' The new password is stored under hash type 3, not the seed's 2. Because ResetUser
            ' emptied the history, the one history row read by Scalar is the old seed hash.
            Assert.Equal(3, CInt(QcSession.Scalar("SELECT HashType FROM tblUser WHERE UserName = 'qcuser'")))
            Assert.Equal(SeedHash, CStr(QcSession.Scalar("SELECT h.Password FROM tblUserPasswordHistory h JOIN tblUser u ON u.UserID = h.UserID WHERE u.UserName = 'qcuser'")))
        End Sub
    End Class
End Namespace
