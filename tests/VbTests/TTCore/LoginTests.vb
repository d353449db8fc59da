Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Xunit

Namespace TTCore

    ''' <summary>
    ''' Signing in through frmLogin and the session rules of LoginFunctions, against PM_User and PM_UserLog.
    ''' </summary>
    Public Class LoginTests

        ''' <summary>
        ''' Signs in through frmLogin the way a user would and checks the global session state and
        ''' the PM_UserLog rows that LoginFunctions keeps. Login shows the form, picks the user,
        ''' types the password and clicks the button. It returns the texts of any message boxes that
        ''' came up, so an empty list means the sign-in raised none. Every test opens the database
        ''' first, and the tests that leave a session open end it, so SessionID and the active-user
        ''' count are back for the next test.
        ''' </summary>
        Private Shared Function Login(ByVal pUserName As String, ByVal pPassword As String) As List(Of String)
            Dim frm As New frmLogin
            Dim boxes As List(Of String) = Nothing
            Try
                frm.Show()
                ' Processes the messages queued by showing the form before its controls are looked
                ' up.
                Application.DoEvents()
                Dim cbo As RentaRio.FlatComboBox = CType(frm.Controls.Find("cboUser", True)(0), RentaRio.FlatComboBox)
                ' First throws if no item's text equals the user name, failing the test before any
                ' click.
                cbo.SelectedItem = cbo.Items.Cast(Of RentaRio.FlatComboBoxItem)().First(Function(i) i.Text = pUserName)
                frm.Controls.Find("txtPassword", True)(0).Text = pPassword
                ' The click runs inside CloseMessageBoxes, which returns the texts of the boxes it
                ' closed.
                boxes = CloseMessageBoxes(Sub() CType(frm.Controls.Find("btnLogin", True)(0), Button).PerformClick())
            Finally
                ' Disposed in Finally so the form does not stay open after a failed lookup or
                ' click.
                frm.Dispose()
            End Try
            Return boxes
        End Function

        <Fact>
        Public Sub SignInWithThePasswordOpensASession()
            TTDatabase.Open()
            ' Cleared first so the assertions below can only pass through this sign-in.
            UserGlobals.blnLoggedIn = False
            ' Counted before signing in, because a successful sign-in must add exactly one active
            ' user.
            Dim intBefore As Integer = LoginFunctions.GetActiveUserCount()

            Assert.Empty(Login("Admin", "lanvalor"))

            Assert.True(UserGlobals.blnLoggedIn)
            Assert.Equal(TTDatabase.AdminUserID, UserGlobals.gUserID)
            Assert.True(UserGlobals.blnAdmin)
            Assert.True(SystemGlobals.SessionID > 0)
            ' SessionID is the UserLogID of the PM_UserLog row written for this sign-in, and that
            ' row holds the admin's UserID.
            Assert.Equal(TTDatabase.AdminUserID, CInt(TTDatabase.Scalar("SELECT UserID FROM PM_UserLog WHERE UserLogID = " & SystemGlobals.SessionID)))
            Assert.True(LoginFunctions.SessionActive())
            Assert.Equal(intBefore + 1, LoginFunctions.GetActiveUserCount())
            ' The last user is remembered in the settings as the user id in text form.
            Assert.Equal(CStr(TTDatabase.AdminUserID), SystemGlobals.mySettings.Item("LastUser"))
            LoginFunctions.SignOut()
        End Sub

        <Fact>
        Public Sub AWrongPasswordIsRefused()
            TTDatabase.Open()
            UserGlobals.blnLoggedIn = False
            ' Zeroed so the test can see that a refused sign-in leaves no session behind.
            SystemGlobals.SessionID = 0

            Dim boxes As List(Of String) = Login("Admin", "not-the-password")

            ' A refused password raises exactly one message box.
            Assert.Single(boxes)
            Assert.False(UserGlobals.blnLoggedIn)
            Assert.Equal(0, SystemGlobals.SessionID)
        End Sub

        <Fact>
        Public Sub SignOutEndsTheSession()
            TTDatabase.SignInAdmin()
            Dim intSession As Integer = SystemGlobals.SessionID
            Dim intActive As Integer = LoginFunctions.GetActiveUserCount()

            LoginFunctions.SignOut()

            Assert.Equal(0, SystemGlobals.SessionID)
            Assert.Equal(intActive - 1, LoginFunctions.GetActiveUserCount())
            ' Signing out keeps the PM_UserLog row, marks it inactive and fills in LoggedOut.
            Assert.Equal(0, CInt(TTDatabase.Scalar("SELECT Active FROM PM_UserLog WHERE UserLogID = " & intSession)))
            Assert.False(IsDBNull(TTDatabase.Scalar("SELECT LoggedOut FROM PM_UserLog WHERE UserLogID = " & intSession)))
        End Sub

        <Fact>
        Public Sub ATerminatedSessionIsNoLongerActive()
            TTDatabase.SignInAdmin()
            Assert.True(LoginFunctions.SessionActive())

            ' Setting Terminate on the row directly in the database is enough for SessionActive to
            ' report the session as over.
            TTDatabase.Scalar("UPDATE PM_UserLog SET Terminate = 1 WHERE UserLogID = " & SystemGlobals.SessionID)

            Assert.False(LoginFunctions.SessionActive())
            LoginFunctions.SignOut()
        End Sub

        <Fact>
        Public Sub ShellOnlySessionsEndAfterFiveMinutes()
            TTDatabase.SignInAdmin()
            ' A session just opened is inside the five minutes, so this call does not end it.
            Assert.False(LoginFunctions.SignOutAfter5Mins())
            Assert.True(LoginFunctions.SessionActive())

            ' Moving LoggedIn six minutes back puts the session past the five-minute limit;
            ' SQLDate formats the time for the query text.
            TTDatabase.Scalar("UPDATE PM_UserLog SET LoggedIn = " & SQLDate(Now.AddMinutes(-6), True) & " WHERE UserLogID = " & SystemGlobals.SessionID)

            Assert.True(LoginFunctions.SignOutAfter5Mins())
            ' Ending the session this way also clears SessionID to 0.
            Assert.Equal(0, SystemGlobals.SessionID)
        End Sub

    End Class

End Namespace
